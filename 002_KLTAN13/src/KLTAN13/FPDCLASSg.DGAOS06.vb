' Builds the FPD 06 records: it selects monthly rows from GETUA0 for one prefecture and a month
' range, turns each row into a fixed-width text line, and appends that line to the class's shared
' ary array. Each line also gets matching entries in keys1 to keys5. DCNT is the shared counter
' that places each line, so lines added by earlier calls stay in place and new ones follow them.
' SqlNumber_FPDCLASSg turns the numeric arguments into plain integer literals before they go into
' the SQL text.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html


Namespace KLTAN13
Partial Public Class FPDCLASSg






    '-------------------------------------
    ' FPD 受領委任払い共通
    '-------------------------------------

    ''---- ファイルに書込  保険者 ----





    '---------------------------------------------
    ' FPD 06
    '---------------------------------------------


    Public Function DGAOS06(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dbReader As Odbc.OdbcDataReader = Nothing

        Dim W_SQL As String = ""
        Dim fd As String = ""

        W_SQL = "select "

        ' ﾃｰﾌﾞﾙ１
        W_SQL = W_SQL + " tb1.NENDO as tb1_NENDO"
        W_SQL = W_SQL + ",tb1.TUKI as tb1_TUKI"
        W_SQL = W_SQL + ",tb1.TCD as tb1_TCD"
        W_SQL = W_SQL + ",tb1.HCD as tb1_HCD"
        W_SQL = W_SQL + ",tb1.G0A085 as tb1_G0A085"
        W_SQL = W_SQL + ",tb1.G0A086 as tb1_G0A086"
        W_SQL = W_SQL + ",tb1.G0A087 as tb1_G0A087"
        W_SQL = W_SQL + ",tb1.G0A088 as tb1_G0A088"
        W_SQL = W_SQL + ",tb1.G0A089 as tb1_G0A089"
        W_SQL = W_SQL + ",tb1.G0A090 as tb1_G0A090"

        W_SQL = W_SQL + " from GETUA0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Any other value adds an
        ' HCD filter for that single insurer. Both branches require a 保険者マスタ row, a 報告マスタ row with
        ' G_FPD=1, and an HCD outside 901–914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' 全件

            W_SQL = W_SQL + " where " _
            & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "'  " _
            & " and   tb1.TCD=" & SqlNumber_FPDCLASSg(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' 単一
            W_SQL = W_SQL + " where " _
            & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "'  " _
            & " and   tb1.TCD=" & SqlNumber_FPDCLASSg(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" _
            & "   and   tb1.HCD=" & SqlNumber_FPDCLASSg(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        DGAOS06 = False

        Try

            'SQL実行
            dbReader = db.ExecuteSql2(W_SQL)

            ' With no rows, DCNT and the arrays stay unchanged and the function still returns
            ' True.
            If dbReader.HasRows Then
                While dbReader.Read
                    'ブレーク時処理
                    Dim wTUKI0 As Date = dbReader("tb1_TUKI")
                    Dim wNENDO0 As Date = dbReader("tb1_NENDO")

                    '旧保険者番号の取得
                    Dim HCDOLD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbReader("tb1_TCD") & " and " & "HCD=" & dbReader("tb1_HCD"))
                    ' An OLDHCD of "0" means there is no old code, so HCDOLDX falls back to the
                    ' current HCD. For example, "0" with HCD "123" gives "123", while OLDHCD "45"
                    ' gives "045" once it is padded below.
                    If HCDOLD = "0" Then
                        HCDOLD = ""
                    End If
                    Dim HCDOLDX As String = IIf(HCDOLD <> "", HCDOLD, dbReader("tb1_HCD"))

                    '▼▼出力行
                    DCNT += 1
                    ' Every array is grown to DCNT with Preserve, so one index refers to the same
                    ' record in ary and in each keys array.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record's layout depends on position alone, so the order and width of
                    ' each appended piece must not change.
                    fd = ""
                    fd = fd & GetWareki(dbReader("tb1_NENDO")).Substring(5, 2)
                    fd = fd & GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)
                    fd = fd & CInt(Integer.Parse(dbReader("tb1_TCD"))).ToString("00").ToString
                    fd = fd & CInt(Integer.Parse(HCDOLDX)).ToString("000").ToString

                    fd = fd & "A "
                    fd = fd & "06"
                    fd = fd & "1"

                    ' Today's date goes into each record, so running the same data on different
                    ' days gives different lines.
                    fd = fd & Date.Today.ToString("yyMMdd").ToString

                    fd = fd & GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)

                    ' The range test compares strings, so "001" to "887" is matched lexically. A
                    ' match appends the insurer's DIV from 保険者マスタ, and anything else appends a
                    ' single space.
                    fd = fd & IIf(dbReader("tb1_HCD") >= "001" And dbReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dbReader("tb1_TCD") & " and " & "HCD" & "=" & dbReader("tb1_HCD")), " ")

                    fd = fd & "             "      '被保険者番号
                    fd = fd & "             "      '訂正前被保険者番号

                    '▼請求額
                    fd = fd & "        "
                    ' Nine 13-character fields are always written as zeros.
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"
                    fd = fd & "0000000000000"

                    ' Each amount is written as a sign character ("0" for zero or more, "-" for
                    ' negative) followed by the absolute value padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 1234 becomes "0000000001234". A value with
                    ' more than 12 digits is printed in full, which makes the line longer.
                    fd = fd & IIf(dbReader("tb1_G0A085") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A085"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A085"))).ToString("000000000000").ToString)

                    fd = fd & IIf(dbReader("tb1_G0A086") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A086"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A086"))).ToString("000000000000").ToString)

                    fd = fd & IIf(dbReader("tb1_G0A087") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A087"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A087"))).ToString("000000000000").ToString)
                    fd = fd & IIf(dbReader("tb1_G0A088") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A088"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A088"))).ToString("000000000000").ToString)

                    fd = fd & IIf(dbReader("tb1_G0A089") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A089"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A089"))).ToString("000000000000").ToString)
                    fd = fd & IIf(dbReader("tb1_G0A090") >= 0, "0" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A090"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dbReader("tb1_G0A090"))).ToString("000000000000").ToString)

                    'ﾌﾞﾚｰｸ点での出力

                    If IsDBNull(wTUKI0) Then
                        keys1(DCNT) = wNENDO0.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI0.ToString("yyyy")
                    End If

                    ' HCD is compared as a number here. For example, "000" gives 2A1, "999" gives
                    ' 2A2, "888" gives 2A3, and every other code gives 2A4.
                    keys2(DCNT) = IIf(dbReader("tb1_HCD") = 0, "2A1", IIf(dbReader("tb1_HCD") = 999, "2A2", IIf(dbReader("tb1_HCD") = 888, "2A3", "2A4")))


                    ' keys3 and keys4 use the same padding as the code fields in the line, so "7"
                    ' becomes "07" and "12" becomes "012".
                    keys3(DCNT) = CInt(Integer.Parse(dbReader("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = CInt(Integer.Parse(HCDOLDX)).ToString("000").ToString
                    keys5(DCNT) = "06"

                    ary(DCNT) = fd


                End While

            End If
        Catch ex As Exception
            ' Any failure while reading or formatting is rethrown with the method name added and
            ' the original exception kept as the inner one. A parse error in SqlNumber_FPDCLASSg
            ' happens before the Try, so it reaches the caller unwrapped.
            Throw New Exception("DGAOS06 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If

        End Try

        ' This line is reached only after the loop has appended every row. A failure inside the
        ' Try leaves through the rethrow, so the caller gets either True or an exception.
        DGAOS06 = True

    End Function


    ''' <summary>
    ''' Long.Parse with the invariant culture rejects empty or non-numeric text with an exception
    ''' and drops leading zeros. For example, "013" becomes "13", so the SQL compares against an
    ''' integer literal.
    ''' </summary>
    Private Shared Function SqlNumber_FPDCLASSg(value As String) As String
        Return Long.Parse(value, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ' FPD 06
End Class
End Namespace
