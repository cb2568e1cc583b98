' Reads yearly NENE0 rows for a range of fiscal years and one prefecture, optionally narrowed to
' one insurer, and turns each row into a fixed-width text record. Only insurers that exist in
' 保険者マスタ, have N_FPD = 1 in 報告マスタ and are not numbered 901 to 914 are kept. For each row, one slot
' is added to the shared arrays ary and keys0 through keys5 by raising the shared counter DCNT,
' and the record and its sort keys are stored at that index. Repeated calls therefore append after
' whatever DCNT already points to. The shared db, Refer and GetWareki helpers supply the query,
' the master lookups and the era year.
Option Explicit On
Imports System.Web
Imports System.Web.UI.Page
Imports System.Data.SqlClient
Imports System.IO.File

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '集計キー項目

    Public Function DNEOS05(ByVal g開始年度 As String, ByVal g終了年度 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is disposed in the Finally block whether or not reading fails.
        Dim tb0 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim strprs As String = ""

        ' The tb1_ aliases are the names the reader loop uses to fetch each column.
        strsql = "select "
        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.N0E154 as tb1_N0E154"
        strsql += ",tb1.N0E155 as tb1_N0E155"
        strsql += ",tb1.N0E061 as tb1_N0E061"
        strsql += ",tb1.N0E062 as tb1_N0E062"
        strsql += ",tb1.N0E063 as tb1_N0E063"
        strsql += ",tb1.N0E064 as tb1_N0E064"
        strsql += ",tb1.N0E066 as tb1_N0E066"
        strsql += ",tb1.N0E067 as tb1_N0E067"
        strsql += ",tb1.N0E068 as tb1_N0E068"
        strsql += ",tb1.N0E069 as tb1_N0E069"
        strsql += ",tb1.N0E070 as tb1_N0E070"
        strsql += ",tb1.N0E071 as tb1_N0E071"
        strsql += ",tb1.N0E072 as tb1_N0E072"
        strsql += ",tb1.N0E073 as tb1_N0E073"
        strsql += ",tb1.N0E074 as tb1_N0E074"
        strsql += ",tb1.N0E075 as tb1_N0E075"
        strsql += ",tb1.TUKI As tb1_TUKI"

        '2012/03/05
        '被保険者マスタをキーにして表示する方式から保険者マスタをキーにして表示する方式に変更
        'デフォルトは東京都(13)
        'artringの形式があっているかどうか保険者マスタに存在しているかをチェック
        strsql += " from NENE0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture. Integer.Parse runs
        ' here, outside the Try, so a non-numeric prefecture code throws FormatException without
        ' the DNEOS05 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strsql += " where " & _
                      " tb1.NENDO between '" & Strings.Replace(g開始年度, "'", "''") & "' and '" & Strings.Replace(g終了年度, "'", "''") & "' " & _
                      "  and " & _
                      "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                      " and " & _
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " and " & _
                      "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                      " and   HCD=tb1.HCD)=1" & _
                      " and " & _
                        " (tb1.HCD<>'901'" & _
                         " and tb1.HCD<>'902'" & _
                         " and tb1.HCD<>'903'" & _
                         " and tb1.HCD<>'904'" & _
                         " and tb1.HCD<>'905'" & _
                         " and tb1.HCD<>'906'" & _
                         " and tb1.HCD<>'907'" & _
                         " and tb1.HCD<>'908'" & _
                         " and tb1.HCD<>'909'" & _
                         " and tb1.HCD<>'910'" & _
                         " and tb1.HCD<>'911'" & _
                         " and tb1.HCD<>'912'" & _
                         " and tb1.HCD<>'913'" & _
                         " and tb1.HCD<>'914')"
        Else
            ' The insurer number is compared as an integer, so "007" becomes HCD=7. The year
            ' bounds are compared as quoted strings, with single quotes doubled.
            strsql += " where " & _
                      " tb1.NENDO between '" & Strings.Replace(g開始年度, "'", "''") & "' and '" & Strings.Replace(g終了年度, "'", "''") & "' " & _
                      "  and " & _
                      "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                      "   and " & _
                      "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                      " and " & _
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " and " & _
                      "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                      " and   HCD=tb1.HCD)=1" & _
                      " and " & _
                        " (tb1.HCD<>'901'" & _
                         " and tb1.HCD<>'902'" & _
                         " and tb1.HCD<>'903'" & _
                         " and tb1.HCD<>'904'" & _
                         " and tb1.HCD<>'905'" & _
                         " and tb1.HCD<>'906'" & _
                         " and tb1.HCD<>'907'" & _
                         " and tb1.HCD<>'908'" & _
                         " and tb1.HCD<>'909'" & _
                         " and tb1.HCD<>'910'" & _
                         " and tb1.HCD<>'911'" & _
                         " and tb1.HCD<>'912'" & _
                         " and tb1.HCD<>'913'" & _
                         " and tb1.HCD<>'914') "
        End If


        ' The function can only end by returning True at the bottom or by throwing from the Catch.
        DNEOS05 = False

        Try

            ' Any error from running the query goes to the Catch below and is rethrown with the
            ' method name.
            tb0 = db.ExecuteSql2(strsql, -1)

            ' With no matching rows nothing is appended, and the function still returns True.
            If tb0.HasRows = True Then

                While tb0.Read()

                    ' New Date(0) is the same value as New Date, so a null TUKI keeps the sentinel
                    ' that the year-key test further down checks for.
                    Dim beforYM As Date = New Date(0)

                    If IsDBNull(tb0("tb1_TUKI")) = False Then

                        beforYM = tb0("tb1_TUKI")
                    End If


                    '=====================年度でブレイク  tb0("tb1_NENDO")
                    '=====================都道府県コードでブレイク  tb0("tb1_TCD")
                    '=====================保険者でブレイク   tb0("tb1_HCD")
                    '=====================CSV出力
                    Dim nendopre As Date = tb0("tb1_NENDO")

                    '2012/03/05
                    '廃止になった保険者の場合2013/03/05
                    '廃止になった保険者番号置き換え処理
                    Dim HCDBefData As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & tb0("tb1_TCD") & " and " & "HCD=" & tb0("tb1_HCD"))
                    ' An OLDHCD value of "0" means no replacement number, the same as an empty
                    ' one.
                    If HCDBefData = "0" Then
                        HCDBefData = ""
                    End If

                    Dim HCDAfData As String
                    ' The old number, if any, replaces the current insurer code in both the record
                    ' and keys4. For example, HCD 123 with OLDHCD 45 is written as "045".
                    HCDAfData = IIf(HCDBefData <> "", HCDBefData, tb0("tb1_HCD"))


                    ' DCNT is raised before the ReDim, so index DCNT is always the slot just
                    ' created. ReDim Preserve x(n) keeps earlier entries and gives n+1 elements.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)              '定義レコード
                    ReDim Preserve keys1(DCNT)              '年度
                    ReDim Preserve keys2(DCNT)              '所得区分
                    ReDim Preserve keys3(DCNT)              '都道府県コード
                    ReDim Preserve keys4(DCNT)              '保険者コード
                    ReDim Preserve keys5(DCNT)              '様式番号

                    strprs = ""
                    ' Two characters are taken from position 5 of the GetWareki text; a shorter
                    ' result throws.
                    strprs += GetWareki(tb0("tb1_NENDO")).Substring(5, 2)
                    strprs += "0000"
                    strprs += (Integer.Parse(tb0("tb1_TCD"))).ToString("00").ToString
                    ' For example, TCD 13 with insurer 7 gives "13" followed by "007".
                    strprs += (Integer.Parse(HCDAfData)).ToString("000").ToString
                    strprs += "E "
                    strprs += "05"  '台帳種類コード　ﾚｾ種;01/後医;04/高齢;05
                    strprs += "2"   '審査 0/1 収録 2
                    ' The current date, as yyMMdd, is written into every record, so output differs
                    ' by run day.
                    strprs += Date.Today.ToString("yyMMdd").ToString
                    strprs += "0000"
                    ' Insurer 0, 888 or 999 gives "0", and any other insurer takes DIV from
                    ' 保険者マスタ. Because IIf is an ordinary function, Refer is still called for those
                    ' three codes.
                    strprs &= IIf(tb0("tb1_HCD") = 0 Or tb0("tb1_HCD") = 888 Or tb0("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & tb0("tb1_TCD") & " And " & "HCD" & "=" & tb0("tb1_HCD")) + 0).ToString("0").ToString)

                    '一般分
                    '一般／療養の給付　決定点数（国保連）
                    strprs &= If(nendopre.ToString("yyyyMMdd") <= "20010101", IIf(tb0("tb1_N0E154") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E154"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E154"))).ToString("000000000000")), "0000000000000")               ' 一般／療養の給付　決定点数（国保連）
                    ' The yyyyMMdd text is compared as a string, so only NENDO values on or before
                    ' 2001-01-01 output these two amounts. Later years get 13 zeros each.
                    strprs &= If(nendopre.ToString("yyyyMMdd") <= "20010101", IIf(tb0("tb1_N0E155") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E155"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E155"))).ToString("000000000000")), "0000000000000")               ' 一般／療養の給付　決定点数（後期）

                    '保険等査定（支出）
                    strprs += "        "


                    '2012/04/09　保険等は保険者負担として表示するように変更（後期は表示されない項目）
                    strprs &= IIf(tb0("tb1_N0E061") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E061"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E061"))).ToString("000000000000"))
                    ' Each amount is 13 characters: a sign character "0" or "-" followed by the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234".
                    strprs &= IIf(tb0("tb1_N0E062") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E062"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E062"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E063") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E063"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E063"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E064") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E064"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E064"))).ToString("000000000000"))

                    ' A constant zero field is written here so the following columns stay at fixed
                    ' positions.
                    strprs += "0000000000000" '審査減（支払）保険者負担額


                    '２E表
                    strprs &= IIf(tb0("tb1_N0E066") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E066"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E066"))).ToString("000000000000"))
                    ' The 2E amounts use the same 13-character signed encoding as the fields
                    ' before them.
                    strprs &= IIf(tb0("tb1_N0E067") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E067"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E067"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E068") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E068"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E068"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E069") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E069"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E069"))).ToString("000000000000"))

                    ' N0E070 to N0E075 continue the same encoding, six more 13-character fields.
                    strprs &= IIf(tb0("tb1_N0E070") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E070"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E070"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E071") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E071"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E071"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E072") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E072"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E072"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E073") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E073"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E073"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E074") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E074"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E074"))).ToString("000000000000"))
                    strprs &= IIf(tb0("tb1_N0E075") >= 0, "0" + Math.Abs(Decimal.Parse(tb0("tb1_N0E075"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(tb0("tb1_N0E075"))).ToString("000000000000"))

                    ' A TUKI present on the row decides the year key; otherwise the year of NENDO
                    ' is used.
                    If beforYM = New Date Then
                        '== 前月存在しない時
                        keys1(DCNT) = nendopre.ToString("yyyy")
                    Else
                        keys1(DCNT) = beforYM.ToString("yyyy")
                    End If

                    ' The income classification follows the raw insurer code, not the replaced
                    ' one. 0 gives "151", 999 gives "152", 888 gives "153", and anything else
                    ' gives "251".
                    keys2(DCNT) = IIf(tb0("tb1_HCD") = 0, "151", _
                                  IIf(tb0("tb1_HCD") = 999, "152", _
                                    IIf(tb0("tb1_HCD") = 888, "153", "251")))    ' 所得区分

                    keys3(DCNT) = (Integer.Parse(tb0("tb1_TCD"))).ToString("00").ToString   ' 都道府県コード
                    ' This uses the same replaced code as the record, so the key and the record
                    ' text agree.
                    keys4(DCNT) = (Integer.Parse(HCDAfData)).ToString("000").ToString   ' 保険者コード
                    keys5(DCNT) = "05"              ' 様式番号
                    ' When DIV is a single digit, the record is 256 characters long. The header is
                    ' 27, then 2×13, 8 spaces, 4×13, 13, 4×13 and 6×13.
                    ary(DCNT) = strprs

                End While

            End If


        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' the method name.
            Throw New Exception("DNEOS05 " & ex.Message, ex)
        Finally
            If tb0 IsNot Nothing Then
                ' Disposal runs after a normal end and after the rethrow above.
                tb0.Dispose()
            End If
        End Try

        ' This is reached only when every row was read without error.
        DNEOS05 = True


    End Function

End Class
End Namespace
