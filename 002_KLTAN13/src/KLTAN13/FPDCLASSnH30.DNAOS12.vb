' Builds one fixed-width record for table code 12 from each qualifying NENA0 row, and appends it
' with its key values to class-level arrays at the shared counter DCNT. DNAOS12 first builds an
' ODBC query filtered by year range, prefecture and an optional insurer. It then reads each row
' and uses the insurer's old code from 保険者マスタ when one is recorded. Each record is a header
' followed by fifteen signed amount fields. DCNT and the arrays are shared with the rest of the
' partial class, so records already stored stay in place and new ones are added after them.
Imports System.Web
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 介護
    ''' </summary>
    Public Function DNAOS12(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' データリーダーの定義
        Dim dm As OdbcDataReader = Nothing
        Dim strSql As String = ""
        Dim strLine As String = ""
        ' ＳＱＬ文の追加
        strSql = "select "
        ' Every column is aliased with a tb1_ prefix, and the reader loop fetches values by these
        ' aliases, so renaming one here requires the matching dm("...") lookup to change too.
        strSql = strSql & " tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.N0A166 as tb1_N0A166"
        strSql = strSql & ",tb1.N0A167 as tb1_N0A167"
        strSql = strSql & ",tb1.N0A168 as tb1_N0A168"
        strSql = strSql & ",tb1.N0A169 as tb1_N0A169"
        strSql = strSql & ",tb1.N0A170 as tb1_N0A170"
        strSql = strSql & ",tb1.N0A171 as tb1_N0A171"
        strSql = strSql & ",tb1.N0A172 as tb1_N0A172"
        strSql = strSql & ",tb1.N0A173 as tb1_N0A173"
        strSql = strSql & ",tb1.N0A174 as tb1_N0A174"
        strSql = strSql & ",tb1.N0A175 as tb1_N0A175"
        strSql = strSql & ",tb1.N0A176 as tb1_N0A176"
        strSql = strSql & ",tb1.N0A177 as tb1_N0A177"
        strSql = strSql & ",tb1.N0A178 as tb1_N0A178"
        strSql = strSql & ",tb1.N0A179 as tb1_N0A179"
        strSql = strSql & ",tb1.N0A180 as tb1_N0A180"
        strSql = strSql & ",tb1.TUKI As tb1_TUKI"

        ' Both branches apply the same filters, except that a non-empty insurer number adds a
        ' tb1.HCD condition; with an empty insurer number every insurer of the prefecture is
        ' returned.
        strSql = strSql & " from NENA0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSql = strSql & " where "
            strSql = strSql & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and   "
            ' CLng converts the prefecture number before it is embedded, so "13" becomes 13.
            ' Non-numeric or empty input throws here, outside the Try block, so that message lacks
            ' the "DNAOS12 " prefix.
            strSql = strSql & "tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   "
            strSql = strSql & "EXISTS(SELECT HCD FROM 保険者マスタ" _
                          & " WHERE HCD =  tb1.HCD" _
                          & " and TCD=tb1.TCD)  and   "
            ' A row is kept only when its insurer exists in 保険者マスタ and its 報告マスタ entry has N_FPD
            ' equal to 1.
            strSql = strSql & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  "
            ' Insurer codes 901 to 914 are excluded by comparing HCD with each code as a string
            ' literal.
            strSql = strSql & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSql = strSql & " where "
            strSql = strSql & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and   "
            strSql = strSql & "tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   "
            ' The same CLng conversion applies to the insurer number, so "007" is embedded as 7.
            strSql = strSql & "tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   "
            strSql = strSql & "EXISTS(SELECT HCD FROM 保険者マスタ" _
                          & " WHERE HCD =  tb1.HCD" _
                          & " and TCD=tb1.TCD)  and   "
            strSql = strSql & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  "
            strSql = strSql & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        DNAOS12 = False
        Try
            ' If this call throws, dm stays Nothing, and the Finally block checks for that before
            ' disposing.
            dm = db.ExecuteSql2(strSql, -1)
            ' With no rows nothing is appended, DCNT is unchanged, and the method still returns
            ' True.
            If dm.HasRows Then
                Do While dm.Read
                    ' New Date(0) is the smallest Date and equals the #12:00:00 AM# literal tested
                    ' when keys1 is chosen, so it marks a row whose TUKI is null.
                    Dim mDte As Date = New Date(0)
                    If IsDBNull(dm("tb1_TUKI")) = False Then
                        mDte = CDate(dm("tb1_TUKI"))
                    End If
                    ' This date is read from each row. The 2008 and 2018 cut-offs below are
                    ' therefore decided per row, by that row's own date.
                    Dim gDTE As Date = CDate(dm("tb1_NENDO"))
                    Dim m保険者コード As String
                    '   旧保険者コードにあげる。
                    m保険者コード = Refer("保険者マスタ", "OLDHCD", "TCD=" & dm("tb1_TCD") & " and " & "HCD=" & dm("tb1_HCD"))
                    ' An old code of "0" counts as none, so strhcd falls back to the row's current
                    ' HCD; for example, OLDHCD "0" with HCD 205 gives strhcd 205.
                    If m保険者コード = "0" Then
                        m保険者コード = ""
                    End If
                    Dim strhcd As String = IIf(m保険者コード <> "", m保険者コード, dm("tb1_HCD"))
                    ' DCNT is shared class state and is incremented before use, so each record
                    ' lands at the new index. Every array is grown with ReDim Preserve to keep one
                    ' index across ary and the key arrays; keys0 is resized but not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'ヘッダー部
                    strLine = ""
                    ' Takes the two characters at positions 5 and 6 of the GetWareki result; a
                    ' result shorter than seven characters makes Substring throw.
                    strLine = strLine & GetWareki(dm("tb1_NENDO")).Substring(5, 2)                    '1.年度 
                    strLine = strLine & "0000"        '2.保険者番号 
                    ' Int32.Parse followed by the "00" format pads the prefecture to two digits,
                    ' so 3 becomes "03"; values of 100 or more print three digits and lengthen the
                    ' line.
                    strLine = strLine & int32.Parse(dm("tb1_TCD")).ToString("00").ToString           '3.都道府県番号
                    ' strhcd, which may hold the old code, is padded to three digits, so 7 becomes
                    ' "007".
                    strLine = strLine & int32.Parse(strhcd).ToString("000").ToString               '4.保険者コード
                    strLine = strLine & "A "       '6.
                    strLine = strLine & "12"                         '5.表コード
                    strLine = strLine & "2"        '6.
                    ' These six digits come from the run date, not the data, so rerunning on
                    ' another day changes them.
                    strLine = strLine & Date.Today.ToString("yyMMdd").ToString         '7.年月日
                    ' In the benefit-type digit after this, IIf evaluates both branches, so the
                    ' DIV lookup runs even for HCD 0, 888 or 999, whose output is fixed to "0".
                    ' Adding 0 makes the looked-up value numeric before "0" formats it as a whole
                    ' number.
                    strLine = strLine & "0000"     '8.集計開始・終了年月
                    '９．給付の種類
                    strLine = strLine & IIf(dm("tb1_HCD") = 0 Or dm("tb1_HCD") = 888 Or dm("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dm("tb1_TCD") & " And " & "HCD" & "=" & dm("tb1_HCD")) + 0).ToString("0").ToString)

                    ' These spare areas are filled with blanks only.
                    strLine = strLine & "             "  '１０．予備
                    strLine = strLine & "             "  '１１．予備
                    ' Each of the fifteen amount fields that follow takes 13 characters: "0" for a
                    ' zero or positive value or "-" for a negative one, then the absolute value
                    ' padded to twelve digits. So -1234 gives "-000000001234" and 560 gives
                    ' "0000000000560". N0A166 to N0A171 are written only when the row's NENDO date
                    ' is on or after 20080101, and N0A172 to N0A180 only from 20180101; earlier
                    ' rows get thirteen zeros. Both yyyyMMdd strings have eight digits, so they
                    ' compare correctly as text.
                    strLine = strLine & "        "       '１２．予備
                    ' 029-033 介護給付費分保険料（第１号被保険者の介護保険料収納必要額）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A166") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A166"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A166"))).ToString("000000000000")), "0000000000000")
                    ' 034-038 地域支援事業費分保険料（第１号被保険者の介護保険料収納必要額）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A167") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A167"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A167"))).ToString("000000000000")), "0000000000000")
                    ' 039-043 保険料収納額（第１号被保険者分）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A168") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A168"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A168"))).ToString("000000000000")), "0000000000000")
                    ' 044-048特別徴収対象額(加入者数)（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A169") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A169"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A169"))).ToString("000000000000")), "0000000000000")
                    ' 049-053保険料収納額（特別徴収）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A170") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A170"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A170"))).ToString("000000000000")), "0000000000000")
                    ' 054-058普通徴収対象額(加入者数)（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20080101", IIf(dm("tb1_N0A171") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A171"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A171"))).ToString("000000000000")), "0000000000000")
                    ' 059-063保険料収納額（普通徴収）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A172") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A172"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A172"))).ToString("000000000000")), "0000000000000")
                    ' 064-068保険料収納額（特別徴収・本年度分）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A173") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A173"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A173"))).ToString("000000000000")), "0000000000000")
                    ' 069-073保険料収納額（特別徴収・滞納繰越分）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A174") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A174"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A174"))).ToString("000000000000")), "0000000000000")
                    ' 074-078保険料収納額（普通徴収・本年度分）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A175") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A175"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A175"))).ToString("000000000000")), "0000000000000")
                    ' 079-083保険料収納額（普通徴収・滞納繰越分）（単位：円）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A176") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A176"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A176"))).ToString("000000000000")), "0000000000000")
                    ' 084-088特別徴収額（本年度分）（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A177") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A177"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A177"))).ToString("000000000000")), "0000000000000")
                    ' 089-093特別徴収額（滞納繰越分）（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A178") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A178"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A178"))).ToString("000000000000")), "0000000000000")
                    ' 094-098普通徴収額（本年度分）（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A179") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A179"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A179"))).ToString("000000000000")), "0000000000000")
                    ' 099-103普通徴収額（滞納繰越分）（単位：人）
                    strLine = strLine & If(gDTE.ToString("yyyyMMdd") >= "20180101", IIf(dm("tb1_N0A180") >= 0, "0" & Math.Abs(Decimal.Parse(dm("tb1_N0A180"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dm("tb1_N0A180"))).ToString("000000000000")), "0000000000000")


                    ' KEY 1,年度　（データに振興が入っている可能性がある）
                    If mDte = #12:00:00 AM# Then
                        ' A null TUKI leaves mDte at the sentinel, so the year falls back to the
                        ' NENDO date; otherwise TUKI's year is used even when it differs from
                        ' NENDO.
                        keys1(DCNT) = gDTE.ToString("yyyy")
                    Else
                        keys1(DCNT) = mDte.ToString("yyyy")
                    End If

                    ' KEY 2,区分　KEY 3,都道府県番号 KEY 4,保険者番号 KEY 5, 表コード KEY 0分類コード
                    '   キー情報の生成
                    keys2(DCNT) = IIf(dm("tb1_HCD") = 0, "111", IIf(dm("tb1_HCD") = 999, "112", IIf(dm("tb1_HCD") = 888, "113", "211")))
                    ' keys2, set above, maps HCD 0 to "111", 999 to "112", 888 to "113" and every
                    ' other code to "211". keys3 and keys4 repeat the header's padded prefecture
                    ' and insurer codes, so keys4 also carries the old insurer code when one was
                    ' found.
                    keys3(DCNT) = int32.Parse(dm("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = int32.Parse(strhcd).ToString("000").ToString
                    ' This matches the "12" table code written into the header.
                    keys5(DCNT) = "12"
                    ' The finished line is stored at the same DCNT index as its keys.
                    ary(DCNT) = strLine

                Loop
            End If
            ' The jump to isEND still runs the Finally block, which disposes the reader before
            ' True is returned.
            GoTo isEND
        Catch ex As Exception
            ' A failure inside the Try, such as Int32.Parse on a non-numeric TCD or HCD, is
            ' rethrown with "DNAOS12 " prefixed and the original as inner exception. Records
            ' appended before the failure stay in the arrays.
            Throw New Exception("DNAOS12 " & ex.Message, ex)
        Finally
            If dm IsNot Nothing Then dm.Dispose()
        End Try
isEND:
        ' When no exception escapes, the result is True, whether or not any row was found.
        Return True
    End Function

End Class
End Namespace
