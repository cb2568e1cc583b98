' Reads yearly rows from NENC04 for a range of years and one prefecture code, with an optional
' single insurer code. Each row becomes a fixed-width text record for summary table 34, along with
' its sort keys. DNCOS34 builds the query and runs it through db.ExecuteSql2. For each row it uses
' Refer to fetch the old insurer code and DIV from 保険者マスタ and a carry-over amount from NENC05.
' Records and keys are stored at index DCNT in the shared arrays ary and keys1–keys5; the method
' raises DCNT, so entries from earlier calls stay and new ones follow them.
Imports System
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever it completes. Any failure during the query or while formatting a row
    ''' is rethrown wrapped, with the message prefixed by "DNCOS34 ".
    ''' </summary>
    Public Function DNCOS34(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim ds As OdbcDataReader = Nothing
        Dim strSQL As New System.Text.StringBuilder

        Dim strSQL_add As String = ""

        strSQL.Append("select ")
        strSQL.Append(" tb1.NENDO as tb1_NENDO")
        strSQL.Append(",tb1.TCD as tb1_TCD")
        strSQL.Append(",tb1.HCD as tb1_HCD")
        strSQL.Append(",tb1.N0C496 as tb1_N0C496")
        strSQL.Append(",tb1.N0C497 as tb1_N0C497")
        strSQL.Append(",tb1.N0C498 as tb1_N0C498")
        strSQL.Append(",tb1.N0C499 as tb1_N0C499")
        strSQL.Append(",tb1.N0C500 as tb1_N0C500")
        strSQL.Append(",tb1.N0C501 as tb1_N0C501")
        strSQL.Append(",tb1.N0C502 as tb1_N0C502")
        strSQL.Append(",tb1.N0C503 as tb1_N0C503")
        strSQL.Append(",tb1.N0C504 as tb1_N0C504")
        strSQL.Append(",tb1.N0C505 as tb1_N0C505")
        strSQL.Append(",tb1.N0C506 as tb1_N0C506")
        strSQL.Append(",tb1.N0C507 as tb1_N0C507")
        strSQL.Append(",tb1.N0C508 as tb1_N0C508")
        strSQL.Append(",tb1.N0C509 as tb1_N0C509")
        strSQL.Append(",tb1.TUKI As tb1_TUKI")

        strSQL.Append(" from NENC04 as tb1 ")
        ' An empty insurer number selects every insurer of the prefecture. Otherwise only that
        ' insurer is selected. Both branches apply the same filters: the insurer must exist in
        ' 保険者マスタ under the same TCD, its 報告マスタ N_FPD must be 1, and HCD values 901 through 914 are
        ' left out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL.Append(" where ")
            ' NENDO is compared as quoted text with BETWEEN, which includes both ends. Single
            ' quotes in the bounds are doubled so they cannot close the literal early.
            strSQL.Append(" " & "tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' ")
            ' Val keeps only the leading numeric part of its input, so "13" gives 13 and "abc"
            ' gives 0. The condition therefore always holds a number.
            strSQL.Append("  and " & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString)
            strSQL.Append(" and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) ")
            ' If 報告マスタ has no row for the TCD/HCD pair, the subquery yields null. The comparison
            ' is then not true, so the row is dropped.
            strSQL.Append(" and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1")
            strSQL.Append(" and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'")
            strSQL.Append(" and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'")
            strSQL.Append(" and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')")
        Else
            strSQL.Append(" where ")
            strSQL.Append(" " & "tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' ")
            strSQL.Append("  and " & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString)
            strSQL.Append("   and " & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString)
            strSQL.Append(" and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) ")
            strSQL.Append(" and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1")
            strSQL.Append(" and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'")
            strSQL.Append(" and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'")
            strSQL.Append(" and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') ")
        End If
        Dim blnデータ有り As Boolean = False
        Try
            ds = db.ExecuteSql2(strSQL.ToString, -1)
            If ds.HasRows Then
                Do While ds.Read
                    ' New DateTime(0) equals the DateTime default that VB's Nothing stands for.
                    ' This lets the check further down detect a null TUKI.
                    Dim d月 As DateTime = New DateTime(0)
                    If Not IsDBNull(ds("tb1_TUKI")) Then
                        d月 = CType(ds("tb1_TUKI"), Date)
                    End If

                    Dim D年度 As DateTime = CType(ds("tb1_NENDO"), Date)

                    Dim ws旧保険者 As String
                    Dim ws保険者 As String

                    ' An OLDHCD of "0" counts as no old code. When an old code exists, it replaces
                    ' HCD in the record and in keys4; for example, HCD 15 with OLDHCD 7 yields
                    ' "007".
                    ws旧保険者 = Refer("保険者マスタ", "OLDHCD", "TCD=" & ds("tb1_TCD") & " and " & "HCD=" & ds("tb1_HCD"))
                    If ws旧保険者 = "0" Then ws旧保険者 = ""
                    ws保険者 = IIf(ws旧保険者 <> "", ws旧保険者, ds("tb1_HCD"))
                    ' Takes N0C510 from NENC05 for the same year, prefecture and insurer, converts
                    ' it with CDbl and keeps it as a string. It is added to 0 again when written,
                    ' so it is treated as a number.
                    Dim d前期末国保税繰越額 As String = CDbl(Refer("NENC05", "N0C510", "NENDO='" & ds("tb1_NENDO") & "'" & " And " & "TCD" & "=" & ds("tb1_TCD") & " And " & "HCD" & "=" & ds("tb1_HCD"))) + 0

                    ' ReDim Preserve grows each array to DCNT+1 elements while keeping earlier
                    ' entries. The record and its keys therefore share one index across all the
                    ' arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strSQL_add = ""

                    '列名：年度
                    strSQL_add += GetWareki(ds("tb1_NENDO")).Substring(5, 2)
                    '列名：月報符号
                    strSQL_add += "0000"
                    '列名：都道府県コード
                    strSQL_add += Integer.Parse(ds("tb1_TCD")).ToString("00").ToString
                    '列名：保険者番号(県用)／保険者コード
                    strSQL_add += Integer.Parse(ws保険者).ToString("000").ToString
                    '列名：レコード種別
                    strSQL_add += "C "
                    '列名：集計表番号
                    strSQL_add += "34"
                    '列名：報告データ区分
                    strSQL_add += "2"
                    '列名：提出年月日
                    strSQL_add += Date.Today.ToString("yyMMdd").ToString
                    '列名：項目区分
                    strSQL_add += "0000"
                    '列名：科目コード
                    strSQL_add &= IIf(ds("tb1_HCD") = 0 Or ds("tb1_HCD") = 888 Or ds("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & ds("tb1_TCD") & " And " & "HCD" & "=" & ds("tb1_HCD")) + 0).ToString("0").ToString)
                    '列名：半角空白
                    strSQL_add += "             "
                    ' The three blank runs add 34 spaces, which fill the record up to where the
                    ' amount fields start.
                    strSQL_add += "             "
                    strSQL_add += "        "

                    ' Each amount field is 13 characters: "0" for zero or positive values or "-"
                    ' for negative ones, then the absolute value padded to 12 digits. For example,
                    ' -1234 gives "-000000001234" and 5678 gives "0000000005678".
                    strSQL_add &= IIf(ds("tb1_N0C496") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C496") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C496") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C497") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C497") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C497") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C498") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C498") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C498") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C499") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C499") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C499") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C500") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C500") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C500") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C501") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C501") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C501") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C502") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C502") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C502") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C503") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C503") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C503") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C504") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C504") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C504") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C505") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C505") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C505") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C506") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C506") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C506") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C507") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C507") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C507") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C508") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C508") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C508") + 0)).ToString("000000000000"))
                    strSQL_add &= IIf(ds("tb1_N0C509") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0C509") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0C509") + 0)).ToString("000000000000"))
                    ' The NENC05 carry-over is written last, so every record ends with 15 amount
                    ' fields: N0C496 through N0C509, then this one.
                    strSQL_add &= IIf(d前期末国保税繰越額 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(d前期末国保税繰越額 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(d前期末国保税繰越額 + 0)).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when TUKI is present and from NENDO
                    ' otherwise.
                    If d月 = Nothing Then
                        keys1(DCNT) = D年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = d月.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133" and any other code to "231".
                    ' This uses the unchanged HCD, not the old insurer code.
                    keys2(DCNT) = IIf(ds("tb1_HCD") = 0, "131", IIf(ds("tb1_HCD") = 999, "132", IIf(ds("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(ds("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ws保険者).ToString("000").ToString
                    keys5(DCNT) = "34"
                    ary(DCNT) = strSQL_add
                Loop
            End If
            ' Jumps past the Catch to the return. The Finally block still runs first and disposes
            ' the reader.
            GoTo out
        Catch ex As Exception

            ' The original exception is kept as InnerException, so its stack trace is preserved
            ' beneath the prefixed message.
            Throw New Exception("DNCOS34 " + ex.Message, ex)
        Finally
            If ds IsNot Nothing Then ds.Dispose()
        End Try
out:
        Return True
    End Function
End Class
End Namespace
