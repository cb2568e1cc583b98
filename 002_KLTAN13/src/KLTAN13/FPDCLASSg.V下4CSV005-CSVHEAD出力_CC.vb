' Builds CSV files in code page 932 by appending lines to the file at a given path. Two methods
' select rows of V04_02 that match the month, TCD, HCD and 区分 values passed in, with DIV fixed at
' 3. Each row becomes one line of six key fields, a label and nine VN4 values. Three methods each
' write a single header line of quoted column names. Every method opens the file in append mode,
' so successive calls on one path stack their lines in call order. OUTCNT counts one call's lines,
' and TANCNT keeps a running total of those counts across calls.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text


Namespace KLTAN13
Partial Public Class FPDCLASSg

        '''-------------------------------------------------------------------
        ''' <summary>
        '''     V下4CSV005出力( V04_02・ﾃﾞｰﾀ ) </summary>
        ''' <param name="pPATH">   （INP) 出力先CSVPATH </param>
        ''' <param name="g年度">     （INP) 年度 </param>
        ''' <param name="g年月">     （INP) 年月 </param>
        ''' <param name="g都道府県番号"> （INP) 都道府県番号 </param>
        ''' <param name="g保険者番号"> （INP) 保険者番号 </param>
        ''' <param name="g保険者区分"> （INP) 保険者区分 </param>
        ''' <returns>     TRUE:   正常 </returns>
        '''-------------------------------------------------------------------
        Public Function V下4CSV005(ByVal pPATH As String, ByVal g年度 As String,
                                ByVal g年月 As String, ByVal g都道府県番号 As Integer,
                                ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
            ' READER stays Nothing until the query runs, so the Finally block can tell whether
            ' there is a reader to dispose even when the query itself throws.
            Dim READER As OdbcDataReader = Nothing
            Dim SQL As String = ""
            Dim OutWORK As String = ""
            ' bFLG is True only while SW is open and not yet closed on the normal path; the
            ' Finally block uses it to close the writer exactly once when an error interrupts the
            ' write.
            Dim bFLG As Boolean = False

            ' Every selected column gets a tb1_ alias, and the loop below reads values only
            ' through these aliases, so renaming a column here means renaming its READER lookup
            ' too.
            SQL = "select "
            SQL = SQL & " tb1.NENDO As tb1_NENDO"
            SQL = SQL & ",tb1.TUKI As tb1_TUKI"
            SQL = SQL & ",tb1.TCD As tb1_TCD"
            SQL = SQL & ",tb1.HCD As tb1_HCD"
            SQL = SQL & ",tb1.DIV As tb1_DIV"
            SQL = SQL & ",tb1.区分 As tb1_区分"
            ' VN4_631 to VN4_639 become the nine value columns of each output line, written in
            ' this order.
            SQL = SQL & ",tb1.VN4_631 As tb1_VN4_631"
            SQL = SQL & ",tb1.VN4_632 As tb1_VN4_632"
            SQL = SQL & ",tb1.VN4_633 As tb1_VN4_633"
            SQL = SQL & ",tb1.VN4_634 As tb1_VN4_634"
            SQL = SQL & ",tb1.VN4_635 As tb1_VN4_635"
            SQL = SQL & ",tb1.VN4_636 As tb1_VN4_636"
            SQL = SQL & ",tb1.VN4_637 As tb1_VN4_637"
            SQL = SQL & ",tb1.VN4_638 As tb1_VN4_638"
            SQL = SQL & ",tb1.VN4_639 As tb1_VN4_639"

            ' The filter that follows puts TUKI in a quoted string literal with any single quote
            ' doubled, and writes TCD, HCD and 区分 as bare integers; DIV is always 3. ORDER BY
            ' NENDO makes the lines come out in ascending NENDO order.
            SQL = SQL & " from V04_02 As tb1 "
            ''''↓2021/04/22 ADD ST 「tb1.DIV='3' AND tb1.区分」の条件が抜けていたため追加
            SQL = SQL & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分
            ''''↑2021/04/22 ADD ED

            SQL = SQL & " ORDER BY NENDO ASC "

            ' The function value starts False, but the method only returns after reaching its last
            ' statement; any failure leaves through the rethrown exception instead of a False
            ' result.
            V下4CSV005 = False
            ' Whether the file already existed is captured before the StreamWriter is created,
            ' because creating the writer makes the file exist; the Finally block needs this
            ' earlier state to decide whether an empty file may be deleted.
            Dim isExist As Boolean = System.IO.File.Exists(pPATH)

            ' Code page 932 is Shift_JIS, so the Japanese label and any Japanese text from the
            ' database are written as Shift_JIS bytes rather than UTF-8.
            Dim myEnc As Encoding = System.Text.Encoding.GetEncoding(932)
            ' Opening in append mode creates the file when it is absent; otherwise the lines
            ' already in it are kept, such as a header written to the same path by an earlier
            ' call.
            Dim SW As New StreamWriter(pPATH, True, myEnc) ',False は上書き、True は追加
            bFLG = True

            Try
                ' OUTCNT is shared with the other output methods, so it is reset here to count
                ' only the lines this call writes.
                OUTCNT = 0

                ' The returned reader is consumed forward-only in a single pass, and its columns
                ' are looked up by the tb1_ aliases from the SELECT list.
                READER = db.ExecuteSql2(SQL)
                ' With no matching rows the loop is skipped, OUTCNT stays 0, and only the close
                ' and cleanup run.
                If READER.HasRows = True Then
                    Do Until READER.Read() = False

                        ' CDate throws if NENDO cannot be converted to a date, and that exception
                        ' stops the remaining rows through the Catch below while the Finally block
                        ' still closes the writer.
                        Dim wk_NENDO As Date = CDate(READER("tb1_NENDO"))
                        Dim wk_DIV As String = CStr(READER("tb1_DIV"))
                        Dim wk_KBN As String
                        ' A 区分 of 0 is written as 1 in the table identifier, and any other value
                        ' as its own text; for example 区分 0 gives V14 and 区分 2 gives V24. The
                        ' Integer 1 becomes the string "1" on assignment.
                        If READER("tb1_区分") = 0 Then
                            wk_KBN = 1
                        Else
                            wk_KBN = CStr(READER("tb1_区分"))
                        End If


                        OutWORK = ""
                        ' The year field is the two characters starting at zero-based index 5 of
                        ' the GetWareki result, wrapped in double quotes; Substring throws if that
                        ' result is shorter than seven characters.
                        OutWORK = OutWORK & """" & GetWareki(READER("tb1_NENDO")).Substring(5, 2) & """"
                        ' The month field takes four characters from index 5 of the GetWarekiYM
                        ' result, so that result must be at least nine characters long.
                        OutWORK = OutWORK & ",""" & GetWarekiYM(READER("tb1_TUKI")).Substring(5, 4) & """"
                        ' TCD is parsed as an integer and padded to two digits, so 5 becomes 05
                        ' and 13 stays 13; a non-numeric value makes Integer.Parse throw.
                        OutWORK = OutWORK & "," & Integer.Parse(CStr(READER("tb1_TCD"))).ToString("00")
                        ' HCD is padded to three digits, so 7 becomes 007 and 123 stays 123;
                        ' values above 999 are written in full.
                        OutWORK = OutWORK & "," & Integer.Parse(CStr(READER("tb1_HCD"))).ToString("000")
                        ' The table identifier is quoted, while the numeric fields on either side
                        ' of it are written unquoted.
                        OutWORK = OutWORK & ",""" & "V" & wk_KBN & "4" & """"
                        ' The record number is the constant 5 on every line from this method,
                        ' which separates these lines from the lines with 6 that V下4CSV006 writes
                        ' for the same key.
                        OutWORK = OutWORK & "," & CInt(5)

                        ' Every line from this method carries the same quoted label 大合計 directly
                        ' after the record number.
                        OutWORK = OutWORK & ",""" & "大合計" & """"                              '項目名称
                        ' The nine VN4 values are appended unquoted and unformatted, so each
                        ' appears as whatever text the VB & operator produces from the database
                        ' value.
                        OutWORK = OutWORK & "," & READER("tb1_VN4_631")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_632")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_633")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_634")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_635")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_636")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_637")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_638")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_639")

                        ' Every finished line passes through CNM_CUT before it is written, and
                        ' WriteLine ends it with the writer's default newline.
                        SW.WriteLine(CNM_CUT(OutWORK))
                        ' OUTCNT counts written lines only, so when the loop finishes it equals
                        ' the number of rows the reader returned.
                        OUTCNT = OUTCNT + 1
                    Loop
                End If
                ' Closing here flushes the buffered lines to disk on the normal path; bFLG is
                ' cleared right after so the Finally block does not close the writer again.
                SW.Close()
                bFLG = False

            Catch ex As Exception
                ' The method name is prefixed to the message and the original exception is kept as
                ' InnerException, so the caller can tell which output step failed.
                Throw New Exception("V下4CSV005 " & ex.Message, ex)
            Finally
                ' On the error path the writer is still open here and is closed so the file handle
                ' is released before the exception reaches the caller.
                If bFLG = True Then
                    SW.Close()
                End If
                ' The file is deleted only when this call wrote no lines, the file did not exist
                ' beforehand, and it exists now. That removes an empty file this call created,
                ' while a file that already held lines is kept.
                If OUTCNT = 0 And isExist = False And File.Exists(pPATH) Then
                    File.Delete(pPATH)
                Else
                    ' Otherwise this call's line count is added to the running total TANCNT; a
                    ' file that existed before but got no new rows adds 0.
                    TANCNT = TANCNT + OUTCNT
                End If
                ' READER is still Nothing when the query call failed before returning, which is
                ' why the check comes before Dispose.
                If READER IsNot Nothing Then
                    READER.Dispose()
                End If
            End Try
            ' This is reached only when no exception escaped, so a True result means all rows were
            ' written and the file was closed.
            V下4CSV005 = True
        End Function

        '''-------------------------------------------------------------------
        ''' <summary>
        '''     V下4CSV006出力( V04_02・ﾃﾞｰﾀ ) </summary>
        ''' <param name="pPATH">   （INP) 出力先CSVPATH </param>
        ''' <param name="g年度">     （INP) 年度 </param>
        ''' <param name="g年月">     （INP) 年月 </param>
        ''' <param name="g都道府県番号"> （INP) 都道府県番号 </param>
        ''' <param name="g保険者番号"> （INP) 保険者番号 </param>
        ''' <param name="g保険者区分"> （INP) 保険者区分 </param>
        ''' <returns>     TRUE:   正常 </returns>
        '''-------------------------------------------------------------------
        Public Function V下4CSV006(ByVal pPATH As String, ByVal g年度 As String,
                                ByVal g年月 As String, ByVal g都道府県番号 As Integer,
                                ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
            ' Same structure as V下4CSV005: READER stays Nothing until the query runs, so the
            ' cleanup can test it before disposing.
            Dim READER As OdbcDataReader = Nothing
            Dim SQL As String = ""
            Dim OutWORK As String = ""
            Dim bFLG As Boolean = False

            SQL = "select "
            SQL = SQL & " tb1.NENDO As tb1_NENDO"
            SQL = SQL & ",tb1.TUKI As tb1_TUKI"
            SQL = SQL & ",tb1.TCD As tb1_TCD"
            SQL = SQL & ",tb1.HCD As tb1_HCD"
            SQL = SQL & ",tb1.DIV As tb1_DIV"
            SQL = SQL & ",tb1.区分 As tb1_区分"
            ' VN4_641 to VN4_649 are this method's nine value columns, in place of the 631 to 639
            ' group used by V下4CSV005.
            SQL = SQL & ",tb1.VN4_641 As tb1_VN4_641"
            SQL = SQL & ",tb1.VN4_642 As tb1_VN4_642"
            SQL = SQL & ",tb1.VN4_643 As tb1_VN4_643"
            SQL = SQL & ",tb1.VN4_644 As tb1_VN4_644"
            SQL = SQL & ",tb1.VN4_645 As tb1_VN4_645"
            SQL = SQL & ",tb1.VN4_646 As tb1_VN4_646"
            SQL = SQL & ",tb1.VN4_647 As tb1_VN4_647"
            SQL = SQL & ",tb1.VN4_648 As tb1_VN4_648"
            SQL = SQL & ",tb1.VN4_649 As tb1_VN4_649"

            ' The filter that follows is the same as in V下4CSV005, with DIV fixed at 3 and single
            ' quotes doubled in the TUKI literal, so both methods read the same V04_02 rows and
            ' differ only in the columns they emit.
            SQL = SQL & " from V04_02 As tb1 "
            ''''↓2021/04/22 ADD ST 「tb1.DIV='3' AND tb1.区分」の条件が抜けていたため追加
            SQL = SQL & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分
            ''''↑2021/04/22 ADD ED

            SQL = SQL & " ORDER BY NENDO ASC "

            V下4CSV006 = False
            ' Captured before the writer exists, for the same rule in the Finally block that
            ' deletes only an empty file this call created.
            Dim isExist As Boolean = System.IO.File.Exists(pPATH)

            Dim myEnc As Encoding = System.Text.Encoding.GetEncoding(932)
            ' When this runs after V下4CSV005 on the same path, its lines are appended after that
            ' method's lines.
            Dim SW As New StreamWriter(pPATH, True, myEnc) ',False は上書き、True は追加
            bFLG = True

            Try
                ' Reset so that TANCNT receives only this call's count.
                OUTCNT = 0

                READER = db.ExecuteSql2(SQL)
                If READER.HasRows = True Then
                    Do Until READER.Read() = False

                        ' A NENDO value that CDate cannot convert aborts the remaining rows, with
                        ' the Finally block still closing the writer.
                        Dim wk_NENDO As Date = CDate(READER("tb1_NENDO"))
                        Dim wk_DIV As String = CStr(READER("tb1_DIV"))
                        Dim wk_KBN As String
                        ' Same 区分 mapping as V下4CSV005: 0 becomes V14, and any other value becomes
                        ' V followed by the value and 4.
                        If READER("tb1_区分") = 0 Then
                            wk_KBN = 1
                        Else
                            wk_KBN = CStr(READER("tb1_区分"))
                        End If


                        OutWORK = ""
                        ' The key fields are built exactly as in V下4CSV005, so lines from both
                        ' methods for the same source row share their first five fields.
                        OutWORK = OutWORK & """" & GetWareki(READER("tb1_NENDO")).Substring(5, 2) & """"
                        OutWORK = OutWORK & ",""" & GetWarekiYM(READER("tb1_TUKI")).Substring(5, 4) & """"
                        OutWORK = OutWORK & "," & Integer.Parse(CStr(READER("tb1_TCD"))).ToString("00")
                        OutWORK = OutWORK & "," & Integer.Parse(CStr(READER("tb1_HCD"))).ToString("000")
                        OutWORK = OutWORK & ",""" & "V" & wk_KBN & "4" & """"
                        ' Record number 6 and the label 総合計 mark these lines, against 5 and 大合計 in
                        ' V下4CSV005.
                        OutWORK = OutWORK & "," & CInt(6)

                        OutWORK = OutWORK & ",""" & "総合計" & """"                              '項目名称
                        OutWORK = OutWORK & "," & READER("tb1_VN4_641")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_642")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_643")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_644")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_645")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_646")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_647")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_648")
                        OutWORK = OutWORK & "," & READER("tb1_VN4_649")

                        ' Passed through CNM_CUT like every other line this class writes, so all
                        ' lines in one file are handled alike.
                        SW.WriteLine(CNM_CUT(OutWORK))
                        OUTCNT = OUTCNT + 1
                    Loop
                End If
                SW.Close()
                bFLG = False

            Catch ex As Exception
                ' Prefixes this method's name to the message and keeps the cause as
                ' InnerException.
                Throw New Exception("V下4CSV006 " & ex.Message, ex)
            Finally
                If bFLG = True Then
                    SW.Close()
                End If
                ' Deletes the file only if this call created it and wrote no lines to it;
                ' otherwise the count goes to TANCNT.
                If OUTCNT = 0 And isExist = False And File.Exists(pPATH) Then
                    File.Delete(pPATH)
                Else
                    TANCNT = TANCNT + OUTCNT
                End If
                If READER IsNot Nothing Then
                    READER.Dispose()
                End If
            End Try
            ' True only after the writer was closed and no exception occurred.
            V下4CSV006 = True
        End Function

        '''-------------------------------------------------------------------
        ''' <summary>
        '''     CSVヘッダー出力  </summary>
        ''' <param name="pPATH">   （INP) 出力先CSVPATH </param>
        ''' <returns>     TRUE:   正常 </returns>
        '''-------------------------------------------------------------------
        Public Function CSVHEAD出力(ByVal pPATH As String) As Boolean
            Dim OutWORK As String = ""
            Dim bFLG As Boolean = False

            CSVHEAD出力 = False

            Dim myEnc As Encoding = System.Text.Encoding.GetEncoding(932)
            ' The header is appended rather than written over, so calling this on a file that
            ' already has lines adds the header after them; it lands on the first line only when
            ' the path is new or empty.
            Dim SW As New StreamWriter(pPATH, True, myEnc) ',False は上書き、True は追加
            bFLG = True

            Try
                ' OUTCNT is set to 1 before anything is written, so the single header line counts
                ' as one line toward TANCNT.
                OUTCNT = 1

                OutWORK = ""
                ' Six quoted names, in the same order as the first six fields the data methods
                ' write, ending with the record-number column.
                OutWORK = OutWORK & """" & "年度" & """"
                OutWORK = OutWORK & ",""" & "年月" & """"
                OutWORK = OutWORK & ",""" & "都番号" & """"
                OutWORK = OutWORK & ",""" & "保険者番号" & """"
                OutWORK = OutWORK & ",""" & "表識別" & """"
                OutWORK = OutWORK & ",""" & "レコード番号" & """"

                ' Exactly one line is written per call, and it goes through CNM_CUT like the data
                ' lines.
                SW.WriteLine(CNM_CUT(OutWORK))

                SW.Close()
                bFLG = False

            Catch ex As Exception
                ' The error is rethrown with this method's name as prefix, keeping the original as
                ' InnerException.
                Throw New Exception("CSVHEAD出力 " & ex.Message, ex)
            Finally
                If bFLG = True Then
                    SW.Close()
                End If
                ' OUTCNT is already 1 here, so the header's one line is added to TANCNT.
                If OUTCNT = 0 And File.Exists(pPATH) Then
                    File.Delete(pPATH)
                Else
                    TANCNT = TANCNT + OUTCNT
                End If
            End Try
            ' True after the header line was written and the writer closed.
            CSVHEAD出力 = True
        End Function

        '''-------------------------------------------------------------------
        ''' <summary>
        '''     CSVヘッダー出力  </summary>
        ''' <param name="pPATH">   （INP) 出力先CSVPATH </param>
        ''' <returns>     TRUE:   正常 </returns>
        '''-------------------------------------------------------------------
        Public Function CSVHEAD出力_KB(ByVal pPATH As String) As Boolean
            Dim OutWORK As String = ""
            Dim bFLG As Boolean = False

            CSVHEAD出力_KB = False

            Dim myEnc As Encoding = System.Text.Encoding.GetEncoding(932)
            Dim SW As New StreamWriter(pPATH, True, myEnc) ',False は上書き、True は追加
            bFLG = True

            Try
                ' As in CSVHEAD出力, the header counts as one line from the start.
                OUTCNT = 1

                OutWORK = ""
                ' Starts with the same six names as CSVHEAD出力, then adds 区分 columns, each followed
                ' by a block of #KB_ codes; sixteen 区分 columns appear in total.
                OutWORK = OutWORK & """" & "年度" & """"
                OutWORK = OutWORK & ",""" & "年月" & """"
                OutWORK = OutWORK & ",""" & "都番号" & """"
                OutWORK = OutWORK & ",""" & "保険者番号" & """"
                OutWORK = OutWORK & ",""" & "表識別" & """"
                OutWORK = OutWORK & ",""" & "レコード番号" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                ' Codes 101 to 106 and 111 to 116 form one twelve-column block under the first 区分;
                ' blocks of the same shape follow for 121 to 136 and so on up to 201 to 216.
                OutWORK = OutWORK & ",""" & "#KB_101" & """"
                OutWORK = OutWORK & ",""" & "#KB_102" & """"
                OutWORK = OutWORK & ",""" & "#KB_103" & """"
                OutWORK = OutWORK & ",""" & "#KB_104" & """"
                OutWORK = OutWORK & ",""" & "#KB_105" & """"
                OutWORK = OutWORK & ",""" & "#KB_106" & """"

                OutWORK = OutWORK & ",""" & "#KB_111" & """"
                OutWORK = OutWORK & ",""" & "#KB_112" & """"
                OutWORK = OutWORK & ",""" & "#KB_113" & """"
                OutWORK = OutWORK & ",""" & "#KB_114" & """"
                OutWORK = OutWORK & ",""" & "#KB_115" & """"
                OutWORK = OutWORK & ",""" & "#KB_116" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_121" & """"
                OutWORK = OutWORK & ",""" & "#KB_122" & """"
                OutWORK = OutWORK & ",""" & "#KB_123" & """"
                OutWORK = OutWORK & ",""" & "#KB_124" & """"
                OutWORK = OutWORK & ",""" & "#KB_125" & """"
                OutWORK = OutWORK & ",""" & "#KB_126" & """"

                OutWORK = OutWORK & ",""" & "#KB_131" & """"
                OutWORK = OutWORK & ",""" & "#KB_132" & """"
                OutWORK = OutWORK & ",""" & "#KB_133" & """"
                OutWORK = OutWORK & ",""" & "#KB_134" & """"
                OutWORK = OutWORK & ",""" & "#KB_135" & """"
                OutWORK = OutWORK & ",""" & "#KB_136" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_141" & """"
                OutWORK = OutWORK & ",""" & "#KB_142" & """"
                OutWORK = OutWORK & ",""" & "#KB_143" & """"
                OutWORK = OutWORK & ",""" & "#KB_144" & """"
                OutWORK = OutWORK & ",""" & "#KB_145" & """"
                OutWORK = OutWORK & ",""" & "#KB_146" & """"

                OutWORK = OutWORK & ",""" & "#KB_151" & """"
                OutWORK = OutWORK & ",""" & "#KB_152" & """"
                OutWORK = OutWORK & ",""" & "#KB_153" & """"
                OutWORK = OutWORK & ",""" & "#KB_154" & """"
                OutWORK = OutWORK & ",""" & "#KB_155" & """"
                OutWORK = OutWORK & ",""" & "#KB_156" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_161" & """"
                OutWORK = OutWORK & ",""" & "#KB_162" & """"
                OutWORK = OutWORK & ",""" & "#KB_163" & """"
                OutWORK = OutWORK & ",""" & "#KB_164" & """"
                OutWORK = OutWORK & ",""" & "#KB_165" & """"
                OutWORK = OutWORK & ",""" & "#KB_166" & """"

                OutWORK = OutWORK & ",""" & "#KB_171" & """"
                OutWORK = OutWORK & ",""" & "#KB_172" & """"
                OutWORK = OutWORK & ",""" & "#KB_173" & """"
                OutWORK = OutWORK & ",""" & "#KB_174" & """"
                OutWORK = OutWORK & ",""" & "#KB_175" & """"
                OutWORK = OutWORK & ",""" & "#KB_176" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_181" & """"
                OutWORK = OutWORK & ",""" & "#KB_182" & """"
                OutWORK = OutWORK & ",""" & "#KB_183" & """"
                OutWORK = OutWORK & ",""" & "#KB_184" & """"
                OutWORK = OutWORK & ",""" & "#KB_185" & """"
                OutWORK = OutWORK & ",""" & "#KB_186" & """"

                OutWORK = OutWORK & ",""" & "#KB_191" & """"
                OutWORK = OutWORK & ",""" & "#KB_192" & """"
                OutWORK = OutWORK & ",""" & "#KB_193" & """"
                OutWORK = OutWORK & ",""" & "#KB_194" & """"
                OutWORK = OutWORK & ",""" & "#KB_195" & """"
                OutWORK = OutWORK & ",""" & "#KB_196" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_201" & """"
                OutWORK = OutWORK & ",""" & "#KB_202" & """"
                OutWORK = OutWORK & ",""" & "#KB_203" & """"
                OutWORK = OutWORK & ",""" & "#KB_204" & """"
                OutWORK = OutWORK & ",""" & "#KB_205" & """"
                OutWORK = OutWORK & ",""" & "#KB_206" & """"

                OutWORK = OutWORK & ",""" & "#KB_211" & """"
                OutWORK = OutWORK & ",""" & "#KB_212" & """"
                OutWORK = OutWORK & ",""" & "#KB_213" & """"
                OutWORK = OutWORK & ",""" & "#KB_214" & """"
                OutWORK = OutWORK & ",""" & "#KB_215" & """"
                OutWORK = OutWORK & ",""" & "#KB_216" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                ' From 221 the blocks narrow to six codes per 区分, for 221 to 226 and then 231 to
                ' 236.
                OutWORK = OutWORK & ",""" & "#KB_221" & """"
                OutWORK = OutWORK & ",""" & "#KB_222" & """"
                OutWORK = OutWORK & ",""" & "#KB_223" & """"
                OutWORK = OutWORK & ",""" & "#KB_224" & """"
                OutWORK = OutWORK & ",""" & "#KB_225" & """"
                OutWORK = OutWORK & ",""" & "#KB_226" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_231" & """"
                OutWORK = OutWORK & ",""" & "#KB_232" & """"
                OutWORK = OutWORK & ",""" & "#KB_233" & """"
                OutWORK = OutWORK & ",""" & "#KB_234" & """"
                OutWORK = OutWORK & ",""" & "#KB_235" & """"
                OutWORK = OutWORK & ",""" & "#KB_236" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                ' From 241 each 区分 covers eighteen codes: a group ending in 1 to 6, three codes
                ' ending in 7 to 9, and the same again for the next tens; this shape repeats
                ' through 311 to 319.
                OutWORK = OutWORK & ",""" & "#KB_241" & """"
                OutWORK = OutWORK & ",""" & "#KB_242" & """"
                OutWORK = OutWORK & ",""" & "#KB_243" & """"
                OutWORK = OutWORK & ",""" & "#KB_244" & """"
                OutWORK = OutWORK & ",""" & "#KB_245" & """"
                OutWORK = OutWORK & ",""" & "#KB_246" & """"

                OutWORK = OutWORK & ",""" & "#KB_247" & """"
                OutWORK = OutWORK & ",""" & "#KB_248" & """"
                OutWORK = OutWORK & ",""" & "#KB_249" & """"

                OutWORK = OutWORK & ",""" & "#KB_251" & """"
                OutWORK = OutWORK & ",""" & "#KB_252" & """"
                OutWORK = OutWORK & ",""" & "#KB_253" & """"
                OutWORK = OutWORK & ",""" & "#KB_254" & """"
                OutWORK = OutWORK & ",""" & "#KB_255" & """"
                OutWORK = OutWORK & ",""" & "#KB_256" & """"

                OutWORK = OutWORK & ",""" & "#KB_257" & """"
                OutWORK = OutWORK & ",""" & "#KB_258" & """"
                OutWORK = OutWORK & ",""" & "#KB_259" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_261" & """"
                OutWORK = OutWORK & ",""" & "#KB_262" & """"
                OutWORK = OutWORK & ",""" & "#KB_263" & """"
                OutWORK = OutWORK & ",""" & "#KB_264" & """"
                OutWORK = OutWORK & ",""" & "#KB_265" & """"
                OutWORK = OutWORK & ",""" & "#KB_266" & """"

                OutWORK = OutWORK & ",""" & "#KB_267" & """"
                OutWORK = OutWORK & ",""" & "#KB_268" & """"
                OutWORK = OutWORK & ",""" & "#KB_269" & """"

                OutWORK = OutWORK & ",""" & "#KB_271" & """"
                OutWORK = OutWORK & ",""" & "#KB_272" & """"
                OutWORK = OutWORK & ",""" & "#KB_273" & """"
                OutWORK = OutWORK & ",""" & "#KB_274" & """"
                OutWORK = OutWORK & ",""" & "#KB_275" & """"
                OutWORK = OutWORK & ",""" & "#KB_276" & """"

                OutWORK = OutWORK & ",""" & "#KB_277" & """"
                OutWORK = OutWORK & ",""" & "#KB_278" & """"
                OutWORK = OutWORK & ",""" & "#KB_279" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_281" & """"
                OutWORK = OutWORK & ",""" & "#KB_282" & """"
                OutWORK = OutWORK & ",""" & "#KB_283" & """"
                OutWORK = OutWORK & ",""" & "#KB_284" & """"
                OutWORK = OutWORK & ",""" & "#KB_285" & """"
                OutWORK = OutWORK & ",""" & "#KB_286" & """"

                OutWORK = OutWORK & ",""" & "#KB_287" & """"
                OutWORK = OutWORK & ",""" & "#KB_288" & """"
                OutWORK = OutWORK & ",""" & "#KB_289" & """"

                OutWORK = OutWORK & ",""" & "#KB_291" & """"
                OutWORK = OutWORK & ",""" & "#KB_292" & """"
                OutWORK = OutWORK & ",""" & "#KB_293" & """"
                OutWORK = OutWORK & ",""" & "#KB_294" & """"
                OutWORK = OutWORK & ",""" & "#KB_295" & """"
                OutWORK = OutWORK & ",""" & "#KB_296" & """"

                OutWORK = OutWORK & ",""" & "#KB_297" & """"
                OutWORK = OutWORK & ",""" & "#KB_298" & """"
                OutWORK = OutWORK & ",""" & "#KB_299" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_301" & """"
                OutWORK = OutWORK & ",""" & "#KB_302" & """"
                OutWORK = OutWORK & ",""" & "#KB_303" & """"
                OutWORK = OutWORK & ",""" & "#KB_304" & """"
                OutWORK = OutWORK & ",""" & "#KB_305" & """"
                OutWORK = OutWORK & ",""" & "#KB_306" & """"

                OutWORK = OutWORK & ",""" & "#KB_307" & """"
                OutWORK = OutWORK & ",""" & "#KB_308" & """"
                OutWORK = OutWORK & ",""" & "#KB_309" & """"

                OutWORK = OutWORK & ",""" & "#KB_311" & """"
                OutWORK = OutWORK & ",""" & "#KB_312" & """"
                OutWORK = OutWORK & ",""" & "#KB_313" & """"
                OutWORK = OutWORK & ",""" & "#KB_314" & """"
                OutWORK = OutWORK & ",""" & "#KB_315" & """"
                OutWORK = OutWORK & ",""" & "#KB_316" & """"

                OutWORK = OutWORK & ",""" & "#KB_317" & """"
                OutWORK = OutWORK & ",""" & "#KB_318" & """"
                OutWORK = OutWORK & ",""" & "#KB_319" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                ' From 324 the codes in each block end in 4 to 9, three groups of six per 区分, and
                ' this shape continues through 414 to 439.
                OutWORK = OutWORK & ",""" & "#KB_324" & """"
                OutWORK = OutWORK & ",""" & "#KB_325" & """"
                OutWORK = OutWORK & ",""" & "#KB_326" & """"
                OutWORK = OutWORK & ",""" & "#KB_327" & """"
                OutWORK = OutWORK & ",""" & "#KB_328" & """"
                OutWORK = OutWORK & ",""" & "#KB_329" & """"

                OutWORK = OutWORK & ",""" & "#KB_334" & """"
                OutWORK = OutWORK & ",""" & "#KB_335" & """"
                OutWORK = OutWORK & ",""" & "#KB_336" & """"
                OutWORK = OutWORK & ",""" & "#KB_337" & """"
                OutWORK = OutWORK & ",""" & "#KB_338" & """"
                OutWORK = OutWORK & ",""" & "#KB_339" & """"

                OutWORK = OutWORK & ",""" & "#KB_344" & """"
                OutWORK = OutWORK & ",""" & "#KB_345" & """"
                OutWORK = OutWORK & ",""" & "#KB_346" & """"
                OutWORK = OutWORK & ",""" & "#KB_347" & """"
                OutWORK = OutWORK & ",""" & "#KB_348" & """"
                OutWORK = OutWORK & ",""" & "#KB_349" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_354" & """"
                OutWORK = OutWORK & ",""" & "#KB_355" & """"
                OutWORK = OutWORK & ",""" & "#KB_356" & """"
                OutWORK = OutWORK & ",""" & "#KB_357" & """"
                OutWORK = OutWORK & ",""" & "#KB_358" & """"
                OutWORK = OutWORK & ",""" & "#KB_359" & """"

                OutWORK = OutWORK & ",""" & "#KB_364" & """"
                OutWORK = OutWORK & ",""" & "#KB_365" & """"
                OutWORK = OutWORK & ",""" & "#KB_366" & """"
                OutWORK = OutWORK & ",""" & "#KB_367" & """"
                OutWORK = OutWORK & ",""" & "#KB_368" & """"
                OutWORK = OutWORK & ",""" & "#KB_369" & """"

                OutWORK = OutWORK & ",""" & "#KB_374" & """"
                OutWORK = OutWORK & ",""" & "#KB_375" & """"
                OutWORK = OutWORK & ",""" & "#KB_376" & """"
                OutWORK = OutWORK & ",""" & "#KB_377" & """"
                OutWORK = OutWORK & ",""" & "#KB_378" & """"
                OutWORK = OutWORK & ",""" & "#KB_379" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_384" & """"
                OutWORK = OutWORK & ",""" & "#KB_385" & """"
                OutWORK = OutWORK & ",""" & "#KB_386" & """"
                OutWORK = OutWORK & ",""" & "#KB_387" & """"
                OutWORK = OutWORK & ",""" & "#KB_388" & """"
                OutWORK = OutWORK & ",""" & "#KB_389" & """"

                OutWORK = OutWORK & ",""" & "#KB_394" & """"
                OutWORK = OutWORK & ",""" & "#KB_395" & """"
                OutWORK = OutWORK & ",""" & "#KB_396" & """"
                OutWORK = OutWORK & ",""" & "#KB_397" & """"
                OutWORK = OutWORK & ",""" & "#KB_398" & """"
                OutWORK = OutWORK & ",""" & "#KB_399" & """"

                OutWORK = OutWORK & ",""" & "#KB_404" & """"
                OutWORK = OutWORK & ",""" & "#KB_405" & """"
                OutWORK = OutWORK & ",""" & "#KB_406" & """"
                OutWORK = OutWORK & ",""" & "#KB_407" & """"
                OutWORK = OutWORK & ",""" & "#KB_408" & """"
                OutWORK = OutWORK & ",""" & "#KB_409" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                OutWORK = OutWORK & ",""" & "#KB_414" & """"
                OutWORK = OutWORK & ",""" & "#KB_415" & """"
                OutWORK = OutWORK & ",""" & "#KB_416" & """"
                OutWORK = OutWORK & ",""" & "#KB_417" & """"
                OutWORK = OutWORK & ",""" & "#KB_418" & """"
                OutWORK = OutWORK & ",""" & "#KB_419" & """"

                OutWORK = OutWORK & ",""" & "#KB_424" & """"
                OutWORK = OutWORK & ",""" & "#KB_425" & """"
                OutWORK = OutWORK & ",""" & "#KB_426" & """"
                OutWORK = OutWORK & ",""" & "#KB_427" & """"
                OutWORK = OutWORK & ",""" & "#KB_428" & """"
                OutWORK = OutWORK & ",""" & "#KB_429" & """"

                OutWORK = OutWORK & ",""" & "#KB_434" & """"
                OutWORK = OutWORK & ",""" & "#KB_435" & """"
                OutWORK = OutWORK & ",""" & "#KB_436" & """"
                OutWORK = OutWORK & ",""" & "#KB_437" & """"
                OutWORK = OutWORK & ",""" & "#KB_438" & """"
                OutWORK = OutWORK & ",""" & "#KB_439" & """"

                ' The whole header is one line passed through CNM_CUT and written once. Column
                ' positions follow the order of the statements above, so inserting a name shifts
                ' every later column.
                SW.WriteLine(CNM_CUT(OutWORK))

                SW.Close()
                bFLG = False

            Catch ex As Exception
                ' Rethrown with this method's name as prefix and the cause kept as InnerException.
                Throw New Exception("CSVHEAD出力_KB " & ex.Message, ex)
            Finally
                If bFLG = True Then
                    SW.Close()
                End If
                ' OUTCNT is 1 here, so the header's single line is added to TANCNT.
                If OUTCNT = 0 And File.Exists(pPATH) Then
                    File.Delete(pPATH)
                Else
                    TANCNT = TANCNT + OUTCNT
                End If
            End Try
            ' True once the header line was written and the writer closed.
            CSVHEAD出力_KB = True
        End Function

        '''-------------------------------------------------------------------
        ''' <summary>
        '''     CSVヘッダー出力  </summary>
        ''' <param name="pPATH">   （INP) 出力先CSVPATH </param>
        ''' <returns>     TRUE:   正常 </returns>
        '''-------------------------------------------------------------------
        Public Function CSVHEAD出力_CC(ByVal pPATH As String) As Boolean
            Dim OutWORK As String = ""
            Dim bFLG As Boolean = False

            CSVHEAD出力_CC = False

            Dim myEnc As Encoding = System.Text.Encoding.GetEncoding(932)
            Dim SW As New StreamWriter(pPATH, True, myEnc) ',False は上書き、True は追加
            bFLG = True

            Try
                ' As in the other header methods, the line is counted as one before it is written.
                OUTCNT = 1

                OutWORK = ""
                ' Same six leading names as the other headers, then one 区分 column, eighty #CC_
                ' code columns, a 合計 column and eight more #CC_ codes.
                OutWORK = OutWORK & """" & "年度" & """"
                OutWORK = OutWORK & ",""" & "年月" & """"
                OutWORK = OutWORK & ",""" & "都番号" & """"
                OutWORK = OutWORK & ",""" & "保険者番号" & """"
                OutWORK = OutWORK & ",""" & "表識別" & """"
                OutWORK = OutWORK & ",""" & "レコード番号" & """"

                OutWORK = OutWORK & ",""" & "区分" & """"

                ' The first group has eight codes and lists 019 and then 018 before 014 to 016;
                ' column order follows this listing, not numeric order.
                OutWORK = OutWORK & ",""" & "#CC_011" & """"
                OutWORK = OutWORK & ",""" & "#CC_012" & """"
                OutWORK = OutWORK & ",""" & "#CC_013" & """"
                OutWORK = OutWORK & ",""" & "#CC_019" & """"
                OutWORK = OutWORK & ",""" & "#CC_018" & """"
                OutWORK = OutWORK & ",""" & "#CC_014" & """"
                OutWORK = OutWORK & ",""" & "#CC_015" & """"
                OutWORK = OutWORK & ",""" & "#CC_016" & """"

                ' Each following group of nine runs x0 to x3, then x9 and x8, then x4 to x6, for x
                ' from 2 to 9, except that the 030 group lists 038 before 039.
                OutWORK = OutWORK & ",""" & "#CC_020" & """"
                OutWORK = OutWORK & ",""" & "#CC_021" & """"
                OutWORK = OutWORK & ",""" & "#CC_022" & """"
                OutWORK = OutWORK & ",""" & "#CC_023" & """"
                OutWORK = OutWORK & ",""" & "#CC_029" & """"
                OutWORK = OutWORK & ",""" & "#CC_028" & """"
                OutWORK = OutWORK & ",""" & "#CC_024" & """"
                OutWORK = OutWORK & ",""" & "#CC_025" & """"
                OutWORK = OutWORK & ",""" & "#CC_026" & """"

                OutWORK = OutWORK & ",""" & "#CC_030" & """"
                OutWORK = OutWORK & ",""" & "#CC_031" & """"
                OutWORK = OutWORK & ",""" & "#CC_032" & """"
                OutWORK = OutWORK & ",""" & "#CC_033" & """"
                OutWORK = OutWORK & ",""" & "#CC_038" & """"
                OutWORK = OutWORK & ",""" & "#CC_039" & """"
                OutWORK = OutWORK & ",""" & "#CC_034" & """"
                OutWORK = OutWORK & ",""" & "#CC_035" & """"
                OutWORK = OutWORK & ",""" & "#CC_036" & """"

                OutWORK = OutWORK & ",""" & "#CC_040" & """"
                OutWORK = OutWORK & ",""" & "#CC_041" & """"
                OutWORK = OutWORK & ",""" & "#CC_042" & """"
                OutWORK = OutWORK & ",""" & "#CC_043" & """"
                OutWORK = OutWORK & ",""" & "#CC_049" & """"
                OutWORK = OutWORK & ",""" & "#CC_048" & """"
                OutWORK = OutWORK & ",""" & "#CC_044" & """"
                OutWORK = OutWORK & ",""" & "#CC_045" & """"
                OutWORK = OutWORK & ",""" & "#CC_046" & """"

                OutWORK = OutWORK & ",""" & "#CC_050" & """"
                OutWORK = OutWORK & ",""" & "#CC_051" & """"
                OutWORK = OutWORK & ",""" & "#CC_052" & """"
                OutWORK = OutWORK & ",""" & "#CC_053" & """"
                OutWORK = OutWORK & ",""" & "#CC_059" & """"
                OutWORK = OutWORK & ",""" & "#CC_058" & """"
                OutWORK = OutWORK & ",""" & "#CC_054" & """"
                OutWORK = OutWORK & ",""" & "#CC_055" & """"
                OutWORK = OutWORK & ",""" & "#CC_056" & """"

                OutWORK = OutWORK & ",""" & "#CC_060" & """"
                OutWORK = OutWORK & ",""" & "#CC_061" & """"
                OutWORK = OutWORK & ",""" & "#CC_062" & """"
                OutWORK = OutWORK & ",""" & "#CC_063" & """"
                OutWORK = OutWORK & ",""" & "#CC_069" & """"
                OutWORK = OutWORK & ",""" & "#CC_068" & """"
                OutWORK = OutWORK & ",""" & "#CC_064" & """"
                OutWORK = OutWORK & ",""" & "#CC_065" & """"
                OutWORK = OutWORK & ",""" & "#CC_066" & """"

                OutWORK = OutWORK & ",""" & "#CC_070" & """"
                OutWORK = OutWORK & ",""" & "#CC_071" & """"
                OutWORK = OutWORK & ",""" & "#CC_072" & """"
                OutWORK = OutWORK & ",""" & "#CC_073" & """"
                OutWORK = OutWORK & ",""" & "#CC_079" & """"
                OutWORK = OutWORK & ",""" & "#CC_078" & """"
                OutWORK = OutWORK & ",""" & "#CC_074" & """"
                OutWORK = OutWORK & ",""" & "#CC_075" & """"
                OutWORK = OutWORK & ",""" & "#CC_076" & """"

                OutWORK = OutWORK & ",""" & "#CC_080" & """"
                OutWORK = OutWORK & ",""" & "#CC_081" & """"
                OutWORK = OutWORK & ",""" & "#CC_082" & """"
                OutWORK = OutWORK & ",""" & "#CC_083" & """"
                OutWORK = OutWORK & ",""" & "#CC_089" & """"
                OutWORK = OutWORK & ",""" & "#CC_088" & """"
                OutWORK = OutWORK & ",""" & "#CC_084" & """"
                OutWORK = OutWORK & ",""" & "#CC_085" & """"
                OutWORK = OutWORK & ",""" & "#CC_086" & """"

                OutWORK = OutWORK & ",""" & "#CC_090" & """"
                OutWORK = OutWORK & ",""" & "#CC_091" & """"
                OutWORK = OutWORK & ",""" & "#CC_092" & """"
                OutWORK = OutWORK & ",""" & "#CC_093" & """"
                OutWORK = OutWORK & ",""" & "#CC_099" & """"
                OutWORK = OutWORK & ",""" & "#CC_098" & """"
                OutWORK = OutWORK & ",""" & "#CC_094" & """"
                OutWORK = OutWORK & ",""" & "#CC_095" & """"
                OutWORK = OutWORK & ",""" & "#CC_096" & """"

                ' 合計 sits between the 090 group and the final group of eight codes, which again
                ' lists 109 and 108 after 103.
                OutWORK = OutWORK & ",""" & "合計" & """"


                OutWORK = OutWORK & ",""" & "#CC_101" & """"
                OutWORK = OutWORK & ",""" & "#CC_102" & """"
                OutWORK = OutWORK & ",""" & "#CC_103" & """"
                OutWORK = OutWORK & ",""" & "#CC_109" & """"
                OutWORK = OutWORK & ",""" & "#CC_108" & """"
                OutWORK = OutWORK & ",""" & "#CC_104" & """"
                OutWORK = OutWORK & ",""" & "#CC_105" & """"
                OutWORK = OutWORK & ",""" & "#CC_106" & """"
                ' Written as a single line via CNM_CUT; the number of names appended above fixes
                ' the column count of this header.
                SW.WriteLine(CNM_CUT(OutWORK))

                SW.Close()
                bFLG = False

            Catch ex As Exception
                ' Rethrown with this method's name as prefix, keeping the original exception as
                ' InnerException.
                Throw New Exception("CSVHEAD出力_CC " & ex.Message, ex)
            Finally
                If bFLG = True Then
                    SW.Close()
                End If
                ' OUTCNT is 1 here, so the header counts as one line in TANCNT.
                If OUTCNT = 0 And File.Exists(pPATH) Then
                    File.Delete(pPATH)
                Else
                    TANCNT = TANCNT + OUTCNT
                End If
            End Try
            ' True after the header line was written and the writer closed.
            CSVHEAD出力_CC = True
        End Function


End Class
End Namespace
