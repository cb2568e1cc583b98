' Reads yearly amount rows for one prefecture, and optionally one insurer, and turns each row into
' a fixed-width text record of form type 08. It stores each record with its sort keys in arrays
' held by the class. DNCOS08 builds the filtering SQL, runs it through db.ExecuteSql2, and looks
' up each row's old insurer number and division through Refer. It then grows ary and keys0 through
' keys5 by one slot at index DCNT. CodeLiteral normalizes the numeric codes placed into the SQL.
' DCNT and the arrays are class state and are not reset here, so each call appends after whatever
' records are already held.
Imports System
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been appended; any failure in the query or in formatting is
    ''' rethrown wrapped, not returned as False. The prefecture code, and the insurer code when
    ''' given, must parse as integers, or CodeLiteral throws before any query runs.
    ''' </summary>
    Public Function DNCOS08(ByVal g開始年度 As String, ByVal g終了年度 As String _
                            , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql08 As String = ""
        Dim sql As String = ""
        ''----------------------------
        '' *8 拡張共通情報(１)
        ''----------------------------
        sql08 = "select "
        ' Every column gets a tb1_ alias, and the loop reads fields only by these aliases, so
        ' renaming a column needs a matching change there.
        sql08 &= " tb1.NENDO as tb1_NENDO" '年度
        sql08 &= ",tb1.TCD as tb1_TCD" '都道府県コード
        sql08 &= ",tb1.HCD as tb1_HCD" '保険者コード
        sql08 &= ",tb1.N0C106 as tb1_N0C106" '484(106)項目金額(3D)
        sql08 &= ",tb1.N0C107 as tb1_N0C107" '485(107)項目金額(3D)
        sql08 &= ",tb1.N0C108 as tb1_N0C108" '487(108)項目金額(3D)
        sql08 &= ",tb1.N0C109 as tb1_N0C109" '489(109)項目金額(3D)
        sql08 &= ",tb1.N0C110 as tb1_N0C110" '490(110)項目金額(3D)
        sql08 &= ",tb1.N0C111 as tb1_N0C111" '496(111)項目金額(3D)
        sql08 &= ",tb1.N0C112 as tb1_N0C112" '500(112)項目金額(3D)
        sql08 &= ",tb1.N0C113 as tb1_N0C113" '505(113)項目金額(3D)
        sql08 &= ",tb1.N0C114 as tb1_N0C114" '506(114)項目金額(3D)
        sql08 &= ",tb1.N0C115 as tb1_N0C115" '507(115)項目金額(3D)
        sql08 &= ",tb1.N0C116 as tb1_N0C116" '508(116)項目金額(3D)
        sql08 &= ",tb1.N0C117 as tb1_N0C117" '509(117)項目金額(3D)
        sql08 &= ",tb1.N0C118 as tb1_N0C118" '526(118)項目金額(3D)
        sql08 &= ",tb1.N0C119 as tb1_N0C119" '527(119)項目金額(3D)
        sql08 &= ",tb1.N0C120 as tb1_N0C120" '532(120)項目金額(3D)
        ' TUKI may be NULL; the loop then takes the year for keys1 from NENDO instead.
        sql08 &= ",tb1.TUKI As tb1_TUKI" '月
        sql08 &= " from NENC0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Both branches keep only
        ' rows whose insurer exists in 保険者マスタ, whose 報告マスタ row has N_FPD = 1, and whose HCD is not
        ' 901 through 914. Year bounds are quoted with single quotes doubled, while codes go
        ' through CodeLiteral and are compared unquoted as numbers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql08 &= " where " _
                     & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                     & "  tb1.TCD=" & CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as the branch above, plus an exact match on the insurer code.
            sql08 &= " where " _
                     & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                     & "  tb1.TCD=" & CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                     & " and " _
                     & "  tb1.HCD=" & CodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        DNCOS08 = False

        Try
            dr = db.ExecuteSql2(sql08, -1)

            '<-----経理日付検索
            If dr.HasRows = True Then
                Do Until dr.Read = False
                    ' New Date(0) equals New Date, the sentinel tested when keys1 is set; a stored
                    ' TUKI of that same minimum date is treated like NULL.
                    Dim CHK_TUKI As Date = New Date(0)
                    If IsDBNull(dr("tb1_TUKI")) = True Then
                    Else
                        CHK_TUKI = dr("tb1_TUKI")
                    End If

                    '経理日付検索----->
                    Dim WKKENNEN As Date = dr("tb1_NENDO")


                    Dim WKJPNO As String
                    ' The prefecture and insurer codes are concatenated unquoted into the Refer
                    ' condition, so they are matched as numbers.
                    WKJPNO = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' "0" means the insurer has no old number, so it is blanked and the current
                    ' HCD is used instead.
                    If WKJPNO = "0" Then
                        WKJPNO = ""
                    End If
                    Dim HCD_OLD As String
                    ' For example, OLDHCD "0" with HCD 45 gives "45", later padded to "045";
                    ' OLDHCD "123" gives "123".
                    HCD_OLD = IIf(WKJPNO <> "", WKJPNO, dr("tb1_HCD"))


                    ' All six arrays grow together, so index DCNT links the record in ary to its
                    ' keys; ReDim Preserve keeps earlier entries. keys0 is only resized here,
                    ' never written.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sql = ""
                    ' The record starts with the two characters at positions 5 and 6 of
                    ' GetWareki's text for NENDO, followed by four zeros.
                    sql &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sql &= "0000"


                    '' レコード種別２
                    sql &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '' 保険者番号
                    sql &= Integer.Parse(HCD_OLD).ToString("000").ToString
                    ' After the 2-digit prefecture and 3-digit insurer come "C ", form type 08 and
                    ' flag 2.
                    sql &= "C "
                    '' 様式種別
                    sql &= "08"
                    '' 個人情報データ反映区分
                    sql &= "2"

                    ' The creation date is today's date as yyMMdd, so the same data yields
                    ' different records on different days.
                    sql &= Date.Today.ToString("yyMMdd").ToString
                    sql &= "0000"

                    ' HCD 0, 888 and 999 get "0"; any other insurer gets 保険者マスタ.DIV with no
                    ' decimals, for example 2 becomes "2". IIf evaluates both branches, so the DIV
                    ' lookup runs for every row, including those three.
                    sql &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0D).ToString("0").ToString)

                    '' 空欄
                    sql &= "             "
                    sql &= "             "
                    ' The three blank runs give 34 spaces. Fifteen amounts then follow, items 106
                    ' to 120, each 13 characters: "0" for zero or positive, "-" for negative, then
                    ' the absolute value padded to 12 digits, so -1234 becomes "-000000001234" and
                    ' 5 becomes "0000000000005". Items 113 to 120 carry data only when NENDO
                    ' formatted as yyyyMMdd is at or before "20010101". With fixed-width digits
                    ' this string comparison matches date order, inclusive. Later years write
                    ' thirteen zeros instead.
                    sql &= "        "


                    '' （単位：円）


                    '' 項目106
                    sql &= _
                            IIf(dr("tb1_N0C106") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C106"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C106"))).ToString("000000000000")))
                    '' 項目107
                    sql &= _
                            IIf(dr("tb1_N0C107") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C107"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C107"))).ToString("000000000000")))
                    '' 項目108
                    sql &= _
                            IIf(dr("tb1_N0C108") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C108"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C108"))).ToString("000000000000")))
                    '' 項目109
                    sql &= _
                            IIf(dr("tb1_N0C109") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C109"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C109"))).ToString("000000000000")))
                    '' 項目110
                    sql &= _
                            IIf(dr("tb1_N0C110") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C110"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C110"))).ToString("000000000000")))
                    '' 項目111
                    sql &= _
                            IIf(dr("tb1_N0C111") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C111"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C111"))).ToString("000000000000")))
                    '' 項目112
                    sql &= _
                            IIf(dr("tb1_N0C112") >= 0, _
                                ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C112"))).ToString("000000000000")), _
                                ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C112"))).ToString("000000000000")))
                    '' 項目113
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C113") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C113"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C113"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目114
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C114") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C114"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C114"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目115
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C115") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C115"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C115"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目116
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C116") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C116"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C116"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目117
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C117") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C117"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C117"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目118
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C118") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C118"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C118"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目119
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C119") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C119"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C119"))).ToString("000000000000"))), _
                                "0000000000000")
                    '' 項目120
                    sql &= _
                            If(WKKENNEN.ToString("yyyyMMdd") <= "20010101", _
                                IIf(dr("tb1_N0C120") >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0C120"))).ToString("000000000000")), _
                                        ("-" & Math.Abs(Decimal.Parse(dr("tb1_N0C120"))).ToString("000000000000"))), _
                                "0000000000000")

                    ' keys1 holds the four-digit year of TUKI when present, otherwise of NENDO.
                    If CHK_TUKI = New Date Then
                        keys1(DCNT) = WKKENNEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = CHK_TUKI.ToString("yyyy")
                    End If


                    '' 共有情報１
                    '' レコード種別１キー
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131", _
                                    IIf(dr("tb1_HCD") = 999, "132", _
                                    IIf(dr("tb1_HCD") = 888, "133", "231")))
                    '' 都道府県コード
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '' 保険者番号
                    keys4(DCNT) = Integer.Parse(HCD_OLD).ToString("000").ToString
                    '' 様式種別
                    keys5(DCNT) = "08"

                    ' keys2 holds the record-type key: 131 for HCD 0, 132 for 999, 133 for 888,
                    ' and 231 otherwise. keys3 and keys4 repeat the padded prefecture and insurer
                    ' numbers written into the record. The record is stored last, so a formatting
                    ' failure leaves this slot's ary entry empty.
                    ary(DCNT) = sql

                Loop
            End If
        Catch ex As Exception
            ' Prefixes the method name and keeps the original as InnerException. Records appended
            ' before the failure stay in the arrays.
            Throw New Exception("DNCOS08 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure; it is Nothing only when
            ' ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception occurred, including when the query returned no rows and
        ' nothing was appended.
        DNCOS08 = True
    End Function

    ''' <summary>
    ''' Parses the code as a 64-bit integer in the invariant culture and prints it back, so "013"
    ''' becomes "13" and " 7 " becomes "7". NumberStyles.Integer allows surrounding whitespace and a
    ''' leading sign. Empty or non-numeric text throws FormatException, and a value beyond the Long
    ''' range throws OverflowException. The result can therefore be placed unquoted into the SQL.
    ''' </summary>
    Private Shared Function CodeLiteral(ByVal code As String) As String
        Return Long.Parse(code, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture) _
                   .ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
