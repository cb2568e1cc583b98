' Builds fixed-width text records from NENB4 rows chosen by a NENDO range, a TCD and optionally
' one HCD, and appends each record with its sort keys to arrays held by the partial class.
' DNB4OS01 builds the SQL with the two private helpers for quoting and number checks and runs it
' through db. For every row it calls Refer against 保険者マスタ for the old code and the DIV digit.
' DCNT, ary and keys1 to keys5 grow together. The method returns True once all rows are appended
' and rethrows any failure with its name as a prefix.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Public Function DNB4OS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim sData As String = ""

        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
#Region "1～14"
        SQLtxt += ",tb1.N0Q001 as tb1_N0Q001"
        SQLtxt += ",tb1.N0Q002 as tb1_N0Q002"
        SQLtxt += ",tb1.N0Q003 as tb1_N0Q003"
        SQLtxt += ",tb1.N0Q004 as tb1_N0Q004"
        SQLtxt += ",tb1.N0Q005 as tb1_N0Q005"
        SQLtxt += ",tb1.N0Q006 as tb1_N0Q006"

        SQLtxt += ",tb1.N0Q008 as tb1_N0Q008"
        SQLtxt += ",tb1.N0Q009 as tb1_N0Q009"
        SQLtxt += ",tb1.N0Q010 as tb1_N0Q010"
        SQLtxt += ",tb1.N0Q011 as tb1_N0Q011"
        SQLtxt += ",tb1.N0Q012 as tb1_N0Q012"
        SQLtxt += ",tb1.N0Q013 as tb1_N0Q013"
        SQLtxt += ",tb1.N0Q014 as tb1_N0Q014"
        SQLtxt += ",tb1.N0Q015 as tb1_N0Q015"
