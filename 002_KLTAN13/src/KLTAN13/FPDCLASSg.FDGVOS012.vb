Option Explicit On
Imports System
Imports System.Linq
Imports System.Web
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Runs one query over 別表V and appends one fixed-width text record per returned row to ary,
    ''' with matching sort keys in keys1 to keys5 at the same index. Several calls can be combined,
    ''' because the arrays keep growing across calls.
    ''' </summary>
    Function FDGVOS012(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String
        ' The month bounds go inside quoted SQL literals, so any single quote in them is doubled
        ' first.
        Dim w_開始年月 As String = Replace(g開始年月, "'", "''")
        Dim w_終了年月 As String = Replace(g終了年月, "'", "''")

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO" 'データ年度 年度（成年月日、保険種別を除き、100未満の数値)
        SQL = SQL & ",tb1.TUKI as tb1_TUKI" '対象年月 年月日（ＹＹＹＹＭＭＤＤ形式 年月日データでは、ゼロを付した後の数値 -> 西暦年月）
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & ",tb1.V_1 as tb1_V_1" '療養の給付 金額（費用額）1円単位 (療養の給付)
        SQL = SQL & ",tb1.V_3 as tb1_V_3" '訪問看護療養費 金額（費用額）1円単位 (訪問看護療養費)
        SQL = SQL & ",tb1.V_4 as tb1_V_4" '療養費 金額（費用額）1円単位 (療養費)
        SQL = SQL & ",tb1.V_5 as tb1_V_5" '移送費 金額（費用額）1円単位 (移送費)
        SQL = SQL & ",tb1.V_6 as tb1_V_6" '家族療養費 金額（費用額）1円単位 (家族療養費)
        SQL = SQL & ",tb1.V_12 as tb1_V_12" '療養費(柔道整復) 金額（費用額）1円単位 (療養費（柔道整復）)
        SQL = SQL & ",tb1.V_14 as tb1_V_14" '不正利得徴収金 金額（費用額）1円単位 (不正利得徴収金)
        SQL = SQL & ",tb1.V_15 as tb1_V_15" '後期高齢者療養給付費(療養の給付) 金額（費用額）1円単位 (後期高齢者療養給付費（療養の給付）)
        SQL = SQL & ",tb1.V_16 as tb1_V_16" '後期高齢者療養給付費(療養費) 金額（費用額）1円単位 (後期高齢者療養給付費（療養費）)
        SQL = SQL & ",tb1.V_17 as tb1_V_17" '後期高齢者療養給付費(食事療養費) 金額（費用額）1円単位 (後期高齢者療養給付費（食事療養費）)
        SQL = SQL & ",tb1.V_23 as tb1_V_23" '一部負担金 金額（費用額）1円単位 (一部負担金)
        SQL = SQL & ",tb1.V_25 as tb1_V_25" '医学管理等 金額（費用額）1円単位 (医学管理等)
        SQL = SQL & ",tb1.V_26 as tb1_V_26" '在宅医療 金額（費用額）1円単位 (在宅医療)
        SQL = SQL & ",tb1.V_27 as tb1_V_27" '検査 金額（費用額）1円単位 (検査)
        SQL = SQL & ",tb1.V_28 as tb1_V_28" '画像診断 金額（費用額）1円単位 (画像診断)
        SQL = SQL & " from 別表V as tb1 "
        ' An empty insurer code selects every insurer found in 保険者マスタ, except HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " &
       " tb1.TUKI between '" & w_開始年月 & "' and '" & w_終了年月 & "' and " &
       "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " &
       " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            Dim w_HCD As String = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ' An all-digit code such as "012" goes into the SQL unquoted. Any other text is
            ' wrapped in quotes with its inner quotes doubled, so it is compared as a string
            ' literal.
            If Not w_HCD.All(AddressOf Char.IsDigit) Then w_HCD = "'" & Replace(w_HCD, "'", "''") & "'"
            SQL = SQL & " where " &
" tb1.TUKI between '" & w_開始年月 & "' and '" & w_終了年月 & "' and " &
"  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " &
"   and   tb1.HCD=" & w_HCD & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' Both WHERE branches end in a complete condition, so this filter can be joined with
        ' "and". Val reads only the leading number, so "13" gives 13 and a non-numeric code gives
        ' 0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' Failures are rethrown rather than returned, so the caller sees either True or an
        ' exception.
        FDGVOS012 = False
        Try
            dr = db.ExecuteSql2(SQL)

            If dr.HasRows = True Then
                Dim W_年月 As Date
                Dim w_年度 As Date
                Dim w1 As String
                While dr.Read
                    ' A NULL TUKI or NENDO fails this Date conversion, and the error comes back
                    ' through the wrapper in the Catch block.
                    w_年月 = dr("tb1_TUKI")
                    w_年度 = dr("tb1_NENDO")

                    ' DCNT is shared class state and is never reset here, so rows append after
                    ' those of earlier calls. All seven arrays are resized together so one index
                    ' matches across them. keys0 is grown but not assigned in this method.
                    DCNT += 1 : ReDim Preserve ary(DCNT) : ReDim Preserve keys0(DCNT) : ReDim Preserve keys1(DCNT) : ReDim Preserve keys2(DCNT) : ReDim Preserve keys3(DCNT) : ReDim Preserve keys4(DCNT) : ReDim Preserve keys5(DCNT)

                    'レコードの内容作成
                    Dim WARIcd As Integer
                    w1 = ""
                    ' The year takes two characters of the GetWarekiYM text from position 5. The
                    ' next field takes four characters from the same position.
                    w1 += GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2) '請求年度　２桁
                    w1 += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) '診療年月　４ｹタ
                    ' Integer.Parse throws on a non-numeric code. Zero padding gives fixed widths,
                    ' so TCD 7 becomes "07" and HCD 12 becomes "012".
                    WARIcd = Integer.Parse(dr("tb1_TCD")) : w1 += WARIcd.ToString("00") '都道府県区分　２ｹﾀ
                    WARIcd = Integer.Parse(dr("tb1_HCD")) : w1 += WARIcd.ToString("000") '保険者　３ｹﾀ
                    '経理区分
                    w1 += If(dr("tb1_区分") = 2, "V2", If(dr("tb1_区分") = 3, "V3", If(dr("tb1_区分") = 4, "V4", If(dr("tb1_区分") = 5, "V5", "V "))))
                    ' This is the same constant that is stored in keys5 below.
                    w1 += "01" '医療の種類　２ｹﾀ
                    w1 += "1" '老人保健の種類　１ｹタ
                    ' The creation date is the run date, so the same data produces different
                    ' records on different days.
                    w1 += Date.Today.ToString("yyMMdd") '作成年月日　西暦下２桁＋年月日
                    ' Months before 2002-06-01 shift back 2 months, and later ones shift back 3.
                    ' The yyyyMMdd text compares correctly as a string because both sides are
                    ' eight fixed-width digits.
                    w1 += If(w_年月.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)) '処理年月

                    ' Only codes from "001" to "887" take the DIV value looked up in 保険者マスタ for
                    ' this TCD and HCD. Any other code gets a single space.
                    w1 += If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ") '保険者番号(請求先)　８ｹﾀﾞが０をセット　※加算分の時セットする
                    w1 += "             " '資格確認番号（８他）
                    w1 += "             " '番号継続区分
                    w1 += "        " '公費負担者番号（８ｹﾀﾞが０をセット）

                    '① １行目
                    w1 += If(dr("tb1_V_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_1"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_1"))).ToString("000000000000"))
                    ' Each of the fifteen amounts uses 13 characters: "0" or "-", then the
                    ' absolute value padded to 12 digits. For example, -345 becomes
                    ' "-000000000345". A value longer than 12 digits widens its field and shifts
                    ' every later column.
                    w1 += If(dr("tb1_V_3") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_3"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_3"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_4") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_4"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_4"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_5") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_5"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_5"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_6") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_6"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_6"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_12") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_12"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_12"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_14") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_14"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_14"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_15") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_15"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_15"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_16") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_16"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_16"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_17") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_17"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_17"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_23") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_23"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_23"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_25") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_25"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_25"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_26") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_26"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_26"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_27") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_27"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_27"))).ToString("000000000000"))
                    w1 += If(dr("tb1_V_28") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_V_28"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_V_28"))).ToString("000000000000"))

                    ' keys1 holds the four-digit year of TUKI.
                    If IsDBNull(w_年月) Then keys1(DCNT) = w_年度.ToString("yyyy") Else keys1(DCNT) = w_年月.ToString("yyyy")
                    ' The prefix is "3" when TUKI falls in April or May and the NENDO year differs
                    ' from the TUKI year. Otherwise it is "5". The suffix is 区分 when it is 2 to 5,
                    ' and 0 otherwise. For example, NENDO 2019 with TUKI 2020-04 and 区分 3 gives
                    ' "3V3".
                    If (w_年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w_年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (w_年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w_年月.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then
                        keys2(DCNT) = IIf(dr("tb1_区分") = 2, "3V2", If(dr("tb1_区分") = 3, "3V3", If(dr("tb1_区分") = 4, "3V4", If(dr("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(dr("tb1_区分") = 2, "5V2", If(dr("tb1_区分") = 3, "5V3", If(dr("tb1_区分") = 4, "5V4", If(dr("tb1_区分") = 5, "5V5", "5V0"))))
                    End If
                    ' These keys use the same padded codes that are written into the record.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"

                    ' The record is stored only after all fields and keys are built, so a row that
                    ' fails mid-way leaves its slot empty while its key slots may already be
                    ' filled.
                    ary(DCNT) = w1

                End While
            End If
        Catch ex As Exception
            ' Rows appended before the failure stay in the arrays. The method name is prefixed to
            ' the message, and the original exception is kept as the inner one.
            Throw New Exception(" FDGVOS012 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success path and the error path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' True means only that the query and formatting finished. A query with no rows also
        ' returns True and appends nothing.
        FDGVOS012 = True
    End Function
End Class
End Namespace
