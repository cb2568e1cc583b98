' Builds fixed-width text records for FPD category 29 from the monthly tables GETUF02 and GETUF03
' and appends them to the class's shared arrays. The query picks rows in a month range for one
' prefecture code, and optionally one insurer code. Each row must exist in the insurer master, be
' flagged 1 in the report master, and lie outside insurer codes 901 to 914. Each row becomes a
' matching key, a header section and fifteen signed 13-character amounts stored in ary, with its
' sort keys in keys1 to keys5 at the same index. DCNT is the shared counter, and each call appends
' after whatever earlier calls left there.
Imports System.Data.Odbc
Imports KLTAN13.CLASS_ACCESS
Imports KLTAN13.CLASS_ACCESSg
Imports KLTAN13.CLASS_ACCESSk
Imports KLTAN13.CLASS_ACCESSCsv
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '-------------------------
    'ＦＰＤ区分29
    '-------------------------
    Public Function DGFOS29( _
                            ByVal g開始年月 As String, _
                            ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                            ) As Boolean
        '
        Dim OLDROW As OdbcDataReader = Nothing
        ' The SQL text is assembled by string concatenation, so each clause below must start with
        ' a space or comma.
        Dim g_SQL As String = ""
        Dim wRecord As String = ""
        '--------------------------------------
        '査定増減点マスターデータ 読込み
        '--------------------------------------
        g_SQL = "select "
        'マッチング用 
        g_SQL = g_SQL & " tb1.NENDO as tb1_NENDO"
        g_SQL = g_SQL & ",tb1.TUKI as tb1_TUKI"
        g_SQL = g_SQL & ",tb1.TCD as tb1_TCD"
        g_SQL = g_SQL & ",tb1.HCD as tb1_HCD"
        g_SQL = g_SQL & ",tb1.G0F421 as tb1_G0F421"
        g_SQL = g_SQL & ",tb1.G0F422 as tb1_G0F422"
        g_SQL = g_SQL & ",tb1.G0F423 as tb1_G0F423"
        g_SQL = g_SQL & ",tb1.G0F424 as tb1_G0F424"
        g_SQL = g_SQL & ",tb1.G0F425 as tb1_G0F425"
        ' Fields from 26 onward come from GETUF03, while 21 to 25 come from GETUF02.
        g_SQL = g_SQL & ",tb2.G0F426 as tb2_G0F426"
        g_SQL = g_SQL & ",tb2.G0F427 as tb2_G0F427"
        g_SQL = g_SQL & ",tb2.G0F428 as tb2_G0F428"
        g_SQL = g_SQL & ",tb2.G0F429 as tb2_G0F429"
        g_SQL = g_SQL & ",tb2.G0F430 as tb2_G0F430"
        g_SQL = g_SQL & ",tb2.G0F431 as tb2_G0F431"
        g_SQL = g_SQL & ",tb2.G0F432 as tb2_G0F432"
        g_SQL = g_SQL & ",tb2.G0F433 as tb2_G0F433"
        g_SQL = g_SQL & ",tb2.G0F434 as tb2_G0F434"
        g_SQL = g_SQL & ",tb2.G0F435 as tb2_G0F435"
        g_SQL = g_SQL & " from GETUF02 as tb1 "
        ' An inner join, so a GETUF02 month with no matching GETUF03 row on TCD, HCD and TUKI
        ' produces no record.
        g_SQL = g_SQL & " inner join GETUF03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer code selects every insurer in the prefecture; otherwise the filter adds
        ' a single HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds are quoted with single quotes doubled, and the prefecture code goes
            ' through Val, so "13" becomes 13 and non-numeric text becomes 0.
            g_SQL = g_SQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & " and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' The insurer code is also passed through Val, so "012" is compared as the number 12.
            g_SQL = g_SQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & " and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " & " and  " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGFOS29 = False
        Try
            ' The reader is released in the Finally block whether or not the loop completes.
            OLDROW = db.ExecuteSql2(g_SQL)
            ' With no rows, nothing is appended and the method still returns True.
            If OLDROW.HasRows Then
                While OLDROW.Read()
                    Dim w_TUKI As Date = OLDROW("tb1_TUKI")
                    Dim w_NENDO As Date = OLDROW("tb1_NENDO")
                    '
                    Dim w_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & OLDROW("tb1_TCD") & " and " & "HCD=" & OLDROW("tb1_HCD"))
                    If w_HCD = "0" Then
                        w_HCD = ""
                    End If
                    ' The older code replaces the current HCD in the record and in keys4 when
                    ' present; keys2 and the DIV lookup still use the current HCD.
                    Dim w_HCD_WK As String = IIf(w_HCD <> "", w_HCD, OLDROW("tb1_HCD"))

                    '
                    DCNT = DCNT + 1
                    ' ReDim Preserve keeps earlier entries and gives all seven arrays DCNT+1
                    ' slots, keeping every index aligned across them.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '
                    'マッチングキー
                    wRecord = ""
                    ' Takes two characters from offset 5 of the era-date text, so that text must
                    ' be at least 7 characters long.
                    wRecord = wRecord & GetWareki(OLDROW("tb1_NENDO")).Substring(5, 2)
                    ' Takes four characters from offset 5 of the era year-month text.
                    wRecord = wRecord & GetWarekiYM(OLDROW("tb1_TUKI")).Substring(5, 4)
                    ' Int32.Parse throws on non-integer text, and the result is padded to two
                    ' digits, so 7 becomes "07".
                    wRecord = wRecord & Int32.Parse(OLDROW("tb1_TCD")).ToString("00").ToString
                    ' Padded to three digits, so "12" becomes "012".
                    wRecord = wRecord & Int32.Parse(w_HCD_WK).ToString("000").ToString
                    wRecord = wRecord & "F "
                    wRecord = wRecord & "29"
                    wRecord = wRecord & "1"
                    ' Today's date in yyMMdd form is embedded, so the same data yields different
                    ' records on different days.
                    wRecord = wRecord & System.DateTime.Today.ToString("yyMMdd").ToString
                    ' The yyyyMMdd strings have a fixed width, so comparing them as text orders
                    ' them like dates. Months from June 2002 on call HIdukeWA with -3 "M", and
                    ' earlier months call it with -2. IIf evaluates both branches, so both calls
                    ' run for every row.
                    wRecord = wRecord & IIf(w_TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(OLDROW("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(OLDROW("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Insurer codes from 001 to 887 take DIV from the insurer master, and other
                    ' codes take one space. Because IIf evaluates both arguments, the Refer lookup
                    ' runs for every row.
                    wRecord = wRecord & IIf(OLDROW("tb1_HCD") >= "001" And OLDROW("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & OLDROW("tb1_TCD") & " and " & "HCD" & "=" & OLDROW("tb1_HCD")), " ")   '実施機関種別
                    ' Three blank fills add 13 + 13 + 8 = 34 spaces to the fixed layout.
                    wRecord = wRecord & "             "
                    wRecord = wRecord & "             "
                    wRecord = wRecord & "        "
                    'その他項目を埋めとく
                    '------------------------------------------------------------
                    '◆審査件数-21
                    wRecord = wRecord & IIf(OLDROW("tb1_G0F421") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F421") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F421") + 0)).ToString("000000000000").ToString)
                    '◆審査件数-22
                    wRecord = wRecord & IIf(OLDROW("tb1_G0F422") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F422") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F422") + 0)).ToString("000000000000").ToString)
                    '◆審査件数-23
                    wRecord = wRecord & IIf(OLDROW("tb1_G0F423") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F423") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F423") + 0)).ToString("000000000000").ToString)
                    '◆審査件数-24
                    wRecord = wRecord & IIf(OLDROW("tb1_G0F424") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F424") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F424") + 0)).ToString("000000000000").ToString)
                    '◆審査件数-25
                    wRecord = wRecord & IIf(OLDROW("tb1_G0F425") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F425") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb1_G0F425") + 0)).ToString("000000000000").ToString)
                    '----------------------------------------------------------------------------
                    '◆増減点額26
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F426") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F426") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F426") + 0)).ToString("000000000000").ToString)
                    '◆増減点額27
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F427") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F427") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F427") + 0)).ToString("000000000000").ToString)
                    '◆増減点額28
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F428") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F428") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F428") + 0)).ToString("000000000000").ToString)
                    '◆増減点額29
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F429") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F429") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F429") + 0)).ToString("000000000000").ToString)
                    '◆増減点額30
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F430") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F430") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F430") + 0)).ToString("000000000000").ToString)
                    '◆増減点額31
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F431") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F431") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F431") + 0)).ToString("000000000000").ToString)
                    '◆増減点額32
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F432") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F432") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F432") + 0)).ToString("000000000000").ToString)
                    '◆増減点額33
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F433") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F433") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F433") + 0)).ToString("000000000000").ToString)
                    '◆増減点額34
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F434") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F434") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F434") + 0)).ToString("000000000000").ToString)
                    '◆増減点額35
                    wRecord = wRecord & IIf(OLDROW("tb2_G0F435") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F435") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(OLDROW("tb2_G0F435") + 0)).ToString("000000000000").ToString)
                    '----------------------------------------------------------------------------------------------------------
                    'キー
                    If IsDBNull(w_TUKI) = True Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of the month, so 2003-04 gives "2003".
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    ' Insurer 0 maps to "2F1", 999 to "2F2", 888 to "2F3", and every other code to
                    ' "2F4".
                    keys2(DCNT) = IIf(OLDROW("tb1_HCD") = 0, "2F1", IIf(OLDROW("tb1_HCD") = 999, "2F2", IIf(OLDROW("tb1_HCD") = 888, "2F3", "2F4")))
                    ' Padded the same way as in the record, so the key text matches the record
                    ' text.
                    keys3(DCNT) = Int32.Parse(OLDROW("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(w_HCD_WK).ToString("000").ToString
                    ' The category code is the same "29" written into the record.
                    keys5(DCNT) = "29"
                    ' The record lands at the same index as its keys, so sorting or matching by
                    ' index stays consistent.
                    ary(DCNT) = wRecord
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed and the original exception kept as the inner exception.
            ' Entries appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DGFOS29 " & ex.Message, ex)
        Finally
            ' OLDROW is Nothing when the SQL call itself throws, hence the check.
            If OLDROW IsNot Nothing Then
                OLDROW.Dispose()
            End If
        End Try
        ' Reached only without an exception, so callers see failure as a thrown exception rather
        ' than a False result.
        DGFOS29 = True
    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------
End Class
End Namespace
