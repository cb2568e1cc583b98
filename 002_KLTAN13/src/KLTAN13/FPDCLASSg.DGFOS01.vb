' Builds fixed-width report records from the monthly GETUF0 table for a prefecture code, a month
' range and an optional insurer code, and appends each record and its keys to arrays shared across
' the class. DGFOS01 composes one SQL query and reads it row by row. For each row it grows ary and
' keys0–keys5 to the incremented DCNT and fills that slot, so successive calls keep adding rows
' after earlier ones. DGFOS01DigitCode screens the codes that are spliced into the query without
' quotes. Failures inside the read loop are rethrown with a DGFOS01 prefix after the reader is
' disposed.
Imports System.Data.Odbc
Imports System.Math
Imports System.Web
Imports Microsoft.Reporting.WebForms



Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html

Imports System.Web.UI.Page
Imports System.io.StringWriter
Imports System.IO.MemoryStream

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' When the call returns, the result is True and all matching rows have been appended, because
    ''' errors leave as exceptions rather than as False. An empty insurer code widens the query to
    ''' every insurer of the prefecture.
    ''' </summary>
    Function DGFOS01(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim str As String = ""


        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.G0F001 as tb1_G0F001"
        sql &= ",tb1.G0F002 as tb1_G0F002"
        sql &= ",tb1.G0F003 as tb1_G0F003"
        sql &= ",tb1.G0F004 as tb1_G0F004"
        sql &= ",tb1.G0F005 as tb1_G0F005"
        sql &= ",tb1.G0F006 as tb1_G0F006"
        sql &= ",tb1.G0F007 as tb1_G0F007"
        sql &= ",tb1.G0F008 as tb1_G0F008"
        sql &= ",tb1.G0F009 as tb1_G0F009"
        sql &= ",tb1.G0F010 as tb1_G0F010"
        sql &= ",tb1.G0F011 as tb1_G0F011"
        sql &= ",tb1.G0F012 as tb1_G0F012"
        sql &= ",tb1.G0F013 as tb1_G0F013"
        sql &= ",tb1.G0F014 as tb1_G0F014"
        sql &= ",tb1.G0F015 as tb1_G0F015"
        sql &= " from GETUF0 as tb1 "
        ' Both branches apply the same filters: the TUKI range with single quotes doubled, a
        ' matching 保険者マスタ row, G_FPD equal to 1 in 報告マスタ, and HCD 901 through 914 excluded. The
        ' only difference is the extra HCD equality.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                    & "   and   tb1.TCD=" & DGFOS01DigitCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                    & "   and   tb1.TCD=" & DGFOS01DigitCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & "   and   tb1.HCD=" & DGFOS01DigitCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        DGFOS01 = False
        Try
            ' If HasRows is false the loop is skipped, and the call still returns True with
            ' nothing appended.
            dr = db.ExecuteSql2(sql)
            If dr.HasRows = True Then
                Do Until dr.Read = False
                    Dim working_month As Date
                    Dim working_year As Date
                    Dim W保険者 As String
                    Dim W保険者番号 As String


                    working_month = dr!tb1_TUKI
                    working_year = dr!tb1_NENDO

                    ' OLDHCD from the insurer master replaces the row's HCD in the record and in
                    ' keys4 when present. A result of "0" counts as absent, so HCD 012 with OLDHCD
                    ' 0 stays 012.
                    W保険者 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr!tb1_TCD & " and " & "HCD=" & dr!tb1_HCD)
                    If W保険者 = "0" Then
                        W保険者 = ""
                    End If

                    W保険者番号 = IIf(W保険者 <> "", W保険者, dr!tb1_HCD)

                    ' DCNT is advanced before resizing so the new row lands at index DCNT. ReDim
                    ' Preserve keeps the earlier rows and copies each array once per row.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ' The record is concatenated piece by piece in column order, so changing the
                    ' width of any piece shifts every later column.
                    str = ""
                    str &= GetWareki(dr!tb1_NENDO).Substring(5, 2)   '  1
                    str &= GetWarekiYM(dr!tb1_TUKI).Substring(5, 4)   '  2  3

                    ' Codes are normalized through Integer.Parse, so TCD 1 becomes "01" and
                    ' insurer number 7 becomes "007". A non-numeric OLDHCD throws here and is
                    ' rewrapped in the Catch.
                    str &= Integer.Parse(dr!tb1_TCD).ToString("00").ToString   '  4-5
                    str &= Integer.Parse(W保険者番号).ToString("000").ToString   '  6-8


                    str &= "F "   '  9-10
                    str &= "01"   '  11-12
                    str &= "1"   '  13
                    ' After the yyMMdd stamp of today, the next piece passes TUKI through HIdukeWA
                    ' with -3 and "M" when TUKI is on or after 20020601, otherwise with -2. The
                    ' yyyyMMdd strings compare in date order, so 20020531 takes the -2 branch.
                    str &= CDate(Today()).ToString("yyMMdd").ToString    ' 14-19

                    ' 2020/06 追加ここから
                    '2002/6/1以降
                    str &= IIf(working_month.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr!tb1_TUKI, -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr!tb1_TUKI, -2, "M")).Substring(5, 4))
                    ' 2020/06 追加ここまで

                    '20-23
                    str &= IIf(dr!tb1_HCD >= "001" And dr!tb1_HCD <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr!tb1_TCD & " and " & "HCD" & "=" & dr!tb1_HCD), " ")

                    '24-28
                    str &= "             "

                    '29-34

                    str &= "             "

                    ' The piece before the blanks inserts the insurer master DIV only when HCD
                    ' lies between "001" and "887" as a string comparison, and a single space
                    ' otherwise.
                    str &= "        "

                    '41-52

                    str &= IIf((dr!tb1_G0F001 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F001)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F001)).ToString("000000000000").ToString)
                    ' Each of the fifteen amounts G0F001–G0F015 is one sign character, "0" for
                    ' zero or positive and "-" for negative, followed by the absolute value padded
                    ' to 12 digits, giving 13 characters per field. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056".
                    str &= IIf((dr!tb1_G0F002 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F002)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F002)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F003 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F003)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F003)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F004 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F004)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F004)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F005 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F005)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F005)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F006 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F006)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F006)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F007 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F007)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F007)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F008 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F008)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F008)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F009 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F009)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F009)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F010 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F010)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F010)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F011 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F011)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F011)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F012 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F012)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F012)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F013 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F013)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F013)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F014 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F014)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F014)).ToString("000000000000").ToString)
                    str &= IIf((dr!tb1_G0F015 >= 0), "0" & Abs(Decimal.Parse(dr!tb1_G0F015)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr!tb1_G0F015)).ToString("000000000000").ToString)

                    ' keys1 takes the four-digit year of the row's TUKI date, with the NENDO date
                    ' in the other branch.
                    If IsDBNull(working_month) = True Then
                        keys1(DCNT) = working_year.ToString("yyyy")
                    Else
                        keys1(DCNT) = working_month.ToString("yyyy")
                    End If
                    ' HCD is compared numerically, so "000" maps to 2F1, 999 to 2F2, 888 to 2F3,
                    ' and every other code to 2F4.
                    keys2(DCNT) = IIf(dr!tb1_HCD = 0, "2F1", IIf(dr!tb1_HCD = 999, "2F2", IIf(dr!tb1_HCD = 888, "2F3", "2F4")))   'keys(2)は '2F1'-'2F4'固定の様子
                    keys3(DCNT) = Integer.Parse(dr!tb1_TCD).ToString("00").ToString   'keys(3)
                    keys4(DCNT) = Integer.Parse(W保険者番号).ToString("000").ToString   'keys(4)は文字列として3桁
                    keys5(DCNT) = "01"
                    ' The record is stored at the same index as its keys, so ary and keys1–keys5
                    ' stay aligned index by index.
                    ary(DCNT) = str
                Loop
            End If

            Exit Try

        Catch ex As Exception
            ' The caught exception is kept as InnerException. Finally disposes the reader whether
            ' the loop finished or threw.
            Throw New Exception("DGFOS01 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try


        DGFOS01 = True
        Exit Function

    End Function

    ''' <summary>
    ''' Accepts only non-empty strings of the digits 0–9 and returns them unchanged, leading zeros
    ''' included, so "012" stays "012". Anything else, such as "-1" or " 12", raises
    ''' ArgumentException, which reaches DGFOS01's caller unwrapped because the query is built
    ''' before the Try.
    ''' </summary>
    Private Shared Function DGFOS01DigitCode(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentException("DGFOS01 code is empty")
        End If
        For Each c As Char In value
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DGFOS01 code must be numeric")
            End If
        Next
        Return value
    End Function

End Class

End Namespace
