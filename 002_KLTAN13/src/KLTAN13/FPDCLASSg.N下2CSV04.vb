' Appends rows of table N02_01 to a Shift_JIS CSV file, in year order, for one month, prefecture
' number, insurer number and insurer category, with DIV fixed at 4. The query is built as a string
' and run through the class's db object. Each record becomes one comma-separated line with
' converted date fields, zero-padded codes, a fixed kind label and the NN2 values. The class
' fields OUTCNT and TANCNT hold shared state: OUTCNT counts this call's lines, and it is added to
' TANCNT unless this call created a file that stayed empty, in which case that file is deleted.
Option Strict Off
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the export finishes; any failure reaches the caller as a rethrown
    ''' exception, not as False.
    ''' </summary>
    Public Function N下2CSV04(pPATH As String, g年度 As String, g年月 As String, _
                              g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim WK1 As String = ""
        Dim ENDFlag As Boolean = False

        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO As tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI As tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD As tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD As tb1_HCD"
        SQLSTR = SQLSTR & ",tb1.DIV As tb1_DIV"
        SQLSTR = SQLSTR & ",tb1.区分 As tb1_区分"
        SQLSTR = SQLSTR & ",tb1.NN2_101 As tb1_NN2_101"
        SQLSTR = SQLSTR & ",tb1.NN2_102 As tb1_NN2_102"
        SQLSTR = SQLSTR & ",tb1.NN2_103 As tb1_NN2_103"
        SQLSTR = SQLSTR & ",tb1.NN2_104 As tb1_NN2_104"
        SQLSTR = SQLSTR & ",tb1.NN2_105 As tb1_NN2_105"
        SQLSTR = SQLSTR & ",tb1.NN2_110 As tb1_NN2_110"
        SQLSTR = SQLSTR & ",tb1.NN2_111 As tb1_NN2_111"
        SQLSTR = SQLSTR & ",tb1.NN2_112 As tb1_NN2_112"
        SQLSTR = SQLSTR & ",tb1.NN2_113 As tb1_NN2_113"
        SQLSTR = SQLSTR & ",tb1.NN2_114 As tb1_NN2_114"
        SQLSTR = SQLSTR & ",tb1.NN2_115 As tb1_NN2_115"
        SQLSTR = SQLSTR & ",tb1.NN2_120 As tb1_NN2_120"
        SQLSTR = SQLSTR & ",tb1.NN2_121 As tb1_NN2_121"
        SQLSTR = SQLSTR & ",tb1.NN2_122 As tb1_NN2_122"
        SQLSTR = SQLSTR & ",tb1.NN2_123 As tb1_NN2_123"
        SQLSTR = SQLSTR & ",tb1.NN2_124 As tb1_NN2_124"
        SQLSTR = SQLSTR & ",tb1.NN2_125 As tb1_NN2_125"
        SQLSTR = SQLSTR & ",tb1.NN2_130 As tb1_NN2_130"
        SQLSTR = SQLSTR & ",tb1.NN2_131 As tb1_NN2_131"
        SQLSTR = SQLSTR & ",tb1.NN2_132 As tb1_NN2_132"
        SQLSTR = SQLSTR & ",tb1.NN2_133 As tb1_NN2_133"
        SQLSTR = SQLSTR & ",tb1.NN2_134 As tb1_NN2_134"
        SQLSTR = SQLSTR & ",tb1.NN2_135 As tb1_NN2_135"
        SQLSTR = SQLSTR & ",tb1.NN2_140 As tb1_NN2_140"
        SQLSTR = SQLSTR & ",tb1.NN2_141 As tb1_NN2_141"
        SQLSTR = SQLSTR & ",tb1.NN2_142 As tb1_NN2_142"
        SQLSTR = SQLSTR & ",tb1.NN2_143 As tb1_NN2_143"
        SQLSTR = SQLSTR & ",tb1.NN2_144 As tb1_NN2_144"
        SQLSTR = SQLSTR & ",tb1.NN2_145 As tb1_NN2_145"
        SQLSTR = SQLSTR & ",tb1.NN2_150 As tb1_NN2_150"
        SQLSTR = SQLSTR & ",tb1.NN2_151 As tb1_NN2_151"
        SQLSTR = SQLSTR & ",tb1.NN2_152 As tb1_NN2_152"
        SQLSTR = SQLSTR & ",tb1.NN2_153 As tb1_NN2_153"
        SQLSTR = SQLSTR & ",tb1.NN2_154 As tb1_NN2_154"
        SQLSTR = SQLSTR & ",tb1.NN2_155 As tb1_NN2_155"
        SQLSTR = SQLSTR & ",tb1.NN2_160 As tb1_NN2_160"
        SQLSTR = SQLSTR & ",tb1.NN2_161 As tb1_NN2_161"
        SQLSTR = SQLSTR & ",tb1.NN2_162 As tb1_NN2_162"
        SQLSTR = SQLSTR & ",tb1.NN2_163 As tb1_NN2_163"
        SQLSTR = SQLSTR & ",tb1.NN2_164 As tb1_NN2_164"
        SQLSTR = SQLSTR & ",tb1.NN2_165 As tb1_NN2_165"
        SQLSTR = SQLSTR & ",tb1.NN2_170 As tb1_NN2_170"
        SQLSTR = SQLSTR & ",tb1.NN2_171 As tb1_NN2_171"
        SQLSTR = SQLSTR & ",tb1.NN2_172 As tb1_NN2_172"
        SQLSTR = SQLSTR & ",tb1.NN2_173 As tb1_NN2_173"
        SQLSTR = SQLSTR & ",tb1.NN2_174 As tb1_NN2_174"
        SQLSTR = SQLSTR & ",tb1.NN2_175 As tb1_NN2_175"
        SQLSTR = SQLSTR & ",tb1.NN2_180 As tb1_NN2_180"
        SQLSTR = SQLSTR & ",tb1.NN2_181 As tb1_NN2_181"
        SQLSTR = SQLSTR & ",tb1.NN2_182 As tb1_NN2_182"
        SQLSTR = SQLSTR & ",tb1.NN2_183 As tb1_NN2_183"
        SQLSTR = SQLSTR & ",tb1.NN2_184 As tb1_NN2_184"
        SQLSTR = SQLSTR & ",tb1.NN2_185 As tb1_NN2_185"
        SQLSTR = SQLSTR & ",tb1.NN2_191 As tb1_NN2_191"
        SQLSTR = SQLSTR & ",tb1.NN2_192 As tb1_NN2_192"
        SQLSTR = SQLSTR & ",tb1.NN2_193 As tb1_NN2_193"
        SQLSTR = SQLSTR & ",tb1.NN2_194 As tb1_NN2_194"
        SQLSTR = SQLSTR & ",tb1.NN2_195 As tb1_NN2_195"

        SQLSTR = SQLSTR & " from N02_01 As tb1 "

        ' Quotes in g年月 are doubled so the month stays one SQL string literal; the integer
        ' parameters are concatenated directly because they can only hold digits.
        SQLSTR = SQLSTR & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' "
        SQLSTR = SQLSTR & "  and   tb1.TCD=" & g都道府県番号
        SQLSTR = SQLSTR & " AND tb1.HCD=" & g保険者番号
        SQLSTR = SQLSTR & " AND tb1.DIV=4"
        SQLSTR = SQLSTR & " AND tb1.区分=" & g保険者区分

        ' Sorting by NENDO keeps the appended lines in ascending year order within this call's
        ' output.
        SQLSTR = SQLSTR & " ORDER BY NENDO ASC "

        N下2CSV04 = False

        ' Existence is checked before opening because opening in append mode creates the file. The
        ' cleanup in Finally needs to know whether this call created it.
        Dim bExists = System.IO.File.Exists(pPATH)

        ' Append mode lets repeated calls add to one file. Code page 932 writes the text as
        ' Shift_JIS.
        Dim objWriter As New System.IO.StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        ENDFlag = True
        Try

            ' OUTCNT is a class field, not a local. It is reset per call so that Finally adds only
            ' this call's count to TANCNT.
            OUTCNT = 0

            rs = db.ExecuteSql2(SQLSTR)

            ' With no matching rows, the loop is skipped and nothing is written. Finally then
            ' decides whether to delete the file.
            If rs.HasRows Then
                Dim tb1_NENDO As Date
                Dim tb1_TCD As String
                Dim tb1_DIV As String
                Dim tb1_OUT_KBN As String

                Do While rs.Read

                    tb1_NENDO = rs("tb1_NENDO")
                    tb1_DIV = rs("tb1_DIV")

                    tb1_OUT_KBN = If(rs("tb1_区分") = 0, 1, rs("tb1_区分"))

                    WK1 = ""

                    WK1 = WK1 & """" & GetWareki(rs("tb1_NENDO")).Substring(5, 2) & """"
                    WK1 = WK1 & ",""" & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) & """"
                    ' Codes are parsed and zero-padded: a TCD of 7 becomes "07" and an HCD of 5
                    ' becomes "005".
                    WK1 = WK1 & "," & Integer.Parse(rs("tb1_TCD")).ToString("00")
                    WK1 = WK1 & "," & Integer.Parse(rs("tb1_HCD")).ToString("000")

                    WK1 = WK1 & ",""N" & tb1_OUT_KBN & "2"""

                    WK1 = WK1 & "," & 4

                    WK1 = WK1 & ",""計"""

                    ' Numeric columns are appended unquoted through implicit string conversion,
                    ' which Option Strict Off allows.
                    WK1 = WK1 & "," & rs("tb1_NN2_101")
                    WK1 = WK1 & "," & rs("tb1_NN2_102")
                    WK1 = WK1 & "," & rs("tb1_NN2_103")
                    WK1 = WK1 & "," & rs("tb1_NN2_104")
                    WK1 = WK1 & "," & rs("tb1_NN2_105")

                    ' Columns ending in 0 (110 through 180) are written as quoted text, and each
                    ' is followed by five unquoted values from the same group, such as 111–115.
                    WK1 = WK1 & ",""" & rs("tb1_NN2_110") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_111")
                    WK1 = WK1 & "," & rs("tb1_NN2_112")
                    WK1 = WK1 & "," & rs("tb1_NN2_113")
                    WK1 = WK1 & "," & rs("tb1_NN2_114")
                    WK1 = WK1 & "," & rs("tb1_NN2_115")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_120") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_121")
                    WK1 = WK1 & "," & rs("tb1_NN2_122")
                    WK1 = WK1 & "," & rs("tb1_NN2_123")
                    WK1 = WK1 & "," & rs("tb1_NN2_124")
                    WK1 = WK1 & "," & rs("tb1_NN2_125")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_130") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_131")
                    WK1 = WK1 & "," & rs("tb1_NN2_132")
                    WK1 = WK1 & "," & rs("tb1_NN2_133")
                    WK1 = WK1 & "," & rs("tb1_NN2_134")
                    WK1 = WK1 & "," & rs("tb1_NN2_135")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_140") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_141")
                    WK1 = WK1 & "," & rs("tb1_NN2_142")
                    WK1 = WK1 & "," & rs("tb1_NN2_143")
                    WK1 = WK1 & "," & rs("tb1_NN2_144")
                    WK1 = WK1 & "," & rs("tb1_NN2_145")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_150") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_151")
                    WK1 = WK1 & "," & rs("tb1_NN2_152")
                    WK1 = WK1 & "," & rs("tb1_NN2_153")
                    WK1 = WK1 & "," & rs("tb1_NN2_154")
                    WK1 = WK1 & "," & rs("tb1_NN2_155")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_160") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_161")
                    WK1 = WK1 & "," & rs("tb1_NN2_162")
                    WK1 = WK1 & "," & rs("tb1_NN2_163")
                    WK1 = WK1 & "," & rs("tb1_NN2_164")
                    WK1 = WK1 & "," & rs("tb1_NN2_165")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_170") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_171")
                    WK1 = WK1 & "," & rs("tb1_NN2_172")
                    WK1 = WK1 & "," & rs("tb1_NN2_173")
                    WK1 = WK1 & "," & rs("tb1_NN2_174")
                    WK1 = WK1 & "," & rs("tb1_NN2_175")

                    WK1 = WK1 & ",""" & rs("tb1_NN2_180") & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_181")
                    WK1 = WK1 & "," & rs("tb1_NN2_182")
                    WK1 = WK1 & "," & rs("tb1_NN2_183")
                    WK1 = WK1 & "," & rs("tb1_NN2_184")
                    WK1 = WK1 & "," & rs("tb1_NN2_185")

                    ' The last group has no label column, so the literal "合計" is written in that
                    ' position before values 191–195.
                    WK1 = WK1 & ",""" & "合計" & """"

                    WK1 = WK1 & "," & rs("tb1_NN2_191")
                    WK1 = WK1 & "," & rs("tb1_NN2_192")
                    WK1 = WK1 & "," & rs("tb1_NN2_193")
                    WK1 = WK1 & "," & rs("tb1_NN2_194")
                    WK1 = WK1 & "," & rs("tb1_NN2_195")

                    ' The finished line passes through CNM_CUT before it is written, so the file
                    ' holds CNM_CUT's result rather than WK1 itself.
                    objWriter.WriteLine(CNM_CUT(WK1))

                    OUTCNT += 1

                Loop
            End If

            objWriter.Close()
            ENDFlag = False

        Catch ex As Exception

            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. Finally still runs before the exception propagates.
            Throw New Exception("N下2CSV04 " & ex.Message, ex)

        Finally

            If ENDFlag Then
                objWriter.Close()
            End If

            ' A file that this call created but never wrote to is removed, so an empty export
            ' leaves no file behind. In every other case, this call's line count is added to the
            ' running total TANCNT.
            If OUTCNT = 0 And bExists = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If

            ' The reader is disposed last, after file cleanup, and only if ExecuteSql2 returned
            ' one.
            If rs IsNot Nothing Then rs.Dispose()

        End Try

        N下2CSV04 = True

    End Function

End Class
End Namespace
