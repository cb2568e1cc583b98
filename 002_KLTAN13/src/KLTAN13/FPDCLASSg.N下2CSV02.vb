' Appends Shift-JIS (code page 932) CSV lines to a file, one line for each N02_01 row that matches
' one month, prefecture number, insurer number and category with DIV fixed at 2. The single
' function builds the select text, runs it through db.ExecuteSql2, and turns each row into a line
' of mixed quoted and unquoted fields that goes through CNM_CUT before it is written. The shared
' counters OUTCNT and TANCNT hold the per-call and running line counts. A file this call created
' but wrote nothing to is deleted again.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' g年月 is matched against TUKI, and the three integers filter TCD, HCD and 区分. The function
    ''' either returns True or throws; no path returns False to the caller.
    ''' </summary>
    Public Function N下2CSV02(ByVal pPATH As String, g年度 As String, g年月 As String, ByVal g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQLTXT As String = ""
        Dim WK_LINE As String = ""
        Dim swSTART As Boolean = False
        SQLTXT = ""
        SQLTXT &= "select "
        SQLTXT &= " tb1.NENDO As tb1_NENDO"
        SQLTXT &= ",tb1.TUKI As tb1_TUKI"
        SQLTXT &= ",tb1.TCD As tb1_TCD"
        SQLTXT &= ",tb1.HCD As tb1_HCD"
        SQLTXT &= ",tb1.DIV As tb1_DIV"
        SQLTXT &= ",tb1.区分 As tb1_区分"
        SQLTXT &= ",tb1.NN2_101 As tb1_NN2_101"
        SQLTXT &= ",tb1.NN2_102 As tb1_NN2_102"
        SQLTXT &= ",tb1.NN2_103 As tb1_NN2_103"
        SQLTXT &= ",tb1.NN2_104 As tb1_NN2_104"
        SQLTXT &= ",tb1.NN2_105 As tb1_NN2_105"
        SQLTXT &= ",tb1.NN2_110 As tb1_NN2_110"
        SQLTXT &= ",tb1.NN2_111 As tb1_NN2_111"
        SQLTXT &= ",tb1.NN2_112 As tb1_NN2_112"
        SQLTXT &= ",tb1.NN2_113 As tb1_NN2_113"
        SQLTXT &= ",tb1.NN2_114 As tb1_NN2_114"
        SQLTXT &= ",tb1.NN2_115 As tb1_NN2_115"
        SQLTXT &= ",tb1.NN2_120 As tb1_NN2_120"
        SQLTXT &= ",tb1.NN2_121 As tb1_NN2_121"
        SQLTXT &= ",tb1.NN2_122 As tb1_NN2_122"
        SQLTXT &= ",tb1.NN2_123 As tb1_NN2_123"
        SQLTXT &= ",tb1.NN2_124 As tb1_NN2_124"
        SQLTXT &= ",tb1.NN2_125 As tb1_NN2_125"
        SQLTXT &= ",tb1.NN2_130 As tb1_NN2_130"
        SQLTXT &= ",tb1.NN2_131 As tb1_NN2_131"
        SQLTXT &= ",tb1.NN2_132 As tb1_NN2_132"
        SQLTXT &= ",tb1.NN2_133 As tb1_NN2_133"
        SQLTXT &= ",tb1.NN2_134 As tb1_NN2_134"
        SQLTXT &= ",tb1.NN2_135 As tb1_NN2_135"
        SQLTXT &= ",tb1.NN2_140 As tb1_NN2_140"
        SQLTXT &= ",tb1.NN2_141 As tb1_NN2_141"
        SQLTXT &= ",tb1.NN2_142 As tb1_NN2_142"
        SQLTXT &= ",tb1.NN2_143 As tb1_NN2_143"
        SQLTXT &= ",tb1.NN2_144 As tb1_NN2_144"
        SQLTXT &= ",tb1.NN2_145 As tb1_NN2_145"
        SQLTXT &= ",tb1.NN2_150 As tb1_NN2_150"
        SQLTXT &= ",tb1.NN2_151 As tb1_NN2_151"
        SQLTXT &= ",tb1.NN2_152 As tb1_NN2_152"
        SQLTXT &= ",tb1.NN2_153 As tb1_NN2_153"
        SQLTXT &= ",tb1.NN2_154 As tb1_NN2_154"
        SQLTXT &= ",tb1.NN2_155 As tb1_NN2_155"
        SQLTXT &= ",tb1.NN2_160 As tb1_NN2_160"
        SQLTXT &= ",tb1.NN2_161 As tb1_NN2_161"
        SQLTXT &= ",tb1.NN2_162 As tb1_NN2_162"
        SQLTXT &= ",tb1.NN2_163 As tb1_NN2_163"
        SQLTXT &= ",tb1.NN2_164 As tb1_NN2_164"
        SQLTXT &= ",tb1.NN2_165 As tb1_NN2_165"
        SQLTXT &= ",tb1.NN2_170 As tb1_NN2_170"
        SQLTXT &= ",tb1.NN2_171 As tb1_NN2_171"
        SQLTXT &= ",tb1.NN2_172 As tb1_NN2_172"
        SQLTXT &= ",tb1.NN2_173 As tb1_NN2_173"
        SQLTXT &= ",tb1.NN2_174 As tb1_NN2_174"
        SQLTXT &= ",tb1.NN2_175 As tb1_NN2_175"
        SQLTXT &= ",tb1.NN2_180 As tb1_NN2_180"
        SQLTXT &= ",tb1.NN2_181 As tb1_NN2_181"
        SQLTXT &= ",tb1.NN2_182 As tb1_NN2_182"
        SQLTXT &= ",tb1.NN2_183 As tb1_NN2_183"
        SQLTXT &= ",tb1.NN2_184 As tb1_NN2_184"
        SQLTXT &= ",tb1.NN2_185 As tb1_NN2_185"
        SQLTXT &= ",tb1.NN2_191 As tb1_NN2_191"
        SQLTXT &= ",tb1.NN2_192 As tb1_NN2_192"
        SQLTXT &= ",tb1.NN2_193 As tb1_NN2_193"
        SQLTXT &= ",tb1.NN2_194 As tb1_NN2_194"
        SQLTXT &= ",tb1.NN2_195 As tb1_NN2_195"
        SQLTXT &= " from N02_01 As tb1 "
        ' Single quotes in the month string are doubled so it stays one SQL literal. The integers
        ' are concatenated as digits. DIV=2 matches the constant 2 written into every line.
        SQLTXT &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=2 AND tb1.区分=" & g保険者区分
        SQLTXT &= " ORDER BY NENDO ASC "

        N下2CSV02 = False

        ' This is read before the StreamWriter opens, because opening in append mode creates a
        ' missing file. The Finally block needs the earlier state to know whether the file is this
        ' call's own.
        Dim PATH_EXISTS As Boolean = IO.File.Exists(pPATH)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode keeps any existing content, so several calls can add their lines to the same
        ' file.
        Dim sw As New System.IO.StreamWriter(pPATH, True, enc)
        ' While this flag is True the writer is still open, so Finally closes it only when the
        ' normal path did not.
        swSTART = True
        Try
            ' OUTCNT is a class-level field. It is reset for each call and read again in Finally.
            OUTCNT = 0
            dr = db.ExecuteSql2(SQLTXT)
            If dr.HasRows Then
                While dr.Read

                    Dim destDate As Date = CDate(dr("tb1_NENDO"))
                    Dim strDiv As String = dr("tb1_DIV")

                    ' A category of 0 is written as 1. For example, 区分 0 or 1 gives the code
                    ' "N12", and 区分 3 gives "N32".
                    Dim strKBN As String = If(dr("tb1_区分") = 0, 1, dr("tb1_区分"))

                    WK_LINE = ""
                    ' Two characters from index 5 of GetWareki's result are kept. A result shorter
                    ' than 7 characters throws, and Catch wraps that error.
                    WK_LINE &= """" & GetWareki(dr("tb1_NENDO")).Substring(5, 2) & """"
                    WK_LINE &= ",""" & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) & """"
                    ' TCD is zero-padded to two digits (7 becomes "07") and HCD to three (12
                    ' becomes "012"). A non-numeric value makes Integer.Parse throw.
                    WK_LINE &= "," & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    WK_LINE &= "," & Integer.Parse(dr("tb1_HCD")).ToString("000")
                    WK_LINE &= ",""" & "N" & strKBN & "2" & """"
                    ' Constant columns follow: DIV as 2 and the label "計".
                    WK_LINE &= "," & CStr(2)
                    WK_LINE &= ",""" & "計" & """"

                    ' Each block of five columns x1 to x5 is written unquoted. Its leading x0
                    ' column, as at 112, is wrapped in double quotes.
                    WK_LINE &= "," & dr("tb1_NN2_101")
                    WK_LINE &= "," & dr("tb1_NN2_102")
                    WK_LINE &= "," & dr("tb1_NN2_103")
                    WK_LINE &= "," & dr("tb1_NN2_104")
                    WK_LINE &= "," & dr("tb1_NN2_105")
                    WK_LINE &= ",""" & dr("tb1_NN2_110") & """"
                    WK_LINE &= "," & dr("tb1_NN2_111")
                    WK_LINE &= "," & dr("tb1_NN2_112")
                    WK_LINE &= "," & dr("tb1_NN2_113")
                    WK_LINE &= "," & dr("tb1_NN2_114")
                    WK_LINE &= "," & dr("tb1_NN2_115")
                    WK_LINE &= ",""" & dr("tb1_NN2_120") & """"
                    WK_LINE &= "," & dr("tb1_NN2_121")
                    WK_LINE &= "," & dr("tb1_NN2_122")
                    WK_LINE &= "," & dr("tb1_NN2_123")
                    WK_LINE &= "," & dr("tb1_NN2_124")
                    WK_LINE &= "," & dr("tb1_NN2_125")
                    WK_LINE &= ",""" & dr("tb1_NN2_130") & """"
                    WK_LINE &= "," & dr("tb1_NN2_131")
                    WK_LINE &= "," & dr("tb1_NN2_132")
                    WK_LINE &= "," & dr("tb1_NN2_133")
                    WK_LINE &= "," & dr("tb1_NN2_134")
                    WK_LINE &= "," & dr("tb1_NN2_135")
                    WK_LINE &= ",""" & dr("tb1_NN2_140") & """"
                    WK_LINE &= "," & dr("tb1_NN2_141")
                    WK_LINE &= "," & dr("tb1_NN2_142")
                    WK_LINE &= "," & dr("tb1_NN2_143")
                    WK_LINE &= "," & dr("tb1_NN2_144")
                    WK_LINE &= "," & dr("tb1_NN2_145")
                    WK_LINE &= ",""" & dr("tb1_NN2_150") & """"
                    WK_LINE &= "," & dr("tb1_NN2_151")
                    WK_LINE &= "," & dr("tb1_NN2_152")
                    WK_LINE &= "," & dr("tb1_NN2_153")
                    WK_LINE &= "," & dr("tb1_NN2_154")
                    WK_LINE &= "," & dr("tb1_NN2_155")
                    WK_LINE &= ",""" & dr("tb1_NN2_160") & """"
                    WK_LINE &= "," & dr("tb1_NN2_161")
                    WK_LINE &= "," & dr("tb1_NN2_162")
                    WK_LINE &= "," & dr("tb1_NN2_163")
                    WK_LINE &= "," & dr("tb1_NN2_164")
                    WK_LINE &= "," & dr("tb1_NN2_165")
                    WK_LINE &= ",""" & dr("tb1_NN2_170") & """"
                    WK_LINE &= "," & dr("tb1_NN2_171")
                    WK_LINE &= "," & dr("tb1_NN2_172")
                    WK_LINE &= "," & dr("tb1_NN2_173")
                    WK_LINE &= "," & dr("tb1_NN2_174")
                    WK_LINE &= "," & dr("tb1_NN2_175")
                    WK_LINE &= ",""" & dr("tb1_NN2_180") & """"
                    WK_LINE &= "," & dr("tb1_NN2_181")
                    WK_LINE &= "," & dr("tb1_NN2_182")
                    WK_LINE &= "," & dr("tb1_NN2_183")
                    WK_LINE &= "," & dr("tb1_NN2_184")
                    WK_LINE &= "," & dr("tb1_NN2_185")

                    ' The literal label "合計" stands before the five 19x columns, where the other
                    ' blocks have a quoted column from the table.
                    WK_LINE &= ",""" & "合計" & """"
                    WK_LINE &= "," & dr("tb1_NN2_191")
                    WK_LINE &= "," & dr("tb1_NN2_192")
                    WK_LINE &= "," & dr("tb1_NN2_193")
                    WK_LINE &= "," & dr("tb1_NN2_194")
                    WK_LINE &= "," & dr("tb1_NN2_195")

                    ' Each row becomes exactly one output line.
                    sw.WriteLine(CNM_CUT(WK_LINE))

                    OUTCNT += 1
                End While
            End If
            ' This is a normal close. Clearing the flag afterwards stops Finally from closing the
            ' writer a second time.
            sw.Close()
            swSTART = False
        Catch ex As Exception
            ' The function name is added as a prefix and the original exception is kept as the
            ' inner one. Finally still runs first, so counts and file cleanup happen on failure
            ' too.
            Throw New Exception("N下2CSV02 " & ex.Message, ex)
        Finally
            If swSTART Then sw.Close()
            ' The file is deleted only when it was absent before and no line was written. For
            ' example, absent file and zero rows: it is created, then removed, and TANCNT stays
            ' the same. Existing file and 3 rows: it is kept and TANCNT grows by 3. If an
            ' exception comes after some rows, those rows stay and are counted.
            If (OUTCNT = 0) And (PATH_EXISTS = False) And IO.File.Exists(pPATH) Then
                IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' dr is still Nothing if ExecuteSql2 threw, hence the check.
            If dr IsNot Nothing Then Call dr.Dispose()
        End Try
        ' Reached only when no exception escaped.
        N下2CSV02 = True
    End Function

End Class
End Namespace
