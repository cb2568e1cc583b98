' Reads rows from table GETUF02 and turns each one into a fixed-width text record, appending it to
' arrays shared across the FPDCLASSg partial class. DGFOS16 builds a single SQL query filtered by
' a TUKI range, a TCD code and, when supplied, an HCD code. It runs the query through
' db.ExecuteSql2 and then composes one record string and a set of sort keys for every row
' returned. Codes spliced into the SQL without quotes must first pass DigitsOnly, while the two
' range strings are quoted with doubled apostrophes. Each row increments the shared counter DCNT
' and grows ary and keys0 through keys5 together, so entries from earlier calls on the same
' instance are kept.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matching row has been appended, including when no row matches. It
    ''' never returns False, because any failure is rethrown as an exception. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
    ''' selects every qualifying HCD under the given TCD instead of a single one.
    ''' </summary>
    Public Function DGFOS16(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RET As Boolean
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim mySQL As String = ""
        ' Reset at the start of each row, then grown by appending fields in a fixed order, so
        ' changing that order changes the record layout.
        Dim w_sakusei As String = ""   '作成データ
        '2018/02/21-------------------------------------------------------------------------------------------------↓
        mySQL = "select "            '○
        ' Each column is aliased with a tb1_ prefix, and the reader lookups below use those alias
        ' names, so an alias and its lookup must be renamed together.
        mySQL = mySQL & " tb1.NENDO as tb1_NENDO"          '年度
        mySQL = mySQL & ",tb1.TUKI as tb1_TUKI"            '対象月
        mySQL = mySQL & ",tb1.TCD as tb1_TCD"              '都道府県コード
        mySQL = mySQL & ",tb1.HCD as tb1_HCD"              '保険者コード
        mySQL = mySQL & ",tb1.G0F226 as tb1_G0F226"        'D226
        mySQL = mySQL & ",tb1.G0F227 as tb1_G0F227"        'D227
        mySQL = mySQL & ",tb1.G0F228 as tb1_G0F228"        'D228
        mySQL = mySQL & ",tb1.G0F229 as tb1_G0F229"        'D229
        mySQL = mySQL & ",tb1.G0F230 as tb1_G0F230"        'D230
        mySQL = mySQL & ",tb1.G0F231 as tb1_G0F231"        'D231
        mySQL = mySQL & ",tb1.G0F232 as tb1_G0F232"        'D232
        mySQL = mySQL & ",tb1.G0F233 as tb1_G0F233"        'D233
        mySQL = mySQL & ",tb1.G0F234 as tb1_G0F234"        'D234
        mySQL = mySQL & ",tb1.G0F235 as tb1_G0F235"        'D235
        mySQL = mySQL & ",tb1.G0F236 as tb1_G0F236"        'D236
        mySQL = mySQL & ",tb1.G0F237 as tb1_G0F237"        'D237
        mySQL = mySQL & ",tb1.G0F238 as tb1_G0F238"        'D238
        mySQL = mySQL & ",tb1.G0F239 as tb1_G0F239"        'D239
        mySQL = mySQL & ",tb1.G0F240 as tb1_G0F240"        'D240
        '2018/02/21-------------------------------------------------------------------------------------------------↑

        '-------------
        mySQL = mySQL & " from GETUF02 as tb1 "

        '2021/3/9------------------------------------------------------------↓
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both range bounds are compared as quoted strings, and any apostrophe in them is
            ' doubled so the value cannot end the literal early.
            mySQL = mySQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " '条件指定 2010/03/04
            ' Beyond the range and TCD filters, a row must have a matching 保険者マスタ entry and a
            ' 報告マスタ entry whose G_FPD equals 1. HCD values 901 through 914 are excluded. TCD is
            ' inserted unquoted, which is why it goes through DigitsOnly.
            mySQL = mySQL & "  and  " & _
                " tb1.TCD=" & DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) & _
            " and " & _
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
                "  (select G_FPD from 報告マスタ where " & _
                " TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1" & _
            " and " & _
                 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same range filter as the branch taken when no HCD is given.
            mySQL = mySQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " '条件指定 2010/03/04
            ' Identical to the other branch except for the added HCD equality. Both branches must
            ' be kept in step when the filters change.
            mySQL = mySQL & "  and  " & _
                " tb1.TCD=" & DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) & " " & _
                "  and " & _
                "  tb1.HCD=" & DigitsOnly(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()) & _
            " and " & _
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
                "  (select G_FPD from 報告マスタ where " & _
                " TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1" & _
            " and " & _
                 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        '2021/3/9------------------------------------------------------------↑

        RET = False
        Try
            ' Any exception from here to the end of the loop is caught below and rethrown with the
            ' method name as a prefix.
            myReader = db.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                Do Until Not myReader.Read
                    Dim tb1_TUKI As Date
                    Dim tb1_NENDO As Date
                    ' These assignments convert the column values to Date implicitly. A value that
                    ' cannot be converted throws, and the error surfaces through the catch block.
                    tb1_TUKI = myReader("tb1_TUKI")
                    tb1_NENDO = myReader("tb1_NENDO")

                    ' Looks up OLDHCD for this TCD and HCD pair; a result of "0" is treated as
                    ' empty.
                    Dim tb15_OLDHCD As String
                    'ADD START 2019/05/15
                    tb15_OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    'ADD END   2019/05/15
                    If tb15_OLDHCD = "0" Then tb15_OLDHCD = ""

                    Dim tb15_HOKENJACD As String        '2018/08/10

                    ' When OLDHCD is non-empty it replaces the row's HCD in both the record and
                    ' keys4. IIf evaluates both arms, so the reader column is always read here.
                    tb15_HOKENJACD = IIf(tb15_OLDHCD <> "", tb15_OLDHCD, myReader("tb1_HCD"))        '2018/08/10

                    ' DCNT is incremented before use, so each row is stored at the new value of
                    ' DCNT. All seven arrays are resized on every row to keep that index valid in
                    ' each of them.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w_sakusei = ""
                    ' Substring(5, 2) requires the string returned by GetWareki to be at least
                    ' seven characters long. Likewise, Substring(5, 4) on the next line requires
                    ' at least nine.
                    w_sakusei = w_sakusei & GetWareki(myReader("tb1_NENDO")).Substring(5, 2)
                    w_sakusei = w_sakusei & GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4)
                    ' Pads TCD to two digits, so 7 becomes "07". The next line pads the chosen HCD
                    ' to three digits, so "12" becomes "012". Both throw if the value is not an
                    ' integer.
                    w_sakusei = w_sakusei & Int32.Parse(myReader("tb1_TCD")).ToString("00").ToString()
                    w_sakusei = w_sakusei & Int32.Parse(tb15_HOKENJACD).ToString("000").ToString()
                    ' The literal "16" written here is the same value stored in keys5 below.
                    w_sakusei = w_sakusei & "F "
                    w_sakusei = w_sakusei & "16"
                    w_sakusei = w_sakusei & "1"
                    ' Uses the machine's current date when the record is built, not any date taken
                    ' from the row.
                    w_sakusei = w_sakusei & Date.Today.ToString("yyMMdd").ToString()
                    '2018/02/21-------------------------------------------------------------------------------------------------↓
                    w_sakusei = w_sakusei & IIf(tb1_TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Compares HCD as a string, which works here because three-digit codes sort
                    ' the same way as their numbers. Codes from "001" to "887" append DIV from
                    ' 保険者マスタ, and any other code appends one space.
                    w_sakusei = w_sakusei & IIf(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ")        '2018/02/21
                    '2018/02/21-------------------------------------------------------------------------------------------------↑
                    w_sakusei = w_sakusei & "             "
                    '2018/02/21-------------------------------------------------------------------------------------------------↓
                    w_sakusei = w_sakusei & "             "
                    '2018/02/21-------------------------------------------------------------------------------------------------↑
                    '2018/02/21-------------------------------------------------------------------------------------------------↓
                    w_sakusei = w_sakusei & "        "

                    ' Each of the fifteen amount fields takes 13 characters: a sign of "0" or "-",
                    ' followed by the absolute value padded to 12 digits. For example, -345
                    ' becomes "-000000000345" and 345 becomes "0000000000345". Adding 0 first
                    ' forces a numeric value before the sign test.
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F226") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F226") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F226") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F227") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F227") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F227") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F228") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F228") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F228") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F229") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F229") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F229") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F230") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F230") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F230") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F231") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F231") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F231") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F232") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F232") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F232") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F233") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F233") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F233") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F234") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F234") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F234") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F235") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F235") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F235") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F236") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F236") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F236") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F237") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F237") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F237") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F238") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F238") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F238") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F239") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F239") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F239") + 0)).ToString("000000000000").ToString)
                    w_sakusei = w_sakusei & IIf((myReader("tb1_G0F240") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0F240") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0F240") + 0)).ToString("000000000000").ToString)
                    '2018/02/21-------------------------------------------------------------------------------------------------↑
                    If IsDBNull(tb1_TUKI) = True Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of the row's TUKI value.
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")
                    End If
                    ' Here HCD is compared as a number, so "000" counts as 0. Zero maps to "2F1",
                    ' 999 to "2F2" and 888 to "2F3", while every other code falls through to
                    ' "2F4".
                    keys2(DCNT) = IIf(myReader("tb1_HCD") = 0, "2F1", IIf(myReader("tb1_HCD") = 999, "2F2", IIf(myReader("tb1_HCD") = 888, "2F3", "2F4")))
                    'ADD START 2019/05/15

                    keys3(DCNT) = Int32.Parse(myReader("tb1_TCD")).ToString("00").ToString()
                    ' Uses the same substituted code as the record, so keys4 always agrees with
                    ' the HCD digits written into ary.
                    keys4(DCNT) = Int32.Parse(tb15_HOKENJACD).ToString("000").ToString()
                    'ADD END   2019/05/15

                    keys5(DCNT) = "16"

                    ' The record is stored only after every field has been appended. If a row
                    ' fails partway, its slots have already been allocated and keys1 through keys4
                    ' may be partly filled.
                    ary(DCNT) = w_sakusei
                Loop
            End If

        Catch ex As Exception
            ' Keeps the original exception as InnerException so the caller can still inspect the
            ' underlying ODBC or parsing error.
            Throw New Exception("DGFOS16 " & ex.Message, ex)

        Finally
            ' Disposes the reader on both success and failure, and the null check covers the case
            ' where the query itself threw.
            If myReader IsNot Nothing Then myReader.Dispose()

        End Try

        RET = True
        Return RET

    End Function

    ''' <summary>
    ''' Returns its input unchanged, leading zeros included, after checking that the string is not
    ''' null or empty and holds only the characters 0 to 9. This check is what allows the code to be
    ''' placed into the SQL without quotes.
    ''' </summary>
    Private Shared Function DigitsOnly(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentException("DGFOS16 code is empty")
        End If
        For Each c As Char In value
            ' Compares character ranges rather than calling Char.IsDigit, so only ASCII digits
            ' pass; full-width or other Unicode digits are rejected.
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DGFOS16 code is not numeric: " & value)
            End If
        Next
        Return value
    End Function

End Class
End Namespace
