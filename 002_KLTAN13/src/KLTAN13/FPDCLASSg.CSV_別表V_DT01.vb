' Exports rows of the 別表V table for one month, prefecture number, insurer number and insurer
' category as Shift-JIS CSV lines appended to a file. The SQL is built by string concatenation and
' run through db.ExecuteSql2. Each returned row becomes one line made of fixed labels,
' era-formatted dates, the table's figures and padding zeros. The shared counters OUTCNT and
' TANCNT hold the number of lines this call wrote and a running total across calls. A file that
' this call created but left empty is deleted again, so afterwards the path holds either written
' lines or whatever content it had before.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once the export finishes, and any failure reaches the caller as an exception
    ''' rather than as a False result. If pPATH already exists, new lines are appended after its
    ''' current content.
    ''' </summary>
    Public Function CSV_別表V_DT01(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        Dim myAdapter As System.Data.Odbc.OdbcDataReader = Nothing

        Dim str As String = ""
        Dim strR As String = ""
        Dim bolUwagaki As Boolean = False

        ' Each column gets a tb1_ alias, and the row loop reads every value back by that alias, so
        ' a renamed column here needs its lookup renamed too.
        str = "select "

        str = str & " tb1.NENDO As tb1_NENDO"
        str = str & ",tb1.TUKI As tb1_TUKI"
        str = str & ",tb1.TCD As tb1_TCD"
        str = str & ",tb1.HCD As tb1_HCD"
        str = str & ",tb1.区分 As tb1_区分"
        str = str & ",tb1.V_1 As tb1_V_1"
        str = str & ",tb1.V_3 As tb1_V_3"
        str = str & ",tb1.V_4 As tb1_V_4"
        str = str & ",tb1.V_5 As tb1_V_5"
        str = str & ",tb1.V_111 As tb1_V_111"
        str = str & ",tb1.V_6 As tb1_V_6"
        str = str & ",tb1.V_12 As tb1_V_12"
        str = str & ",tb1.V_14 As tb1_V_14"
        str = str & ",tb1.V_15 As tb1_V_15"
        str = str & ",tb1.V_16 As tb1_V_16"
        str = str & ",tb1.V_113 As tb1_V_113"
        str = str & ",tb1.V_17 As tb1_V_17"
        str = str & ",tb1.V_111A As tb1_V_111A"
        str = str & ",tb1.V_23 As tb1_V_23"
        str = str & ",tb1.V_25 As tb1_V_25"
        str = str & ",tb1.V_26 As tb1_V_26"
        str = str & ",tb1.V_27 As tb1_V_27"
        str = str & ",tb1.V_115 As tb1_V_115"
        str = str & ",tb1.V_28 As tb1_V_28"
        str = str & ",tb1.V_112A As tb1_V_112A"
        str = str & ",tb1.V_34 As tb1_V_34"
        str = str & ",tb1.V_36 As tb1_V_36"
        str = str & ",tb1.V_37 As tb1_V_37"
        str = str & ",tb1.V_38 As tb1_V_38"
        str = str & ",tb1.V_117 As tb1_V_117"
        str = str & ",tb1.V_39 As tb1_V_39"
        str = str & ",tb1.V_113A As tb1_V_113A"
        str = str & ",tb1.V_45 As tb1_V_45"
        str = str & ",tb1.V_47 As tb1_V_47"
        str = str & ",tb1.V_48 As tb1_V_48"
        str = str & ",tb1.V_49 As tb1_V_49"
        str = str & ",tb1.V_119 As tb1_V_119"
        str = str & ",tb1.V_50 As tb1_V_50"
        str = str & ",tb1.V_114A As tb1_V_114A"
        str = str & ",tb1.V_61A As tb1_V_61A"
        str = str & ",tb1.V_62A As tb1_V_62A"
        str = str & ",tb1.V_63A As tb1_V_63A"
        str = str & ",tb1.V_64A As tb1_V_64A"
        str = str & ",tb1.V_118A As tb1_V_118A"
        str = str & ",tb1.V_65A As tb1_V_65A"
        str = str & ",tb1.V_300 As tb1_V_300"
        str = str & ",tb1.V_301 As tb1_V_301"
        str = str & ",tb1.V_302 As tb1_V_302"
        str = str & ",tb1.V_303 As tb1_V_303"
        str = str & ",tb1.V_304 As tb1_V_304"
        str = str & ",tb1.V_305 As tb1_V_305"
        str = str & ",tb1.V_115A As tb1_V_115A"
        str = str & ",tb1.V_56 As tb1_V_56"
        str = str & ",tb1.V_58 As tb1_V_58"
        str = str & ",tb1.V_59 As tb1_V_59"
        str = str & ",tb1.V_60 As tb1_V_60"
        str = str & ",tb1.V_121 As tb1_V_121"
        str = str & ",tb1.V_61 As tb1_V_61"
        str = str & ",tb1.V_67 As tb1_V_67"
        str = str & ",tb1.V_69 As tb1_V_69"
        str = str & ",tb1.V_70 As tb1_V_70"
        str = str & ",tb1.V_71 As tb1_V_71"
        str = str & ",tb1.V_123 As tb1_V_123"
        str = str & ",tb1.V_72 As tb1_V_72"
        str = str & ",tb1.V_51A As tb1_V_51A"
        str = str & ",tb1.V_52A As tb1_V_52A"
        str = str & ",tb1.V_53A As tb1_V_53A"
        str = str & ",tb1.V_54A As tb1_V_54A"
        str = str & ",tb1.V_55A As tb1_V_55A"
        str = str & ",tb1.V_56A As tb1_V_56A"
        str = str & ",tb1.V_57A As tb1_V_57A"
        str = str & ",tb1.V_58A As tb1_V_58A"
        str = str & ",tb1.V_59A As tb1_V_59A"
        str = str & ",tb1.V_60A As tb1_V_60A"
        str = str & ",tb1.V_121A As tb1_V_121A"
        str = str & ",tb1.V_122A As tb1_V_122A"
        str = str & ",tb1.V_123A As tb1_V_123A"
        str = str & ",tb1.V_124A As tb1_V_124A"
        str = str & ",tb1.V_125A As tb1_V_125A"
        str = str & ",tb1.V_126A As tb1_V_126A"
        str = str & ",tb1.V_127A As tb1_V_127A"
        str = str & ",tb1.V_128A As tb1_V_128A"
        str = str & ",tb1.V_129A As tb1_V_129A"
        str = str & ",tb1.V_130A As tb1_V_130A"
        str = str & ",tb1.V_89 As tb1_V_89"
        str = str & ",tb1.V_91 As tb1_V_91"
        str = str & ",tb1.V_92 As tb1_V_92"
        str = str & ",tb1.V_93 As tb1_V_93"
        str = str & ",tb1.V_127 As tb1_V_127"
        str = str & ",tb1.V_94 As tb1_V_94"
        str = str & ",tb1.V_116A As tb1_V_116A"
        str = str & ",tb1.V_91A As tb1_V_91A"
        str = str & ",tb1.V_92A As tb1_V_92A"
        str = str & ",tb1.V_93A As tb1_V_93A"
        str = str & ",tb1.V_94A As tb1_V_94A"
        str = str & ",tb1.V_95A As tb1_V_95A"
        str = str & ",tb1.V_96A As tb1_V_96A"
        str = str & ",tb1.V_117A As tb1_V_117A"
        str = str & ",tb1.V_97A As tb1_V_97A"
        str = str & ",tb1.V_100A As tb1_V_100A"
        str = str & ",tb1.V_98A As tb1_V_98A"

        str = str & " from 別表V As tb1 "
        str = str & " "

        ' Only the month filter is text, so its single quotes are doubled to keep the value inside
        ' the SQL literal. The other three filters are Integer parameters and are concatenated as
        ' plain numbers.
        str = str & " where tb1.TUKI='" & ("" & g年月).Replace("'", "''") & "'"
        str = str & " AND tb1.TCD=" & g都道府県番号
        str = str & " AND tb1.HCD=" & g保険者番号
        str = str & " AND tb1.区分=" & g保険者区分
        ' TUKI is fixed to one value by the filter, so the rows effectively come out ordered by
        ' NENDO and then by 区分.
        str = str & " ORDER BY TUKI ASC , NENDO ASC , 区分 ASC "

        CSV_別表V_DT01 = False

        ' This check must run before the StreamWriter is created, because opening the writer
        ' creates a missing file, and after that the test could no longer tell a new file from an
        ' existing one.
        Dim bolHead As Boolean = System.IO.File.Exists(pPATH)
        ' Append mode True keeps earlier content, and code page 932 writes Shift-JIS. The writer
        ' is opened outside the Try, so a failure here propagates directly without the cleanup
        ' below.
        Dim objSW As System.IO.StreamWriter = New System.IO.StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        ' Marks the writer as open, and the Finally block closes it only while this flag is still
        ' True, so an exception in the middle of writing still releases the file.
        bolUwagaki = True

        Try

            ' Reset before the query so that if ExecuteSql2 throws, the count is zero and the
            ' Finally block treats the file as empty.
            OUTCNT = 0

            myAdapter = db.ExecuteSql2(str)

            ' With no matching rows the loop is skipped and nothing is written, which leads to the
            ' empty-file handling in Finally.
            If myAdapter.HasRows = True Then

                While myAdapter.Read

                    Dim g施術年 As Date = myAdapter("tb1_NENDO")
                    Dim g区分 As String = myAdapter("tb1_区分")

                    ' Cleared for each row so each line holds only that row's fields.
                    strR = ""

                    ' Takes the two characters at index 5 of the text GetWareki returns for the
                    ' year column, and below, the four characters at index 5 of GetWarekiYM's
                    ' result for the month. Both fields are quoted.
                    strR += """" & GetWareki(myAdapter("tb1_NENDO")).Substring(5, 2) & """"

                    strR += ",""" & GetWarekiYM(myAdapter("tb1_TUKI")).Substring(5, 4) & """"

                    ' The numbers are zero-padded, so prefecture number 7 becomes 07 and insurer
                    ' number 12 becomes 012. Integer.Parse needs the column values to read as
                    ' digits.
                    strR += "," & Integer.Parse(myAdapter("tb1_TCD")).ToString("00")

                    strR += "," & Integer.Parse(myAdapter("tb1_HCD")).ToString("000")

                    ' Maps the category code: 0 gives V10, 2 gives V20, 3 gives V30, 4 gives V40
                    ' and 5 gives V50. Any other value, such as 1, gives an empty quoted field.
                    strR += ",""" & If(myAdapter("tb1_区分") = 0, "V10", If(myAdapter("tb1_区分") = 2, "V20", If(myAdapter("tb1_区分") = 3, "V30", If(myAdapter("tb1_区分") = 4, "V40", If(myAdapter("tb1_区分") = 5, "V50", ""))))) & """"

                    strR += "," & 1

                    ' From here on, each block is a quoted label followed by seven figures. Where
                    ' the table supplies only six, a literal 0 fills the missing position, as in
                    ' this block and in the 妊娠中毒 and 乳幼児 blocks.
                    strR += ",""老人医療"""

                    strR += "," & myAdapter("tb1_V_1")
                    strR += "," & myAdapter("tb1_V_3")
                    strR += "," & myAdapter("tb1_V_4")
                    strR += "," & myAdapter("tb1_V_5")
                    strR += "," & myAdapter("tb1_V_111")
                    strR += "," & myAdapter("tb1_V_6")

                    ' This is the seventh figure of the 老人医療 block, which has only six columns in
                    ' the table.
                    strR += "," & 0

                    strR += ",""特殊疾病"""

                    strR += "," & myAdapter("tb1_V_12")
                    strR += "," & myAdapter("tb1_V_14")
                    strR += "," & myAdapter("tb1_V_15")
                    strR += "," & myAdapter("tb1_V_16")
                    strR += "," & myAdapter("tb1_V_113")
                    strR += "," & myAdapter("tb1_V_17")
                    strR += "," & myAdapter("tb1_V_111A")

                    strR += ",""心障医療"""

                    strR += "," & myAdapter("tb1_V_23")
                    strR += "," & myAdapter("tb1_V_25")
                    strR += "," & myAdapter("tb1_V_26")
                    strR += "," & myAdapter("tb1_V_27")
                    strR += "," & myAdapter("tb1_V_115")
                    strR += "," & myAdapter("tb1_V_28")
                    strR += "," & myAdapter("tb1_V_112A")

                    strR += ",""ひとり親"""

                    strR += "," & myAdapter("tb1_V_34")
                    strR += "," & myAdapter("tb1_V_36")
                    strR += "," & myAdapter("tb1_V_37")
                    strR += "," & myAdapter("tb1_V_38")
                    strR += "," & myAdapter("tb1_V_117")
                    strR += "," & myAdapter("tb1_V_39")
                    strR += "," & myAdapter("tb1_V_113A")

                    strR += ",""大気汚染自己負担なし"""

                    strR += "," & myAdapter("tb1_V_45")
                    strR += "," & myAdapter("tb1_V_47")
                    strR += "," & myAdapter("tb1_V_48")
                    strR += "," & myAdapter("tb1_V_49")
                    strR += "," & myAdapter("tb1_V_119")
                    strR += "," & myAdapter("tb1_V_50")
                    strR += "," & myAdapter("tb1_V_114A")

                    strR += ",""大気汚染自己負担あり"""

                    strR += "," & myAdapter("tb1_V_61A")
                    strR += "," & myAdapter("tb1_V_62A")
                    strR += "," & myAdapter("tb1_V_63A")
                    strR += "," & myAdapter("tb1_V_64A")
                    strR += "," & myAdapter("tb1_V_118A")
                    strR += "," & myAdapter("tb1_V_65A")

                    ' Fills the seventh figure for 大気汚染自己負担あり.
                    strR += "," & 0

                    strR += ",""Ｃ型肝炎"""

                    strR += "," & myAdapter("tb1_V_300")
                    strR += "," & myAdapter("tb1_V_301")
                    strR += "," & myAdapter("tb1_V_302")
                    strR += "," & myAdapter("tb1_V_303")
                    strR += "," & myAdapter("tb1_V_304")
                    strR += "," & myAdapter("tb1_V_305")
                    strR += "," & myAdapter("tb1_V_115A")
                    strR += ",""妊娠中毒"""

                    strR += "," & myAdapter("tb1_V_56")
                    strR += "," & myAdapter("tb1_V_58")
                    strR += "," & myAdapter("tb1_V_59")
                    strR += "," & myAdapter("tb1_V_60")
                    strR += "," & myAdapter("tb1_V_121")
                    strR += "," & myAdapter("tb1_V_61")

                    strR += "," & 0

                    strR += ",""乳幼児"""

                    strR += "," & myAdapter("tb1_V_67")
                    strR += "," & myAdapter("tb1_V_69")
                    strR += "," & myAdapter("tb1_V_70")
                    strR += "," & myAdapter("tb1_V_71")
                    strR += "," & myAdapter("tb1_V_123")
                    strR += "," & myAdapter("tb1_V_72")

                    strR += "," & 0

                    ' In the two 義務教育 blocks and the two 高校生 blocks the table has five figures, so
                    ' zeros fill the fifth and seventh positions on either side of the fifth
                    ' column.
                    strR += ",""義務教育自己負担あり"""

                    strR += "," & myAdapter("tb1_V_51A")
                    strR += "," & myAdapter("tb1_V_52A")
                    strR += "," & myAdapter("tb1_V_53A")
                    strR += "," & myAdapter("tb1_V_54A")
                    strR += "," & 0
                    strR += "," & myAdapter("tb1_V_55A")
                    strR += "," & 0

                    strR += ",""義務教育自己負担なし"""

                    strR += "," & myAdapter("tb1_V_56A")
                    strR += "," & myAdapter("tb1_V_57A")
                    strR += "," & myAdapter("tb1_V_58A")
                    strR += "," & myAdapter("tb1_V_59A")
                    strR += "," & 0
                    strR += "," & myAdapter("tb1_V_60A")
                    strR += "," & 0

                    strR += ",""高校生自己負担あり"""

                    strR += "," & myAdapter("tb1_V_121A")
                    strR += "," & myAdapter("tb1_V_122A")
                    strR += "," & myAdapter("tb1_V_123A")
                    strR += "," & myAdapter("tb1_V_124A")
                    strR += "," & 0
                    strR += "," & myAdapter("tb1_V_125A")
                    strR += "," & 0

                    strR += ",""高校生自己負担なし"""

                    strR += "," & myAdapter("tb1_V_126A")
                    strR += "," & myAdapter("tb1_V_127A")
                    strR += "," & myAdapter("tb1_V_128A")
                    strR += "," & myAdapter("tb1_V_129A")
                    strR += "," & 0
                    strR += "," & myAdapter("tb1_V_130A")
                    strR += "," & 0

                    strR += ",""結核精神"""

                    strR += "," & myAdapter("tb1_V_89")
                    strR += "," & myAdapter("tb1_V_91")
                    strR += "," & myAdapter("tb1_V_92")
                    strR += "," & myAdapter("tb1_V_93")
                    strR += "," & myAdapter("tb1_V_127")
                    strR += "," & myAdapter("tb1_V_94")
                    strR += "," & myAdapter("tb1_V_116A")

                    ' The 計 block is read from its own seven columns, not summed from the blocks
                    ' above.
                    strR += ",""計"""

                    strR += "," & myAdapter("tb1_V_91A")
                    strR += "," & myAdapter("tb1_V_92A")
                    strR += "," & myAdapter("tb1_V_93A")
                    strR += "," & myAdapter("tb1_V_94A")
                    strR += "," & myAdapter("tb1_V_95A")
                    strR += "," & myAdapter("tb1_V_96A")
                    strR += "," & myAdapter("tb1_V_117A")

                    ' The last three fields depend on the category. Category 0 writes 出産育児 with
                    ' V_97A and V_98A. Category 2 writes 70歳以上指定公費 with V_100A and 0, but only
                    ' when g年月's yyyyMMdd text sorts before the literal; otherwise it writes an
                    ' empty label, 0 and 0. Any other category writes an empty label, 0 and 0.
                    ' Fixed-width digit strings sort in date order. The If operator
                    ' short-circuits, so DateTime.Parse runs only for category 2, and text it
                    ' cannot parse throws into the Catch.
                    strR += "," & """" & If(myAdapter("tb1_区分") = 0, "出産育児", If(myAdapter("tb1_区分") = 2, If(DateTime.Parse(g年月).ToString("yyyyMMdd") >= "20120601", "", "70歳以上指定公費"), "")) & """"
                    strR += "," & If(myAdapter("tb1_区分") = 0, myAdapter("tb1_V_97A"), If(myAdapter("tb1_区分") = 2, If(DateTime.Parse(g年月).ToString("yyyyMMdd") >= "20120601", 0, myAdapter("tb1_V_100A")), 0))
                    strR += "," & If(myAdapter("tb1_区分") = 0, myAdapter("tb1_V_98A"), 0)

                    ' Each finished line passes through CNM_CUT before WriteLine, and OUTCNT
                    ' counts only the lines actually written.
                    objSW.WriteLine(Me.CNM_CUT(strR))

                    OUTCNT += 1

                End While

            End If

            ' Closing here flushes the buffered text, and the flag is cleared afterwards so
            ' Finally does not close the writer a second time.
            objSW.Close()
            bolUwagaki = False

        Catch ex As Exception
            ' Adds the method name to the front of the message and keeps the original exception as
            ' the inner exception. The Finally block still runs before the exception leaves.
            Throw New Exception("CSV_別表V_DT01 " & ex.Message, ex)
        Finally
            If bolUwagaki = True Then
                objSW.Close()
            End If
            ' Deletes the file only when this call wrote nothing and the file did not exist
            ' beforehand, which is the empty file the writer created. Otherwise this call's count
            ' is added to TANCNT, and that count is zero when nothing was appended to an existing
            ' file.
            If OUTCNT = 0 And bolHead = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last whether or not rows were read. It is still Nothing if
            ' the query call threw.
            If myAdapter IsNot Nothing Then
                myAdapter.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped, since the Catch always rethrows.
        CSV_別表V_DT01 = True

    End Function

End Class
End Namespace
