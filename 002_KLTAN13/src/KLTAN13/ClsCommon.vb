Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' 共通処理クラスです。日付・ログ・タスクの処理は ClsCommon2 が持ち、ここには画面が使う
''' 残りの処理（端数処理、文字列、参照、ログ情報）を置きます。
''' </summary>
Public Class ClsCommon
    Inherits ClsCommon2

    ''' <summary>エラーログの書式（IP、ブラウザ、ユーザ、画面、処理、Source、Message）</summary>
    Public ReadOnly ErrorLogMessageFormat As String = "IP={0} ブラウザ={1} ユーザ={2} 画面={3} 処理={4} Source={5} Message={6}"

    Public Structure MenuF
        Dim 処理F As Integer
        Dim 被保F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer
        Dim 選択F() As Integer
    End Structure

    Public Structure PriSel_Struct
        Dim Sel() As Integer
    End Structure

    Public Sub New()
        ' gDsn becomes the connection name that OpenDb falls back on whenever a caller passes an
        ' empty DSN, so Refer, Refer2, ExistValue and the first Log_Put all use it by default.
        gDsn = "kokuho"
    End Sub

    ''' <summary>
    ''' 端数処理です。pMode 0：切り捨て、1：四捨五入、2：切り上げ（pDigits 桁に）
    ''' </summary>
    Public Function Round(ByVal pValue As Decimal, ByVal pDigits As Integer, ByVal pMode As Integer) As Decimal
        ' The scale is built as a Double and then converted, so pDigits 2 gives 100 and pDigits 0
        ' gives 1.
        Dim wScale As Decimal = CDec(10 ^ pDigits)
        Select Case pMode
            Case 0
                ' Truncate drops the fraction toward zero: 12.345 with 2 digits gives 1234.5, then
                ' 1234, then 12.34, and -12.345 gives -12.34.
                Return Decimal.Truncate(pValue * wScale) / wScale
            Case 2
                ' The ceiling is taken on the magnitude and the sign is restored, so -12.341 with
                ' 2 digits gives -(1235 / 100) = -12.35, rounding away from zero on both sides.
                Return Math.Sign(pValue) * Decimal.Ceiling(Math.Abs(pValue) * wScale) / wScale
            Case Else
                ' Mode 1 and every other value besides 0 and 2 land here, so 12.345 with 2 digits
                ' gives 12.35. Math.Round on Decimal accepts only 0 to 28 digits.
                Return Math.Round(pValue, pDigits, MidpointRounding.AwayFromZero)
        End Select
    End Function

    ''' <summary>SQL の '...' の中に置く文字列の引用符を二重にします。</summary>
    Public Function SanitizeSQL(ByVal pText As String) As String
        If pText Is Nothing Then Return ""
        Return pText.Replace("'", "''")
    End Function

    ''' <summary>文字列を pMaxLength 文字までに切ります（0 以下は切りません）。</summary>
    Public Function StrCut(ByVal pText As String, ByVal pMaxLength As Integer) As String
        If pText Is Nothing Then Return ""
        ' A pMaxLength of 0 or less keeps the whole text, and "abcdef" with 3 gives "abc".
        If pMaxLength > 0 AndAlso pText.Length > pMaxLength Then Return pText.Substring(0, pMaxLength)
        Return pText
    End Function

    Public Function 区分名表示1(ByVal pCD5 As Integer) As String
        ' Today's date is passed as the reference date to 区分名表示2.
        Return 区分名表示2(pCD5, Date.Today)
    End Function

    Private Function OpenDb(ByVal pDsn As String) As OdbcDbIf
        Dim wDb As New OdbcDbIf
        ' The caller owns the returned connection and must dispose it.
        wDb.Connect(If(pDsn = "", gDsn, pDsn))
        Return wDb
    End Function

    ''' <summary>
    ''' 最初の行の値を文字列で返します。行がないときは数値項目なら "0"、それ以外は "" です。
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As String
        Dim wDb As OdbcDbIf = Nothing
        Dim bNum As Boolean = False
        Dim wName As String = pItem
        Try
            wDb = OpenDb(pDsn)
            ' Any of + - * / marks pItem as an expression, so it is aliased "item", read by that
            ' name and treated as numeric.
            If pItem.IndexOfAny("+-*/".ToCharArray()) >= 0 Then
                bNum = True
                wName = "item"
                pItem = pItem & " as item"
            Else
                ' The schema name is compared against pItem in lower case. If no column matches,
                ' bNum stays False and a missing value gives "".
                For Each col As DataRow In wDb.GetSchema(pTable.ToLower()).Rows
                    If col("COLUMN_NAME").ToString() = pItem.ToLower() Then
                        Dim wType As String = col("TYPE_NAME").ToString().ToLower()
                        ' Any type name containing char, text, date or time counts as text. Every
                        ' other type counts as numeric.
                        bNum = Not (wType.Contains("char") OrElse wType.Contains("text") OrElse wType.Contains("date") OrElse wType.Contains("time"))
                        Exit For
                    End If
                Next
            End If
            Dim myReader As OdbcDataReader = wDb.ExecuteSql2("SELECT " & pItem & " FROM " & pTable & If(pCond <> "", " Where " & pCond, "") & ";", -1)
            ' The default is set before reading, so both an empty result and a NULL in the first
            ' row keep it.
            Refer = If(bNum, "0", "")
            If myReader.Read() AndAlso Not myReader.IsDBNull(myReader.GetOrdinal(wName)) Then
                Refer = myReader(wName).ToString()
            End If
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            ' The connection is disposed in Finally, so it is released on both success and
            ' failure.
            If wDb IsNot Nothing Then wDb.Dispose()
        End Try
    End Function

    ''' <summary>最初の行の最初の列を数値で返します。行がないか NULL のときは 0 です。</summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal
        Dim wDb As OdbcDbIf = Nothing
        Refer2 = 0
        ' Only column 0 is read, so the alias is not needed to find the value.
        If pItem.IndexOfAny("+-*/".ToCharArray()) >= 0 Then pItem = pItem & " as item"
        Try
            wDb = OpenDb(pDsn)
            Dim myReader As OdbcDataReader = wDb.ExecuteSql2("SELECT " & pItem & " FROM " & pTable & If(pCond <> "", " Where " & pCond, "") & ";", -1)
            ' A NULL, such as SUM over no matching rows, leaves the 0 that was set at the start.
            If myReader.Read() AndAlso Not myReader.IsDBNull(0) Then Refer2 = myReader(0)
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If wDb IsNot Nothing Then wDb.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' pItem = pData の行が pTable にあるかを返します。pKbn = 1 はあれば True、それ以外は
    ''' なければ True です。
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        ' pData goes to ExistValue as a parameter instead of being written into the SQL, so it
        ' needs no quoting.
        Return ExistValue(pKbn, pData, pTable, pItem, pCond)
    End Function

    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        Return ExistValue(pKbn, pData, pTable, pItem, pCond)
    End Function

    Private Function ExistValue(ByVal pKbn As Integer, ByVal pData As Object, ByVal pTable As String, ByVal pItem As String, ByVal pCond As String) As Boolean
        Dim wDb As OdbcDbIf = Nothing
        Try
            wDb = OpenDb("")
            Dim dt As DataTable = wDb.ExecuteSql("SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = ?" & If(pCond <> "", " AND " & pCond, "") & ";", New Object() {pData})
            ' A row count is compared with the mode. For example, pKbn 1 with rows gives True =
            ' True, which is True. Any other pKbn with no rows gives False = False, which is also
            ' True.
            Return (dt.Rows.Count > 0) = (pKbn = 1)
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            If wDb IsNot Nothing Then wDb.Dispose()
        End Try
    End Function

    ''' <summary>操作の記録を log情報 に書きます（業務・動作内容・備考つき）。</summary>
    Public Sub Log_Put(ByVal pUser As String, ByVal pNendo As Date, ByVal pTuki As Date, ByVal pHname As String, ByVal pGyoumu As String, ByVal pNaiyou As String, Optional ByVal pBikou As String = "")
        ' This overload opens and disposes its own connection for one write.
        Dim wDb As OdbcDbIf = OpenDb("")
        Try
            Log_Put(wDb, pUser, pNendo, pTuki, pHname, pGyoumu, pNaiyou, pBikou)
        Finally
            wDb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The caller's connection is used and not disposed, so several writes can share one
    ''' connection.
    ''' </summary>
    Public Sub Log_Put(ByVal pDb As OdbcDbIf, ByVal pUser As String, ByVal pNendo As Date, ByVal pTuki As Date, ByVal pHname As String, ByVal pGyoumu As String, ByVal pNaiyou As String, ByVal pBikou As String)
        ' The timestamp comes from the application clock, and the eight values must follow the
        ' column order.
        pDb.ExecuteSql5("INSERT INTO log情報 (日時, USERID, NENDO, TUKI, 保険者名, 業務, 動作内容, 備考) VALUES (?, ?, ?, ?, ?, ?, ?, ?);",
                        New Object() {DateTime.Now, pUser, pNendo, pTuki, pHname, pGyoumu, pNaiyou, pBikou})
    End Sub

End Class
End Namespace
