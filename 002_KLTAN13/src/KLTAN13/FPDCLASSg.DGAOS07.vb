' Builds one fixed-width text record for each monthly GETUA0 row matching a prefecture code, a
' month range and, optionally, one insurer code. Each record and its sort keys are appended to the
' shared arrays ary and keys1 through keys5. The SQL is assembled as text and run through
' db.ExecuteSql2. Each row then becomes header fields, blank padding, twelve signed amounts and
' three zero fields. DCNT is the shared counter and is raised before each append, so entries from
' earlier calls stay in place. The reader is disposed on every path.
Imports System.Data.Odbc
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSg
    Public Function DGAOS07(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dbread As OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim sSQL2 As String = ""
        '
        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.G0A091 as tb1_G0A091"
        sSQL &= ",tb1.G0A092 as tb1_G0A092"
        sSQL &= ",tb1.G0A093 as tb1_G0A093"
        sSQL &= ",tb1.G0A094 as tb1_G0A094"
        sSQL &= ",tb1.G0A095 as tb1_G0A095"
        sSQL &= ",tb1.G0A096 as tb1_G0A096"
        sSQL &= ",tb1.G0A097 as tb1_G0A097"
        sSQL &= ",tb1.G0A098 as tb1_G0A098"
        sSQL &= ",tb1.G0A099 as tb1_G0A099"
        sSQL &= ",tb1.G0A100 as tb1_G0A100"
        sSQL &= ",tb1.G0A101 as tb1_G0A101"
        sSQL &= ",tb1.G0A102 as tb1_G0A102"
        sSQL &= " from GETUA0 as tb1 "
        ' With no insurer code, every insurer under the prefecture is read. A row is kept only
        ' when its insurer exists in 保険者マスタ for the same TCD, its 報告マスタ row has G_FPD = 1, and HCD
        ' is not one of 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds are quoted, with any single quote doubled. The prefecture code goes
            ' through Val, so "13" becomes 13 and text with no leading digits becomes 0.
            sSQL = sSQL & " where " &
           " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
           "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" &
           "   and   HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above plus an exact HCD match; the insurer code also goes
            ' through Val, so "013" is sent as 13.
            sSQL = sSQL & " where " &
           " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
           "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
           "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" &
           "   and   HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGAOS07 = False
        Try

            dbread = db.ExecuteSql2(sSQL)
            ' An empty result leaves DCNT and the arrays unchanged, and the method still returns
            ' True.
            If dbread.HasRows = True Then
                Do Until dbread.Read() = False
                    Dim w_bt3 As String = ""
                    Dim w_date As Date
                    Dim w_date2 As Date
                    w_date = dbread.Item("tb1_TUKI")
                    w_date2 = dbread.Item("tb1_NENDO")
                    ' OLDHCD from the insurer master replaces HCD as the code written into the
                    ' record, and a stored "0" counts as no old code. For example, OLDHCD "0"
                    ' keeps HCD, while OLDHCD "215" writes 215.
                    w_bt3 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbread.Item("tb1_TCD") & " and " & "HCD=" & dbread.Item("tb1_HCD"))
                    If w_bt3 = "0" Then
                        w_bt3 = ""
                    End If
                    Dim w_bt As String = IIf(w_bt3 <> "", w_bt3, dbread.Item("tb1_HCD"))
                    ' The counter is raised first and every array is resized with Preserve, so the
                    ' new row lands at index DCNT in each one. keys0 is resized here but not
                    ' filled.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sSQL2 = ""
                    ' The record header takes characters from index 5 of the era-formatted NENDO
                    ' and TUKI strings, then TCD padded to two digits and the insurer code to
                    ' three. For example, TCD 1 and code 27 give "01027".
                    sSQL2 = sSQL2 & GetWareki(dbread.Item("tb1_NENDO")).Substring(5, 2)
                    sSQL2 = sSQL2 & GetWarekiYM(dbread.Item("tb1_TUKI")).Substring(5, 4)
                    sSQL2 = sSQL2 & Integer.Parse(dbread.Item("tb1_TCD")).ToString("00").ToString
                    sSQL2 = sSQL2 & Integer.Parse(w_bt).ToString("000").ToString '保険者番号または健康保険組合番号です。国保連合会会コード＋市町村コードの計５桁

                    sSQL2 = sSQL2 & "A " '郵便局事業コード
                    sSQL2 = sSQL2 & "07" 'レコード識別
                    sSQL2 = sSQL2 & "1" 'データ識別

                    ' The creation date comes from the machine clock in yyMMdd form, so the same
                    ' data yields a different record on another day.
                    sSQL2 = sSQL2 & DateTime.Today().ToString("yyMMdd").ToString
                    ' The month is written a second time. It is followed by DIV from the insurer
                    ' master when HCD is 001 through 887, or by a single space otherwise.
                    sSQL2 = sSQL2 & GetWarekiYM(dbread.Item("tb1_TUKI")).Substring(5, 4)
                    '訂正は９を入れずブランクで詰める
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_HCD") >= "001" And dbread.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dbread.Item("tb1_TCD") & " and " & "HCD" & "=" & dbread.Item("tb1_HCD")), " ") '健康保険組合コード


                    ' These 34 blanks of padding keep the amount fields at fixed positions.
                    sSQL2 = sSQL2 & "             "
                    sSQL2 = sSQL2 & "             "
                    sSQL2 = sSQL2 & "        "

                    ' Each amount takes 13 characters: "0" for zero or positive values and "-" for
                    ' negative ones, then the absolute value padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 500 becomes "0000000000500".
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A091") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A091"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A091"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A092") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A092"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A092"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A093") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A093"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A093"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A094") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A094"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A094"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A095") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A095"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A095"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A096") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A096"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A096"))).ToString("000000000000").ToString)
                    ' The yyyyMMdd month is compared as text, which orders correctly because both
                    ' sides are eight digits. From October 2002 on, G0A097 is written as thirteen
                    ' zeros whatever its stored value.
                    sSQL2 = sSQL2 & If(w_date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbread.Item("tb1_G0A097") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A097"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A097"))).ToString("000000000000").ToString))
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A098") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A098"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A098"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A099") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A099"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A099"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A100") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A100"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A100"))).ToString("000000000000").ToString)
                    sSQL2 = sSQL2 & IIf(dbread.Item("tb1_G0A101") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A101"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A101"))).ToString("000000000000").ToString)
                    ' This is the opposite cutoff: G0A102 is carried only for months from April
                    ' 2000, and earlier months get thirteen zeros.
                    sSQL2 = sSQL2 & If(w_date.ToString("yyyyMMdd").ToString >= "20000401", IIf(dbread.Item("tb1_G0A102") >= 0, "0" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A102"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread.Item("tb1_G0A102"))).ToString("000000000000").ToString), "0000000000000")
                    sSQL2 = sSQL2 & "0000000000000" '在宅老人訪問看護療養費(旧　在宅老人訪問看護指導管理料)
                    sSQL2 = sSQL2 & "0000000000000" '精神科訪問看護指導料
                    sSQL2 = sSQL2 & "0000000000000"
                    If IsDBNull(w_date) Then
                        keys1(DCNT) = w_date2.ToString("yyyy")
                    Else
                        ' keys1 holds the year of TUKI in four digits.
                        keys1(DCNT) = w_date.ToString("yyyy")
                    End If
                    ' The category key is chosen from the numeric HCD: 0 gives "2A1", 999 gives
                    ' "2A2", 888 gives "2A3", and anything else gives "2A4". keys3 and keys4
                    ' repeat the padded codes from the record header.
                    keys2(DCNT) = IIf(dbread.Item("tb1_HCD") = 0, "2A1", IIf(dbread.Item("tb1_HCD") = 999, "2A2", IIf(dbread.Item("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Integer.Parse(dbread.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w_bt).ToString("000").ToString
                    keys5(DCNT) = "07"
                    ' The record text sits at the same index as its keys, so the arrays have to be
                    ' read together.
                    ary(DCNT) = sSQL2

                Loop
            End If
        Catch ex As Exception
            ' The original exception becomes the inner exception, and its message is prefixed with
            ' "DGAOS07 ". A failure therefore reaches the caller as an exception, not as a False
            ' return.
            Throw New Exception("DGAOS07 " & ex.Message, ex)
        Finally
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        ' Any completed run returns True, including one that appended nothing.
        DGAOS07 = True
    End Function
End Class
End Namespace
