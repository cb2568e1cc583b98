' Turns monthly figures into fixed-width text records for report 18 and appends each record, with
' its sort keys, to arrays that the class shares. One query joins GETUF02 to GETUF03 and filters
' by month range, prefecture and, optionally, a single insurer. Each row yields one record: header
' codes, blank placeholder fields, then fifteen signed amounts. Each row raises DCNT by one and
' stores the row at that index in ary and keys1 to keys5, so repeated calls keep adding after
' earlier entries.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' 18号用
    ''' </summary>
    ''' <param name="g開始年月"></param>
    ''' <param name="g終了年月"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>
    Public Function DGFOS18(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim cr As OdbcDataReader = Nothing
        Dim selstr, W2 As String
        selstr = ""
        W2 = ""


        ' Columns are aliased with tb1_ or tb2_ so that reads by name stay unambiguous; GETUF03
        ' supplies only G0F270.
        selstr = "select "
        selstr += " tb1.NENDO as tb1_NENDO"
        selstr += ",tb1.TUKI as tb1_TUKI"
        selstr += ",tb1.TCD as tb1_TCD"
        selstr += ",tb1.HCD as tb1_HCD"
        selstr += ",tb1.G0F256 as tb1_G0F256"
        selstr += ",tb1.G0F257 as tb1_G0F257"
        selstr += ",tb1.G0F258 as tb1_G0F258"
        selstr += ",tb1.G0F259 as tb1_G0F259"
        selstr += ",tb1.G0F260 as tb1_G0F260"
        selstr += ",tb1.G0F261 as tb1_G0F261"
        selstr += ",tb1.G0F262 as tb1_G0F262"
        selstr += ",tb1.G0F263 as tb1_G0F263"
        selstr += ",tb1.G0F264 as tb1_G0F264"
        selstr += ",tb1.G0F265 as tb1_G0F265"
        selstr += ",tb1.G0F266 as tb1_G0F266"
        selstr += ",tb1.G0F267 as tb1_G0F267"
        selstr += ",tb1.G0F268 as tb1_G0F268"
        selstr += ",tb1.G0F269 as tb1_G0F269"
        selstr += ",tb2.G0F270 as tb2_G0F270"
        selstr += " from GETUF02 as tb1 "
        selstr += " inner join GETUF03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer number selects every qualifying insurer of the prefecture; otherwise
        ' one insurer is selected. Both branches require a 保険者マスタ entry and G_FPD = 1 in 報告マスタ,
        ' and drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' BETWEEN includes both end months. Doubled quotes keep the month strings inside their
            ' literals.
            selstr += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            selstr += " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            selstr += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            selstr += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            selstr += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            selstr += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            selstr += " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' Val drops leading zeros, so "012" becomes 12 in the condition.
            selstr += "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            selstr += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            selstr += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            selstr += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Errors are rethrown rather than returned as False, so a finished call returns True even
        ' when no rows match.
        DGFOS18 = False
        Try

            cr = db.ExecuteSql2(selstr)
            ' When no rows match, the shared arrays and DCNT are left unchanged.
            If cr.HasRows Then
                Do While cr.Read
                    Dim TUKI As Date = cr("tb1_TUKI")
                    Dim NENDO As Date = cr("tb1_NENDO")
                    Dim HKN As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & cr("tb1_TCD") & " and " & "HCD=" & cr("tb1_HCD"))
                    ' A lookup result of "0" counts as no old code, so the current HCD is used.
                    If HKN = "0" Then
                        HKN = ""
                    End If
                    ' HKNC is the old insurer code when one exists, otherwise the current HCD. It
                    ' feeds both the record and keys4.
                    Dim HKNC As String = IIf(HKN <> "", HKN, cr("tb1_HCD"))
                    ' DCNT is raised before the resize, so this row lands at the new top index and
                    ' earlier entries are preserved.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    W2 = ""

                    ' Takes 2 characters from index 5 of the era-date text, then 4 from index 5 of
                    ' the era year-month text.
                    W2 += GetWareki(cr("tb1_NENDO")).Substring(5, 2)
                    W2 += GetWarekiYM(cr("tb1_TUKI")).Substring(5, 4)
                    ' Zero-padded widths: TCD 7 becomes "07", HKNC "12" becomes "012". A
                    ' non-numeric value throws and is wrapped below.
                    W2 += Integer.Parse(cr("tb1_TCD")).ToString("00").ToString
                    W2 += Integer.Parse(HKNC).ToString("000").ToString
                    W2 += "F "
                    W2 += "18"
                    W2 += "1"
                    ' Today's date goes into the record, so identical data produces different
                    ' records on different days.
                    W2 += DateTime.Today.ToString("yyMMdd").ToString
                    ' Both dates are fixed-width yyyyMMdd strings, so text comparison follows date
                    ' order. For example, a TUKI of 2002-05-01 gives "20020501", which is below
                    ' "20020601", so the offset is -2 months; from June 2002 on it is -3. IIf
                    ' evaluates both HIdukeWA calls either way.
                    W2 &= IIf(TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(cr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(cr("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' HCD from "001" to "887" is compared as text. Such rows get the DIV value;
                    ' all others get one space. IIf still runs the Refer call for every row.
                    W2 &= IIf(cr("tb1_HCD") >= "001" And cr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & cr("tb1_TCD") & " and " & "HCD" & "=" & cr("tb1_HCD")), " ")
                    '保険者種別はn2_6以後追加。
                    W2 += "             "   '端数処理 
                    W2 += "             "   'ファイル作成年月
                    W2 += "        "        'レセプト件数Q2810~2817
                    ' Each amount takes 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056".
                    W2 &= IIf(cr("tb1_G0F256") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F256") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F256") + 0)).ToString("000000000000").ToString) 'G0F256
                    W2 &= IIf(cr("tb1_G0F257") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F257") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F257") + 0)).ToString("000000000000").ToString) 'G0F257
                    W2 &= IIf(cr("tb1_G0F258") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F258") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F258") + 0)).ToString("000000000000").ToString) 'G0F258
                    W2 &= IIf(cr("tb1_G0F259") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F259") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F259") + 0)).ToString("000000000000").ToString) 'G0F259
                    W2 &= IIf(cr("tb1_G0F260") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F260") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F260") + 0)).ToString("000000000000").ToString) 'G0F260
                    W2 &= IIf(cr("tb1_G0F261") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F261") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F261") + 0)).ToString("000000000000").ToString) 'G0F261
                    W2 &= IIf(cr("tb1_G0F262") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F262") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F262") + 0)).ToString("000000000000").ToString) 'G0F262
                    W2 &= IIf(cr("tb1_G0F263") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F263") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F263") + 0)).ToString("000000000000").ToString) 'G0F263
                    W2 &= IIf(cr("tb1_G0F264") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F264") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F264") + 0)).ToString("000000000000").ToString) 'G0F264
                    W2 &= IIf(cr("tb1_G0F265") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F265") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F265") + 0)).ToString("000000000000").ToString) 'G0F265
                    W2 &= IIf(cr("tb1_G0F266") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F266") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F266") + 0)).ToString("000000000000").ToString) 'G0F266
                    W2 &= IIf(cr("tb1_G0F267") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F267") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F267") + 0)).ToString("000000000000").ToString) 'G0F267
                    W2 &= IIf(cr("tb1_G0F268") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F268") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F268") + 0)).ToString("000000000000").ToString) 'G0F268
                    W2 &= IIf(cr("tb1_G0F269") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb1_G0F269") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb1_G0F269") + 0)).ToString("000000000000").ToString) 'G0F269
                    ' The fifteenth and last amount comes from the joined GETUF03 row.
                    W2 &= IIf(cr("tb2_G0F270") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(cr("tb2_G0F270") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cr("tb2_G0F270") + 0)).ToString("000000000000").ToString) 'G0F270

                    '国保現年内訳:GETUF03のG0F270（件数の合計）に６月に支払われている件数（F指定外）、報告時に手入替をして頂く。

                    keys1(DCNT) = IIf(IsDBNull(TUKI), NENDO.ToString("yyyy"), TUKI.ToString("yyyy"))
                    ' Here HCD is compared as a number: 0 gives "2F1", 999 gives "2F2", 888 gives
                    ' "2F3", and anything else gives "2F4".
                    keys2(DCNT) = IIf(cr("tb1_HCD") = 0, "2F1", IIf(cr("tb1_HCD") = 999, "2F2", IIf(cr("tb1_HCD") = 888, "2F3", "2F4")))
                    ' The keys repeat the same padded prefecture and insurer codes that are
                    ' written into the record, so keys and records stay consistent.
                    keys3(DCNT) = Integer.Parse(cr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HKNC).ToString("000").ToString
                    keys5(DCNT) = "18"
                    ary(DCNT) = W2
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed and the original exception is kept as the inner
            ' exception. Entries appended before the failure stay in the arrays, and DCNT stays
            ' raised.
            Throw New Exception("DGFOS18 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If cr IsNot Nothing Then
                cr.Dispose()
            End If
        End Try
        DGFOS18 = True
    End Function
End Class
End Namespace
