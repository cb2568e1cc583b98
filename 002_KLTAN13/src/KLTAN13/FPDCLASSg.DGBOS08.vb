' Builds fixed-width text records from monthly rows of GETUB0 for a TUKI range and one prefecture,
' and optionally one insurer. Each record and its sort keys are appended to the shared arrays ary
' and keys1–keys5 at a growing index DCNT. Rows are kept only when the insurer exists in 保険者マスタ,
' its 報告マスタ G_FPD flag is 1, and HCD is not one of 901–914. Each record joins wareki date fields,
' codes, a DIV value from the master and seventeen signed amounts. Any failure is rethrown with
' the method name prefixed, and the reader is disposed either way.
Option Explicit On

Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports Owin
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft
Imports System.Math
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.IO.Compression

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Long.Parse runs on the prefecture and insurer numbers while the SQL is built, before the
    ''' Try. Non-numeric input therefore throws FormatException without the "DGBOS08" prefix. The
    ''' two year-month arguments go into the query as quoted text.
    ''' </summary>
    Public Function DGBOS08(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Set to Nothing so the Finally block can tell whether ExecuteSql2 ever returned a reader.
        Dim dr1 As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""

        Dim GYO0 As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"             '年度
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"             '対象月
        SQL = SQL & ",tb1.TCD as tb1_TCD"               '都道府県番号
        SQL = SQL & ",tb1.HCD as tb1_HCD"                'ファイル管理マスタ-保険者
        SQL = SQL & ",tb1.GYB8_1 as tb1_GYB8_1"     '資格
        SQL = SQL & ",tb1.GYB8_2 as tb1_GYB8_2"     '基金・国費
        SQL = SQL & ",tb1.G0B106 as tb1_G0B106"     '基金公費12
        SQL = SQL & ",tb1.G0B107 as tb1_G0B107"     '医療12
        SQL = SQL & ",tb1.G0B108 as tb1_G0B108"     '介護I（介護給付）12
        SQL = SQL & ",tb1.G0B109 as tb1_G0B109"     '介護I（その他）12
        SQL = SQL & ",tb1.G0B110 as tb1_G0B110"     '介護II12
        SQL = SQL & ",tb1.G0B111 as tb1_G0B111"     '精神12
        SQL = SQL & ",tb1.G0B112 as tb1_G0B112"     '感染12
        SQL = SQL & ",tb1.G0B113 as tb1_G0B113"     '結核12
        SQL = SQL & ",tb1.G0B114 as tb1_G0B114"     '更生12
        SQL = SQL & ",tb1.G0B115 as tb1_G0B115"     '養育12
        SQL = SQL & ",tb1.G0B116 as tb1_G0B116"     '難病12
        SQL = SQL & ",tb1.G0B117 as tb1_G0B117"     '自立支援（更生・育成）12
        SQL = SQL & ",tb1.G0B118 as tb1_G0B118"     '成人保険12
        SQL = SQL & ",tb1.G0B119 as tb1_G0B119"     '自立支援（精神通院）12
        SQL = SQL & ",tb1.G0B120 as tb1_G0B120"     '自立支援（育成医療）12
        SQL = SQL & " from GETUB0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Otherwise HCD is
        ' matched as a number, while the exclusion list below compares HCD as quoted text.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where "
            ' Doubling single quotes keeps a quote inside the range values from ending the SQL
            ' literal.
            SQL = SQL & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            SQL = SQL & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' The scalar subquery must give exactly one row per TCD/HCD. If there is no 報告マスタ row,
            ' the result is NULL and the row is dropped. If there is more than one row, the
            ' database raises an error, which is rethrown below.
            SQL = SQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL = SQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'"
            SQL = SQL & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            SQL = SQL & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where "
            SQL = SQL & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            SQL = SQL & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQL = SQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL = SQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'"
            SQL = SQL & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            SQL = SQL & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGBOS08 = False
        Try
            ' The reader stays open for the whole loop, because Refer is called per row while it
            ' is still in use.
            dr1 = db.ExecuteSql2(SQL)
            If dr1.HasRows = True Then
                While dr1.Read = True
                    ' TUKI and NENDO are converted to Date here, so a NULL in either column fails
                    ' at this point.
                    Dim wkTUKI As Date = dr1("tb1_TUKI")
                    Dim wkNENDO As Date = dr1("tb1_NENDO")
                    Dim wkHCD As String
                    ' OLDHCD for the row's prefecture and insurer. A value of "0" is treated as
                    ' having no old code.
                    wkHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr1("tb1_TCD") & " and " & "HCD=" & dr1("tb1_HCD"))
                    If wkHCD = "0" Then
                        wkHCD = ""
                    End If
                    ' The old code wins when present, so both the record and keys4 carry it in
                    ' place of the current HCD. Integer.Parse later requires it to be numeric.
                    Dim strHCD As String = IIf(wkHCD <> "", wkHCD, dr1("tb1_HCD"))

                    '出力処理

                    DCNT = DCNT + 1

                    ' Each row grows every array by one element while keeping earlier entries. The
                    ' first record of this call lands at the DCNT value on entry plus one. keys0
                    ' is resized but not assigned here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Layout in order: 2-char year, 4-char year-month, 2-digit prefecture, 3-digit
                    ' insurer code, "B ", "08", "1", 6-digit creation date, 4-char year-month, DIV
                    ' or a space, then signed amounts.
                    GYO0 = ""

                    '年度
                    GYO0 = GYO0 & GetWareki(dr1("tb1_NENDO")).Substring(5, 2)
                    '対象年月　和暦西暦コンバート
                    GYO0 = GYO0 & GetWarekiYM(dr1("tb1_TUKI")).Substring(5, 4)                                      '対象年月
                    '都道府県番号
                    GYO0 = GYO0 & Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString          '都道府県番号()

                    '事業所コード又は保険者番号
                    GYO0 = GYO0 & Integer.Parse(strHCD).ToString("000").ToString                        '事業所コード又は保険者番号（３桁）
                    'データ区分
                    GYO0 = GYO0 & "B "
                    'レコード種別
                    GYO0 = GYO0 & "08"

                    GYO0 = GYO0 & "1"
                    '作成年月日
                    GYO0 = GYO0 & Date.Today.ToString("yyMMdd").ToString
                    '取扱統計年月
                    GYO0 = GYO0 & GetWarekiYM(dr1("tb1_TUKI")).Substring(5, 4)                                      '対象年月

                    ' DIV is used only when HCD lies between "001" and "887" as text; any other
                    ' HCD gets one space. IIf evaluates both branches, so Refer is called for
                    ' every row, even out of range.
                    GYO0 = GYO0 & IIf((dr1("tb1_HCD") >= "001" And dr1("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr1("tb1_TCD") & " and " & "HCD" & "=" & dr1("tb1_HCD")), " ")           '公費の生成()

                    '資格
                    GYO0 = GYO0 & IIf(dr1("tb1_GYB8_1") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_GYB8_1"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_GYB8_1"))).ToString("000000000000").ToString())   '金額()
                    '国費等
                    GYO0 = GYO0 & IIf(dr1("tb1_GYB8_2") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_GYB8_2"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_GYB8_2"))).ToString("000000000000").ToString())   '金額()
                    ' Eight spaces of padding between the 国費等 amount and the first G0B amount.
                    GYO0 = GYO0 & "        "
                    ' Each amount is 13 characters: "0" for zero or positive values and "-" for
                    ' negative ones, then the absolute value padded to 12 digits. For example,
                    ' -1234 gives "-000000001234" and 56 gives "0000000000056". A fractional part
                    ' is rounded away by the format.
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B106") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B106"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B106"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B107") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B107"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B107"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B108") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B108"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B108"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B109") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B109"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B109"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B110") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B110"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B110"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B111") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B111"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B111"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B112") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B112"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B112"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B113") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B113"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B113"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B114") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B114"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B114"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B115") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B115"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B115"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B116") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B116"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B116"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B117") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B117"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B117"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B118") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B118"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B118"))).ToString("000000000000").ToString())   '金額()
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B119") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B119"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B119"))).ToString("000000000000").ToString())   '金額()
                    ' Last of the seventeen amounts. If any column is NULL, the comparison or
                    ' Decimal.Parse fails and the whole call is rethrown.
                    GYO0 = GYO0 & IIf(dr1("tb1_G0B120") >= 0, "0" & Abs(Decimal.Parse(dr1.Item("tb1_G0B120"))).ToString("000000000000").ToString(), "-" & Abs(Decimal.Parse(dr1.Item("tb1_G0B120"))).ToString("000000000000").ToString())   '金額()


                    If IsDBNull(wkTUKI) = True Then
                        keys1(DCNT) = wkNENDO.ToString("yyyy")
                    Else
                        ' keys1 is the calendar year of TUKI, not of NENDO.
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    End If

                    ' The prefix is "1" when TUKI is April or May and its calendar year differs
                    ' from NENDO's; otherwise it is "2". The suffix is B1 for HCD 0, B2 for 999,
                    ' B3 for 888 and B4 for any other value. Example: NENDO 2023-04-01, TUKI
                    ' 2024-05, HCD 999 gives "1B2". The same TUKI with NENDO in 2024 gives "2B2".
                    keys2(DCNT) = IIf((wkTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wkTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (wkNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wkTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(dr1("tb1_HCD") = 0, "1B1", IIf(dr1("tb1_HCD") = 999, "1B2", IIf(dr1("tb1_HCD") = 888, "1B3", "1B4"))), IIf(dr1("tb1_HCD") = 0, "2B1", IIf(dr1("tb1_HCD") = 999, "2B2", IIf(dr1("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the prefecture and insurer code exactly as formatted
                    ' in the record, so sorting by keys matches the record text.
                    keys3(DCNT) = Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString                        '都道府県番号
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString                        '事業所コード又は保険者番号（３桁）
                    ' keys5 marks the record type, matching the "08" written into the record.
                    keys5(DCNT) = "08"
                    ' The record shares index DCNT with its keys, so all the arrays must stay
                    ' aligned by index.
                    ary(DCNT) = GYO0

                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception("DGBOS08 " + ex.Message, ex)

        Finally
            ' Runs on success and on failure, which releases the reader even when a row fails
            ' mid-loop.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If

        End Try

        ' Also reached when no rows matched. In that case nothing is appended and DCNT is
        ' unchanged.
        DGBOS08 = True

    End Function

End Class
End Namespace
