' Builds one fixed-width text record for each NENDO row in a year range and prefecture, optionally
' narrowed to one HCD, and appends it to the class-level arrays ary and keys1–keys5. The SQL is
' assembled by string concatenation and run through db.ExecuteSql2. Each row is read once in
' order: DCNT is incremented, every array is grown with ReDim Preserve, and the new record and its
' key strings are stored at index DCNT. DCNT and the arrays are not reset here, so repeated calls
' add records after those already stored. The function returns True once all rows are read; a
' failure while reading is rethrown with a "DNFOS16" prefix.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Math


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The years are compared as quoted strings in a BETWEEN, with single quotes doubled. The
    ''' prefecture and HCD arguments go through CLng, so non-numeric text throws
    ''' InvalidCastException before any query runs. An empty HCD selects every qualifying HCD in the
    ''' prefecture.
    ''' </summary>
    Public Function DNFOS16(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim s As String = ""

        ' Every column gets a tb1_ alias, and the reader looks values up by these aliases, so
        ' renaming one here means renaming it in the loop as well.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0F226 as tb1_N0F226"
        sql += ",tb1.N0F227 as tb1_N0F227"
        sql += ",tb1.N0F228 as tb1_N0F228"
        sql += ",tb1.N0F229 as tb1_N0F229"
        sql += ",tb1.N0F230 as tb1_N0F230"
        sql += ",tb1.N0F231 as tb1_N0F231"
        sql += ",tb1.N0F232 as tb1_N0F232"
        sql += ",tb1.N0F233 as tb1_N0F233"
        sql += ",tb1.N0F234 as tb1_N0F234"
        sql += ",tb1.N0F235 as tb1_N0F235"
        sql += ",tb1.N0F236 as tb1_N0F236"
        sql += ",tb1.N0F237 as tb1_N0F237"
        sql += ",tb1.N0F238 as tb1_N0F238"
        sql += ",tb1.N0F239 as tb1_N0F239"
        sql += ",tb1.N0F240 as tb1_N0F240"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENF02 as tb1 "

        ' Both branches keep only rows that have a matching 保険者マスタ row and a 報告マスタ N_FPD of 1, and
        ' they exclude HCD 901 through 914. If the scalar subquery on 報告マスタ finds no row, the
        ' comparison is NULL and the row is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This branch adds an exact HCD match and keeps the other filters unchanged.
            sql = sql & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Errors are rethrown rather than returned, so a caller sees either True or an exception.
        DNFOS16 = False
        Try
            dataReader = db.ExecuteSql2(sql, -1)
            If dataReader.HasRows Then
                While dataReader.Read
                    ' A null TUKI leaves zenseireki at the default Date, which the later "=
                    ' Nothing" test detects.
                    Dim zenseireki As Date = Nothing
                    If IsDBNull(dataReader("tb1_TUKI")) = False Then
                        zenseireki = CType(dataReader("tb1_TUKI"), Date)
                    End If
                    ' NENDO is cast directly, so a null NENDO throws and ends the whole call.
                    Dim nendo As Date = CType(dataReader("tb1_NENDO"), Date)

                    Dim newHokenCD As String = Refer("保険者マスタ", "OLDHCD", ("TCD=" & dataReader("tb1_TCD") & " and " & "HCD=" & dataReader("tb1_HCD")))
                    ' A lookup result of "0" is treated the same as no value.
                    If newHokenCD = "0" Then
                        newHokenCD = ""
                    End If
                    ' HokenCD is the OLDHCD value when one exists and the row's own HCD otherwise.
                    ' For example, an OLDHCD of "0" becomes "", so HCD is used. It feeds the
                    ' record and keys4, but not keys2.
                    Dim HokenCD As String = IIf(newHokenCD <> "", newHokenCD, dataReader("tb1_HCD"))
                    'レコードカウント
                    DCNT = DCNT + 1
                    ' DCNT is incremented first, so each array's upper bound equals the new index.
                    ' ReDim Preserve copies the existing entries on every row.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s = ""

                    ' Takes two characters starting at offset 5 of the GetWareki result; a shorter
                    ' result throws ArgumentOutOfRangeException.
                    s = s & GetWareki(dataReader.Item("tb1_NENDO")).Substring(5, 2)

                    s = s & "0000"

                    ' The prefecture code is zero-padded to two digits, so 3 becomes "03". A wider
                    ' value is not truncated and lengthens the record.
                    s = s & Integer.Parse(dataReader.Item("tb1_TCD")).ToString("00").ToString()

                    ' The HCD is padded to three digits, so 7 becomes "007".
                    s = s & Integer.Parse(HokenCD).ToString("000").ToString()

                    s = s & "F "
                    s = s & "16"
                    s = s & "2"
                    ' Today's date as six digits (two each for year, month and day), so the same
                    ' data produces different records on different days.
                    s = s & System.DateTime.Today.ToString("yyMMdd").ToString()
                    s = s & "0000"

                    ' HCD 0, 888 or 999 give "0", and any other HCD gives the 保険者マスタ DIV value.
                    ' IIf evaluates both branches, so the DIV lookup runs for every row even when
                    ' its result is discarded.
                    s = s & IIf((dataReader.Item("tb1_HCD") = 0 _
                        Or dataReader.Item("tb1_HCD") = 888 _
                        Or dataReader.Item("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & dataReader.Item("tb1_TCD") & " And " & "HCD" & "=" & dataReader.Item("tb1_HCD")) + 0).ToString("0").ToString())

                    ' Three blank runs add 34 spaces of filler before the amount fields.
                    s = s & "             "
                    s = s & "             "
                    s = s & "        "

                    ' Each amount field is 13 characters: "0" for zero or positive, "-" for
                    ' negative, then the absolute value padded to 12 digits. For example, 1234
                    ' becomes "0000000001234" and -56 becomes "-000000000056".
                    s = s & IIf(dataReader.Item("tb1_N0F226") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F226") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F226") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F227") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F227") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F227") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F228") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F228") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F228") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F229") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F229") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F229") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F230") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F230") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F230") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F231") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F231") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F231") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F232") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F232") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F232") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F233") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F233") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F233") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F234") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F234") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F234") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F235") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F235") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F235") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F236") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F236") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F236") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F237") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F237") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F237") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F238") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F238") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F238") + 0)).ToString("000000000000"))

                    s = s & IIf(dataReader.Item("tb1_N0F239") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F239") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F239") + 0)).ToString("000000000000"))

                    ' This is the fifteenth and last amount field, so a record ends with 195
                    ' amount characters.
                    s = s & IIf(dataReader.Item("tb1_N0F240") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F240") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dataReader.Item("tb1_N0F240") + 0)).ToString("000000000000"))


                    ' keys1 uses the year of TUKI when it was non-null, otherwise the year of
                    ' NENDO. Both are read from each row, so every record from this call
                    ' gets its own row's year key.
                    If zenseireki = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = zenseireki.ToString("yyyy")
                    End If
                    ' The key depends on the row's original HCD: 0 gives "161", 999 gives "162",
                    ' 888 gives "163", and anything else gives "261".
                    keys2(DCNT) = IIf(dataReader.Item("tb1_HCD") = 0, "161", IIf(dataReader.Item("tb1_HCD") = 999, "162", IIf(dataReader.Item("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(dataReader.Item("tb1_TCD")).ToString("00").ToString()
                    ' The same padded HokenCD that was written into the record, so keys4 matches
                    ' the record's HCD digits.
                    keys4(DCNT) = Integer.Parse(HokenCD).ToString("000").ToString()
                    ' The same literal "16" that was placed in the record body.
                    keys5(DCNT) = "16"
                    ' The record is stored last, after its keys, all at the same index DCNT.
                    ary(DCNT) = s
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception. Records added before the
            ' failure stay in the arrays and in DCNT.
            Throw New Exception("DNFOS16 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

        ' Reached only when no exception occurred, including when the query returned no rows.
        DNFOS16 = True
    End Function


End Class
End Namespace
