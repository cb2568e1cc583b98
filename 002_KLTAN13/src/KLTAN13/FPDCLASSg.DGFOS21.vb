' Reads monthly rows of GETUF03 for one prefecture code and a month range, optionally narrowed to
' one insurer, and turns each row into a fixed-width text record plus sort keys. The query keeps
' only insurers found in 保険者マスタ, flagged G_FPD=1 in 報告マスタ and outside codes 901–914. Each record
' is appended to the class-level ary array at index DCNT, with parallel keys1–keys5 entries at the
' same index, so DCNT and all these arrays must stay in step across calls. Numeric filter values
' pass through DGFOS21ToSqlNumber before being spliced into the SQL text.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "ファイル出力レコード作成"
    ''' <summary>
    ''' Runs the query through the class's db object and appends one record per row. The prefecture
    ''' number must be integer text, while an empty insurer number selects every qualifying insurer.
    ''' </summary>
    Public Function DGFOS21(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim rec As String = ""

        ' Every column gets a tb1_ alias, and the reader loop fetches each value by that alias.
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.G0F301 as tb1_G0F301"
        SQL &= ",tb1.G0F302 as tb1_G0F302"
        SQL &= ",tb1.G0F303 as tb1_G0F303"
        SQL &= ",tb1.G0F304 as tb1_G0F304"
        SQL &= ",tb1.G0F305 as tb1_G0F305"
        SQL &= ",tb1.G0F306 as tb1_G0F306"
        SQL &= ",tb1.G0F307 as tb1_G0F307"
        SQL &= ",tb1.G0F308 as tb1_G0F308"
        SQL &= ",tb1.G0F309 as tb1_G0F309"
        SQL &= ",tb1.G0F310 as tb1_G0F310"
        SQL &= ",tb1.G0F311 as tb1_G0F311"
        SQL &= ",tb1.G0F312 as tb1_G0F312"
        SQL &= ",tb1.G0F313 as tb1_G0F313"
        SQL &= ",tb1.G0F314 as tb1_G0F314"
        SQL &= ",tb1.G0F315 as tb1_G0F315"
        SQL &= " from GETUF03 as tb1 "

        ' An empty insurer number leaves HCD unfiltered; the second branch adds an exact HCD
        ' match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds have single quotes doubled and are compared by BETWEEN, so both
            ' ends are inclusive. The prefecture number goes through DGFOS21ToSqlNumber, which
            ' throws on non-integer text before any query runs.
            SQL &= " where " &
                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                " and   tb1.TCD=" & DGFOS21ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
                "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where " &
                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                " and   tb1.TCD=" & DGFOS21ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " &
                " and   tb1.HCD=" & DGFOS21ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " &
                "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Only an exception can stop the method from reaching the Return True at the end, so
        ' callers see either True or a thrown error.
        DGFOS21 = False
        Try
            dr = db.ExecuteSql2(SQL)
            ' With no matching rows nothing is appended and DCNT is unchanged.
            If dr.HasRows = True Then
                Do Until dr.Read = False

                    Dim d開始年月 As Date = dr("tb1_TUKI")
                    Dim d年度 As Date = dr("tb1_NENDO")
                    Dim gｵﾙﾄHCD As String

                    ' A stored OLDHCD of "0" means no old code, so it becomes empty and the
                    ' current HCD is used instead. Only the emitted insurer number (record and
                    ' keys4) takes the old code; the filters and the DIV lookup keep the current
                    ' HCD.
                    gｵﾙﾄHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If gｵﾙﾄHCD = "0" Then
                        gｵﾙﾄHCD = ""
                    End If

                    Dim myHCD As String = gｵﾙﾄHCD
                    myHCD = IIf(myHCD <> "", myHCD, dr("tb1_HCD"))
                    ' DCNT is advanced before resizing, so the new row lands at index DCNT and
                    ' each array's upper bound equals DCNT. If a later step throws, DCNT has
                    ' already counted that row.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""
                    ' Header fields: two characters from index 5 of the fiscal-year wareki string,
                    ' then four from index 5 of the month's wareki year-month string.
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Zero-padded to three digits, for example a code of 7 gives 007.
                    ' Integer.Parse throws if myHCD is not integer text.
                    rec &= Integer.Parse(myHCD).ToString("000").ToString
                    rec &= "F "
                    rec &= "21"
                    rec &= "1"
                    ' Today's date as yyMMdd. Next comes the four-character wareki year-month of
                    ' HIdukeWA applied to TUKI with -3 and "M" when TUKI is on or after 20020601,
                    ' otherwise with -2. Both sides of that test are eight-digit text, so 20020501
                    ' < 20020601 picks -2. Then comes DIV from 保険者マスタ for HCD 001–887, or a single
                    ' space.
                    rec &= Date.Today.ToString("yyMMdd").ToString
                    '元号
                    rec &=
                        IIf(d開始年月.ToString("yyyyMMdd").ToString >= "20020601",
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '保険者番号
                    rec &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                               Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                               " ")
                    ' Blank filler of 13, 13 and 8 characters before the amount fields.
                    rec &= Space(13)
                    rec &= Space(13)
                    rec &= Space(8)
                    ' Each of the fifteen amounts takes 13 characters: a sign character ("0" or
                    ' "-") then the absolute value formatted to 12 digits. For example, -1234
                    ' gives -000000001234 and 56 gives 0000000000056. Fractions are rounded by the
                    ' format, and values of 10^12 or more produce longer text and shift every
                    ' later field.
                    rec &= IIf(dr("tb1_G0F301") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F301") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F301") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F302") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F302") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F302") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F303") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F303") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F303") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F304") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F304") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F304") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F305") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F305") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F305") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F306") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F306") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F306") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F307") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F307") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F307") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F308") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F308") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F308") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F309") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F309") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F309") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F310") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F310") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F310") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F311") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F311") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F311") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F312") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F312") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F312") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F313") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F313") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F313") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F314") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F314") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F314") + 0)).ToString("000000000000").ToString)
                    rec &= IIf(dr("tb1_G0F315") + 0 >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F315") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F315") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds a four-digit year, taken from TUKI in the Else branch and from
                    ' NENDO in the other.
                    If IsDBNull(d開始年月) Then
                        keys1(DCNT) = d年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = d開始年月.ToString("yyyy")
                    End If
                    ' keys2 classes the row by its current HCD: 0 gives 2F1, 999 gives 2F2, 888
                    ' gives 2F3 and any other code gives 2F4.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1",
                                      IIf(dr("tb1_HCD") = 999, "2F2",
                                          IIf(dr("tb1_HCD") = 888, "2F3", "2F4")))
                    ' keys3 and keys4 repeat the prefecture and emitted insurer numbers exactly as
                    ' formatted in the record, and keys5 repeats the 21 code.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(myHCD).ToString("000").ToString
                    keys5(DCNT) = "21"
                    ' The finished record is stored last, at the same index as its keys.
                    ary(DCNT) = rec
                Loop
            End If

        Catch outEx As Exception
            ' Failures from the query or row formatting are rethrown with the method name prefixed
            ' and the original kept as the inner exception. Parse errors from DGFOS21ToSqlNumber
            ' arise before the Try and propagate unwrapped.
            Throw New Exception("DGFOS21 " & outEx.Message, outEx)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Normalizes integer text for splicing into SQL. It trims the input, accepts only an optional
    ''' leading sign and digits under the invariant culture, and re-emits the number, so " 07"
    ''' becomes "7". Empty text, other characters or values beyond the Long range throw.
    ''' </summary>
    Private Shared Function DGFOS21ToSqlNumber(ByVal value As String) As String
        Dim n As Long = Long.Parse(value.Trim(),
                                   Globalization.NumberStyles.AllowLeadingSign,
                                   Globalization.CultureInfo.InvariantCulture)
        Return n.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

End Class
End Namespace
