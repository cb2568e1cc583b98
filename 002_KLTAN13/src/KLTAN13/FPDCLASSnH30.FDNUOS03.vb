' Reads rows of columns U_31 to U_45 from 別表U年 for a range of NENDO values and turns each row into
' one fixed-width text record. Each record goes into the class's shared ary array, with matching
' key parts in keys1 to keys5 at the same index. The query keeps only HCD codes present in 保険者マスタ
' and excludes 901 to 914. It can also be narrowed to one HCD and one TCD. DCNT and the arrays are
' class state, so each call appends after whatever earlier calls stored rather than replacing it.
Imports KLTAN13.authNset
Imports Microsoft.Reporting.WebForms

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports KLTAN13.FPDCLASSnH30
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class FPDCLASSnH30



#Region "提供データ"

#End Region


    ''' <summary>
    ''' Returns True once every selected row has been appended; any failure is rethrown as an
    ''' exception, so the caller never sees a partial success flagged as False.
    ''' </summary>
    Public Function FDNUOS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""


        Dim wstr As String = ""


        ' Each column is aliased with a tb1_ prefix because the loop below reads the reader fields
        ' by those alias names.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.U_31 as tb1_U_31"
        sql = sql & ",tb1.U_32 as tb1_U_32"
        sql = sql & ",tb1.U_33 as tb1_U_33"
        sql = sql & ",tb1.U_34 as tb1_U_34"
        sql = sql & ",tb1.U_35 as tb1_U_35"
        sql = sql & ",tb1.U_36 as tb1_U_36"
        sql = sql & ",tb1.U_37 as tb1_U_37"
        sql = sql & ",tb1.U_38 as tb1_U_38"
        sql = sql & ",tb1.U_39 as tb1_U_39"
        sql = sql & ",tb1.U_40 as tb1_U_40"
        sql = sql & ",tb1.U_41 as tb1_U_41"
        sql = sql & ",tb1.U_42 as tb1_U_42"
        sql = sql & ",tb1.U_43 as tb1_U_43"
        sql = sql & ",tb1.U_44 as tb1_U_44"
        sql = sql & ",tb1.U_45 as tb1_U_45"
        sql = sql & " from 別表U年 as tb1 "


        ' Both branches double single quotes in the year bounds so each bound stays inside one SQL
        ' string literal.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            sql = sql & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " = " & "  tb1.HCD) and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The HCD filter keeps only digits and is inserted without quotes, e.g. "12-3" becomes
            ' tb1.HCD=123.
            sql = sql & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " = " & "  tb1.HCD)  " & " and  " & " tb1.HCD=" & Regex.Replace(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "[^0-9]", "") & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val turns the prefecture text into a number, e.g. "13" gives 13 and non-numeric text
            ' gives 0.
            sql = sql & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        ' Preset to False so the result is False unless the loop finishes and the end of the
        ' method is reached.
        FDNUOS03 = False
        Try
            ' The reader comes from the class's db object and is released in the Finally block.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then
                While dr.Read

                    Dim 年度 As Date = dr("tb1_NENDO")

                    ' DCNT is raised before resizing, so each array's new last slot, index DCNT,
                    ' belongs to this row. keys0 is grown in step but not filled here.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""
                    ' Takes the two characters at zero-based index 5 of the string GetWarekiYM
                    ' returns for this NENDO date.
                    wstr = wstr & GetWarekiYM(DateTime.Parse(dr("tb1_NENDO"))).Substring(5, 2)


                    wstr = wstr & "0000"
                    ' Codes are zero-padded to fixed widths, e.g. TCD 1 becomes "01" and HCD 5
                    ' becomes "005".
                    wstr = wstr & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    wstr = wstr & Integer.Parse(dr("tb1_HCD")).ToString("000")
                    wstr = wstr & "U "
                    wstr = wstr & "03"


                    wstr = wstr & "2"
                    ' Today's date is written as yyMMdd, so the same data produces different
                    ' records on different run days.
                    wstr = wstr & DateTime.Today.ToString("yyMMdd")
                    wstr = wstr & "0000"

                    ' The DIV field is looked up from 保険者マスタ only for HCD 001 to 887; other codes
                    ' get a single space.
                    wstr = wstr & If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' Three blank fields of 13, 13 and 8 spaces follow. Then U_31 to U_45 are each
                    ' written as 13 characters: a sign character, "0" for zero or positive and "-"
                    ' for negative, and the absolute value padded to 12 digits. For example, 1500
                    ' gives "0000000001500" and -42 gives "-000000000042".
                    wstr = wstr & "             "
                    wstr = wstr & "             "
                    wstr = wstr & "        "

                    'U_31
                    wstr = wstr & If(dr("tb1_U_31") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_31"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_31"))).ToString("000000000000"))

                    'U_32
                    wstr = wstr & If(dr("tb1_U_32") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_32"))).ToString("000000000000"))

                    'U_33
                    wstr = wstr & If(dr("tb1_U_33") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_33"))).ToString("000000000000"))

                    'U_34
                    wstr = wstr & If(dr("tb1_U_34") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_34"))).ToString("000000000000"))

                    'U_35
                    wstr = wstr & If(dr("tb1_U_35") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_35"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_35"))).ToString("000000000000"))

                    'U_36
                    wstr = wstr & If(dr("tb1_U_36") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_36"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_36"))).ToString("000000000000"))

                    'U_37
                    wstr = wstr & If(dr("tb1_U_37") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_37"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_37"))).ToString("000000000000"))

                    'U_38
                    wstr = wstr & If(dr("tb1_U_38") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_38"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_38"))).ToString("000000000000"))

                    'U_39
                    wstr = wstr & If(dr("tb1_U_39") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_39"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_39"))).ToString("000000000000"))

                    'U_40
                    wstr = wstr & If(dr("tb1_U_40") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_40"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_40"))).ToString("000000000000"))

                    'U_41
                    wstr = wstr & If(dr("tb1_U_41") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_41"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_41"))).ToString("000000000000"))

                    'U_42
                    wstr = wstr & If(dr("tb1_U_42") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_42"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_42"))).ToString("000000000000"))

                    'U_43
                    wstr = wstr & If(dr("tb1_U_43") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_43"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_43"))).ToString("000000000000"))

                    'U_44
                    wstr = wstr & If(dr("tb1_U_44") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_44"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_44"))).ToString("000000000000"))

                    'U_45
                    wstr = wstr & If(dr("tb1_U_45") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_U_45"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_U_45"))).ToString("000000000000"))


                    ' The key parts let callers sort or group records: four-digit year, the
                    ' constant "7U0", TCD, HCD and "03".
                    keys1(DCNT) = 年度.ToString("yyyy")

                    keys2(DCNT) = "7U0"

                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"

                    ' The record is stored at the same index as its keys so the two stay paired.
                    ary(DCNT) = wstr
                End While
            End If
        Catch ex As System.Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New System.Exception("FDNUOS03 " & ex.Message, ex)
        Finally

            ' The reader is disposed whether or not the query or the record building failed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when no exception was thrown, including the case where no rows matched.
        FDNUOS03 = True

    End Function


End Class
End Namespace
