Imports System.Data.Odbc
Imports System.Globalization

Imports System.Web.HttpServerUtility


Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    ' KEY2 ﾃﾞｰﾀ種類  : 161(速報)、162(避内)、163(避内以外)
    ' KEY3 ﾄﾄﾞｳﾌｹﾝ
    ' KEY4 保険者
    '
    '
    ' 平成24年度の速報
    '
    Public Function DNFOS24(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim red As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"

        ' Each of the columns N0F346 to N0F360 is written as one sign character plus 12
        ' zero-padded digits. For example, 1234 becomes "0000000001234" and -1234 becomes
        ' "-000000001234". A value over 12 digits makes the record longer.
        sql &= ",tb1.N0F346 as tb1_N0F346"
        sql &= ",tb1.N0F347 as tb1_N0F347"
        sql &= ",tb1.N0F348 as tb1_N0F348"
        sql &= ",tb1.N0F349 as tb1_N0F349"
        '
        sql &= ",tb1.N0F350 as tb1_N0F350"
        sql &= ",tb1.N0F351 as tb1_N0F351"
        sql &= ",tb1.N0F352 as tb1_N0F352"
        '
        sql &= ",tb1.N0F353 as tb1_N0F353"
        sql &= ",tb1.N0F354 as tb1_N0F354"
        sql &= ",tb1.N0F355 as tb1_N0F355"
        sql &= ",tb1.N0F356 as tb1_N0F356"
        '
        sql &= ",tb1.N0F357 as tb1_N0F357"
        sql &= ",tb1.N0F358 as tb1_N0F358"
        sql &= ",tb1.N0F359 as tb1_N0F359"
        sql &= ",tb1.N0F360 as tb1_N0F360"
        '
        sql &= ",tb1.TUKI As tb1_TUKI"
        '
        sql &= " from NENF04 as tb1 "

        ' An empty insurer number selects every reporting insurer in the prefecture. In VB string
        ' comparison, Nothing also equals "".
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The prefecture number is parsed to Long and printed back, so "05" is sent as 5.
            ' Non-numeric input throws here, outside the Try, so that error is not prefixed with
            ' DNFOS24. Years are quoted, with single quotes doubled. A row is kept only if it
            ' exists in 保険者マスタ and its 報告マスタ N_FPD is 1. With no 報告マスタ row the subquery yields
            ' NULL and the row is dropped. Codes 901 to 914 are excluded by text comparison.
            sql = sql &
            " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) &
            " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            "  and " &
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
            "  and " &
            "  HCD=tb1.HCD)=1" &
            " and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above, narrowed to one insurer. The insurer number is parsed like the
            ' prefecture, so "005" is sent as 5.
            sql = sql &
            " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) &
            "   and " &
            "  tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) &
            " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            "  and " &
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
            "  and " &
            "  HCD=tb1.HCD)=1" &
            " and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Any failure is rethrown below, so callers get either True or an exception.
        DNFOS24 = False

        Try
            red = db.ExecuteSql2(sql, -1)

            If red.HasRows Then
                ' TUKI and NENDO are read from each row, so every record gets its own row's
                ' year key. The query has no ORDER BY, so records come in database order.
                While red.Read
                    ' New Date equals Nothing. If TUKI is DBNull it stays so, and the year key falls
                    ' back to NENDO.
                    Dim YYYYM As Date = New Date
                    '
                    If Not IsDBNull(red.Item("tb1_TUKI")) Then
                        YYYYM = red.Item("tb1_TUKI")
                    End If
                    '{2017/11/13 "LT809  ﾌｧｲﾙ編成､帳票作成機能改修要求 2,3 + 6,9"
                    Dim nen As Date = red.Item("tb1_NENDO")

                    '** 概要
                    '
                    ' 報告マスターにて速報の報告対象と成っている保険者は全部出力
                    ' 速報の存否（警告の要素）は報告マスタと確定データの対応する年月で判断し尚かつハードエラーが
                    '  無ければ ary() のｾｯﾄを行う（下段参照）
                    '
                    '** s("ﾃｰﾌﾞﾙ.ﾌｨｰﾙﾄﾞ名")
                    '
                    '** 主キー
                    ' NENDO(年度)	TUKI(YYYY/M/1)	TCD(都道府県コード)	HCD(保険者コード)

                    '** ii_MODE = 15 の仕様記述にもとづく値の移送

                    '（2013/09/12追記　2-5-2を参照のこと）
                    Dim w旧保険者番号 As String
                    w旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & red.Item("tb1_TCD") & " and " & "HCD=" & red.Item("tb1_HCD"))
                    '旧保険者番号が空欄(ゼロ)の場合は空白を入れてください。
                    If w旧保険者番号 = "0" Then
                        w旧保険者番号 = ""
                    End If

                    '旧保険者番号が空白でない場合は旧保険者番号をセットしてください。
                    '旧保険者番号が空白の場合は現保険者番号をセットしてください。
                    Dim w保険者番号 As String
                    ' The old insurer number, when present, replaces the current one in both the
                    ' record and keys4.
                    w保険者番号 = IIf(w旧保険者番号 <> "", w旧保険者番号, red.Item("tb1_HCD"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ' keys0 is resized with the others so all arrays keep the same upper bound.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    Dim a As String = ""

                    ' 順序ｶｷﾀｲ

                    '	0	              形式・データ種別	レイアウト パターン名	2　　レイアウト　7　　黒子表枠
                    '	1	              データの作成年月日	年度・月度・年度月度	6　　府療作成の年月日
                    '	2	              連番	                             0000　　固定値

                    a &= GetWareki(red("tb1_NENDO")).Substring(5, 2)    '   3	              年度	年度	17　　固定値
                    a &= "0000"
                    ' For example, prefecture 1 is written as "01".
                    a &= Integer.Parse(red.Item("tb1_TCD")).ToString("00").ToString    '   8	        都道府県番号	0　　数字	5　　都道府県番号2桁
                    ' For example, insurer 5 is written as "005". A non-numeric number throws, and
                    ' the Catch below wraps the error.
                    a &= Integer.Parse(w保険者番号).ToString("000").ToString           '   	        医療保険者番号	0　　数字	保険者の保険者番号3桁
                    '	6	              事務区分	         0　　数字	8　　固定値F（国保組合以外は半角空白＋F　国保組合の場合は半角7を出力予定）
                    a &= "F "
                    '	7	              保険制度	                    0　　数字	9　　診察年月24年度：24　25年度：25　
                    a &= "24"
                    '	8	              申請区分	               0　　数字	10　　固定値2
                    a &= "2"
                    '	9	              審査年月	                   7　　審査年月7桁
                    a &= Date.Today.ToString("yyMMdd").ToString
                    ' The record carries the run date, so the same data built on different days
                    ' gives different records.
                    a &= "0000"
                    ' Codes 0, 888 and 999 are the ones keys2 maps to data types 161, 163 and 162.
                    ' They get "0" here, and every other code gets DIV from the master. IIf
                    ' evaluates both branches, so the DIV lookup also runs for these three codes.
                    a &= IIf((red.Item("tb1_HCD") = 0 Or red.Item("tb1_HCD") = 888 Or red.Item("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & red("tb1_TCD") & " And " & "HCD" & "=" & red("tb1_HCD")) + 0).ToString("0").ToString)

                    ' 10	   返戻　B　外)　療　表　件　数	         0　　数字	14　　返戻　B　外）療表　件数　既存のＢ-外来合計
                    a &= "             "
                    ' 11	   返戻　B-外)  療　表　金　額	         　　 0　　数字	15　　返戻　B　外）療表　金額　既存のＢ-外来合計
                    a &= "             "
                    ' 12	   返戻　B　入)  療　表　件　数	         0　　数字	12　　固定値　126-Iに変更4/8
                    a &= "        "
                    ' 13	   返戻　B-入)  療　表　金　額	         　　 0　　数字	13　　返戻　B　入）療表　金額　既存のＢ_入院合計
                    a &= IIf((red.Item("tb1_N0F346") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F346") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F346") + 0)).ToString("000000000000"))
                    '
                    ' 14	   返戻　C　外)　療　表　件　数	　　 0　　数字	26　　返戻　C　外）療表　件数　既存のＣ-外来合計
                    ' 15	   返戻　C-外)  療　表　金　額	         　　 0　　数字	27　　返戻　C　外）療表　金額　既存のＣ-外来合計
                    a &= IIf((red.Item("tb1_N0F347") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F347") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F347") + 0)).ToString("000000000000"))
                    '
                    ' 16	   返戻　C　入)  療　表　件　数	         　　 0　　数字	24　　返戻　C　入）療　表件数　既存のＣ-入院合計
                    ' 17	   返戻　C-入)  療　表　金　額	         　　 0　　数字	25　　返戻　C　入）療表　金　額　既存のＣ-入院合計
                    a &= IIf((red.Item("tb1_N0F348") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F348") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F348") + 0)).ToString("000000000000"))
                    '
                    ' 18	   返戻　D- 外)　療　表　件　数	         　　 0　　固定値　141-Bに変更
                    ' 19	   返戻　D-外)　療　表　金　額	         　　 0　　固定値
                    a &= IIf((red.Item("tb1_N0F349") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F349") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F349") + 0)).ToString("000000000000"))
                    '
                    ' 20	   返戻　D-入)　療　表　件　数	         　　 0　　固定値　156-Bに変更4/8
                    ' 21	   返戻　D-入)　療　表　金　額	　　 0　　固定値【4H27/11/10】固定値
                    a &= IIf((red.Item("tb1_N0F350") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F350") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F350") + 0)).ToString("000000000000"))
                    '
                    ' 22	返戻　食事　標準負担額（外）	　　 0　　固定件数　165
                    ' 23	返戻　食事　標準負担額（外）	　　 0　　固定金額　166
                    a &= IIf((red.Item("tb1_N0F351") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F351") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F351") + 0)).ToString("000000000000"))
                    '
                    ' 24	返戻　食事　標準負担額（入）	　　 0　　固定件数　171
                    ' 25	返戻　食事　標準負担額（入）	　　 0　　固定金額　172
                    a &= IIf((red.Item("tb1_N0F352") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F352") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F352") + 0)).ToString("000000000000"))
                    '
                    ' 26	返戻　食事　標準負担額（食事・生活療養）（A）	　　 0　　固定件数　8(A）　食事
                    ' 27	返戻　食事　標準負担額（食事・生活療養）（A）	　　 0　　固定金額　9 (A)　食事・生活
                    a &= IIf((red.Item("tb1_N0F353") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F353") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F353") + 0)).ToString("000000000000"))
                    '
                    ' 28	返戻　食事　標準負担額（食事・生活療養）（B）	　　 0　　固定件数　10　　　食事
                    ' 29	返戻　食事　標準負担額（食事・生活療養）（B）	　　 0　　固定金額　11 　　食事・生活
                    a &= IIf((red.Item("tb1_N0F354") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F354") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F354") + 0)).ToString("000000000000"))

                    '	30	 返戻　食事　標準負担額（食事・生活療養）（C）	　　 0　　固定件数　12　　　食事
                    a &= IIf((red.Item("tb1_N0F355") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F355") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F355") + 0)).ToString("000000000000"))
                    '
                    ' 32	 返戻　食事　標準負担額（食事・生活療養）（D）	　　 0　　固定件数　14　　　食事
                    ' 33	 返戻　食事　標準負担額（食事・生活療養）（D）	　　 0　　固定金額　15　　食事・生活
                    a &= IIf((red.Item("tb1_N0F356") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F356") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F356") + 0)).ToString("000000000000"))
                    '
                    ' 34	 食事　標準負担額（外）	　　 0　　固定
                    ' 35	 食事　標準負担額（外）　小計　　 0　　固定
                    a &= IIf((red.Item("tb1_N0F357") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F357") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F357") + 0)).ToString("000000000000"))
                    '
                    ' 36	旧　生活　標準負担額（外）	　　 0　　固定
                    ' 37	旧　生活　標準負担額（外）　小計	　　 0　　固定
                    a &= IIf((red.Item("tb1_N0F358") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F358") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F358") + 0)).ToString("000000000000"))
                    '
                    ' 38	 食事　標準負担額（入）	　　 0　　固定
                    ' 39	 食事　標準負担額（入）　小計	　　 0　　固定
                    a &= IIf((red.Item("tb1_N0F359") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F359") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F359") + 0)).ToString("000000000000"))
                    '
                    ' 40	旧　生活　標準負担額（入）	　　 0　　固定
                    ' 41	旧　生活　標準負担額（入）　小計	　　 0　　固定
                    a &= IIf((red.Item("tb1_N0F360") + 0 >= 0), "0" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F360") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(red.Item("tb1_N0F360") + 0)).ToString("000000000000"))
                    '
                    If YYYYM = Nothing Then
                        keys1(DCNT) = nen.ToString("yyyy")
                    Else
                        keys1(DCNT) = YYYYM.ToString("yyyy")
                    End If
                    '"LT809  ﾌｧｲﾙ編成､帳票作成機能改修要求 2,3}
                    keys2(DCNT) = IIf(red.Item("tb1_HCD") = 0, "161",
                                        IIf(red.Item("tb1_HCD") = 999, "162",
                                            IIf(red.Item("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(red.Item("tb1_TCD")).ToString("00").ToString
                    ' This key uses the same number written into the record, so the two agree.
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    ' This key matches the "24" written into the 保険制度 field, so the two must
                    ' change together.
                    keys5(DCNT) = "24"
                    '** 完成ｾｯﾄ
                    ary(DCNT) = a
                End While
            End If
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNFOS24 " & ex.Message, ex)
        Finally
            If red IsNot Nothing Then red.Dispose()
        End Try

        DNFOS24 = True
    End Function
End Class
End Namespace