#End Region
        SQLtxt += ",tb1.TUKI As tb1_TUKI"
        SQLtxt += " from NENB4 as tb1 "
        ' An empty insurer code selects every HCD in the prefecture; otherwise the same filter
        ' adds an exact HCD match. Both branches keep only rows whose TCD and HCD pair exists in
        ' 保険者マスタ, whose 報告マスタ N_FPD is 1 (a missing 報告マスタ row yields NULL and drops the row), and
        ' whose HCD is not one of the string codes 901 to 914. The query is built outside the Try,
        ' so a bad TCD or HCD throws from SqlNumber without the DNB4OS01 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " where " & _
                            " tb1.NENDO between '" & DNB4OS01SqlText(g開始年度) & "' and '" & DNB4OS01SqlText(g終了年度) & "' " & _
                            "  and   tb1.TCD=" & SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & _
                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLtxt += " where " & _
                            " tb1.NENDO between '" & DNB4OS01SqlText(g開始年度) & "' and '" & DNB4OS01SqlText(g終了年度) & "' " & _
                            "  and   tb1.TCD=" & SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
                            "  and   tb1.HCD=" & SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" & _
                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Try
            With db
                dr = .ExecuteSql2(SQLtxt, -1)

                ' With no rows, DCNT and every array stay untouched and the method still returns
                ' True.
                If dr.HasRows = True Then

                    Do Until dr.Read <> True
                        ' A NULL TUKI leaves work_TUKI at the default Date, which the check
                        ' further down uses to fall back to the NENDO year for keys1.
                        Dim work_TUKI As Date = Nothing

                        If IsDBNull(dr("tb1_TUKI")) = False Then
                            work_TUKI = CDate(dr("tb1_TUKI"))
                        End If
                        ' A NULL NENDO throws here, and the Catch below wraps the error.
                        Dim sv_NENDO As Date = CDate(dr("tb1_NENDO"))
                        'oldHCD ADD 2012.2.13
                        Dim w_oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                        ' An OLDHCD of "0" counts as no old code, so the row's own HCD is used for
                        ' the insurer field and keys4.
                        If w_oldhcd = "0" Then
                            w_oldhcd = ""
                        End If
                        Dim w_hcd As String = IIf(w_oldhcd <> "", w_oldhcd, dr("tb1_HCD"))

                        ' Each row takes the next slot: DCNT is raised first, then every array is
                        ' resized to that bound with Preserve, so earlier records stay and all
                        ' arrays keep the same length.
                        DCNT += 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        sData = ""

                        ' The year field is the two characters at index 5 of the GetWareki result;
                        ' a shorter result throws ArgumentOutOfRangeException.
                        sData += (GetWareki(dr("tb1_NENDO")).Substring(5, 2))      '年度
                        sData += ("0000")

                        ' TCD and the chosen HCD are zero-padded, e.g. TCD 5 gives "05" and HCD 7
                        ' gives "007".
                        sData += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString  '都道府県コード
                        sData += Integer.Parse(w_hcd).ToString("000").ToString         '保険者コード
                        sData += "B4"                                   '様式番号
                        sData += "01"                                   '業務連番
                        sData += "2"                                    '識別コード
                        ' The processing date is today as six digits, two each for year, month and
                        ' day.
                        sData += (Date.Today.ToString("yyMMdd").ToString) '処理日
                        sData += ("0000")
                        ' HCD 0, 888 or 999 gives "0"; other codes give the DIV value from 保険者マスタ
                        ' plus 0, formatted without padding. IIf evaluates both arguments, so the
                        ' DIV lookup runs for every row, including those three codes.
                        sData &= IIf((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888) Or dr("tb1_HCD") = 999, ("0"), (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())   '指定番号
                        sData += ("             ")           '旧処理日
                        sData += ("             ")           '予備
                        sData += ("        ")           '予備
                        ' Each amount becomes 13 characters: a sign character ("0" for zero or
                        ' positive, "-" for negative) and the absolute value padded to 12 digits,
                        ' e.g. 1234 gives "0000000001234" and -56 gives "-000000000056".
                        sData &= IIf(dr("tb1_N0Q001") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q001"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q001"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q002") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q002"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q002"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q003") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q003"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q003"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q004") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q004"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q004"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q005") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q005"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q005"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q006") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q006"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q006"))).ToString("000000000000"))
                        ' A fixed field of 13 zeros sits between the sixth and eighth amounts, so
                        ' the later fields keep their positions.
                        sData += ("0000000000000")

                        sData &= IIf(dr("tb1_N0Q008") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q008"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q008"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q009") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q009"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q009"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q010") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q010"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q010"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q011") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q011"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q011"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q012") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q012"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q012"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q013") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q013"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q013"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q014") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q014"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q014"))).ToString("000000000000"))
                        sData &= IIf(dr("tb1_N0Q015") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0Q015"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0Q015"))).ToString("000000000000"))

                        ' keys1 takes the year of TUKI when present, else the year of NENDO.
                        If work_TUKI = Nothing Then
                            keys1(DCNT) = sv_NENDO.ToString("yyyy")
                        Else
                            keys1(DCNT) = work_TUKI.ToString("yyyy")
                        End If
                        ' keys2 and keys5 are the same for every record from this method; keys3
                        ' and keys4 repeat the padded codes written into the record.
                        keys2(DCNT) = "224"
                        keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString  '都道府県コード
                        keys4(DCNT) = Integer.Parse(w_hcd).ToString("000").ToString         '保険者コード
                        keys5(DCNT) = "01"
                        ary(DCNT) = sData
                    Loop

                End If

            End With
        Catch ex As Exception
            ' The wrapper keeps the original exception as InnerException and puts this method's
            ' name in the message.
            Throw New Exception("DNB4OS01 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted SQL literal it is placed in;
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function DNB4OS01SqlText(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses with the invariant culture and writes back the plain number, so only a value that
    ''' fits Long reaches the SQL. For example, "07" becomes "7". An empty, non-numeric or
    ''' overflowing value throws FormatException or OverflowException.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
