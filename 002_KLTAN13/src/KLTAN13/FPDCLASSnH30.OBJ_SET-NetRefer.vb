Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 指定配列
    ''' </summary>
    ''' <param name="CNAME"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OBJ_SET(ByVal CNAME As String) As Object

        Dim OBJ As New Object
        ' A name not listed returns this new empty Object rather than Nothing. A listed array
        ' field that has not been created yet returns Nothing, which NEN_SI takes as nothing to
        ' write.
        Select Case CNAME
            Case "GETUAS" : OBJ = GETUAS
            Case "GETUBS" : OBJ = GETUBS
            Case "GETUBS2" : OBJ = GETUBS2
            Case "GETUCS" : OBJ = GETUCS
            Case "GETUCS2" : OBJ = GETUCS2
            Case "GETUCS3" : OBJ = GETUCS3
            Case "GETUCS4" : OBJ = GETUCS4
            Case "GETUCS5" : OBJ = GETUCS5
            Case "GETUES" : OBJ = GETUES
            Case "GETUFS" : OBJ = GETUFS
            Case "GETUFS2" : OBJ = GETUFS2
            Case "GETUFS3" : OBJ = GETUFS3
            Case "GETUFS4" : OBJ = GETUFS4
            Case "GETUFS5" : OBJ = GETUFS5
            Case "SRTWK" : OBJ = SRTWK
            Case "SRTWKDSP" : OBJ = SRTWKDSP
            Case "NENAS" : OBJ = NENAS '20200120追加
            Case "NENB2S" : OBJ = NENB2S '20200120追加
            Case "NENB3S" : OBJ = NENB3S '20200120追加
            Case "NENB4S" : OBJ = NENB4S '20200120追加
            Case "NENBS" : OBJ = NENBS '20200120追加
            Case "NENBS2" : OBJ = NENBS2 '20200120追加
            Case "NENCS" : OBJ = NENCS '20200120追加
            Case "NENCS2" : OBJ = NENCS2 '20200120追加
            Case "NENCS3" : OBJ = NENCS3 '20200120追加
            Case "NENCS4" : OBJ = NENCS4 '20200120追加
            Case "NENCS5" : OBJ = NENCS5 '20200120追加
            Case "NENE2S" : OBJ = NENE2S '20200120追加
            Case "NENE3S" : OBJ = NENE3S '20200120追加
            Case "NENES" : OBJ = NENES '20200120追加
            Case "NENFS" : OBJ = NENFS '20200120追加
            Case "NENFS2" : OBJ = NENFS2 '20200120追加
            Case "NENFS3" : OBJ = NENFS3 '20200120追加
            Case "NENFS4" : OBJ = NENFS4 '20200120追加
            Case "NENFS5" : OBJ = NENFS5 '20200120追加
            Case "NENBS県" : OBJ = NENBS県 '20200120追加
            Case "NENES県" : OBJ = NENES県 '20200120追加
            Case "入所老人S" : OBJ = 入所老人S
            Case "別表MS" : OBJ = 別表MS
            Case "別表NS" : OBJ = 別表NS
            Case "別表US" : OBJ = 別表US
            Case "別表VS" : OBJ = 別表VS
            Case "入所老人年" : OBJ = 入所老人年
            Case "別表M年" : OBJ = 別表M年
            Case "別表N年" : OBJ = 別表N年
            Case "別表U年" : OBJ = 別表U年
            Case "別表V年" : OBJ = 別表V年
        End Select

        Return OBJ

    End Function

    ''' <summary>
    ''' 再計算用ワーク作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SRTWKDSP_CRT() As Boolean

        Dim SQLtxt As String = ""

        Try
            SQLtxt = ""
            ' The work table is emptied first, so afterwards it holds exactly the non-empty rows
            ' of SRTWKDSP.
            SQLtxt += "DELETE FROM SRTWKDSP"
            db.ExecuteSql5(SQLtxt, -1) '20200110ログインセッションエラー対策
            For JJ As Integer = 0 To SRTWKDSP.GetLength(0) - 1
                ' Rows whose first column is empty are skipped rather than treated as the end of
                ' the data, unlike NEN_SI.
                If SRTWKDSP(JJ, 0) <> "" Then
                    SQLtxt = ""
                    SQLtxt += "INSERT INTO SRTWKDSP"
                    SQLtxt += "("
                    SQLtxt += "NENDO"
                    SQLtxt += ",TUKI"
                    SQLtxt += ",TCD"
                    SQLtxt += ",HCD"
                    SQLtxt += ",KIND"
                    SQLtxt += ",YMKIND"
                    SQLtxt += ",DIV"
                    SQLtxt += ",SEL"
                    SQLtxt += ",年度"
                    SQLtxt += ",年月"
                    SQLtxt += ") Values ("
                    ' Values are quoted and placed directly into the statement text. SEL goes in
                    ' unquoted, so it must hold numeric text.
                    SQLtxt += " '" & SRTWKDSP(JJ, 0) & "'" 'NENDO 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 1) & "'" 'TUKI 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 2) & "'" 'TCD 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 3) & "'" 'HCD 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 4) & "'" 'KIND 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 5) & "'" 'YMKIND 
                    SQLtxt += ",'" & SRTWKDSP(JJ, 6) & "'" 'DIV
                    SQLtxt += "," & SRTWKDSP(JJ, 7) 'SEL
                    SQLtxt += ",'" & SRTWKDSP(JJ, 8) & "'" '年度 
                    ' An empty 年月 is stored as NULL, while other empty columns are stored as empty
                    ' strings.
                    If SRTWKDSP(JJ, 9) <> "" Then
                        SQLtxt += ",'" & SRTWKDSP(JJ, 9) & "'" '年月 
                    Else
                        SQLtxt += ",Null" '年月 
                    End If
                    SQLtxt += ")"

                    db.ExecuteSql5(SQLtxt, -1) '20200110ログインセッションエラー対策
                End If
            Next

        Catch ex As Exception
            ' The message names the routine, and the original error is kept as the inner
            ' exception.
            Throw New Exception("SRTWKDSP_CR " & ex.Message, ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 項目値参照
    ''' </summary>
    ''' <param name="pTable">Table Name</param>
    ''' <param name="pItem">Item Name</param>
    ''' <param name="pCond">Condition</param>
    ''' <returns>String </returns>
    ''' <remarks></remarks>
    Public Function Refer(ByVal pTable As String,
                           ByVal pItem As String,
                           Optional ByVal pCond As String = "") As String

        ' Returns the first row's value of pItem as text. The column type decides whether a NULL
        ' value or no row gives "0" or "".
        Refer = ""

        Dim unary As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim strwk As String = ""
        Dim dt As New DataTable
        Dim strtype As String
        Dim itemnum As Boolean = False

        'Columnはスキーマテーブルから演算項目には部品を使わない
        '演算項目は単体項目の合計を返す

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or
            pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            unary = True
            itemnum = True
            pItem += " As item"
        End If
        ' pTable, pItem and pCond are placed into the SQL text as given, so pCond must be a
        ' complete condition such as "TCD=13 and HCD=1".
        strwk = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strwk = strwk & " Where " & pCond
        End If
        strwk = strwk & ";"

        Try

            If Not unary Then
                ' Looks up the column's type in the table schema. A type containing char, date or
                ' time makes the item text; any other type makes it numeric. A name not found in
                ' the schema leaves itemnum False, so the item is handled as text.
                dt = db.GetSchema(pTable.ToLower)
                For ii As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(ii)("COLUMN_NAME").ToString = pItem.ToLower Then
                        strtype = CStr(dt.Rows(ii)("TYPE_NAME"))
                        If strtype.IndexOf("varchar", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            strtype.IndexOf("char", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            strtype.IndexOf("Date", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            strtype.IndexOf("time", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            strtype.IndexOf("timestamp", System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                            itemnum = False
                            Exit For
                        Else
                            itemnum = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Only the first row is read, and any further matching rows are ignored.
            myReader = db.ExecuteSql2(strwk, -1)

            If myReader.HasRows() Then
                myReader.Read()
                If unary Then
                    Refer = GetValue(myReader, "item", itemnum)
                Else
                    Refer = GetValue(myReader, pItem, itemnum)
                End If
            Else
                ' With no matching row, numeric items give "0" and text items give "". NEN_OS
                ' relies on this "0" to mean there is no old insurer code.
                If itemnum = True Then
                    Refer = "0"
                Else
                    Refer = ""
                End If
            End If

        Catch ex As Exception
            ' The message is "Refer" followed directly by the original text, and the cause is kept
            ' as the inner exception.
            Throw New Exception("Refer" & ex.Message, ex)
        Finally
            ' The reader is disposed whether or not the query succeeded.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return Refer

    End Function

    ''' <summary>
    ''' 項目値参照　実体
    ''' </summary>
    ''' <param name="pTable">Table Name</param>
    ''' <param name="pItem">Item Name</param>
    ''' <param name="pCond">Condition</param>
    ''' <returns>Decimal </returns>
    ''' <remarks></remarks>
    Public Function Refer2(ByVal pTable As String, 'テーブル名
                           ByVal pItem As String, '項目名
                           Optional ByVal pCond As String = "") As Decimal '検索条件

        ' Returns the first column of the first row as Decimal. No row or a NULL value leaves 0.
        ' There is no schema lookup here.
        Refer2 = 0

        Dim myReader As OdbcDataReader = Nothing
        Dim strwk As String = ""
        Dim dt As New DataTable

        '計算項目は単体項目の合計を返す

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or
            pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem += " As item"
        End If
        strwk = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strwk = strwk & " Where " & pCond
        End If
        strwk = strwk & ";"

        Try

            myReader = db.ExecuteSql2(strwk, -1)

            If myReader.HasRows Then
                myReader.Read()
                ' Decimal.Parse reads the value's text under the current culture.
                If Not myReader.IsDBNull(0) Then Refer2 = Decimal.Parse(myReader(0).ToString)
            End If

        Catch ex As Exception
            Throw New Exception("Refer2" & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return Refer2

    End Function


    ''' <summary>
    ''' Reads the named column of the reader's current row, so Read must already have been called.
    ''' NULL becomes "0" when pNum is True and "" otherwise; any other value becomes its ToString
    ''' text.
    ''' </summary>
    Function GetValue(ByVal myReader As OdbcDataReader,
                  ByVal strName As String,
                  ByVal pNum As Boolean) As String

        Dim wstr As String = ""
        Dim i As Integer = 0

        i = myReader.GetOrdinal(strName)

        If myReader.IsDBNull(i) Then
            If pNum = True Then wstr = "0" Else wstr = ""
        Else
            wstr = myReader.GetValue(i).ToString()
        End If

        Return wstr
    End Function

    ''' <summary>
    ''' 項目値参照 Decimal
    ''' </summary>
    ''' <param name="pTable">Table Name</param>
    ''' <param name="pItem">Item Name</param>
    ''' <param name="pCond">Condition</param>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    ''' '20200123追加
    Public Function NetRefer(ByVal pTable As String, 'テーブル名
                           ByVal pItem As String, '項目名
                           Optional ByVal pCond As String = "") As Decimal '検索条件

        ' Runs the same query as Refer2, but no matching row returns 1 instead of 0.
        NetRefer = 0

        Dim myReader As OdbcDataReader = Nothing
        Dim strwk As String = ""

        '計算項目は単体項目の合計を返す

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or
            pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem += " As item"
        End If
        strwk = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strwk = strwk & " Where " & pCond
        End If
        strwk = strwk & ";"

        Try

            myReader = db.ExecuteSql2(strwk, -1)

            If myReader.HasRows Then
                myReader.Read()
                ' A NULL value converts to empty text, which Decimal.Parse rejects with a
                ' FormatException; that exception is then wrapped below.
                NetRefer = Decimal.Parse(myReader(0).ToString)
            Else NetRefer = 1
            End If

        Catch ex As Exception
            ' Only "NetRefer" is used as the message, and the cause is kept as the inner
            ' exception.
            Throw New Exception("NetRefer", ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return NetRefer

    End Function

End Class
End Namespace
