Imports KLTAN13.ExtensionMethods
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.HttpContext
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Imports Microsoft.Reporting.WebForms



Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends one CSV row per matching 別表N record for the given month, prefecture, insurer and
    ''' insurer category to pPATH. g年度 is not used in the filter.
    ''' </summary>
    Public Function CSV_別表N_DT01(ByVal pPATH As String,
                             g年度 As String,
                             g年月 As String,
                             g都道府県番号 As Integer,
                             g保険者番号 As Integer,
                             g保険者区分 As Integer) As Boolean
        Dim dr1 As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim str As String = ""
        Dim cYMDAY As Date
        Dim cWAREKI As String
        Dim bExists As Boolean
        Dim enc As Encoding
        Dim writer As StreamWriter
        Dim fOpen As Boolean

        fOpen = False
        strSQL = "select "
        strSQL += " tb1.NENDO As tb1_NENDO" '  'NENDO: Number, '年度 (データ年度) Date/Time
        strSQL += ",tb1.TUKI As tb1_TUKI" '   'TUKI: Number,  '月 (データ月度) Date/Time
        strSQL += ",tb1.TCD As tb1_TCD" '     'TCD: Number,  '都道府県番号 Byte
        strSQL += ",tb1.HCD As tb1_HCD" '     'HCD: Number,  '保険者番号 Integer
        strSQL += ",tb1.区分 As tb1_区分" '   '区分: Number)  '区分 Byte
        strSQL += ",tb1.N_2 As tb1_N_2" '     '(2　老人医療)　外来_費用額 Long
        strSQL += ",tb1.N_3 As tb1_N_3" '     '(3　老人医療)　外来_件数 Long
        strSQL += ",tb1.N_4 As tb1_N_4" '     '(4　老人医療)　外来_日数 Long
        strSQL += ",tb1.N_5 As tb1_N_5" '     '(5　老人医療)　入院_費用額 Long
        strSQL += ",tb1.N_12 As tb1_N_12" '   '(12　特殊疾病)　外来_費用額 Long
        strSQL += ",tb1.N_13 As tb1_N_13" '   '(13　特殊疾病)　外来_件数 Long
        strSQL += ",tb1.N_14 As tb1_N_14" '   '(14　特殊疾病)　外来_日数 Long
        strSQL += ",tb1.N_15 As tb1_N_15" '   '(15　特殊疾病)　入院_費用額 Long
        strSQL += ",tb1.N_22 As tb1_N_22" '   '(22　心障医療)　外来_費用額 Long
        strSQL += ",tb1.N_23 As tb1_N_23" '   '(23　心障医療)　外来_件数 Long
        strSQL += ",tb1.N_24 As tb1_N_24" '   '(24　心障医療)　外来_日数 Long
        strSQL += ",tb1.N_25 As tb1_N_25" '   '(25　心障医療)　入院_費用額 Long
        strSQL += ",tb1.N_32 As tb1_N_32" '   '(32　ひとり親)　外来_費用額 Long
        strSQL += ",tb1.N_33 As tb1_N_33" '   '(33　ひとり親)　外来_件数 Long
        strSQL += ",tb1.N_34 As tb1_N_34" '   '(34　ひとり親)　外来_日数 Long
        strSQL += ",tb1.N_35 As tb1_N_35" '   '(35　ひとり親)　入院_費用額 Long
        strSQL += ",tb1.N_42 As tb1_N_42" '   '(42　大気汚染自己負担なし)　外来_費用額 Long
        strSQL += ",tb1.N_43 As tb1_N_43" '   '(43　大気汚染自己負担なし)　外来_件数 Long
        strSQL += ",tb1.N_44 As tb1_N_44" '   '(44　大気汚染自己負担なし)　外来_日数 Long
        strSQL += ",tb1.N_45 As tb1_N_45" '   '(45　大気汚染自己負担なし)　入院_費用額 Long
        strSQL += ",tb1.N_61A As tb1_N_61A" ' '(61A　大気汚染自己負担あり)　外来_費用額 Long
        strSQL += ",tb1.N_62A As tb1_N_62A" ' '(62A　大気汚染自己負担あり)　外来_件数 Long
        strSQL += ",tb1.N_63A As tb1_N_63A" ' '(63A　大気汚染自己負担あり)　外来_日数 Long
        strSQL += ",tb1.N_64A As tb1_N_64A" ' '(64A　大気汚染自己負担あり)　入院_費用額 Long
        strSQL += ",tb1.N_102 As tb1_N_102" ' '(102　Ｃ型肝炎)　外来_費用額 Long
        strSQL += ",tb1.N_103 As tb1_N_103" ' '(103　Ｃ型肝炎)　外来_件数 Long
        strSQL += ",tb1.N_104 As tb1_N_104" ' '(104　Ｃ型肝炎)　外来_日数 Long
        strSQL += ",tb1.N_105 As tb1_N_105" ' '(105　Ｃ型肝炎)　入院_費用額 Long
        strSQL += ",tb1.N_52 As tb1_N_52" '   '(52　妊娠中毒)　外来_費用額 Long
        strSQL += ",tb1.N_53 As tb1_N_53" '   '(53　妊娠中毒)　外来_件数 Long
        strSQL += ",tb1.N_54 As tb1_N_54" '   '(54　妊娠中毒)　外来_日数 Long
        strSQL += ",tb1.N_55 As tb1_N_55" '   '(55　妊娠中毒)　入院_費用額 Long
        strSQL += ",tb1.N_62 As tb1_N_62" '   '(62　乳幼児)　外来_費用額 Long
        strSQL += ",tb1.N_63 As tb1_N_63" '   '(63　乳幼児)　外来_件数 Long
        strSQL += ",tb1.N_64 As tb1_N_64" '   '(64　乳幼児)　外来_日数 Long
        strSQL += ",tb1.N_65 As tb1_N_65" '   '(65　乳幼児)　入院_費用額 Long
        strSQL += ",tb1.N_41A As tb1_N_41A" ' '(41A　義務教育自己負担あり)　外来_費用額 Long
        strSQL += ",tb1.N_42A As tb1_N_42A" ' '(42A　義務教育自己負担あり)　外来_件数 Long
        strSQL += ",tb1.N_43A As tb1_N_43A" ' '(43A　義務教育自己負担あり)　外来_日数 Long
        strSQL += ",tb1.N_44A As tb1_N_44A" ' '(44A　義務教育自己負担あり)　入院_費用額 Long
        strSQL += ",tb1.N_45A As tb1_N_45A" ' '(45A　義務教育自己負担なし)　外来_費用額 Long
        strSQL += ",tb1.N_46A As tb1_N_46A" ' '(46A　義務教育自己負担なし)　外来_件数 Long
        strSQL += ",tb1.N_47A As tb1_N_47A" ' '(47A　義務教育自己負担なし)　外来_日数 Long
        strSQL += ",tb1.N_48A As tb1_N_48A" ' '(48A　義務教育自己負担なし)　入院_費用額 Long
        strSQL += ",tb1.N_109A As tb1_N_109A" '(109A　高校生自己負担あり)　外来_費用額 Long
        strSQL += ",tb1.N_110A As tb1_N_110A" '(110A　高校生自己負担あり)　外来_件数 Long
        strSQL += ",tb1.N_111A As tb1_N_111A" '(111A　高校生自己負担あり)　外来_日数 Long
        strSQL += ",tb1.N_112A As tb1_N_112A" '(112A　高校生自己負担あり)　入院_費用額 Long
        strSQL += ",tb1.N_113A As tb1_N_113A" '(113A　高校生自己負担なし)　外来_費用額 Long
        strSQL += ",tb1.N_114A As tb1_N_114A" '(114A　高校生自己負担なし)　外来_件数 Long
        strSQL += ",tb1.N_115A As tb1_N_115A" '(115A　高校生自己負担なし)　外来_日数 Long
        strSQL += ",tb1.N_116A As tb1_N_116A" '(116A　高校生自己負担なし)　入院_費用額 Long
        strSQL += ",tb1.N_82 As tb1_N_82" '   '(82　結核精神)　外来_費用額 Long
        strSQL += ",tb1.N_83 As tb1_N_83" '   '(83　結核精神)　外来_件数 Long
        strSQL += ",tb1.N_84 As tb1_N_84" '   '(84　結核精神)　外来_日数 Long
        strSQL += ",tb1.N_85 As tb1_N_85" '   '(85　結核精神)　入院_費用額 Long
        strSQL += ",tb1.N_91A As tb1_N_91A" '  '(91A　計)　外来_費用額 Long
        strSQL += ",tb1.N_92A As tb1_N_92A" '  '(92A　計)　外来_件数 Long
        strSQL += ",tb1.N_93A As tb1_N_93A" '  '(93A　計)　外来_日数 Long
        strSQL += ",tb1.N_94A As tb1_N_94A" '  '(94A　計)　入院_費用額 Long
        strSQL += ",tb1.N_111 As tb1_N_111" '  '(111　訪問看護)　外来_費用額 Long
        strSQL += ",tb1.N_112 As tb1_N_112" '  '(112　訪問看護)　外来_件数 Long
        strSQL += ",tb1.N_113 As tb1_N_113" '  '(113　訪問看護)　外来_日数 Long
        strSQL += ",tb1.N_114 As tb1_N_114" '  '(114　訪問看護)　入院_費用額 Long
        strSQL += ",tb1.N_115 As tb1_N_115" '  '(115　訪問看護)　_1_1 Long
        strSQL += ",tb1.N_116 As tb1_N_116" '  '(116　訪問看護)　_1_2 Long
        strSQL += ",tb1.N_101A As tb1_N_101A" '(101A　一部負担減免)　費用額 Long
        strSQL += ",tb1.N_102A As tb1_N_102A" '(102A　一部負担減免)　_2_1 Long
        strSQL += ",tb1.N_103A As tb1_N_103A" '(103A　一部負担減免)　_2_2 Long
        strSQL += ",tb1.N_104A As tb1_N_104A" '(104A　一部負担減免)　_2_3 Long
        strSQL += ",tb1.N_105A As tb1_N_105A" '(105A　一部負担減免)　_2_4 Long
        strSQL += ",tb1.N_106A As tb1_N_106A" '(106A　一部負担減免)　_2_5 Long
        strSQL += ",tb1.N_107A As tb1_N_107A" '(107A　一部負担減免)　_2_6 Long
        strSQL += " from 別表N As tb1 "

        ' Only the text month is quoted, with single quotes doubled. The three numeric filters are
        ' Integers, so they join as digits.
        strSQL += " " & " where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.区分=" & g保険者区分
        strSQL += " ORDER BY TUKI ASC , NENDO ASC , 区分 ASC "

        CSV_別表N_DT01 = False
        bExists = IO.File.Exists(pPATH)
        ' Code page 932 is Shift-JIS.
        enc = Encoding.GetEncoding(932)
        ' Append mode keeps any rows already in the file and creates the file if it is missing.
        ' That is why bExists is read first: it is the only way to tell afterwards whether this
        ' call created the file.
        writer = New StreamWriter(pPATH, True, enc)
        fOpen = True

        Try
            ' The row counter is reset on every call, so after the call it holds only this call's
            ' rows.
            OUTCNT = 0
            dr1 = db.ExecuteSql2(strSQL)
            If dr1.HasRows Then
                While dr1.Read
                    cYMDAY = dr1("tb1_NENDO")
                    cWAREKI = dr1("tb1_区分")
                    str = ""
                    ' Fixed offsets depend on the layout of the GetWareki and GetWarekiYM results.
                    ' A result shorter than the offset plus length makes Substring throw, which
                    ' ends the export through the Catch below.
                    str = str & """" & GetWareki(dr1("tb1_NENDO")).Substring(5, 2) & """" '年度
                    str = str & ",""" & GetWarekiYM(dr1("tb1_TUKI")).Substring(5, 4) & """"      '月
                    ' Codes are zero-padded to a fixed width, for example TCD 7 becomes "07" and
                    ' HCD 12 becomes "012".
                    str = str & "," & Integer.Parse(dr1("tb1_TCD")).ToString("00") '都道府県
                    str = str & "," & Integer.Parse(dr1("tb1_HCD")).ToString("000") '保険者番号
                    ' 区分 0, 2, 3, 4 and 5 map to N10 to N50. Any other value, such as 1, gives an
                    ' empty quoted field.
                    str = str & ",""" & If(dr1("tb1_区分") = 0, "N10", If(dr1("tb1_区分") = 2, "N20",
                         If(dr1("tb1_区分") = 3, "N30", If(dr1("tb1_区分") = 4, "N40",
                        If(dr1("tb1_区分") = 5, "N50", ""))))) & """"
                    ' Every row carries the constant 1 as its 区分コード.
                    str = str & "," & 1 '区分コード
                    str = str & ",""" & "老人医療" & """"
                    str = str & "," & dr1("tb1_N_2")
                    str = str & "," & dr1("tb1_N_3")
                    str = str & "," & dr1("tb1_N_4")
                    ' For 区分 0 the 老人医療 入院_費用額 is always written as 0, whatever N_5 holds.
                    str = str & "," & If(dr1("tb1_区分") = 0, 0, dr1("tb1_N_5"))
                    str = str & ",""" & "特殊疾病" & """"
                    str = str & "," & dr1("tb1_N_12")
                    str = str & "," & dr1("tb1_N_13")
                    str = str & "," & dr1("tb1_N_14")
                    str = str & "," & dr1("tb1_N_15")
                    str = str & ",""" & "心障医療" & """"
                    str = str & "," & dr1("tb1_N_22")
                    str = str & "," & dr1("tb1_N_23")
                    str = str & "," & dr1("tb1_N_24")
                    str = str & "," & dr1("tb1_N_25")
                    str = str & ",""" & "ひとり親" & """"
                    str = str & "," & dr1("tb1_N_32")
                    str = str & "," & dr1("tb1_N_33")
                    str = str & "," & dr1("tb1_N_34")
                    str = str & "," & dr1("tb1_N_35")
                    str = str & ",""" & "大気汚染自己負担なし" & """"
                    str = str & "," & dr1("tb1_N_42")
                    str = str & "," & dr1("tb1_N_43")
                    str = str & "," & dr1("tb1_N_44")
                    str = str & "," & dr1("tb1_N_45")
                    str = str & ",""" & "大気汚染自己負担あり" & """"
                    str = str & "," & dr1("tb1_N_61A")
                    str = str & "," & dr1("tb1_N_62A")
                    str = str & "," & dr1("tb1_N_63A")
                    str = str & "," & dr1("tb1_N_64A")
                    str = str & ",""" & "Ｃ型肝炎" & """"
                    str = str & "," & dr1("tb1_N_102")
                    str = str & "," & dr1("tb1_N_103")
                    str = str & "," & dr1("tb1_N_104")
                    str = str & "," & dr1("tb1_N_105")
                    str = str & ",""" & "妊娠中毒" & """"
                    str = str & "," & dr1("tb1_N_52")
                    str = str & "," & dr1("tb1_N_53")
                    str = str & "," & dr1("tb1_N_54")
                    str = str & "," & dr1("tb1_N_55")
                    str = str & ",""" & "乳幼児" & """"
                    str = str & "," & dr1("tb1_N_62")
                    str = str & "," & dr1("tb1_N_63")
                    str = str & "," & dr1("tb1_N_64")
                    str = str & "," & dr1("tb1_N_65")
                    str = str & ",""" & "義務教育自己負担あり" & """"
                    str = str & "," & dr1("tb1_N_41A")
                    str = str & "," & dr1("tb1_N_42A")
                    str = str & "," & dr1("tb1_N_43A")
                    str = str & "," & dr1("tb1_N_44A")
                    str = str & ",""" & "義務教育自己負担なし" & """"
                    str = str & "," & dr1("tb1_N_45A")
                    str = str & "," & dr1("tb1_N_46A")
                    str = str & "," & dr1("tb1_N_47A")
                    str = str & "," & dr1("tb1_N_48A")
                    str = str & ",""" & "高校生自己負担あり" & """"
                    str = str & "," & dr1("tb1_N_109A")
                    str = str & "," & dr1("tb1_N_110A")
                    str = str & "," & dr1("tb1_N_111A")
                    str = str & "," & dr1("tb1_N_112A")
                    str = str & ",""" & "高校生自己負担なし" & """"
                    str = str & "," & dr1("tb1_N_113A")
                    str = str & "," & dr1("tb1_N_114A")
                    str = str & "," & dr1("tb1_N_115A")
                    str = str & "," & dr1("tb1_N_116A")
                    str = str & ",""" & "結核精神" & """"
                    str = str & "," & dr1("tb1_N_82")
                    str = str & "," & dr1("tb1_N_83")
                    str = str & "," & dr1("tb1_N_84")
                    str = str & "," & dr1("tb1_N_85")
                    str = str & ",""" & "計" & """"
                    str = str & "," & dr1("tb1_N_91A")
                    str = str & "," & dr1("tb1_N_92A")
                    str = str & "," & dr1("tb1_N_93A")
                    str = str & "," & dr1("tb1_N_94A")
                    str = str & ",""" & "訪問看護" & """"
                    str = str & "," & dr1("tb1_N_111")
                    str = str & "," & dr1("tb1_N_112")
                    str = str & "," & dr1("tb1_N_113")
                    str = str & "," & dr1("tb1_N_114")
                    str = str & "," & dr1("tb1_N_115")
                    ' N_116 is written only for 区分 0, 2 and 5, and is 0 for every other 区分.
                    str = str & "," & If(dr1("tb1_区分") = 0 Or dr1("tb1_区分") = 2 Or dr1("tb1_区分") = 5, dr1("tb1_N_116"), 0)
                    ' Only 区分 0 gets the 一部負担減免 label and its seven values. Other rows get an
                    ' empty quoted label and zeros, so every row keeps the same column count.
                    str = str & "," & """" & If(dr1("tb1_区分") = 0, "一部負担減免", "") & """" '一部負担減免
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_101A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_102A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_103A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_104A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_105A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_106A"), 0)
                    str = str & "," & If(dr1("tb1_区分") = 0, dr1("tb1_N_107A"), 0)

                    ' The line passed to CNM_CUT has 96 fields. These are the 6 key fields, 15
                    ' categories of one label plus four values each (75), 訪問看護 with a label plus
                    ' six values (7), and 一部負担減免 with a label plus seven values (8).
                    writer.WriteLine(CNM_CUT(str))

                    OUTCNT = OUTCNT + 1
                End While
            End If
            writer.Close()
            fOpen = False


        Catch ex As Exception
            ' The Finally block still runs after this rethrow, so the writer is closed and an
            ' empty new file is removed even on failure. The method returns True on completion and
            ' otherwise ends with this exception, never with False.
            Throw New Exception("CSV_別表N_DT01 " & ex.Message, ex)
        Finally
            ' fOpen is still True only when an exception skipped the Close above. The writer is
            ' therefore closed exactly once on both paths, before the delete check needs the file
            ' released.
            If fOpen Then
                writer.Close()
            End If
            ' Delete the file only when this call wrote no rows, the file did not exist
            ' beforehand, and the StreamWriter has since created it. A file that already held
            ' earlier output is kept even when this call adds nothing. In every other case this
            ' call's rows are added to the running total.
            If OUTCNT = 0 And Not (bExists) And IO.File.Exists(pPATH) Then
                IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try

        CSV_別表N_DT01 = True
    End Function

End Class
End Namespace
