' Reads yearly rows from the 別表V年 table and turns each one into a fixed-width text record for a
' range of fiscal years, optionally narrowed to one insurer and one prefecture code. Every row is
' appended to the shared array ary, together with sort keys in the parallel arrays keys1 to keys5.
' All of these arrays share the index DCNT, which grows across calls, so output from earlier calls
' stays in place. The caller either gets True after all rows are stored or gets an exception.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '別表V年
    '------------------------------------------------------------
    '   別表V年
    '                                       2008.11.20
    '*************************************************************
    Public Function FDNVOS012(
                    ByVal g開始年度 As String,
                    ByVal g終了年度 As String,
                    ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                    ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                    ) As Boolean

        ' The reader is declared outside the Try so that the Finally block can dispose of it
        ' whether or not the query succeeds.
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        ' Holds the record for one row only and is cleared at the start of each loop pass.
        Dim frecord As String = ""
        ' Receives NENDO converted to a Date and is used only to build the four-digit year in
        ' keys1.
        Dim w_年月日 As Date

        ' The column aliases with the tb1_ prefix are the names the loop below reads through
        ' dr.Item, so a renamed alias must also change there.
        SQL = "SELECT "
        SQL += " tb1.NENDO as tb1_NENDO"            'bf頁
        SQL += ",tb1.TCD as tb1_TCD"                'bf頁
        SQL += ",tb1.HCD as tb1_HCD"                'gtno
        SQL += ",tb1.区分 as tb1_区分"              'va1 
        SQL += ",tb1.V_1 as tb1_V_1"
        SQL += ",tb1.V_3 as tb1_V_3"
        SQL += ",tb1.V_4 as tb1_V_4"
        SQL += ",tb1.V_5 as tb1_V_5"
        SQL += ",tb1.V_6 as tb1_V_6"

        SQL += ",tb1.V_12 as tb1_V_12"
        SQL += ",tb1.V_14 as tb1_V_14"
        SQL += ",tb1.V_15 as tb1_V_15"
        SQL += ",tb1.V_16 as tb1_V_16"
        SQL += ",tb1.V_17 as tb1_V_17"

        SQL += ",tb1.V_23 as tb1_V_23"
        SQL += ",tb1.V_25 as tb1_V_25"
        SQL += ",tb1.V_26 as tb1_V_26"
        SQL += ",tb1.V_27 as tb1_V_27"
        SQL += ",tb1.V_28 as tb1_V_28"

        SQL += " FROM 別表V年 as tb1 "
        ' An empty insurer number means all insurers. In both branches a row needs a matching HCD
        ' in 保険者マスタ, and HCD values 901 to 914 are left out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Each single quote in the year bounds is doubled so that it stays inside the SQL
            ' string literal.
            SQL = SQL & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                  & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' The insurer number goes into the SQL without quotes, so it must be numeric. This
            ' check runs before the Try, so the ArgumentException reaches the caller without the
            ' prefix added in the Catch.
            If Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) Then
                Throw New ArgumentException("FDNVOS012 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
            End If
            SQL = SQL & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                  & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" _
                   & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' An empty prefecture code adds no TCD filter.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads only the leading numeric part of the text. For example, "13" gives TCD=13,
            ' and text with no leading digits gives TCD=0.
            SQL = SQL & " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' This False is replaced by True at the end. On failure the method throws instead of
        ' returning, so callers never see False.
        FDNVOS012 = False

        Try
            dr = db.ExecuteSql2(SQL, -1)

            ' An empty result leaves DCNT and every array unchanged, and the method still returns
            ' True.
            If dr.HasRows = True Then
                While dr.Read() = True
                    ' NENDO must convert to a Date, or the Catch below wraps the conversion error.
                    w_年月日 = dr.Item("tb1_NENDO")

                    ' DCNT is incremented before the arrays are resized, so the new row goes at
                    ' the new upper bound after entries from earlier calls. keys0 is resized as
                    ' well so that all seven arrays keep the same bound.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'ファイル区分
                    frecord = ""
                    ' Takes the two characters starting at index 5 of what GetWarekiYM returns for
                    ' NENDO, which the existing comment calls the last two digits of the Japanese
                    ' era year.
                    frecord = frecord & (GetWarekiYM(DateTime.Parse(dr.Item("tb1_NENDO"))).Substring(5, 2)) '和暦の下二桁               

                    '特に意味はないが改めて元号を0円始まり4ケタで出力(ｿｰﾄのため)
                    frecord = frecord & "0000"

                    '都道府県コード
                    frecord = frecord & Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    '保険者コード
                    frecord = frecord & Integer.Parse(dr.Item("tb1_HCD")).ToString("000")

                    ' 区分 values 2 to 5 become "V2" to "V5", and any other value becomes "V ", so
                    ' the field is always two characters wide.
                    frecord = frecord & If(dr.Item("tb1_区分") = 2, "V2",
                                           If(dr.Item("tb1_区分") = 3, "V3",
                                           If(dr.Item("tb1_区分") = 4, "V4",
                                           If(dr.Item("tb1_区分") = 5, "V5",
                                              "V "))))
                    'レコード順序コード
                    frecord = frecord & ("01")
                    'レコード種別
                    frecord = frecord & "2"
                    '基準日付
                    '入力:システム日付
                    frecord = frecord & System.DateTime.Today.ToString("yyMMdd")
                    'サービス提供年月の空白処理
                    frecord = frecord & "0000"
                    '保険者住所地名制御（リファレンスタイプの領域に取得）
                    frecord = frecord & If(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887",
                                           Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " AND " _
                                               & "HCD" & "=" & dr.Item("tb1_HCD")),
                                           " ")
                    '請求年月
                    '入力:空白
                    frecord = frecord & ("             ")
                    '支払決定年月日
                    '入力：空白
                    frecord = frecord & ("             ")
                    'データ処理希望
                    '入力：空白
                    frecord = frecord & ("        ")

                    '単位数(V1)
                    frecord = frecord & If(dr.Item("tb1_V_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_1"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_1"))).ToString("000000000000"))
                    '単位数(V3)
                    frecord = frecord & If(dr.Item("tb1_V_3") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_3"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_3"))).ToString("000000000000"))
                    '単位数(V4)
                    frecord = frecord & If(dr.Item("tb1_V_4") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_4"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_4"))).ToString("000000000000"))
                    '単位数(V5)
                    frecord = frecord & If(dr.Item("tb1_V_5") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_5"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_5"))).ToString("000000000000"))
                    '単位数(V6)
                    frecord = frecord & If(dr.Item("tb1_V_6") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_6"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_6"))).ToString("000000000000"))

                    '負担上限額管理結果対象額(V12)
                    frecord = frecord & If(dr.Item("tb1_V_12") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_12"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_12"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V14)
                    frecord = frecord & If(dr.Item("tb1_V_14") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_14"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_14"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V15)
                    frecord = frecord & If(dr.Item("tb1_V_15") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_15"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_15"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V16)
                    frecord = frecord & If(dr.Item("tb1_V_16") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_16"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_16"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V17)
                    frecord = frecord & If(dr.Item("tb1_V_17") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_17"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_17"))).ToString("000000000000"))

                    '負担上限額管理結果対象額(V23)
                    frecord = frecord & If(dr.Item("tb1_V_23") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_23"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_23"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V25)
                    frecord = frecord & If(dr.Item("tb1_V_25") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_25"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_25"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V26)
                    frecord = frecord & If(dr.Item("tb1_V_26") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_26"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_26"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V27)
                    frecord = frecord & If(dr.Item("tb1_V_27") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_27"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_27"))).ToString("000000000000"))
                    '負担上限額管理結果対象額(V28)
                    frecord = frecord & If(dr.Item("tb1_V_28") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_28"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_28"))).ToString("000000000000"))


                    ' keys1 is the Gregorian year of NENDO, for example "2008" for a date in 2008.
                    keys1(DCNT) = w_年月日.ToString("yyyy")
                    ' The key uses "3V0" for values outside 2 to 5, while the record itself uses
                    ' "V ", so the key and the record text differ in that case.
                    keys2(DCNT) = If(dr.Item("tb1_区分") = 2, "3V2",
                                   If(dr.Item("tb1_区分") = 3, "3V3",
                                   If(dr.Item("tb1_区分") = 4, "3V4",
                                   If(dr.Item("tb1_区分") = 5, "3V5",
                                      "3V0"))))
                    ' TCD and HCD are zero-padded the same way as in the record. For example, TCD
                    ' 5 gives "05" and HCD 12 gives "012".
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr.Item("tb1_HCD")).ToString("000")
                    ' Matches the record order code "01" written into frecord.
                    keys5(DCNT) = "01"
                    ' Each amount field in the record is 13 characters: "0" or "-" followed by the
                    ' absolute value padded to 12 digits. For example, 1234 becomes
                    ' "0000000001234" and -56 becomes "-000000000056".
                    ary(DCNT) = frecord
                End While
            End If

        Catch ex As Exception

            ' Query and conversion errors are rethrown with the method name in front, and the
            ' original error is kept as the inner exception.
            Throw New Exception("FDNVOS012 " & ex.Message, ex)

        Finally
            ' The null check covers a failure inside ExecuteSql2, where no reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' This line is reached only when the query and every row conversion have finished.
        FDNVOS012 = True

    End Function
End Class
End Namespace
