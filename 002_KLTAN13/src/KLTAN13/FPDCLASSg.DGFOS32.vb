' Builds fixed-width report records for a range of months and one prefecture code, optionally
' narrowed to one insurer code, by joining a monthly table with a second table and formatting each
' row's amounts. Each record is appended to the shared array ary, and the parallel arrays
' keys0–keys5 are grown to the same index through the shared counter DCNT, so entries at one index
' belong together. Numeric codes pass through DGFOS32DigitsOnly before they go into the SQL, and
' the month bounds have their single quotes doubled. Any failure is rethrown with the method name
' prefixed, and the reader is disposed on both paths.
Imports System
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.Math
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are placed in the WHERE clause as quoted literals for a BETWEEN test on
    ''' TUKI. The insurer code is optional: an empty string selects every qualifying insurer in the
    ''' prefecture.
    ''' </summary>
    Public Function DGFOS32(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before something failed.
        Dim dr As OdbcDataReader = Nothing
        Dim SSQL As String = ""
        Dim WSQL As String = ""

        ' Each column is aliased with its table prefix (tb1_ or tb2_), and the loop below reads
        ' the values only by these aliases.
        SSQL = "select "
        SSQL = SSQL & " tb1.NENDO as tb1_NENDO"
        SSQL = SSQL & ",tb1.TUKI as tb1_TUKI"
        SSQL = SSQL & ",tb1.TCD as tb1_TCD"
        SSQL = SSQL & ",tb1.HCD as tb1_HCD"

        SSQL = SSQL & ",tb1.G0F466 as tb1_G0F466"
        SSQL = SSQL & ",tb1.G0F467 as tb1_G0F467"

        SSQL = SSQL & ",tb2.G0F468 as tb2_G0F468"
        SSQL = SSQL & ",tb2.G0F469 as tb2_G0F469"
        SSQL = SSQL & ",tb2.G0F470 as tb2_G0F470"
        SSQL = SSQL & ",tb2.G0F471 as tb2_G0F471"
        SSQL = SSQL & ",tb2.G0F472 as tb2_G0F472"
        SSQL = SSQL & ",tb2.G0F473 as tb2_G0F473"
        SSQL = SSQL & ",tb2.G0F474 as tb2_G0F474"
        SSQL = SSQL & ",tb2.G0F475 as tb2_G0F475"
        SSQL = SSQL & ",tb2.G0F476 as tb2_G0F476"
        SSQL = SSQL & ",tb2.G0F477 as tb2_G0F477"
        SSQL = SSQL & ",tb2.G0F478 as tb2_G0F478"
        SSQL = SSQL & ",tb2.G0F479 as tb2_G0F479"
        SSQL = SSQL & ",tb2.G0F480 as tb2_G0F480"

        SSQL = SSQL & " from GETUF04 as tb1 "                         '月例ファイル
        ' The inner join pairs each row with the second table's row for the same prefecture,
        ' insurer and month. Rows with no match produce no record.
        SSQL = SSQL & " inner join GETUF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"                         '年度ファイル
        ''↓絞り込みあり
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Without an insurer code, rows are kept only if the insurer exists in 保険者マスタ, has
            ' G_FPD = 1 in 報告マスタ, and its HCD is not one of 901 through 914.
            SSQL = SSQL & " where " & _
                           " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                           "  and   tb1.TCD=" & DGFOS32DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & _
                           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            ' This branch applies the same filters as above, plus an equality test on HCD against
            ' the validated insurer code.
            SSQL = SSQL & " where " & _
                           " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                           "  and   tb1.TCD=" & DGFOS32DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & _
                           "   and   tb1.HCD=" & DGFOS32DigitsOnly(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & _
                           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Because every exception is rethrown, a caller only ever gets True or an exception from
        ' this function.
        DGFOS32 = False
        Try
            dr = CType(db.ExecuteSql2(SSQL), OdbcDataReader)

            If dr.HasRows Then
                '行イテレータ
                While dr.Read()

                    ' TUKI drives the data-month field and the year key. NENDO supplies the year
                    ' field at the start of the record.
                    Dim w対象年月 As Date = CType(dr.Item("tb1_TUKI"), Date)
                    Dim w対象年度 As Date = CType(dr.Item("tb1_NENDO"), Date)


                    ' An OLDHCD of "0" counts as no old code. When an old code is set, it replaces
                    ' HCD in the insurer field and keys4. For example, OLDHCD "7" becomes "007",
                    ' while "0" falls back to the row's HCD.
                    Dim SHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If SHCD = "0" Then
                        SHCD = ""
                    End If
                    Dim wk_保険者番号2 As String = IIf(SHCD <> "", SHCD, dr.Item("tb1_HCD"))


                    ' DCNT is incremented before it is used, so this method fills indices starting
                    ' one past the incoming count and never writes index 0. ReDim Preserve keeps
                    ' entries already added by earlier rows or other calls.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ''Micohub対応
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is concatenated in field order. Each amount field is a sign
                    ' character followed by the absolute value padded to 12 digits: a value of 0
                    ' or more gets "0", and a negative value gets "-". For example, 1234 becomes
                    ' "0000000001234" and -56 becomes "-000000000056".
                    Dim OutLine As String = ""


                    ''＜フォーマット＞
                    ''１．データレコード
                    ''   １）レコード識別番号
                    Dim Str_暦年 As String = GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    ' Two characters are cut from position 5 of the GetWareki result, so this
                    ' field depends on the layout of that function's output.
                    OutLine = OutLine & Str_暦年

                    ''   ３）対象月・・・１年間に１２レコードを作成する。２月を３，４月を５，６月を７，８月を９，１０月を１１，１２月を１３とする。
                    Dim Str_対象月 As String = GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    ' The data-month field further on compares TUKI as a "yyyyMMdd" string against
                    ' "20020601", which works because both strings are fixed width. It then passes
                    ' -3 months to HIdukeWA on or after that date and -2 months before it. For
                    ' example, TUKI 2002-05-01 and TUKI 2002-06-01 both step back to 2002-03. The
                    ' insurer class comes from 保険者マスタ.DIV only for HCD between 001 and 887; any
                    ' other HCD gets a single space.
                    OutLine = OutLine & Str_対象月

                    ''   ５）都道府県番号
                    OutLine = OutLine & Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString

                    ''   ６）保険者番号
                    OutLine = OutLine & Integer.Parse(wk_保険者番号2).ToString("000").ToString

                    ''   ７）０Ｆへ挿入する数字（２桁）
                    OutLine = OutLine & "F "

                    ''   ８）再編成の対象レコード・・・“２”を挿入
                    OutLine = OutLine & "32"

                    ''   ９）予備Ⅰ桁
                    OutLine = OutLine & "1"

                    ''   １０）0Ｆ作成年月日（西暦）
                    OutLine = OutLine & Date.Today.ToString("yyMMdd").ToString

                    ''   １１）データ年月日（西暦）
                    OutLine = OutLine & _
                        IIf(w対象年月.ToString("yyyyMMdd").ToString >= "20020601", _
                        GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                        GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ''   １２）保険者区分
                    OutLine = OutLine & _
                        IIf(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887", _
                        Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")

                    ''   １３）予備９桁
                    OutLine = OutLine & "             "

                    ''   １４）空白
                    OutLine = OutLine & "             "

                    ''   １５）空白
                    OutLine = OutLine & "        "


                    ''   １６）歯科疾患管理料・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb1_G0F466") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F466") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F466") + 0)).ToString("000000000000").ToString)

                    ''   １７）訪問診療等以外におけるブラッシング指導等・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb1_G0F467") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F467") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F467") + 0)).ToString("000000000000").ToString)

                    ''   １８）歯科疾患在宅療養管理料（その１）・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F468") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F468") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F468") + 0)).ToString("000000000000").ToString)

                    ''   １９） 訪問歯科衛生指導料（その２・歯科医療機関の場合）・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F469") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F469") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F469") + 0)).ToString("000000000000").ToString)

                    ''   ２０）訪問歯科衛生指導料（その２・歯科訪問診療届け出医療機関の場合）・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F470") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F470") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F470") + 0)).ToString("000000000000").ToString)

                    ''   ２１）歯科訪問診療料（居宅等）・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F471") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F471") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F471") + 0)).ToString("000000000000").ToString)

                    ''   ２２）歯科訪問診療料（施設）・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F472") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F472") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F472") + 0)).ToString("000000000000").ToString)

                    ''   ２３）在宅患者訪問口腔リハビリテーション指導管理料１・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F473") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F473") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F473") + 0)).ToString("000000000000").ToString)

                    ''   ２４）在宅患者訪問口腔リハビリテーション指導管理料２・・・１２バイトからなり、先頭１バイトは符号で「０」、プラスの場合は空白とする。右詰めでゼロ補完してください。
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F474") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F474") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F474") + 0)).ToString("000000000000").ToString)

                    '' ＜フォーマット変更＞
                    '' ２５）在宅患者訪問口腔リハビリテーション指導管理料（経口摂取回復促進加算１、経管栄養の場合）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F475") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F475") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F475") + 0)).ToString("000000000000").ToString)

                    '' ２６）在宅患者訪問口腔リハビリテーション指導管理（経口摂取回復促進加算２、経管栄養の場合）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F476") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F476") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F476") + 0)).ToString("000000000000").ToString)

                    '' ２７）在宅患者訪問口腔リハビリテーション指導管理（経口摂取回復促進加算１、経口摂取の場合）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F477") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F477") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F477") + 0)).ToString("000000000000").ToString)

                    '' ２８）在宅患者訪問口腔リハビリテーション指導管理（経口摂取回復促進加算２、経口摂取の場合）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F478") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F478") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F478") + 0)).ToString("000000000000").ToString)

                    '' ２９）在宅患者訪問口腔リハビリテーション指導管理（経口摂取回復促進加算３）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F479") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F479") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F479") + 0)).ToString("000000000000").ToString)

                    '' ６０）　在宅患者訪問口腔衛生指導管理（口腔衛生管理における取組に  関する加算）・・・Ｈ３０トドウフケンマ修正2
                    OutLine = OutLine & _
                        IIf(dr.Item("tb2_G0F480") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F480") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_G0F480") + 0)).ToString("000000000000").ToString)


                    ' keys1 receives the four-digit year of the month, so a TUKI in April 2019
                    ' gives "2019".
                    If IsDBNull(w対象年月) Then
                        keys1(DCNT) = w対象年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w対象年月.ToString("yyyy")
                    End If


                    ' The class key uses the row's own HCD, not the old code: 0 gives "2F1", 999
                    ' gives "2F2", 888 gives "2F3", and anything else gives "2F4".
                    keys2(DCNT) = IIf(dr.Item("tb1_HCD") = 0, "2F1", _
                         IIf(dr.Item("tb1_HCD") = 999, "2F2", _
                           IIf(dr.Item("tb1_HCD") = 888, "2F3", "2F4")))

                    ' These keys use the same padding as the prefecture and insurer fields in the
                    ' record, so a key matches the text written in the line. For example, TCD 1
                    ' gives "01". Integer.Parse throws if either code is not numeric.
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wk_保険者番号2).ToString("000").ToString
                    ' This matches the "32" written as the record-type field in OutLine.
                    keys5(DCNT) = "32"


                    ' The finished line is stored at the same index as its keys, and the keys are
                    ' read from this position.
                    ary(DCNT) = OutLine


                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception. Rows appended before the
            ' failure stay in ary and the key arrays, and DCNT stays advanced.
            Throw New Exception("DGFOS32 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' This line is reached only when the query and every row's formatting completed without an
        ' exception.
        DGFOS32 = True


    End Function

    ''' <summary>
    ''' Guards codes that are placed unquoted into the SQL. The value is trimmed, an empty result or
    ''' any character outside 0–9 raises ArgumentException, and the trimmed text is returned
    ''' unchanged. For example, " 013 " returns "013" with its leading zero kept, while "1a" throws.
    ''' </summary>
    Private Shared Function DGFOS32DigitsOnly(ByVal value As String) As String
        Dim s As String = value.Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("数値コードが指定されていません。")
        End If
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値コードが不正です。")
            End If
        Next
        Return s
    End Function

End Class
End Namespace
