' Builds fixed-width report lines tagged "32" from NENC03 rows for one prefecture number and a
' range of years, optionally narrowed to one insurer number, and appends them to class-level
' arrays. The SQL is assembled as text and run through db.ExecuteSql2. Each returned row becomes
' one line: a header with a two-character year, prefecture and insurer codes, form markers,
' today's date and a DIV value, then fifteen signed 13-character amounts from N0C466 to N0C480.
' The counter DCNT and the arrays ary and keys0 to keys5 are class state that keeps growing across
' calls, and each record's keys share its DCNT index.
Option Explicit On

Imports System.Math
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
#Region "DNC32"
    '年度末は平成31年に変換する
    Public Function DNCOS32(g開始年度 As String,
                            g終了年度 As String,
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' or a row conversion throws.
        Dim dr As OdbcDataReader = Nothing
        Dim bufx As String = ""
        Dim buf As String = ""
        ' The result stays False unless execution reaches the RESS label.
        DNCOS32 = False
        buf = "select "
        ' The tb1_ aliases are the names the loop reads through dr(...), so renaming a column here
        ' means changing those lookups too.
        buf = buf & " tb1.NENDO as tb1_NENDO" '
        buf = buf & ",tb1.TCD as tb1_TCD" '
        buf = buf & ",tb1.HCD as tb1_HCD" '
        buf = buf & ",tb1.N0C466 as tb1_N0C466" '
        buf = buf & ",tb1.N0C467 as tb1_N0C467" '
        buf = buf & ",tb1.N0C468 as tb1_N0C468" '
        buf = buf & ",tb1.N0C469 as tb1_N0C469" '
        buf = buf & ",tb1.N0C470 as tb1_N0C470" '
        buf = buf & ",tb1.N0C471 as tb1_N0C471" '
        buf = buf & ",tb1.N0C472 as tb1_N0C472" '
        buf = buf & ",tb1.N0C473 as tb1_N0C473" '
        buf = buf & ",tb1.N0C474 as tb1_N0C474" '
        buf = buf & ",tb1.N0C475 as tb1_N0C475" '
        buf = buf & ",tb1.N0C476 as tb1_N0C476" '
        buf = buf & ",tb1.N0C477 as tb1_N0C477" '
        buf = buf & ",tb1.N0C478 as tb1_N0C478" '
        buf = buf & ",tb1.N0C479 as tb1_N0C479" '
        buf = buf & ",tb1.N0C480 as tb1_N0C480" '
        buf = buf & ",tb1.TUKI As tb1_TUKI"     '
        buf = buf & " from NENC03 as tb1 "
        ' The prefecture number is pasted into the SQL without quotes, so it must be integer text.
        ' The pattern allows surrounding spaces and a leading minus: " 13 " passes, while "13a"
        ' throws before any query runs.
        If Not Regex.IsMatch(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "^\s*-?[0-9]+\s*$") Then
            Throw New ArgumentException("DNCOS32 gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        End If
        ' An empty insurer number selects every insurer of the prefecture; otherwise the query is
        ' limited to that one HCD.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' The year bounds are quoted, with single quotes doubled so they stay inside the
            ' literal, and BETWEEN includes both ends. A row is kept only if its TCD/HCD pair
            ' exists in 保険者マスタ, its 報告マスタ N_FPD is 1, and HCD is outside 901 to 914.
            buf = buf & " where " &
                  " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and " &
                  "'" & Replace(g終了年度, "'", "''") & "' " &
                  "  and  " &
                  " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                  "  and  " &
                  "  HCD=tb1.HCD)=1 " & " and " &
                  " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This check runs only when an insurer number was given, because in that case it is
            ' also concatenated unquoted.
            If Not Regex.IsMatch(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "^\s*-?[0-9]+\s*$") Then
                Throw New ArgumentException("DNCOS32 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
            End If
            buf = buf & " where " &
                  " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and " &
                  "'" & Replace(g終了年度, "'", "''") & "' " &
                  "  and  " &
                  " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and " &
                  " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and " &
                  " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                  "  and  " &
                  "  HCD=tb1.HCD)=1 " & " and " &
                  " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        Try
            dr = db.ExecuteSql2(buf, -1)
            ' With no rows, nothing is appended, DCNT is unchanged and the function still returns
            ' True.
            If (dr.HasRows = True) Then
                Do Until dr.Read = False
                    ' The default Date (Nothing) marks a row whose TUKI is null, and the year
                    ' choice further down tests for exactly this value.
                    Dim dat1 As Date = Nothing
                    '行ごと
                    If Not (IsDBNull(dr("tb1_TUKI"))) Then
                        dat1 = CDate(dr("tb1_TUKI"))
                    End If
                    '出力年度
                    Dim dat2 As Date = CDate(dr("tb1_NENDO"))

                    ' Looks up OLDHCD for the same prefecture and insurer pair.
                    Dim wHCD As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD")) '
                    ' An OLDHCD of "0" is treated the same as having no old number.
                    If (wHCD = "0") Then
                        wHCD = ""
                    End If
                    ' When an old number exists it replaces HCD in both the record and keys4. For
                    ' example, HCD 250 with OLDHCD 12 is written as "012".
                    Dim wHoken As String = CStr(IIf(wHCD <> "", wHCD, dr("tb1_HCD")))
                    ' DCNT is incremented before the arrays are resized, so this row's record and
                    ' keys all go at the new index.
                    DCNT = DCNT + 1
                    ' ReDim Preserve keeps the records already stored, including those from
                    ' earlier calls, and grows each array to hold index DCNT.
                    ReDim Preserve ary(DCNT)
                    '
                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)

                    '保険者番号　６桁
                    ReDim Preserve keys2(DCNT)
                    ' keys0 is resized alongside the other arrays but is not assigned in this
                    ' method.
                    ReDim Preserve keys3(DCNT)
                    '都道府県番号　２桁
                    ReDim Preserve keys4(DCNT)
                    '保険者番号　３桁
                    ReDim Preserve keys5(DCNT)
                    '帳票名

                    '年度　4 + 0000            8
                    bufx = ""
                    ' Takes two characters starting at index 5 of the GetWareki result, so a
                    ' result shorter than seven characters throws here.
                    bufx = bufx & GetWareki(CStr(dr("tb1_NENDO"))).Substring(5, 2)
                    bufx = bufx & "0000"
                    '都道府県番号             10
                    bufx = bufx & Integer.Parse(CStr(dr("tb1_TCD"))).ToString("00").ToString
                    '保険者番号
                    bufx = bufx & Integer.Parse(wHoken).ToString("000").ToString
                    '帳票名                  16
                    bufx = bufx & "C " '2
                    '32                      18
                    bufx = bufx & "32"
                    '32                      19
                    bufx = bufx & "2" '2
                    '年月1                   25
                    bufx = bufx & System.DateTime.Today.ToString("yyMMdd").ToString
                    ' Four zeros follow the yyMMdd date. The next field is "0" for HCD 0, 888 or
                    ' 999; otherwise it is DIV from 保険者マスタ, converted with CDbl and formatted "0",
                    ' so 2.6 becomes "3". IIf evaluates both branches, so the DIV lookup and CDbl
                    ' run for every row.
                    bufx = bufx & "0000"
                    '合計　出力していいもの
                    '総数　　の時は合計
                    bufx = bufx & IIf((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999), "0",
                                        (CDbl(Me.Refer("保険者マスタ",
                                                        "DIV",
                                                        "TCD=" & dr("tb1_TCD") &
                                                        " And " & "HCD" & "=" & dr("tb1_HCD"))) +
                                                        0).ToString("0").ToString)
                    ' Together with the next two lines, this adds 34 spaces of fixed padding (13 +
                    ' 13 + 8) before the amounts.
                    bufx = bufx & "             "                                               'パラ 2
                    bufx = bufx & "             "
                    bufx = bufx & "        "
                    ' Each amount is one sign character, "0" or "-", followed by the absolute
                    ' value padded to 12 digits. For example, -45 becomes "-000000000045" and 1234
                    ' becomes "0000000001234". A magnitude over 12 digits makes the field wider
                    ' and shifts everything after it.
                    bufx = bufx & IIf(dr("tb1_N0C466") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C466") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C466") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C467") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C467") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C467") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C468") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C468") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C468") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C469") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C469") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C469") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C470") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C470") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C470") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C471") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C471") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C471") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C472") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C472") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C472") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C473") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C473") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C473") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C474") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C474") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C474") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C475") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C475") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C475") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C476") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C476") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C476") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C477") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C477") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C477") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C478") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C478") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C478") + 0))).ToString("000000000000"))
                    bufx = bufx & IIf(dr("tb1_N0C479") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C479") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C479") + 0))).ToString("000000000000"))
                    ' This is the fifteenth and last amount, so the line ends after 15 × 13
                    ' characters of amounts.
                    bufx = bufx & IIf(dr("tb1_N0C480") + 0 >= 0,
                                      "0" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C480") + 0))).ToString("000000000000"),
                                      "-" & System.Math.Abs(Decimal.Parse(CStr(dr("tb1_N0C480") + 0))).ToString("000000000000")) '
                    '年度データセット
                    If (dat1 = CDate(Nothing)) Then
                        ' keys1 is the year of the TUKI date when one was read, otherwise the year
                        ' of NENDO. Both are set from each row, so every record of one call
                        ' gets its own row's year.
                        keys1(DCNT) = dat2.ToString("yyyy")
                    Else
                        keys1(DCNT) = dat1.ToString("yyyy")
                    End If
                    'FPD_報告区分い、ろ、は、H　その時に分かる。
                    keys2(DCNT) = CStr(IIf(dr("tb1_HCD") = 0, "131",
                                    (IIf(dr("tb1_HCD") = 999, "132",
                                    (IIf(dr("tb1_HCD") = 888, "133", "231"))))))                  '帳票名 ---> ここを変えればよい <---
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes written into
                    ' the line, so they use the same wHoken value.
                    keys3(DCNT) = Integer.Parse(CStr(dr("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHoken).ToString("000").ToString
                    keys5(DCNT) = "32"
                    ' Storing at the same DCNT index keeps ary aligned with keys1 to keys5.
                    ary(DCNT) = bufx                                       '作成された報告用レコード（１行）をセット
                Loop
            End If
            ' Jumps past the handler; the Finally block still runs first and disposes the reader.
            GoTo RESS
        Catch ex As Exception
            ' Any failure, including a parse or conversion error on one row, stops the whole call.
            ' Rows already appended stay in the arrays, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNCOS32 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
RESS:
        ' Reached only after a normal finish, so the function either returns True or throws.
        DNCOS32 = True
        Return DNCOS32
    End Function
#End Region

End Class
End Namespace
