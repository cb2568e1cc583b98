' Reads rows from the GETUA0 table for one TCD and a range of TUKI values, optionally narrowed to
' one HCD, and turns each row into a fixed-width text record. The SQL is built first. One pass of
' the reader then appends each record to ary, with matching sort values in keys1 to keys5. All of
' these share the counter DCNT, which this method increments but never resets, so repeated calls
' add to what earlier calls left. Refer lookups and the text returned by GetWareki and GetWarekiYM
' fill parts of each record. Errors are rethrown with the method name added, and the reader is
' disposed in the Finally block.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '20170315 印刷管理用に追加    Start
    '20170315 印刷管理用に追加    End

'************************************************************
' 処理名　：データ作成(100番)
' 関数名　：Function DGAOS01()
' 機能　　：対象ﾃﾞｰﾀを抽出し作業用配列へ格納する
' 備考　　：
' 　　　　：
' 機能説明： 指定された期間分の対象データを抽出する
'          ：作業用配列(ary())へ抽出データを格納する
' 返り値　：True     - 終了
'          ：
' 　　　　： 
' 作成年月日：2012.02.01　データサーバ移行に伴う改定
'************************************************************
    Public Function DGAOS01(ByVal g開始年月 As String, _
                           ByVal g終了年月 As String, _
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can see it; it stays Nothing if
        ' ExecuteSql2 throws before returning.
        Dim DGAOS01_rs As OdbcDataReader = Nothing
        Dim DGAOS01_SQL As String = ""

        Dim DGAOS01_str As String = ""
        ' Holds the OLDHCD value looked up for the current row; an empty string here means there
        ' is no replacement code.
        Dim DGAOS01_Hcd As String
        ' Holds the HCD that is actually written into the record and keys4: the OLDHCD when one
        ' exists, otherwise the row's own HCD.
        Dim DGAOS01_Tmp As String

        DGAOS01_SQL = ""
        ' Each column is aliased with a tb1_ prefix, and the reader loop fetches values by these
        ' alias names, so renaming a column here means renaming it there too.
        DGAOS01_SQL = "select "
        DGAOS01_SQL = DGAOS01_SQL & " tb1.NENDO as tb1_NENDO"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.TUKI as tb1_TUKI"

        DGAOS01_SQL = DGAOS01_SQL & ",tb1.TCD as tb1_TCD"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.HCD as tb1_HCD"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A005 as tb1_G0A005"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A006 as tb1_G0A006"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A007 as tb1_G0A007"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A008 as tb1_G0A008"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A013 as tb1_G0A013"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A014 as tb1_G0A014"
        DGAOS01_SQL = DGAOS01_SQL & ",tb1.G0A015 as tb1_G0A015"

        DGAOS01_SQL = DGAOS01_SQL & " from GETUA0 as tb1 "

        ' An empty HCD argument keeps every qualifying HCD for the given TCD; otherwise the same
        ' filter is narrowed to that one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The TUKI bounds are quoted, with any single quote doubled. TCD is inlined unquoted
            ' after every non-digit character is stripped, e.g. "13a" becomes 13. A row is kept
            ' only when a matching 保険者マスタ row exists, the 報告マスタ G_FPD value for the TCD/HCD pair
            ' is 1, and HCD is none of the listed codes 901 to 914.
            DGAOS01_SQL = DGAOS01_SQL & " where " & _
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                              "  and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                              " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" '20160322　後期高齢者検診看護師の検診分け追加

        Else
            ' This has the same conditions as the other branch plus HCD equality. The HCD argument
            ' is also reduced to its digits, e.g. "0 12" becomes 012.
            DGAOS01_SQL = DGAOS01_SQL & " where " & _
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                              "  and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                              "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                              " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " '20160322　後期高齢者検診看護師の検診分け追加
        End If

        ' The result is set to True only after the whole reader has been consumed.
        DGAOS01 = False

        '読み込み時にエラーがある場合の処理
        Try

            DGAOS01_rs = db.ExecuteSql2(DGAOS01_SQL)

            ' When no rows match, nothing is appended and the method still returns True.
            If DGAOS01_rs.HasRows Then

                While DGAOS01_rs.Read

                    ' Assigning to Date converts the column values; a value that cannot be
                    ' converted raises an error, which the Catch block rethrows.
                    Dim tb1_TUKI As Date = DGAOS01_rs("tb1_TUKI")
                    Dim tb1_NENDO As Date = DGAOS01_rs("tb1_NENDO")

                    ' Looks up OLDHCD for the row's TCD and HCD, which are inlined unquoted in the
                    ' condition. A result of "0" is treated the same as having no OLDHCD.
                    DGAOS01_Hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & DGAOS01_rs("tb1_TCD") & " and " & "HCD=" & DGAOS01_rs("tb1_HCD"))
                    If DGAOS01_Hcd = "0" Then
                        DGAOS01_Hcd = ""
                    End If

                    ' Example: HCD 123 with OLDHCD "45" gives 45, which is later padded to 045.
                    ' With OLDHCD "0", the row's own 123 is used.
                    DGAOS01_Tmp = IIf(DGAOS01_Hcd <> "", DGAOS01_Hcd, DGAOS01_rs("tb1_HCD"))

                    ' The new record is stored at the incremented DCNT. Each ReDim Preserve grows
                    ' its array to DCNT+1 elements and keeps earlier entries, so ary and every
                    ' keys array stay aligned by index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ' keys0 is resized together with the others but is not assigned in this
                    ' method.
                    ReDim Preserve keys0(DCNT)        '----- 2012/03/14 一覧の並び不具合修正
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Fields from here on are positional, so changing any field's width shifts
                    ' every later field in the record.
                    DGAOS01_str = ""
                    '
                    DGAOS01_str = DGAOS01_str & GetWareki(DGAOS01_rs("tb1_NENDO")).Substring(5, 2)
                    ' Appends four characters starting at zero-based index 5 of GetWarekiYM(TUKI),
                    ' after two characters from index 5 of GetWareki(NENDO). Shorter text would
                    ' make Substring throw.
                    DGAOS01_str = DGAOS01_str & GetWarekiYM(DGAOS01_rs("tb1_TUKI")).Substring(5, 4)

                    '20160419　都道府県区分追加　Start=========================================================================================
                    DGAOS01_str = DGAOS01_str & Integer.Parse(DGAOS01_rs("tb1_TCD")).ToString("00").ToString
                    ' TCD is padded to two digits and the chosen HCD to three, e.g. TCD 7 and HCD
                    ' 45 give "07045". A non-numeric value makes Integer.Parse throw.
                    DGAOS01_str = DGAOS01_str & Integer.Parse(DGAOS01_Tmp).ToString("000").ToString '連番
                    '20160419　都道府県区分追加　End===========================================================================================

                    DGAOS01_str = DGAOS01_str & "A "        '報告区分 2桁　[定期は"A "]　地域定期は"AA"固定
                    DGAOS01_str = DGAOS01_str & "01"        '報告様式 2桁　[決算は01固定]
                    DGAOS01_str = DGAOS01_str & "1"         'データ区分 1桁　[1]
                    ' The processing date comes from the local clock at run time, so the same data
                    ' produces different records on different days.
                    DGAOS01_str = DGAOS01_str & DateTime.Today.ToString("yyMMdd").ToString   '処理年月日（西暦年末尾２桁＋月＋日)    6桁　[半角数字]
                    ' The same four characters taken from TUKI earlier in the record are written
                    ' again for this field.
                    DGAOS01_str = DGAOS01_str & GetWarekiYM(DGAOS01_rs("tb1_TUKI")).Substring(5, 4) '調査年月　4桁

                    ' For an HCD between 001 and 887, the DIV value from 保険者マスタ is appended;
                    ' otherwise a single space is. IIf evaluates both branches, so Refer runs for
                    ' every row, even when the space is used.
                    DGAOS01_str = DGAOS01_str & IIf(DGAOS01_rs("tb1_HCD") >= "001" And DGAOS01_rs("tb1_HCD") <= "887", _
                                                    Refer("保険者マスタ", "DIV", "TCD=" & DGAOS01_rs("tb1_TCD") & " and " & "HCD" & "=" & DGAOS01_rs("tb1_HCD")), " ")

                    DGAOS01_str = DGAOS01_str & "             "  '空白  13桁　[スペース]
                    DGAOS01_str = DGAOS01_str & "             "  '空白  13桁　[スペース]
                    DGAOS01_str = DGAOS01_str & "        "       '空白   8桁　[スペース]
                    ' Each of the amount fields that follow is 13 characters: a sign character
                    ' ("0" for zero or more, "-" for negative) followed by the absolute value
                    ' padded to 12 digits. For example, -1234 becomes "-000000001234". The fields
                    ' for G0A005 to G0A007 and G0A013 to G0A015 become all zeros when TUKI,
                    ' formatted as yyyyMMdd, compares at or after the cutoff string. Because this
                    ' fixed-width digit text sorts like a date, the string comparison acts as a
                    ' date comparison. G0A008 is always written from its value.
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '報告対象実人員計 13桁　[0固定]
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '報告対象実延人員計 13桁　[0固定]
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '返還対象実人員計 13桁　[0固定]
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '返還対象実延人員計 13桁　[0固定]

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A005") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A005"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A005"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A006") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A006"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A006"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A007") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A007"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A007"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & IIf(DGAOS01_rs("tb1_G0A008") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A008"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A008"))).ToString("000000000000").ToString()))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    DGAOS01_str = DGAOS01_str & "0000000000000"         '報告対象実件数計 13桁　[0固定]
                    ' These total fields stay constant zeros, so the amount fields are the only
                    ' numeric part of the record that comes from the row.
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '報告対象延件数計 13桁　[0固定]
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '返還対象実件数計 13桁　[0固定]
                    DGAOS01_str = DGAOS01_str & "0000000000000"         '返還対象延件数計 13桁　[0固定]

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A013") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A013"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A013"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A014") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A014"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A014"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------Start
                    DGAOS01_str = DGAOS01_str & If(tb1_TUKI.ToString("yyyyMMdd").ToString() >= "20021001", _
                                                                  "0000000000000", _
                                                                  IIf(DGAOS01_rs("tb1_G0A015") >= 0, ("0" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A015"))).ToString("000000000000").ToString()), _
                                                                      ("-" & Math.Abs(Decimal.Parse(DGAOS01_rs("tb1_G0A015"))).ToString("000000000000").ToString())))
                    '----- 2012/04/19 現場指摘№２１（画面必須チェック）修正 -------------End

                    '20170315 印刷管理用に追加    Start
                    If IsDBNull(tb1_TUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        ' keys1 receives the four-digit year of TUKI.
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")
                    End If
                    ' This uses the row's own HCD, not the OLDHCD substitute: 0 gives "2A1", 999
                    ' gives "2A2", 888 gives "2A3", and any other value gives "2A4".
                    keys2(DCNT) = IIf(DGAOS01_rs("tb1_HCD") = 0, "2A1", IIf(DGAOS01_rs("tb1_HCD") = 999, "2A2", IIf(DGAOS01_rs("tb1_HCD") = 888, "2A3", "2A4")))
                    ' keys3 and keys4 use the same two- and three-digit padding as the record,
                    ' e.g. "07" and "045", so sorting on them follows the code fields inside ary.
                    keys3(DCNT) = Integer.Parse(DGAOS01_rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(DGAOS01_Tmp).ToString("000").ToString
                    ' This matches the constant "01" written into the record's form field.
                    keys5(DCNT) = "01"
                    '20170315 印刷管理用に追加    End

                    ary(DCNT) = DGAOS01_str

                End While

            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception. Records appended before the
            ' failure stay in ary and the keys, and DCNT keeps the value it had reached.
            Throw New Exception("DGAOS01 " & ex.Message, ex)
        Finally
            If DGAOS01_rs IsNot Nothing Then
                DGAOS01_rs.Dispose()
            End If
        End Try

        ' Every path either throws or reaches this line, so callers see failure as an exception
        ' rather than as a False result.
        DGAOS01 = True

    End Function

End Class
End Namespace
