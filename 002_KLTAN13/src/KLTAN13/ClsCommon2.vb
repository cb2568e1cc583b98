' Converts dates between Japanese era and Western forms by querying the GENGO and GENGO2 tables
' over ODBC, appends lines to a daily log file, checks that a path lies inside a configured
' folder, passes results through shift_jis task files, and maps a category code to a label. Each
' date method opens its own OdbcDbIf2 connection with gDsn, so that field must be set first. Each
' one reads only the first matching row and disconnects in Finally. LogWrite depends on
' LogFileOpen's retry loop. TaskWrite overwrites a file that TaskRead later reads once and
' deletes.
Imports System.Configuration
Imports System.Data.Odbc
Imports System.IO
Imports System.Text

Namespace KLTAN13
Public Class ClsCommon2

    ''' <summary>
    ''' Connection name passed to Connect by every date lookup. It is empty until a caller assigns
    ''' it.
    ''' </summary>
    Public gDsn As String = ""

    Public Structure Param_Struct
        Public guserid As String
        Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
        Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
        Public gﾈﾝｹﾞﾂ As DateTime
        Public gﾈﾝﾄﾞ As DateTime
        Public gdiv As Integer
        Public gklpara As String
        Public gmenu As String
        Public gmenu1 As String
        Public gmenu2 As String
        Public gmenu3 As String
        Public gken As String
        Public ggap As String
        Public gopt1 As String
        Public gikbn1 As Integer
        Public gikbn2 As Integer
        Public gikbn3 As Integer
        Public gskbn1 As String
        Public gskbn2 As String
        Public gskbn3 As String
        Public gCd1 As Integer
        Public gCd2 As Integer
        Public gCd3 As Integer
        Public gCd4 As Integer
        Public gCd5 As Integer
        Public g年月1 As Date
        Public g年月2 As Date
        Public g種別 As String
    End Structure

    ''' <summary>
    ''' Returns the era name, a space, and the year within the era, or "" when no row covers pDate.
    ''' The range test compares text, so pDate must use the same format as SDATE and EDATE. For
    ''' example, pDate "20200515" with SDATE "20190501" gives 2020 - 2019 + 1 = 2.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String

        Dim reValue As String = ""
        Dim wNen As String
        Dim rs As OdbcDataReader = Nothing
        Dim wDb As New OdbcDbIf2
        Dim wSql As String = ""

        ' Quotes are doubled so the date stays inside a single SQL string literal.
        wSql = "SELECT * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"

        Try

            wDb.Connect(gDsn)

            rs = wDb.ExecuteSql2(wSql, -1)

            If rs.HasRows Then
                rs.Read()
                Dim gengou As String = CStr(rs("GENGO"))
                wNen = CStr(rs("SDATE"))
                wNen = wNen.Substring(0, 4)
                ' The era's first calendar year counts as year 1, hence the +1.
                wNen = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wNen) + 1)
                reValue = gengou + " " + wNen.ToString()
            End If

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)

        Finally
            wDb.Disconnect()
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return reValue

    End Function

    Public Function GetWarekiR(ByVal pDate As String) As String

        Dim reValue As String = ""
        Dim wNen As String = ""
        Dim rs As OdbcDataReader = Nothing
        Dim wDb As New OdbcDbIf2
        Dim wSql As String = ""

        ' Strips separators so "2019/01/01" and "2019-01-01" both become "20190101" before
        ' comparison and parsing.
        pDate = pDate.Replace("/", "").Replace("-", "")

        ' This date is answered without a query, and the result has no space, unlike the database
        ' path.
        If pDate = "20190101" Then
            reValue = "令和1"
        Else

            wSql = "SELECT * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"

            Try

                wDb.Connect(gDsn)

                rs = wDb.ExecuteSql2(wSql, -1)

                If rs.HasRows Then
                    rs.Read()
                    Dim gengou As String = CStr(rs("GENGO"))
                    wNen = CStr(rs("SDATE"))
                    wNen = wNen.Substring(0, 4)
                    wNen = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wNen) + 1)
                    wNen = gengou + " " + wNen.ToString()
                End If

            Catch ex As Exception
                Throw New Exception("GetWarekiR " & ex.Message, ex)

            Finally
                wDb.Disconnect()
                If rs IsNot Nothing Then rs.Dispose()
            End Try

            ' wNen still holds "" if no row matched, so "" is returned.
            reValue = wNen

        End If

        Return reValue

    End Function

    ''' <summary>
    ''' Treats the first two characters of pDate as a year within an era and adds ADDNEN from the
    ''' GENGO2 row whose range covers pDate. The rest of the string is kept as is. For example,
    ''' "02/05/15" with ADDNEN 2018 gives "2020/05/15". Returns "" when no row matches.
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String

        Dim reValue As String = ""
        Dim wNen As String
        Dim rs As OdbcDataReader = Nothing
        Dim wDb As New OdbcDbIf2
        Dim wSql As String = ""

        wSql = "SELECT * FROM GENGO2 Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"

        Try

            wDb.Connect(gDsn)

            rs = wDb.ExecuteSql2(wSql, -1)

            If rs.HasRows Then
                rs.Read()
                wNen = CStr(rs("ADDNEN"))
                wNen = CStr(Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(wNen))
                reValue = wNen.ToString() + pDate.Substring(2)
            End If

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)

        Finally
            wDb.Disconnect()
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return reValue

    End Function

    ''' <summary>
    ''' Returns only the era name of the GENGO row covering pDate, or "" if there is none.
    ''' </summary>
    Public Function GetGengou(ByVal pDate As String) As String

        Dim reValue As String = ""
        Dim rs As OdbcDataReader = Nothing
        Dim wDb As New OdbcDbIf2
        Dim wSql As String = ""

        wSql = "SELECT * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"

        Try

            wDb.Connect(gDsn)

            rs = wDb.ExecuteSql2(wSql, -1)

            If rs.HasRows Then
                rs.Read()
                reValue = CStr(rs("GENGO"))
            End If

        Catch ex As Exception
            Throw New Exception("GetGengou " & ex.Message, ex)

        Finally
            wDb.Disconnect()
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return reValue

    End Function

    ''' <summary>
    ''' Opens in append mode with the system default encoding. It makes up to ten attempts 100 ms
    ''' apart, so a briefly locked file delays logging by about a second at most. On failure StrWrt
    ''' is left unassigned by this call.
    ''' </summary>
    Public Function LogFileOpen(ByVal FilePath As String, ByRef StrWrt As StreamWriter) As Boolean

        For i As Integer = 0 To 9
            Try
                StrWrt = New StreamWriter(FilePath, True, Encoding.Default)
                Return True
            Catch ex As Exception
                System.Threading.Thread.Sleep(100)
            End Try
        Next

        Return False

    End Function


    ''' <summary>
    ''' Always returns True, whether the line was written, skipped because LogPath is empty, or lost
    ''' to an open or write error.
    ''' </summary>
    Public Function LogWrite(ByVal pMess As String) As Boolean

        Dim wPath As String = ConfigurationManager.AppSettings("LogPath")

        If wPath = "" Then
            Return True
        End If

        wPath = wPath + "/"
        Dim wNow As DateTime = DateTime.Now
        ' Combined with the "/" added above, this gives one file per day, named KL- plus the
        ' current yyyyMMdd.
        Dim procName As String = "\KL-" + wNow.ToString("yyyyMMdd") + ".log"
        Dim wWrtData As String = ""
        Dim StrWrt As StreamWriter = Nothing

        wWrtData = wNow.ToString("yyyy/MM/dd HH:mm:ss") + " " + pMess

        If Not LogFileOpen(wPath + procName, StrWrt) Then
            Return True
        End If

        Try

            StrWrt.WriteLine(wWrtData)

        Catch ex As Exception

        Finally
            ' Closing here releases the file so the next call's open can succeed.
            StrWrt.Close()
        End Try

        Return True

    End Function

    ''' <summary>設定 pFolderKey のフォルダの中のファイル pPath の完全パスを返します（フォルダの外なら例外）</summary>
    Public Function FolderFile(ByVal pFolderKey As String, ByVal pPath As String) As String
        ' GetFullPath resolves ".." segments before the test. The trailing separator stops a
        ' sibling folder whose name only begins with the configured name, such as data2 beside
        ' data, from passing StartsWith.
        Dim wFolder As String = Path.GetFullPath(ConfigurationManager.AppSettings(pFolderKey).Replace("\", "/")) + Path.DirectorySeparatorChar
        Dim wPath As String = Path.GetFullPath(pPath.Replace("\", "/"))
        If Not wPath.StartsWith(wFolder) Then
            Throw New Exception("フォルダの外のファイルは扱えません。")
        End If
        Return wPath
    End Function

    ''' <summary>
    ''' Replaces any existing content in shift_jis. Returns False, after logging the file name and
    ''' error, if opening or writing fails.
    ''' </summary>
    Public Function TaskWrite(ByVal pResult As String, ByVal pFile As String) As Boolean

        Dim reValue As Boolean = False
        Dim sw As StreamWriter = Nothing

        Try

            sw = New StreamWriter(pFile, False, Encoding.GetEncoding("shift_jis"))
            sw.Write(pResult)

            reValue = True

        Catch ex As Exception
            LogWrite("TaskWrite " & pFile & ":" & ex.Message)
        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try

        Return reValue

    End Function

    ''' <summary>
    ''' Returns only the first line, then deletes the file so each result is consumed once. A
    ''' missing file gives "", and any other error gives "9," plus the message. ReadLine yields
    ''' Nothing for an empty file.
    ''' </summary>
    Public Function TaskRead(ByVal pFile As String) As String

        Dim rtn As String = ""
        Dim isopen As Boolean = False
        Dim sr As StreamReader = Nothing

        Try

            sr = New StreamReader(pFile, Encoding.GetEncoding("shift_jis"))
            ' isopen tells Finally whether the reader still needs closing. It is cleared after the
            ' explicit Close so a failing Delete does not close twice.
            isopen = True
            rtn = sr.ReadLine()
            sr.Close()
            isopen = False
            File.Delete(pFile)

        Catch ex As FileNotFoundException
            'ファイルがない場合
            rtn = ""

        Catch ex As Exception
            rtn = "9," + ex.Message
        Finally
            ' 最後に必ず閉じる
            If isopen Then
                sr.Close()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Maps codes 0 to 5 to parenthesised labels, and any other code to "". Codes 3 and 4 switch
    ''' wording for pﾈﾝｹﾞﾂ earlier than the cutoff date in the comparisons.
    ''' </summary>
    Public Function 区分名表示2(ByVal pCD5 As Integer, ByVal pﾈﾝｹﾞﾂ As Date) As String

        Dim reValue As String

        Select Case pCD5
            Case 0
                reValue = "（全体）"
            Case 1
                reValue = "（一般分再掲）"
            Case 2
                reValue = "（７０歳以上一般分再掲）"
            Case 3
                If pﾈﾝｹﾞﾂ < CDate("2008/05/01") Then
                    reValue = "（７０歳以上一定以上所得者分再掲）"
                Else
                    reValue = "（７０歳以上現役並み所得者分再掲）"
                End If
            Case 4
                If pﾈﾝｹﾞﾂ < CDate("2008/05/01") Then
                    reValue = "（３歳未満分再掲）"
                Else
                    reValue = "（未就学児分再掲）"
                End If
            Case 5
                reValue = "（前期高齢者分再掲）"
            Case Else
                reValue = ""
        End Select

        Return reValue

    End Function

End Class
End Namespace
