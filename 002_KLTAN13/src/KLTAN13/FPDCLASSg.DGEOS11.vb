' Turns the monthly benefit totals in GETUE0 into fixed-width text records, one for each matching
' row, for a prefecture and optionally a single insurer. DGEOS11 builds the query and reads the
' rows. It formats each record with GetWareki, GetWarekiYM and Refer lookups. It then appends the
' record to ary, and its sort keys to keys1 through keys5, at the shared index DCNT.
' SqlNumberLiteral guards the numeric filters that are spliced into the SQL text. Any failure is
' rethrown with the method name prefixed.
Imports System.Data.Odbc
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Turns a number string into a bare SQL integer literal. "013" parses to 13 and is written as
    ''' "13", while text that is not a whole number in Long range becomes NULL, so TCD=NULL or
    ''' HCD=NULL matches no rows.
    ''' </summary>
    Private Shared Function SqlNumberLiteral(ByVal value As String) As String
        Dim number As Long
        If Long.TryParse(value, number) Then
            Return number.ToString()
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Appends one record per matching row to the shared arrays and returns True once all rows are
    ''' written; failures are rethrown rather than reported as False.
    ''' </summary>
    Function DGEOS11(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SqlCmd As String = ""

        Dim str As String = ""

        SqlCmd = "select "
        SqlCmd &= " tb1.NENDO as tb1_NENDO"
        SqlCmd &= ",tb1.TUKI as tb1_TUKI"
        SqlCmd &= ",tb1.TCD as tb1_TCD"
        SqlCmd &= ",tb1.HCD as tb1_HCD"
        SqlCmd &= ",tb1.G0E156 as tb1_G0E156"
        SqlCmd &= ",tb1.G0E160 as tb1_G0E160"
        SqlCmd &= ",tb1.G0E161 as tb1_G0E161"
        SqlCmd &= ",tb1.G0E162 as tb1_G0E162"
        SqlCmd &= ",tb1.G0E163 as tb1_G0E163"
        SqlCmd &= ",tb1.G0E164 as tb1_G0E164"
        SqlCmd &= ",tb1.G0E165 as tb1_G0E165"
        SqlCmd &= " from GETUE0 as tb1 "

        ' A blank insurer number selects every insurer of the prefecture, and otherwise HCD is
        ' pinned too. Both branches keep a row only if its insurer exists in 保険者マスタ for the same
        ' TCD, has G_FPD=1 in 報告マスタ, and is not 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlCmd &= " where "
            ' Single quotes are doubled so the month bounds stay inside their string literals;
            ' BETWEEN includes both ends.
            SqlCmd &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SqlCmd &= " and " _
            & "  tb1.TCD=" & SqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
            & " tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select G_FPD from 報告マスタ where " _
            & "  TCD=tb1.TCD " _
            & "  and " _
            & "  HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            SqlCmd &= " where "
            SqlCmd &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SqlCmd &= " and " _
            & "  tb1.TCD=" & SqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) _
            & " and " _
            & "  tb1.HCD=" & SqlNumberLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
            & " tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select G_FPD from 報告マスタ where " _
            & "  TCD=tb1.TCD " _
            & "  and " _
            & "  HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Stays False only while the Try runs; the final Return True replaces it whenever no
        ' exception escapes.
        DGEOS11 = False

        Try

            dr = db.ExecuteSql2(SqlCmd)

            If dr.HasRows = True Then

                ' DCNT and the arrays are not declared here, so each call appends after whatever
                ' earlier calls left in them.
                Do Until dr.Read() = False

                    Dim 急保備考テキスト項目１ As String

                    Dim date0 As Date = CType(dr.Item("tb1_TUKI"), Date)
                    Dim date22 As Date = CType(dr.Item("tb1_NENDO"), Date)

                    急保備考テキスト項目１ = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))

                    ' An OLDHCD of "0" counts as none, so the row's own HCD becomes the insurer
                    ' number in the record and in keys4.
                    If 急保備考テキスト項目１ = "0" Then
                        急保備考テキスト項目１ = ""
                    End If

                    Dim wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = IIf(急保備考テキスト項目１ <> "", 急保備考テキスト項目１, dr.Item("tb1_HCD"))

                    ' Incrementing first and then resizing to DCNT keeps ary and keys0 to keys5
                    ' the same length, with the new entry at the top index; keys0 is resized but
                    ' never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    str = ""

                    ' Two characters from position 5 of the GetWareki text for NENDO, then four
                    ' from the GetWarekiYM text for TUKI. Next come TCD padded to two digits (7
                    ' gives "07") and the insurer number padded to three ("12" gives "012");
                    ' Integer.Parse throws on non-numeric values.
                    str &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    str &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    str &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    str &= Integer.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString
                    str &= "E "
                    str &= "11" '1000（歯科以外）  　　1100 （歯科)
                    str &= "1"
                    ' Six-digit creation date taken from today's clock, so the same data yields
                    ' different records on different days.
                    str &= DateTime.Today.ToString("yyMMdd").ToString
                    str &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both branches, so Refer for DIV runs for every row, but its
                    ' value is used only for HCD from 001 to 887; otherwise one space is written.
                    str &= IIf(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ") '保険者区分

                    ' With the five zero blocks below, these spaces bring the record to 126
                    ' characters, assuming a one-character DIV.
                    str &= "             "
                    str &= "             "
                    str &= "        "

                    '給付計一般_給付費（診療費）
                    str &= "0000000000000"
                    '給付計一般_給付費（食事療養費）
                    str &= "0000000000000"
                    '給付計一般_給付費(生活療養費)
                    str &= "0000000000000"
                    '給付計一般_給付費(家族給付費)
                    str &= "0000000000000"
                    '給付計一般_給付費(保険外併用療養費等_入院時食事生活)
                    str &= "0000000000000"

                    '給付計一般_給付費（診療費）
                    str &= If(date0.ToString("yyyyMMdd").ToString >= "20021001", IIf(dr.Item("tb1_G0E156") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E156"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E156"))).ToString("000000000000").ToString), "0000000000000")
                    ' Each amount field is 13 characters: a sign character, then the absolute
                    ' value padded to 12 digits. So -1234 gives "-000000001234" and 1234 gives
                    ' "0000000001234". G0E156 above is encoded only from the TUKI cutoff on,
                    ' because fixed-width yyyyMMdd strings compare in date order.
                    str &= "0000000000000"
                    str &= "0000000000000"
                    ' For the next amounts except family benefit and refunds, zeros are written
                    ' when NENDO is on or after 2008-01-01. The value is parsed only for earlier
                    ' years, where a non-numeric amount fails the call.
                    str &= "0000000000000"
                    '給付計一般_給付費（食事療養費）
                    str &= If(date22.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(dr.Item("tb1_G0E160") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E160") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E160") + 0)).ToString("000000000000").ToString))
                    '給付計一般_給付費（生活療養費) 
                    str &= If(date22.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(dr.Item("tb1_G0E161") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E161") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E161") + 0)).ToString("000000000000").ToString))
                    '給付計一般_給付費(家族給付費) 
                    str &= IIf(dr.Item("tb1_G0E162") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E162") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E162") + 0)).ToString("000000000000").ToString)
                    '給付計一般_給付費(保険外併用療養費等_入院時食事生活)
                    str &= If(date22.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(dr.Item("tb1_G0E163") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E163") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E163") + 0)).ToString("000000000000").ToString))
                    '給付計一般_給付費(保険外併用療養費等_食事生活以外)
                    str &= If(date22.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(dr.Item("tb1_G0E164") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E164") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E164") + 0)).ToString("000000000000").ToString))
                    '給付計一般_返還金 
                    str &= IIf(dr.Item("tb1_G0E165") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E165") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E165") + 0)).ToString("000000000000").ToString)

                    If IsDBNull(date0) Then
                        keys1(DCNT) = date22.ToString("yyyy") '被保年度一般
                    Else
                        ' keys1 gets the four-digit calendar year of TUKI.
                        keys1(DCNT) = date0.ToString("yyyy") '被保年度一般
                    End If
                    ' keys2 starts with 1E when TUKI falls in April or May of a year other than
                    ' NENDO's, and with 2E otherwise. The digit is 1 for HCD 0, 2 for 999, 3 for
                    ' 888 and 4 for any other HCD, so an April row in a later year than NENDO with
                    ' HCD 888 gives "1E3".
                    keys2(DCNT) = IIf((date0.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or date0.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And date22.ToString("yyyyMMdd").ToString.Substring(0, 4) <> date0.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dr.Item("tb1_HCD") = 0, "1E1", IIf(dr.Item("tb1_HCD") = 999, "1E2", IIf(dr.Item("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dr.Item("tb1_HCD") = 0, "2E1", IIf(dr.Item("tb1_HCD") = 999, "2E2", IIf(dr.Item("tb1_HCD") = 888, "2E3", "2E4"))))   '診療年月一般
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers of the
                    ' record, and keys5 repeats its "11".
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString '都道府県番号一般
                    keys4(DCNT) = Integer.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString '保険者番号一般
                    keys5(DCNT) = "11"   '給付区分一般

                    ' With a one-character DIV and amounts below 10^12, the stored record is 256
                    ' characters. It shares its index with its keys.
                    ary(DCNT) = str

                Loop
            End If
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes the method name to the
            ' message.
            Throw New Exception("DGEOS11 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return True
    End Function

End Class

End Namespace
