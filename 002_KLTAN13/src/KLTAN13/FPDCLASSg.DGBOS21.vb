' Exports one fixed-width text record per matching GETUB02 row for table "21", keyed by the month
' range and prefecture number, optionally narrowed to one insurer number. The method builds a
' SELECT, reads it through db.ExecuteSql2, and appends each formatted record to the class-level
' ary array. It appends sort keys at the same index to keys1 through keys5, advancing the shared
' DCNT counter. Records from earlier calls stay in the arrays, so repeated calls accumulate rows.
Option Strict Off
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row has been appended, including when the query finds no rows; any
    ''' failure is rethrown instead of returning False.
    ''' </summary>
    Public Function DGBOS21(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dreader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim WR As String = ""
        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO as tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI as tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD as tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD as tb1_HCD"
        SQLSTR = SQLSTR & ",tb1.G0B301 as tb1_G0B301"
        SQLSTR = SQLSTR & ",tb1.G0B302 as tb1_G0B302"
        SQLSTR = SQLSTR & ",tb1.G0B303 as tb1_G0B303"
        SQLSTR = SQLSTR & ",tb1.G0B304 as tb1_G0B304"
        SQLSTR = SQLSTR & ",tb1.G0B305 as tb1_G0B305"
        SQLSTR = SQLSTR & ",tb1.G0B306 as tb1_G0B306"
        SQLSTR = SQLSTR & ",tb1.G0B307 as tb1_G0B307"
        SQLSTR = SQLSTR & ",tb1.G0B308 as tb1_G0B308"
        SQLSTR = SQLSTR & ",tb1.G0B309 as tb1_G0B309"
        SQLSTR = SQLSTR & ",tb1.G0B310 as tb1_G0B310"
        SQLSTR = SQLSTR & ",tb1.G0B311 as tb1_G0B311"
        SQLSTR = SQLSTR & ",tb1.G0B312 as tb1_G0B312"
        SQLSTR = SQLSTR & ",tb1.G0B313 as tb1_G0B313"
        SQLSTR = SQLSTR & ",tb1.G0B314 as tb1_G0B314"
        SQLSTR = SQLSTR & ",tb1.G0B315 as tb1_G0B315"
        SQLSTR = SQLSTR & " from GETUB02 as tb1 "
        ' An empty insurer number takes every insurer of the prefecture; the two branches differ
        ' only by the extra tb1.HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR = SQLSTR & " where "
            ' Quotes in the month strings are doubled, so a value like O'x stays inside its SQL
            ' literal.
            SQLSTR = SQLSTR & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SQLSTR = SQLSTR & "  and  "
            ' Val turns the prefecture text into a number, so non-numeric input becomes 0 and the
            ' value is inserted without quotes.
            SQLSTR = SQLSTR & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
            SQLSTR = SQLSTR & " and  "
            ' Rows are kept only if the insurer exists in the insurer master and its report master
            ' G_FPD flag is 1. Codes 901 to 914 and rows with NENDO before 2018 are excluded.
            SQLSTR = SQLSTR & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLSTR = SQLSTR & " and  "
            SQLSTR = SQLSTR & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQLSTR = SQLSTR & " and "
            SQLSTR = SQLSTR & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            SQLSTR = SQLSTR & "   and tb1.NENDO >= '2018/01/01'"
        Else
            SQLSTR = SQLSTR & " where "
            SQLSTR = SQLSTR & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SQLSTR = SQLSTR & "  and  "
            SQLSTR = SQLSTR & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
            SQLSTR = SQLSTR & "   and  "
            ' The insurer number is likewise reduced with Val, so "012" is sent as 12.
            SQLSTR = SQLSTR & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
            SQLSTR = SQLSTR & " and  "
            SQLSTR = SQLSTR & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLSTR = SQLSTR & " and  "
            SQLSTR = SQLSTR & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQLSTR = SQLSTR & " and "
            SQLSTR = SQLSTR & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            SQLSTR = SQLSTR & "   and tb1.NENDO >= '2018/01/01'"
        End If
        Dim bRET As Boolean = False
        Try
            dreader = db.ExecuteSql2(SQLSTR)
            If dreader.HasRows Then
                Do While dreader.Read
                    Dim vTUKI As Date, vNENDO As Date
                    vTUKI = dreader("tb1_TUKI")
                    vNENDO = dreader("tb1_NENDO")
                    ' Any OLDHCD value stored for this prefecture and insurer replaces the current
                    ' code in the record and in keys4. A value of "0" means there is none.
                    Dim vOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dreader("tb1_TCD") & " and " & "HCD=" & dreader("tb1_HCD"))
                    If vOLDHCD = "0" Then vOLDHCD = ""
                    Dim vNEWHCD As String = IIf(vOLDHCD <> "", vOLDHCD, dreader("tb1_HCD"))
                    DCNT = DCNT + 1                              'レコード件数
                    ' Each array is resized to upper bound DCNT with Preserve, so all six arrays
                    ' stay the same length and index DCNT refers to one row everywhere.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    WR = ""
                    ' Two characters starting at index 5 of the GetWareki text of NENDO, followed
                    ' by four characters from GetWarekiYM of TUKI.
                    WR = WR & GetWareki(dreader("tb1_NENDO")).Substring(5, 2)                       '年度
                    WR = WR & GetWarekiYM(dreader("tb1_TUKI")).Substring(5, 4)                      '対象年月
                    ' Prefecture is padded to two digits and insurer to three, for example 5
                    ' becomes "05" and 12 becomes "012".
                    WR = WR & Integer.Parse(dreader("tb1_TCD")).ToString("00").ToString             '都道府県番号
                    WR = WR & Integer.Parse(vNEWHCD).ToString("000").ToString                       '保険者番号
                    WR = WR & "B "                                                                  '医科入院外、歯科
                    WR = WR & "21"                                                                  '21表
                    WR = WR & "1"                                                                   '様式番号
                    ' The creation date is today's date, so the same data produces different
                    ' records on different days.
                    WR = WR & Date.Today.ToString("yyMMdd").ToString                                '作成年月日
                    WR = WR & GetWarekiYM(dreader("tb1_TUKI")).Substring(5, 4)                      '診療年月

                    ' The range test compares strings, so three-character codes like "123" pass
                    ' while "888" and "999" get a single space. IIf evaluates both branches, so
                    ' Refer runs for every row either way.
                    WR = WR & IIf(dreader("tb1_HCD") >= "001" And dreader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dreader("tb1_TCD") & " and " & "HCD" & "=" & dreader("tb1_HCD")), " ")
                    ' The three literal blocks add 13, 13 and 8 spaces of fixed width before the
                    ' amounts.
                    WR = WR & "             "                                                        '予備
                    WR = WR & "             "                                                        '予備
                    WR = WR & "        "                                                             '空白

                    '①療養の給付
                    WR = WR & IIf(((dreader("tb1_G0B301") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B301") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B301") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B302") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B302") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B302") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B303") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B303") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B303") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B304") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B304") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B304") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B305") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B305") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B305") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B306") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B306") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B306") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B307") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B307") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B307") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B308") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B308") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B308") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B309") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B309") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B309") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B310") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B310") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B310") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B311") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B311") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B311") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B312") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B312") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B312") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B313") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B313") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B313") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B314") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B314") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B314") + 0)).ToString("000000000000").ToString)
                    WR = WR & IIf(((dreader("tb1_G0B315") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dreader("tb1_G0B315") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dreader("tb1_G0B315") + 0)).ToString("000000000000").ToString)
                    ' keys1 receives the four-digit year of TUKI.
                    If IsDBNull(vTUKI) Then
                        keys1(DCNT) = vNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = vTUKI.ToString("yyyy")
                    End If

                    ' The first key character is 1 when the month is April or May and its year
                    ' differs from the NENDO year, otherwise 2. The last is 1 for insurer 0, 2 for
                    ' 999, 3 for 888 and 4 otherwise. With Option Strict Off, HCD is compared
                    ' numerically, so "000" equals 0. For example, TUKI 2019-04, NENDO 2018 and
                    ' HCD 999 give "1B2", while TUKI 2019-06 and HCD 123 give "2B4".
                    keys2(DCNT) = IIf((vTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or vTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And vNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> vTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4), _
                                          IIf(dreader("tb1_HCD") = 0, "1B1", _
                                          IIf(dreader("tb1_HCD") = 999, "1B2", _
                                          IIf(dreader("tb1_HCD") = 888, "1B3", "1B4"))), _
                                          IIf(dreader("tb1_HCD") = 0, "2B1", _
                                          IIf(dreader("tb1_HCD") = 999, "2B2", _
                                          IIf(dreader("tb1_HCD") = 888, "2B3", "2B4"))))


                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers written
                    ' into the record, including the OLDHCD substitution.
                    keys3(DCNT) = Integer.Parse(dreader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(vNEWHCD).ToString("000").ToString
                    keys5(DCNT) = "21"

                    ' The record is stored last, after all its keys, at the same index.
                    ary(DCNT) = WR
                Loop
            End If
            bRET = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGBOS21 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It stays Nothing if ExecuteSql2
            ' throws before returning.
            If dreader IsNot Nothing Then dreader.Dispose()
        End Try
        DGBOS21 = bRET
    End Function


End Class
End Namespace
