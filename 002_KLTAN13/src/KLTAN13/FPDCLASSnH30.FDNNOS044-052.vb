' Builds fixed-width text records from the 別表N年 table for a range of NENDO values, optionally
' narrowed to one prefecture code (TCD) and one insurer code (HCD), and appends them to arrays
' held by the class. Both functions apply the same filter. For each row they grow ary and keys0 to
' keys5 by one slot at the new DCNT index, then store the record in ary and its key values in
' keys1 to keys5. Neither function resets DCNT, so successive calls add to what earlier calls
' left. The two layouts differ only in the title code (04 or 05) and in which columns fill the
' fifteen 13-character amount fields.
Imports KLTAN13.FPDCLASS
Imports KLTAN13.FPDCLASS.CULQUERY
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every matching row is appended, including when none match. Any failure
    ''' inside the query or the loop is rethrown with the method name in front, so the False set
    ''' below is never what a caller receives.
    ''' </summary>
    Public Function FDNNOS044(ByVal g開始年度 As String, ByVal g終了年度 As String,
                                 ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim hReader As OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim data As String = ""

        ' Columns are aliased with a tb1_ prefix and every later reader lookup uses those aliases,
        ' so a renamed alias must be changed in both places.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.N_46A as tb1_N_46A"
        sql += ",tb1.N_47A as tb1_N_47A"
        sql += ",tb1.N_48A as tb1_N_48A"
        sql += ",tb1.N_111 as tb1_N_111"
        sql += ",tb1.N_112 as tb1_N_112"
        sql += ",tb1.N_113 as tb1_N_113"
        sql += ",tb1.N_114 as tb1_N_114"
        sql += ",tb1.N_115 as tb1_N_115"
        sql += ",tb1.N_116 as tb1_N_116"
        sql += " from 別表N年 as tb1 "

        ' With no insurer code, the filter keeps rows in the year range whose HCD exists in 保険者マスタ
        ' and lies outside 901 to 914. The year bounds are quoted strings with single quotes
        ' doubled so they stay inside the literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " +
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " +
                   "  EXISTS(SELECT " +
                   " HCD " +
                   " FROM " +
                   " 保険者マスタ " +
                   " WHERE " +
                   " HCD " +
                   " =   tb1.HCD)" +
                   " and " +
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" +
                   " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" +
                   " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Integer.Parse runs here, before the Try block, so a non-numeric insurer code such as
            ' "A1" throws a plain FormatException without the method-name prefix, while "012"
            ' becomes the unquoted literal 12.
            sql += " where " +
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " +
                   "  EXISTS(SELECT " +
                   " HCD " +
                   " FROM " +
                   " 保険者マスタ " +
                   " WHERE " +
                   " HCD " +
                   " =   tb1.HCD) " +
                   "  and  " +
                   " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(Globalization.CultureInfo.InvariantCulture) & " and " +
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" +
                   " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" +
                   " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val reads leading digits, so "13" and "13x" both filter on TCD=13, and a value with no
        ' leading digits filters on TCD=0. An empty string skips the condition.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS044 = False

        Try
            hReader = db.ExecuteSql2(sql, -1)

            ' Leaving the Try block by GoTo still runs the Finally block, so the reader is
            ' disposed before EXIT0 sets the result to True.
            If Not hReader.HasRows Then
                GoTo EXIT0
            End If

            Do While hReader.Read()
                ' NENDO must convert to Date. This value supplies the year key and decides the 116
                ' field: N_116 is written only when its yyyyMMdd text sorts before 20120101
                ' (2011-04-01 gives 20110401) and 区分 is 0, 2 or 5; otherwise thirteen zeros go
                ' there.
                Dim 年度 As Date = hReader("tb1_NENDO")
                ' DCNT is incremented before the ReDim Preserve calls, so each array grows to
                ' DCNT+1 elements and the new row lands at index DCNT. keys0 is resized to stay
                ' aligned with the others but gets no value here.
                DCNT += 1
                ReDim Preserve ary(DCNT)      'データ
                ReDim Preserve keys0(DCNT)      '和暦
                ReDim Preserve keys1(DCNT)      '西暦
                ReDim Preserve keys2(DCNT)      '帳票名
                ReDim Preserve keys3(DCNT)      '都道府県
                ReDim Preserve keys4(DCNT)      '保険者コード
                ReDim Preserve keys5(DCNT)      '繰入金

                data = ""
                ' The record starts with the two characters at positions 5 and 6 of the
                ' GetWarekiYM result, then a four-zero filler, then TCD padded to two digits (1
                ' becomes 01) and HCD padded to three (7 becomes 007).
                data += GetWarekiYM(DateTime.Parse(hReader("tb1_NENDO"))).Substring(5, 2)
                data += "0000"      '市町村内記号　ダミー
                data += Integer.Parse(hReader("tb1_TCD")).ToString("00")
                data += Integer.Parse(hReader("tb1_HCD")).ToString("000")
                'タイトル
                data += If(hReader("tb1_区分") = 2, "N2", If(hReader("tb1_区分") = 3, "N3", If(hReader("tb1_区分") = 4, "N4", If(hReader("tb1_区分") = 5, "N5", "N "))))
                ' The title part is N2 to N5 for 区分 2 to 5 and "N " for any other value, followed
                ' by code 04, which keys5 also stores so record and key match.
                data += "04"                                   'タイトル　別表N
                data += "2"                                    '別表N帳票ID
                ' Today's date is written into every record, so output from the same data differs
                ' between days.
                data += Date.Today.ToString("yyMMdd")          '作成年月日
                data += "0000"      '市町村内記号
                ' For HCD from 001 to 887, Refer supplies the DIV column of the 保険者マスタ row with
                ' the same TCD and HCD; other codes get one space. The result is appended
                ' unpadded, so the offsets of all later fields depend on its length.
                data += If(hReader("tb1_HCD") >= "001" And hReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & hReader("tb1_TCD") & " AND " & "HCD" & "=" & hReader("tb1_HCD")), " ")
                ' These blank fields (13, 13 and 8 spaces) hold the fixed column positions of the
                ' layout.
                data += "             "       '市町村データ
                data += "             "       '行政区データ
                ' Each following amount field is 13 characters: a sign character (0 for zero or
                ' positive, - for negative), then the absolute value as twelve digits. So -1234
                ' becomes -000000001234 and 5678 becomes 0000000005678. A magnitude of 10^12 or
                ' more yields extra digits and lengthens the record. Fields with no source column
                ' get thirteen zeros, giving fifteen amount fields in all.
                data += "        "            '保険者印
                '46A
                data += If(hReader("tb1_N_46A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_46A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_46A"))).ToString("000000000000"))
                '47A
                data += If(hReader("tb1_N_47A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_47A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_47A"))).ToString("000000000000"))
                '48A
                data += If(hReader("tb1_N_48A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_48A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_48A"))).ToString("000000000000"))
                '返還金額
                data += "0000000000000"
                '償還金額
                data += "0000000000000"
                '111
                data += If(hReader("tb1_N_111") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_111"))).ToString("000000000000"))
                '112
                data += If(hReader("tb1_N_112") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_112"))).ToString("000000000000"))
                '113
                data += If(hReader("tb1_N_113") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_113"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_113"))).ToString("000000000000"))
                '114
                data += If(hReader("tb1_N_114") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_114"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_114"))).ToString("000000000000"))
                '115
                data += If(hReader("tb1_N_115") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_115"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_115"))).ToString("000000000000"))
                '116
                data += If(年度.ToString("yyyyMMdd") < "20120101", If(hReader("tb1_区分") = 0 Or hReader("tb1_区分") = 2 Or hReader("tb1_区分") = 5, If(hReader("tb1_N_116") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_116"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_116"))).ToString("000000000000")), "0000000000000"), "0000000000000")
                '121
                data += "0000000000000"
                '122
                data += "0000000000000"
                '126
                data += "0000000000000"
                '127
                data += "0000000000000"

                ' Each key array stores its value at the same index as the record in ary:
                ' Gregorian year, form code, two-digit TCD, three-digit HCD and title code.
                keys1(DCNT) = 年度.ToString("yyyy")
                ' The form code is 4N plus the 区分 digit, with 4N0 wherever the title is "N ". For
                ' example, 区分 3 gives title N3 and key 4N3.
                keys2(DCNT) = If(hReader("tb1_区分") = 2, "4N2", If(hReader("tb1_区分") = 3, "4N3", If(hReader("tb1_区分") = 4, "4N4", If(hReader("tb1_区分") = 5, "4N5", "4N0"))))
                keys3(DCNT) = Integer.Parse(hReader("tb1_TCD")).ToString("00")
                keys4(DCNT) = Integer.Parse(hReader("tb1_HCD")).ToString("000")
                keys5(DCNT) = "04"
                ary(DCNT) = data              'データ
            Loop

        Catch ex As Exception
            ' The original exception is kept as InnerException and the method name leads the
            ' message, so a caller running several of these functions can tell which one failed.
            Throw New Exception("FDNNOS044 " + ex.Message, ex)
        Finally
            ' The reader is disposed on every exit path, including the no-rows jump and a rethrown
            ' exception.
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
EXIT0:
        FDNNOS044 = True

    End Function

    ''' <summary>
    ''' Produces the title-05 variant of the record from columns N_61A to N_64A. Query, filters,
    ''' keys and layout follow FDNNOS044, except that no date rule applies to any amount.
    ''' </summary>
    Public Function FDNNOS052(ByVal g開始年度 As String, ByVal g終了年度 As String,
                                 ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim hReader As OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim data As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        ' Only the four amount columns differ from FDNNOS044's select list, and the header and key
        ' fields read the same aliases.
        sql += ",tb1.N_61A as tb1_N_61A"
        sql += ",tb1.N_62A as tb1_N_62A"
        sql += ",tb1.N_63A as tb1_N_63A"
        sql += ",tb1.N_64A as tb1_N_64A"
        sql += " from 別表N年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " +
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " +
                   "  EXISTS(SELECT " +
                   " HCD " +
                   " FROM " +
                   " 保険者マスタ " +
                   " WHERE " +
                   " HCD " +
                   " =   tb1.HCD)" +
                   " and " +
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" +
                   " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" +
                   " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is parsed outside the Try block here as well, so a non-numeric
            ' value escapes unwrapped.
            sql += " where " +
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " +
                   "  EXISTS(SELECT " +
                   " HCD " +
                   " FROM " +
                   " 保険者マスタ " +
                   " WHERE " +
                   " HCD " +
                   " =   tb1.HCD) " +
                   "  and  " +
                   " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(Globalization.CultureInfo.InvariantCulture) & " and " +
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" +
                   " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" +
                   " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS052 = False

        Try
            hReader = db.ExecuteSql2(sql, -1)

            If Not hReader.HasRows Then
                GoTo EXIT0
            End If

            Do While hReader.Read()
                ' 年度 here only feeds the four-digit year key.
                Dim 年度 As Date = hReader("tb1_NENDO")
                DCNT += 1
                ReDim Preserve ary(DCNT)      'データ
                ReDim Preserve keys0(DCNT)      '和暦
                ReDim Preserve keys1(DCNT)      '西暦
                ReDim Preserve keys2(DCNT)      '帳票名
                ReDim Preserve keys3(DCNT)      '都道府県
                ReDim Preserve keys4(DCNT)      '保険者コード
                ' All seven arrays are extended together to keep their indices aligned, and keys0
                ' is left unset.
                ReDim Preserve keys5(DCNT)      '繰入金

                data = ""
                data += GetWarekiYM(DateTime.Parse(hReader("tb1_NENDO"))).Substring(5, 2)
                data += "0000"      '市町村内記号　ダミー
                data += Integer.Parse(hReader("tb1_TCD")).ToString("00")
                data += Integer.Parse(hReader("tb1_HCD")).ToString("000")
                'タイトル
                data += If(hReader("tb1_区分") = 2, "N2", If(hReader("tb1_区分") = 3, "N3", If(hReader("tb1_区分") = 4, "N4", If(hReader("tb1_区分") = 5, "N5", "N "))))
                ' Code 05 marks this layout and is repeated in keys5.
                data += "05"                                   'タイトル　別表N
                data += "2"                                    '別表N帳票ID
                data += Date.Today.ToString("yyMMdd")          '作成年月日
                data += "0000"      '市町村内記号
                ' This is the same DIV lookup as in FDNNOS044: Refer for HCD 001 to 887, otherwise
                ' a single space.
                data += If(hReader("tb1_HCD") >= "001" And hReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV",
                                           "TCD=" & hReader("tb1_TCD") & " AND " & "HCD" & "=" & hReader("tb1_HCD")), " ")
                data += "             "       '市町村データ
                data += "             "       '行政区データ
                ' Four signed amounts follow, then eleven zero fields, giving the same fifteen
                ' 13-character amount fields as FDNNOS044's record.
                data += "        "            '保険者印
                '61A
                data += If(hReader("tb1_N_61A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_61A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_61A"))).ToString("000000000000"))
                '62A
                data += If(hReader("tb1_N_62A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_62A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_62A"))).ToString("000000000000"))
                '63A
                data += If(hReader("tb1_N_63A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_63A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_63A"))).ToString("000000000000"))
                '64A
                data += If(hReader("tb1_N_64A") >= 0, "0" & Math.Abs(Decimal.Parse(hReader("tb1_N_64A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(hReader("tb1_N_64A"))).ToString("000000000000"))
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"
                'データなし
                data += "0000000000000"

                keys1(DCNT) = 年度.ToString("yyyy")
                keys2(DCNT) = If(hReader("tb1_区分") = 2, "4N2", If(hReader("tb1_区分") = 3, "4N3", If(hReader("tb1_区分") = 4, "4N4", If(hReader("tb1_区分") = 5, "4N5", "4N0"))))
                keys3(DCNT) = Integer.Parse(hReader("tb1_TCD")).ToString("00")
                keys4(DCNT) = Integer.Parse(hReader("tb1_HCD")).ToString("000")
                keys5(DCNT) = "05"
                ary(DCNT) = data              'データ

            Loop

        Catch ex As Exception
            ' The FDNNOS052 prefix sets these errors apart from FDNNOS044's.
            Throw New Exception("FDNNOS052 " + ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
EXIT0:
        ' This point is reached after the loop or the no-rows jump, so True means only that no
        ' exception occurred.
        FDNNOS052 = True

    End Function

End Class
End Namespace
