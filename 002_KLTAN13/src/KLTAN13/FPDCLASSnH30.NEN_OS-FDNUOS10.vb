Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 年報Ｅ２・Ｅ３表の１レコードを表 TBL_NM の行ごとに ary へ足す（DNE2OS01～13・DNE3OS02～14 と同じ形）。
    ''' COLS(k) は 13 + k 番目の金額の列名（空の項目は 0）、KAISI より前の年度の金額は 0 とする。
    ''' </summary>
    Private Function NEN_OS(ByVal PROC As String, ByVal TBL_NM As String, ByVal KIND As String, ByVal SYU As String,
                            ByVal KEY2 As String, ByVal COLS() As String, ByVal KAISI As String,
                            ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Builds the SELECT text with ? placeholders, then runs it once and appends one
        ' fixed-width record per returned row to ary and the keys arrays.
        Dim SQL As String = ""
        ' Parameter values follow the order of the ? placeholders: start year, end year,
        ' prefecture code, then the insurer code, which is appended only together with its
        ' placeholder. Val turns code text into a number, so non-numeric text becomes 0.
        Dim PRM As New List(Of Object) From {g開始年度, g終了年度, Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)}
        Dim DT As String = ""

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        ' Only named columns are selected. An empty or Nothing entry adds no column, because VB
        ' compares Nothing as equal to "". This is how the all-Nothing arrays passed for tables
        ' without amounts select only the key columns.
        For Each C As String In COLS
            If C <> "" Then SQL &= ",tb1." & C & " as tb1_" & C
        Next
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from " & TBL_NM & " as tb1 "
        SQL &= " where tb1.NENDO between ? and ? and tb1.TCD = ?"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " and tb1.HCD = ?"
            PRM.Add(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ))
        End If
        ' A row is kept only when its insurer exists in 保険者マスタ for the same prefecture and 報告マスタ
        ' flags it with N_FPD = 1. When no 報告マスタ row matches, the subquery yields NULL and the row
        ' is dropped.
        SQL &= " and EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = tb1.HCD and TCD = tb1.TCD) "
        SQL &= " and (select N_FPD from 報告マスタ where TCD = tb1.TCD and HCD = tb1.HCD) = 1"
        ' Insurer codes 901 through 914 are excluded by comparing HCD with each code as text.
        SQL &= " and (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Try
            For Each r As DataRow In db.ExecuteSql(SQL, PRM.ToArray()).Rows
                ' TUKI may be NULL. The default Date value is kept as a marker, so the key year
                ' falls back to NENDO further down.
                Dim wTUKI As Date = New Date
                If IsDBNull(r("tb1_TUKI")) = False Then wTUKI = r("tb1_TUKI")
                Dim wNENDO As Date = r("tb1_NENDO")

                ' 旧保険者コードがあればそれで出す
                Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                ' Refer returns "0" for a numeric column that is NULL or has no row, so "0" here
                ' means there is no old code and the current HCD is used.
                If wOLDHCD = "0" Then wOLDHCD = ""
                Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, r("tb1_HCD"))

                ' DCNT is the shared row counter for ary and all the keys arrays. Each array is
                ' grown to DCNT, so the new record lands at index DCNT and all seven arrays stay
                ' the same length. keys0 is resized but not written here.
                DCNT += 1
                ReDim Preserve ary(DCNT)
                ReDim Preserve keys0(DCNT)
                ReDim Preserve keys1(DCNT)
                ReDim Preserve keys2(DCNT)
                ReDim Preserve keys3(DCNT)
                ReDim Preserve keys4(DCNT)
                ReDim Preserve keys5(DCNT)

                ' The record is fixed-width: two characters from position 5 of the GetWareki
                ' result, a 4-zero filler, a 2-digit prefecture, a 3-digit insurer (the old code
                ' if any), KIND, SYU, "2", today as yyMMdd, and another 4-zero filler.
                DT = ""
                DT &= GetWareki(wNENDO.ToString("yyyy/MM/dd")).Substring(5, 2)
                DT &= "0000"
                DT &= Integer.Parse(r("tb1_TCD")).ToString("00")
                DT &= Integer.Parse(wHCD).ToString("000")
                DT &= KIND
                DT &= SYU
                DT &= "2"
                DT &= Date.Today.ToString("yyMMdd")
                DT &= "0000"
                ' HCD 0, 888 and 999 get "0". Any other insurer gets its DIV from 保険者マスタ; adding 0
                ' turns the returned text into a number, so ToString("0") can format it.
                DT &= IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0"))
                ' Blank fillers of 13, 13 and 8 characters come before the amount fields.
                DT &= "             "
                DT &= "             "
                DT &= "        "
                For Each C As String In COLS
                    ' Each COLS entry yields one 13-character field. The year gate compares
                    ' yyyyMMdd text, which sorts like dates. With KAISI "20220101", NENDO
                    ' 2021-04-01 gives "20210401", which sorts lower, so the field is zeros. No
                    ' text sorts below an empty KAISI, so then no year is gated.
                    If C = "" OrElse wNENDO.ToString("yyyyMMdd") < KAISI Then
                        DT &= "0000000000000"
                    Else
                        ' The field is a sign character followed by 12 digits of the absolute
                        ' value, 13 characters in all. For example, -1234 becomes "-000000001234"
                        ' and 1234 becomes "0000000001234".
                        DT &= IIf(r("tb1_" & C) >= 0, "0", "-") & Math.Abs(Decimal.Parse(r("tb1_" & C))).ToString("000000000000")
                    End If
                Next

                ' The key year comes from TUKI when it was present, otherwise from NENDO.
                If wTUKI = New Date Then
                    keys1(DCNT) = wNENDO.ToString("yyyy")
                Else
                    keys1(DCNT) = wTUKI.ToString("yyyy")
                End If
                keys2(DCNT) = KEY2
                ' keys3 and keys4 use the same padded codes as the record, including any
                ' substituted old insurer code.
                keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00")
                keys4(DCNT) = Integer.Parse(wHCD).ToString("000")
                keys5(DCNT) = SYU
                ary(DCNT) = DT
            Next
        Catch ex As Exception
            ' Any failure is rethrown with PROC in front of the message and the original as the
            ' inner exception. Records appended before the failure stay in the arrays.
            Throw New Exception(PROC & " " & ex.Message, ex)
        End Try

        ' Returns True whenever no exception escapes. An empty result adds nothing and still
        ' returns True.
        Return True
    End Function

    ''' <summary>
    ''' 事業年報Ｅ２表１４（金額の項目なし）
    ''' </summary>
    Function DNE2OS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' New String(14) {} has 15 Nothing entries, so no amount column is selected and all 15
        ' amount fields are written as zeros.
        Return NEN_OS("DNE2OS14", "NENE2", "E2", "14", "252", New String(14) {}, "", g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    ''' <summary>
    ''' 事業年報Ｅ２表１５（金額の項目なし）
    ''' </summary>
    Function DNE2OS15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Return NEN_OS("DNE2OS15", "NENE2", "E2", "15", "252", New String(14) {}, "", g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    ''' <summary>
    ''' 事業年報Ｅ３表０１（DNE2OS01 と同じく、2022 年度からの２項目）
    ''' </summary>
    Function DNE3OS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Only the first two fields read real columns, and only for NENDO on or after 2022-01-01.
        ' The other 13 fields are always zeros.
        Return NEN_OS("DNE3OS01", "NENE3", "E3", "01", "253",
                      {"N0R001", "N0R002", "", "", "", "", "", "", "", "", "", "", "", "", ""}, "20220101",
                      g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    ''' <summary>
    ''' 事業年報Ｅ３表１３（DNE3IS13 が読む N0R181～N0R195）
    ''' </summary>
    Function DNE3OS13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' All 15 fields come from N0R181 to N0R195 with no year gate, because KAISI is empty.
        Return NEN_OS("DNE3OS13", "NENE3", "E3", "13", "253",
                      {"N0R181", "N0R182", "N0R183", "N0R184", "N0R185", "N0R186", "N0R187", "N0R188", "N0R189", "N0R190",
                       "N0R191", "N0R192", "N0R193", "N0R194", "N0R195"}, "",
                      g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    ''' <summary>
    ''' 事業年報Ｅ３表１５（金額の項目なし）
    ''' </summary>
    Function DNE3OS15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Return NEN_OS("DNE3OS15", "NENE3", "E3", "15", "253", New String(14) {}, "", g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    ''' <summary>
    ''' 別表Ｕ年の金額の無い様式 SYU のレコードを行ごとに ary へ足す（FDNUOS08 と同じ形）
    ''' </summary>
    Private Function FDNUOS_0(ByVal PROC As String, ByVal SYU As String, ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim SQL As String = ""
        ' Placeholders are filled in the order they are appended: start year, end year, then the
        ' insurer code and then the prefecture code, each only when given. Swapping the two If
        ' blocks below would need the values swapped as well.
        Dim PRM As New List(Of Object) From {g開始年度, g終了年度}
        Dim str As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += " from 別表U年 as tb1 "
        ' The insurer only has to exist in 保険者マスタ by HCD, and unlike NEN_OS the prefecture filter
        ' is optional.
        SQL += " where tb1.NENDO between ? and ? and EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = tb1.HCD)"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.HCD = ?"
            PRM.Add(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ))
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD = ?"
            PRM.Add(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ))
        End If
        SQL += " and (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Try
            For Each r As DataRow In db.ExecuteSql(SQL, PRM.ToArray()).Rows
                Dim 年度 As Date = r("tb1_NENDO")
                ' Shares DCNT and the arrays with NEN_OS, so each call appends after whatever
                ' earlier calls added.
                DCNT = DCNT + 1
                ReDim Preserve ary(DCNT)
                ReDim Preserve keys0(DCNT)
                ReDim Preserve keys1(DCNT)
                ReDim Preserve keys2(DCNT)
                ReDim Preserve keys3(DCNT)
                ReDim Preserve keys4(DCNT)
                ReDim Preserve keys5(DCNT)
                str = ""
                ' Uses the same fixed-width layout as NEN_OS, except that the era year comes from
                ' GetWarekiYM, the kind is "U " padded to two characters, and HCD is never
                ' replaced by an old code.
                str = str & GetWarekiYM(年度.ToString("yyyy/MM/dd")).Substring(5, 2)
                str = str & "0000"
                str = str & Int32.Parse(r("tb1_TCD")).ToString("00")
                str = str & Int32.Parse(r("tb1_HCD")).ToString("000")
                str = str & "U "
                str = str & SYU
                str = str & "2"
                str = str & DateTime.Today.ToString("yyMMdd")
                str = str & "0000"
                '提供自治体番号
                str = str & If(r("tb1_HCD") >= 1 And r("tb1_HCD") <= 887, Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " AND " & "HCD" & "=" & r("tb1_HCD")), " ")
                str = str & "             "
                str = str & "             "
                str = str & "        "
                ' Writes fifteen zero fields of 13 characters, the same amount area NEN_OS writes.
                For k As Integer = 1 To 15
                    str = str & "0000000000000"
                Next
                keys1(DCNT) = 年度.ToString("yyyy")
                ' keys2 is fixed to "7U0" for these forms, and the key year always comes from
                ' NENDO.
                keys2(DCNT) = "7U0"
                keys3(DCNT) = Int32.Parse(r("tb1_TCD")).ToString("00")
                keys4(DCNT) = Int32.Parse(r("tb1_HCD")).ToString("000")
                keys5(DCNT) = SYU
                ary(DCNT) = str
            Next
        Catch ex As Exception
            Throw New Exception(PROC & " " & ex.Message, ex)
        End Try
        Return True
    End Function

    Function FDNUOS09(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Return FDNUOS_0("FDNUOS09", "09", g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

    Function FDNUOS10(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Return FDNUOS_0("FDNUOS10", "10", g開始年度, g終了年度, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
    End Function

End Class
End Namespace
