' Builds fixed-width text records from monthly GETUE0 rows for one prefecture code and a month
' range, optionally narrowed to a single insurer code. DGEOS04_A runs the query and turns each row
' into one record string, which goes into the shared array ary. The record's key parts go into
' keys1 to keys5 at the same index. The arrays grow through the shared counter DCNT, which is
' never reset here, so each call appends after whatever earlier calls stored. ToNumericCode checks
' the two codes that are placed unquoted into the SQL text.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Microsoft.AspNet.FriendlyUrls
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security
Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matching row has been appended, and rethrows any failure wrapped
    ''' with the method name. The month arguments are compared with BETWEEN as quoted strings, so
    ''' they must use the same format as the TUKI column.
    ''' </summary>
    Public Function DGEOS04_A(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                                                     , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is declared outside the Try so that the Finally block can dispose it even
        ' when the query or the loop fails.
        Dim shiharaidr As OdbcDataReader = Nothing

        Dim sSQL As String = ""
        Dim iFilename As String = ""

        Dim HCD1 As String
        ' NAME1 holds the row's NENDO and NAME2 its TUKI, converted to Date on assignment. A value
        ' that cannot be converted raises an error inside the Try.
        Dim NAME1 As Date
        Dim NAME2 As Date

        '------------------------------------

        sSQL = "select "
        ' The tb1_ aliases are the names the loop reads back from the reader, so any column
        ' renamed here must also be renamed there.
        sSQL = sSQL & " tb1.NENDO as tb1_NENDO"
        sSQL = sSQL & ",tb1.TUKI as tb1_TUKI"
        sSQL = sSQL & ",tb1.TCD as tb1_TCD"
        sSQL = sSQL & ",tb1.HCD as tb1_HCD"
        sSQL = sSQL & ",tb1.G0E153 as tb1_G0E153"
        sSQL = sSQL & ",tb1.G0E046 as tb1_G0E046"
        sSQL = sSQL & ",tb1.G0E047 as tb1_G0E047"
        sSQL = sSQL & ",tb1.G0E048 as tb1_G0E048"
        sSQL = sSQL & ",tb1.G0E049 as tb1_G0E049"
        sSQL = sSQL & ",tb1.G0E050 as tb1_G0E050"
        sSQL = sSQL & ",tb1.G0E051 as tb1_G0E051"
        sSQL = sSQL & ",tb1.G0E052 as tb1_G0E052"
        sSQL = sSQL & ",tb1.G0E054 as tb1_G0E054"
        sSQL = sSQL & ",tb1.G0E055 as tb1_G0E055"
        sSQL = sSQL & ",tb1.G0E056 as tb1_G0E056"
        sSQL = sSQL & ",tb1.G0E057 as tb1_G0E057"
        sSQL = sSQL & ",tb1.G0E058 as tb1_G0E058"
        sSQL = sSQL & ",tb1.G0E060 as tb1_G0E060"
        sSQL = sSQL & " from GETUE0 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture; otherwise only
        ' that insurer is selected.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row is kept only if its TCD/HCD pair exists in 保険者マスタ and its 報告マスタ G_FPD equals
            ' 1. That scalar subquery expects at most one 報告マスタ row per pair. The listed HCD
            ' values are also excluded. Single quotes in the months are doubled so they stay
            ' inside the string literals.
            sSQL = sSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & ToNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"''------------20220719
        Else
            ' Same filter as the other branch, plus an equality on HCD. Both codes pass through
            ' ToNumericCode, so only digits reach the SQL.
            sSQL = sSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & ToNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & ToNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "''------------20220719

        End If

        ' Stays False until the loop completes; because failures are rethrown, a normal return
        ' always yields True.
        DGEOS04_A = False

        Try
            shiharaidr = db.ExecuteSql2(sSQL)

            ' With no rows, the arrays and DCNT are left unchanged.
            If shiharaidr.HasRows = True Then
                Do Until shiharaidr.Read = False
                    NAME2 = shiharaidr("tb1_TUKI")
                    NAME1 = shiharaidr("tb1_NENDO")
                    ' A stored old insurer code of "0" counts as no old code.
                    HCD1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & shiharaidr("tb1_TCD") & " and " & "HCD=" & shiharaidr("tb1_HCD"))
                    If HCD1 = "0" Then
                        HCD1 = ""
                    End If
                    ' The old code takes precedence, so the record and keys4 carry OLDHCD when it
                    ' is present and the current HCD otherwise.
                    Dim HCD2 As String = IIf(HCD1 <> "", HCD1, shiharaidr("tb1_HCD"))

                    ''''---修正20221014''''

                    DCNT = DCNT + 1

                    ' ReDim Preserve keeps earlier entries and gives index DCNT to this row; ary
                    ' and all six key arrays stay the same length.
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT) '' 等 
                    ReDim Preserve keys1(DCNT) '' 年度
                    ReDim Preserve keys2(DCNT) ''保険者
                    ReDim Preserve keys3(DCNT) '' 県ｺｰﾄﾞ
                    ReDim Preserve keys4(DCNT) '' 保険者
                    ReDim Preserve keys5(DCNT) '' 提供データ種別

                    iFilename = ""
                    ' The record begins with two characters from the era form of NENDO and four
                    ' from the era form of TUKI, both taken from position 5.
                    iFilename = iFilename & GetWareki(shiharaidr("tb1_NENDO")).Substring(5, 2)
                    iFilename = iFilename & GetWarekiYM(shiharaidr("tb1_TUKI")).Substring(5, 4)
                    ' Codes are zero-padded to fixed widths: prefecture 7 becomes "07" and insurer
                    ' 5 becomes "005". A non-numeric code throws here.
                    iFilename = iFilename & Integer.Parse(shiharaidr("tb1_TCD")).ToString("00").ToString
                    iFilename = iFilename & Integer.Parse(HCD2).ToString("000").ToString
                    iFilename = iFilename & "E "
                    iFilename = iFilename & "04"
                    iFilename = iFilename & "1"
                    ' Today's date is part of the record, so the same data exported on different
                    ' days gives different strings.
                    iFilename = iFilename & DateTime.Today.ToString("yyMMdd").ToString

                    iFilename = iFilename & GetWarekiYM(shiharaidr("tb1_TUKI")).Substring(5, 4)
                    ' The DIV lookup applies only when HCD falls between "001" and "887" by string
                    ' comparison; otherwise a single space is used. IIf evaluates both branches,
                    ' so Refer is called for every row. Each numeric field that follows is 13
                    ' characters: a sign character, then 12 zero-padded digits. For example, 45
                    ' becomes "0000000000045" and -123 becomes "-000000000123". Most count fields
                    ' become 13 zeros when NENDO is on or after 20080101. The date tests compare
                    ' yyyyMMdd strings, which sort in date order.
                    iFilename = iFilename & IIf(shiharaidr("tb1_HCD") >= "001" And shiharaidr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & shiharaidr("tb1_TCD") & " and " & "HCD" & "=" & shiharaidr("tb1_HCD")), " ")

                    '----申請金額
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20000101" And NAME2.ToString("yyyyMMdd").ToString < "20021001", IIf(shiharaidr("tb1_G0E153") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E153"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E153"))).ToString("000000000000").ToString), "             ")
                    '----新総件数
                    iFilename = iFilename & "             "
                    '----新単価性
                    iFilename = iFilename & "        "
                    '----合計_件数合計

                    '----件数（点検）,
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E046") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E046"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E046"))).ToString("000000000000").ToString))
                    '----件数（総件数同意別），

                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E047") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E047"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E047"))).ToString("000000000000").ToString))
                    '----件数（単価性点検），
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E048") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E048"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E048"))).ToString("000000000000").ToString))
                    '----件数（単価性総件数同意別），
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E049") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E049"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E049"))).ToString("000000000000").ToString))
                    '----原審査査定減点報数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E050") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E050"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E050"))).ToString("000000000000").ToString))
                    '----原単価性減点件数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E051") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E051"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E051"))).ToString("000000000000").ToString))
                    '----軽減減点件数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E052") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E052"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E052"))).ToString("000000000000").ToString))
                    '----点検件数増減報数，
                    iFilename = iFilename & "0000000000000"
                    '----単価性査定減点報数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E054") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E054"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E054"))).ToString("000000000000").ToString))
                    '----単価性原件数増減報数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E055") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E055"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E055"))).ToString("000000000000").ToString))
                    '----単価性軽減減点件数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E056") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E056"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E056"))).ToString("000000000000").ToString))
                    '----単価性点検件数増減報数，
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E057") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E057"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E057"))).ToString("000000000000").ToString))
                    '----件数（単価性内容疑），
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E058") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E058"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E058"))).ToString("000000000000").ToString))
                    '----内容疑件数，
                    iFilename = iFilename & "0000000000000"
                    '----単価性点検請求勘定, 
                    iFilename = iFilename & If(NAME1.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(shiharaidr("tb1_G0E060") >= 0, "0" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E060"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(shiharaidr("tb1_G0E060"))).ToString("000000000000").ToString))
                    ' keys1 gets the year of the TUKI date, falling back to the NENDO year.
                    If IsDBNull(NAME2) = True Then
                        keys1(DCNT) = NAME1.ToString("yyyy")
                    Else
                        keys1(DCNT) = NAME2.ToString("yyyy")
                    End If
                    ' The prefix is "1E" when TUKI's month is 04 or 05 and its year differs from
                    ' NENDO's year; otherwise it is "2E". The digit depends on HCD: 0 gives 1, 999
                    ' gives 2, 888 gives 3, and anything else gives 4. For example, NENDO 2023,
                    ' TUKI April 2024 and HCD 999 give "1E2".
                    keys2(DCNT) = IIf(((NAME2.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or NAME2.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (NAME1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> NAME2.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(shiharaidr("tb1_HCD") = 0, "1E1", IIf(shiharaidr("tb1_HCD") = 999, "1E2", IIf(shiharaidr("tb1_HCD") = 888, "1E3", "1E4"))), IIf(shiharaidr("tb1_HCD") = 0, "2E1", IIf(shiharaidr("tb1_HCD") = 999, "2E2", IIf(shiharaidr("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' Uses the same padding as the record, so keys3 and keys4 match the code parts
                    ' of ary at the same index.
                    keys3(DCNT) = Integer.Parse(shiharaidr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD2).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ary(DCNT) = iFilename
                Loop
            End If

        Catch ex As Exception
            ' The inner exception is kept, so the original stack trace remains available to
            ' callers.
            Throw New Exception("DGEOS04_A " + ex.Message, ex)
        Finally
            If shiharaidr IsNot Nothing Then shiharaidr.Dispose()
        End Try

        DGEOS04_A = True

    End Function

    ''' <summary>
    ''' Trims the value and returns it only if it is non-empty and made up entirely of ASCII digits.
    ''' For example, " 13 " gives "13", while "1a" or an empty value throws ArgumentException.
    ''' </summary>
    Private Shared Function ToNumericCode(ByVal value As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("コードが数値ではありません: " & s)
        End If
        ' Checks each character against the range 0 to 9, which rejects signs, decimal points and
        ' full-width digits before the text is placed in SQL.
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("コードが数値ではありません: " & s)
            End If
        Next
        Return s
    End Function

End Class
End Namespace
