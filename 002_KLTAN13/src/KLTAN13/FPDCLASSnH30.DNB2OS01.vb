' Builds fixed-layout text records from NENB2 rows for one TCD and a NENDO range, optionally
' narrowed to one HCD, and appends them to the class's shared arrays. The function checks the
' codes, assembles one SQL string, then reads the rows in order. Each row becomes one record in
' ary plus sort keys at the same index in keys1 to keys5. DCNT, ary and the key arrays are shared
' class state, and this function only grows them, so repeated calls keep appending.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports KLTAN13.Common

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNB2OS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim sc As OdbcDataReader = Nothing

        Dim SqlTxt As String = ""
        Dim ﾜｰｸｽﾄﾘﾝｸﾞ2 As String = ""
        Dim codeCheck As Integer

        ' TCD and HCD are joined into the SQL without quotes, so both must parse as integers. An
        ' empty HCD is allowed and means every HCD. A bad code returns False before any query
        ' runs.
        If Not Integer.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, codeCheck) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Integer.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, codeCheck)) Then
            Return False
        End If

        SqlTxt = "select "

        ' Every column gets a tb1_ alias, and the reader below looks up values only by these alias
        ' names. Renaming a column here means changing the matching sc("...") lookup too.
        SqlTxt = SqlTxt & " tb1.NENDO as tb1_NENDO"
        SqlTxt = SqlTxt & ",tb1.TCD as tb1_TCD"
        SqlTxt = SqlTxt & ",tb1.HCD as tb1_HCD"
        SqlTxt = SqlTxt & ",tb1.N0P001 as tb1_N0P001"
        SqlTxt = SqlTxt & ",tb1.N0P002 as tb1_N0P002"
        SqlTxt = SqlTxt & ",tb1.N0P003 as tb1_N0P003"
        SqlTxt = SqlTxt & ",tb1.N0P004 as tb1_N0P004"
        SqlTxt = SqlTxt & ",tb1.N0P005 as tb1_N0P005"
        SqlTxt = SqlTxt & ",tb1.N0P006 as tb1_N0P006"
        SqlTxt = SqlTxt & ",tb1.N0P007 as tb1_N0P007"
        SqlTxt = SqlTxt & ",tb1.N0P008 as tb1_N0P008"
        SqlTxt = SqlTxt & ",tb1.N0P009 as tb1_N0P009"
        SqlTxt = SqlTxt & ",tb1.N0P010 as tb1_N0P010"
        SqlTxt = SqlTxt & ",tb1.N0P011 as tb1_N0P011"
        SqlTxt = SqlTxt & ",tb1.N0P012 as tb1_N0P012"
        SqlTxt = SqlTxt & ",tb1.N0P013 as tb1_N0P013"
        SqlTxt = SqlTxt & ",tb1.N0P014 as tb1_N0P014"
        SqlTxt = SqlTxt & ",tb1.N0P015 as tb1_N0P015"
        SqlTxt = SqlTxt & ",tb1.TUKI As tb1_TUKI"

        ' No ORDER BY is given, so records are appended in whatever order the database returns the
        ' rows.
        SqlTxt = SqlTxt & " from NENB2 as tb1 "

        ' Both branches share the same filters: NENDO between the two years, HCD present in 保険者マスタ
        ' for the same TCD, N_FPD equal to 1 in 報告マスタ, and HCD not one of the listed 901 to 914
        ' values. The second branch also pins tb1.HCD to the given code.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' The year bounds are quoted strings, so single quotes in them are doubled first.
            SqlTxt = SqlTxt & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlTxt = SqlTxt & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "  and " _
                & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function is False until the whole read finishes. It becomes True even when no rows
        ' match.
        DNB2OS01 = False

        Try
            sc = db.ExecuteSql2(SqlTxt, -1)
            If sc.HasRows Then
                While sc.Read()

                    ' New Date is the Date default, and it serves as the marker that TUKI was
                    ' null.
                    Dim MinDate As Date = New Date

                    If Not IsDBNull(sc("tb1_TUKI")) Then
                        MinDate = CDate(sc("tb1_TUKI"))
                    End If

                    ' NENDO must convert to a Date. A failure here, or in any Integer.Parse below,
                    ' lands in the Catch and is rethrown.
                    Dim youDate As Date = CDate(sc("tb1_NENDO"))

                    ' If the master row has an OLDHCD, that code replaces HCD in both the record
                    ' and keys4. A value of "0" counts as having none, and so does an empty
                    ' string.
                    Dim oldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & sc("tb1_TCD") & " and " & "HCD=" & sc("tb1_HCD"))
                    If oldHCD = "0" Then oldHCD = ""
                    Dim uHCD As String = IIf(oldHCD <> "", oldHCD, sc("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so each row fills the
                    ' newly added last index. All seven arrays are resized to the same upper
                    ' bound, which keeps them parallel by index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ""
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & GetWareki(sc("tb1_NENDO")).Substring(5, 2)
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & "0000"
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Integer.Parse(sc("tb1_TCD")).ToString("00").ToString
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Integer.Parse(uHCD).ToString("000").ToString
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & "B2"
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & "01"
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & "2" '局番号
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Date.Today.ToString("yyMMdd").ToString
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & "0000"
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf((sc("tb1_HCD") = 0 Or sc("tb1_HCD") = 888 Or sc("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & sc("tb1_TCD") & " And " & "HCD" & "=" & sc("tb1_HCD")) + 0D).ToString("0").ToString) '区分
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Space(13) 'A021
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Space(13) 'A022
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & Space(8) '空白

                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P001") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P001"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P001"))).ToString("000000000000")) 'N0P001
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P002") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P002"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P002"))).ToString("000000000000")) 'N0P002
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P003") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P003"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P003"))).ToString("000000000000")) 'N0P003
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P004") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P004"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P004"))).ToString("000000000000")) 'N0P004
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P005") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P005"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P005"))).ToString("000000000000")) 'N0P005
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P006") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P006"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P006"))).ToString("000000000000")) 'N0P006
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P007") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P007"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P007"))).ToString("000000000000")) 'N0P007
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P008") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P008"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P008"))).ToString("000000000000")) 'N0P008
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P009") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P009"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P009"))).ToString("000000000000")) 'N0P009
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P010") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P010"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P010"))).ToString("000000000000")) 'N0P010
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P011") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P011"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P011"))).ToString("000000000000")) 'N0P011
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P012") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P012"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P012"))).ToString("000000000000")) 'N0P012
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P013") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P013"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P013"))).ToString("000000000000")) 'N0P013
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P014") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P014"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P014"))).ToString("000000000000")) 'N0P014
                    ﾜｰｸｽﾄﾘﾝｸﾞ2 = ﾜｰｸｽﾄﾘﾝｸﾞ2 & IIf(sc("tb1_N0P015") >= 0, "0" & Math.Abs(Decimal.Parse(sc("tb1_N0P015"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sc("tb1_N0P015"))).ToString("000000000000")) 'N0P015

                    ' MinDate and youDate are taken from each row, so every line from this
                    ' call gets its own row's keys1. MinDate stays at the Date default when TUKI is
                    ' null, and then the year comes from NENDO.
                    If MinDate = New Date() Then
                        keys1(DCNT) = youDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = MinDate.ToString("yyyy")
                    End If

                    ' keys2 and keys5 are constants for every record this function writes.
                    keys2(DCNT) = "222" '帳票種別
                    ' Zero padding gives fixed-width keys: a TCD of 1 becomes "01", and a uHCD of
                    ' 7 becomes "007".
                    keys3(DCNT) = Integer.Parse(sc("tb1_TCD")).ToString("00").ToString

                    keys4(DCNT) = Integer.Parse(uHCD).ToString("000").ToString

                    keys5(DCNT) = "01" '局内連番

                    ' The record is built in this order: two characters taken from GetWareki's
                    ' result at offset 5, then "0000", the two-digit TCD, the three-digit uHCD,
                    ' "B2", "01", "2", today's date as yyMMdd, and "0000". Next comes one division
                    ' digit: "0" when HCD is 0, 888 or 999, otherwise the DIV value from 保険者マスタ
                    ' formatted with no decimals. Then come 34 spaces and fifteen 13-character
                    ' amounts. Each amount is a sign character followed by twelve zero-padded
                    ' digits: 500 gives "0000000000500" and -1234 gives "-000000001234".
                    ary(DCNT) = ﾜｰｸｽﾄﾘﾝｸﾞ2

                End While
            End If
        Catch ex As Exception
            ' The rethrown message starts with the function name, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("DNB2OS01 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If sc IsNot Nothing Then sc.Dispose()
        End Try

        ' Reached only when the query and every row succeeded. Errors never return False; they
        ' always surface as the wrapped exception.
        DNB2OS01 = True

    End Function

End Class
End Namespace
