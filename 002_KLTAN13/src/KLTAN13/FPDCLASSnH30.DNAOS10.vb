' Builds fixed-width exchange-file records from yearly NENA0 totals. DNAOS10 selects the rows for
' a range of years and one prefecture, optionally narrowed to one insurer, and turns each row into
' one text line. Each line goes into the shared ary array, and its sort keys go into keys1 to
' keys5 at the same index. DCNT is the shared counter for these arrays, so each call adds records
' after any already held. Refer, GetWareki and db are used for lookups and for running the query.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.IO.Compression

Imports System.Text.Encoding

Imports System
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Linq
Imports System.Web.HttpContext
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '交換情報ファイル

    Public Function DNAOS10(g開始年度 As String, g終了年度 As String _
                            , gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                            ) As Boolean

        ' Created inside the Try block and disposed in Finally, so the reader is released even
        ' when building a record throws.
        Dim ODR As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim txt As String = ""

        '年度(集約校正用)
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.N0A147 as tb1_N0A147"
        SQL = SQL & ",tb1.N0A148 as tb1_N0A148"
        SQL = SQL & ",tb1.N0A149 as tb1_N0A149"
        SQL = SQL & ",tb1.N0A150 as tb1_N0A150"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENA0 as tb1 "
        ' With no insurer number, every insurer in the prefecture is selected. Otherwise HCD is
        ' also matched. CLng runs before the Try block, so a non-numeric prefecture or insurer
        ' number throws without the "DNAOS10" prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE" _
                        & " HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and" _
                        & " tb1.HCD<>'902' and" _
                        & " tb1.HCD<>'903' and" _
                        & " tb1.HCD<>'904' and" _
                        & " tb1.HCD<>'905' and" _
                        & " tb1.HCD<>'906' and" _
                        & " tb1.HCD<>'907' and" _
                        & " tb1.HCD<>'908' and" _
                        & " tb1.HCD<>'909' and" _
                        & " tb1.HCD<>'910' and" _
                        & " tb1.HCD<>'911' and" _
                        & " tb1.HCD<>'912' and" _
                        & " tb1.HCD<>'913' and" _
                        & " tb1.HCD<>'914')" _
                        & ""
        Else
            SQL = SQL & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE" _
                        & " HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and" _
                        & " tb1.HCD<>'902' and" _
                        & " tb1.HCD<>'903' and" _
                        & " tb1.HCD<>'904' and" _
                        & " tb1.HCD<>'905' and" _
                        & " tb1.HCD<>'906' and" _
                        & " tb1.HCD<>'907' and" _
                        & " tb1.HCD<>'908' and" _
                        & " tb1.HCD<>'909' and" _
                        & " tb1.HCD<>'910' and" _
                        & " tb1.HCD<>'911' and" _
                        & " tb1.HCD<>'912' and" _
                        & " tb1.HCD<>'913' and" _
                        & " tb1.HCD<>'914') " _
                        & ""
        End If

        ' Starts as False, but each failure inside the Try block is rethrown. A caller therefore
        ' gets True or an exception.
        DNAOS10 = False
        Try

            ODR = db.ExecuteSql2(SQL, -1)
            ' An empty result adds nothing and still returns True.
            If ODR.HasRows = True Then
                While ODR.Read
                    ' Left as Nothing, which is Date.MinValue, when TUKI is NULL. The key step
                    ' later falls back to NENDO in that case.
                    Dim tukinen As Date = Nothing
                    If IsDBNull(ODR("tb1_TUKI")) Then
                    Else
                        tukinen = ODR("tb1_TUKI")
                    End If
                    Dim NENDO As Date = ODR("tb1_NENDO")

                    ' Looks up the insurer's old number. A result of "0" is treated as having no
                    ' old number.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & ODR("tb1_TCD") & " and " & "HCD=" & ODR("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If

                    ' The old insurer number, if present, replaces the current one in both the
                    ' record and its key. For example, an OLDHCD of 5 gives "005".
                    Dim imsHCD As String = IIf(wHCD <> "", wHCD, ODR("tb1_HCD"))

                    ' The counter is raised before the arrays are resized, so the new record sits
                    ' at the new DCNT. ReDim Preserve keeps every earlier entry. keys0 is resized
                    ' here but not given a value.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(0 To DCNT)
                    ReDim Preserve keys1(0 To DCNT)
                    ReDim Preserve keys2(0 To DCNT)
                    ReDim Preserve keys3(0 To DCNT)
                    ReDim Preserve keys4(0 To DCNT)
                    ReDim Preserve keys5(0 To DCNT)

                    txt = ""

                    '元号
                    txt = txt & GetWareki(ODR("tb1_NENDO")).Substring(5, 2)

                    '帳票ID 0000
                    txt = txt & "0000"

                    '都道府県番号01 
                    txt = txt & Integer.Parse(ODR("tb1_TCD")).ToString("00").ToString

                    '保険者番号02
                    txt = txt & Integer.Parse(imsHCD).ToString("000").ToString

                    '識別子 2
                    txt = txt & "A "

                    'データレコード種別ID3 
                    txt = txt & "10"

                    'データレハードコート'
                    txt = txt & "2"

                    '更新用番号5 
                    txt = txt & Date.Today.ToString("yyMMdd").ToString

                    '予備6 数字 9(4) 半角の「0」を、後ろから順に必要な桁数分設定。
                    txt = txt & "0000"

                    '保険者単位
                    txt = txt & IIf(ODR("tb1_HCD") = 0 Or ODR("tb1_HCD") = 888 Or ODR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & ODR("tb1_TCD") & " And " & "HCD" & "=" & ODR("tb1_HCD")) + 0).ToString("0").ToString)


                    'レセプト件数
                    '***************************************************************************************************
                    '　　１０手数料（返戻・統計区分別計算書・合計）
                    txt = txt & "             "

                    '返戻レセプト件数
                    '***************************************************************************************************
                    '　　１２手数料（返戻・審査支払機関別計算書・合計）
                    txt = txt & "             "

                    '手数料単価率
                    txt = txt & "        "

                    '***************************************************************************************************
                    '２４受託者手数料　　　１０＋（１２－（１１）））
                    txt = txt & "0000000000000"

                    '***************************************************************************************************
                    '２６分娩育児一時金取扱手数料　３４　×　２５３７
                    txt = txt & "0000000000000"

                    '***************************************************************************************************
                    '２８委託金（療養の給付金等）　２４　×　手数料単価率
                    txt = txt & "0000000000000"

                    txt = txt & "0000000000000"

                    '***************************************************************************************************
                    '３０総計　　（２８+２９+　３４＋４６
                    txt = txt & "0000000000000"

                    '介護負担金（護療養）
                    txt = txt & "0000000000000"

                    '***************************************************************************************************
                    'ストア３１
                    txt = txt & "0000000000000"

                    txt = txt & "0000000000000"
                    txt = txt & "0000000000000"
                    txt = txt & "0000000000000"
                    txt = txt & "0000000000000"


                    ' Each amount field is 13 characters: a sign character, "0" or "-", then the
                    ' absolute value in 12 digits. For example, -1234 becomes "-000000001234". The
                    ' 8-digit date strings compare in date order. So N0A147 to N0A149 are written
                    ' only when NENDO is on or before 2001-01-01, and zeros are written otherwise.
                    txt = txt & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(ODR("tb1_N0A147") >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0A147"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0A147"))).ToString("000000000000")), "0000000000000")
                    'ストア34
                    txt = txt & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(ODR("tb1_N0A148") >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0A148"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0A148"))).ToString("000000000000")), "0000000000000")
                    'ストア30
                    txt = txt & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(ODR("tb1_N0A149") >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0A149"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0A149"))).ToString("000000000000")), "0000000000000")

                    ' Unlike the three fields before it, N0A150 is written whatever the year.
                    txt = txt & IIf(ODR("tb1_N0A150") >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0A150"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0A150"))).ToString("000000000000"))


                    ' The year key comes from TUKI when present and from NENDO otherwise. A TUKI
                    ' equal to Date.MinValue also falls back to NENDO.
                    If tukinen = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tukinen.ToString("yyyy")
                    End If
                    ' Maps the insurer number to a group key: 0 gives "111", 999 gives "112", 888
                    ' gives "113", and all others give "211".
                    keys2(DCNT) = IIf(ODR("tb1_HCD") = 0, "111", IIf(ODR("tb1_HCD") = 999, "112", IIf(ODR("tb1_HCD") = 888, "113", "211")))
                    keys3(DCNT) = Integer.Parse(ODR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(imsHCD).ToString("000").ToString
                    keys5(DCNT) = "10"

                    ary(DCNT) = txt
                End While
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("DNAOS10 " & ex.Message, ex)
        Finally
            If ODR IsNot Nothing Then ODR.Dispose()
        End Try
        DNAOS10 = True
    End Function

End Class
End Namespace
