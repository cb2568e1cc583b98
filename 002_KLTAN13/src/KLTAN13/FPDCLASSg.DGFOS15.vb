' Reads monthly amount rows for a range of months and one prefecture code, and optionally one
' insurer number. Each row becomes one fixed-layout text record for form F, code 15. The rows come
' from a join of GETUF0 and GETUF02, filtered against the insurer and report master tables. Each
' record and its sort keys are appended to the class-level arrays ary and keys1–keys5, at the
' index held in the class-level counter DCNT. Lookups, era-date formatting and the database handle
' come from class members db, Refer, GetWareki, GetWarekiYM and HIdukeWA.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports System.Math
Namespace KLTAN13
Partial Public Class FPDCLASSg


#Region "    ■【15-】処理年月、その他給付明細情報（様式№F）"
    ''' <summary>
    ''' The start and end months are compared as strings in a BETWEEN clause. The prefecture and
    ''' insurer numbers are stripped to digits before they go into the SQL. An empty insurer number
    ''' selects all insurers. Any failure is rethrown, so the function either returns True or
    ''' throws.
    ''' </summary>
    Function DGFOS15(g開始年月 As String, g終了年月 As String,
                                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it.
        Dim dtr1 As OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim SOSNO As String = ""

        ' Removes every character that is not 0–9, so " 13a" becomes "13". The result is placed in
        ' the SQL without quotes, as a number.
        Dim digitsOnly As Func(Of String, String) = Function(v As String) New String(v.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray())

        ' Fifteen amount columns are selected: six from tb1 (G0F211–G0F216) and nine from tb2
        ' (G0F217–G0F225). Each alias carries its table prefix, and the loop reads the fields by
        ' those alias names.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.G0F211 as tb1_G0F211"
        sql += ",tb1.G0F212 as tb1_G0F212"
        sql += ",tb1.G0F213 as tb1_G0F213"
        sql += ",tb1.G0F214 as tb1_G0F214"
        sql += ",tb1.G0F215 as tb1_G0F215"
        sql += ",tb1.G0F216 as tb1_G0F216"
        sql += ",tb2.G0F217 as tb2_G0F217"
        sql += ",tb2.G0F218 as tb2_G0F218"
        sql += ",tb2.G0F219 as tb2_G0F219"
        sql += ",tb2.G0F220 as tb2_G0F220"
        sql += ",tb2.G0F221 as tb2_G0F221"
        sql += ",tb2.G0F222 as tb2_G0F222"
        sql += ",tb2.G0F223 as tb2_G0F223"
        sql += ",tb2.G0F224 as tb2_G0F224"
        sql += ",tb2.G0F225 as tb2_G0F225"

        sql += " from GETUF0 as tb1 "
        ' The inner join keeps only months where both tables have a row with the same TCD, HCD and
        ' TUKI.
        sql += " inner join GETUF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' Both branches share the same filters. The month range is quoted, with each single quote
        ' doubled. The insurer must exist in 保険者マスタ, and its 報告マスタ.G_FPD must equal 1. Insurer
        ' codes '901' through '914' are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and   tb1.TCD=" & digitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) & " " _
                & "and   EXISTS" _
                & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same as the branch above, plus an equality test on the digits-only insurer number.
            sql += " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and   tb1.TCD=" & digitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) & " " _
                & "  and   tb1.HCD=" & digitsOnly(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & " " _
                & "and   EXISTS" _
                & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Stays False only until the Try finishes; an exception leaves the function before the
        ' return.
        Dim ret6 As Boolean = False

        Try

            ' If the query yields no rows, nothing is appended and the function still returns
            ' True.
            dtr1 = db.ExecuteSql2(sql)
            If dtr1.HasRows = True Then
                Do While dtr1.Read

                    ' CDate throws on a value it cannot convert. That ends the loop with a wrapped
                    ' exception, but records already appended stay in the arrays.
                    Dim ﾚｾ As Date = CDate(dtr1("tb1_TUKI"))
                    Dim ﾚｾ年度 As Date = CDate(dtr1("tb1_NENDO"))
                    ' An OLDHCD of "0" counts as no old number. When an old number exists, it
                    ' replaces the current HCD in the record and in keys4.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dtr1("tb1_TCD") & " and " & "HCD=" & dtr1("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim HYOHCD As String = IIf(OLDHCD <> "", OLDHCD, dtr1("tb1_HCD"))

                    '出力作成（基本情報）
                    DCNT += 1
                    ' DCNT is incremented before the arrays are resized, so every row lands at the
                    ' new upper bound and earlier entries are kept. keys0 is resized here but not
                    ' assigned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'サ行
                    SOSNO = ""

                    '09 20	63	2016040100	01	06	F	21	1	003	0016010100	21	00	9999999999	00	0000000000	00	0000000000	00	0000000000	00
                    SOSNO += GetWareki(dtr1("tb1_NENDO")).Substring(5, 2)
                    ' Fixed character offsets are taken from GetWareki and GetWarekiYM. Substring
                    ' throws if their output is shorter than the offset plus length.
                    SOSNO += GetWarekiYM(dtr1("tb1_TUKI")).Substring(5, 4)
                    ' The prefecture becomes two digits ("9" → "09") and the insurer three digits
                    ' ("3" → "003"). Integer.Parse throws on non-numeric text.
                    SOSNO += Integer.Parse(dtr1("tb1_TCD")).ToString("00").ToString
                    SOSNO += Integer.Parse(HYOHCD).ToString("000").ToString
                    ' These three pieces are the form marker "F ", the code "15" and "1". The run
                    ' date follows as six digits, yyMMdd, so identical input gives different
                    ' output on different days.
                    SOSNO += "F "
                    SOSNO += "15"
                    SOSNO += "1"
                    ' The next field is the processing month shifted back by months. A record
                    ' month on or after 20020601 is shifted 3 months, an earlier one 2. The
                    ' fixed-width yyyyMMdd strings compare correctly as text.
                    SOSNO += Date.Today.ToString("yyMMdd").ToString


                    ' ### 201603新規対応 ###
                    SOSNO += IIf(ﾚｾ.ToString("yyyyMMdd").ToString >= "20020601", _
                                 GetWarekiYM(HIdukeWA(dtr1("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                 GetWarekiYM(HIdukeWA(dtr1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' DIV from 保険者マスタ is appended when HCD falls between "001" and "887",
                    ' otherwise a single space. IIf evaluates both branches, so Refer runs for
                    ' every row. Next come blank fields of 13, 13 and 8 spaces. Then fifteen
                    ' amounts follow, each a sign character ("0" or "-") plus a 12-digit absolute
                    ' value. For example, -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500". The "+ 0" turns the field into a number before the sign
                    ' test.
                    SOSNO += IIf(dtr1("tb1_HCD") >= "001" And dtr1("tb1_HCD") <= "887", _
                                Refer("保険者マスタ", "DIV", "TCD=" & dtr1("tb1_TCD") & " and HCD=" & dtr1("tb1_HCD")), _
                                        " ")
                    '保険医療機関または訪問看護ステーションコード
                    SOSNO += "             "
                    'レセプト番号
                    SOSNO += "             "
                    '被保険者番号
                    SOSNO += "        "

                    '食事療養費に係る費用額（現行）
                    SOSNO += IIf(dtr1("tb1_G0F211") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F211") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F211") + 0))).ToString("000000000000").ToString)
                    '食事療養費に係る費用額（減額前）
                    SOSNO += IIf(dtr1("tb1_G0F212") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F212") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F212") + 0))).ToString("000000000000").ToString)
                    '一部負担金に係る食事療養費に係る公費負担額（現行）
                    SOSNO += IIf(dtr1("tb1_G0F213") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F213") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F213") + 0))).ToString("000000000000").ToString)
                    '食事療養費に係る公費負担額（減額前）
                    SOSNO += IIf(dtr1("tb1_G0F214") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F214") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F214") + 0))).ToString("000000000000").ToString)
                    '標準負担額（現行）
                    SOSNO += IIf(dtr1("tb1_G0F215") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F215") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F215") + 0))).ToString("000000000000").ToString)
                    '標準負担額（減額前）
                    SOSNO += IIf(dtr1("tb1_G0F216") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb1_G0F216") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb1_G0F216") + 0))).ToString("000000000000").ToString)
                    '生活療養費に係る費用額（現行）
                    SOSNO += IIf(dtr1("tb2_G0F217") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F217") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F217") + 0))).ToString("000000000000").ToString)
                    '生活療養費に係る費用額（減額前）
                    SOSNO += IIf(dtr1("tb2_G0F218") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F218") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F218") + 0))).ToString("000000000000").ToString)
                    '一部負担金に係る生活療養費に係る公費負担額（現行）
                    SOSNO += IIf(dtr1("tb2_G0F219") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F219") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F219") + 0))).ToString("000000000000").ToString)
                    '生活療養費に係る公費負担額（減額前）
                    SOSNO += IIf(dtr1("tb2_G0F220") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F220") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F220") + 0))).ToString("000000000000").ToString)
                    '生活療養標準負担額（現行）
                    SOSNO += IIf(dtr1("tb2_G0F221") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F221") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F221") + 0))).ToString("000000000000").ToString)
                    '生活療養標準負担額（減額前）
                    SOSNO += IIf(dtr1("tb2_G0F222") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F222") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F222") + 0))).ToString("000000000000").ToString)
                    '特別の療養環境（差額ﾍﾞｯﾄﾞ）の特別料金に係る費用額（現行）
                    SOSNO += IIf(dtr1("tb2_G0F223") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F223") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F223") + 0))).ToString("000000000000").ToString)
                    '特別の療養環境（差額ﾍﾞｯﾄﾞ）の特別料金に係る公費負担額（現行）
                    SOSNO += IIf(dtr1("tb2_G0F224") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F224") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F224") + 0))).ToString("000000000000").ToString)
                    '食事療養費に係る支給額
                    SOSNO += IIf(dtr1("tb2_G0F225") + 0 >= 0, "0" & (Abs(Decimal.Parse(dtr1("tb2_G0F225") + 0))).ToString("000000000000").ToString, "-" & (Abs(Decimal.Parse(dtr1("tb2_G0F225") + 0))).ToString("000000000000").ToString)

                    ' keys1 holds a four-digit year, taken from the processing month, or from the
                    ' fiscal year in the first branch.
                    If IsDBNull(ﾚｾ) Then
                        keys1(DCNT) = ﾚｾ年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = ﾚｾ.ToString("yyyy")
                    End If

                    ' keys2 groups insurers: HCD 0 gives "2F1", 999 gives "2F2", 888 gives "2F3"
                    ' and any other gives "2F4". The comparisons are numeric, on the field value.
                    keys2(DCNT) = IIf(dtr1("tb1_HCD") = 0, "2F1", _
                                  IIf(dtr1("tb1_HCD") = 999, "2F2", _
                                  IIf(dtr1("tb1_HCD") = 888, "2F3", "2F4")))
                    ' keys3 and keys4 repeat the two- and three-digit codes written into the
                    ' record. keys5 repeats its code "15".
                    keys3(DCNT) = Integer.Parse(dtr1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HYOHCD).ToString("000").ToString
                    keys5(DCNT) = "15"

                    ' The record is stored at the same index as its keys, so ary and keys1–keys5
                    ' stay parallel.
                    ary(DCNT) = SOSNO

                Loop

            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the function name.
            Throw New Exception("DGFOS15" & " " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If dtr1 IsNot Nothing Then dtr1.Dispose()
        End Try

        ' Reached only when the query and every row were processed without an exception.
        ret6 = True

        Return ret6

    End Function
#End Region

End Class
End Namespace
