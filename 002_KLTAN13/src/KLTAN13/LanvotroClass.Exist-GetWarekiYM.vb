Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' テーブルの存在チェック
    ''' </summary>
    ''' <param name="pKbn">1:データが存在する場合にTRUEを返す,2:データが存在しない場合にTRUEを返す</param>
    ''' <param name="pTable">テーブル名とエイリアス</param>
    ''' <param name="pData">"count(pData) as 件数"</param>
    ''' <param name="pCond">条件</param>
    Public Function Exist(ByVal pKbn As Integer,
             ByVal pTable As String,
             ByVal pData As String,
             Optional ByVal pCond As String = "") As Boolean

        ' Defaults the result. pKbn sets the polarity: 1 returns True when the query yields at
        ' least one row, and any other value returns True when it yields none.
        Exist = False

        Dim x As OdbcDataReader
        Dim sql As String = ""

        ' Builds "SELECT pData FROM pTable [WHERE pCond];" by plain concatenation, so callers pass
        ' ready-made SQL fragments. An empty pCond leaves out the WHERE clause.
        sql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " WHERE " & pCond
        End If
        sql = sql & ";"

        Try

            x = db.ExecuteSql2(sql, -1)

            ' Only HasRows is tested, never the column values. An aggregate such as count(x) with
            ' no GROUP BY still returns one row when the count is zero, so pKbn = 1 yields True in
            ' that case.
            If x.HasRows = True Then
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

            x.Dispose()

        Catch ex As Exception
            ' Wraps any failure with the prefix "Exist " and keeps the original exception as
            ' InnerException.
            Throw New Exception("Exist " & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' テーブルの存在チェック
    ''' </summary>
    ''' <param name="pKbn">1:データが存在する場合にTRUEを返す,2:データが存在しない場合にTRUEを返す</param>
    ''' <param name="pTable">テーブル名とエイリアス</param>
    ''' <param name="pData">"count(pData) as 件数"</param>
    ''' <param name="pCond">条件</param>
    Public Function Exist(ByVal Db As OdbcDbIf,
             ByVal pKbn As Integer,
             ByVal pTable As String,
             ByVal pData As String,
             Optional ByVal pCond As String = "") As Boolean

        ' Same logic as the other overload, but the query runs on the Db passed in instead of the
        ' class's db member. Opening and closing that connection is left to the caller.
        Exist = False

        Dim x As OdbcDataReader
        Dim sql As String = ""

        sql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " WHERE " & pCond
        End If
        sql = sql & ";"

        Try

            x = Db.ExecuteSql2(sql, -1)

            If x.HasRows = True Then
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

            x.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' 日付加算(文字列)
    ''' </summary>
    ''' <param name="pDate">加算する日付(YYYY/MM/DD)</param>
    ''' <param name="KAZU">加算する数値</param>
    ''' <param name="pYM">加算する単位(Y=年,M=月,D=日付)</param>
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As Date

        Dim sRtn As String
        Dim dWORK As DateTime

        sRtn = pDate

        Try
            ' An empty pDate returns Nothing, which for Date is the default value 0001/01/01 00:00
            ' rather than an error.
            If pDate = "" Then
                HIdukeWA = Nothing
                Exit Function
            End If
            ' An 8-character YYYYMMDD value is reshaped to YYYY/MM/DD so DateTime.Parse accepts
            ' it. Any other length is parsed as given, under the current culture.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            dWORK = DateTime.Parse(pDate)

            ' KAZU arrives as a string. AddYears and AddMonths receive it through implicit
            ' conversion, while AddDays uses CInt. A non-numeric KAZU throws and is wrapped below.
            ' A pYM other than Y, M or D returns the parsed date unchanged.
            If pYM = "Y" Then
                dWORK = dWORK.AddYears(KAZU)
            End If

            If pYM = "M" Then
                dWORK = dWORK.AddMonths(KAZU)
            End If

            If pYM = "D" Then
                dWORK = dWORK.AddDays(CInt(KAZU))
            End If

            ' The date goes out through ToString and back through CDate, and both steps use the
            ' current culture.
            sRtn = dWORK.ToString()

            HIdukeWA = CDate(sRtn)

        Catch ex As Exception
            Throw New Exception("HizukeWa" & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' 和暦の取得（年万のみ）
    ''' </summary>
    ''' <param name="pDate"></param>
    Function GetWareki(ByVal pDate As String) As String

        GetWareki = ""

        Dim wMei As String = ""
        Dim wYY As String = ""
        Dim x As OdbcDataReader = Nothing
        ' Opens its own connection to "kokuho" and disposes it in Finally. GetWarekiYM instead
        ' relies on the class's db.
        Dim db As New OdbcDbIf
        Dim sql As String = ""
        ' Single quotes are doubled for the SQL literal. SDATE and EDATE are compared as text, so
        ' pDate must share the columns' string format.
        Dim sDate As String = If(pDate, "").Replace("'", "''")

        sql = "Select * " &
            "FROM GENGO " &
            "Where SDATE <= '" & sDate & "' " &
            "AND EDATE >= '" & sDate & "';"

        Try

            db.Connect("kokuho")
            x = db.ExecuteSql2(sql, -1)
            ' Only the first matching era row is read. Era year = pDate's year − the era's start
            ' year + 1. For example, start year 2000 and pDate year 2003 give 3.
            If x.HasRows Then
                x.Read()
                wMei = x.Item("GENGO")
                wYY = x.Item("SDATE")
                wYY = wYY.Substring(0, 4)
                wYY = Int32.Parse(pDate.Substring(0, 4)) - Int32.Parse(wYY) + 1
                ' The result is two spaces, the era name, a space, and the year. When no era
                ' matches, the result stays "".
                GetWareki = "  " & wMei & " " & wYY.ToString
            End If

            ' Disconnect runs only on success, while the Dispose calls in Finally run either way.
            db.Disconnect()

        Catch ex As Exception
            Throw New Exception("GetWareki" & ex.Message, ex)
        Finally
            If x IsNot Nothing Then
                x.Dispose()
            End If
            db.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' 和暦の取得（年万＋月)
    ''' </summary>
    ''' <param name="pDate"></param>
    Function GetWarekiYM(ByVal pDate As String) As String

        GetWarekiYM = ""

        Dim wMei As String = ""
        Dim wYY As String = ""
        Dim x As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sDate As String = If(pDate, "").Replace("'", "''")

        sql = "Select * " &
              "FROM GENGO " &
              "Where SDATE <= '" & sDate & "' " &
              "AND EDATE >= '" & sDate & "';"

        Try

            ' Uses the class's db, which must already be connected.
            x = db.ExecuteSql2(sql, -1)
            If x.HasRows Then
                x.Read()
                wMei = x.Item("GENGO")
                wYY = x.Item("SDATE")
                wYY = wYY.Substring(0, 4)
                wYY = Int32.Parse(pDate.Substring(0, 4)) - Int32.Parse(wYY) + 1
                ' Appends characters 5–6 of pDate, the month in a YYYY/MM/DD string, directly
                ' after the year with no separator. For example, year 3 and month 04 give "304".
                GetWarekiYM = "  " & wMei & " " & wYY.ToString & pDate.Substring(5, 2)
            End If

        Catch ex As Exception
            ' The message prefix here is "GetWareki", the same as in GetWareki.
            Throw New Exception("GetWareki" & ex.Message, ex)
        Finally
            If x IsNot Nothing Then
                x.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
