' Reads rows of 別表V for a month range, with an optional insurer code and prefecture code as
' filters, and turns each row into one fixed-layout text record. Each record is appended to the
' shared array ary at a new DCNT index. The parallel arrays keys1 to keys5 at the same index get
' sort or grouping values taken from the same row. Callers read the results from those shared
' arrays; the Boolean result only reports that the run finished.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports AjaxControlToolkit.HTMLEditor.ToolbarButton
Imports Microsoft.Ajax.Utilities
Imports Microsoft.AspNet.FriendlyUrls
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports ClosedXML.Excel
Imports System.Security.Cryptography
Imports Owin.Security.Providers
Imports System.Math
Imports System.Web.UI.HtmlControls
Imports System.Web.WebPages
Imports System.Web.UI.DataVisualization.Charting
Imports System.Web.Configuration


Namespace KLTAN13
Partial Public Class FPDCLASSg
    'メニュー選択


    Public Function FDGVOS022(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim reader As OdbcDataReader = Nothing
        Dim strMsg As String = ""
        Dim str As String = ""
        ' The query text is built by concatenation; the select list aliases every column with a
        ' tb1_ prefix, and the loop reads fields by those aliases.
        strMsg = "select "
        strMsg += " tb1.NENDO as tb1_NENDO"
        strMsg += ",tb1.TUKI as tb1_TUKI"
        strMsg += ",tb1.TCD as tb1_TCD"
        strMsg += ",tb1.HCD as tb1_HCD"
        strMsg += ",tb1.区分 as tb1_区分"
        strMsg += ",tb1.V_34 as tb1_V_34"
        strMsg += ",tb1.V_36 as tb1_V_36"
        strMsg += ",tb1.V_37 as tb1_V_37"
        strMsg += ",tb1.V_38 as tb1_V_38"
        strMsg += ",tb1.V_39 as tb1_V_39"
        strMsg += ",tb1.V_45 as tb1_V_45"
        strMsg += ",tb1.V_47 as tb1_V_47"
        strMsg += ",tb1.V_48 as tb1_V_48"
        strMsg += ",tb1.V_49 as tb1_V_49"
        strMsg += ",tb1.V_50 as tb1_V_50"
        strMsg += ",tb1.V_300 as tb1_V_300"
        strMsg += ",tb1.V_301 as tb1_V_301"
        strMsg += ",tb1.V_302 as tb1_V_302"
        strMsg += ",tb1.V_303 as tb1_V_303"
        strMsg += ",tb1.V_305 as tb1_V_305"
        strMsg += " from 別表V as tb1 "
        ' With no insurer code, every HCD that exists in 保険者マスタ is taken, except the fixed list of
        ' codes 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strMsg += " where " &
                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
                " tb1.HCD)  and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' A given insurer code goes through Long.Parse, so "012" becomes 12 in the SQL,
            ' unquoted. A non-numeric code throws here, before the Try, so that error does not get
            ' the " FDGVOS022 " prefix. Doubling single quotes in the month bounds keeps them
            ' inside their SQL literals.
            strMsg += " where " &
                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
                " tb1.HCD)    and " &
                "  tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val turns the prefecture code into a number, for example "13" to 13; text that does not
        ' start with digits gives 0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strMsg += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Dim ret As Boolean = False
        Try
            ' From here on, any failure is rewrapped with the method name, and the reader is
            ' disposed in Finally whatever happens.
            reader = db.ExecuteSql2(strMsg)

            If reader.HasRows = True Then
                While (reader.Read())
                    '
                    '伝票№	必須としない	"データ中で一意な番号を設定する。
                    '	レコード単位のキー項目（演算処理不可）"
                    '処理年月度	○	"YYYYMM形式で請求事由に係る取扱月度（診療年月ではない）を設定する"
                    '処理年月日	○	YYYYMMDD形式でデータ作成日を設定する
                    '保険取引先コード	○	社保庁の当月レセプト計算に用いた取引先コードを設定する
                    '保険者コード	○	社保庁の付番方法に基づき３桁でコードを設定する
                    '		"「全海連コード一覧」sheet12 参照
                    '※全海連コード一覧内の変換俻に付番すること"
                    '行政庁分コード単独	必須としない	"「行政庁単独請求」の場合には「１」を半角で設定する
                    '（左詰）"
                    '保険者番号	 	"被保険者証就上の番号（例）...XXXXXX"
                    '診療年月	○	YYYYMM形式で処理月度の前々月(２月度の場合は前前月)を設定する
                    '枝番号	○	「１」を半角で設定する（当システムの場合）

                    Dim tb1_TUKI As Date = reader("tb1_TUKI")
                    ' Both date columns go through an implicit conversion to Date. A null value
                    ' fails the conversion, and the exception is rewrapped by the Catch.
                    Dim tb1_NENDO As Date = reader("tb1_NENDO")

                    ' DCNT goes up before the arrays grow, so each row lands at index DCNT. ary
                    ' and the keys arrays stay the same length and stay aligned by index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    Dim gTorihikisakiCode As String
                    ' The record starts with two characters of the converted NENDO (positions 5-6)
                    ' and four of the converted TUKI (positions 5-8). Then come TCD as two digits,
                    ' HCD as three digits, and a two-character 区分 code ("V2" to "V5", otherwise
                    ' "V" and a space). Last are the constants "02" and "1" and today's date as
                    ' yyMMdd.
                    str = ""
                    '伝票№
                    str &= CStr(GetWarekiYM(reader("tb1_NENDO"))).Substring(5, 2)
                    '処理年月度
                    str &= CStr(GetWarekiYM(reader("tb1_TUKI"))).Substring(5, 4)
                    '保険取引先コード	○	社保庁の当月レセプト計算に用いた取引先コードを設定する
                    gTorihikisakiCode = Int32.Parse(reader("tb1_TCD")).ToString("00")
                    '※全海連コード一覧内の変換俻に付番すること"
                    str &= gTorihikisakiCode
                    '保険者コード	○	社保庁の付番方法に基づき３桁でコードを設定する
                    str &= Int32.Parse(reader("tb1_HCD")).ToString("000")
                    '		"「全海連コード一覧」sheet12 参照
                    '行政庁分コード単独	必須としない	"「行政庁単独請求」の場合には「１」を半角で設定する
                    '（左詰）"
                    str &= If(reader("tb1_区分") = 2, "V2", If(reader("tb1_区分") = 3, "V3", If(reader("tb1_区分") = 4, "V4", If(reader("tb1_区分") = 5, "V5", "V "))))
                    '診療年月
                    str &= "02"
                    '枝番号	
                    str &= "1"
                    '処理年月日	○	YYYYMMDD形式でデータ作成日を設定する
                    str &= Date.Today.ToString("yyMMdd")
                    '保険者番号	 	"被保険者証就上の番号（例）...XXXXXX"


                    If tb1_TUKI.ToString("yyyyMMdd") < "20020601" Then
                        ' The yyyyMMdd text is compared as a string, which works because it is
                        ' fixed-width. For example, TUKI 2002-05 gives "20020501", which is less
                        ' than "20020601", so the month offset passed is -2. From June 2002 on it
                        ' is -3.
                        str &= CStr(GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -2, "M"))).Substring(5, 4)
                    Else
                        str &= CStr(GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -3, "M"))).Substring(5, 4)
                    End If
                    '※全海連コード一覧内の変換俻に付番すること"
                    str &= If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    ' Before this padding, HCD values from "001" to "887" add the DIV value that
                    ' Refer finds in 保険者マスタ for that TCD and HCD; any other HCD adds a single
                    ' space.
                    str &= "             "

                    ' Together with the blank runs around it, this pads the record with 34 spaces
                    ' in all.
                    str &= "             "
                    ' Each of the 15 amounts that follow takes 13 characters: "0" or "-" as a
                    ' sign, then the absolute value zero-padded to 12 digits. For example, -1234
                    ' becomes "-000000001234". A value with more than 12 digits makes its field
                    ' longer.
                    str &= "        "
                    'V?金額			20	右詰(0)	符号なし
                    '1  被保険者数（本人）

                    str &= If(reader("tb1_V_34") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_34"))).ToString("000000000000")
                    '2  被保険者数（家族）
                    str &= If(reader("tb1_V_36") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_36"))).ToString("000000000000")
                    '3  医療費の額（本人）
                    str &= If(reader("tb1_V_37") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_37"))).ToString("000000000000")
                    '4  医療費の額（家族）
                    str &= If(reader("tb1_V_38") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_38"))).ToString("000000000000")
                    '5  被扶養者数
                    str &= If(reader("tb1_V_39") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_39"))).ToString("000000000000")
                    '6  日数（本人）
                    str &= If(reader("tb1_V_45") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_45"))).ToString("000000000000")
                    '7  日数（家族）
                    str &= If(reader("tb1_V_47") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_47"))).ToString("000000000000")
                    '8  やむを得ない理由により労災に切り替えた被保険者数（本人）
                    str &= If(reader("tb1_V_48") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_48"))).ToString("000000000000")
                    '9  やむを得ない理由により労災に切り替えた被保険者数（家族）
                    str &= If(reader("tb1_V_49") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_49"))).ToString("000000000000")
                    '10 やむを得ない理由により労災に切り替えた場合の整理後の額（本人）
                    str &= If(reader("tb1_V_50") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_50"))).ToString("000000000000")
                    '11 世帯主が国保又は後期高齢者医療以外の保険に加入している者
                    str &= If(reader("tb1_V_300") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_300"))).ToString("000000000000")
                    '12 国保又は後期高齢者医療以外の保険に加入している者
                    str &= If(reader("tb1_V_301") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_301"))).ToString("000000000000")
                    '12の2 所得が現に減じている世帯主
                    str &= If(reader("tb1_V_302") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_302"))).ToString("000000000000")
                    '12の3 所得が現に減じている者
                    str &= If(reader("tb1_V_303") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_303"))).ToString("000000000000")
                    '13 入院時食事療養費
                    str &= If(reader("tb1_V_305") >= 0, "0",
                            "-") & Math.Abs(Decimal.Parse(reader("tb1_V_305"))).ToString("000000000000")

                    If IsDBNull(tb1_TUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                    keys1(DCNT) = tb1_TUKI.ToString("yyyy")
                    End If
                    ' Characters 4-5 of yyyyMMdd are the month. An April or May TUKI whose year
                    ' differs from the NENDO year gets the "3" prefix; every other row gets "5".
                    If (tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                        tb1_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        ' For example, NENDO in 2023, TUKI 2024-04 and 区分 2 give "3V2". A 区分
                        ' outside 2 to 5 gives "3V0".
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "3V2", If(reader("tb1_区分") = 3, "3V3", If(reader("tb1_区分") = 4, "3V4", If(reader("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        ' For the same 区分 values the codes are "5V2" to "5V5", and "5V0" for any
                        ' other value.
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "5V2", If(reader("tb1_区分") = 3, "5V3", If(reader("tb1_区分") = 4, "5V4", If(reader("tb1_区分") = 5, "5V5", "5V0"))))
                    End If
                    ' keys3 and keys4 repeat the padded TCD and HCD written into the record, so
                    ' keys and record text agree.
                    keys3(DCNT) = Int32.Parse(reader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(reader("tb1_HCD")).ToString("000")
                    ' The constant matches the "02" written into each record.
                    keys5(DCNT) = "02"

                    ' The record is stored only after every field is appended. A row that throws
                    ' partway has already grown the arrays, but its ary slot stays unset.
                    ary(DCNT) = str

                End While
            End If


        Catch ex As Exception
            ' The original exception is kept as InnerException; the message only gets the method
            ' name in front.
            Throw New Exception(" FDGVOS022 " & ex.Message, ex)
        Finally
            ' Closes the reader on success and on error alike.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Reached only when nothing threw, so the result is True even when no rows matched and
        ' nothing was added.
        ret = True

        Return ret
    End Function
End Class
End Namespace
