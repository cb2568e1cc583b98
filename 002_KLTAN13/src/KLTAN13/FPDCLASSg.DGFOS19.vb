' Builds one fixed-width text record for each matching GETUF03 row in a month range for one
' prefecture code, optionally narrowed to one insurer code, and appends each record with its sort
' keys to arrays held by the partial class. The query keeps only insurers present in 保険者マスタ whose
' 報告マスタ G_FPD flag is 1, and it drops codes 901 through 914. Each record is made of year and month
' text, zero-padded codes, fixed literals, today's date, a derived month, a branch field, blank
' filler and fifteen signed amounts. DCNT, ary and keys0 to keys5 are shared with the rest of the
' class, so successive calls keep extending the same lists.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The start and end months are compared as text against TUKI, and both code arguments are
    ''' passed through Long.Parse. The insurer number is parsed only when it is non-empty.
    ''' </summary>
    Public Function DGFOS19(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim sSQL1 As String
        Dim odr1 As OdbcDataReader = Nothing
        Dim DmsgSeq As String = "" '①
        Dim DmsgD As String = ""

        ' The tb1_-prefixed aliases are the keys the reading loop passes to .Item, so renaming a
        ' column here means changing the matching .Item key below.
        sSQL1 = "select " _
                & " tb1.NENDO as tb1_NENDO" _
                & ",tb1.TUKI as tb1_TUKI" _
                & ",tb1.TCD as tb1_TCD" _
                & ",tb1.HCD as tb1_HCD" _
                & ",tb1.G0F271 as tb1_G0F271" _
                & ",tb1.G0F272 as tb1_G0F272" _
                & ",tb1.G0F273 as tb1_G0F273" _
                & ",tb1.G0F274 as tb1_G0F274" _
                & ",tb1.G0F275 as tb1_G0F275" _
                & ",tb1.G0F276 as tb1_G0F276" _
                & ",tb1.G0F277 as tb1_G0F277" _
                & ",tb1.G0F278 as tb1_G0F278" _
                & ",tb1.G0F279 as tb1_G0F279" _
                & ",tb1.G0F280 as tb1_G0F280" _
                & ",tb1.G0F281 as tb1_G0F281" _
                & ",tb1.G0F282 as tb1_G0F282" _
                & ",tb1.G0F283 as tb1_G0F283" _
                & ",tb1.G0F284 as tb1_G0F284" _
                & ",tb1.G0F285 as tb1_G0F285" _
                & " from GETUF03 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; otherwise an HCD =
        ' condition is added. The two branches otherwise repeat the same filters, so a change to
        ' any filter has to be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month bounds are doubled so they stay inside the SQL literals.
            ' Long.Parse runs here, outside the Try, so a blank or non-numeric prefecture number
            ' raises a FormatException without the "DGFOS19" prefix.
            sSQL1 = sSQL1 & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSQL1 = sSQL1 & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "  and " _
                & " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Every failure is rethrown below, so whenever the function returns normally its result is
        ' True.
        DGFOS19 = False
        Try
            odr1 = db.ExecuteSql2(sSQL1) '①
            With odr1
                If .HasRows Then
                    While .Read()
                        ' The column values are converted straight to Date, so a NULL TUKI or
                        ' NENDO raises an exception, which the Catch wraps.
                        Dim SDATEs As Date = .Item("tb1_TUKI")
                        Dim SDATEd As Date = .Item("tb1_NENDO")


                        ' When 保険者マスタ gives a nonzero OLDHCD, that old code replaces the row's HCD
                        ' in the record and in keys4. A value of "0" is treated as no old code.
                        Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & .Item("tb1_TCD") & " and " & "HCD=" & .Item("tb1_HCD"))
                        If OLDHCD = "0" Then OLDHCD = ""
                        Dim HOKCDT As String = IIf(OLDHCD <> "", OLDHCD, .Item("tb1_HCD"))

                        ' DCNT is advanced before the arrays grow, so the new entry sits at index
                        ' DCNT. ReDim Preserve keeps every earlier entry from this call and from
                        ' previous calls.
                        DCNT = DCNT + 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        ' The record starts with pieces cut from fixed positions of the GetWareki
                        ' and GetWarekiYM results, then the two-digit prefecture code and the
                        ' three-digit insurer code. For example, TCD 5 and HOKCDT "7" give "05"
                        ' and "007".
                        DmsgSeq = ""
                        DmsgSeq = DmsgSeq & GetWareki(.Item("tb1_NENDO")).Substring(5, 2)
                        DmsgSeq = DmsgSeq & GetWarekiYM(.Item("tb1_TUKI")).Substring(5, 4)
                        DmsgSeq = DmsgSeq & Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString
                        DmsgSeq = DmsgSeq & Integer.Parse(HOKCDT).ToString("000").ToString
                        ' The fixed literals "F ", "19" and "1" keep their positions in every
                        ' record.
                        DmsgSeq = DmsgSeq & "F "
                        DmsgSeq = DmsgSeq & "19"
                        DmsgSeq = DmsgSeq & "1"
                        ' Today's date goes in as yyMMdd, so the same data yields a different
                        ' record on another day. Next, a TUKI on or after 20020601 (compared as
                        ' yyyyMMdd text, which orders like dates) calls HIdukeWA with -3 and "M",
                        ' and an earlier TUKI calls it with -2. The branch field is then the DIV
                        ' column for HCD 001 to 887 and a single space for any other code.
                        DmsgSeq = DmsgSeq & Date.Today.ToString("yyMMdd").ToString

                        '処理年月３
                        DmsgSeq = DmsgSeq & IIf(SDATEs.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))
                        '被保険者枝番
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_HCD") >= "001" And .Item("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & .Item("tb1_TCD") & " and " & "HCD" & "=" & .Item("tb1_HCD")), " ")
                        '予備
                        DmsgSeq = DmsgSeq & "             "
                        ' Together with the run just before, these add 34 spaces of filler (13 +
                        ' 13 + 8).
                        DmsgSeq = DmsgSeq & "             "
                        DmsgSeq = DmsgSeq & "        "


                        ' Each of the fifteen amounts G0F271 to G0F285 becomes a sign character
                        ' ("0" for zero or positive, "-" for negative) followed by the absolute
                        ' value padded to 12 digits. For example, 1234 gives "0000000001234" and
                        ' -56 gives "-000000000056". Adding 0 turns the column into a number
                        ' before the sign test, and the format rounds away any fraction. A value
                        ' with more than 12 integer digits prints in full and lengthens the
                        ' record. The column order fixes each amount's position in the record.
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F271") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F271") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F271") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F272") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F272") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F272") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F273") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F273") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F273") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F274") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F274") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F274") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F275") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F275") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F275") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F276") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F276") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F276") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F277") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F277") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F277") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F278") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F278") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F278") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F279") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F279") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F279") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F280") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F280") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F280") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F281") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F281") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F281") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F282") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F282") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F282") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F283") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F283") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F283") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F284") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F284") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F284") + 0)).ToString("000000000000").ToString)
                        DmsgSeq = DmsgSeq & IIf((.Item("tb1_G0F285") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0F285") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0F285") + 0)).ToString("000000000000").ToString)


                        ' keys1 takes the four-digit year from TUKI; for example, a TUKI in March
                        ' 2003 gives "2003".
                        If IsDBNull(SDATEs) Then
                            keys1(DCNT) = SDATEd.ToString("yyyy")
                        Else
                            keys1(DCNT) = SDATEs.ToString("yyyy")
                        End If
                        ' keys2 groups rows by insurer code: HCD 0 gives "2F1", 999 gives "2F2",
                        ' 888 gives "2F3", and any other code, such as 123, gives "2F4".
                        keys2(DCNT) = IIf(.Item("tb1_HCD") = 0, "2F1", IIf(.Item("tb1_HCD") = 999, "2F2", IIf(.Item("tb1_HCD") = 888, "2F3", "2F4")))
                        ' keys3 and keys4 reuse the zero-padded prefecture and insurer codes from
                        ' the record, so keys4 holds the old code when one was found. keys5
                        ' carries the same "19" literal.
                        keys3(DCNT) = Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(HOKCDT).ToString("000").ToString
                        keys5(DCNT) = "19"
                        ' The finished record lands at the same index as its keys, so the arrays
                        ' stay aligned entry for entry.
                        ary(DCNT) = DmsgSeq

                    End While
                End If
            End With

        Catch ex As Exception
            ' The message gains a "DGFOS19 " prefix and the original exception is kept as
            ' InnerException. Entries appended for earlier rows stay in the arrays, and DCNT may
            ' already count a row whose fields were not all filled.
            Throw New Exception("DGFOS19 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If odr1 IsNot Nothing Then odr1.Dispose()
        End Try
        ' Reached only when no exception escaped the Try.
        DGFOS19 = True

        Return DGFOS19

    End Function

End Class
End Namespace
