' Builds fixed-width text records from NENF04 rows for a range of years and one prefecture code,
' optionally narrowed to one insurer code. Each record and its sort keys are appended to the
' class-level arrays ary and keys1–keys5 at index DCNT. The query keeps only insurers found in
' 保険者マスタ whose 報告マスタ row has N_FPD = 1, and it drops HCD 901 through 914. DCNT and the arrays
' persist between calls, so repeated calls keep adding records after earlier ones.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Data.Odbc
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' The year arguments are quoted as text and compared with BETWEEN, so they must be in the same
    ''' format as NENDO. The prefecture and insurer codes go through Long.Parse while the SQL is
    ''' built, so a non-numeric value throws before the Try and is not prefixed with the function
    ''' name.
    ''' </summary>
    Function DNFOS23(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim Reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim line As String = ""
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.N0F331 as tb1_N0F331"
        sql = sql & ",tb1.N0F332 as tb1_N0F332"
        sql = sql & ",tb1.N0F333 as tb1_N0F333"
        sql = sql & ",tb1.N0F334 as tb1_N0F334"
        sql = sql & ",tb1.N0F335 as tb1_N0F335"
        sql = sql & ",tb1.N0F336 as tb1_N0F336"
        sql = sql & ",tb1.N0F337 as tb1_N0F337"
        sql = sql & ",tb1.N0F338 as tb1_N0F338"
        sql = sql & ",tb1.N0F339 as tb1_N0F339"
        sql = sql & ",tb1.N0F340 as tb1_N0F340"
        sql = sql & ",tb1.N0F341 as tb1_N0F341"
        sql = sql & ",tb1.N0F342 as tb1_N0F342"
        sql = sql & ",tb1.N0F343 as tb1_N0F343"
        sql = sql & ",tb1.N0F344 as tb1_N0F344"
        sql = sql & ",tb1.N0F345 as tb1_N0F345"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENF04 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture; otherwise only
        ' that single HCD is read.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where "
            ' A row with no matching 報告マスタ entry gives NULL from the subquery, and NULL = 1 is not
            ' true, so that row is excluded.
            sql = sql & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " & "  and " & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & "  and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where "
            sql = sql & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " & "  and " & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  and " & "  tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & "  and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNFOS23 = False
        Try

            Reader = db.ExecuteSql2(sql, -1)
            ' With no rows nothing is appended, DCNT is unchanged and the function still returns
            ' True.
            If Reader.HasRows = True Then
                While Reader.Read
                    Dim data, ido As Date
                    ido = New Date
                    ' When TUKI is NULL, ido keeps the default Date value, which the key step
                    ' below tests for.
                    If IsDBNull(Reader("tb1_TUKI")) = False Then ido = CDate(Reader("tb1_TUKI"))
                    data = CDate(Reader("tb1_NENDO"))
                    'データ件数定義()
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                    ' Both an old code of "0" and an empty one fall back to the row's own HCD. For
                    ' example, HCD 12 with OLDHCD 34 is written as "034", and HCD 12 with OLDHCD 0
                    ' is written as "012".
                    If wHCD = "0" Then wHCD = ""
                    Dim wHCD2 As String = IIf(wHCD <> "", wHCD, Reader("tb1_HCD"))
                    ' DCNT is raised before every array is resized to upper bound DCNT, so the new
                    ' record and all of its keys share that index and the arrays stay parallel.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    line = ""
                    'レコード識別情報・サフィックス()
                    line = line & GetWareki(Reader("tb1_NENDO")).Substring(5, 2)
                    line = line & "0000"
                    ' Header layout: two-digit TCD then three-digit insurer code, so TCD 5 with
                    ' code 34 gives "05034", followed by "F ", "23" and "2".
                    line = line & Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    line = line & Integer.Parse(wHCD2).ToString("000").ToString
                    line = line & "F "
                    line = line & "23"
                    line = line & "2"
                    'Ｆ ＆ データ識別番号()
                    line = line & Date.Today.ToString("yyMMdd").ToString
                    line = line & "0000"
                    ' HCD 0, 888 and 999 write "0". Any other HCD writes DIV from 保険者マスタ; adding 0
                    ' turns that lookup into a number under Option Strict Off before it is
                    ' formatted to one digit.
                    line = line & IIf(Reader("tb1_HCD") = 0 Or Reader("tb1_HCD") = 888 Or Reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " And " & "HCD" & "=" & Reader("tb1_HCD")) + 0).ToString("0").ToString)

                    ' Adds 34 blanks of fixed padding before the amount fields.
                    line = line & "             "
                    line = line & "             "
                    line = line & "        "
                    '非表示員（公費）()
                    line = line & IIf(Reader("tb1_N0F331") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F331") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F331") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F332") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F332") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F332") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F333") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F333") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F333") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F334") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F334") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F334") + 0)).ToString("000000000000"))

                    line = line & IIf(Reader("tb1_N0F335") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F335") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F335") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F336") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F336") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F336") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F337") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F337") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F337") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F338") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F338") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F338") + 0)).ToString("000000000000"))

                    line = line & IIf(Reader("tb1_N0F339") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F339") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F339") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F340") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F340") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F340") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F341") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F341") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F341") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F342") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F342") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F342") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F343") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F343") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F343") + 0)).ToString("000000000000"))
                    line = line & IIf(Reader("tb1_N0F344") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F344") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F344") + 0)).ToString("000000000000"))

                    line = line & IIf(Reader("tb1_N0F345") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0F345") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0F345") + 0)).ToString("000000000000"))
                    'キー
                    If ido = Nothing Then
                        ' The year key uses ido when TUKI was set, and otherwise data. Both are
                        ' read from each row, so every record from one call gets its own row's
                        ' year key.
                        keys1(DCNT) = data.ToString("yyyy")
                    Else
                        keys1(DCNT) = ido.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "161", 999 to "162", 888 to "163" and any other code to "261".
                    ' IIf evaluates every branch, so each comparison runs for every row.
                    keys2(DCNT) = IIf(Reader("tb1_HCD") = 0, "161", IIf(Reader("tb1_HCD") = 999, "162", IIf(Reader("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    ' Uses the substituted code so the key matches the insurer code written into
                    ' the record.
                    keys4(DCNT) = Integer.Parse(wHCD2).ToString("000").ToString
                    ' The constant "23" matches the data number written into the record header.
                    keys5(DCNT) = "23"
                    ary(DCNT) = line
                End While
            End If
        Catch ex As Exception
            ' The error is rethrown with the function name prefixed and the inner exception kept.
            ' The Finally block then disposes the reader whether reading succeeded or failed.
            Throw New Exception("DNFOS23 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
        ' This line is reached only when no exception occurred, because the Catch block always
        ' rethrows.
        DNFOS23 = True
    End Function


End Class
End Namespace
