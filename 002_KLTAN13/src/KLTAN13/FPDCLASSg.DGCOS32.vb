' Builds fixed-width text records of data kind "32" from monthly GETUC03 rows for one prefecture
' code and a month range, optionally narrowed to one insurer code. DGCOS32 builds the SQL, using
' DGCOS32ToNumericLiteral to check the codes, and reads the rows through db.ExecuteSql2. For each
' row it picks an insurer code, formats the header fields, then appends fifteen signed amount
' fields. Each record goes to ary, with sort keys in keys1 to keys5, at index DCNT. DCNT and these
' arrays belong to the partial class, so every call appends after the entries left by earlier
' calls.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "N1件数データテーブル作成関数"
    ''' <summary>
    ''' The two month arguments are compared as strings with BETWEEN on TUKI, so both ends are
    ''' inclusive. An empty insurer argument drops the HCD filter.
    ''' </summary>
    Public Function DGCOS32(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim readOdbc As OdbcDataReader = Nothing

        Dim sqlstr As String = ""
        Dim sqlwstr As String = ""
        Dim rtn As Boolean = True


        'SELECT文の作成
        sqlstr = "select "
        sqlstr &= " tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"

        sqlstr &= ",tb1.G0C466 as tb1_G0C466"
        sqlstr &= ",tb1.G0C467 as tb1_G0C467"
        sqlstr &= ",tb1.G0C468 as tb1_G0C468"
        sqlstr &= ",tb1.G0C469 as tb1_G0C469"
        sqlstr &= ",tb1.G0C470 as tb1_G0C470"
        sqlstr &= ",tb1.G0C471 as tb1_G0C471"
        sqlstr &= ",tb1.G0C472 as tb1_G0C472"
        sqlstr &= ",tb1.G0C473 as tb1_G0C473"
        sqlstr &= ",tb1.G0C474 as tb1_G0C474"
        sqlstr &= ",tb1.G0C475 as tb1_G0C475"
        sqlstr &= ",tb1.G0C476 as tb1_G0C476"
        sqlstr &= ",tb1.G0C477 as tb1_G0C477"
        sqlstr &= ",tb1.G0C478 as tb1_G0C478"
        sqlstr &= ",tb1.G0C479 as tb1_G0C479"
        sqlstr &= ",tb1.G0C480 as tb1_G0C480"
        sqlstr &= " from GETUC03 as tb1 "

        ' Both branches keep only rows whose insurer exists in 保険者マスタ for the same TCD and whose
        ' 報告マスタ G_FPD is 1. Both also exclude HCD 901 to 914. They differ only in the optional HCD
        ' condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            ' Single quotes in the month strings are doubled so each value stays inside its quoted
            ' literal. TCD goes in unquoted only after the helper has confirmed it holds digits.
            sqlstr &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & DGCOS32ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                   & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else

            sqlstr &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & DGCOS32ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                   & "   and   tb1.HCD=" & DGCOS32ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                   & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

            End If

        ' The catch always rethrows, so whenever this method returns normally, rtn has been reset
        ' to True.
        rtn = False
        Try
            readOdbc = db.ExecuteSql2(sqlstr)


            ' With no matching rows, DCNT and all arrays are left exactly as they were.
            If readOdbc.HasRows = True Then

                Do Until readOdbc.Read() = False

                    Dim wtimes As DateTime = readOdbc("tb1_TUKI")
                    Dim wNengappi As DateTime = readOdbc("tb1_NENDO")

                    ' OLDHCD from 保険者マスタ replaces the row's HCD in the record and in keys4. A
                    ' result of "0" is treated like an empty one, so the row's own HCD is used.
                    ' Example: OLDHCD "0" with HCD 105 gives "105", while OLDHCD "42" gives "042".
                    Dim rHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & readOdbc("tb1_TCD") & " and " & "HCD=" & readOdbc("tb1_HCD"))
                    If rHCD = "0" Then
                        rHCD = ""
                    End If
                    Dim gHCD As String = IIf(rHCD <> "", rHCD, readOdbc("tb1_HCD"))

                    '件数分loop
                    DCNT = DCNT + 1
                    ' DCNT is raised before the resize, and ReDim Preserve keeps earlier entries.
                    ' This keeps all seven arrays at the same upper bound, so a record and its
                    ' keys share one index.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' sqlwstr is reset for each row because the record is built by concatenation
                    ' in a fixed field order.
                    sqlwstr = ""

                    '③データ作成年月（年月）
                    sqlwstr &= GetWareki(readOdbc("tb1_NENDO")).Substring(5, 2)
                    ' The record opens with characters 5–6 of GetWareki(NENDO) and characters 5–8
                    ' of GetWarekiYM(TUKI). Next come TCD padded to 2 digits and the insurer code
                    ' padded to 3 (13 and 5 give "13005"), then "C ", "32", "1" and today's date
                    ' as yyMMdd. The review month comes from TUKI moved back 3 months if TUKI is
                    ' on or after 2002-06-01 and HCD is 1–299 or 999. Otherwise it is moved back 2
                    ' months. Example: TUKI 2003-04 with HCD 100 goes back to 2003-01, but with
                    ' HCD 500 it goes back to 2003-02.
                    sqlwstr &= GetWarekiYM(readOdbc("tb1_TUKI")).Substring(5, 4)

                    '②都道府県番号
                    sqlwstr &= Integer.Parse(readOdbc("tb1_TCD")).ToString("00").ToString()

                    '③保険者番号
                    sqlwstr &= Integer.Parse(gHCD).ToString("000").ToString()

                    'レコード区分
                    sqlwstr &= "C "
                    'データ種別
                    sqlwstr &= "32"
                    'システム化記号
                    sqlwstr &= "1"

                    '作成年月日
                    sqlwstr &= Date.Today.ToString("yyMMdd").ToString()

                    '審査年月（提出年月）
                    sqlwstr &= IIf(wtimes.ToString("yyyyMMdd").ToString >= "20020601" And (readOdbc("tb1_HCD") >= 1 And readOdbc("tb1_HCD") <= 299 Or readOdbc("tb1_HCD") = 999), _
                                  GetWarekiYM(HIdukeWA(readOdbc("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(readOdbc("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '分類
                    sqlwstr &= IIf(readOdbc("tb1_HCD") >= "001" And readOdbc("tb1_HCD") <= "887", _
                                   Refer("保険者マスタ", "DIV", "TCD=" & readOdbc("tb1_TCD") & " and " & "HCD" & "=" & readOdbc("tb1_HCD")), " ")

                    ' Before this padding, HCD 001 to 887 appends the DIV column from 保険者マスタ, and
                    ' any other HCD appends one space.
                    sqlwstr &= "             " '審査方式と対象者

                    sqlwstr &= "             " '予備
                    ' After these blanks, each column G0C466 to G0C480 becomes 13 characters. The
                    ' first is "0" if the value is zero or more, or "-" if it is negative,
                    ' followed by the absolute value padded to 12 digits. Example: -1234 gives
                    ' "-000000001234" and 0 gives "0000000000000".
                    sqlwstr &= "        " '前期退職の者を含めた医療給付件数

                    '前期退職の者を含めた生活保護受給の件数，被保険者数，総額，一部負担還付金
                    '件数
                    sqlwstr &= IIf(readOdbc("tb1_G0C466") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C466") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C466") + 0)).ToString("000000000000").ToString())
                    '被保険者数
                    sqlwstr &= IIf(readOdbc("tb1_G0C467") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C467") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C467") + 0)).ToString("000000000000").ToString())
                    '総額（療養）
                    sqlwstr &= IIf(readOdbc("tb1_G0C468") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C468") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C468") + 0)).ToString("000000000000").ToString())
                    '総額（移送）
                    sqlwstr &= IIf(readOdbc("tb1_G0C469") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C469") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C469") + 0)).ToString("000000000000").ToString())
                    '一部負担金等（食事療養標準負担額）
                    sqlwstr &= IIf(readOdbc("tb1_G0C470") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C470") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C470") + 0)).ToString("000000000000").ToString())
                    '一部負担金等（生活療養標準負担額）
                    sqlwstr &= IIf(readOdbc("tb1_G0C471") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C471") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C471") + 0)).ToString("000000000000").ToString())
                    '.長（出産）件数
                    sqlwstr &= IIf(readOdbc("tb1_G0C472") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C472") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C472") + 0)).ToString("000000000000").ToString())
                    '.長（出産）総額（出産育児一時金）
                    sqlwstr &= IIf(readOdbc("tb1_G0C473") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C473") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C473") + 0)).ToString("000000000000").ToString())
                    '特別療養費件数（柔道整復）
                    sqlwstr &= IIf(readOdbc("tb1_G0C474") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C474") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C474") + 0)).ToString("000000000000").ToString())
                    '特別療養費総額（柔道整復）
                    sqlwstr &= IIf(readOdbc("tb1_G0C475") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C475") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C475") + 0)).ToString("000000000000").ToString())
                    '特別療養費件数（その他）
                    sqlwstr &= IIf(readOdbc("tb1_G0C476") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C476") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C476") + 0)).ToString("000000000000").ToString())
                    '特別療養費総額（その他）
                    sqlwstr &= IIf(readOdbc("tb1_G0C477") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C477") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C477") + 0)).ToString("000000000000").ToString())
                    '入院時食事療養費標準負担額
                    sqlwstr &= IIf(readOdbc("tb1_G0C478") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C478") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C478") + 0)).ToString("000000000000").ToString())
                    '入院時生活療養費標準負担額
                    sqlwstr &= IIf(readOdbc("tb1_G0C479") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C479") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C479") + 0)).ToString("000000000000").ToString())
                    '一部負担還付金
                    sqlwstr &= IIf(readOdbc("tb1_G0C480") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C480") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(readOdbc("tb1_G0C480") + 0)).ToString("000000000000").ToString())



                    '作成年キー
                    If IsDBNull(wtimes) Then
                        keys1(DCNT) = wNengappi.ToString("yyyy")
                    Else
                        ' The year key is the four-digit year of the TUKI date.
                        keys1(DCNT) = wtimes.ToString("yyyy")
                    End If
                    '伝票区分キー
                    keys2(DCNT) = IIf(readOdbc("tb1_HCD") = 0, "2C1", _
                        IIf(readOdbc("tb1_HCD") = 999, "2C2", _
                        IIf(readOdbc("tb1_HCD") = 888, "2C3", "2C4")))
                    ' Just before this, keys2 maps HCD 0 to "2C1", 999 to "2C2", 888 to "2C3" and
                    ' any other code to "2C4". keys3 and keys4 use the same padding as the record
                    ' header, so a key matches the code inside its record.
                    keys3(DCNT) = Integer.Parse(readOdbc("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(gHCD).ToString("000").ToString()
                    ' This matches the data kind "32" written into the record itself.
                    keys5(DCNT) = "32"
                    ary(DCNT) = sqlwstr

                Loop
            End If

        Catch ex As Exception
            ' Any failure, including a parse or cast error on one row, is rethrown with the method
            ' name as a prefix and the original as the inner exception. By then DCNT may already
            ' count the failed row, leaving that slot of ary unset.
            Throw New Exception("DGCOS32 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If readOdbc IsNot Nothing Then
                readOdbc.Dispose()
            End If
        End Try

        rtn = True
        Return rtn
    End Function

    ''' <summary>
    ''' This is a guard for codes placed unquoted into the SQL text. It trims the value and throws
    ''' ArgumentException for Nothing, an empty value or any character outside 0–9. Otherwise it
    ''' returns the trimmed text with leading zeros kept. Example: " 05 " returns "05", and "1a"
    ''' throws.
    ''' </summary>
    Private Shared Function DGCOS32ToNumericLiteral(ByVal value As String) As String
        Dim v As String = If(value Is Nothing, "", value.Trim())
        If v.Length = 0 Then
            Throw New ArgumentException("数値ではありません: " & value)
        End If
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値ではありません: " & value)
            End If
        Next
        Return v
    End Function
#End Region

End Class
End Namespace
