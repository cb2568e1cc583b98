' Appends one CSV line for each row of table N02_01 that matches a single service month,
' prefecture, insurer and insurer category, with DIV fixed at 1, to the file at pPATH. Rows are
' read in ascending NENDO order, and each becomes a line of header columns followed by the NN2
' columns in column-number order, written in code page 932. The shared OUTCNT counter is reset to
' count this call's lines and is then added to TANCNT, unless nothing was written to a file this
' call created, in which case that empty file is deleted. Errors are rethrown with the function
' name prefixed to the message.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the export finishes, and every failure leaves through an exception
    ''' instead, so a caller never receives False.
    ''' </summary>
    Function N下2CSV01(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim BUF As String = ""
        Dim fs As System.IO.StreamWriter
        Dim blnFirst As Boolean = True
        Dim blnEXISTS As Boolean

        ' Each column gets a tb1_ alias, and the reader lookups below use those aliases, so any
        ' column added here must be read by the same alias.
        SQL = "select "
        SQL = SQL & " tb1.NENDO As tb1_NENDO"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & ",tb1.TCD As tb1_TCD"
        SQL = SQL & ",tb1.HCD As tb1_HCD"
        SQL = SQL & ",tb1.DIV As tb1_DIV"
        SQL = SQL & ",tb1.区分 As tb1_区分"

        SQL = SQL & ",tb1.NN2_101 As tb1_NN2_101"
        SQL = SQL & ",tb1.NN2_102 As tb1_NN2_102"
        SQL = SQL & ",tb1.NN2_103 As tb1_NN2_103"
        SQL = SQL & ",tb1.NN2_104 As tb1_NN2_104"
        SQL = SQL & ",tb1.NN2_105 As tb1_NN2_105"

        SQL = SQL & ",tb1.NN2_110 As tb1_NN2_110"
        SQL = SQL & ",tb1.NN2_111 As tb1_NN2_111"
        SQL = SQL & ",tb1.NN2_112 As tb1_NN2_112"
        SQL = SQL & ",tb1.NN2_113 As tb1_NN2_113"
        SQL = SQL & ",tb1.NN2_114 As tb1_NN2_114"
        SQL = SQL & ",tb1.NN2_115 As tb1_NN2_115"

        SQL = SQL & ",tb1.NN2_120 As tb1_NN2_120"
        SQL = SQL & ",tb1.NN2_121 As tb1_NN2_121"
        SQL = SQL & ",tb1.NN2_122 As tb1_NN2_122"
        SQL = SQL & ",tb1.NN2_123 As tb1_NN2_123"
        SQL = SQL & ",tb1.NN2_124 As tb1_NN2_124"
        SQL = SQL & ",tb1.NN2_125 As tb1_NN2_125"

        SQL = SQL & ",tb1.NN2_130 As tb1_NN2_130"
        SQL = SQL & ",tb1.NN2_131 As tb1_NN2_131"
        SQL = SQL & ",tb1.NN2_132 As tb1_NN2_132"
        SQL = SQL & ",tb1.NN2_133 As tb1_NN2_133"
        SQL = SQL & ",tb1.NN2_134 As tb1_NN2_134"
        SQL = SQL & ",tb1.NN2_135 As tb1_NN2_135"

        SQL = SQL & ",tb1.NN2_140 As tb1_NN2_140"
        SQL = SQL & ",tb1.NN2_141 As tb1_NN2_141"
        SQL = SQL & ",tb1.NN2_142 As tb1_NN2_142"
        SQL = SQL & ",tb1.NN2_143 As tb1_NN2_143"
        SQL = SQL & ",tb1.NN2_144 As tb1_NN2_144"
        SQL = SQL & ",tb1.NN2_145 As tb1_NN2_145"

        SQL = SQL & ",tb1.NN2_150 As tb1_NN2_150"
        SQL = SQL & ",tb1.NN2_151 As tb1_NN2_151"
        SQL = SQL & ",tb1.NN2_152 As tb1_NN2_152"
        SQL = SQL & ",tb1.NN2_153 As tb1_NN2_153"
        SQL = SQL & ",tb1.NN2_154 As tb1_NN2_154"
        SQL = SQL & ",tb1.NN2_155 As tb1_NN2_155"

        SQL = SQL & ",tb1.NN2_160 As tb1_NN2_160"
        SQL = SQL & ",tb1.NN2_161 As tb1_NN2_161"
        SQL = SQL & ",tb1.NN2_162 As tb1_NN2_162"
        SQL = SQL & ",tb1.NN2_163 As tb1_NN2_163"
        SQL = SQL & ",tb1.NN2_164 As tb1_NN2_164"
        SQL = SQL & ",tb1.NN2_165 As tb1_NN2_165"

        SQL = SQL & ",tb1.NN2_170 As tb1_NN2_170"
        SQL = SQL & ",tb1.NN2_171 As tb1_NN2_171"
        SQL = SQL & ",tb1.NN2_172 As tb1_NN2_172"
        SQL = SQL & ",tb1.NN2_173 As tb1_NN2_173"
        SQL = SQL & ",tb1.NN2_174 As tb1_NN2_174"
        SQL = SQL & ",tb1.NN2_175 As tb1_NN2_175"

        SQL = SQL & ",tb1.NN2_180 As tb1_NN2_180"
        SQL = SQL & ",tb1.NN2_181 As tb1_NN2_181"
        SQL = SQL & ",tb1.NN2_182 As tb1_NN2_182"
        SQL = SQL & ",tb1.NN2_183 As tb1_NN2_183"
        SQL = SQL & ",tb1.NN2_184 As tb1_NN2_184"
        SQL = SQL & ",tb1.NN2_185 As tb1_NN2_185"

        SQL = SQL & ",tb1.NN2_191 As tb1_NN2_191"
        SQL = SQL & ",tb1.NN2_192 As tb1_NN2_192"
        SQL = SQL & ",tb1.NN2_193 As tb1_NN2_193"
        SQL = SQL & ",tb1.NN2_194 As tb1_NN2_194"
        SQL = SQL & ",tb1.NN2_195 As tb1_NN2_195"

        SQL = SQL & " from N02_01 As tb1 "
        ' Only g年月 is written as a string literal, with its single quotes doubled so the value
        ' stays inside the quotes; the three Integer parameters are appended as plain numbers.
        SQL = SQL & "  where tb1.TUKI='" & g年月.Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 AND tb1.区分=" & g保険者区分
        SQL = SQL & " ORDER BY NENDO ASC "

        N下2CSV01 = False
        ' Existence is recorded before the writer opens the file, because the append-mode
        ' StreamWriter creates a missing file; the Finally block uses this flag to remove a file
        ' that this call created but wrote no lines to.
        blnEXISTS = System.IO.File.Exists(pPATH)

        ' Code page 932 is the Japanese Shift_JIS encoding, so the kanji literals 計 and 合計 are
        ' written in it; append set to True adds to existing content instead of replacing it.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        fs = New System.IO.StreamWriter(pPATH, True, enc)
        ' blnFirst stays True until the normal close below succeeds, so Finally closes the writer
        ' only when an exception skipped that close.
        blnFirst = True
        Try

            ' OUTCNT counts only this call's lines, and Finally then either adds it to TANCNT or
            ' uses it to decide whether to delete the file.
            OUTCNT = 0

            reader = db.ExecuteSql2(SQL)

            ' When there are no rows, nothing is written and OUTCNT stays 0, which leads to the
            ' deletion check in Finally.
            If reader.HasRows Then
                Do
                    If Not reader.Read() Then
                        Exit Do
                    End If
                    Dim dtNEN As Date = reader("tb1_NENDO")
                    Dim strDIV2 As String = reader("tb1_DIV")
                    ' A 区分 of 0 is written as 1 in the record identifier and any other value is
                    ' used as it is, so 区分 0 gives "N12" and 区分 2 gives "N22".
                    Dim strKBN As String = If(reader("tb1_区分") = 0, "1", reader("tb1_区分"))
                    BUF = ""
                    ' The year and month columns take fixed slices of the strings that GetWareki
                    ' and GetWarekiYM return: two characters from index 5, and four characters
                    ' from index 5. A shorter string makes Substring throw, which ends the export
                    ' through the Catch.
                    BUF = BUF & "" & chr(34) & GetWareki(reader("tb1_NENDO")).Substring(5, 2) & chr(34) 'ご指定の年度
                    BUF = BUF & "," & chr(34) & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4) & chr(34) '　サービス提供年月
                    ' TCD and HCD are parsed as integers and zero-padded, so TCD 5 is written as
                    ' 05 and HCD 12 as 012; a wider value keeps all its digits.
                    BUF = BUF & "," & Integer.Parse(reader("tb1_TCD")).ToString("00") '審査支払機関コード
                    BUF = BUF & "," & Integer.Parse(reader("tb1_HCD")).ToString("000") '保険者番号
                    BUF = BUF & "," & chr(34) & "N" & strKBN & "2" & chr(34) 'レコード識別情報 
                    ' The count column is always the constant 1 and the care-level column is
                    ' always the literal 計, whatever the row holds.
                    BUF = BUF & "," & 1 '件数
                    BUF = BUF & "," & chr(34) & "計" & chr(34) '要介護状態区分
                    BUF = BUF & "," & reader("tb1_NN2_101") '給付額－現物給付訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_102") '給付額－現物給付訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_103") '給付額－現物給付（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_104") '給付額－現物給付（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_105") '　給付額－現物給付（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    ' From this group on, the first value of each group is wrapped in double
                    ' quotes, while the other values, including all of 101–105, are written
                    ' without quotes.
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_110") & chr(34) 'サービス提供件数－現物給付訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_111") 'サービス提供件数－現物給付訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_112") 'サービス提供件数－現物給付（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_113") 'サービス提供件数－現物給付（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_114") 'サービス提供件数－現物給付（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_115") 'サービス提供件数－現物給付（みなし自費・騙し自費込み）訪問看護療養費
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_120") & chr(34) '単位数－現物給付訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_121") '単位数－現物給付訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_122") '単位数－現物給付（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_123") '単位数－現物給付（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_124") '単位数－現物給付（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_125") '単位数－現物給付（みなし自費・騙し自費込み）訪問看護療養費  
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_130") & chr(34) '実日数－現物給付訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_131") '実日数－現物給付訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_132") '実日数－現物給付（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_133") '実日数－現物給付（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_134") '実日数－現物給付（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_135") '実日数－現物給付（みなし自費・騙し自費込み）訪問看護療養費  
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_140") & chr(34) '実人員－現物給付訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_141") '実人員－現物給付訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_142") '実人員－現物給付（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_143") '実人員－現物給付（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_144") '実人員－現物給付（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_145") '実人員－現物給付（みなし自費・騙し自費込み）訪問看護療養費 
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_150") & chr(34) '給付額－償還払訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_151") '給付額－償還払訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_152") '給付額－償還払（みなし自費）訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_153") '給付額－償還払（みなし自費）訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_154") '給付額－償還払（現物給付対象サービスを含む居宅介護支援）訪問看護療養費 
                    BUF = BUF & "," & reader("tb1_NN2_155") '給付額－償還払（みなし自費・騙し自費込み）訪問看護療養費
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_160") & chr(34) '費用額－訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_161") '費用額－訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_162") '費用額－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_163") '費用額－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_164") '費用額－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_165") '費用額－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  

                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_170") & chr(34) 'サービス提供件数－訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_171") 'サービス提供件数－訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_172") 'サービス提供件数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_173") 'サービス提供件数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_174") 'サービス提供件数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_175") 'サービス提供件数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費 
                    BUF = BUF & "," & chr(34) & reader("tb1_NN2_180") & chr(34) '単位数－訪問看護療養費　予防給付
                    BUF = BUF & "," & reader("tb1_NN2_181") '単位数－訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_182") '単位数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_183") '単位数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_184") '単位数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_185") '単位数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  

                    ' The literal 合計 stands in as the quoted first column of the last group, which
                    ' reads only the five columns 191–195.
                    BUF = BUF & "," & chr(34) & "合計" & chr(34)
                    BUF = BUF & "," & reader("tb1_NN2_191") '実日数－訪問看護療養費　介護給付
                    BUF = BUF & "," & reader("tb1_NN2_192") '実日数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_193") '実日数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_194") '実日数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  
                    BUF = BUF & "," & reader("tb1_NN2_195") '実日数－訪問看護療養費（現物給付対象サービスを含む居宅介護支援）訪問看護療養費  

                    ' Each line passes through CNM_CUT before it is written, and each written line
                    ' adds one to OUTCNT.
                    fs.WriteLine(CNM_CUT(BUF))
                    OUTCNT += 1

                Loop
            End If
            ' Closing here flushes the buffered lines, and blnFirst is cleared only after the
            ' close returns.
            fs.Close()
            blnFirst = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the function name is
            ' added to the message so the failing export can be identified.
            Throw New Exception("N下2CSV01 " & ex.Message, ex)
        Finally

            If blnFirst Then
                fs.Close()
            End If

            ' The file is deleted only when all three conditions hold: no lines were written, it
            ' was absent before the call, and it exists now. A file that already existed is never
            ' deleted, even if it got no lines; in that case TANCNT gains 0.
            If (OUTCNT = 0) And (blnEXISTS = False) And (System.IO.File.Exists(pPATH) = True) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If

            ' The reader is disposed whether or not the loop finished; it is still Nothing if
            ' ExecuteSql2 threw, hence the check.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        N下2CSV01 = True

    End Function



End Class
End Namespace
