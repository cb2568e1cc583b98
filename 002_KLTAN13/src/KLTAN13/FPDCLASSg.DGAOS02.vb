' Reads monthly rows from GETUA0 for one prefecture and a month range, optionally narrowed to one
' insurer, and turns each row into a fixed-width record string. It appends each record to the
' class-level array ary and fills the parallel key arrays keys1 to keys5 at the same index. The
' counter DCNT is shared class state, so records from this call land after whatever earlier calls
' left there. Insurer master lookups through Refer supply the old insurer code and the DIV value
' that go into each record.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSg


    Function DGAOS02(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rdr As OdbcDataReader = Nothing
        Dim w_sql As String = ""
        Dim w_sakuseibi As String = ""
        '該当年月のレコード出力
        w_sql = "select "
        w_sql &= " tb1.NENDO as tb1_NENDO"
        w_sql &= ",tb1.TUKI as tb1_TUKI"
        w_sql &= ",tb1.TCD as tb1_TCD"
        w_sql &= ",tb1.HCD as tb1_HCD"
        w_sql &= ",tb1.G0A016 as tb1_G0A016"
        w_sql &= ",tb1.G0A017 as tb1_G0A017"
        w_sql &= ",tb1.G0A018 as tb1_G0A018"
        w_sql &= ",tb1.G0A019 as tb1_G0A019"
        w_sql &= ",tb1.G0A020 as tb1_G0A020"
        w_sql &= ",tb1.G0A025 as tb1_G0A025"
        w_sql &= ",tb1.G0A026 as tb1_G0A026"
        w_sql &= ",tb1.G0A027 as tb1_G0A027"
        w_sql &= ",tb1.G0A028 as tb1_G0A028"
        w_sql &= " from GETUA0 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture. Otherwise the query is
        ' limited to that single HCD. Both branches keep only rows whose insurer exists in 保険者マスタ,
        ' whose 報告マスタ G_FPD flag is 1, and whose HCD is not one of 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year-month bounds are quoted with their single quotes doubled. TCD is passed
            ' through Long.Parse, so a non-numeric prefecture number throws before the query runs,
            ' and leading zeros are dropped, for example "07" becomes 7.
            w_sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                     "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                     " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                     "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' HCD also goes through Long.Parse, so the insurer number must be numeric too.
            w_sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                     "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" &
                     Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                     " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                     "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        DGAOS02 = False

        Try
            ' Any failure from here on, including parse errors on row values, is rethrown with a
            ' "DGAOS02 " prefix, so the caller never receives False.
            rdr = db.ExecuteSql2(w_sql)
            Dim 該当年月 As DateTime
            Dim 該当年度 As DateTime
            Dim w_hcd As String
            Dim kanriNo As String
            Dim w_tcd As Integer
            Dim w_hcd1 As Integer

            If rdr.HasRows Then
                While rdr.Read()

                    該当年月 = rdr("tb1_TUKI")
                    該当年度 = rdr("tb1_NENDO")
                    ' Uses the insurer's OLDHCD when one is set. A value of "0" is treated as
                    ' blank, so the row's own HCD is used instead.
                    w_hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rdr("tb1_TCD") & " and " & "HCD" & "=" & rdr("tb1_HCD"))
                    '2019/3/14ｸﾘｱの場合0採用
                    If w_hcd = "0" Then
                        w_hcd = ""
                    End If

                    w_hcd = IIf(w_hcd <> "", w_hcd, rdr("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so the new record sits at
                    ' index DCNT and all seven arrays keep the same length.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    kanriNo = ""

                    ' The record begins with two characters of the fiscal-year era string, then
                    ' four of the month's era string, starting at index 5 of each.
                    kanriNo &= GetWareki(rdr("tb1_NENDO")).Substring(5, 2)
                    kanriNo &= GetWarekiYM(rdr("tb1_TUKI")).Substring(5, 4)
                    w_tcd = Integer.Parse(rdr("tb1_TCD"))
                    kanriNo &= w_tcd.ToString("00").ToString
                    ' The chosen insurer code must parse as an integer. It is zero-padded to three
                    ' digits, for example "5" becomes "005".
                    w_hcd1 = Integer.Parse(w_hcd)
                    kanriNo &= w_hcd1.ToString("000").ToString
                    kanriNo &= "A "
                    kanriNo &= "02"
                    kanriNo &= "1"
                    ' Today's date in yyMMdd goes into every record, so output for the same data
                    ' changes from one day to the next.
                    kanriNo &= Date.Today.ToString("yyMMdd").ToString
                    kanriNo &= GetWarekiYM(rdr("tb1_TUKI")).Substring(5, 4)
                    ' DIV is fetched only when the HCD string sorts between "001" and "887". Any
                    ' other code, such as "888", gets a single space.
                    kanriNo &= IIf(rdr("tb1_HCD") >= "001" And rdr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rdr("tb1_TCD") & " and " & "HCD" & "=" & rdr("tb1_HCD")), " ")
                    kanriNo &= "             "
                    kanriNo &= "             "
                    kanriNo &= "        "
                    ' Each amount field is 13 characters: a sign character ("0" if the value is
                    ' zero or more, "-" if negative) followed by 12 zero-padded digits. For
                    ' example, -1234 becomes "-000000001234" and 56 becomes "0000000000056".
                    kanriNo &= (IIf(rdr("tb1_G0A016") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A016"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A016"))).ToString("000000000000").ToString))
                    ' For months from October 2002 onward, this field and the ones for G0A018,
                    ' G0A019, G0A025, G0A026 and G0A027 are written as thirteen zeros. The
                    ' yyyyMMdd strings compare correctly as text.
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A017") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A017"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A017"))).ToString("000000000000").ToString)))
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A018") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A018"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A018"))).ToString("000000000000").ToString)))
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A019") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A019"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A019"))).ToString("000000000000").ToString)))
                    kanriNo &= (IIf(rdr("tb1_G0A020") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A020"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A020"))).ToString("000000000000").ToString))
                    kanriNo &= "0000000000000"
                    kanriNo &= "0000000000000"
                    kanriNo &= "0000000000000"
                    kanriNo &= "0000000000000"
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A025") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A025"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A025"))).ToString("000000000000").ToString)))
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A026") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A026"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A026"))).ToString("000000000000").ToString)))
                    kanriNo &= (If(該当年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(rdr("tb1_G0A027") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A027"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A027"))).ToString("000000000000").ToString)))
                    kanriNo &= (IIf(rdr("tb1_G0A028") >= 0, "0" & Math.Abs(Decimal.Parse(rdr("tb1_G0A028"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdr("tb1_G0A028"))).ToString("000000000000").ToString))
                    kanriNo &= "0000000000000"
                    kanriNo &= "0000000000000"

                    'keys
                    If IsDBNull(該当年月) Then
                        keys1(DCNT) = 該当年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 該当年月.ToString("yyyy")
                    End If
                    ' Codes are compared by value: HCD 0 gives "2A1", 999 gives "2A2", 888 gives
                    ' "2A3", and anything else gives "2A4".
                    keys2(DCNT) = IIf(rdr("tb1_HCD") = 0, "2A1", IIf(rdr("tb1_HCD") = 999, "2A2", IIf(rdr("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Integer.Parse(rdr("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same substituted insurer code as the record, not the raw HCD.
                    keys4(DCNT) = Integer.Parse(w_hcd).ToString("000").ToString
                    keys5(DCNT) = "02"

                    ary(DCNT) = kanriNo

                End While
            End If
        Catch ex As Exception
            Throw New Exception("DGAOS02 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If rdr IsNot Nothing Then
                rdr.Dispose()
            End If
        End Try
        ' Reaching this line means every row was built, including the case where no rows matched.
        Return True
    End Function
End Class
End Namespace
