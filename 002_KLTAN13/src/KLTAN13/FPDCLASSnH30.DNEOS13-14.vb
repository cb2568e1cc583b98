' Builds fixed-width text records from NENE0 rows and appends them to arrays shared across the
' partial class, one function per record type (13 and 14). Both functions follow the same flow.
' Each composes a filtered SELECT from a year range, a prefecture code and an optional insurer
' code, then reads each row. It resolves the insurer code to its old code from 保険者マスタ when one is
' set, grows the shared arrays by one slot and stores the record and its key fields at the new
' DCNT index. The two differ only in the record type code and in which amount columns they copy
' into the record. DCNT, ary and keys0 to keys5 are updated in place, so calling both functions in
' turn puts type 13 and type 14 records into the same collection.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "排他制御"
#End Region

#Region "前期・後期NEＣファイル作成"
    ''' <summary>
    ''' Appends one type 13 record per matching row, with N0E181 and N0E182 filling the first two
    ''' amount fields. Returns True once all rows are appended; any failure inside the Try is
    ''' rethrown with the function name prefixed to the message.
    ''' </summary>
    Public Function DNEOS13(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim rec As String = ""
        Dim DCN As String


        '基礎情報の取得 
        '*****************************************************************
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0E181 as tb1_N0E181"
        SQL += ",tb1.N0E182 as tb1_N0E182"
        SQL += ",tb1.TUKI As tb1_TUKI"

        SQL += " from NENE0 as tb1 "


        'No130　対象の導入・保険者の条件に「保険者」と一致するものを追加  2016.04.28
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both branches share one filter apart from the HCD match: a row needs a 保険者マスタ entry
            ' for its TCD and HCD, a 報告マスタ N_FPD of 1, and an HCD outside 901 to 914. Single
            ' quotes in the year bounds are doubled so each value stays inside its SQL literal.
            ' The codes go through CLng, so a non-numeric prefecture or insurer code throws here,
            ' before the Try, and without the DNEOS13 prefix.
            SQL += " where " &
                "  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " + _
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' This is the same filter plus an exact HCD match; an empty insurer code takes the
            ' branch above and covers every insurer of the prefecture.
            SQL += " where " &
                "  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " + _
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        '*****************************************************************
        DNEOS13 = False
        Try
            dr = db.ExecuteSql2(SQL, -1)

            ' With no rows, nothing is appended and DCNT and the shared arrays keep their previous
            ' contents.
            If dr.HasRows Then
                '保険者切り替え情報の取得
                '*****************************************************************

                While dr.Read()
                    ' New DateTime() is DateTime.MinValue, the same value CDate(Nothing) yields
                    ' further down, so a NULL TUKI is recognised later by comparing against it.
                    Dim nno_tuki As Date = New DateTime()
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        nno_tuki = dr("tb1_TUKI")
                    End If
                    Dim nno_nendo As Date = dr("tb1_NENDO")

                    ' OLDHCD is looked up per row, and "0" means no old code, so bkjhcd2 falls
                    ' back to the current HCD. Example: HCD 123 with OLDHCD 45 writes "045"; with
                    ' OLDHCD 0 it writes "123".
                    Dim bkjhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If bkjhcd = "0" Then
                        bkjhcd = ""
                    End If
                    Dim bkjhcd2 As String = IIf(bkjhcd <> "", bkjhcd, dr("tb1_HCD"))

                    ' DCNT is incremented before the ReDim so the new index exists. Preserve keeps
                    ' earlier records, and every parallel array gets the same bound so a record
                    ' and its keys share one index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""
                    ' Takes two characters starting at index 5 of the GetWareki result for the
                    ' row's NENDO; a result shorter than seven characters makes Substring throw.
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Three-digit insurer field from the resolved code; Integer.Parse throws if
                    ' the lookup returned something non-numeric.
                    rec &= Integer.Parse(bkjhcd2).ToString("000").ToString
                    rec &= "E "      'ｲﾆｼｬﾙ                     31-32
                    rec &= "13"
                    rec &= "2"       'データ区分
                    ' Today's date in yyMMdd, so the same data yields different records on
                    ' different days.
                    rec &= Date.Today.ToString("yyMMdd").ToString
                    rec &= "0000"    '処理年月
                    '                                                       13  保険者番号
                    DCN = IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    rec &= DCN
                    rec &= "             " ' 被保険者番号
                    rec &= "             " '枝番
                    ' Next come two 13-character signed amounts from N0E181 and N0E182: "0" or "-"
                    ' followed by the absolute value in 12 digits, e.g. -1234 becomes
                    ' "-000000001234" and 5678 becomes "0000000005678". Years before 20080101
                    ' write all zeros instead; the yyyyMMdd strings compare correctly as text
                    ' because both are eight digits.
                    rec &= "        " ' 生年月日

                    'No142　入院外支払額を出すようにする
                    rec &= If(nno_nendo.ToString("yyyyMMdd") < "20080101", "0000000000000", IIf(dr("tb1_N0E181") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E181"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E181"))).ToString("000000000000")))

                    ' 入院時食事療養費                           62-74  入院時食事療養費額(被保険者負担)

                    'No142　入院外支払額を出すようにする
                    rec &= If(nno_nendo.ToString("yyyyMMdd") < "20080101", "0000000000000", IIf(dr("tb1_N0E182") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E182"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E182"))).ToString("000000000000")))

                    ' 入院外自己負担額                           75-86  入院外自己負担額

                    rec &= "0000000000000"

                    ' 入院外食事療養費                           87-99  入院外食事療養費額(被保険者負担)

                    rec &= "0000000000000"
                    ' The remaining amount fields are zero-filled 13-character placeholders.
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"

                    ' A row with a TUKI takes its key year from TUKI; otherwise the NENDO year is
                    ' used.
                    If CDate(nno_tuki) = CDate(Nothing) Then
                        keys1(DCNT) = nno_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = nno_tuki.ToString("yyyy")
                    End If

                    ' Category key by HCD: 0 gives 151, 999 gives 152, 888 gives 153, and any
                    ' other code gives 251.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Uses the same resolved code as the record, so rows mapped to an old code are
                    ' keyed under that old code.
                    keys4(DCNT) = Integer.Parse(bkjhcd2).ToString("000").ToString
                    keys5(DCNT) = "13"
                    ary(DCNT) = rec
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, so its stack trace survives.
            Throw New Exception("DNEOS13 " + ex.Message, ex)
        Finally
            ' Runs on success and failure alike, releasing the reader.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same flow as DNEOS13, but it writes record type 14 and selects only N0E210, which goes into
    ''' the last amount field.
    ''' </summary>
    Public Function DNEOS14(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim rec As String = ""
        Dim DCN As String


        '基礎情報の取得 
        '*****************************************************************
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0E210 as tb1_N0E210"
        SQL += ",tb1.TUKI As tb1_TUKI"

        SQL += " from NENE0 as tb1 "

        'No130　対象の導入・保険者の条件に「保険者」と一致するものを追加  2016.04.28
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " &
                "  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " + _
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            SQL += " where " &
                "  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " + _
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        '*****************************************************************
        DNEOS14 = False
        Try
            dr = db.ExecuteSql2(SQL, -1)

            If dr.HasRows Then
                '保険者切り替え情報の取得
                '*****************************************************************

                While dr.Read()
                    Dim nno_tuki As Date = New DateTime()
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        nno_tuki = dr("tb1_TUKI")
                    End If
                    Dim nno_nendo As Date = dr("tb1_NENDO")

                    Dim bkjhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If bkjhcd = "0" Then
                        bkjhcd = ""
                    End If
                    Dim bkjhcd2 As String = IIf(bkjhcd <> "", bkjhcd, dr("tb1_HCD"))

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    rec &= Integer.Parse(bkjhcd2).ToString("000").ToString
                    rec &= "E "      'ｲﾆｼｬﾙ                     31-32
                    rec &= "14"
                    rec &= "2"       'データ区分
                    rec &= Date.Today.ToString("yyMMdd").ToString
                    rec &= "0000"    '処理年月
                    '                                                       13  保険者番号
                    DCN = IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    rec &= DCN
                    rec &= "             " ' 被保険者番号
                    rec &= "             " '枝番
                    rec &= "        " ' 生年月日

                    ' Every amount field except the last is zero-filled here, including the first
                    ' two that carry amounts in type 13 records.
                    rec &= "0000000000000"


                    ' 入院外自己負担額                           75-86  入院外自己負担額

                    rec &= "0000000000000"

                    ' 入院外食事療養費                           87-99  入院外食事療養費額(被保険者負担)

                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    ' The last amount field takes N0E210 in the same signed 12-digit layout, but
                    ' only for NENDO on or after 20180101; earlier years write zeros, the reverse
                    ' direction of the cutoff test in DNEOS13.
                    rec &= "0000000000000"

                    'No143　入院外食事療養費を出すようにする
                    rec &= If(nno_nendo.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0E210") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E210"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E210"))).ToString("000000000000")), "0000000000000")


                    If CDate(nno_tuki) = CDate(Nothing) Then
                        keys1(DCNT) = nno_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = nno_tuki.ToString("yyyy")
                    End If

                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(bkjhcd2).ToString("000").ToString
                    ' Type key matching the "14" written at the record type position, which keeps
                    ' type 13 and 14 records apart when both functions fill the same arrays.
                    keys5(DCNT) = "14"
                    ary(DCNT) = rec
                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNEOS14 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return True
    End Function

#End Region


#Region "抽出データ取得"

#End Region



End Class
End Namespace
