Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Namespace KLTAN13

Partial Public Class NanClass
    Inherits System.Web.UI.Page

#Region "前処理済解除"
    ''' <summary>
    ''' Sets 前処理F and 画面F to 1 on 状況F rows of the given NENDO and TCD with DIV 'N', skipping rows
    ''' whose HCD is 0, 888 or 999. g選択 picks the rows. With 0, only the row whose HCD equals gHCD
    ''' is updated. With 1, gHCD is ignored and every HCD is updated whose 保険者マスタ row for the same
    ''' TCD and HCD has SEL = 1. With any other value both branches are false and nothing changes.
    ''' </summary>
    Public Function NS前(ByVal gTCD As Integer,
                              ByVal gHCD As Integer,
                              ByVal gNENDO As Date,
                              ByVal g選択 As Integer) As Boolean
        Dim Sql As String = ""
        Dim cClsComT As New ClsCommon

        Try

            Sql = ""
            Sql += " UPDATE 状況F as t1"
            Sql += "   SET 前処理F = 1"
            Sql += "      ,画面F   = 1"
            ' The date text comes from Visual Basic's default Date-to-String conversion, so its
            ' form follows the current culture and must be one the database accepts for NENDO.
            ' Example with g選択 = 1: the first branch reads "t1.HCD = gHCD AND 1 = 0", which is
            ' always false, so only the SEL subquery decides.
            Sql += "  WHERE t1.NENDO = '" & gNENDO & "' AND t1.TCD = " & gTCD & " AND ((t1.HCD = " & gHCD & " AND " & g選択 & "  = 0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))  AND t1.DIV='N' AND t1.HCD<>0 AND t1.HCD<>888 AND t1.HCD<>999 "
            ' Connect and the Finally block bracket the single update. Whether the update succeeds
            ' or throws, db is disconnected and disposed afterwards. Callers must not rely on db
            ' staying open after this method.
            db.Connect("kokuho")
            ' The affected-row count from ExecuteSql5 is discarded. The method returns True even
            ' when zero rows matched; False is never returned, since failure surfaces only as an
            ' exception.
            db.ExecuteSql5(Sql)
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so the failing statement can be traced.
            Throw New Exception("NS前 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Uses the same row filter and g選択 rule as NS前, but sets only 集計F. It has the same connect,
    ''' execute, disconnect and dispose sequence on db.
    ''' </summary>
    Public Function NS特(ByVal gTCD As Integer,
                              ByVal gHCD As Integer,
                              ByVal gNENDO As Date,
                              ByVal g選択 As Integer) As Boolean
        Dim Sql As String = ""
        Dim cClsComT As New ClsCommon

        Try

            Sql = ""
            Sql += " UPDATE 状況F as t1"
            Sql += "   SET 集計F = 1"
            Sql += "  WHERE t1.NENDO = '" & gNENDO & "' AND t1.TCD = " & gTCD & " AND ((t1.HCD = " & gHCD & " AND " & g選択 & "  = 0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))  AND t1.DIV='N' AND t1.HCD<>0 AND t1.HCD<>888 AND t1.HCD<>999 "
            db.Connect("kokuho")
            db.ExecuteSql5(Sql)
        Catch ex As Exception
            Throw New Exception("NS特 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function
#End Region
    ''' <summary>
    ''' pKbn = 1 returns True when the query yields at least one row. Any other pKbn inverts this
    ''' and returns True only when no row matches. Runs on db as it stands and neither connects nor
    ''' disconnects, so the caller must have db open.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pTable As String, ByVal pData As String, Optional ByVal pCond As String = "") As Boolean
        Exist = False

        Dim mySql As String = ""
        ' pData, pTable and pCond are inserted as raw SQL text. With an empty pCond no WHERE is
        ' added, so the whole table is tested. Example: pKbn 0, pTable "T", pData "A", pCond "B=1"
        ' gives "SELECT A FROM T WHERE B=1;", which returns True when no row has B=1.
        mySql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            mySql = mySql & " WHERE " & pCond
        End If
        mySql = mySql & ";"

        Try
            Dim ds As OdbcDataReader
            ds = db.ExecuteSql2(mySql)

            ' Only HasRows is consulted and no row is read, so the selected column list affects
            ' nothing but the SQL's validity.
            If ds.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

            ds.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Same rule as the other overload, but runs on the connection passed in as pDb. This lets a
    ''' caller check existence on its own connection or inside its own transaction instead of on db.
    ''' </summary>
    Public Function Exist(ByVal pDb As OdbcDbIf, ByVal pKbn As Integer, ByVal pTable As String, ByVal pData As String, Optional ByVal pCond As String = "") As Boolean
        Exist = False

        Dim mySql As String = ""
        mySql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            mySql = mySql & " WHERE " & pCond
        End If
        mySql = mySql & ";"

        Try
            Dim ds As OdbcDataReader
            ds = pDb.ExecuteSql2(mySql)

            If ds.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

            ds.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try
    End Function
    '日付の和暦操作  月日してね
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As Date
        ' An empty pDate returns Nothing, which for Date is its default value. An 8-character
        ' pDate is treated as yyyymmdd and given slashes; anything else goes straight to
        ' Date.Parse with the current culture. pYM "Y", "M" or "D" picks the unit for adding KAZU;
        ' any other pYM returns the parsed date unchanged. CInt throws on a non-numeric KAZU, and
        ' the error is wrapped with "HizukeWa".
        Dim strDate As String = pDate
        Try
            If pDate = "" Then
                HIdukeWA = Nothing
                Return HIdukeWA
            End If

            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            Dim Wdate As Date
            Wdate = Date.Parse(pDate)

            If pYM = "Y" Then
                Wdate = Wdate.AddYears(CInt(KAZU))
            End If
            If pYM = "M" Then
                ' AddMonths clamps to the last day of the target month, so adding one month to a
                ' January 31 yields the last day of February.
                Wdate = Wdate.AddMonths(CInt(KAZU))
            End If
            If pYM = "D" Then
                Wdate = Wdate.AddDays(CInt(KAZU))
            End If

            ' The date is turned into text and parsed back with CDate. Both steps use the current
            ' culture, so the round trip keeps the same value.
            strDate = Wdate.ToString
            HIdukeWA = CDate(strDate)

            Return HIdukeWA
        Catch ex As Exception
            Throw New Exception("HizukeWa" & ex.Message, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE..EDATE range contains pDate. This is a text comparison in
    ''' SQL, so pDate must be written in the same sortable form as those columns. Uses its own
    ''' OdbcDbIf, opened and closed here, so it does not touch db. Returns "" when no range matches.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String
        Dim myGengo As String = ""
        Dim myNo As String
        Dim ds2 As OdbcDataReader = Nothing
        Dim dBase2 As New OdbcDbIf

        GetWareki = ""
        Dim Sql As String = ""
        ' Doubling single quotes keeps any quote in pDate inside the SQL string literal.
        Sql = "Select * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"
        Try
            dBase2.Connect("kokuho")
            ds2 = dBase2.ExecuteSql2(Sql)
            If ds2.HasRows Then
                ' Only the first matching row is used, so overlapping ranges resolve to whichever
                ' row the database returns first.
                ds2.Read()
                myGengo = ds2("GENGO")
                myNo = ds2("SDATE")
                myNo = myNo.Substring(0, 4)
                ' Counts the start year as year 1: the era number is pDate's year minus SDATE's
                ' year plus 1. A pDate in the start year gives 1 and the following year gives 2.
                ' Both strings must begin with a four-digit year, or Integer.Parse throws.
                myNo = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(myNo) + 1)
                ' The result has two leading spaces, then the era name, a space and the number.
                GetWareki = "  " & myGengo & " " & myNo.ToString
            End If
        Catch ex As Exception
            Throw New Exception("GetWareki" & ex.Message, ex)
        Finally
            If ds2 IsNot Nothing Then
                ds2.Dispose()
            End If
            dBase2.Disconnect()
            dBase2.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Same era lookup as GetWareki, but it runs on db, which the caller must already have
    ''' connected, and it leaves that connection open. Only the reader is disposed here.
    ''' </summary>
    Public Function GetWarekiYM(ByVal pDate As String) As String
        Dim myGengo As String = ""
        Dim myNo As String
        Dim ds2 As OdbcDataReader = Nothing
        GetWarekiYM = ""
        Dim Sql As String = ""
        Sql = "Select * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"
        Try
            ds2 = db.ExecuteSql2(Sql)
            If ds2.HasRows Then
                ds2.Read()
                myGengo = ds2("GENGO")
                myNo = ds2("SDATE")
                myNo = myNo.Substring(0, 4)
                myNo = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(myNo) + 1)

                ' Appends characters 5 and 6 of pDate, the month in "yyyy/mm" or "yyyy-mm" text,
                ' directly after the era number with no separator. Era year 3 with month "04"
                ' gives "  <GENGO> 304".
                GetWarekiYM = "  " & myGengo & " " & myNo.ToString & pDate.Substring(5, 2)
            End If
        Catch ex As Exception
            Throw New Exception("GetWareki" & ex.Message, ex)
        Finally
            If ds2 IsNot Nothing Then
                ds2.Dispose()
            End If
        End Try

    End Function

