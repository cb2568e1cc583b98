' Reads monthly rows from GETUB02 for a range of TUKI values and one TCD, optionally narrowed to
' one HCD, and turns each row into a fixed-width text record plus grouping keys. Both query
' methods append to class-level storage: DCNT is incremented once per row, and ary and keys0 to
' keys5 are grown in step. The same index therefore links a record to its keys, and results from
' successive calls pile up in one set of arrays. DGBOS31 writes type "31" records with every
' amount field zero. DGBOS32 writes type "32" records and fills three amount fields from G0B473 to
' G0B475. Caller text reaches the SQL only through SqlQuoteText or SqlDigits.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "データセットプロパティ"

#End Region

    ''' <summary>
    ''' Returns True when the loop finishes, whether or not any row matched. Any failure is rethrown
    ''' with a "DGBOS31 " prefix, so a caller never receives False.
    ''' </summary>
    Public Function DGBOS31(ByVal g開始年月 As String,
                        ByVal g終了年月 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                        ) As Boolean

        Dim readAdpt1 As OdbcDataReader = Nothing

        Dim SqlSctTB1 As String = ""

        Dim w内容 As String = ""

        SqlSctTB1 = "select "
        SqlSctTB1 += " tb1.NENDO as tb1_NENDO"
        SqlSctTB1 += ",tb1.TUKI as tb1_TUKI"
        SqlSctTB1 += ",tb1.TCD as tb1_TCD"
        SqlSctTB1 += ",tb1.HCD as tb1_HCD"
        SqlSctTB1 += " from GETUB02 as tb1 "

        ' A Nothing argument compares equal to "" in Visual Basic, so Nothing also takes the
        ' branch without an HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' BETWEEN includes both ends. SqlQuoteText doubles quotes, so each bound stays inside
            ' its literal.
            SqlSctTB1 += " where  tb1.TUKI between '" & SqlQuoteText(g開始年月) & "' and '" & SqlQuoteText(g終了年月) & "'  "
            ' SqlDigits throws ArgumentException unless the code is digits only. Because of that,
            ' it can go into the SQL without quotes.
            SqlSctTB1 += " and   tb1.TCD=" & SqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' Keeps only HCDs whose 報告マスタ row has G_FPD = 1. If no such row exists, the subquery
            ' yields NULL and the row is dropped. HCD codes 901 through 914 are excluded.
            SqlSctTB1 += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "
            SqlSctTB1 += " and tb1.NENDO >= '2018/01/01'"

        Else
            SqlSctTB1 += " where  tb1.TUKI between '" & SqlQuoteText(g開始年月) & "' and '" & SqlQuoteText(g終了年月) & "'  "
            SqlSctTB1 += " and   tb1.TCD=" & SqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += "   and   tb1.HCD=" & SqlDigits(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SqlSctTB1 += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "
            SqlSctTB1 += " and tb1.NENDO >= '2018/01/01'"
        End If

        ' Set before the Try, but the function only ever ends by returning True at the bottom or
        ' by throwing.
        DGBOS31 = False

        Try

            ' Stays Nothing if ExecuteSql2 throws, which is why Finally checks it before
            ' disposing.
            readAdpt1 = db.ExecuteSql2(SqlSctTB1)

            If readAdpt1.HasRows Then
                While readAdpt1.Read

                    Dim w請求年月 As Date
                    Dim w審査年月 As Date
                    Dim w保険者番号 As String

                    ' These columns must convert to Date. A NULL in either one fails here and is
                    ' rethrown as a DGBOS31 exception.
                    w請求年月 = readAdpt1("tb1_TUKI")
                    w審査年月 = readAdpt1("tb1_NENDO")
                    ' The insurer number is the OLDHCD that Refer returns for this row's TCD and
                    ' HCD. A result of "0" counts as absent, and the row's own HCD is used
                    ' instead.
                    w保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & readAdpt1("tb1_TCD") & " and " & "HCD=" & readAdpt1("tb1_HCD"))
                    If w保険者番号 = "0" Then
                        w保険者番号 = ""
                    End If
                    w保険者番号 = IIf(w保険者番号 <> "", w保険者番号, readAdpt1("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so index DCNT is the new last
                    ' slot in every array. Whatever sits at earlier indexes is kept by Preserve.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '財務局コード作成
                    w内容 = ""
                    ' Takes two characters from index 5 of GetWareki's result, then four from
                    ' index 5 of GetWarekiYM's result. If either string is shorter, Substring
                    ' throws.
                    w内容 += GetWareki(readAdpt1("tb1_NENDO")).Substring(5, 2)
                    w内容 += GetWarekiYM(readAdpt1("tb1_TUKI")).Substring(5, 4)
                    w内容 += Integer.Parse(readAdpt1("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse throws on a non-numeric insurer number. Otherwise the value is
                    ' zero-padded, so 7 becomes "007".
                    w内容 += Integer.Parse(w保険者番号).ToString("000").ToString
                    w内容 += "B "         'A:若松、B：門司
                    ' The type code "31" and keys5 below must agree, because both identify this
                    ' record kind.
                    w内容 += "31"
                    w内容 += "1"
                    ' Stamped with the run date, so the same data produces different records on
                    ' different days.
                    w内容 += Date.Today.ToString("yyMMdd").ToString
                    w内容 += GetWarekiYM(readAdpt1("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both arguments, so the DIV lookup runs for every row. The DIV
                    ' text is kept only when HCD falls between "001" and "887"; otherwise a single
                    ' space is written.
                    w内容 &= IIf(readAdpt1("tb1_HCD") >= "001" And readAdpt1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & readAdpt1("tb1_TCD") & " and " & "HCD" & "=" & readAdpt1("tb1_HCD")), " ")
                    w内容 += Space(13)   'レセプト情報
                    w内容 += Space(13)                                                              'データ区分
                    w内容 += Space(8)   '空白8バイト
                    ' Fifteen 13-character zero fields follow. DGBOS32 builds the same layout but
                    ' replaces the eighth, ninth and tenth fields with amounts.
                    w内容 += "0000000000000"   '一般・退職（A）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '一般・退職（A）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '一般・退職（A）食事-食事療養標準負担額（患者負担額）
                    w内容 += "0000000000000"  '一般（旧老to12）（B）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '一般（旧老to12）（B）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '一般（旧老to12）（B）食事-食事療養標準負担額（患者負担額）
                    w内容 += "0000000000000"  ' 一般（現役to69）（C）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '一般（現役to69）（C）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '一般（現役to69）（C）食事-食事療養標準負担額（患者負担額）
                    w内容 += "0000000000000"  ' 高額（上位所得者）（D）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '高額（上位所得者）（D）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '高額（上位所得者）（D）食事-食事療養標準負担額（患者負担額）
                    w内容 += "0000000000000"  '   高額（一般所得者）（E）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '高額（一般所得者）（E）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '高額（一般所得者）（E）食事-食事療養標準負担額（患者負担額）

                    '審査年月
                    If IsDBNull(w請求年月) Then
                        ' The key year is taken as yyyy from the row's dates. For example, a TUKI
                        ' of April 2019 gives "2019".
                        keys1(DCNT) = w審査年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = w請求年月.ToString("yyyy")
                    End If
                    '集計対象年月
                    keys2(DCNT) = IIf(((w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (w審査年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w請求年月.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(readAdpt1("tb1_HCD") = 0, "1B1", IIf(readAdpt1("tb1_HCD") = 999, "1B2", IIf(readAdpt1("tb1_HCD") = 888, "1B3", "1B4"))), IIf(readAdpt1("tb1_HCD") = 0, "2B1", IIf(readAdpt1("tb1_HCD") = 999, "2B2", IIf(readAdpt1("tb1_HCD") = 888, "2B3", "2B4"))))
                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(readAdpt1("tb1_TCD")).ToString("00").ToString
                    '保険者番号                    
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    'データ種別
                    keys5(DCNT) = "31"
                    ' keys2, set just above, starts with "1B" when the TUKI month is 04 or 05 and
                    ' the NENDO year differs from the TUKI year, and with "2B" otherwise. A digit
                    ' follows: HCD 0 gives 1, 999 gives 2, 888 gives 3, and anything else gives 4.
                    ' For example, TUKI 2019-04, NENDO year 2018 and HCD 888 give "1B3".
                    ary(DCNT) = w内容

                End While
            End If

        Catch ex As System.Exception
            ' Wraps the error with the method name and keeps the original as InnerException. DCNT
            ' and the arrays keep any rows added before the failure.
            Throw New System.Exception("DGBOS31 " & ex.Message, ex)
        Finally
            If readAdpt1 IsNot Nothing Then
                readAdpt1.Dispose()
            End If
        End Try

        DGBOS31 = True

    End Function
    ''' <summary>
    ''' Has the same filter, key and return rules as DGBOS31. The differences are that it also reads
    ''' three amount columns and marks its records and keys5 as "32".
    ''' </summary>
    Public Function DGBOS32(ByVal g開始年月 As String,
                        ByVal g終了年月 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                        ) As Boolean

        Dim readAdpt1 As OdbcDataReader = Nothing

        Dim SqlSctTB1 As String = ""

        Dim w内容 As String = ""

        SqlSctTB1 = "select "
        SqlSctTB1 += " tb1.NENDO as tb1_NENDO"
        SqlSctTB1 += ",tb1.TUKI as tb1_TUKI"
        SqlSctTB1 += ",tb1.TCD as tb1_TCD"
        SqlSctTB1 += ",tb1.HCD as tb1_HCD"
        ' These three columns supply the eighth to tenth amount fields of each record.
        SqlSctTB1 += ",tb1.G0B473 as tb1_G0B473"
        SqlSctTB1 += ",tb1.G0B474 as tb1_G0B474"
        SqlSctTB1 += ",tb1.G0B475 as tb1_G0B475"
        SqlSctTB1 += " from GETUB02 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlSctTB1 += " where  tb1.TUKI between '" & SqlQuoteText(g開始年月) & "' and '" & SqlQuoteText(g終了年月) & "'  "
            SqlSctTB1 += " and   tb1.TCD=" & SqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SqlSctTB1 += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "
            SqlSctTB1 += " and tb1.NENDO >= '2018/01/01'"

        Else
            SqlSctTB1 += " where  tb1.TUKI between '" & SqlQuoteText(g開始年月) & "' and '" & SqlQuoteText(g終了年月) & "'  "
            SqlSctTB1 += " and   tb1.TCD=" & SqlDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += "   and   tb1.HCD=" & SqlDigits(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString())
            SqlSctTB1 += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SqlSctTB1 += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "
            SqlSctTB1 += " and tb1.NENDO >= '2018/01/01'"
        End If

        DGBOS32 = False

        Try

            readAdpt1 = db.ExecuteSql2(SqlSctTB1)

            If readAdpt1.HasRows Then
                While readAdpt1.Read

                    Dim w請求年月 As Date
                    Dim w審査年月 As Date
                    Dim w保険者番号 As String

                    w請求年月 = readAdpt1("tb1_TUKI")
                    w審査年月 = readAdpt1("tb1_NENDO")
                    w保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & readAdpt1("tb1_TCD") & " and " & "HCD=" & readAdpt1("tb1_HCD"))
                    If w保険者番号 = "0" Then
                        w保険者番号 = ""
                    End If
                    w保険者番号 = IIf(w保険者番号 <> "", w保険者番号, readAdpt1("tb1_HCD"))

                    ' Adds to the same DCNT and arrays as DGBOS31, so running both methods
                    ' interleaves "31" and "32" entries in call order.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '財務局コード作成
                    w内容 = ""
                    w内容 += GetWareki(readAdpt1("tb1_NENDO")).Substring(5, 2)
                    w内容 += GetWarekiYM(readAdpt1("tb1_TUKI")).Substring(5, 4)
                    w内容 += Integer.Parse(readAdpt1("tb1_TCD")).ToString("00").ToString
                    w内容 += Integer.Parse(w保険者番号).ToString("000").ToString
                    w内容 += "B "         'A:若松、B：門司
                    w内容 += "32"
                    w内容 += "1"
                    w内容 += Date.Today.ToString("yyMMdd").ToString
                    w内容 += GetWarekiYM(readAdpt1("tb1_TUKI")).Substring(5, 4)
                    w内容 &= IIf(readAdpt1("tb1_HCD") >= "001" And readAdpt1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & readAdpt1("tb1_TCD") & " and " & "HCD" & "=" & readAdpt1("tb1_HCD")), " ")
                    w内容 += Space(13)   'レセプト情報
                    w内容 += Space(13)                                                              'データ区分
                    w内容 += Space(8)   '空白8バイト
                    w内容 += "0000000000000"   '一般・退職（A）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '一般・退職（A）食事-医療に要する費用の額
                    w内容 += "0000000000000"                                                  '一般・退職（A）食事-食事療養標準負担額（患者負担額）
                    w内容 += "0000000000000"  '一般（旧老to12）（B）診療費-割合負担金
                    w内容 += "0000000000000"                                                  '一般（旧老to12）（B）食事-医療に要する費用の額
                    ' The sixth and seventh amount fields stay zero. The three computed fields
                    ' follow them.
                    w内容 += "0000000000000"
                    w内容 += "0000000000000"
                    ' Each amount becomes 13 characters: a sign character ("0" for zero or more,
                    ' "-" for negative) and then the absolute value padded to 12 digits. For
                    ' example, -1234 gives "-000000001234" and 567 gives "0000000000567".
                    w内容 &= IIf(readAdpt1("tb1_G0B473") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B473") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B473") + 0)).ToString("000000000000").ToString)
                    w内容 &= IIf(readAdpt1("tb1_G0B474") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B474") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B474") + 0)).ToString("000000000000").ToString)
                    w内容 &= IIf(readAdpt1("tb1_G0B475") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B475") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readAdpt1("tb1_G0B475") + 0)).ToString("000000000000").ToString)
                    ' Fields eleven to fifteen stay zero, so the record length matches DGBOS31's.
                    w内容 += "0000000000000"
                    w内容 += "0000000000000"
                    w内容 += "0000000000000"
                    w内容 += "0000000000000"
                    w内容 += "0000000000000"

                    '審査年月
                    If IsDBNull(w請求年月) Then
                        keys1(DCNT) = w審査年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = w請求年月.ToString("yyyy")
                    End If
                    '集計対象年月
                    keys2(DCNT) = IIf(((w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (w審査年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w請求年月.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(readAdpt1("tb1_HCD") = 0, "1B1", IIf(readAdpt1("tb1_HCD") = 999, "1B2", IIf(readAdpt1("tb1_HCD") = 888, "1B3", "1B4"))), IIf(readAdpt1("tb1_HCD") = 0, "2B1", IIf(readAdpt1("tb1_HCD") = 999, "2B2", IIf(readAdpt1("tb1_HCD") = 888, "2B3", "2B4"))))
                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(readAdpt1("tb1_TCD")).ToString("00").ToString
                    '保険者番号                    
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    'データ種別
                    keys5(DCNT) = "32"
                    ary(DCNT) = w内容

                End While
            End If

        Catch ex As System.Exception
            ' Uses the same wrapping as DGBOS31 but with a "DGBOS32 " prefix, so the message shows
            ' which pass failed.
            Throw New System.Exception("DGBOS32 " & ex.Message, ex)
        Finally
            If readAdpt1 IsNot Nothing Then
                readAdpt1.Dispose()
            End If
        End Try

        DGBOS32 = True

    End Function

    ''' <summary>
    ''' Nothing becomes "", which makes the BETWEEN bound an empty literal. Doubling quotes keeps a
    ''' value such as O'X as the single literal 'O''X'.
    ''' </summary>
    Private Shared Function SqlQuoteText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        ' Escapes only single quotes and changes no other characters.
        Return value.Replace("'", "''")
    End Function

    Private Shared Function SqlDigits(ByVal value As String) As String
        ' Nothing is treated as "". Surrounding spaces are ignored for the check, so " 12 "
        ' passes.
        Dim trimmed As String = If(value, "").Trim()
        If trimmed.Length = 0 Then
            Throw New System.ArgumentException("数値コードが必要です。", "value")
        End If
        ' Only ASCII 0 to 9 are accepted. Signs, decimal points and full-width digits all throw.
        For Each c As Char In trimmed
            If c < "0"c OrElse c > "9"c Then
                Throw New System.ArgumentException("数値コードが必要です。", "value")
            End If
        Next
        ' Returns the argument exactly as given, not the trimmed copy used for the check.
        Return value
    End Function
End Class
End Namespace
