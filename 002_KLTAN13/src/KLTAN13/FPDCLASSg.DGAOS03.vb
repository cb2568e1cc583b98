' Builds fixed-width records from GETUA0 monthly rows for one prefecture code and a month range,
' optionally narrowed to one insurer code, and appends them to the class-level arrays ary and
' keys1 to keys5. Rows are kept only when the insurer exists in 保険者マスタ, its G_FPD flag in 報告マスタ is
' 1, and its code is not 901 to 914. Each record is assembled in LINE from era-formatted dates,
' padded codes, constants, blank and zero fillers, and thirteen signed 13-character amounts. DCNT
' is the shared counter that keeps each record and its sort keys at the same index. ToSqlDigits
' checks that a code is all digits before it is placed in the SQL text.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc


Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matching row has been appended, including when no rows match; any
    ''' failure is rethrown with the method name in front and the original exception kept as the
    ''' inner exception.
    ''' </summary>
    Public Function DGAOS03(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim cmd As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim LINE As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0A033 as tb1_G0A033"
        SQL = SQL & ",tb1.G0A034 as tb1_G0A034"
        SQL = SQL & ",tb1.G0A035 as tb1_G0A035"
        SQL = SQL & ",tb1.G0A036 as tb1_G0A036"
        SQL = SQL & ",tb1.G0A037 as tb1_G0A037"
        SQL = SQL & ",tb1.G0A038 as tb1_G0A038"
        SQL = SQL & ",tb1.G0A039 as tb1_G0A039"
        SQL = SQL & ",tb1.G0A040 as tb1_G0A040"
        SQL = SQL & ",tb1.G0A041 as tb1_G0A041"
        SQL = SQL & ",tb1.G0A042 as tb1_G0A042"
        SQL = SQL & ",tb1.G0A043 as tb1_G0A043"
        SQL = SQL & ",tb1.G0A044 as tb1_G0A044"
        SQL = SQL & ",tb1.G0A045 as tb1_G0A045"
        SQL = SQL & " from GETUA0 as tb1 "

        ' With an empty insurer number, no HCD filter is added, so every qualifying insurer of the
        ' prefecture is read.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds go in as quoted literals with single quotes doubled, while the
            ' prefecture and insurer codes pass through ToSqlDigits and are placed unquoted.
            SQL = SQL & " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                        & "  and " _
                        & "  tb1.TCD=" & ToSqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                        & " and   HCD=tb1.HCD)=1 " _
                        & "and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                        & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                        & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                        & " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                        & "  and " _
                        & "  tb1.TCD=" & ToSqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) & " " _
                        & "  and " _
                        & "  tb1.HCD=" & ToSqlDigits(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()) _
                         & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                        & " and   HCD=tb1.HCD)=1 " _
                        & "and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                        & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                        & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                        & " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGAOS03 = False

        Try
            cmd = db.ExecuteSql2(SQL)

            If cmd.HasRows Then
                Do Until cmd.Read = False

                    ' Both date columns must convert to DateTime, or the conversion throws and the
                    ' wrapped exception propagates.
                    Dim gTUKI As DateTime = cmd("tb1_TUKI")
                    Dim gNENDO As DateTime = cmd("tb1_NENDO")

                    '旧保険者番号
                    Dim g旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & cmd("tb1_TCD") & " and " & "HCD=" & cmd("tb1_HCD"))

                    ' An old insurer number of "0" counts as none, so the current HCD is used in
                    ' the record and in keys4.
                    If g旧保険者番号 = "0" Then
                        g旧保険者番号 = ""
                    End If

                    Dim weHCD As String
                    ' IIf evaluates both branches, so cmd("tb1_HCD") is read even when the old
                    ' number is chosen.
                    weHCD = IIf(g旧保険者番号 <> "", g旧保険者番号, cmd("tb1_HCD"))

                    ' The counter is raised first so that index DCNT is the newly added slot, and
                    ' all arrays grow together to keep the same index for a record and its keys.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    LINE = ""

                    ' Takes two characters from index 5 of the era-formatted fiscal year, then
                    ' four from index 5 of the era-formatted month.
                    LINE += GetWareki(cmd("tb1_NENDO")).Substring(5, 2)
                    LINE += GetWarekiYM(cmd("tb1_TUKI")).Substring(5, 4)
                    ' Codes are padded to fixed width, e.g. prefecture 7 becomes "07" and insurer
                    ' 12 becomes "012"; a non-numeric old insurer number makes Integer.Parse
                    ' throw.
                    LINE += Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    LINE += Integer.Parse(weHCD).ToString("000").ToString
                    LINE += "A "
                    LINE += "03"
                    LINE += "1"                            'FPD作成方法()

                    ' Today's date as six digits: two-digit year, month and day.
                    LINE += Date.Today.ToString("yyMMdd").ToString
                    LINE += GetWarekiYM(cmd("tb1_TUKI")).Substring(5, 4)

                    ' Insurers from 001 to 887 get their DIV value from 保険者マスタ, all others a
                    ' single space; IIf still calls Refer in both cases.
                    LINE &= IIf(cmd("tb1_HCD") >= "001" And cmd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & cmd("tb1_TCD") & " and " & "HCD" & "=" & cmd("tb1_HCD")), " ")

                    ' Blank padding of 34 characters in total across these three lines.
                    LINE += "             "
                    LINE += "             "
                    LINE += "        "

                    'したからを月へ
                    LINE += "0000000000000"
                    LINE += "0000000000000"

                    ' The yyyyMMdd strings have a fixed width, so the string comparison follows
                    ' date order; a month of 20020901 is below 20021001 and keeps its real amount,
                    ' while later months get 13 zeros in these three fields.
                    LINE += If(gTUKI.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(cmd("tb1_G0A033") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A033"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A033"))).ToString("000000000000").ToString))
                    LINE += If(gTUKI.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(cmd("tb1_G0A034") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A034"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A034"))).ToString("000000000000").ToString))
                    LINE += If(gTUKI.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(cmd("tb1_G0A035") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A035"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A035"))).ToString("000000000000").ToString))

                    ' Each amount takes 13 characters: a sign character ("0" when zero or
                    ' positive, "-" when negative) and then the absolute value padded to 12
                    ' digits, e.g. 5000 gives "0000000005000" and -1234 gives "-000000001234".
                    LINE += IIf(cmd("tb1_G0A036") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A036"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A036"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A037") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A037"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A037"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A038") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A038"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A038"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A039") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A039"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A039"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A040") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A040"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A040"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A041") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A041"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A041"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A042") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A042"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A042"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A043") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A043"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A043"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A044") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A044"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A044"))).ToString("000000000000").ToString)
                    LINE += IIf(cmd("tb1_G0A045") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0A045"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0A045"))).ToString("000000000000").ToString)

                    ' keys1 holds the four-digit year of the month column, or of the fiscal year
                    ' column on the other branch.
                    If IsDBNull(gTUKI) Then
                        keys1(DCNT) = gNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = gTUKI.ToString("yyyy")
                    End If
                    ' Groups insurers for sorting: code 0 gives "2A1", 999 gives "2A2", 888 gives
                    ' "2A3", and every other code gives "2A4".
                    keys2(DCNT) = IIf(cmd("tb1_HCD") = 0, "2A1", IIf(cmd("tb1_HCD") = 999, "2A2", IIf(cmd("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(weHCD).ToString("000").ToString
                    ' Matches the "03" placed in the record body.
                    keys5(DCNT) = "03"

                    ' Storing the record last means a row that throws part-way leaves its slots
                    ' allocated but without a record.
                    ary(DCNT) = LINE

                Loop
            End If

        Catch ex As Exception
            Throw New Exception("DGAOS03" & " " & ex.Message, ex)
        Finally
            ' The reader is released on success and on failure alike, since the exception is
            ' rethrown from Catch.
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try
        DGAOS03 = True
    End Function

    ''' <summary>
    ''' Trims the value and returns it, e.g. " 13 " gives "13"; an empty string or any character
    ''' outside ASCII 0 to 9, such as "1a", raises ArgumentException with the untrimmed value in the
    ''' message.
    ''' </summary>
    Private Shared Function ToSqlDigits(ByVal value As String) As String
        Dim s As String = value.Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("コードが数字ではありません: " & value)
        End If
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("コードが数字ではありません: " & value)
            End If
        Next
        Return s
    End Function
End Class
End Namespace
