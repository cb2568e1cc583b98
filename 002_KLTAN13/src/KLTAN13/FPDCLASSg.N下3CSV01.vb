' Appends rows from table N03_01 for one month, prefecture, insurer and insurer category to a CSV
' file in code page 932, one line per record in NENDO order. Each line holds era-based year and
' month text, zero-padded codes, a label built from 区分, then ten groups of five values: the first
' follows a fixed "計" label, eight follow a quoted label column, and the last follows "合計". Each
' line passes through CNM_CUT before it is written. The class fields OUTCNT and TANCNT are shared
' with the rest of the class: OUTCNT counts this call's lines and is added to TANCNT, unless this
' call created the file and wrote nothing, in which case the file is deleted.
Option Strict Off
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes; any failure reaches the caller as an exception whose
    ''' message starts with the method name.
    ''' </summary>
    Public Function N下3CSV01(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim rR1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim OUTSTR As String = ""
        Dim FileExist As Boolean = False
        ' Is True while the writer is open, so that Finally closes it only if the Try block did
        ' not already close it.
        Dim flg_FileClose As Boolean = False
        Dim fs As System.IO.StreamWriter

        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO As tb1_NENDO"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= ",tb1.TCD As tb1_TCD"
        SQLSTR &= ",tb1.HCD As tb1_HCD"
        SQLSTR &= ",tb1.DIV As tb1_DIV"
        SQLSTR &= ",tb1.区分 As tb1_区分"
        SQLSTR &= ",tb1.NN3_101 As tb1_NN3_101"
        SQLSTR &= ",tb1.NN3_102 As tb1_NN3_102"
        SQLSTR &= ",tb1.NN3_103 As tb1_NN3_103"
        SQLSTR &= ",tb1.NN3_104 As tb1_NN3_104"
        SQLSTR &= ",tb1.NN3_105 As tb1_NN3_105"
        SQLSTR &= ",tb1.NN3_110 As tb1_NN3_110"
        SQLSTR &= ",tb1.NN3_111 As tb1_NN3_111"
        SQLSTR &= ",tb1.NN3_112 As tb1_NN3_112"
        SQLSTR &= ",tb1.NN3_113 As tb1_NN3_113"
        SQLSTR &= ",tb1.NN3_114 As tb1_NN3_114"
        SQLSTR &= ",tb1.NN3_115 As tb1_NN3_115"
        SQLSTR &= ",tb1.NN3_120 As tb1_NN3_120"
        SQLSTR &= ",tb1.NN3_121 As tb1_NN3_121"
        SQLSTR &= ",tb1.NN3_122 As tb1_NN3_122"
        SQLSTR &= ",tb1.NN3_123 As tb1_NN3_123"
        SQLSTR &= ",tb1.NN3_124 As tb1_NN3_124"
        SQLSTR &= ",tb1.NN3_125 As tb1_NN3_125"
        SQLSTR &= ",tb1.NN3_130 As tb1_NN3_130"
        SQLSTR &= ",tb1.NN3_131 As tb1_NN3_131"
        SQLSTR &= ",tb1.NN3_132 As tb1_NN3_132"
        SQLSTR &= ",tb1.NN3_133 As tb1_NN3_133"
        SQLSTR &= ",tb1.NN3_134 As tb1_NN3_134"
        SQLSTR &= ",tb1.NN3_135 As tb1_NN3_135"
        SQLSTR &= ",tb1.NN3_140 As tb1_NN3_140"
        SQLSTR &= ",tb1.NN3_141 As tb1_NN3_141"
        SQLSTR &= ",tb1.NN3_142 As tb1_NN3_142"
        SQLSTR &= ",tb1.NN3_143 As tb1_NN3_143"
        SQLSTR &= ",tb1.NN3_144 As tb1_NN3_144"
        SQLSTR &= ",tb1.NN3_145 As tb1_NN3_145"
        SQLSTR &= ",tb1.NN3_150 As tb1_NN3_150"
        SQLSTR &= ",tb1.NN3_151 As tb1_NN3_151"
        SQLSTR &= ",tb1.NN3_152 As tb1_NN3_152"
        SQLSTR &= ",tb1.NN3_153 As tb1_NN3_153"
        SQLSTR &= ",tb1.NN3_154 As tb1_NN3_154"
        SQLSTR &= ",tb1.NN3_155 As tb1_NN3_155"
        SQLSTR &= ",tb1.NN3_160 As tb1_NN3_160"
        SQLSTR &= ",tb1.NN3_161 As tb1_NN3_161"
        SQLSTR &= ",tb1.NN3_162 As tb1_NN3_162"
        SQLSTR &= ",tb1.NN3_163 As tb1_NN3_163"
        SQLSTR &= ",tb1.NN3_164 As tb1_NN3_164"
        SQLSTR &= ",tb1.NN3_165 As tb1_NN3_165"
        SQLSTR &= ",tb1.NN3_170 As tb1_NN3_170"
        SQLSTR &= ",tb1.NN3_171 As tb1_NN3_171"
        SQLSTR &= ",tb1.NN3_172 As tb1_NN3_172"
        SQLSTR &= ",tb1.NN3_173 As tb1_NN3_173"
        SQLSTR &= ",tb1.NN3_174 As tb1_NN3_174"
        SQLSTR &= ",tb1.NN3_175 As tb1_NN3_175"
        SQLSTR &= ",tb1.NN3_180 As tb1_NN3_180"
        SQLSTR &= ",tb1.NN3_181 As tb1_NN3_181"
        SQLSTR &= ",tb1.NN3_182 As tb1_NN3_182"
        SQLSTR &= ",tb1.NN3_183 As tb1_NN3_183"
        SQLSTR &= ",tb1.NN3_184 As tb1_NN3_184"
        SQLSTR &= ",tb1.NN3_185 As tb1_NN3_185"
        SQLSTR &= ",tb1.NN3_191 As tb1_NN3_191"
        SQLSTR &= ",tb1.NN3_192 As tb1_NN3_192"
        SQLSTR &= ",tb1.NN3_193 As tb1_NN3_193"
        SQLSTR &= ",tb1.NN3_194 As tb1_NN3_194"
        SQLSTR &= ",tb1.NN3_195 As tb1_NN3_195"
        SQLSTR &= " from N03_01 As tb1 "
        ' Single quotes in the month are doubled before it is quoted; the Integer parameters are
        ' inserted as bare numbers, so a prefecture of 13 gives "tb1.TCD=13". DIV is fixed at 1.
        SQLSTR &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 AND tb1.区分=" & g保険者区分
        SQLSTR &= " ORDER BY NENDO ASC "

        N下3CSV01 = False
        ' Checked before the writer is opened, because opening in append mode creates a missing
        ' file. Finally relies on this to delete only a file this call created.
        FileExist = System.IO.File.Exists(pPATH)

        Dim myEncoding As Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode, so repeated calls with the same path add lines after earlier output rather
        ' than overwrite it.
        fs = New System.IO.StreamWriter(pPATH, True, myEncoding)
        flg_FileClose = True
        Try
            ' The shared counter is reset per call and holds only the lines this call writes.
            OUTCNT = 0
            rR1 = db.ExecuteSql2(SQLSTR)

            ' With no matching rows nothing is written, and the empty file is handled in Finally.
            If rR1.HasRows = True Then
                Do Until rR1.Read <> True
                    Dim ed_NENDO As Date = rR1("tb1_NENDO")
                    Dim wrk_DIV As String = rR1("tb1_DIV")
                    ' A category of 0 is shown as 1, so 区分 0 gives the label "N13" and 区分 2 gives
                    ' "N23".
                    Dim wrk_K As String = If(rR1("tb1_区分") = 0, 1, rR1("tb1_区分"))

                    OUTSTR = ""
                    ' Keeps the two characters starting at index 5 of the GetWareki text and
                    ' quotes them; a shorter result makes Substring throw.
                    OUTSTR &= """" & GetWareki(CStr(rR1("tb1_NENDO"))).Substring(5, 2) & """"
                    ' Keeps the four characters starting at index 5 of the GetWarekiYM text.
                    OUTSTR &= ",""" & GetWarekiYM(rR1("tb1_TUKI")).Substring(5, 4) & """"
                    ' Prefecture is padded to two digits and insurer to three, so 1 becomes "01"
                    ' and 7 becomes "007"; non-numeric values make Parse throw.
                    OUTSTR &= "," & Integer.Parse(rR1("tb1_TCD")).ToString("00")
                    OUTSTR &= "," & Integer.Parse(rR1("tb1_HCD")).ToString("000")
                    OUTSTR &= ",""N" & wrk_K & "3"""
                    OUTSTR &= "," & 1
                    OUTSTR &= ",""計"""


                    ' Numeric columns are written unquoted, exactly as the reader returns them.
                    OUTSTR &= "," & rR1("tb1_NN3_101")
                    OUTSTR &= "," & rR1("tb1_NN3_102")
                    OUTSTR &= "," & rR1("tb1_NN3_103")
                    OUTSTR &= "," & rR1("tb1_NN3_104")
                    OUTSTR &= "," & rR1("tb1_NN3_105")

                    ' Each group's label column is wrapped in double quotes, so it reads as text,
                    ' before that group's five numbers.
                    OUTSTR &= ",""" & rR1("tb1_NN3_110") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_111")
                    OUTSTR &= "," & rR1("tb1_NN3_112")
                    OUTSTR &= "," & rR1("tb1_NN3_113")
                    OUTSTR &= "," & rR1("tb1_NN3_114")
                    OUTSTR &= "," & rR1("tb1_NN3_115")


                    OUTSTR &= ",""" & rR1("tb1_NN3_120") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_121")
                    OUTSTR &= "," & rR1("tb1_NN3_122")
                    OUTSTR &= "," & rR1("tb1_NN3_123")
                    OUTSTR &= "," & rR1("tb1_NN3_124")
                    OUTSTR &= "," & rR1("tb1_NN3_125")


                    OUTSTR &= ",""" & rR1("tb1_NN3_130") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_131")
                    OUTSTR &= "," & rR1("tb1_NN3_132")
                    OUTSTR &= "," & rR1("tb1_NN3_133")
                    OUTSTR &= "," & rR1("tb1_NN3_134")
                    OUTSTR &= "," & rR1("tb1_NN3_135")


                    OUTSTR &= ",""" & rR1("tb1_NN3_140") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_141")
                    OUTSTR &= "," & rR1("tb1_NN3_142")
                    OUTSTR &= "," & rR1("tb1_NN3_143")
                    OUTSTR &= "," & rR1("tb1_NN3_144")
                    OUTSTR &= "," & rR1("tb1_NN3_145")


                    OUTSTR &= ",""" & rR1("tb1_NN3_150") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_151")
                    OUTSTR &= "," & rR1("tb1_NN3_152")
                    OUTSTR &= "," & rR1("tb1_NN3_153")
                    OUTSTR &= "," & rR1("tb1_NN3_154")
                    OUTSTR &= "," & rR1("tb1_NN3_155")


                    OUTSTR &= ",""" & rR1("tb1_NN3_160") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_161")
                    OUTSTR &= "," & rR1("tb1_NN3_162")
                    OUTSTR &= "," & rR1("tb1_NN3_163")
                    OUTSTR &= "," & rR1("tb1_NN3_164")
                    OUTSTR &= "," & rR1("tb1_NN3_165")


                    OUTSTR &= ",""" & rR1("tb1_NN3_170") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_171")
                    OUTSTR &= "," & rR1("tb1_NN3_172")
                    OUTSTR &= "," & rR1("tb1_NN3_173")
                    OUTSTR &= "," & rR1("tb1_NN3_174")
                    OUTSTR &= "," & rR1("tb1_NN3_175")

                    OUTSTR &= ",""" & rR1("tb1_NN3_180") & """"

                    OUTSTR &= "," & rR1("tb1_NN3_181")
                    OUTSTR &= "," & rR1("tb1_NN3_182")
                    OUTSTR &= "," & rR1("tb1_NN3_183")
                    OUTSTR &= "," & rR1("tb1_NN3_184")
                    OUTSTR &= "," & rR1("tb1_NN3_185")

                    ' The final group is introduced by the literal label "合計" instead of a
                    ' database column.
                    OUTSTR &= ",""合計"""
                    OUTSTR &= "," & rR1("tb1_NN3_191")
                    OUTSTR &= "," & rR1("tb1_NN3_192")
                    OUTSTR &= "," & rR1("tb1_NN3_193")
                    OUTSTR &= "," & rR1("tb1_NN3_194")
                    OUTSTR &= "," & rR1("tb1_NN3_195")

                    ' The counter rises only after the line has been written, so it matches the
                    ' lines actually in the file.
                    fs.WriteLine(CNM_CUT(OUTSTR))
                    OUTCNT += 1
                Loop
            End If
            ' Closing here flushes and releases the file before Finally tests its existence and
            ' may delete it; clearing the flag prevents a second close.
            fs.Close()
            flg_FileClose = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception; Finally still runs before it
            ' propagates.
            Throw New Exception("N下3CSV01 " & ex.Message, ex)
        Finally
            If flg_FileClose = True Then
                fs.Close()
            End If
            ' The file is deleted only when all three hold: no lines were written, the file did
            ' not exist beforehand, and it exists now. A new path with no rows is removed, while
            ' an existing file with no rows is kept and TANCNT grows by 0. After a mid-loop
            ' failure, the partial count is still added.
            If OUTCNT = 0 And FileExist = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' rR1 stays Nothing if ExecuteSql2 failed, so the reader is disposed only when it was
            ' obtained.
            If rR1 IsNot Nothing Then
                rR1.Dispose()
            End If
        End Try
        Return True
    End Function

End Class
End Namespace