End Class
''' <summary>
''' データベース操作クラスです
''' </summary>
Public Class OdbcDbIf2
    ''' <summary>
    ''' Connection owned by this instance. Connect creates it on the first call and reuses the same
    ''' object on later calls.
    ''' </summary>
    Protected _con As OdbcConnection            'コネクション
    ''' <summary>
    ''' Passed to every command built here. It is Nothing outside a transaction and is cleared again
    ''' after commit or rollback.
    ''' </summary>
    Protected _trn As OdbcTransaction           'トランザクション
    Public Sub New()
        _con = Nothing
        _trn = Nothing
    End Sub

    ''' <summary>
    ''' データベースに接続します
    ''' </summary>
    ''' <param name="dsn">ODBC接続文字列</param>
    ''' <param name="uid">省略時は DSN に設定したユーザー</param>
    ''' <param name="pas">省略時は DSN に設定したパスワード</param>
    ''' <param name="ctm">コネクションタイムアウト</param>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Sub Connect(Optional ByVal dsn As String = "kokuho", _
                       Optional ByVal uid As String = "", _
                       Optional ByVal pas As String = "", _
                       Optional ByVal ctm As Integer = -1)
        Dim cClsComT As New ClsCommon

        Try
            ' The OdbcConnection is reused rather than replaced. Setting ConnectionString on an
            ' already open connection throws, so Connect must not be called twice without
            ' Disconnect in between; that error surfaces as "Connect Error".
            If _con Is Nothing Then
                _con = New OdbcConnection
            End If

            Dim myConnectionString As String = ""           'コネクションストリング
            ' The string starts with a leading semicolon. Example: dsn "kokuho", no uid or pas,
            ' ctm 30 gives ";DSN=kokuho;Connect Timeout=30". Empty uid or pas are left out so the
            ' DSN's stored values apply, and ctm -1 leaves the driver's default timeout.
            myConnectionString = myConnectionString + ";DSN=" + dsn
            If uid <> "" Then myConnectionString = myConnectionString + ";UID=" + uid
            If pas <> "" Then myConnectionString = myConnectionString + ";PWD=" + pas
            If ctm > -1 Then                                'コネクションタイムアウト
                myConnectionString = myConnectionString + ";Connect Timeout=" + ctm.ToString
            End If
            _con.ConnectionString = myConnectionString

            _con.Open()
        Catch ex As OdbcException
            Dim myError As String = ""
            ' Joins the message of every ODBC error record, each followed by a space, into one
            ' message. The original exception is kept as the inner exception. Every method in this
            ' class reports ODBC errors this way.
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("Connect Error " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' データベースから切断します
    ''' </summary>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Sub Disconnect()
        Try
            ' Requires that Connect has been called first. A Nothing _con raises
            ' NullReferenceException, which is rethrown as "Disconnect Error".
            _con.Close()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("Disconnect Error " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' SQLを実行します(DataTable)
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <param name="ctm">コマンドタイムアウト</param>
    ''' <returns>DataTable</returns>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Function ExecuteSql(ByVal sql As String, _
                               Optional ByVal ctm As Integer = -1) As DataTable
        ' Fills a DataTable through an adapter on the current connection and transaction. ctm
        ' above -1 sets the command timeout in seconds; otherwise the default timeout stays.
        Dim myDt As New DataTable
        Try
            Dim myCmd As New OdbcCommand(sql, _con, _trn)
            If ctm > -1 Then
                myCmd.CommandTimeout = ctm
            End If
            Dim myDa As New OdbcDataAdapter(myCmd)
            myDa.Fill(myDt)
            myDa.Dispose()
            myCmd.Dispose()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("ExecuteSql Error " & ex.Message, ex)
        End Try

        Return myDt
    End Function

    ''' <summary>
    ''' SQLを実行します(OdbcDataReader)
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <param name="ctm">コマンドタイムアウト</param>
    ''' <returns>OdbcDataReader</returns>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Function ExecuteSql2(ByVal sql As String, _
                                Optional ByVal ctm As Integer = -1) As OdbcDataReader
        ' Returns an open reader that the caller owns and must dispose. Disposing the command
        ' afterwards does not close the reader.
        Dim returnObj As OdbcDataReader = Nothing
        Try
            Dim myCmd As New OdbcCommand(sql, _con, _trn)
            If ctm > -1 Then
                myCmd.CommandTimeout = ctm
            End If
            returnObj = myCmd.ExecuteReader
            myCmd.Dispose()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("ExecuteSql2 Error " & ex.Message, ex)
        End Try
        Return returnObj
    End Function

    ''' <summary>
    ''' SQLを実行します(DataSet)
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <param name="ctm">コマンドタイムアウト</param>
    ''' <returns>DataSet</returns>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Function ExecuteSql3(ByVal sql As String, _
                                Optional ByVal ctm As Integer = -1) As DataSet
        ' The DataSet is named "DataSet1". Fill adds one table per result set the query returns.
        Dim myDs As New DataSet("DataSet1")
        Try
            Dim myCmd As New OdbcCommand(sql, _con, _trn)
            If ctm > -1 Then
                myCmd.CommandTimeout = ctm
            End If
            Dim myDa As New OdbcDataAdapter(myCmd)
            myDa.Fill(myDs)
            myDa.Dispose()
            myCmd.Dispose()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("ExecuteSql3 Error " & ex.Message, ex)
        End Try
        Return myDs
    End Function

    ''' <summary>
    ''' SQLを実行します(xxx)
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <param name="ctm">コマンドタイムアウト</param>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Function ExecuteSql5(ByVal sql As String, _
                                Optional ByVal ctm As Integer = -1) As Integer

        Dim returnObj As Integer = 0
        Try
            Dim myCmd As New OdbcCommand(sql, _con, _trn)
            If ctm > -1 Then
                myCmd.CommandTimeout = ctm
            End If

            Dim myDa As New OdbcDataAdapter(myCmd)
            Dim myCb As New OdbcCommandBuilder(myDa)

            myCmd.CommandText = sql
            ' Returns the row count reported by ExecuteNonQuery, and 0 if no row was touched.
            returnObj = myCmd.ExecuteNonQuery

            myDa.Dispose()
            myCb.Dispose()
            myCmd.Dispose()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("ExecuteSql5 Error " & ex.Message, ex)
        End Try

        Return returnObj
    End Function

    ''' <summary>
    ''' トランザクションを開始します
    ''' </summary>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Sub BeginTransaction()
        Try
            ' Requires an open connection. Once _trn is set, every later ExecuteSql* and GetSchema
            ' command runs inside it until commit or rollback.
            _trn = _con.BeginTransaction()
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("BeginTransaction Error " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' トランザクションをコミットします
    ''' </summary>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Sub CommitTransaction()
        Try
            ' With no open transaction this does nothing. Finally clears _trn even when Commit
            ' throws, so later commands run outside any transaction.
            If _trn IsNot Nothing Then
                _trn.Commit()
            End If
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("CommitTransaction Error " & ex.Message, ex)
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' トランザクションをロールバックします
    ''' </summary>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Sub RollbackTransaction()
        Try
            ' Does nothing when no transaction is open. As with commit, _trn is cleared whatever
            ' the outcome.
            If _trn IsNot Nothing Then
                _trn.Rollback()
            End If
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("RollbackTransaction Error " & ex.Message, ex)
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' テーブルの列情報を取得します
    ''' </summary>
    ''' <param name="table">テーブル名</param>
    ''' <returns>DataTable</returns>
    ''' <remarks>
    ''' 以下に例外へのハンドリングを行っています<br/>
    ''' System.Data.Odbc.OdbcExceptionをスロー<br/>
    ''' System.Exceptionをスロー
    ''' </remarks>
    Public Function GetSchema(ByVal table As String) As DataTable
        ' Returns one row per column of table, holding its name and the driver's type name. Both
        ' returned columns are strings.
        Dim myDt As New DataTable
        Try
            ' 列名（COLUMN_NAME）と型名（TYPE_NAME）を空の SELECT の結果から取る（Mono の ODBC は GetSchema の列情報を持たない）
            myDt.Columns.Add("COLUMN_NAME")
            myDt.Columns.Add("TYPE_NAME")
            ' WHERE 1 = 0 returns no rows, but the reader still carries the column metadata.
            ' Example: a table with columns ID and NAME yields two rows, (ID, type) and (NAME,
            ' type). The Using blocks dispose the reader and command even when the query fails.
            Using myCmd As New OdbcCommand("SELECT * FROM " & table & " WHERE 1 = 0", _con, _trn)
                Using myRd As OdbcDataReader = myCmd.ExecuteReader()
                    For i As Integer = 0 To myRd.FieldCount - 1
                        myDt.Rows.Add(myRd.GetName(i), myRd.GetDataTypeName(i))
                    Next
                End Using
            End Using
        Catch ex As OdbcException
            Dim myError As String = ""
            For i As Integer = 0 To ex.Errors.Count - 1
                myError = myError & ex.Errors(i).Message() & " "
            Next
            Throw New Exception(myError, ex)
        Catch ex As Exception
            Throw New Exception("GetSchema Error " & ex.Message, ex)
        End Try
        Return myDt
    End Function
End Class
End Namespace
