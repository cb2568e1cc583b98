' Collects rows of GETUC05 for one prefecture code and an inclusive month range, keeping insurers
' that exist in 保険者マスタ, have G_FPD=1 in 報告マスタ and are outside codes 901 to 914, optionally
' narrowed to one insurer. ToSqlInteger checks the numeric codes before they are pasted into the
' SQL text, while the month strings have their single quotes doubled. Each row becomes one
' fixed-width text record appended to ary, with matching entries in keys1 to keys5 at the same
' index DCNT. These class-level arrays therefore grow across calls and must be read together.
Imports KLTAN13.KCSV
Imports System.Linq
Imports System.Globalization
Imports System.Web
Imports KLTAN13.MSG

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '

    '
    '
    Private Shared Function ToSqlInteger(value As String, name As String) As String
        ' Checks that the text parses as a whole number and returns the original string unchanged.
        ' Nothing, an empty string or any non-integer text throws ArgumentException naming the
        ' parameter. NumberStyles.Integer also accepts surrounding spaces and a leading sign.
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("Invalid numeric value.", name)
        End If
        Return value
    End Function
    '
    Public Function DGCOS45(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '
        Dim rd As Odbc.OdbcDataReader = Nothing
        '
        Dim wsql As String = ""
        Dim wstr As String = ""
        '
        '医科歯科診療分
        wsql = "select "
        ' The aliases set here are the names the read loop uses with rd.Item, so renaming one
        ' means changing both places.
        wsql &= " tb1.NENDO as tb1_NENDO"
        wsql &= ",tb1.TUKI as tb1_TUKI"
        wsql &= ",tb1.TCD as tb1_TCD"
        wsql &= ",tb1.HCD as tb1_HCD"
        '
        wsql &= " from GETUC05 as tb1 "
        '
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wsql &= " where "
            ' A non-numeric prefecture code throws in ToSqlInteger here, before the Try block, so
            ' that error is not prefixed with the method name. The HCD exclusions compare as
            ' quoted strings.
            wsql &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " _
                & "  tb1.TCD=" & ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & "" & " and " _
                & " " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " " & " and " _
                & " " _
                & " (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " & " and " _
                & "  HCD=tb1.HCD)=1" _
                & " and " _
                & "" & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and " _
                & "tb1.HCD<>'905' and " _
                & "tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and " _
                & "tb1.HCD<>'908' and " _
                & "tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and " _
                & "tb1.HCD<>'911' and " _
                & "tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and " _
                & "tb1.HCD<>'914')"
        Else
            wsql &= " where "
            ' Same query as the other branch plus an exact HCD match. Here the insurer number must
            ' also pass ToSqlInteger.
            wsql &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " _
                & "  tb1.TCD=" & ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & "   and " _
                & "  tb1.HCD=" & ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") & "" & " and " _
                & " " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " " & " and " _
                & " " _
                & " (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " & " and " _
                & "  HCD=tb1.HCD)=1" _
                & " and " _
                & "" & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and " _
                & "tb1.HCD<>'905' and " _
                & "tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and " _
                & "tb1.HCD<>'908' and " _
                & "tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and " _
                & "tb1.HCD<>'911' and " _
                & "tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and " _
                & "tb1.HCD<>'914') "
        End If
        '
        DGCOS45 = False
        '
        Try
            ' With no rows, the arrays stay as they were and the method still returns True.
            rd = db.ExecuteSql2(wsql)
            If rd.HasRows = True Then
                ' Loops while Read returns True, one record per row.
                Do Until rd.Read <> True
                    '
                    Dim wNENDO As Date = rd.Item("tb1_TUKI")
                    Dim wNENDO2 As Date = rd.Item("tb1_NENDO")
                    Dim wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ_OLD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd.Item("tb1_TCD") & " and " & "HCD=" & rd.Item("tb1_HCD"))
                    ' An OLDHCD of "0" means there is no old insurer code, so the current HCD is
                    ' used.
                    If wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ_OLD = "0" Then
                        wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ_OLD = ""
                    End If
                    Dim wHCD As String = IIf(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ_OLD <> "", wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ_OLD, rd.Item("tb1_HCD"))
                    ' Each row grows all seven arrays by one and writes at the new DCNT, keeping
                    ' earlier entries, so every array stays aligned by index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    wstr = ""
                    ' The record starts with fixed slices of the converted NENDO and TUKI values,
                    ' then the codes zero-padded: TCD 7 gives "07", and insurer 12 gives "012".
                    wstr &= GetWareki(rd.Item("tb1_NENDO")).Substring(5, 2)
                    wstr &= GetWarekiYM(rd.Item("tb1_TUKI")).Substring(5, 4)
                    wstr &= Integer.Parse(rd.Item("tb1_TCD")).ToString("00").ToString
                    wstr &= Integer.Parse(wHCD).ToString("000").ToString
                    wstr &= "C "
                    wstr &= "45"
                    wstr &= "1"
                    ' Stamps the run day as six digits: two-digit year, month and day.
                    wstr &= Date.Today.ToString("yyMMdd").ToString()
                    ' For TUKI on or after the cutoff, with HCD 1 to 299 or 999, the month slice
                    ' uses an offset of -3. Any other row uses -2, so HCD 100 takes -3 and HCD 500
                    ' takes -2. IIf evaluates both branches.
                    wstr &= IIf(wNENDO.ToString("yyyyMMdd").ToString() >= "20020601" And (rd.Item("tb1_HCD") >= 1 And rd.Item("tb1_HCD") <= 299 Or rd.Item("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(rd.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rd.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '  ﾃﾞｰﾀ識別コード
                    wstr &= IIf(rd.Item("tb1_HCD") >= "001" And rd.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rd.Item("tb1_TCD") & " and " & "HCD" & "=" & rd.Item("tb1_HCD")), " ")
                    ' Count fields are left blank and amount fields zero-filled, so every record
                    ' keeps the same width whatever the data.
                    wstr &= "             " 'レセプト総数
                    wstr &= "             " 'レセプト総数
                    wstr &= "        " '総点数
                    wstr &= "0000000000000" '療養の給付_日数
                    wstr &= "0000000000000" '療養の給付_費用の額
                    wstr &= "0000000000000" '食事療養　_日数
                    wstr &= "0000000000000" '食事療養　_費用の額
                    wstr &= "0000000000000" '生活療養　_日数
                    wstr &= "0000000000000" '生活療養　_費用の額
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    '
                    If IsDBNull(wNENDO) Then
                        ' The year key falls back to NENDO when TUKI is treated as null.
                        keys1(DCNT) = wNENDO2.ToString("yyyy")
                    Else
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    End If
                    ' Groups the row by its current HCD, not the old code: 0 gives "2C1", 999
                    ' "2C2", 888 "2C3", and anything else "2C4".
                    keys2(DCNT) = IIf(rd.Item("tb1_HCD") = 0, "2C1", IIf(rd.Item("tb1_HCD") = 999, "2C2", IIf(rd.Item("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(rd.Item("tb1_TCD")).ToString("00").ToString
                    ' Uses the same padded codes as the record, including the old insurer code
                    ' when one is set.
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "45"
                    '
                    ary(DCNT) = wstr
                    '
                Loop
            End If
        Catch ex As Exception
            ' Every failure inside the loop is rethrown with the method name and the original
            ' inner exception, so the method returns True or throws.
            Throw New Exception("DGCOS45 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or failed.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try
        DGCOS45 = True
        '
    End Function
End Class
End Namespace
