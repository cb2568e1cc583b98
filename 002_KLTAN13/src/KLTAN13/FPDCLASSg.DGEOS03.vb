' Builds fixed-width report lines for one prefecture over a month range from GETUE0 rows. Each
' line is appended, with its sort keys, to arrays the class shares. DGEOS03 composes and runs a
' filtered SELECT, then turns each row read into one record string in ary and key values in
' keys1–keys5. Each row grows every array by one slot at the current DCNT, so results accumulate
' after whatever earlier calls left there. keys0 is resized but not assigned here.
' ToNumericLiteral normalises the numeric code parameters before they are spliced into the SQL.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Win32
Imports System.Net.Mail

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Returns True once every row has been read, including when there are none; any failure
    ''' propagates as a wrapped exception rather than a False result.
    ''' </summary>
    Public Function DGEOS03(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'SELECT文 生成
        Dim s As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim wrk As String = ""

        ' Every column is aliased with a tb1_ prefix, and the reader below reads fields by those
        ' aliases, so renaming one side requires renaming the other.
        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.G0E151 as tb1_G0E151"
        SQLtxt += ",tb1.G0E152 as tb1_G0E152"
        SQLtxt += ",tb1.G0E031 as tb1_G0E031"
        SQLtxt += ",tb1.G0E032 as tb1_G0E032"
        SQLtxt += ",tb1.G0E033 as tb1_G0E033"
        SQLtxt += ",tb1.G0E034 as tb1_G0E034"
        SQLtxt += ",tb1.G0E035 as tb1_G0E035"
        SQLtxt += ",tb1.G0E036 as tb1_G0E036"
        SQLtxt += ",tb1.G0E037 as tb1_G0E037"
        SQLtxt += ",tb1.G0E038 as tb1_G0E038"
        SQLtxt += ",tb1.G0E039 as tb1_G0E039"
        SQLtxt += ",tb1.G0E040 as tb1_G0E040"
        SQLtxt += ",tb1.G0E041 as tb1_G0E041"
        SQLtxt += ",tb1.G0E042 as tb1_G0E042"
        SQLtxt += ",tb1.G0E043 as tb1_G0E043"
        SQLtxt += ",tb1.G0E044 as tb1_G0E044"
        SQLtxt += ",tb1.G0E045 as tb1_G0E045"
        SQLtxt += " from GETUE0 as tb1 "

        ' An empty or Nothing insurer number (VB treats Nothing = "" as True) selects every
        ' insurer of the prefecture. Both branches keep only rows known to 保険者マスタ and whose 報告マスタ
        ' G_FPD is 1, and drop HCD 901–914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                    " and  " & " tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
                    "and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                    "and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                    " and   HCD=tb1.HCD)=1" & _
                    " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above plus an HCD match; the codes go through ToNumericLiteral, so a
            ' non-numeric code throws before the query runs, while quotes in the month strings are
            ' doubled.
            SQLtxt += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                    " and  " & " tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
                    "  and  " & " tb1.HCD=" & ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " & _
                    "and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                    "and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                    " and   HCD=tb1.HCD)=1" & _
                    " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Default result, overwritten with True only if the whole loop finishes.
        DGEOS03 = False

        Try
            ' The reader is disposed in Finally whether the loop completes or throws.
            s = db.ExecuteSql2(SQLtxt)

            If s.HasRows Then
                While s.Read()

                    ' Late-bound conversion to Date; a value that cannot convert throws and is
                    ' rewrapped by the Catch below.
                    Dim h_TUKI As Date = s("tb1_TUKI")
                    Dim h_NENDO As Date = s("tb1_NENDO")

                    ' The 保険者マスタ OLDHCD value for this row's TCD and HCD; "0" is treated the same
                    ' as no mapping.
                    Dim NEWHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & s("tb1_TCD") & " and " & "HCD=" & s("tb1_HCD"))
                    If NEWHCD = "0" Then
                        NEWHCD = ""
                    End If

                    ' hcd (mapped when available) feeds the record's insurer field and keys4,
                    ' while 保険者区分 and keys2 still use the row's own tb1_HCD.
                    Dim hcd As String = IIf(NEWHCD <> "", NEWHCD, s("tb1_HCD"))

                    ' DCNT is advanced before resizing, so this row lands at the new upper bound
                    ' of every array and earlier slots are preserved.
                    DCNT += 1
                    ReDim Preserve ary(0 To DCNT)
                    ReDim Preserve keys0(0 To DCNT)
                    ReDim Preserve keys1(0 To DCNT)
                    ReDim Preserve keys2(0 To DCNT)

                    ReDim Preserve keys3(0 To DCNT)
                    ReDim Preserve keys4(0 To DCNT)
                    ReDim Preserve keys5(0 To DCNT)

                    wrk = ""
                    ' Record layout starts: two characters from position 5 of the wareki form of
                    ' NENDO.
                    wrk += GetWareki(s("tb1_NENDO")).Substring(5, 2)       '２桁

                    ' Four characters of the wareki year-month of TUKI; the same slice is written
                    ' again later as the data year-month field.
                    wrk += GetWarekiYM(s("tb1_TUKI")).Substring(5, 4)       '４桁

                    '都道府県番号 
                    wrk += Integer.Parse(s("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    wrk += Integer.Parse(hcd).ToString("000").ToString
                    ' Two-character literal "E " followed by "03", matching the "03" stored in
                    ' keys5.
                    wrk += "E "
                    wrk += "03"

                    '1:一般、6:単価あり、3:単価なし
                    wrk += "1"


                    ' The run date is embedded, so re-running the same data on another day yields
                    ' a different line.
                    wrk += DateTime.Today.ToString("yyMMdd").ToString  'X(6)

                    'ﾃﾞｰﾀ年月
                    wrk += GetWarekiYM(s("tb1_TUKI")).Substring(5, 4)    'X(04)

                    '保険者区分
                    wrk &= IIf(s("tb1_HCD") >= "001" And s("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & s("tb1_TCD") & " and " & "HCD" & "=" & s("tb1_HCD")), " ")

                    ' yyyyMMdd strings are fixed width with the year first, so ordinal string
                    ' comparison matches date order; P_20000101 tests NENDO and P_20021001 tests
                    ' TUKI.
                    Dim P_20000101 As Boolean = h_NENDO.ToString("yyyyMMdd") >= "20000101"
                    Dim P_20021001 As Boolean = h_TUKI.ToString("yyyyMMdd").ToString() < "20021001"

                    ' G0E151 and G0E152 are filled only when both flags hold, else 13 spaces. IIf
                    ' evaluates all its arguments, so the column is parsed even when spaces are
                    ' chosen. Signed fields are a sign character plus 12 zero-padded digits: -1234
                    ' gives "-000000001234" and 500 gives "0000000000500".
                    wrk &= IIf(P_20000101 And P_20021001, IIf(s("tb1_G0E151") >= 0,
                               "0" & math.abs(decimal.Parse(s("tb1_G0E151"))).ToString("000000000000").ToString, _
                                "-" & math.abs(decimal.Parse(s("tb1_G0E151"))).ToString("000000000000").ToString), _
                                             "             ")  'X(13)

                    wrk &= IIf(P_20000101 And P_20021001, IIf(s("tb1_G0E152") >= 0,
                               "0" & math.abs(decimal.Parse(s("tb1_G0E152"))).ToString("000000000000").ToString,
                               "-" & math.abs(decimal.Parse(s("tb1_G0E152"))).ToString("000000000000").ToString),
                                             "             ")  'X(13)

                    'Ｘ(08):空白
                    wrk += "        "

                    ' G0E031 is zero-filled whenever NENDO is on or after 20000101, so it carries
                    ' a value only for earlier fiscal years.
                    wrk &= IIf(P_20000101, "0000000000000",
                                     IIf(s("tb1_G0E031") >= 0,
                                            "0" & math.abs(decimal.Parse(s("tb1_G0E031"))).ToString("000000000000").ToString,
                                            "-" & math.abs(decimal.Parse(s("tb1_G0E031"))).ToString("000000000000").ToString))  'X(13)
                    ' G0E032 through G0E039 carry values only when TUKI is before 20021001 and are
                    ' 13 zeros otherwise.
                    wrk &= IIf(Not P_20021001, "0000000000000",
                                                IIf(s("tb1_G0E032") >= 0,
                                                "0" & math.abs(decimal.Parse(s("tb1_G0E032"))).ToString("000000000000").ToString,
                                                "-" & math.abs(decimal.Parse(s("tb1_G0E032"))).ToString("000000000000").ToString))  'X(13)

                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E033") >= 0,
                                         "0" & math.abs(decimal.Parse(s("tb1_G0E033"))).ToString("000000000000").ToString,
                                         "-" & math.abs(decimal.Parse(s("tb1_G0E033"))).ToString("000000000000").ToString))  'X(13)
                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E034") >= 0,
                                         "0" & math.abs(decimal.Parse(s("tb1_G0E034"))).ToString("000000000000").ToString,
                                         "-" & math.abs(decimal.Parse(s("tb1_G0E034"))).ToString("000000000000").ToString))  'X(13)

                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E035") >= 0,
                                                "0" & math.abs(decimal.Parse(s("tb1_G0E035"))).ToString("000000000000").ToString,
                                                "-" & math.abs(decimal.Parse(s("tb1_G0E035"))).ToString("000000000000").ToString))  'X(13)
                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E036") >= 0,
                                            "0" & math.abs(decimal.Parse(s("tb1_G0E036"))).ToString("000000000000").ToString,
                                            "-" & math.abs(decimal.Parse(s("tb1_G0E036"))).ToString("000000000000").ToString))  'X(13)

                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E037") >= 0,
                                             "0" & math.abs(decimal.Parse(s("tb1_G0E037"))).ToString("000000000000").ToString,
                                             "-" & math.abs(decimal.Parse(s("tb1_G0E037"))).ToString("000000000000").ToString))  'X(13)
                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E038") >= 0,
                                                "0" & math.abs(decimal.Parse(s("tb1_G0E038"))).ToString("000000000000").ToString,
                                                "-" & math.abs(decimal.Parse(s("tb1_G0E038"))).ToString("000000000000").ToString))  'X(13)

                    wrk &= IIf(Not P_20021001, "0000000000000",
                                     IIf(s("tb1_G0E039") >= 0,
                                                     "0" & math.abs(decimal.Parse(s("tb1_G0E039"))).ToString("000000000000").ToString,
                                                     "-" & math.abs(decimal.Parse(s("tb1_G0E039"))).ToString("000000000000").ToString))  'X(13)
                    ' G0E040 through G0E045 are always written with the same sign-plus-12-digit
                    ' layout, whatever the dates.
                    wrk &= IIf(s("tb1_G0E040") >= 0,
                                            "0" & math.abs(decimal.Parse(s("tb1_G0E040"))).ToString("000000000000").ToString,
                                            "-" & math.abs(decimal.Parse(s("tb1_G0E040"))).ToString("000000000000").ToString)  'X(13)

                    wrk &= IIf(s("tb1_G0E041") >= 0,
                                             "0" & math.abs(decimal.Parse(s("tb1_G0E041"))).ToString("000000000000").ToString,
                                             "-" & math.abs(decimal.Parse(s("tb1_G0E041"))).ToString("000000000000").ToString)  'X(13)
                    wrk &= IIf(s("tb1_G0E042") >= 0,
                                            "0" & math.abs(decimal.Parse(s("tb1_G0E042"))).ToString("000000000000").ToString,
                                            "-" & math.abs(decimal.Parse(s("tb1_G0E042"))).ToString("000000000000").ToString)  'X(13)

                    wrk &= IIf(s("tb1_G0E043") >= 0,
                                             "0" & math.abs(decimal.Parse(s("tb1_G0E043"))).ToString("000000000000").ToString,
                                             "-" & math.abs(decimal.Parse(s("tb1_G0E043"))).ToString("000000000000").ToString)  'X(13)

                    wrk &= IIf(s("tb1_G0E044") >= 0,
                                            "0" & math.abs(decimal.Parse(s("tb1_G0E044"))).ToString("000000000000").ToString,
                                            "-" & math.abs(decimal.Parse(s("tb1_G0E044"))).ToString("000000000000").ToString)  'X(13)

                    wrk &= IIf(s("tb1_G0E045") >= 0,
                                     "0" & math.abs(decimal.Parse(s("tb1_G0E045"))).ToString("000000000000").ToString,
                                     "-" & math.abs(decimal.Parse(s("tb1_G0E045"))).ToString("000000000000").ToString)  'X(13)

                    'キー情報１：年月項目
                    If IsDBNull(h_TUKI) Then
                        keys1(DCNT) = h_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = h_TUKI.ToString("yyyy")
                    End If

                    'キー情報２：数値項目（埋め込み項目）
                    keys2(DCNT) = IIf((h_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or h_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") _
                                      And h_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> h_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4),
                    IIf(s("tb1_HCD") = 0, "1E1", IIf(s("tb1_HCD") = 999, "1E2", IIf(s("tb1_HCD") = 888, "1E3", "1E4"))),
                    IIf(s("tb1_HCD") = 0, "2E1", IIf(s("tb1_HCD") = 999, "2E2", IIf(s("tb1_HCD") = 888, "2E3", "2E4"))))
                    'キー情報３：都道府県コード
                    keys3(DCNT) = Integer.Parse(s("tb1_TCD")).ToString("00").ToString
                    'キー情報４：保険者コード
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    'キー情報５：文字情報（医科歯科コード）"03" 
                    keys5(DCNT) = "03"
                    'レポート情報
                    ary(DCNT) = wrk

                End While
            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original as InnerException. Rows already
            ' appended before the failure remain in the arrays and stay counted in DCNT.
            Throw New Exception("DGEOS03 " & ex.Message, ex)
        Finally
            ' s is still Nothing if ExecuteSql2 itself threw, hence the check.
            If s IsNot Nothing Then
                s.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped the Try.
        DGEOS03 = True

    End Function

    ''' <summary>
    ''' Canonicalises a numeric code string for direct insertion into SQL text.
    ''' </summary>
    Private Shared Function ToNumericLiteral(ByVal value As String) As String
        ' Long.Parse accepts surrounding whitespace and a leading sign in invariant culture. " 07"
        ' becomes "7", an empty or non-numeric string throws FormatException, and a value beyond
        ' Long's range throws OverflowException.
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
