' Reads monthly rows from GETUC0 for one prefecture code, and optionally one insurer code, within
' a month range, and turns each row into a fixed-width text record. The SQL is assembled as a
' string, run through db.ExecuteSql2, and read row by row with an OdbcDataReader. Each record is
' appended to the class-level array ary, with key values in keys1 to keys5 at the same index. The
' shared counter DCNT grows by one per row, so repeated calls keep appending after earlier
' results. Per-row lookups into 保険者マスタ go through Refer.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row has been appended; any failure inside the Try is rethrown with a
    ''' "DGCOS04 " prefix, so False never reaches the caller. The two month arguments are compared
    ''' as text by BETWEEN, so they must share the format stored in TUKI.
    ''' </summary>
    Public Function DGCOS04(g開始年月 As String, g終了年月 As String,
       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim R As OdbcDataReader = Nothing
        Dim T1 As String = ""
        Dim J1 As String = ""

        T1 = "select "
        T1 += " tb1.NENDO as tb1_NENDO"
        T1 += ",tb1.TUKI as tb1_TUKI"
        T1 += ",tb1.TCD as tb1_TCD"
        T1 += ",tb1.HCD as tb1_HCD"
        T1 += ",tb1.G0C046 as tb1_G0C046"
        T1 += ",tb1.G0C047 as tb1_G0C047"
        T1 += ",tb1.G0C048 as tb1_G0C048"
        T1 += ",tb1.G0C049 as tb1_G0C049"
        T1 += ",tb1.G0C050 as tb1_G0C050"
        T1 += ",tb1.G0C051 as tb1_G0C051"
        T1 += ",tb1.G0C052 as tb1_G0C052"
        T1 += ",tb1.G0C053 as tb1_G0C053"
        T1 += ",tb1.G0C054 as tb1_G0C054"
        T1 += ",tb1.G0C055 as tb1_G0C055"
        T1 += ",tb1.G0C056 as tb1_G0C056"
        T1 += ",tb1.G0C057 as tb1_G0C057"
        T1 += ",tb1.G0C058 as tb1_G0C058"
        T1 += ",tb1.G0C059 as tb1_G0C059"
        T1 += ",tb1.G0C060 as tb1_G0C060"

        T1 += " from GETUC0 as tb1 "
        ' An empty insurer code selects every insurer in the prefecture; otherwise an HCD filter
        ' is added. Both branches keep the same checks: the TCD/HCD pair must exist in 保険者マスタ, its
        ' 報告マスタ G_FPD must be 1, and codes 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            T1 += " where "
            ' Single quotes are doubled so the month text can sit inside a SQL string literal.
            T1 += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            ' Integer.Parse throws on non-numeric input before the Try block, so that error
            ' reaches the caller without the DGCOS04 prefix; "01" is written into the SQL as 1.
            T1 += "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            T1 += " and "
            T1 += "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                & "and TCD=tb1.TCD) "
            T1 += " and "
            ' If no 報告マスタ row matches, the subquery yields NULL and the comparison drops the row.
            T1 += "  (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
            T1 += " and "
            T1 += " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            T1 += " where "
            T1 += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            T1 += "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            T1 += "   and " & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            T1 += " and "
            T1 += "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                & "and TCD=tb1.TCD) "
            T1 += " and "
            T1 += "  (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
            T1 += " and "
            T1 += " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGCOS04 = False

        Try
            R = db.ExecuteSql2(T1) '.SQL実行
            If R.HasRows = True Then
                Do Until R.Read <> True
                    Dim MM As Date = R("tb1_TUKI")
                    Dim NN As Date = R("tb1_NENDO")
                    ' When OLDHCD is set it replaces the insurer code in the record and in keys4;
                    ' a stored "0" counts as empty, so W falls back to the row's own HCD.
                    Dim Z As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & R("tb1_TCD") & " and " & "HCD=" & R("tb1_HCD"))
                    If Z = "0" Then Z = ""
                    Dim W As String = IIf(Z <> "", Z, R("tb1_HCD"))
                    ' DCNT is incremented before use, so the new row lands at the incremented
                    ' index, and Preserve keeps earlier entries in every parallel array; keys0 is
                    ' resized but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    J1 = ""
                    ' Record header: characters 5-6 of GetWareki for NENDO, four characters of
                    ' GetWarekiYM for TUKI, the prefecture as two digits and the insurer as three,
                    ' so TCD 5 and W "12" give "05" and "012".
                    J1 += GetWareki(R("tb1_NENDO")).Substring(5, 2) 'YY
                    J1 += GetWarekiYM(R("tb1_TUKI")).Substring(5, 4) 'YYMM
                    J1 += Integer.Parse(R("tb1_TCD")).ToString("00").ToString 'TCD
                    J1 += Integer.Parse(W).ToString("000").ToString 'HCD
                    J1 += "C " 'ｻﾌｨｯｸｽ
                    J1 += "04"
                    J1 += "1" '1

                    ' Today's date goes into the record, so output differs by the day it is run.
                    J1 += Date.Today.ToString("yyMMdd").ToString '日付(6)

                    ' The yyyyMMdd strings order like dates because their width is fixed: a TUKI
                    ' of 2002-05-01 gives "20020501", below "20020601", so the -2 offset is used.
                    ' From June 2002, HCD 1 to 299 or 999 takes the -3 offset passed to HIdukeWA
                    ' with "M".
                    J1 += IIf(MM.ToString("yyyyMMdd").ToString >= "20020601" _
                        And ((R("tb1_HCD") >= 1 And R("tb1_HCD") <= 299) _
                        Or R("tb1_HCD") = 999),
                        GetWarekiYM(HIdukeWA(R("tb1_TUKI"), -3, "M")).Substring(5, 4),
                        GetWarekiYM(HIdukeWA(R("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' IIf evaluates both branches, so the DIV lookup runs for every row; only the
                    ' chosen value is appended, DIV for HCD between "001" and "887", otherwise one
                    ' space.
                    J1 += IIf(R("tb1_HCD") >= "001" And R("tb1_HCD") <= "887",
                        Refer("保険者マスタ", "DIV",
                        "TCD=" & R("tb1_TCD") & " and " & "HCD" & "=" _
                              & R("tb1_HCD")), " ")

                    ' 34 spaces of filler keep the amount fields at fixed positions.
                    J1 += "             "
                    J1 += "             "
                    J1 += "        "

                    ' Each of the fifteen amounts becomes 13 characters: "0" for zero or positive,
                    ' "-" for negative, then the absolute value padded to 12 digits, so -1234
                    ' gives "-000000001234" and 1234 gives "0000000001234"; any fractional part is
                    ' rounded by the format.
                    J1 += (IIf(R("tb1_G0C046") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C046"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C046"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C047") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C047"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C047"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C048") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C048"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C048"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C049") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C049"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C049"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C050") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C050"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C050"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C051") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C051"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C051"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C052") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C052"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C052"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C053") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C053"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C053"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C054") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C054"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C054"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C055") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C055"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C055"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C056") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C056"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C056"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C057") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C057"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C057"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C058") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C058"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C058"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C059") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C059"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C059"))).ToString("000000000000").ToString))
                    J1 += (IIf(R("tb1_G0C060") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_G0C060"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(R("tb1_G0C060"))).ToString("000000000000").ToString))

                    If IsDBNull(MM) = True Then
                        ' keys1 holds a four-digit calendar year, taken from TUKI in the Else
                        ' branch and from NENDO otherwise.
                        keys1(DCNT) = NN.ToString("yyyy")
                    Else
                        keys1(DCNT) = MM.ToString("yyyy")
                    End If

                    ' keys2 classifies by the row's own HCD, not W: 0 gives 2C1, 999 gives 2C2,
                    ' 888 gives 2C3, anything else 2C4.
                    keys2(DCNT) =
                    IIf(R("tb1_HCD") = 0, "2C1",
                        IIf(R("tb1_HCD") = 999, "2C2",
                        IIf(R("tb1_HCD") = 888, "2C3",
                        "2C4")))

                    ' keys3 and keys4 repeat the zero-padded prefecture and insurer codes used in
                    ' the record header.
                    keys3(DCNT) = Integer.Parse(R("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(W).ToString("000").ToString
                    keys5(DCNT) = "04"

                    ' The finished record shares its index with keys1 to keys5.
                    ary(DCNT) = J1
                Loop
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("DGCOS04 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If R IsNot Nothing Then R.Dispose()
        End Try
        DGCOS04 = True
    End Function

End Class
End Namespace
