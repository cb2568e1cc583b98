' Builds one fixed-width text record per matching NENF04 row and appends it to the class's shared
' arrays, for report type "31". The rows are selected by a year range and a prefecture code, and
' optionally by one insurer. DNFOS31 builds the SQL, reads the rows through db.ExecuteSql2, and
' uses Refer to look up OLDHCD and DIV in 保険者マスタ for each row. Each row raises the shared counter
' DCNT, grows ary and keys0 to keys5 to that index, and stores the record in ary and its sort keys
' in keys1 to keys5 at the same position.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' The years are compared as quote-escaped strings in BETWEEN, while the prefecture and insurer
    ''' numbers pass through CLng. This runs before the Try, so a non-numeric number throws without
    ''' the method's prefix on the message. An empty insurer number selects every insurer of the
    ''' prefecture.
    ''' </summary>
    Public Function DNFOS31(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rc As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim selHCD As String = ""
        Dim strDATA As String = ""
        Dim tmp As String
        ' wHKNJANUM holds the NENDO value as a date and is the fallback year for keys1 when TUKI
        ' is NULL.
        Dim wHKNJANUM As Date
        Dim wDate As Date

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0F451 as tb1_N0F451"
        SQL &= ",tb1.N0F452 as tb1_N0F452"
        SQL &= ",tb1.N0F453 as tb1_N0F453"
        SQL &= ",tb1.N0F454 as tb1_N0F454"
        SQL &= ",tb1.N0F455 as tb1_N0F455"
        SQL &= ",tb1.N0F456 as tb1_N0F456"
        SQL &= ",tb1.N0F457 as tb1_N0F457"
        SQL &= ",tb1.N0F458 as tb1_N0F458"
        SQL &= ",tb1.N0F459 as tb1_N0F459"
        SQL &= ",tb1.N0F460 as tb1_N0F460"
        SQL &= ",tb1.N0F461 as tb1_N0F461"
        SQL &= ",tb1.N0F462 as tb1_N0F462"
        SQL &= ",tb1.N0F463 as tb1_N0F463"
        SQL &= ",tb1.N0F464 as tb1_N0F464"
        SQL &= ",tb1.N0F465 as tb1_N0F465"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENF04 as tb1 "
        ' The two branches differ only by the tb1.HCD equality filter, so any change to the shared
        ' filters has to be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where "
            SQL = SQL & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL = SQL & "  and "
            SQL = SQL & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & " and "
            ' Rows are kept only if the insurer exists in 保険者マスタ and its 報告マスタ entry has N_FPD
            ' equal to 1. The list that follows leaves out insurer codes 901 to 914.
            SQL = SQL & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and "
            SQL = SQL & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            SQL = SQL & " and "
            SQL = SQL & "  HCD=tb1.HCD)=1"
            '集合は除く
            SQL &= " and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where "
            SQL = SQL & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL = SQL & "  and "
            SQL = SQL & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & "   and "
            ' CLng turns the insurer number into a bare integer literal, so an input of "012" is
            ' sent as 12.
            SQL = SQL & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & " and "
            SQL = SQL & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and "
            SQL = SQL & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            SQL = SQL & " and "
            SQL = SQL & "  HCD=tb1.HCD)=1"
            '集合は除く
            SQL &= " and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        rc = False

        Try
            ' The reader opened here is released in the Finally block whether or not the loop
            ' finishes.
            dr = db.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                Do Until dr.Read = False
                    ' New Date(0) is the same value as Nothing for Date, so the test before keys1
                    ' treats a NULL TUKI as missing.
                    wDate = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then _
                        wDate = CDate(dr("tb1_TUKI"))
                    wHKNJANUM = CDate(dr("tb1_NENDO"))

                    ' An OLDHCD of "0" or empty means there is no old number, so selHCD falls back
                    ' to the row's own HCD. For example, OLDHCD "0" with HCD 12 gives selHCD 12.
                    ' selHCD feeds both the record and keys4.
                    tmp = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If tmp = "0" Then tmp = ""
                    selHCD = IIf(tmp <> "", tmp, dr("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so this row is written at the
                    ' new index DCNT in every array.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strDATA = ""

                    '年度
                    strDATA &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '事業所番号
                    strDATA &= "0000"
                    ' Each number is zero-padded to a fixed width. For example, TCD 7 and selHCD
                    ' 12 give "0000" followed by "07" and "012". Integer.Parse throws if OLDHCD is
                    ' not numeric.
                    strDATA &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    strDATA &= Integer.Parse(selHCD).ToString("000").ToString
                    '情報区分
                    strDATA &= "F "
                    'データ種
                    strDATA &= "31"
                    strDATA &= "2"
                    '納品年月日
                    strDATA &= Date.Today.ToString("yyMMdd").ToString
                    ' After this filler come the DIV digit, 34 spaces and fifteen amounts, N0F451
                    ' to N0F465. Each amount is 13 characters: "0" for zero or positive, "-" for
                    ' negative, then the absolute value padded to twelve digits. For example,
                    ' -1234 becomes "-000000001234". A value wider than twelve digits is not cut,
                    ' so the record grows longer.
                    strDATA &= "0000"

                    ' Insurer codes 0, 888 and 999 write "0", and every other code writes the DIV
                    ' value from the master. Adding 0 makes that value numeric before it is
                    ' formatted. IIf evaluates both branches, so Refer runs even for 0, 888 and
                    ' 999.
                    strDATA &= IIf(
                        dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999,
                        "0",
                        (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString
                        )
                    '空白１３桁
                    strDATA &= "             "
                    '空白１３桁
                    strDATA &= "             "
                    '空白８桁
                    strDATA &= "        "

                    '事業費収入
                    strDATA &= IIf(dr("tb1_N0F451") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F451") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F451") + 0)).ToString("000000000000")
                        )

                    '事業費助成
                    strDATA &= IIf(dr("tb1_N0F452") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F452") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F452") + 0)).ToString("000000000000")
                        )

                    '事業費繰入　一般繰入金
                    strDATA &= IIf(dr("tb1_N0F453") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F453") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F453") + 0)).ToString("000000000000")
                        )

                    '事業費繰入　その他
                    strDATA &= IIf(dr("tb1_N0F454") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F454") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F454") + 0)).ToString("000000000000")
                        )

                    '基金収入
                    strDATA &= IIf(dr("tb1_N0F455") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F455") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F455") + 0)).ToString("000000000000")
                        )

                    '補助金収入
                    strDATA &= IIf(dr("tb1_N0F456") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F456") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F456") + 0)).ToString("000000000000")
                        )

                    '調整保険料
                    strDATA &= IIf(dr("tb1_N0F457") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F457") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F457") + 0)).ToString("000000000000")
                        )

                    '土地建物賃借料
                    strDATA &= IIf(dr("tb1_N0F458") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F458") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F458") + 0)).ToString("000000000000")
                        )

                    '土地建物賃借料　共済組合
                    strDATA &= IIf(dr("tb1_N0F459") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F459") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F459") + 0)).ToString("000000000000")
                        )

                    '共済組合　拠出金
                    strDATA &= IIf(dr("tb1_N0F460") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F460") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F460") + 0)).ToString("000000000000")
                        )

                    '共済組合　その他拠出金
                    strDATA &= IIf(dr("tb1_N0F461") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F461") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F461") + 0)).ToString("000000000000")
                        )

                    '法定外　保健給付費　退職者医療
                    strDATA &= IIf(dr("tb1_N0F462") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F462") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F462") + 0)).ToString("000000000000")
                        )

                    '法定外　保健給付費　その他医療
                    strDATA &= IIf(dr("tb1_N0F463") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F463") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F463") + 0)).ToString("000000000000")
                        )

                    '法定外　保健給付費　介護
                    strDATA &= IIf(dr("tb1_N0F464") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F464") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F464") + 0)).ToString("000000000000")
                        )

                    '老人保健　医療給付費拠出金　退職者医療　　（平成２１年度）
                    strDATA &= IIf(dr("tb1_N0F465") + 0 >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F465") + 0)).ToString("000000000000"),
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F465") + 0)).ToString("000000000000")
                        )

                    ' keys1 is the year of TUKI when it is present, otherwise the year of NENDO.
                    If wDate = Nothing Then
                        keys1(DCNT) = wHKNJANUM.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDate.ToString("yyyy")
                    End If
                    ' keys2 classifies the row: HCD 0 gives "161", 999 gives "162", 888 gives
                    ' "163", and any other code gives "261".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161",
                                    IIf(dr("tb1_HCD") = 999, "162",
                                        IIf(dr("tb1_HCD") = 888, "163",
                                            "261")
                                        )
                                    )
                    ' keys3 and keys4 repeat the prefecture and insurer parts of the record.
                    ' Because keys4 uses selHCD, it holds the old insurer number when one exists.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(selHCD).ToString("000").ToString
                    keys5(DCNT) = "31" '帳票種類

                    ' The record goes in ary at the same index as its keys, so the arrays must
                    ' stay aligned by DCNT.
                    ary(DCNT) = strDATA
                Loop
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception. Because every error is rethrown, the function never returns
            ' False.
            Throw New Exception("DNFOS31 " & ex.Message(), ex)
        Finally
            ' The reader is disposed on both the normal path and the error path. It is still
            ' Nothing only if ExecuteSql2 failed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' True means the query and formatting finished, even when no row matched and nothing was
        ' appended.
        rc = True
        Return rc
    End Function
End Class
End Namespace
