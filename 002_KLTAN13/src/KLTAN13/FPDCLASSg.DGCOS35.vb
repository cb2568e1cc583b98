' Builds fixed-width text records, one per row of GETUC05, for a range of months and one
' prefecture code, and optionally for one insurer code. Each record is appended, with its sort
' keys, to the class-level arrays ary and keys1 through keys5, and the counter DCNT is raised by
' one for each record. A query first selects the rows and their fifteen amount columns. Each row
' is then turned into a header of codes and dates, followed by fixed-width signed amounts. Callers
' read the filled arrays after the method returns.
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI.HtmlControls

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "  PDF出力用データ作成 KBIDOU "
    ''' <summary>
    ''' Returns True once every selected row has been appended. Any failure, including a non-numeric
    ''' prefecture or insurer code given to Integer.Parse, raises an exception instead of returning
    ''' False.
    ''' </summary>
    Public Function DGCOS35(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                                  ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim hdata As String = ""
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0C511 as tb1_G0C511"
        SQL = SQL & ",tb1.G0C512 as tb1_G0C512"
        SQL = SQL & ",tb1.G0C513 as tb1_G0C513"
        SQL = SQL & ",tb1.G0C514 as tb1_G0C514"
        SQL = SQL & ",tb1.G0C515 as tb1_G0C515"
        SQL = SQL & ",tb1.G0C516 as tb1_G0C516"
        SQL = SQL & ",tb1.G0C517 as tb1_G0C517"
        SQL = SQL & ",tb1.G0C518 as tb1_G0C518"
        SQL = SQL & ",tb1.G0C519 as tb1_G0C519"
        SQL = SQL & ",tb1.G0C520 as tb1_G0C520"
        SQL = SQL & ",tb1.G0C521 as tb1_G0C521"
        SQL = SQL & ",tb1.G0C522 as tb1_G0C522"
        SQL = SQL & ",tb1.G0C523 as tb1_G0C523"
        SQL = SQL & ",tb1.G0C524 as tb1_G0C524"
        SQL = SQL & ",tb1.G0C525 as tb1_G0C525"

        SQL = SQL & " from GETUC05 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture. Otherwise the filter is
        ' narrowed to that one HCD. Both branches require a matching row in 保険者マスタ and G_FPD = 1
        ' in 報告マスタ, and both leave out HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD" _
                & "   and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                & " tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " _
                & "  and " _
                & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD" _
                & "   and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                & " tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The False result stands only until the end of the method, because errors leave through
        ' the Throw rather than through a return.
        DGCOS35 = False
        Try
            dr = db.ExecuteSql2(SQL)

            If dr.HasRows = True Then
                While dr.Read = True
                    ' The month and fiscal-year columns are converted to DateTime here. A NULL
                    ' value fails the conversion and is rewrapped by the Catch below.
                    Dim 対象月 As DateTime = dr("tb1_TUKI")
                    Dim 対象年度 As DateTime = dr("tb1_NENDO")
                    ' An old insurer code from the master replaces the current one when present. A
                    ' stored "0" counts as no old code, so the current HCD is used for both the
                    ' record and keys4.
                    Dim oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If oldhcd = "0" Then oldhcd = ""
                    Dim hcd As String = IIf(oldhcd <> "", oldhcd, dr("tb1_HCD"))

                    ' The counter is raised before the arrays are resized. This way the new row
                    ' lands at index DCNT, after any entries that earlier calls have already
                    ' added.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT)
                    ReDim Preserve keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    hdata = ""

                    ' The header takes 2 characters from position 5 of the fiscal year's era form
                    ' and 4 characters from position 5 of the month's era form. It then adds a
                    ' 2-digit prefecture (3 becomes "03") and a 3-digit insurer (7 becomes "007").
                    hdata = hdata & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    hdata = hdata & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    hdata = hdata & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    hdata = hdata & Integer.Parse(hcd).ToString("000").ToString()
                    ' Fixed literals and today's date as yyMMdd follow.
                    hdata = hdata & "C "
                    hdata = hdata & "35"
                    hdata = hdata & "1"
                    hdata = hdata & Date.Today.ToString("yyMMdd").ToString()
                    ' yyyyMMdd strings of equal width compare correctly as text. For a month from
                    ' June 2002 onward, with HCD 1 to 299 or 999, an offset of -3 is passed to
                    ' HIdukeWA. Every other case passes -2. Either way, 4 characters of the era
                    ' year-month are taken.
                    hdata = hdata & IIf(対象月.ToString("yyyyMMdd").ToString >= "20020601" _
                                        And (dr("tb1_HCD") >= 1 _
                                             And dr("tb1_HCD") <= 299 _
                                             Or dr("tb1_HCD") = 999),
                                        GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                        GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Insurer codes between 001 and 887 get their DIV value from 保険者マスタ. Every
                    ' other code gets a single space, so the field keeps its width.
                    hdata = hdata & IIf(dr("tb1_HCD") >= "001" And _
                                        dr("tb1_HCD") <= "887",
                                        Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                                        " ")
                    ' Three blocks of spaces, 13 + 13 + 8, pad 34 characters before the amounts.
                    hdata = hdata & "             "
                    hdata = hdata & "             "
                    hdata = hdata & "        "

                    ' Each amount becomes 13 characters: a sign character, then the absolute value
                    ' zero-padded to 12 digits. For example, 1234 gives "0000000001234" and -56
                    ' gives "-000000000056". The fifteen columns add 195 characters. IIf evaluates
                    ' both branches, so each value is parsed twice.
                    hdata = hdata & IIf(dr("tb1_G0C511") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C511") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C511") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C512") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C512") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C512") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C513") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C513") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C513") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C514") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C514") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C514") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C515") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C515") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C515") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C516") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C516") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C516") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C517") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C517") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C517") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C518") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C518") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C518") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C519") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C519") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C519") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C520") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C520") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C520") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C521") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C521") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C521") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C522") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C522") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C522") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C523") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C523") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C523") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C524") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C524") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C524") + 0)).ToString("000000000000").ToString())
                    hdata = hdata & IIf(dr("tb1_G0C525") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C525") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C525") + 0)).ToString("000000000000").ToString())

                    If Information.IsDBNull(対象月) Then
                        keys1(DCNT) = 対象年度.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of the target month.
                        keys1(DCNT) = 対象月.ToString("yyyy")
                    End If
                    ' The insurer group key is "2C1" for HCD 0, "2C2" for 999 and "2C3" for 888.
                    ' All other codes get "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))

                    ' The prefecture key and insurer key use the same padding as the record
                    ' header, so sorting by keys matches the record text.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "35"
                    ary(DCNT) = hdata
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGCOS35 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, so a failed row never leaves it
            ' open.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        DGCOS35 = True

        Exit Function

    End Function

#End Region

End Class
End Namespace
