' Three methods in the same pattern select rows of 入所老人 and turn each one into a fixed-width text
' line. The rows are limited to a TUKI range, to insurers present in 保険者マスタ, to DIV=1 and to a
' minimum NENDO, and can optionally be narrowed to one insurer and one prefecture code. Each line
' is appended to the class-level array ary, and the arrays keys1 to keys5 receive key values at
' the same index; the shared counter DCNT advances once per row. Nothing here resets DCNT or the
' arrays, so calling several of these methods one after another collects their rows in call order.
' The methods differ in the item code written into the line and into keys5 (06, 07, 08) and in the
' NENDO lower bound, and only FDGWOS073 fills one total field from column W97.
Imports KLTAN13.FPDCLASS
Imports KLTAN13.CMCLASS
Imports KLTAN13.MenuClass
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Builds one item-code 06 line per matching row. TUKI is bounded inclusively by g開始年月 and
    ''' g終了年月 through BETWEEN. An empty insurer number drops the HCD equality, and an empty
    ''' prefecture number drops the TCD filter.
    ''' </summary>
    Public Function FDGWOS062(ByVal g開始年月 As String,
                              ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' dr starts as Nothing so the Finally block can tell whether a reader was ever obtained
        ' before disposing it.
        Dim dr As Odbc.OdbcDataReader
        dr = Nothing
        Dim S As String = ""
        Dim w_line As String = ""
        Dim dt As Date
        Dim w1 As Date

        ' The columns are aliased with a tb1_ prefix, and the reader below is indexed by those
        ' alias names rather than by the raw column names.
        S = "select "
        S += " tb1.NENDO as tb1_NENDO"
        S += ",tb1.TUKI as tb1_TUKI"
        S += ",tb1.TCD as tb1_TCD"
        S += ",tb1.HCD as tb1_HCD"
        S += " from 入所老人 as tb1 "
        ' With no insurer given, every insurer found in 保険者マスタ is kept except the fourteen literal
        ' codes 901 to 914. The other branch builds the same clause and adds an equality on HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Each range bound is wrapped in single quotes with any embedded single quote doubled,
            ' so a quote in the input cannot close the literal early.
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & " " _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2003" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        Else
            ' CLng runs while the SQL is still being built, before the Try, so a non-numeric
            ' insurer number reaches the caller as a conversion error without the method-name
            ' prefix. A value such as "12" is inserted unquoted as 12.
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & "   " & " and " _
                & " " & " tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2003" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        End If
        ' Val turns a non-numeric prefecture string into 0 instead of failing, so such input
        ' filters on TCD=0, while "13" becomes TCD=13.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            S += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGWOS062 = False
        Try
            dr = db.ExecuteSql2(S)
            ' When nothing matches, the loop never runs, DCNT and the arrays stay as they were,
            ' and the method still returns True.
            If dr.HasRows Then
                While dr.Read = True
                    ' dt and w1 are Date values converted from TUKI and NENDO. A DBNull in either
                    ' column fails this conversion and goes to the Catch.
                    dt = dr("tb1_TUKI")
                    w1 = dr("tb1_NENDO") '年度
                    ' DCNT is advanced before the arrays grow. ReDim Preserve to upper bound DCNT
                    ' then creates exactly the slot this row fills and keeps the entries from
                    ' earlier rows and earlier calls.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The line is built left to right: characters 5-6 of GetWarekiYM for NENDO,
                    ' characters 5-8 of GetWarekiYM for TUKI, the two-digit TCD, the three-digit
                    ' HCD, "W ", the item code, the volume digit "1" and today's date as yyMMdd.
                    w_line = ""
                    '対象年度
                    w_line = w_line & GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2)
                    '診療年月
                    w_line = w_line & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    Dim itcd10 As Integer = Integer.Parse(dr("tb1_TCD"))
                    ' ToString("00") pads the code to two digits, so a TCD of 7 becomes "07".
                    ' Integer.Parse rejects a non-numeric column value, and that error surfaces
                    ' through the Catch.
                    w_line = w_line & itcd10.ToString("00")
                    '保険者番号
                    Dim ihcd10 As Integer = Integer.Parse(dr("tb1_HCD"))
                    ' HCD is padded the same way, so 12 becomes "012". A value above 999 would
                    ' widen this field past three characters and shift every later field.
                    w_line = w_line & ihcd10.ToString("000")
                    '特定コード"W"
                    w_line = w_line & "W "
                    '項目コード
                    w_line = w_line & "06"
                    '分冊番号
                    w_line = w_line & "1"
                    'データ作成年月日(西暦年月日)
                    w_line = w_line & System.DateTime.Today.ToString("yyMMdd")

                    '退去の基準日(西暦年月)
                    Dim str20020601 As String = "20020601"
                    ' Both sides are eight-digit yyyyMMdd strings, so the string comparison orders
                    ' them the same way as the dates. A TUKI on or after the constant's day takes
                    ' the -3 offset, and any earlier day takes the -2 offset.
                    If Not (dt.ToString("yyyyMMdd") < str20020601) Then
                        ' Only characters 5 to 8 of GetWarekiYM's result for the HIdukeWA value
                        ' are kept, the same four-character slice used for TUKI above.
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    Else
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    End If
                    ' For an HCD between "001" and "887" inclusive, the DIV column of the 保険者マスタ
                    ' row matching this TCD and HCD is appended through Refer. Any other HCD
                    ' contributes a single space.
                    w_line = w_line & If(dr("tb1_HCD") >= "001" _
                         And dr("tb1_HCD") <= "887", _
                         Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    '入所終了後使用
                    w_line = w_line & Space(13)
                    '決定点数計
                    w_line = w_line & Space(13)

                    ' After the two 13-space fields and this 8-space field come fifteen
                    ' 13-character zero fields, 195 characters in all, none of which depend on the
                    ' row here.
                    w_line = w_line & Space(8)
                    '入所期間集計欄 月数(1)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 入所期間の日数(2)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(3)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(4)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(5)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(6)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(7)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(8)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(9)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(10)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(11)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(12)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(13)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(14)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(15)
                    w_line = w_line & "0000000000000"   '入所後使用

                    '中表示単位の項目を設定
                    If IsDBNull(dt) Then
                        keys1(DCNT) = w1.ToString("yyyy")
                    Else
                        ' keys1 takes the four-digit year of the TUKI date, formatted from dt.
                        keys1(DCNT) = dt.ToString("yyyy")
                    End If
                    ' Month and year are cut from the yyyyMMdd text at offsets 4 and 0. A TUKI in
                    ' month 04 or 05 whose year differs from the NENDO year gets "4W0", and the
                    ' same month with matching years, or any other month, gets "7W0".
                    If (dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                        dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                        w1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> dt.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        keys2(DCNT) = "4W0"
                    Else
                        keys2(DCNT) = "7W0"
                    End If
                    ' keys3 and keys4 repeat the padded TCD and HCD already written into the line,
                    ' so each entry can be grouped by prefecture and insurer without parsing ary.
                    Dim itcd As Integer = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = itcd.ToString("00")
                    Dim ihcd As Integer = Integer.Parse(dr("tb1_HCD"))
                    keys4(DCNT) = ihcd.ToString("000")
                    ' keys5 carries the same item code that was embedded in the line.
                    keys5(DCNT) = "06"

                    ' The finished line goes into the same index as its keys, which keeps ary
                    ' aligned with every key array.
                    ary(DCNT) = w_line
                End While
            End If
        Catch ex As Exception
            ' Any failure from the query, a conversion or a Parse is rethrown with the method name
            ' prefixed and the original kept as the inner exception. Rows finished before the
            ' failure stay in the shared arrays.
            Throw New Exception(" FDGWOS062 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                ' Disposing the reader in Finally releases it on both the normal and the failing
                ' path.
                dr.Dispose()
            End If
        End Try

        ' True is returned whenever the method gets this far, so failures reach callers only as
        ' exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Follows the same flow as FDGWOS062, with item code 07, a later NENDO lower bound, and the
    ''' extra column W97, which fills the seventh total field while the other fourteen stay zero.
    ''' </summary>
    Public Function FDGWOS073(ByVal g開始年月 As String,
                              ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader
        dr = Nothing
        Dim S As String = ""
        Dim w_line As String = ""
        Dim dt As Date
        Dim w1 As Date

        S = "select "
        S += " tb1.NENDO as tb1_NENDO"
        S += ",tb1.TUKI as tb1_TUKI"
        S += ",tb1.TCD as tb1_TCD"
        S += ",tb1.HCD as tb1_HCD"
        ' W97 is selected only in this method. It is read once per row, when the seventh total
        ' field is formatted.
        S += ",tb1.W97 as tb1_W97"
        S += " from 入所老人 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & " " _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2008" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        Else
            ' Same clause as FDGWOS062's insurer branch; CLng again runs outside the Try.
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & "   " & " and " _
                & " " & " tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2008" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            S += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGWOS073 = False
        Try
            ' As above, the reader returned here is the only resource held, and Finally releases
            ' it.
            dr = db.ExecuteSql2(S)
            If dr.HasRows Then
                While dr.Read = True
                    dt = dr("tb1_TUKI")
                    w1 = dr("tb1_NENDO") '年度
                    ' DCNT continues from whatever earlier calls left, so these rows are appended
                    ' after theirs.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    w_line = ""
                    '対象年度
                    w_line = w_line & GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2)
                    '診療年月
                    w_line = w_line & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    Dim itcd10 As Integer = Integer.Parse(dr("tb1_TCD"))
                    w_line = w_line & itcd10.ToString("00")
                    '保険者番号
                    Dim ihcd10 As Integer = Integer.Parse(dr("tb1_HCD"))
                    w_line = w_line & ihcd10.ToString("000")
                    '特定コード"W"
                    w_line = w_line & "W "
                    '項目コード
                    w_line = w_line & "07"
                    '分冊番号
                    w_line = w_line & "1"
                    'データ作成年月日(西暦年月日)
                    w_line = w_line & System.DateTime.Today.ToString("yyMMdd")
                    '退去の基準日(西暦年月)
                    Dim str20020601 As String = "20020601"
                    ' Same choice of -3 or -2 offset by comparing eight-digit yyyyMMdd strings
                    ' against the constant.
                    If Not (dt.ToString("yyyyMMdd") < str20020601) Then
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    Else
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    End If
                    ' The DIV lookup through Refer runs once per row for an HCD between "001" and
                    ' "887", and any other HCD gives a single space.
                    w_line = w_line & If(dr("tb1_HCD") >= "001" _
                         And dr("tb1_HCD") <= "887", _
                         Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    '入所終了後使用
                    w_line = w_line & Space(13)
                    w_line = w_line & Space(13)

                    ' After these 8 spaces come six zero fields, the W97 field and eight more zero
                    ' fields, fifteen fields of 13 characters each.
                    w_line = w_line & Space(8)
                    '入所期間集計欄 入所者の人数(1)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 入所期間の日数(2)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(3)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(4)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(5)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(6)
                    w_line = w_line & "0000000000000"
                    ' Zero and positive values get a leading "0" and negatives a "-", followed by
                    ' the absolute value padded to twelve digits, so 1234 becomes "0000000001234"
                    ' and -1234 becomes "-000000001234". The format has no decimal point, so any
                    ' fraction is rounded to a whole number, and a value over twelve digits would
                    ' widen the field.
                    If dr("tb1_W97") >= 0 Then
                        w_line = w_line & "0" & Math.Abs(Decimal.Parse(dr("tb1_W97"))).ToString("000000000000")
                    Else
                        w_line = w_line & "-" & Math.Abs(Decimal.Parse(dr("tb1_W97"))).ToString("000000000000")
                    End If
                    '入所期間集計欄 不要(8)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(9)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(10)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(11)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(12)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(13)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(14)
                    w_line = w_line & "0000000000000"
                    '入所期間集計欄 不要(15)
                    w_line = w_line & "0000000000000"
                    '中表示単位の項目を設定
                    If IsDBNull(dt) Then
                        keys1(DCNT) = w1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt.ToString("yyyy")
                    End If
                    ' Same rule as FDGWOS062: month 04 or 05 with differing TUKI and NENDO years
                    ' gives "4W0", and everything else gives "7W0".
                    If (dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                        dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                        w1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> dt.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        keys2(DCNT) = "4W0"
                    Else
                        keys2(DCNT) = "7W0"
                    End If
                    Dim itcd As Integer = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = itcd.ToString("00")
                    Dim ihcd As Integer = Integer.Parse(dr("tb1_HCD"))
                    keys4(DCNT) = ihcd.ToString("000")
                    ' keys5 is "07" to match this method's item code.
                    keys5(DCNT) = "07"

                    ary(DCNT) = w_line
                End While
            End If
        Catch ex As Exception
            ' The method name in the message tells callers which of the three builders failed.
            Throw New Exception(" FDGWOS073 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' As in FDGWOS062, True means the loop completed, and errors arrive only as exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Matches FDGWOS062 in filters, NENDO lower bound and layout, including all fifteen zero total
    ''' fields. The difference is that the item code and keys5 are 08.
    ''' </summary>
    Public Function FDGWOS082(ByVal g開始年月 As String,
                              ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader
        dr = Nothing
        Dim S As String = ""
        Dim w_line As String = ""
        Dim dt As Date
        Dim w1 As Date

        S = "select "
        S += " tb1.NENDO as tb1_NENDO"
        S += ",tb1.TUKI as tb1_TUKI"
        S += ",tb1.TCD as tb1_TCD"
        S += ",tb1.HCD as tb1_HCD"
        S += " from 入所老人 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & " " _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2003" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        Else
            ' CLng on the insurer number again runs before the Try, so bad input fails without the
            ' method-name prefix.
            S = S & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                & "' and '" & Replace(g終了年月, "'", "''") _
                & "'" _
                & " and " _
                & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD)" _
                & "   " & " and " _
                & " " & " tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')" _
                & "   " & " and " _
                & " " & " tb1.DIV=1 " _
                & " " & " and tb1.NENDO >= '" & "2003" & "/" & "01" & "/" & "01" & "'"
            'テスト用表示日付制限
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val makes a non-numeric prefecture string filter on TCD=0 rather than raise an
            ' error.
            S += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGWOS082 = False
        Try
            dr = db.ExecuteSql2(S)
            If dr.HasRows Then
                While dr.Read = True
                    dt = dr("tb1_TUKI")
                    w1 = dr("tb1_NENDO") '年度
                    ' The counter is shared with the other two methods, so the entries from 06, 07
                    ' and 08 interleave only in the order the methods are called.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    w_line = ""
                    '対象年度
                    w_line = w_line & GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2)
                    '診療年月
                    w_line = w_line & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    Dim itcd10 As Integer = Integer.Parse(dr("tb1_TCD"))
                    ' TCD and HCD are padded to two and three digits, as in the other methods, so
                    ' every line keeps the same column positions.
                    w_line = w_line & itcd10.ToString("00")
                    '保険者番号
                    Dim ihcd10 As Integer = Integer.Parse(dr("tb1_HCD"))
                    w_line = w_line & ihcd10.ToString("000")
                    '特定コード"W"
                    w_line = w_line & "W "
                    '項目コード
                    w_line = w_line & "08"
                    '分冊番号
                    w_line = w_line & "1"
                    'データ作成年月日(西暦年月日)
                    w_line = w_line & System.DateTime.Today.ToString("yyMMdd")
                    '退去の基準日(西暦年月)
                    Dim str20020601 As String = "20020601"
                    If Not (dt.ToString("yyyyMMdd") < str20020601) Then
                        ' The choice between the -3 and -2 offsets follows the same eight-digit
                        ' string comparison as in the other methods.
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    Else
                        w_line = w_line & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    End If
                    w_line = w_line & If(dr("tb1_HCD") >= "001" _
                         And dr("tb1_HCD") <= "887", _
                         Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    '入所終了後使用
                    w_line = w_line & Space(13)

                    '外泊期間等の点数計
                    w_line = w_line & Space(13)

                    ' This is the 8-space field, followed by the fifteen 13-character zero fields.
                    w_line = w_line & Space(8)
                    '入所期間集計欄 入所者の人数(1)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 入所期間の日数(2)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(3)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(4)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(5)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(6)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(7)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(8)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(9)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(10)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(11)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(12)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(13)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(14)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '入所期間集計欄 不要(15)
                    w_line = w_line & "0000000000000"   '入所後使用
                    '中表示単位の項目を設定
                    If IsDBNull(dt) Then
                        keys1(DCNT) = w1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt.ToString("yyyy")
                    End If
                    ' "4W0" applies only to months 04 and 05 whose year differs from NENDO's, and
                    ' otherwise the key is "7W0".
                    If (dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                        dt.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                        w1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> dt.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        keys2(DCNT) = "4W0"
                    Else
                        keys2(DCNT) = "7W0"
                    End If
                    Dim itcd As Integer = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = itcd.ToString("00")
                    Dim ihcd As Integer = Integer.Parse(dr("tb1_HCD"))
                    keys4(DCNT) = ihcd.ToString("000")
                    ' keys5 is "08", matching the item code written into the line.
                    keys5(DCNT) = "08"

                    ary(DCNT) = w_line
                End While
            End If
        Catch ex As Exception
            ' Prefixes this method's name, keeps the original exception inner, and leaves already
            ' appended rows in place.
            Throw New Exception(" FDGWOS082 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Returns True once every row has been appended, including when no row matched.
        Return True
    End Function
End Class
End Namespace
