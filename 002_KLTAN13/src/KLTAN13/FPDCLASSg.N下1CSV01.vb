' Appends one CSV line for each matching row of table N01_01 to a file. The rows are filtered by
' one month, prefecture code, insurer number and insurer category, with DIV fixed at 1. The query
' is built as a single string and read through the shared db helper. Each row becomes a mix of
' quoted and bare fields, passes through CNM_CUT and is written in code page 932. The class fields
' OUTCNT and TANCNT hold this call's line count and the running total, and a file this call
' created but left empty is deleted again.
Imports System.IO
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when it finishes and throws otherwise. The file is appended to, not
    ''' overwritten, so repeated calls with different filters build up one file.
    ''' </summary>
    Public Function N下1CSV01(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim rc As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim kan2 As String = ""
        ' Records whether the output file existed before the writer opened it; needed because
        ' opening in append mode creates a missing file.
        Dim FEXISTS As Boolean
        Dim IsOpend As Boolean = False

        sql = "select "
        'tb1
        sql += " tb1.NENDO As tb1_NENDO"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += ",tb1.TCD As tb1_TCD"
        sql += ",tb1.HCD As tb1_HCD"
        sql += ",tb1.DIV As tb1_DIV"
        sql += ",tb1.区分 As tb1_区分"

        'tb1
        sql += ",tb1.NN1_101 As tb1_NN1_101"
        sql += ",tb1.NN1_102 As tb1_NN1_102"
        sql += ",tb1.NN1_103 As tb1_NN1_103"
        sql += ",tb1.NN1_104 As tb1_NN1_104"
        sql += ",tb1.NN1_105 As tb1_NN1_105"
        sql += ",tb1.NN1_110 As tb1_NN1_110"
        sql += ",tb1.NN1_111 As tb1_NN1_111"
        sql += ",tb1.NN1_112 As tb1_NN1_112"
        sql += ",tb1.NN1_113 As tb1_NN1_113"
        sql += ",tb1.NN1_114 As tb1_NN1_114"
        sql += ",tb1.NN1_115 As tb1_NN1_115"
        sql += ",tb1.NN1_120 As tb1_NN1_120"
        sql += ",tb1.NN1_121 As tb1_NN1_121"
        sql += ",tb1.NN1_122 As tb1_NN1_122"
        sql += ",tb1.NN1_123 As tb1_NN1_123"
        sql += ",tb1.NN1_124 As tb1_NN1_124"
        sql += ",tb1.NN1_125 As tb1_NN1_125"
        sql += ",tb1.NN1_130 As tb1_NN1_130"
        sql += ",tb1.NN1_131 As tb1_NN1_131"
        sql += ",tb1.NN1_132 As tb1_NN1_132"
        sql += ",tb1.NN1_133 As tb1_NN1_133"
        sql += ",tb1.NN1_134 As tb1_NN1_134"
        sql += ",tb1.NN1_135 As tb1_NN1_135"
        sql += ",tb1.NN1_140 As tb1_NN1_140"
        sql += ",tb1.NN1_141 As tb1_NN1_141"
        sql += ",tb1.NN1_142 As tb1_NN1_142"
        sql += ",tb1.NN1_143 As tb1_NN1_143"
        sql += ",tb1.NN1_144 As tb1_NN1_144"
        sql += ",tb1.NN1_145 As tb1_NN1_145"
        sql += ",tb1.NN1_150 As tb1_NN1_150"
        sql += ",tb1.NN1_151 As tb1_NN1_151"
        sql += ",tb1.NN1_152 As tb1_NN1_152"
        sql += ",tb1.NN1_153 As tb1_NN1_153"
        sql += ",tb1.NN1_154 As tb1_NN1_154"
        sql += ",tb1.NN1_155 As tb1_NN1_155"
        sql += ",tb1.NN1_160 As tb1_NN1_160"
        sql += ",tb1.NN1_161 As tb1_NN1_161"
        sql += ",tb1.NN1_162 As tb1_NN1_162"
        sql += ",tb1.NN1_163 As tb1_NN1_163"
        sql += ",tb1.NN1_164 As tb1_NN1_164"
        sql += ",tb1.NN1_165 As tb1_NN1_165"
        sql += ",tb1.NN1_170 As tb1_NN1_170"
        sql += ",tb1.NN1_171 As tb1_NN1_171"
        sql += ",tb1.NN1_172 As tb1_NN1_172"
        sql += ",tb1.NN1_173 As tb1_NN1_173"
        sql += ",tb1.NN1_174 As tb1_NN1_174"
        sql += ",tb1.NN1_175 As tb1_NN1_175"
        sql += ",tb1.NN1_180 As tb1_NN1_180"
        sql += ",tb1.NN1_181 As tb1_NN1_181"
        sql += ",tb1.NN1_182 As tb1_NN1_182"
        sql += ",tb1.NN1_183 As tb1_NN1_183"
        sql += ",tb1.NN1_184 As tb1_NN1_184"
        sql += ",tb1.NN1_185 As tb1_NN1_185"
        sql += ",tb1.NN1_191 As tb1_NN1_191"
        sql += ",tb1.NN1_192 As tb1_NN1_192"
        sql += ",tb1.NN1_193 As tb1_NN1_193"
        sql += ",tb1.NN1_194 As tb1_NN1_194"
        sql += ",tb1.NN1_195 As tb1_NN1_195"

        sql += " from N01_01 As tb1 "

        ' Only the month text is quote-escaped; the three numeric filters are Integers and are
        ' joined in as plain digits.
        sql += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 AND tb1.区分=" & g保険者区分
        sql += " ORDER BY NENDO ASC "
        rc = False

        ' Checked before the StreamWriter is created, since its constructor creates a missing file
        ' and the cleanup could then not tell a new empty file from an existing one.
        FEXISTS = System.IO.File.Exists(pPATH)


        ' Code page 932 is Shift_JIS, so literals such as 計 are written in that encoding. The
        ' writer is opened outside the Try, so a failure to open escapes without the method-name
        ' prefix added in the Catch.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim sw2 As New StreamWriter(pPATH, True, enc)
        IsOpend = True


        Try

            ' Reset on each call so the Finally block adds only this call's lines to TANCNT.
            OUTCNT = 0

            dr = db.ExecuteSql2(sql)
            If (dr.HasRows) Then
                While (dr.Read = True)

                    Dim tb1_NENDO As Date = dr!tb1_NENDO
                    Dim tb1_DIV As String = dr!tb1_DIV
                    ' A category of 0 is written as 1, so the label below becomes N11; a category
                    ' of 2 gives N21.
                    Dim tb1_区分 As String = CStr(If(dr!tb1_区分 = 0, 1, dr!tb1_区分))
                    kan2 = ""
                    ' Takes two characters starting at index 5 of the string GetWareki returns; a
                    ' shorter string makes Substring throw and the whole call fails.
                    kan2 += """" & GetWareki(dr!tb1_NENDO).Substring(5, 2) & """"
                    kan2 += ",""" & GetWarekiYM(dr!tb1_TUKI).Substring(5, 4) & """"
                    ' Zero-padded codes: TCD 5 becomes 05 and HCD 7 becomes 007.
                    kan2 += "," & Integer.Parse(dr!tb1_TCD).ToString("00")
                    kan2 += "," & Integer.Parse(dr!tb1_HCD).ToString("000")
                    kan2 += ",""N" & tb1_区分 & "1"""
                    kan2 += "," & 1

                    kan2 += ",""計"""

                    kan2 += "," & dr!tb1_NN1_101
                    kan2 += "," & dr!tb1_NN1_102
                    kan2 += "," & dr!tb1_NN1_103
                    kan2 += "," & dr!tb1_NN1_104
                    kan2 += "," & dr!tb1_NN1_105

                    ' In each block of six, the first column (110 through 180) is wrapped in
                    ' double quotes and the other five are written bare.
                    kan2 += ",""" & dr!tb1_NN1_110 & """"
                    kan2 += "," & dr!tb1_NN1_111
                    kan2 += "," & dr!tb1_NN1_112
                    kan2 += "," & dr!tb1_NN1_113
                    kan2 += "," & dr!tb1_NN1_114
                    kan2 += "," & dr!tb1_NN1_115

                    kan2 += ",""" & dr!tb1_NN1_120 & """"
                    kan2 += "," & dr!tb1_NN1_121
                    kan2 += "," & dr!tb1_NN1_122
                    kan2 += "," & dr!tb1_NN1_123
                    kan2 += "," & dr!tb1_NN1_124
                    kan2 += "," & dr!tb1_NN1_125

                    kan2 += ",""" & dr!tb1_NN1_130 & """"
                    kan2 += "," & dr!tb1_NN1_131
                    kan2 += "," & dr!tb1_NN1_132
                    kan2 += "," & dr!tb1_NN1_133
                    kan2 += "," & dr!tb1_NN1_134
                    kan2 += "," & dr!tb1_NN1_135

                    kan2 += ",""" & dr!tb1_NN1_140 & """"
                    kan2 += "," & dr!tb1_NN1_141
                    kan2 += "," & dr!tb1_NN1_142
                    kan2 += "," & dr!tb1_NN1_143
                    kan2 += "," & dr!tb1_NN1_144
                    kan2 += "," & dr!tb1_NN1_145

                    kan2 += ",""" & dr!tb1_NN1_150 & """"
                    kan2 += "," & dr!tb1_NN1_151
                    kan2 += "," & dr!tb1_NN1_152
                    kan2 += "," & dr!tb1_NN1_153
                    kan2 += "," & dr!tb1_NN1_154
                    kan2 += "," & dr!tb1_NN1_155

                    kan2 += ",""" & dr!tb1_NN1_160 & """"
                    kan2 += "," & dr!tb1_NN1_161
                    kan2 += "," & dr!tb1_NN1_162
                    kan2 += "," & dr!tb1_NN1_163
                    kan2 += "," & dr!tb1_NN1_164
                    kan2 += "," & dr!tb1_NN1_165

                    kan2 += ",""" & dr!tb1_NN1_170 & """"
                    kan2 += "," & dr!tb1_NN1_171
                    kan2 += "," & dr!tb1_NN1_172
                    kan2 += "," & dr!tb1_NN1_173
                    kan2 += "," & dr!tb1_NN1_174
                    kan2 += "," & dr!tb1_NN1_175

                    kan2 += ",""" & dr!tb1_NN1_180 & """"
                    kan2 += "," & dr!tb1_NN1_181
                    kan2 += "," & dr!tb1_NN1_182
                    kan2 += "," & dr!tb1_NN1_183
                    kan2 += "," & dr!tb1_NN1_184
                    kan2 += "," & dr!tb1_NN1_185

                    ' A second literal label, written ahead of the closing block 191 to 195.
                    kan2 += ",""合計"""


                    kan2 += "," & dr!tb1_NN1_191
                    kan2 += "," & dr!tb1_NN1_192
                    kan2 += "," & dr!tb1_NN1_193
                    kan2 += "," & dr!tb1_NN1_194
                    kan2 += "," & dr!tb1_NN1_195


                    ' OUTCNT counts the lines actually written and later decides whether the file
                    ' is deleted.
                    sw2.WriteLine(CNM_CUT(kan2))
                    OUTCNT += 1

                End While
            End If

            ' Clearing IsOpend here stops the Finally block from closing the writer a second time
            ' on the normal path.
            sw2.Close()
            IsOpend = False


        Catch ex As Exception
            ' Adds the method name as a prefix and keeps the original exception as InnerException.
            Throw New Exception("N下1CSV01 " & ex.Message, ex)
        Finally
            ' IsOpend is still True here only when an exception interrupted the reading loop.
            If (IsOpend = True) Then sw2.Close()
            ' Deletes the file only when this call created it and wrote nothing, for example when
            ' a new path gets no matching rows. Otherwise OUTCNT is added to TANCNT, adding 0 for
            ' an existing file with no new rows.
            If (OUTCNT = 0) And (FEXISTS = False) And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' dr is still Nothing if ExecuteSql2 threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' Reached only without an exception, so callers never receive False.
        rc = True
        Return rc
    End Function

End Class
End Namespace
