' Exports rows of table N03_01 as CSV lines appended to pPATH in Windows code page 932. The query
' picks rows for one month, prefecture code, insurer code and category, with DIV fixed at 3,
' ordered by NENDO. Each row becomes one line: a fixed key prefix, then groups of columns in
' select-list order. OUTCNT counts the lines written and is added to TANCNT. If no line was
' written and the file did not exist before the call, the file is deleted. Errors are rethrown
' with the method name prefixed.
Imports System.Text
Imports System.Data.Odbc
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "N下3CSV03"
    ''' <summary>
    ''' Ｎ下3CSV03 _ データ出力
    ''' </summary>
    ''' <param name="pPATH">出力ファイル名</param>
    Public Function N下3CSV03(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer,
                               ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        ' Reader for the query result; the Finally block disposes it whether or not the loop
        ' finished.
        Dim rs As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim sLine As String = ""
        Dim FILEFG As Boolean = False

        ' The select list and the line built below must stay in step: each NN3 column read in the
        ' loop has to appear here under its tb1_ alias, or the reader lookup by name throws.
        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO As tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI As tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD As tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD As tb1_HCD"
        SQLSTR = SQLSTR & ",tb1.DIV As tb1_DIV"
        SQLSTR = SQLSTR & ",tb1.区分 As tb1_区分"
        SQLSTR = SQLSTR & ",tb1.NN3_101 As tb1_NN3_101"
        SQLSTR = SQLSTR & ",tb1.NN3_102 As tb1_NN3_102"
        SQLSTR = SQLSTR & ",tb1.NN3_103 As tb1_NN3_103"
        SQLSTR = SQLSTR & ",tb1.NN3_104 As tb1_NN3_104"
        SQLSTR = SQLSTR & ",tb1.NN3_105 As tb1_NN3_105"
        SQLSTR = SQLSTR & ",tb1.NN3_110 As tb1_NN3_110"
        SQLSTR = SQLSTR & ",tb1.NN3_111 As tb1_NN3_111"
        SQLSTR = SQLSTR & ",tb1.NN3_112 As tb1_NN3_112"
        SQLSTR = SQLSTR & ",tb1.NN3_113 As tb1_NN3_113"
        SQLSTR = SQLSTR & ",tb1.NN3_114 As tb1_NN3_114"
        SQLSTR = SQLSTR & ",tb1.NN3_115 As tb1_NN3_115"
        SQLSTR = SQLSTR & ",tb1.NN3_120 As tb1_NN3_120"
        SQLSTR = SQLSTR & ",tb1.NN3_121 As tb1_NN3_121"
        SQLSTR = SQLSTR & ",tb1.NN3_122 As tb1_NN3_122"
        SQLSTR = SQLSTR & ",tb1.NN3_123 As tb1_NN3_123"
        SQLSTR = SQLSTR & ",tb1.NN3_124 As tb1_NN3_124"
        SQLSTR = SQLSTR & ",tb1.NN3_125 As tb1_NN3_125"
        SQLSTR = SQLSTR & ",tb1.NN3_130 As tb1_NN3_130"
        SQLSTR = SQLSTR & ",tb1.NN3_131 As tb1_NN3_131"
        SQLSTR = SQLSTR & ",tb1.NN3_132 As tb1_NN3_132"
        SQLSTR = SQLSTR & ",tb1.NN3_133 As tb1_NN3_133"
        SQLSTR = SQLSTR & ",tb1.NN3_134 As tb1_NN3_134"
        SQLSTR = SQLSTR & ",tb1.NN3_135 As tb1_NN3_135"
        SQLSTR = SQLSTR & ",tb1.NN3_140 As tb1_NN3_140"
        SQLSTR = SQLSTR & ",tb1.NN3_141 As tb1_NN3_141"
        SQLSTR = SQLSTR & ",tb1.NN3_142 As tb1_NN3_142"
        SQLSTR = SQLSTR & ",tb1.NN3_143 As tb1_NN3_143"
        SQLSTR = SQLSTR & ",tb1.NN3_144 As tb1_NN3_144"
        SQLSTR = SQLSTR & ",tb1.NN3_145 As tb1_NN3_145"
        SQLSTR = SQLSTR & ",tb1.NN3_150 As tb1_NN3_150"
        SQLSTR = SQLSTR & ",tb1.NN3_151 As tb1_NN3_151"
        SQLSTR = SQLSTR & ",tb1.NN3_152 As tb1_NN3_152"
        SQLSTR = SQLSTR & ",tb1.NN3_153 As tb1_NN3_153"
        SQLSTR = SQLSTR & ",tb1.NN3_154 As tb1_NN3_154"
        SQLSTR = SQLSTR & ",tb1.NN3_155 As tb1_NN3_155"
        SQLSTR = SQLSTR & ",tb1.NN3_160 As tb1_NN3_160"
        SQLSTR = SQLSTR & ",tb1.NN3_161 As tb1_NN3_161"
        SQLSTR = SQLSTR & ",tb1.NN3_162 As tb1_NN3_162"
        SQLSTR = SQLSTR & ",tb1.NN3_163 As tb1_NN3_163"
        SQLSTR = SQLSTR & ",tb1.NN3_164 As tb1_NN3_164"
        SQLSTR = SQLSTR & ",tb1.NN3_165 As tb1_NN3_165"
        SQLSTR = SQLSTR & ",tb1.NN3_170 As tb1_NN3_170"
        SQLSTR = SQLSTR & ",tb1.NN3_171 As tb1_NN3_171"
        SQLSTR = SQLSTR & ",tb1.NN3_172 As tb1_NN3_172"
        SQLSTR = SQLSTR & ",tb1.NN3_173 As tb1_NN3_173"
        SQLSTR = SQLSTR & ",tb1.NN3_174 As tb1_NN3_174"
        SQLSTR = SQLSTR & ",tb1.NN3_175 As tb1_NN3_175"
        SQLSTR = SQLSTR & ",tb1.NN3_180 As tb1_NN3_180"
        SQLSTR = SQLSTR & ",tb1.NN3_181 As tb1_NN3_181"
        SQLSTR = SQLSTR & ",tb1.NN3_182 As tb1_NN3_182"
        SQLSTR = SQLSTR & ",tb1.NN3_183 As tb1_NN3_183"
        SQLSTR = SQLSTR & ",tb1.NN3_184 As tb1_NN3_184"
        SQLSTR = SQLSTR & ",tb1.NN3_185 As tb1_NN3_185"
        SQLSTR = SQLSTR & ",tb1.NN3_191 As tb1_NN3_191"
        SQLSTR = SQLSTR & ",tb1.NN3_192 As tb1_NN3_192"
        SQLSTR = SQLSTR & ",tb1.NN3_193 As tb1_NN3_193"
        SQLSTR = SQLSTR & ",tb1.NN3_194 As tb1_NN3_194"
        SQLSTR = SQLSTR & ",tb1.NN3_195 As tb1_NN3_195"
        SQLSTR = SQLSTR & " from N03_01 As tb1 "
        ' Only g年月 is a string, so only it has single quotes doubled before being embedded; the
        ' other filters are Integers and are concatenated as numbers. g年度 does not enter the
        ' query.
        SQLSTR = SQLSTR & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分
        SQLSTR = SQLSTR & " ORDER BY NENDO ASC "

        ' The result stays False only until the end of the method; a failure leaves by exception
        ' instead.
        N下3CSV03 = False

        ' Checked before the StreamWriter is created, because opening in append mode creates a
        ' missing file; the Finally block needs to know whether this call created it.
        Dim fExists As Boolean = File.Exists(pPATH)
        Dim sj As Encoding = Encoding.GetEncoding(932)
        ' Append mode (True) keeps earlier content, so several exports can write into one file.
        ' The writer is opened outside the Try, so a failure to open propagates without the
        ' method-name prefix and without the cleanup below.
        Dim swf As New StreamWriter(pPATH, True, sj)
        ' FILEFG marks the writer as still open; it is cleared after the normal Close so Finally
        ' closes only on the error path.
        FILEFG = True

        Try

            ' Reset per call, so the Finally test and the TANCNT total use only this call's lines.
            OUTCNT = 0

            rs = db.ExecuteSql2(SQLSTR)

            If rs.HasRows Then
                Do Until rs.Read = False
                    Dim wDATE As Date = rs("tb1_NENDO")
                    Dim wDIV As String = rs("tb1_DIV")
                    ' A category of 0 is written as 1, so the type tag below becomes "N13"; a
                    ' category of 2 gives "N23".
                    Dim ws区分 As String = If(rs("tb1_区分") = 0, 1, rs("tb1_区分"))

                    sLine = ""
                    ' Takes two characters starting at index 5 of the GetWareki result; a shorter
                    ' string throws ArgumentOutOfRangeException, which the Catch wraps. The next
                    ' line likewise takes four characters from GetWarekiYM.
                    sLine = sLine & """" & GetWareki(rs("tb1_NENDO")).Substring(5, 2) & """"
                    sLine = sLine & ",""" & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) & """"
                    ' Codes are zero-padded: TCD 7 gives "07", and HCD 12 gives "012".
                    sLine = sLine & "," & Integer.Parse(rs("tb1_TCD")).ToString("00")
                    sLine = sLine & "," & Integer.Parse(rs("tb1_HCD")).ToString("000")
                    sLine = sLine & ",""N" & ws区分 & "3"""
                    ' The constant 3 matches the DIV=3 filter rather than being read from the row.
                    sLine = sLine & "," & 3
                    sLine = sLine & ",""" & "計" & """"
                    ' Values from here on are unquoted. The NN3_x10 columns of each later group
                    ' are wrapped in double quotes as text labels, followed by their five numeric
                    ' columns x11–x15.
                    sLine = sLine & "," & rs("tb1_NN3_101")
                    sLine = sLine & "," & rs("tb1_NN3_102")
                    sLine = sLine & "," & rs("tb1_NN3_103")
                    sLine = sLine & "," & rs("tb1_NN3_104")
                    sLine = sLine & "," & rs("tb1_NN3_105")
                    sLine = sLine & "," & """" & rs("tb1_NN3_110") & """"
                    sLine = sLine & "," & rs("tb1_NN3_111")
                    sLine = sLine & "," & rs("tb1_NN3_112")
                    sLine = sLine & "," & rs("tb1_NN3_113")
                    sLine = sLine & "," & rs("tb1_NN3_114")
                    sLine = sLine & "," & rs("tb1_NN3_115")
                    sLine = sLine & "," & """" & rs("tb1_NN3_120") & """"
                    sLine = sLine & "," & rs("tb1_NN3_121")
                    sLine = sLine & "," & rs("tb1_NN3_122")
                    sLine = sLine & "," & rs("tb1_NN3_123")
                    sLine = sLine & "," & rs("tb1_NN3_124")
                    sLine = sLine & "," & rs("tb1_NN3_125")
                    sLine = sLine & "," & """" & rs("tb1_NN3_130") & """"
                    sLine = sLine & "," & rs("tb1_NN3_131")
                    sLine = sLine & "," & rs("tb1_NN3_132")
                    sLine = sLine & "," & rs("tb1_NN3_133")
                    sLine = sLine & "," & rs("tb1_NN3_134")
                    sLine = sLine & "," & rs("tb1_NN3_135")
                    sLine = sLine & "," & """" & rs("tb1_NN3_140") & """"
                    sLine = sLine & "," & rs("tb1_NN3_141")
                    sLine = sLine & "," & rs("tb1_NN3_142")
                    sLine = sLine & "," & rs("tb1_NN3_143")
                    sLine = sLine & "," & rs("tb1_NN3_144")
                    sLine = sLine & "," & rs("tb1_NN3_145")
                    sLine = sLine & "," & """" & rs("tb1_NN3_150") & """"
                    sLine = sLine & "," & rs("tb1_NN3_151")
                    sLine = sLine & "," & rs("tb1_NN3_152")
                    sLine = sLine & "," & rs("tb1_NN3_153")
                    sLine = sLine & "," & rs("tb1_NN3_154")
                    sLine = sLine & "," & rs("tb1_NN3_155")
                    sLine = sLine & "," & """" & rs("tb1_NN3_160") & """"
                    sLine = sLine & "," & rs("tb1_NN3_161")
                    sLine = sLine & "," & rs("tb1_NN3_162")
                    sLine = sLine & "," & rs("tb1_NN3_163")
                    sLine = sLine & "," & rs("tb1_NN3_164")
                    sLine = sLine & "," & rs("tb1_NN3_165")
                    sLine = sLine & "," & """" & rs("tb1_NN3_170") & """"
                    sLine = sLine & "," & rs("tb1_NN3_171")
                    sLine = sLine & "," & rs("tb1_NN3_172")
                    sLine = sLine & "," & rs("tb1_NN3_173")
                    sLine = sLine & "," & rs("tb1_NN3_174")
                    sLine = sLine & "," & rs("tb1_NN3_175")
                    sLine = sLine & "," & """" & rs("tb1_NN3_180") & """"
                    sLine = sLine & "," & rs("tb1_NN3_181")
                    sLine = sLine & "," & rs("tb1_NN3_182")
                    sLine = sLine & "," & rs("tb1_NN3_183")
                    sLine = sLine & "," & rs("tb1_NN3_184")
                    sLine = sLine & "," & rs("tb1_NN3_185")
                    ' There is no NN3_190 column; the literal "合計" takes that label's place before
                    ' columns 191–195.
                    sLine = sLine & "," & """" & "合計" & """"
                    sLine = sLine & "," & rs("tb1_NN3_191")
                    sLine = sLine & "," & rs("tb1_NN3_192")
                    sLine = sLine & "," & rs("tb1_NN3_193")
                    sLine = sLine & "," & rs("tb1_NN3_194")
                    sLine = sLine & "," & rs("tb1_NN3_195")

                    ' CNM_CUT is applied to the complete line, after all fields are joined.
                    swf.WriteLine(CNM_CUT(sLine))
                    OUTCNT = OUTCNT + 1

                Loop
            End If
            ' Closing here flushes the buffered lines before FILEFG is cleared, so Finally does
            ' not close the writer a second time.
            swf.Close()
            FILEFG = False

        Catch ex As Exception

            ' The original exception is kept as InnerException; the Finally block still runs
            ' before the exception propagates.
            Throw New Exception("N下3CSV03 " & ex.Message, ex)

        Finally
            If FILEFG = True Then
                swf.Close()
            End If
            ' The file is deleted only when it was absent before the call and got no lines. For
            ' example, a missing file with no matching rows is removed, while a file with earlier
            ' output and no new rows is kept and TANCNT grows by 0.
            If OUTCNT = 0 And fExists = False And IO.File.Exists(pPATH) = True Then
                IO.File.Delete(pPATH)
            Else
                ' TANCNT is not reset here, so it accumulates across calls into a running total of
                ' exported lines.
                TANCNT = TANCNT + OUTCNT
            End If
            If rs IsNot Nothing Then
                rs.Dispose()
            End If

        End Try
        ' Reached only when no exception escaped, so a completed call always returns True.
        N下3CSV03 = True


    End Function


#End Region


End Class

End Namespace
