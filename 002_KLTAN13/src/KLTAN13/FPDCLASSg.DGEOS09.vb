' Builds fixed-width "09" records from monthly GETUE0 rows and adds each one, with its sort keys,
' to the class's shared ary and keys arrays. DGEOS09 builds a query for a month range and a
' prefecture, and optionally one insurer. It reads each matching row, maps the insurer code to its
' old code from 保険者マスタ where one exists, and assembles the record text field by field. Each record
' goes at index DCNT in ary, and its sort keys go at the same index in keys1 to keys5. DCNT and
' the arrays are shared class state, so calls made one after another keep appending to the same
' list.
Imports KLTAN13.KLCSV.ModuleCSV 'CSV専用
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Math


Namespace KLTAN13
Partial Public Class FPDCLASSg



    ''' <summary>
    ''' The start and end months bound TUKI inclusively, and both are compared as text. The
    ''' prefecture number must parse as an integer. An empty insurer number selects every insurer in
    ''' that prefecture that passes the master-table checks.
    ''' </summary>
    Function DGEOS09(ByVal g開始年月 As String, ByVal g終了年月 As String,
                     ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' dr starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim wares As String = ""
        ' Each column gets a tb1_ alias, and the loop below reads the values back under those
        ' alias names.
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.G0E148 as tb1_G0E148"
        strsql = strsql & ",tb1.G0E149 as tb1_G0E149"
        strsql = strsql & ",tb1.G0E135 as tb1_G0E135"

        strsql = strsql & " from GETUE0 as tb1 "
        ' Both branches share the same filters: a row must exist in 保険者マスタ, its 報告マスタ G_FPD must
        ' equal 1, and HCD 901 to 914 are excluded. The second branch also pins HCD to one
        ' insurer. Integer.Parse runs here, before the Try, so a non-numeric number throws without
        ' the "DGEOS09" prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strsql = strsql & " where " &
                  " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
  "  and " &
   "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
   "and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
  " " &
   "and " &
   "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is embedded as a plain integer, so "012" is compared as 12.
            strsql = strsql & " where " &
 " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
 "  and " &
   "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
   "  and " &
   "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " &
   "and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
  " " &
   "and " &
   "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        DGEOS09 = False

        Try
            ' The query runs through the shared db object, which returns a reader that is consumed
            ' row by row.
            dr = db.ExecuteSql2(strsql)
            If dr.HasRows() = True Then
                While dr.Read = True

                    Dim s_tuki, s_nendo As Date
                    s_tuki = dr.Item("tb1_TUKI")
                    s_nendo = dr.Item("tb1_NENDO")

                    Dim kHCD As String
                    ' OLDHCD replaces the current insurer code when it is set. A value of "0" is
                    ' treated as unset.
                    kHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If kHCD = "0" Then
                        kHCD = ""
                    End If

                    Dim nowHCD As String
                    nowHCD = IIf(kHCD <> "", kHCD, dr.Item("tb1_HCD"))

                    ' The counter is advanced first, and each array is then grown to DCNT, so the
                    ' new slot sits at index DCNT. All seven arrays are resized together so a
                    ' record and its keys share one index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wares = ""


                    '和暦　DC
                    wares = wares & GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    wares = wares & GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)

                    ' The prefecture is padded to two digits, so 7 becomes "07". The insurer code,
                    ' old code if any, is padded to three digits, so 5 becomes "005".
                    wares = wares & Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    wares = wares & Integer.Parse(nowHCD).ToString("000").ToString
                    'レコード区分　DC
                    wares = wares & "E "

                    '"09":自己負担額(現金給付)　DC
                    wares = wares & "09"
                    'データ区分　DC
                    wares = wares & "1"

                    'データ作成年月日(西暦年月日)　DC
                    wares = wares & DateTime.Today.ToString("yyMMdd").ToString()

                    wares = wares & GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)

                    '当月分　DN
                    wares = wares & IIf((dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887"),
                                        Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")),
                                        " ")

                    '高額　DN　（集計対象）
                    wares = wares & If(s_nendo.ToString("yyyyMMdd") >= "20000101",
                                        IIf((dr.Item("tb1_G0E148") >= 0), "0" & Abs(Decimal.Parse(dr.Item("tb1_G0E148"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr.Item("tb1_G0E148"))).ToString("000000000000").ToString),
                                        "             ")

                    wares = wares & If(s_nendo.ToString("yyyyMMdd") >= "20000101",
                    IIf((dr.Item("tb1_G0E149") >= 0), "0" & Abs(Decimal.Parse(dr.Item("tb1_G0E149"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr.Item("tb1_G0E149"))).ToString("000000000000").ToString),
                    "             ")

                    ' This is an eight-space filler.
                    wares = wares & "        "

                    '費用額　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '被災者分再掲　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '歯科矯正　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '一部負担金　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '親の一部負担金　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '入院時食事療養高額自己負担分　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '訪問看護療養高額自己負担分　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '介護保険高額自己負担分　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '指定医療機関等での支払分　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '後期高齢者医療　DN(集計対象外)
                    wares = wares & "0000000000000"

                    '訪問看護高額自己負担　DN(集計対象)
                    wares = wares & "0000000000000"

                    'その他の高額療養費　DN(集計対象)
                    wares = wares & "0000000000000"

                    '入院時食事療養　現物給付費　DN(集計対象)
                    wares = wares & "0000000000000"

                    wares = wares & "0000000000000"

                    '生活療養に要した費用額　DN(集計対象外)
                    wares = wares & If(s_tuki.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000",
                     IIf(dr.Item("tb1_G0E135") >= 0, "0" & Abs(Decimal.Parse(dr.Item("tb1_G0E135"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr.Item("tb1_G0E135"))).ToString("000000000000").ToString))

                    'ソートキー　MO
                    If IsDBNull(s_tuki) = True Then
                        keys1(DCNT) = s_nendo.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of the month.
                        keys1(DCNT) = s_tuki.ToString("yyyy")
                    End If
                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' the NENDO year; otherwise it is "2". The suffix depends on HCD taken
                    ' numerically: 0 gives E1, 999 gives E2, 888 gives E3, and any other code
                    ' gives E4. For example, NENDO 2019 with TUKI 2020-04 and HCD 888 gives "1E3".
                    keys2(DCNT) = IIf((s_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or s_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (s_nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> s_tuki.ToString("yyyyMMdd").ToString.Substring(0, 4)),
                                     IIf(dr.Item("tb1_HCD") = 0, "1E1", IIf(dr.Item("tb1_HCD") = 999, "1E2", IIf(dr.Item("tb1_HCD") = 888, "1E3", "1E4"))),
                                     IIf(dr.Item("tb1_HCD") = 0, "2E1", IIf(dr.Item("tb1_HCD") = 999, "2E2", IIf(dr.Item("tb1_HCD") = 888, "2E3", "2E4"))))

                    ' keys3 and keys4 use the same padded prefecture and effective insurer codes
                    ' that were written into the record.
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(nowHCD).ToString("000").ToString
                    ' This matches the "09" type written into the record.
                    keys5(DCNT) = "09"

                    ary(DCNT) = wares

                End While
            End If

        Catch ex As Exception

            ' Any failure is rethrown with the method name prefixed and the original exception
            ' kept as the inner exception.
            Throw New Exception("DGEOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' True is returned once all rows are appended, including when no row matched.
        Return True
    End Function
End Class
End Namespace
