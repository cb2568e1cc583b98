' Reads monthly insurer figures from GETUF02 for a month range and one prefecture, optionally
' narrowed to one insurer, and turns each row into a fixed-width text record. DGFOS17 builds the
' SQL, putting the month bounds in with quotes doubled and the numeric codes through SqlNumber. It
' then reads each row and appends the record and its key values to class-level arrays, which all
' grow together under the counter DCNT. This method only increments DCNT and never resets it, so
' it adds to whatever the arrays already hold.
Imports System.Data.Odbc
Imports System.Math
Imports System.Web
Imports System.Data.Common
Imports System.Security.Cryptography
Namespace KLTAN13
Partial Public Class FPDCLASSg


    '************************************************************************************
    'サブ　：　国保連から取り込んだ帳票ﾃﾞｰﾀ【保険者】よりレコード種別毎にデータファイルを生成する
    '************************************************************************************
    Public Function DGFOS17(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'パラメータ条件のある時
        Dim rs As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim CSVtxt As String = ""
        'ヘッダーデータ
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.G0F241 as tb1_G0F241"
        SQLtxt &= ",tb1.G0F242 as tb1_G0F242"
        SQLtxt &= ",tb1.G0F243 as tb1_G0F243"
        SQLtxt &= ",tb1.G0F244 as tb1_G0F244"
        SQLtxt &= ",tb1.G0F245 as tb1_G0F245"
        SQLtxt &= ",tb1.G0F246 as tb1_G0F246"
        SQLtxt &= ",tb1.G0F247 as tb1_G0F247"
        SQLtxt &= ",tb1.G0F248 as tb1_G0F248"
        SQLtxt &= ",tb1.G0F249 as tb1_G0F249"
        SQLtxt &= ",tb1.G0F250 as tb1_G0F250"
        SQLtxt &= ",tb1.G0F251 as tb1_G0F251"
        SQLtxt &= ",tb1.G0F252 as tb1_G0F252"
        SQLtxt &= ",tb1.G0F253 as tb1_G0F253"
        SQLtxt &= ",tb1.G0F254 as tb1_G0F254"
        SQLtxt &= ",tb1.G0F255 as tb1_G0F255"
        SQLtxt &= " from GETUF02 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture. Either branch still
        ' requires a row in 保険者マスタ and G_FPD=1 in 報告マスタ, and drops HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' TCD and HCD go through SqlNumber, which lets only digits into the statement. The
            ' month bounds are quoted strings with any single quote doubled.
            SQLtxt &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
                  "  and   tb1.HCD=" & SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' The result stays False only until the end. A failure leaves by the rethrow in Catch, so
        ' a caller sees either True or an exception.
        DGFOS17 = False
        Try
            rs = db.ExecuteSql2(SQLtxt)
            ' With no matching rows nothing is appended, and the function still returns True.
            If rs.HasRows Then
                '保険者ｸﾞﾙｰﾌﾟ
                Do While rs.Read

                    Dim wTUKI As Date = rs("tb1_TUKI")
                    Dim wNENDO As Date = rs("tb1_NENDO")

                    ' A stored former insurer code of "0" counts as none. Otherwise the former
                    ' code replaces the current one in the record and in keys4.
                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If wOLDHCD = "0" Then wOLDHCD = ""
                    Dim wbHCD As String = IIf(wOLDHCD <> "", wOLDHCD, rs("tb1_HCD"))

                    ' DCNT is incremented before the resize, so each row's entries sit at the new
                    ' DCNT. Every array then has DCNT as its upper bound.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '1.提供年月
                    CSVtxt = ""
                    ' The first field is two characters from index 5 of the era-formatted fiscal
                    ' year. The next is four characters from index 5 of the era-formatted month.
                    CSVtxt &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    CSVtxt &= GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    '2.都道府県番号
                    CSVtxt &= int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '3.保険者番号
                    CSVtxt &= int32.Parse(wbHCD).ToString("000").ToString
                    '4.レコード区分
                    CSVtxt &= "F "   '前項半角スペース
                    '5.情報種別番号
                    CSVtxt &= "17"
                    ' This fixed "1" follows the information type "17". The yyMMdd date after it
                    ' comes from the clock when the line is built, not from the data.
                    CSVtxt &= "1"
                    '6.画面取込日時
                    CSVtxt &= Date.Today.ToString("yyMMdd").ToString
                    ' The yyyyMMdd strings have a fixed width, so comparing them as text orders
                    ' them by date. For example, TUKI 2002-06-01 gives "20020601", which takes the
                    ' -3 "M" offset, while 2002-05-01 takes -2. Four characters from index 5 of
                    ' the shifted era month are kept.
                    CSVtxt &= IIf(wTUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' HCD values from 001 to 887 append the DIV column from 保険者マスタ, and any other
                    ' code appends one space. IIf evaluates both branches, so the lookup runs for
                    ' every row.
                    CSVtxt &= IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    '7.帳票出力順
                    CSVtxt &= "             "
                    ''8.要介護認定率分子
                    CSVtxt &= "             "
                    ''9.要支援認定率分子
                    CSVtxt &= "        "
                    '10.合計
                    CSVtxt &= IIf((rs("tb1_G0F241") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F241") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F241") + 0)).ToString("000000000000").ToString)
                    '11.第1号
                    CSVtxt &= IIf((rs("tb1_G0F242") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F242") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F242") + 0)).ToString("000000000000").ToString)
                    '12.第2号男
                    CSVtxt &= IIf((rs("tb1_G0F243") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F243") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F243") + 0)).ToString("000000000000").ToString)
                    '13.第2号女
                    CSVtxt &= IIf((rs("tb1_G0F244") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F244") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F244") + 0)).ToString("000000000000").ToString)
                    '14.要支援１
                    CSVtxt &= IIf((rs("tb1_G0F245") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F245") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F245") + 0)).ToString("000000000000").ToString)
                    '15.要支援２
                    CSVtxt &= IIf((rs("tb1_G0F246") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F246") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F246") + 0)).ToString("000000000000").ToString)
                    '16.要介護１
                    CSVtxt &= IIf((rs("tb1_G0F247") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F247") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F247") + 0)).ToString("000000000000").ToString)
                    '17.要介護２
                    CSVtxt &= IIf((rs("tb1_G0F248") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F248") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F248") + 0)).ToString("000000000000").ToString)
                    '18.要介護３
                    CSVtxt &= IIf((rs("tb1_G0F249") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F249") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F249") + 0)).ToString("000000000000").ToString)
                    '19.要介護４
                    CSVtxt &= IIf((rs("tb1_G0F250") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F250") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F250") + 0)).ToString("000000000000").ToString)
                    '20.要介護５
                    CSVtxt &= IIf((rs("tb1_G0F251") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F251") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F251") + 0)).ToString("000000000000").ToString)
                    '21.第1号男
                    CSVtxt &= IIf((rs("tb1_G0F252") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F252") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F252") + 0)).ToString("000000000000").ToString)
                    '22.第1号女
                    CSVtxt &= IIf((rs("tb1_G0F253") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F253") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F253") + 0)).ToString("000000000000").ToString)
                    '23.
                    CSVtxt &= IIf((rs("tb1_G0F254") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F254") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F254") + 0)).ToString("000000000000").ToString)
                    '24.
                    CSVtxt &= IIf((rs("tb1_G0F255") + 0) >= 0, "0" & Abs(Decimal.Parse(rs("tb1_G0F255") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_G0F255") + 0)).ToString("000000000000").ToString)
                    'チェック条件用
                    If IsDBNull(wTUKI) Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of TUKI, or of NENDO on the
                        ' other branch.
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    '帳票種別
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2F1", IIf(rs("tb1_HCD") = 999, "2F2", IIf(rs("tb1_HCD") = 888, "2F3", "2F4")))

                    '明細データ用条件
                    keys3(DCNT) = int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the two-digit prefecture and three-digit insurer
                    ' codes used in the record. keys4 therefore carries the former insurer code
                    ' when one exists.
                    keys4(DCNT) = int32.Parse(wbHCD).ToString("000").ToString
                    '帳票が１７種の時の自動作成用
                    keys5(DCNT) = "17"
                    ' The record goes into ary at the same index as its keys, so readers of these
                    ' arrays must pair them by index.
                    ary(DCNT) = CSVtxt
                Loop
            End If
        Catch er As Exception
            ' The original exception is kept as the inner exception, and the message is prefixed
            ' with the method name.
            Throw New Exception("DGFOS17 " & er.Message, er)
        Finally
            ' Finally disposes the reader on success and on failure, including when the reader was
            ' never assigned.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DGFOS17 = True
    End Function

    ''' <summary>
    ''' Returns the trimmed input only when it is one or more ASCII digits 0–9. For example, " 13 "
    ''' becomes "13". A Nothing value is treated as empty.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As String) As String
        Dim s As String = If(value, "").Trim()
        ' An empty or all-blank value throws ArgumentException, because no number was given.
        If s.Length = 0 Then Throw New ArgumentException("数値が指定されていません。")
        For Each c As Char In s
            ' Any character outside 0–9 throws, including a sign, a decimal point, full-width
            ' digits or an inner space. So "1a" and "-3" are both rejected.
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("数値以外の値が指定されています。")
        Next
        Return s
    End Function

End Class

End Namespace
