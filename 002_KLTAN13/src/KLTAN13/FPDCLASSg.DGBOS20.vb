Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports KLTAN13.FPDCLASS
Imports KLTAN13.KillDontUseMs6Cls

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Reads one month-range slice of GETUB02 for a prefecture, optionally narrowed to one insurer,
    ''' and turns each row into one fixed-width text record under header code "20". For each row it
    ''' resolves the insurer code to show, builds the record in order (header, blank text fields,
    ''' three amounts, four zero fields, eight more amounts), then stores the record in ary and its
    ''' sort keys in keys1 to keys5 at the same index. The arrays and the DCNT counter are class
    ''' state shared with the other record builders, so calls accumulate into one set. Returns True
    ''' after the loop, even when no row matched.
    ''' </summary>
    Public Function DGBOS20(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wstr As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.G0B286 as tb1_G0B286"
        sql &= ",tb1.G0B287 as tb1_G0B287"
        sql &= ",tb1.G0B288 as tb1_G0B288"
        sql &= ",tb1.G0B293 as tb1_G0B293"
        sql &= ",tb1.G0B294 as tb1_G0B294"
        sql &= ",tb1.G0B295 as tb1_G0B295"
        sql &= ",tb1.G0B296 as tb1_G0B296"
        sql &= ",tb1.G0B297 as tb1_G0B297"
        sql &= ",tb1.G0B298 as tb1_G0B298"
        sql &= ",tb1.G0B299 as tb1_G0B299"
        sql &= ",tb1.G0B300 as tb1_G0B300"
        sql &= " from GETUB02 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture. Both branches also
        ' require a master entry and G_FPD = 1, exclude codes 901 to 914, and apply the same lower
        ' bound on NENDO.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where  tb1.TUKI between '" & (g開始年月) & "' and '" & (g終了年月) & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')   and tb1.NENDO >= '2008/01/01'"
        Else
            sql &= " where  tb1.TUKI between '" & (g開始年月) & "' and '" & (g終了年月) & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')   and tb1.NENDO >= '2008/01/01'"
        End If
        DGBOS20 = False
        Try
            ' The reader is disposed in the Finally block, whether or not the loop fails.
            myReader = db.ExecuteSql2(sql)
            If myReader.HasRows Then
                While myReader.Read
                    Dim w診療年月 As Date = myReader("tb1_TUKI")
                    Dim w年度 As Date = myReader("tb1_NENDO")
                    ' A master OLDHCD of "0" counts as no old code.
                    Dim oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    If oldhcd = "0" Then
                        oldhcd = ""
                    End If
                    ' viewHCD goes into the record and keys4. The DIV lookup and keys2 still use
                    ' the row's own HCD.
                    Dim viewHCD As String = IIf(oldhcd <> "", oldhcd, myReader("tb1_HCD"))
                    ' DCNT is never reset here, so records follow those of earlier calls. Index 0
                    ' of every array stays unused, and the first record of a fresh run is at index
                    ' 1.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wstr = ""

                    '内部データ作成
                    wstr &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)    '実施年度
                    wstr &= GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4)    '診療年月
                    wstr &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    wstr &= Integer.Parse(viewHCD).ToString("000").ToString
                    wstr &= "B "
                    wstr &= "20"
                    wstr &= "1"
                    ' This is today's date at run time, so the same data gives a different record
                    ' on another day.
                    wstr &= DateTime.Today.ToString("yyMMdd").ToString
                    wstr &= GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4)    '診療年月
                    ' The DIV lookup runs only when HCD falls between "001" and "887" as strings.
                    ' Any other code gets one space.
                    wstr &= IIf(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ") '公費負担者番号
                    ' Three blank fields of 13, 13 and 8 characters.
                    wstr &= "             "
                    wstr &= "             "
                    wstr &= "        "
                    ' Each amount is 13 characters: "0" for zero or more, "-" for negative, then
                    ' the absolute value in 12 zero-padded digits. For example, 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". A value wider than 12
                    ' digits lengthens the field and shifts everything after it.
                    wstr &= IIf((myReader("tb1_G0B286") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B286") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B286") + 0)).ToString("000000000000").ToString)   'G0B286    単価（出来高）
                    wstr &= IIf((myReader("tb1_G0B287") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B287") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B287") + 0)).ToString("000000000000").ToString)   'G0B287    単価（入院)
                    wstr &= IIf((myReader("tb1_G0B288") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B288") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B288") + 0)).ToString("000000000000").ToString)   'G0B288    単価（その他）
                    ' Four amount fields that are always zero.
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    ' For a fiscal year before the cutoff, this field and the seven after it are
                    ' written as thirteen zeros, whatever the columns hold. The yyyyMMdd strings
                    ' have fixed width, so comparing them as strings keeps date order.
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B293") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B293") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B293") + 0)).ToString("000000000000").ToString))   'G0B293    単価（合計）
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B294") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B294") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B294") + 0)).ToString("000000000000").ToString))   'G0B294    単価（注別）
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B295") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B295") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B295") + 0)).ToString("000000000000").ToString))   'G0B295    単価（公費））
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B296") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B296") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B296") + 0)).ToString("000000000000").ToString))   'G0B296    単価（その他））
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B297") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B297") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B297") + 0)).ToString("000000000000").ToString))   'G0B297    単価（出来高）
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B298") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B298") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B298") + 0)).ToString("000000000000").ToString))   'G0B298    単価（入院)
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B299") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B299") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B299") + 0)).ToString("000000000000").ToString))   'G0B299    単価（その他）
                    wstr &= If(w年度.ToString("yyyyMMdd") < "20180101", "0000000000000", IIf((myReader("tb1_G0B300") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0B300") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0B300") + 0)).ToString("000000000000").ToString))   'G0B300    単価（合計）
                    ' keys1 takes its year from TUKI, or from NENDO in the other branch.
                    If IsDBNull(w診療年月) = True Then
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w診療年月.ToString("yyyy")
                    End If
                    ' The prefix is "1" when TUKI is in April or May and its calendar year differs
                    ' from NENDO's year, otherwise "2". The suffix is B1, B2 or B3 for HCD 0, 999
                    ' and 888, and B4 for any other code. For example, HCD 999 with TUKI in May of
                    ' the year after NENDO's gives "1B2", and the same month in NENDO's own year
                    ' gives "2B2".
                    keys2(DCNT) = IIf(((w診療年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (w診療年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And w年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w診療年月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(myReader("tb1_HCD") = 0, "1B1", IIf(myReader("tb1_HCD") = 999, "1B2", IIf(myReader("tb1_HCD") = 888, "1B3", "1B4"))), IIf(myReader("tb1_HCD") = 0, "2B1", IIf(myReader("tb1_HCD") = 999, "2B2", IIf(myReader("tb1_HCD") = 888, "2B3", "2B4"))))
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(viewHCD).ToString("000").ToString
                    ' Matches the "20" written into the record header.
                    keys5(DCNT) = "20"
                    ary(DCNT) = wstr

                End While

            End If
            ' The jump leaves the Try block for the label below, and the Finally block still runs
            ' first. The exception is rethrown, so True is set only when the loop ends without
            ' error.
            GoTo success
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' one.
            Throw New Exception("DGBOS20 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
success:
        DGBOS20 = True
    End Function
End Class
End Namespace
