' Appends CSV lines in Shift JIS to a file for two summary tables, reading rows through the shared
' db object. Both functions follow the same sequence: build a SELECT filtered by month, prefecture
' code, insurer code, a fixed DIV value and a category; open the target file for appending; write
' one line per row through CNM_CUT; then close. They share the class-level counters OUTCNT, reset
' on each call to the number of lines that call wrote, and TANCNT, which accumulates across calls.
' A file that did not exist before a call and received no lines from it is deleted again.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '総件数

#Region "せん孔（治癒・中止）CSV 2-1"

    ''' <summary>
    ''' Writes one line per N01_01 row with DIV 2 that matches the given month, prefecture, insurer
    ''' and category. Each line holds key columns, a 計 block, eight labelled five-value blocks and a
    ''' final 合計 block. It returns True whenever it finishes, and failures surface as exceptions.
    ''' </summary>
    Public Function N下1CSV02(ByVal pPATH As String,
                          ByVal g年度 As String,
                          ByVal g年月 As String,
                          ByVal g都道府県番号 As Integer,
                          ByVal g保険者番号 As Integer,
                          ByVal g保険者区分 As Integer) As Boolean

        Dim iRtn As Boolean

        Dim fs As System.IO.StreamWriter = Nothing   '追加オープン

        Dim Sql As String = ""

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sRec As String = ""

        Dim reccnt As Long = 0

        Dim flg As Boolean = False

        ' The tb1_ aliases are the names the loop reads back, so renaming an alias here means
        ' changing the matching rs(...) lookup as well.
        Sql = "select "
        Sql += " tb1.NENDO As tb1_NENDO"
        Sql += ",tb1.TUKI As tb1_TUKI"
        Sql += ",tb1.TCD As tb1_TCD"
        Sql += ",tb1.HCD As tb1_HCD"
        Sql += ",tb1.DIV As tb1_DIV"
        Sql += ",tb1.区分 As tb1_区分"
        Sql += ",tb1.NN1_101 As tb1_NN1_101"
        Sql += ",tb1.NN1_102 As tb1_NN1_102"
        Sql += ",tb1.NN1_103 As tb1_NN1_103"
        Sql += ",tb1.NN1_104 As tb1_NN1_104"
        Sql += ",tb1.NN1_105 As tb1_NN1_105"

        Sql += ",tb1.NN1_110 As tb1_NN1_110"
        Sql += ",tb1.NN1_111 As tb1_NN1_111"
        Sql += ",tb1.NN1_112 As tb1_NN1_112"
        Sql += ",tb1.NN1_113 As tb1_NN1_113"
        Sql += ",tb1.NN1_114 As tb1_NN1_114"
        Sql += ",tb1.NN1_115 As tb1_NN1_115"

        Sql += ",tb1.NN1_120 As tb1_NN1_120"
        Sql += ",tb1.NN1_121 As tb1_NN1_121"
        Sql += ",tb1.NN1_122 As tb1_NN1_122"
        Sql += ",tb1.NN1_123 As tb1_NN1_123"
        Sql += ",tb1.NN1_124 As tb1_NN1_124"
        Sql += ",tb1.NN1_125 As tb1_NN1_125"

        Sql += ",tb1.NN1_130 As tb1_NN1_130"
        Sql += ",tb1.NN1_131 As tb1_NN1_131"
        Sql += ",tb1.NN1_132 As tb1_NN1_132"
        Sql += ",tb1.NN1_133 As tb1_NN1_133"
        Sql += ",tb1.NN1_134 As tb1_NN1_134"
        Sql += ",tb1.NN1_135 As tb1_NN1_135"

        Sql += ",tb1.NN1_140 As tb1_NN1_140"
        Sql += ",tb1.NN1_141 As tb1_NN1_141"
        Sql += ",tb1.NN1_142 As tb1_NN1_142"
        Sql += ",tb1.NN1_143 As tb1_NN1_143"
        Sql += ",tb1.NN1_144 As tb1_NN1_144"
        Sql += ",tb1.NN1_145 As tb1_NN1_145"

        Sql += ",tb1.NN1_150 As tb1_NN1_150"
        Sql += ",tb1.NN1_151 As tb1_NN1_151"
        Sql += ",tb1.NN1_152 As tb1_NN1_152"
        Sql += ",tb1.NN1_153 As tb1_NN1_153"
        Sql += ",tb1.NN1_154 As tb1_NN1_154"
        Sql += ",tb1.NN1_155 As tb1_NN1_155"

        Sql += ",tb1.NN1_160 As tb1_NN1_160"
        Sql += ",tb1.NN1_161 As tb1_NN1_161"
        Sql += ",tb1.NN1_162 As tb1_NN1_162"
        Sql += ",tb1.NN1_163 As tb1_NN1_163"
        Sql += ",tb1.NN1_164 As tb1_NN1_164"
        Sql += ",tb1.NN1_165 As tb1_NN1_165"

        Sql += ",tb1.NN1_170 As tb1_NN1_170"
        Sql += ",tb1.NN1_171 As tb1_NN1_171"
        Sql += ",tb1.NN1_172 As tb1_NN1_172"
        Sql += ",tb1.NN1_173 As tb1_NN1_173"
        Sql += ",tb1.NN1_174 As tb1_NN1_174"
        Sql += ",tb1.NN1_175 As tb1_NN1_175"

        Sql += ",tb1.NN1_180 As tb1_NN1_180"
        Sql += ",tb1.NN1_181 As tb1_NN1_181"
        Sql += ",tb1.NN1_182 As tb1_NN1_182"
        Sql += ",tb1.NN1_183 As tb1_NN1_183"
        Sql += ",tb1.NN1_184 As tb1_NN1_184"
        Sql += ",tb1.NN1_185 As tb1_NN1_185"

        Sql += ",tb1.NN1_191 As tb1_NN1_191"
        Sql += ",tb1.NN1_192 As tb1_NN1_192"
        Sql += ",tb1.NN1_193 As tb1_NN1_193"
        Sql += ",tb1.NN1_194 As tb1_NN1_194"
        Sql += ",tb1.NN1_195 As tb1_NN1_195"

        Sql += " from N01_01 As tb1 "
        ' Only the month is embedded as a quoted literal, with each single quote doubled. The
        ' three Integer parameters are concatenated as plain numbers, and DIV is fixed at 2 for
        ' this table.
        Sql += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=2 AND tb1.区分=" & g保険者区分
        ' Lines for the same month come out ordered by processing year, oldest first.
        Sql += " ORDER BY NENDO ASC "

        iRtn = False

        ' This check has to come before the writer is created, because opening with append=True
        ' creates the file. If it were done after opening, Finally would treat the new file as
        ' pre-existing and never delete it.
        Dim exists As Boolean = System.IO.File.Exists(pPATH)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) 'Shift JIS
        ' The writer is opened outside the Try. An error here is therefore not prefixed by the
        ' Catch, and the Finally cleanup does not run.
        fs = New System.IO.StreamWriter(pPATH, True, enc)
        ' flg stays True while the writer is open, so Finally closes it only if the normal Close
        ' was not reached.
        flg = True

        Try
            ' OUTCNT is class-level state. It is reset here, counts only this call's lines, and is
            ' added to TANCNT in Finally.
            OUTCNT = 0

            '----------------------------------------------------------------------------
            rs = db.ExecuteSql2(Sql)

            ' With no rows, nothing is written and OUTCNT stays 0, which lets Finally remove a
            ' file this call created.
            If rs.HasRows Then

                Dim 年度 As Integer
                Dim 区分 As String
                Dim sKUBUN As Integer
                Dim sMEISAI As String
                Dim sKOUMOKU As String
                '年度 
                Dim sNendo As Date
                Dim sDIV As String

                Dim i As Integer

                Dim hcdstr As String = ""
                Dim tmpInsCnt As String = ""
                Dim tmpInsName As String = ""

                ' Each row yields exactly one line. Fields are comma-separated, with text fields
                ' in double quotes and numbers bare.
                While rs.Read

                    sNendo = rs("tb1_NENDO")
                    sDIV = rs("tb1_DIV")
                    区分 = If(rs("tb1_区分") = 0, 1, rs("tb1_区分"))    '2014/07/01 RECEIPTとの区分変換 --------------

                    Dim suu3 As Integer = 0
                    Dim suu4 As Integer = 0

                    Dim sYear As String = ""
                    Dim sMonth As String = ""

                    sRec = ""
                    ' The year and month fields are slices starting at character index 5 of what
                    ' GetWareki and GetWarekiYM return, two and four characters long. A shorter
                    ' result makes Substring throw, and the Catch wraps that error.
                    sRec &= """" & GetWareki(rs("tb1_NENDO")).Substring(5, 2) & """"           '【処理年度】
                    sRec &= ",""" & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) & """"        '【診療年月】

                    ' The codes are zero-padded, so TCD 5 becomes 05 and HCD 7 becomes 007.
                    ' Integer.Parse throws if the column value cannot be read as an integer.
                    sRec &= "," & Integer.Parse(rs("tb1_TCD")).ToString("00")                 '【都道府県】
                    sRec &= "," & Integer.Parse(rs("tb1_HCD")).ToString("000")                '【保険者番号】
                    ' 区分 was mapped so that 0 becomes 1. Categories 0 and 1 therefore both produce
                    ' the table label "N11", while 2 produces "N21".
                    sRec &= ",""" & "N" & 区分 & "1" & """"                                    '【表№】
                    ' The row number is the constant 2 here, and N下1CSV03 writes 3, which keeps
                    ' the two kinds of line apart in a shared file.
                    sRec &= "," & 2                                                           '【行№】


                    ' The fixed label 計 heads the first block of five values, taken from NN1_101
                    ' through NN1_105.
                    sRec &= ",""" & "計" & """"

                    ' Values are joined as they come from the reader. VB's & operator turns a
                    ' DBNull column into an empty field, so the number of commas per line stays
                    ' the same.
                    sRec &= "," & rs("tb1_NN1_101")              '請求件数
                    sRec &= "," & rs("tb1_NN1_102")              '請求日数
                    sRec &= "," & rs("tb1_NN1_103")              '請求金額
                    sRec &= "," & rs("tb1_NN1_104")              '決定件数
                    sRec &= "," & rs("tb1_NN1_105")              '決定金額


                    ' Each of the eight blocks that follow is a quoted label from the column
                    ' ending in 0, then the five values from the columns ending in 1 to 5. For
                    ' example, the first block is NN1_110, then NN1_111 to NN1_115.
                    sRec &= ",""" & rs("tb1_NN1_110") & """"              '１）神経系
                    sRec &= "," & rs("tb1_NN1_111")              '１）請求件数
                    sRec &= "," & rs("tb1_NN1_112")              '１）請求日数
                    sRec &= "," & rs("tb1_NN1_113")              '１）請求金額
                    sRec &= "," & rs("tb1_NN1_114")              '１）決定件数
                    sRec &= "," & rs("tb1_NN1_115")              '１）決定金額

                    sRec &= ",""" & rs("tb1_NN1_120") & """"              '２）姿勢及び歩行の異常
                    sRec &= "," & rs("tb1_NN1_121")              '２）請求件数
                    sRec &= "," & rs("tb1_NN1_122")              '２）請求日数
                    sRec &= "," & rs("tb1_NN1_123")              '２）請求金額
                    sRec &= "," & rs("tb1_NN1_124")              '２）決定件数
                    sRec &= "," & rs("tb1_NN1_125")              '２）決定金額

                    sRec &= ",""" & rs("tb1_NN1_130") & """"              '３）骨・関節の異常
                    sRec &= "," & rs("tb1_NN1_131")              '３）請求件数
                    sRec &= "," & rs("tb1_NN1_132")              '３）請求日数
                    sRec &= "," & rs("tb1_NN1_133")              '３）請求金額
                    sRec &= "," & rs("tb1_NN1_134")              '３）決定件数
                    sRec &= "," & rs("tb1_NN1_135")              '３）決定金額

                    sRec &= ",""" & rs("tb1_NN1_140") & """"              '４）精神及び情緒障害
                    sRec &= "," & rs("tb1_NN1_141")              '４）請求件数
                    sRec &= "," & rs("tb1_NN1_142")              '４）請求日数
                    sRec &= "," & rs("tb1_NN1_143")              '４）請求金額
                    sRec &= "," & rs("tb1_NN1_144")              '４）決定件数
                    sRec &= "," & rs("tb1_NN1_145")              '４）決定金額

                    sRec &= ",""" & rs("tb1_NN1_150") & """"              '５）胸部疾患
                    sRec &= "," & rs("tb1_NN1_151")              '５）請求件数
                    sRec &= "," & rs("tb1_NN1_152")              '５）請求日数
                    sRec &= "," & rs("tb1_NN1_153")              '５）請求金額
                    sRec &= "," & rs("tb1_NN1_154")              '５）決定件数
                    sRec &= "," & rs("tb1_NN1_155")              '５）決定金額

                    sRec &= ",""" & rs("tb1_NN1_160") & """"              '６）心臓障害
                    sRec &= "," & rs("tb1_NN1_161")              '６）請求件数
                    sRec &= "," & rs("tb1_NN1_162")              '６）請求日数
                    sRec &= "," & rs("tb1_NN1_163")              '６）請求金額
                    sRec &= "," & rs("tb1_NN1_164")              '６）決定件数
                    sRec &= "," & rs("tb1_NN1_165")              '６）決定金額

                    sRec &= ",""" & rs("tb1_NN1_170") & """"              '７）腎臓疾患
                    sRec &= "," & rs("tb1_NN1_171")              '７）請求件数
                    sRec &= "," & rs("tb1_NN1_172")              '７）請求日数
                    sRec &= "," & rs("tb1_NN1_173")              '７）請求金額
                    sRec &= "," & rs("tb1_NN1_174")              '７）決定件数
                    sRec &= "," & rs("tb1_NN1_175")              '７）決定金額

                    sRec &= ",""" & rs("tb1_NN1_180") & """"              '８）その他
                    sRec &= "," & rs("tb1_NN1_181")              '８）請求件数
                    sRec &= "," & rs("tb1_NN1_182")              '８）請求日数
                    sRec &= "," & rs("tb1_NN1_183")              '８）請求金額
                    sRec &= "," & rs("tb1_NN1_184")              '８）決定件数
                    sRec &= "," & rs("tb1_NN1_185")              '８）決定金額

                    ' The last block uses the fixed label 合計 rather than a column value. It has no
                    ' column ending in 0 and starts at NN1_191.
                    sRec &= ",""合計"""
                    sRec &= "," & rs("tb1_NN1_191")              '合計）請求件数
                    sRec &= "," & rs("tb1_NN1_192")              '合計）請求日数
                    sRec &= "," & rs("tb1_NN1_193")              '合計）請求金額
                    sRec &= "," & rs("tb1_NN1_194")              '合計）決定件数
                    sRec &= "," & rs("tb1_NN1_195")              '合計）決定金額

                    'レコード出力 カット
                    fs.WriteLine(CNM_CUT(sRec))
                    ' The count is taken after the write, so a row whose write throws is not
                    ' counted.
                    OUTCNT += 1
                End While

            End If

            ' Closing here flushes the buffered text, and clearing flg stops Finally from closing
            ' the writer a second time.
            fs.Close() : flg = False
        Catch oExcept As Exception
            ' The error is rethrown with the function name prefixed and the original kept as
            ' InnerException, so the caller can tell which exporter failed.
            Throw New Exception("N下1CSV02 " & oExcept.Message, oExcept)
        Finally
            ' Finally runs on both success and failure. After an exception the writer may still be
            ' open, and it is closed here.
            If flg = True Then fs.Close()
            ' The file is deleted only when all three conditions hold: this call wrote no line, no
            ' file existed before the call, and one exists now. Otherwise OUTCNT is added to
            ' TANCNT, and after an exception that is a partial count.
            If OUTCNT = 0 And exists = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last, after the file decision, whether or not the query
            ' succeeded.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' This line is reached only when no exception escaped, so a returned value is always True.
        iRtn = True
        Return iRtn
    End Function

#End Region

#Region "せん孔（不受診）CSV 2-3"

    ''' <summary>
    ''' Follows the same steps as N下1CSV02 but reads N01_05 with DIV 5. Each line has only the key
    ''' columns, the label 大合計 and one five-value block from NN1_501 through NN1_505.
    ''' </summary>
    Public Function N下1CSV03(ByVal pPATH As String,
                          ByVal g年度 As String,
                          ByVal g年月 As String,
                          ByVal g都道府県番号 As Integer,
                          ByVal g保険者番号 As Integer,
                          ByVal g保険者区分 As Integer) As Boolean

        Dim iRtn As Boolean

        Dim fs As System.IO.StreamWriter = Nothing   '追加オープン

        Dim Sql As String = ""

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sRec As String = ""

        Dim reccnt As Long = 0

        Dim flg As Boolean = False

        Sql = "select "
        Sql += " tb1.NENDO As tb1_NENDO"
        Sql += ",tb1.TUKI As tb1_TUKI"
        Sql += ",tb1.TCD As tb1_TCD"
        Sql += ",tb1.HCD As tb1_HCD"
        Sql += ",tb1.DIV As tb1_DIV"
        Sql += ",tb1.区分 As tb1_区分"
        Sql += ",tb1.NN1_501 As tb1_NN1_501"
        Sql += ",tb1.NN1_502 As tb1_NN1_502"
        Sql += ",tb1.NN1_503 As tb1_NN1_503"
        Sql += ",tb1.NN1_504 As tb1_NN1_504"
        Sql += ",tb1.NN1_505 As tb1_NN1_505"

        Sql += " from N01_05 As tb1 "
        ' The filter matches N下1CSV02 apart from DIV being 5, and the month gets the same
        ' single-quote doubling.
        Sql += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=5 AND tb1.区分=" & g保険者区分
        Sql += " ORDER BY NENDO ASC "

        iRtn = False

        ' As in N下1CSV02, this check is taken before opening so that a file created by this call
        ' can be recognised and removed if it stays empty.
        Dim exists As Boolean = System.IO.File.Exists(pPATH)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) 'Shift JIS
        fs = New System.IO.StreamWriter(pPATH, True, enc)
        flg = True

        Try
            OUTCNT = 0

            '----------------------------------------------------------------------------
            rs = db.ExecuteSql2(Sql)

            If rs.HasRows Then

                Dim 年度 As Integer
                Dim 区分 As String
                Dim sKUBUN As Integer
                Dim sMEISAI As String
                Dim sKOUMOKU As String
                '年度 
                Dim sNendo As Date
                Dim sDIV As String

                Dim i As Integer

                Dim hcdstr As String = ""
                Dim tmpInsCnt As String = ""
                Dim tmpInsName As String = ""

                While rs.Read

                    sNendo = rs("tb1_NENDO")
                    sDIV = rs("tb1_DIV")
                    区分 = If(rs("tb1_区分") = 0, 1, rs("tb1_区分"))    '2014/07/01 RECEIPTとの区分変換 --------------

                    Dim suu3 As Integer = 0
                    Dim suu4 As Integer = 0

                    Dim sYear As String = ""
                    Dim sMonth As String = ""

                    sRec = ""
                    sRec &= """" & GetWareki(rs("tb1_NENDO")).Substring(5, 2) & """"           '【処理年度】
                    sRec &= ",""" & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) & """"        '【診療年月】

                    sRec &= "," & Integer.Parse(rs("tb1_TCD")).ToString("00")                 '【都道府県】
                    sRec &= "," & Integer.Parse(rs("tb1_HCD")).ToString("000")                '【保険者番号】
                    ' The table label follows the same 区分 rule as above, so category 0 or 1 gives
                    ' "N11".
                    sRec &= ",""" & "N" & 区分 & "1" & """"                                    '【表№】
                    ' Row number 3 marks these lines apart from the row-2 lines that N下1CSV02
                    ' writes with the same key columns.
                    sRec &= "," & 3                                                           '【行№】

                    sRec &= ",""" & "大合計" & """"                                           '【病類】


                    ' This block has the same order as the first block of N下1CSV02: claim count,
                    ' days and amount, then decided count and amount.
                    sRec &= "," & rs("tb1_NN1_501")              '請求件数
                    sRec &= "," & rs("tb1_NN1_502")              '請求日数
                    sRec &= "," & rs("tb1_NN1_503")              '請求金額
                    sRec &= "," & rs("tb1_NN1_504")              '決定件数
                    sRec &= "," & rs("tb1_NN1_505")              '決定金額

                    'レコード出力 カット
                    fs.WriteLine(CNM_CUT(sRec))
                    ' OUTCNT was reset at the start of this call, so TANCNT grows by this table's
                    ' lines only.
                    OUTCNT += 1
                End While

            End If

            ' Close flushes the file, and clearing flg leaves nothing for Finally to close.
            fs.Close() : flg = False
        Catch oExcept As Exception
            Throw New Exception("N下1CSV03 " & oExcept.Message, oExcept)
        Finally
            If flg = True Then fs.Close()
            ' The same three-part rule applies: only a file this call created and left without
            ' lines is removed, and otherwise the count goes into TANCNT.
            If OUTCNT = 0 And exists = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' As in N下1CSV02, True is returned only on completion, and errors reach the caller as
        ' wrapped exceptions.
        iRtn = True
        Return iRtn
    End Function

#End Region

End Class
End Namespace
