' Builds fixed-width text records tagged "06" from GETUB0 rows for one prefecture code over a
' month range, optionally narrowed to one insurer code. DGBOS06 first checks its code parameters
' with ToNumericLiteral, then assembles and runs an ODBC query through db.ExecuteSql2. For each
' returned row it looks up extra insurer fields with Refer, builds one record line and a set of
' sort keys, and appends them to the class-level arrays ary and keys1 to keys5 at index DCNT. DCNT
' is advanced but never reset here, so records from repeated calls accumulate.
Imports System.Net.Mail
Imports System.Web
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are compared as strings in SQL. The prefecture code is required, and an
    ''' empty insurer code selects every insurer. The function only returns True: any failure,
    ''' including bad parameters, leaves as an exception.
    ''' </summary>
    Function DGBOS06(ByVal g開始年月 As String, ByVal g終了年月 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing   '自身定義のR/S
        Dim strsql As String = ""
        ' Holds the record being built for the current row and is cleared before each row.
        Dim strHIHOKENSYA As String = ""

        ' The aliases tb1_* are the names the row loop reads the columns by.
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.GYB6_1 as tb1_GYB6_1"
        strsql = strsql & ",tb1.GYB6_2 as tb1_GYB6_2"
        strsql = strsql & ",tb1.G0B077 as tb1_G0B077"
        strsql = strsql & ",tb1.G0B078 as tb1_G0B078"
        strsql = strsql & ",tb1.G0B079 as tb1_G0B079"
        strsql = strsql & ",tb1.G0B080 as tb1_G0B080"
        strsql = strsql & ",tb1.G0B081 as tb1_G0B081"
        strsql = strsql & ",tb1.G0B082 as tb1_G0B082"
        strsql = strsql & ",tb1.G0B083 as tb1_G0B083"
        strsql = strsql & ",tb1.G0B084 as tb1_G0B084"
        strsql = strsql & ",tb1.G0B085 as tb1_G0B085"
        strsql = strsql & ",tb1.G0B086 as tb1_G0B086"
        strsql = strsql & ",tb1.G0B087 as tb1_G0B087"
        strsql = strsql & ",tb1.G0B088 as tb1_G0B088"
        strsql = strsql & ",tb1.G0B089 as tb1_G0B089"
        strsql = strsql & ",tb1.G0B090 as tb1_G0B090"
        strsql = strsql & " from GETUB0 as tb1 "
        ' The codes are pasted into the WHERE clause without quotes, so they must be plain digit
        ' strings. A non-digit or blank value throws an ArgumentException before any query runs.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        ' Only a non-empty insurer code is checked. A value of spaces only is not "", so it is
        ' trimmed to empty and then rejected, and the all-insurer branch is never reached.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        End If
        ' Rows must exist in 保険者マスタ for the same TCD and HCD, and must have G_FPD = 1 in 報告マスタ.
        ' HCD 901 to 914 are excluded. Quotes in the month bounds are doubled to stay inside the
        ' string literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strsql = strsql & " where" & _
            " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
            "  and" & _
            "  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
            " and" & _
            "  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
            " tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and   " & "HCD=tb1.HCD)=1" & _
            " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, with an extra equality on tb1.HCD.
            strsql = strsql & " where" & _
            " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
            "  and" & _
            "  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
            "   and" & _
            "  " & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
            " and" & _
            "  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
            " tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and   " & "HCD=tb1.HCD)=1" & _
            " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Set before the work starts. The True at the end is reached only if no exception escapes.
        DGBOS06 = False

        Try

            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            '↓　テーブル読込　↓
            dr = db.ExecuteSql2(strsql)

            If dr.HasRows Then
                Do While dr.Read
                    ' Assigning to Date means a NULL TUKI or NENDO fails here and is reported
                    ' through the Catch.
                    Dim DM_TUKI As Date = dr("tb1_TUKI")
                    Dim DM_NENDO As Date = dr("tb1_NENDO")
                    ' Looks up the insurer's OLDHCD for this TCD and HCD. When present, it
                    ' replaces HCD in the record and in keys4.
                    Dim G0B006 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' A stored "0" counts as no old code, so HCD is used instead. For example,
                    ' OLDHCD "0" and HCD "12" give "012" below.
                    If G0B006 = "0" Then  '半角の0が入っている場合は空欄にする
                        G0B006 = ""
                    End If
                    Dim G0B006X As String = IIf(G0B006 <> "", G0B006, dr("tb1_HCD"))

                    ' Each row takes index DCNT+1. ReDim Preserve keeps every earlier entry, so
                    ' all arrays stay the same length as DCNT grows.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)               'データテーブルのファイル(2)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)               'キーデータテーブルの年度
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)               'キーデータテーブルの取引先
                    ReDim Preserve keys4(DCNT)               'キーデータテーブルの保険者
                    ReDim Preserve keys5(DCNT)               'キーデータテーブルの種別

                    '----------------------------------------------------------------------------
                    '----------------------------------------------------------------------------
                    '↓　データーテーブル作成　↓

                    strHIHOKENSYA = ""

                    ' Takes two characters from position 5 of the Japanese-era year of NENDO, then
                    ' four from the era year-month of TUKI.
                    strHIHOKENSYA = strHIHOKENSYA + GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    strHIHOKENSYA = strHIHOKENSYA + GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' TCD is padded to two digits and the insurer code to three. A non-numeric
                    ' OLDHCD makes Integer.Parse throw.
                    strHIHOKENSYA = strHIHOKENSYA + Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    strHIHOKENSYA = strHIHOKENSYA + Integer.Parse(G0B006X).ToString("000").ToString

                    ' Fixed literal fields: "B ", the "06" record type and "1".
                    strHIHOKENSYA = strHIHOKENSYA + "B "
                    strHIHOKENSYA = strHIHOKENSYA + "06"
                    strHIHOKENSYA = strHIHOKENSYA + "1"

                    ' Today's date is written into every record, so the same data yields different
                    ' lines on different days.
                    strHIHOKENSYA = strHIHOKENSYA + Date.Today().ToString("yyMMdd").ToString
                    strHIHOKENSYA = strHIHOKENSYA + GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' HCD is compared as a string, so "001" to "887" get the insurer's DIV and
                    ' anything else gets one space. IIf evaluates both branches, so Refer runs for
                    ' every row.
                    strHIHOKENSYA = strHIHOKENSYA & IIf((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' Each amount is a sign character, "0" or "-", plus a 12-digit absolute value.
                    ' For example, -1234 becomes "-000000001234" and 56 becomes "0000000000056".
                    ' The format has no decimal places, and a value of 13 or more digits widens
                    ' the field.
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_GYB6_1") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_GYB6_1")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_GYB6_1")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_GYB6_2") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_GYB6_2")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_GYB6_2")))).ToString("000000000000").ToString)
                    ' An eight-space blank field, then a 13-character all-zero amount field, keep
                    ' the fixed-width layout before the G0B077 to G0B090 amounts.
                    strHIHOKENSYA = strHIHOKENSYA + "        "
                    strHIHOKENSYA = strHIHOKENSYA + "0000000000000"
                    ' G0B077 through G0B090 follow in column order, each using the same
                    ' 13-character signed layout.
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B077") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B077")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B077")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B078") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B078")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B078")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B079") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B079")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B079")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B080") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B080")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B080")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B081") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B081")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B081")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B082") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B082")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B082")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B083") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B083")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B083")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B084") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B084")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B084")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B085") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B085")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B085")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B086") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B086")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B086")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B087") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B087")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B087")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B088") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B088")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B088")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B089") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B089")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B089")))).ToString("000000000000").ToString)
                    strHIHOKENSYA = strHIHOKENSYA & IIf(dr("tb1_G0B090") >= 0, "0" + (Math.Abs(Decimal.Parse(dr("tb1_G0B090")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(dr("tb1_G0B090")))).ToString("000000000000").ToString)

                    ' The year key comes from the TUKI date as four digits.
                    keys1(DCNT) = If(IsDBNull(DM_TUKI), DM_NENDO.ToString("yyyy"), DM_TUKI.ToString("yyyy"))
                    ' The key starts with "1B" when TUKI is in April or May and its year differs
                    ' from NENDO's, and with "2B" otherwise. The last digit is 1 for HCD 0, 2 for
                    ' 999, 3 for 888, and 4 for others. For example, NENDO 2023 with TUKI 2024-04
                    ' and HCD 999 gives "1B2", while TUKI 2024-06 gives "2B2".
                    keys2(DCNT) = IIf((DM_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or DM_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And DM_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> DM_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))), IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(G0B006X).ToString("000").ToString
                    keys5(DCNT) = "06"

                    ary(DCNT) = strHIHOKENSYA

                Loop
            End If
            '↑　データーテーブル作成　↑
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException.
            Throw New Exception("DGBOS06 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when a row fails
            ' partway through.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Rows already appended before a failure stay in the arrays, because a failure does not
        ' undo them.
        DGBOS06 = True

    End Function

    ''' <summary>
    ''' Trims the value and treats Nothing as empty. It then requires at least one character, with
    ''' every character an ASCII digit.
    ''' </summary>
    Private Shared Function ToNumericLiteral(ByVal value As String, ByVal paramName As String) As String
        Dim v As String = If(value, "").Trim()
        If v.Length = 0 Then
            Throw New ArgumentException("数値を指定してください。", paramName)
        End If
        ' Checks characters one by one instead of using a numeric parse, so signs, decimal points,
        ' spaces and full-width digits are all rejected.
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値を指定してください。", paramName)
            End If
        Next
        ' Returns the trimmed text unchanged, so leading zeros are kept.
        Return v
    End Function

End Class
End Namespace
