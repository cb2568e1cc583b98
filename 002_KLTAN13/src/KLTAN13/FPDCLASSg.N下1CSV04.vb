' Exports rows of table N01_01 as CSV lines appended to a file encoded with code page 932
' (Japanese Shift-JIS). The rows match a month, prefecture number, insurer number, a fixed DIV of
' 3 and a category. The SQL is built as a string and run through db.ExecuteSql2. Each row becomes
' one comma-separated line that is passed through CNM_CUT before it is written. The counters
' OUTCNT and TANCNT are class state: OUTCNT counts this call's lines and is added to TANCNT unless
' the file is removed. A file this call created but left empty is deleted, and errors are rethrown
' with the method name prefixed.
Imports System.IO
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the export completes. Failures surface as exceptions, because the Catch
    ''' block rethrows rather than returning False.
    ''' </summary>
    Public Function N下1CSV04(ByVal pPATH As String, _
                             ByVal g年度 As String, _
                             ByVal g年月 As String, _
                             ByVal g都道府県番号 As Integer, _
                             ByVal g保険者番号 As Integer, _
                             ByVal g保険者区分 As Integer) As Boolean
        Dim READER As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""

        Dim wDATA As String = ""
        Dim SW As Boolean = False

        SQLSTR = "select "
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        SQLSTR += ",tb1.区分 As tb1_区分"
        SQLSTR += ",tb1.NN1_101 As tb1_NN1_101"
        SQLSTR += ",tb1.NN1_102 As tb1_NN1_102"
        SQLSTR += ",tb1.NN1_103 As tb1_NN1_103"
        SQLSTR += ",tb1.NN1_104 As tb1_NN1_104"
        SQLSTR += ",tb1.NN1_105 As tb1_NN1_105"
        SQLSTR += ",tb1.NN1_110 As tb1_NN1_110"
        SQLSTR += ",tb1.NN1_111 As tb1_NN1_111"
        SQLSTR += ",tb1.NN1_112 As tb1_NN1_112"
        SQLSTR += ",tb1.NN1_113 As tb1_NN1_113"
        SQLSTR += ",tb1.NN1_114 As tb1_NN1_114"
        SQLSTR += ",tb1.NN1_115 As tb1_NN1_115"
        SQLSTR += ",tb1.NN1_120 As tb1_NN1_120"
        SQLSTR += ",tb1.NN1_121 As tb1_NN1_121"
        SQLSTR += ",tb1.NN1_122 As tb1_NN1_122"
        SQLSTR += ",tb1.NN1_123 As tb1_NN1_123"
        SQLSTR += ",tb1.NN1_124 As tb1_NN1_124"
        SQLSTR += ",tb1.NN1_125 As tb1_NN1_125"
        SQLSTR += ",tb1.NN1_130 As tb1_NN1_130"
        SQLSTR += ",tb1.NN1_131 As tb1_NN1_131"
        SQLSTR += ",tb1.NN1_132 As tb1_NN1_132"
        SQLSTR += ",tb1.NN1_133 As tb1_NN1_133"
        SQLSTR += ",tb1.NN1_134 As tb1_NN1_134"
        SQLSTR += ",tb1.NN1_135 As tb1_NN1_135"
        SQLSTR += ",tb1.NN1_140 As tb1_NN1_140"
        SQLSTR += ",tb1.NN1_141 As tb1_NN1_141"
        SQLSTR += ",tb1.NN1_142 As tb1_NN1_142"
        SQLSTR += ",tb1.NN1_143 As tb1_NN1_143"
        SQLSTR += ",tb1.NN1_144 As tb1_NN1_144"
        SQLSTR += ",tb1.NN1_145 As tb1_NN1_145"
        SQLSTR += ",tb1.NN1_150 As tb1_NN1_150"
        SQLSTR += ",tb1.NN1_151 As tb1_NN1_151"
        SQLSTR += ",tb1.NN1_152 As tb1_NN1_152"
        SQLSTR += ",tb1.NN1_153 As tb1_NN1_153"
        SQLSTR += ",tb1.NN1_154 As tb1_NN1_154"
        SQLSTR += ",tb1.NN1_155 As tb1_NN1_155"
        SQLSTR += ",tb1.NN1_160 As tb1_NN1_160"
        SQLSTR += ",tb1.NN1_161 As tb1_NN1_161"
        SQLSTR += ",tb1.NN1_162 As tb1_NN1_162"
        SQLSTR += ",tb1.NN1_163 As tb1_NN1_163"
        SQLSTR += ",tb1.NN1_164 As tb1_NN1_164"
        SQLSTR += ",tb1.NN1_165 As tb1_NN1_165"
        SQLSTR += ",tb1.NN1_170 As tb1_NN1_170"
        SQLSTR += ",tb1.NN1_171 As tb1_NN1_171"
        SQLSTR += ",tb1.NN1_172 As tb1_NN1_172"
        SQLSTR += ",tb1.NN1_173 As tb1_NN1_173"
        SQLSTR += ",tb1.NN1_174 As tb1_NN1_174"
        SQLSTR += ",tb1.NN1_175 As tb1_NN1_175"
        SQLSTR += ",tb1.NN1_180 As tb1_NN1_180"
        SQLSTR += ",tb1.NN1_181 As tb1_NN1_181"
        SQLSTR += ",tb1.NN1_182 As tb1_NN1_182"
        SQLSTR += ",tb1.NN1_183 As tb1_NN1_183"
        SQLSTR += ",tb1.NN1_184 As tb1_NN1_184"
        SQLSTR += ",tb1.NN1_185 As tb1_NN1_185"
        SQLSTR += ",tb1.NN1_191 As tb1_NN1_191"
        SQLSTR += ",tb1.NN1_192 As tb1_NN1_192"
        SQLSTR += ",tb1.NN1_193 As tb1_NN1_193"
        SQLSTR += ",tb1.NN1_194 As tb1_NN1_194"
        SQLSTR += ",tb1.NN1_195 As tb1_NN1_195"

        SQLSTR += " from N01_01 As tb1 "

        ' The month string has each single quote doubled before it is embedded in a literal, so
        ' O'X becomes 'O''X'. The three integer arguments are concatenated as bare numbers.
        SQLSTR += "  where tb1.TUKI='" & g年月.Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分

        SQLSTR += " ORDER BY NENDO ASC "

        N下1CSV04 = False

        ' Existence is checked before the StreamWriter opens, because opening in append mode
        ' creates a missing file. The Finally block relies on this flag to know whether the file
        ' was new.
        Dim EXISTS As Boolean = File.Exists(pPATH)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode keeps any lines already in the file and adds this call's lines after them.
        Dim sw1 As New System.IO.StreamWriter(pPATH, True, enc)
        ' This flag marks the writer as still open. It is cleared after the normal close so that
        ' Finally only closes the writer when an exception skipped that close.
        SW = True

        Try

            ' OUTCNT is shared class state, reset here so it counts only the lines written by this
            ' call.
            OUTCNT = 0

            READER = db.ExecuteSql2(SQLSTR)
            If READER.HasRows = True Then

                While READER.Read

                    Dim 年度 As Date = READER("tb1_NENDO")

                    Dim 保険者区分 As String = READER("tb1_DIV")
                    ' A stored category of 0 is treated as 1, so the code field becomes "N11". A
                    ' category of 2 gives "N21".
                    Dim 区分 As String = If(READER("tb1_区分") = 0, 1, READER("tb1_区分"))

                    wDATA = ""
                    ' Takes two characters starting at index 5 of the GetWareki result. A result
                    ' shorter than 7 characters makes Substring throw, and the exception is
                    ' rethrown below.
                    wDATA &= """" & GetWareki(READER("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes four characters from index 5, so GetWarekiYM must return at least 9
                    ' characters.
                    wDATA &= ",""" & GetWarekiYM(READER("tb1_TUKI")).Substring(5, 4) & """"
                    ' The prefecture number is zero-padded to two digits (7 becomes "07") and the
                    ' insurer number to three (12 becomes "012"). Integer.Parse throws on a
                    ' non-integer value.
                    wDATA &= "," & Integer.Parse(READER("tb1_TCD")).ToString("00")
                    wDATA &= "," & Integer.Parse(READER("tb1_HCD")).ToString("000")
                    wDATA &= ",""N" & 区分 & "1"""
                    ' A constant 4 is written in this position on every line.
                    wDATA &= "," & 4 '列数 
                    ' Line layout: the quoted label "計" followed by columns 101–105. Then eight
                    ' groups for 110 to 180, where each x0 column is written in quotes and its
                    ' x1–x5 columns are written bare. The line ends with the literal "合計" and
                    ' columns 191–195.
                    wDATA &= ",""計"""
                    wDATA &= "," & READER("tb1_NN1_101")
                    wDATA &= "," & READER("tb1_NN1_102")
                    wDATA &= "," & READER("tb1_NN1_103")
                    wDATA &= "," & READER("tb1_NN1_104")
                    wDATA &= "," & READER("tb1_NN1_105")
                    wDATA &= ",""" & READER("tb1_NN1_110") & """"
                    wDATA &= "," & READER("tb1_NN1_111")
                    wDATA &= "," & READER("tb1_NN1_112")
                    wDATA &= "," & READER("tb1_NN1_113")
                    wDATA &= "," & READER("tb1_NN1_114")
                    wDATA &= "," & READER("tb1_NN1_115")
                    wDATA &= ",""" & READER("tb1_NN1_120") & """"
                    wDATA &= "," & READER("tb1_NN1_121")
                    wDATA &= "," & READER("tb1_NN1_122")
                    wDATA &= "," & READER("tb1_NN1_123")
                    wDATA &= "," & READER("tb1_NN1_124")
                    wDATA &= "," & READER("tb1_NN1_125")
                    wDATA &= ",""" & READER("tb1_NN1_130") & """"
                    wDATA &= "," & READER("tb1_NN1_131")
                    wDATA &= "," & READER("tb1_NN1_132")
                    wDATA &= "," & READER("tb1_NN1_133")
                    wDATA &= "," & READER("tb1_NN1_134")
                    wDATA &= "," & READER("tb1_NN1_135")
                    wDATA &= ",""" & READER("tb1_NN1_140") & """"
                    wDATA &= "," & READER("tb1_NN1_141")
                    wDATA &= "," & READER("tb1_NN1_142")
                    wDATA &= "," & READER("tb1_NN1_143")
                    wDATA &= "," & READER("tb1_NN1_144")
                    wDATA &= "," & READER("tb1_NN1_145")
                    wDATA &= ",""" & READER("tb1_NN1_150") & """"
                    wDATA &= "," & READER("tb1_NN1_151")
                    wDATA &= "," & READER("tb1_NN1_152")
                    wDATA &= "," & READER("tb1_NN1_153")
                    wDATA &= "," & READER("tb1_NN1_154")
                    wDATA &= "," & READER("tb1_NN1_155")
                    wDATA &= ",""" & READER("tb1_NN1_160") & """"
                    wDATA &= "," & READER("tb1_NN1_161")
                    wDATA &= "," & READER("tb1_NN1_162")
                    wDATA &= "," & READER("tb1_NN1_163")
                    wDATA &= "," & READER("tb1_NN1_164")
                    wDATA &= "," & READER("tb1_NN1_165")
                    wDATA &= ",""" & READER("tb1_NN1_170") & """"
                    wDATA &= "," & READER("tb1_NN1_171")
                    wDATA &= "," & READER("tb1_NN1_172")
                    wDATA &= "," & READER("tb1_NN1_173")
                    wDATA &= "," & READER("tb1_NN1_174")
                    wDATA &= "," & READER("tb1_NN1_175")
                    wDATA &= ",""" & READER("tb1_NN1_180") & """"
                    wDATA &= "," & READER("tb1_NN1_181")
                    wDATA &= "," & READER("tb1_NN1_182")
                    wDATA &= "," & READER("tb1_NN1_183")
                    wDATA &= "," & READER("tb1_NN1_184")
                    wDATA &= "," & READER("tb1_NN1_185")
                    wDATA &= ",""合計"""
                    wDATA &= "," & READER("tb1_NN1_191")
                    wDATA &= "," & READER("tb1_NN1_192")
                    wDATA &= "," & READER("tb1_NN1_193")
                    wDATA &= "," & READER("tb1_NN1_194")
                    wDATA &= "," & READER("tb1_NN1_195")

                    ' The complete line goes through CNM_CUT before it is written, and only
                    ' written lines are counted.
                    sw1.WriteLine(CNM_CUT(wDATA))
                    OUTCNT += 1

                End While
            End If
            ' Normal-path close, which flushes the buffered lines to disk.
            sw1.Close()

            SW = False

        Catch ex As Exception

            ' Keeps the original exception as InnerException and adds the method name to the
            ' message.
            Throw New Exception("N下1CSV04 " & ex.Message, ex)

        Finally

            If SW = True Then

                sw1.Close()

            End If

            ' The file is deleted only when it did not exist before this call and no line was
            ' written, which removes the empty file that opening the writer created. Rows already
            ' in a pre-existing file are never deleted. Otherwise TANCNT grows by OUTCNT, which on
            ' the exception path is the number of lines written before the failure.
            If (OUTCNT = 0 And EXISTS = False) And File.Exists(pPATH) = True Then

                File.Delete(pPATH)

            Else

                TANCNT += OUTCNT

            End If
            ' The reader is disposed after the writer is closed, on both the success path and the
            ' failure path.
            If READER IsNot Nothing Then READER.Dispose()
        End Try

        ' Reached only when no exception escaped the Try block.
        N下1CSV04 = True

    End Function

End Class
End Namespace
