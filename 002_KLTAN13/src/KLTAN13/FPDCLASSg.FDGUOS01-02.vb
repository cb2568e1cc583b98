' Builds fixed-width 別表U records from the table 別表U, filtered by billing period, insurer number
' and prefecture code: FDGUOS01 builds medical records (data kind 01) and FDGUOS02 builds dental
' records (data kind 02). Both methods use the same query shape and record layout and differ only
' in which columns fill which of the fifteen 13-character amount slots. Each result row becomes
' one record string in the shared array ary, and its key values go into keys1 to keys5 at the same
' index, the shared counter DCNT. Neither method resets DCNT or the arrays, so rows from
' successive calls accumulate after earlier ones. HCD条件値 checks the insurer number before it is
' pasted unquoted into the SQL.
Imports KLTAN13.KLCONST
Imports KLTAN13.CAIRO_SOH

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '保険者番号を数字のみの値として返す
    Private Shared Function HCD条件値(ByVal 値 As String) As String
        ' NumberStyles.None accepts digits only, with no sign, spaces, separators or decimal
        ' point. So "012" passes, while "-12", " 12", "1.0", an empty string or a value past the
        ' Long range throw.
        Dim n As Long
        If Not Long.TryParse(値, System.Globalization.NumberStyles.None, System.Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("保険者番号が不正です", "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        End If
        ' The original text is returned rather than n, so leading zeros survive: "012" goes into
        ' the SQL as 012.
        Return 値
    End Function

    '　　　 別表U医科 　

    '別表U医科の本データ作成
    Public Function FDGUOS01(ByVal g開始年月 As String, ByVal g終了年月 As String,
                          ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened when
        ' ExecuteSql2 itself throws.
        Dim dr01 As Odbc.OdbcDataReader = Nothing
        Dim strSQLstring As String = ""
        Dim 出力値 As String = ""

        ' The tb1_* aliases are the names the loop reads back; NENDO and TUKI must convert to
        ' Date, and TCD and HCD must parse as integers.
        strSQLstring = "select "
        strSQLstring += " tb1.NENDO as tb1_NENDO"      '請求年月
        strSQLstring += ",tb1.TUKI as tb1_TUKI"      '請求年月
        strSQLstring += ",tb1.TCD as tb1_TCD"              '点数表の種別
        strSQLstring += ",tb1.HCD as tb1_HCD"              '保険者番号
        strSQLstring += ",tb1.U_1 as tb1_U_1"
        strSQLstring += ",tb1.U_2 as tb1_U_2"
        strSQLstring += ",tb1.U_3 as tb1_U_3"
        strSQLstring += ",tb1.U_4 as tb1_U_4"
        strSQLstring += ",tb1.U_5 as tb1_U_5"
        strSQLstring += " from 別表U as tb1 "
        '保険者
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Only the two period values sit inside quotes, each with its single quotes doubled. A
            ' row must have an HCD present in 保険者マスタ, and the HCD values 901 through 914 are
            ' always excluded.
            strSQLstring += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter plus a match on one insurer. HCD条件値 throws ArgumentException for
            ' anything but plain digits before the value is appended without quotes.
            strSQLstring += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                        & "   and " _
                        & "  tb1.HCD=" & HCD条件値(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads only the leading numeric part, so "13" gives TCD=13, "13x" also gives 13,
            ' and text with no leading digit gives TCD=0.
            strSQLstring += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' This is either overwritten with True after the loop or an exception leaves the method,
        ' so callers see True or an exception.
        FDGUOS01 = False
        Try

            ' The reader opened here is disposed in the Finally block whatever happens inside the
            ' loop.
            dr01 = db.ExecuteSql2(strSQLstring)
            ' An empty result leaves DCNT and the arrays untouched and still returns True.
            If dr01.HasRows = True Then
                While dr01.Read() = True
                    ' Implicit conversion to Date; a DBNull in TUKI or NENDO throws here and is
                    ' rethrown with the method prefix.
                    Dim t_保険診療開始日 As Date = dr01("tb1_TUKI")
                    Dim t_請求年月 As Date = dr01("tb1_NENDO")
                    ' DCNT is raised before use, so the new row lands at the new DCNT. All seven
                    ' arrays are grown to the same upper bound so their indexes stay aligned;
                    ' keys0 is resized but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    出力値 = ""
                    出力値 += GetWarekiYM(DateTime.Parse(dr01("tb1_NENDO"))).Substring(5, 2)
                    出力値 += GetWarekiYM(DateTime.Parse(dr01("tb1_TUKI"))).Substring(5, 4)
                    出力値 += Integer.Parse(dr01.Item("tb1_TCD")).ToString("00")      '点数表の種別
                    出力値 += Integer.Parse(dr01.Item("tb1_HCD")).ToString("000")      '保険者番号
                    ''レコード種別
                    出力値 += "U "
                    ''データ区分
                    出力値 += "01"
                    ''作成区分
                    出力値 += "1"
                    ''作成日時
                    出力値 += Date.Today.ToString("yyMMdd")
                    ''対象年月（和暦年月
                    出力値 += GetWarekiYM(HIdukeWA(dr01.Item("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    '保険者の都道府県番号
                    If (dr01("tb1_HCD") >= "001" And dr01("tb1_HCD") <= "887") Then
                        出力値 += Refer("保険者マスタ", "DIV", "TCD=" & dr01("tb1_TCD") & " and " & "HCD" & "=" & dr01("tb1_HCD"))    '都道府県番号'2022
                    Else
                        出力値 += " "
                    End If

                    出力値 += Space(13)
                    出力値 += Space(13)
                    出力値 += Space(8)

                    '通院
                    If dr01("tb1_U_1") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_1"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_1"))).ToString("000000000000")
                    End If

                    '訪問看護
                    If dr01("tb1_U_2") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_2"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_2"))).ToString("000000000000")
                    End If


                    '補装具
                    If dr01("tb1_U_3") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_3"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_3"))).ToString("000000000000")
                    End If

                    '歯科一般
                    If dr01("tb1_U_4") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_4"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_4"))).ToString("000000000000")
                    End If


                    '精神科専門
                    If dr01("tb1_U_5") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_5"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_5"))).ToString("000000000000")
                    End If

                    '薬剤
                    出力値 += "0000000000000"

                    '一般
                    出力値 += "0000000000000"

                    '療養病棟
                    出力値 += "0000000000000"

                    '医療延長病棟
                    出力値 += "0000000000000"

                    '経過型老健等
                    出力値 += "0000000000000"

                    '経過施設入所者（基本施設入所療養費を除く／が対象外
                    出力値 += "0000000000000"

                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"

                    ' ''データ区分ごとの単位数情報（ＫｅｙにＣｏｕｎｔＩｄを指定する
                    '単位数合計
                    If IsDBNull(t_保険診療開始日) Then
                        keys1(DCNT) = t_請求年月.ToString("yyyy")       '診療
                    Else
                        ' keys1 is the four-digit year of the TUKI date.
                        keys1(DCNT) = t_保険診療開始日.ToString("yyyy")
                    End If
                    ' The keys repeat the record's identifying fields: the fixed "8U0", the same
                    ' two-digit TCD and three-digit HCD written into the record text, and the data
                    ' kind 01.
                    keys2(DCNT) = "8U0"    'レコード種別
                    keys3(DCNT) = Integer.Parse(dr01("tb1_TCD")).ToString("00")      '点数表の種別
                    keys4(DCNT) = Integer.Parse(dr01("tb1_HCD")).ToString("000")      '保険者番号
                    keys5(DCNT) = "01"          'データ区分

                    ' Record layout: 2 characters from the NENDO 和暦 string, 4 from TUKI, TCD, HCD,
                    ' "U ", "01", "1", today as yyMMdd, 4 characters for the target month, then
                    ' the prefecture field. That field is DIV from 保険者マスタ via Refer when HCD lies
                    ' in 001–887, else one space. Then come 34 blanks and fifteen 13-character
                    ' amounts, slots 1–5 from U_1–U_5 and the rest zero. With a one-character
                    ' prefecture field the record is 256 characters long.
                    ary(DCNT) = 出力値
                End While

            End If

        Catch ex As Exception
            ' Wraps any failure, including a parse error on a single row, with the method name and
            ' keeps the original as InnerException. Records appended before the failure stay in
            ' the arrays, and DCNT stays advanced past the slot of the failing row.
            Throw New Exception("FDGUOS01 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is closed even when a row fails to
            ' parse.
            If dr01 IsNot Nothing Then
                dr01.Dispose()
            End If
        End Try

        ' Reached only when every row has been appended.
        FDGUOS01 = True

    End Function
    '別表U歯科の本データ作成
    Public Function FDGUOS02(ByVal g開始年月 As String, ByVal g終了年月 As String,
                          ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr01 As Odbc.OdbcDataReader = Nothing
        Dim strSQLstring As String = ""
        Dim 出力値 As String = ""

        ' Selects U_21 and U_26 to U_30 instead of the medical columns. The WHERE clause built
        ' below is the same as in FDGUOS01, including the exclusion of 901–914 and the unquoted
        ' insurer number.
        strSQLstring = "select "
        strSQLstring += " tb1.NENDO as tb1_NENDO"      '請求年月
        strSQLstring += ",tb1.TUKI as tb1_TUKI"      '請求年月
        strSQLstring += ",tb1.TCD as tb1_TCD"              '点数表の種別
        strSQLstring += ",tb1.HCD as tb1_HCD"              '保険者番号
        strSQLstring += ",tb1.U_21 as tb1_U_21"
        strSQLstring += ",tb1.U_26 as tb1_U_26"
        strSQLstring += ",tb1.U_27 as tb1_U_27"
        strSQLstring += ",tb1.U_28 as tb1_U_28"
        strSQLstring += ",tb1.U_29 as tb1_U_29"
        strSQLstring += ",tb1.U_30 as tb1_U_30"
        strSQLstring += " from 別表U as tb1 "
        '保険者
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQLstring += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' As in FDGUOS01, a non-digit insurer number throws ArgumentException here, before any
            ' query runs, and leaves DCNT and the arrays untouched.
            strSQLstring += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                        & "   and " _
                        & "  tb1.HCD=" & HCD条件値(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQLstring += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' As in FDGUOS01, the caller sees True or an exception, never a returned False.
        FDGUOS02 = False
        Try

            dr01 = db.ExecuteSql2(strSQLstring)
            If dr01.HasRows = True Then
                ' Each row is handled independently; nothing carries from one row to the next
                ' except DCNT and the arrays.
                While dr01.Read() = True
                    Dim t_保険診療開始日 As Date = dr01("tb1_TUKI")
                    Dim t_請求年月 As Date = dr01("tb1_NENDO")
                    ' Because DCNT is shared, dental rows are appended after any medical rows
                    ' FDGUOS01 or earlier calls left, not from the start of the arrays.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    出力値 = ""
                    出力値 += GetWarekiYM(DateTime.Parse(dr01("tb1_NENDO"))).Substring(5, 2)
                    出力値 += GetWarekiYM(DateTime.Parse(dr01("tb1_TUKI"))).Substring(5, 4)
                    出力値 += Integer.Parse(dr01.Item("tb1_TCD")).ToString("00")      '点数表の種別
                    出力値 += Integer.Parse(dr01.Item("tb1_HCD")).ToString("000")      '保険者番号
                    ''レコード種別
                    出力値 += "U "
                    ''データ区分
                    出力値 += "02"
                    ''作成区分
                    出力値 += "1"
                    ''作成日時
                    出力値 += Date.Today.ToString("yyMMdd")
                    ''対象年月（和暦年月
                    出力値 += GetWarekiYM(HIdukeWA(dr01.Item("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    '保険者の都道府県番号
                    If (dr01("tb1_HCD") >= "001" And dr01("tb1_HCD") <= "887") Then
                        出力値 += Refer("保険者マスタ", "DIV", "TCD=" & dr01("tb1_TCD") & " and " & "HCD" & "=" & dr01("tb1_HCD"))    '都道府県番号'2022
                    Else
                        出力値 += " "
                    End If

                    出力値 += Space(13)
                    出力値 += Space(13)
                    出力値 += Space(8)

                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"

                    '実施日数
                    If dr01("tb1_U_21") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_21"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_21"))).ToString("000000000000")
                    End If

                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"
                    出力値 += "0000000000000"

                    '管理料
                    If dr01("tb1_U_26") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_26"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_26"))).ToString("000000000000")
                    End If

                    '投薬
                    If dr01("tb1_U_27") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_27"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_27"))).ToString("000000000000")
                    End If


                    '注射
                    If dr01("tb1_U_28") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_28"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_28"))).ToString("000000000000")
                    End If

                    'リハ
                    If dr01("tb1_U_29") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_29"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_29"))).ToString("000000000000")
                    End If


                    '処置
                    If dr01("tb1_U_30") >= 0 Then        '20116/10/7 
                        出力値 += "0" & Math.Abs(Decimal.Parse(dr01("tb1_U_30"))).ToString("000000000000")
                    Else
                        出力値 += "-" & Math.Abs(Decimal.Parse(dr01("tb1_U_30"))).ToString("000000000000")
                    End If

                    ' ''データ区分ごとの単位数情報（ＫｅｙにＣｏｕｎｔＩｄを指定する
                    '単位数合計
                    If IsDBNull(t_保険診療開始日) Then
                        keys1(DCNT) = t_請求年月.ToString("yyyy")       '診療
                    Else
                        ' keys1 is the four-digit year of the TUKI date, as in FDGUOS01.
                        keys1(DCNT) = t_保険診療開始日.ToString("yyyy")
                    End If
                    ' "8U0" is the same record-kind key as for medical records; only keys5 and the
                    ' data kind in the record text tell the two apart.
                    keys2(DCNT) = "8U0"    'レコード種別
                    keys3(DCNT) = Integer.Parse(dr01("tb1_TCD")).ToString("00")      '点数表の種別
                    keys4(DCNT) = Integer.Parse(dr01("tb1_HCD")).ToString("000")      '保険者番号
                    ' Data kind 02 matches the "02" in the record text and separates dental
                    ' records from medical ones that share the same TCD and HCD keys.
                    keys5(DCNT) = "02"          'データ区分

                    ' Each amount is a sign character, "0" for zero or positive and "-" for
                    ' negative, followed by the absolute value in 12 digits: -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056". Dental slots 1–5 and 7–10
                    ' are zero, slot 6 is U_21 and slots 11–15 are U_26 to U_30. An amount of
                    ' 10^12 or more gets a 13th digit and lengthens the record.
                    ary(DCNT) = 出力値
                End While

            End If

        Catch ex As Exception
            ' Same wrapping as FDGUOS01, with this method's name as the prefix, so a caller can
            ' tell from the message which record kind failed.
            Throw New Exception("FDGUOS02 " & ex.Message, ex)
        Finally
            ' The reader is released here whether the loop finished or threw.
            If dr01 IsNot Nothing Then
                dr01.Dispose()
            End If
        End Try

        ' Reached only after every dental row has been appended at its own DCNT index.
        FDGUOS02 = True

    End Function

End Class
End Namespace
