' Validates and saves an uploaded report file, with two database and date helpers alongside. The
' click handler checks the chosen file's name, takes a year from it, and confirms that a matching
' status record exists. Only then does it save the file under the configured upload path and run
' NanClass.NS完, logging the result. Every outcome is shown to the page through MSG_STR, with
' MSG_KBN set to "1". Refer2 returns one numeric value from a query, and HIdukeWA shifts a date by
' years, months or days.
Imports System.Data.Odbc
Imports System.IO
Imports System.Configuration

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Initialize sets all three fields to empty strings; without it, a new instance holds Nothing
    ''' in each.
    ''' </summary>
    Private Structure tag_FILE
        Dim PATH As String 'ファイルパス
        Dim FNAME As String 'ファイル名称
        Dim MOTO As String '元のファイル名称
        Public Sub Initialize()
            Me.PATH = ""
            Me.FNAME = ""
            Me.MOTO = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Fields declared with Dim inside a Structure are Public, just like the ones marked Public.
    ''' </summary>
    Public Structure Param_Struct
        Public pUserId As String
        Public p年度 As String
        Public pTCD As String
        Public pTNAME As String
        Public pHCD As String
        Public pHNAME As String
        Public p圧縮ファイル As Boolean
        Public pﾈｯﾄﾜｰｸ報告 As Boolean

        'xls用
        Dim p処理1 As String
        Dim p開始年度 As String
        Dim p終了年度 As String
        Dim p入出1 As Boolean
        Dim p入出2 As Boolean
        Dim p形式1 As Boolean
        Dim p形式2 As Boolean
        Dim p保険者1 As Boolean
        Dim p保険者2 As Boolean
        Dim p種別1 As Boolean
        Dim p種別2 As Boolean
        Dim p様式1 As Boolean
        Dim p様式2 As Boolean

        Dim p年報Ａ表 As Boolean
        Dim p年報Ｂ１表 As Boolean
        Dim p年報Ｂ２表 As Boolean
        Dim p年報Ｂ３表 As Boolean
        Dim p年報Ｂ４表 As Boolean
        Dim p年報Ｃ表 As Boolean
        Dim p年報Ｄ表 As Boolean
        Dim p年報Ｅ１表 As Boolean
        Dim p年報Ｅ２表 As Boolean
        Dim p年報Ｅ３表 As Boolean
        Dim p年報Ｆ表 As Boolean
        Dim p年報Ｇ表 As Boolean
        Dim p年報Ｖ表 As Boolean
        Dim p年報Ｎ表 As Boolean
        Dim p年報Ｕ表 As Boolean
        Dim p年報Ｗ表 As Boolean
        Dim p年報Ｍ表 As Boolean

        Dim p状況1 As Boolean
        Dim p状況2 As Boolean
        Dim pNETREPORT As String
        Dim pNETWORK As String

        Dim p出力先1 As Boolean
        Dim p出力先2 As Boolean

    End Structure

    ''' <summary>
    ''' Builds "SELECT item FROM table [Where cond];" and returns the first column of the first row
    ''' as Decimal, or 0 when no rows come back. For example, ("T", "A+B", "X=1") gives "SELECT A+B
    ''' As item FROM T Where X=1;".
    ''' </summary>
    Public Function Refer2(ByRef db As OdbcDbIf, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Decimal
        Refer2 = 0
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""

        ' An alias is added only for "+", "-", "* " or "/ "; the last two need a trailing space,
        ' so "A*B" gets no alias.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem = pItem & " As item"
        End If
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If
        sql = sql & ";"
        Try
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                dr.Read()
                ' A NULL column makes CDec throw; the Catch rethrows it with a "Refer2 " prefix.
                Refer2 = CDec(dr(0))
            End If
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Exit Function
    End Function


    Protected Sub 報告ボタン_Click(sender As Object, e As EventArgs) Handles 報告ボタン.Click
        Dim cTCD As String
        Dim cHCD As String
        Dim hizuke As String = ""
        Dim upPath As String      'ファイルをアップロードするUNCパス
        Dim filePath As String

        ' Val turns text into a number before padding, so "5" becomes "05" and "7" becomes "007";
        ' text that is not numeric becomes zero.
        cTCD = Val(TCD.Text).ToString("00")
        cHCD = Val(HCD.Text).ToString("000")
        upPath = ConfigurationManager.AppSettings("UpPath")
        filePath = ""

        'ファイル存在チェック
        If FileUp市.FileName.Length = 0 Then
            MSG_STR.Value = "報告ファイルを選択して下さい。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If

        If FileUp市.FileName.Length < 4 Then
            MSG_STR.Value = "正しい入力ファイルを選択して下さい。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If

        ' The name must end in ".lzh" and start with "dn", with case ignored.
        If FileUp市.FileName.Substring(FileUp市.FileName.Length - 4, 4).ToLower <> ".lzh" Then
            MSG_STR.Value = "報告ファイルを選択して下さい。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If
        If FileUp市.FileName.Substring(0, 2).ToLower <> "dn" Then
            MSG_STR.Value = "報告ファイルを選択して下さい。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If

        ' A single-year name is 15 characters: "dn", nine digits and ".lzh". A multi-year name is
        ' 19 characters.
        If FileUp市.FileName.Length <> 15 And FileUp市.FileName.Length <> 19 Then
            MSG_STR.Value = "正しいファイルを選択して下さい。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If

        If FileUp市.FileName.Length = 15 Then               '単年度

            If IsNumeric(FileUp市.FileName.Substring(2, 9)) = False Then
                MSG_STR.Value = "正しいファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Exit Sub
            End If

            ' The year is read from characters 7 to 10, so "dn000012023.lzh" gives "2023/01/01".
            hizuke = FileUp市.FileName.Substring(7, 4) & "/01/01"

            ' The report goes ahead only if a DIV='N' row exists for this TCD, HCD and year.
            If cm.Exist(1, 1, "状況F", "ﾌﾛｯﾋﾟｨf", "TCD=" & Decimal.Parse(cTCD) & " AND HCD=" & Decimal.Parse(cHCD) & " AND NENDO = '" & hizuke & "' AND DIV='N'") = False Then
                MSG_STR.Value = "「チェック処理」を行っていません。"
                MSG_KBN.Value = "1"
                Exit Sub
            End If

        End If

        ' Every 19-character name ends the handler with a message, whichever check it reaches.
        If FileUp市.FileName.Length = 19 Then
            If IsNumeric(FileUp市.FileName.Substring(2, 17)) = False Then
                MSG_STR.Value = "正しいファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Exit Sub
            End If
            MSG_STR.Value = "複数年度指定の「ネットワーク報告」は行えません。"
            MSG_KBN.Value = "1"
            Exit Sub
        End If

        ' Only the 15-character path reaches this point, so hizuke is always set here.
        Try
            filePath = "/" & FileUp市.FileName
            ' The file is saved before NS完 runs, so if NS完 fails, the saved file stays on disk.
            FileUp市.PostedFile.SaveAs(upPath & filePath)

            Dim nan As New NanClass
            nan.NS完(CInt(cTCD), CInt(cHCD), CDate(hizuke))

            ' The log entry is written and the 終了 client script is cleared only on success.
            cm.Log_Put(userid.Value, hizuke, hizuke, HNAME.Text, "事業年報", "都道府県への報告（成功）", "")
            終了.OnClientClick = ""
            MSG_STR.Value = "県への報告を行いました。"
            MSG_KBN.Value = "1"
            Exit Sub

        Catch ex As Exception
            MSG_STR.Value = "県への報告に失敗しました。"
            MSG_KBN.Value = "1"
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Empty input is returned unchanged. An 8-character input is read as yyyymmdd and parsed, then
    ''' shifted by KAZU in the unit given by pYM ("Y", "M" or "D"); any other unit leaves the date
    ''' as it is. The result is DateTime.ToString in the current culture, so it includes a time.
    ''' </summary>
    Public Function HIdukeWA(pDate As String, KAZU As String, pYM As String) As String
        Dim DT As DateTime
        Dim STR As String
        Dim HIZUKE As String

        STR = pDate

        Try
            If pDate = "" Then               '日付が未入力の場合
                HIdukeWA = STR
                Exit Function
            End If

            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If
            DT = DateTime.Parse(pDate)
            If pYM = "Y" Then
                DT = DT.AddYears(CInt(KAZU))                '年を加算する
            End If
            If pYM = "M" Then
                ' AddMonths clamps the day to the end of the month, so "20240131" with KAZU "1"
                ' becomes 2024/02/29.
                DT = DT.AddMonths(CInt(KAZU))               '月を加算する
            End If
            If pYM = "D" Then
                DT = DT.AddDays(CInt(KAZU))                 '日を加算する
            End If
            HIZUKE = DT.ToString

            STR = HIZUKE
            HIdukeWA = STR

        Catch ex As Exception
            ' An unparseable date or a non-numeric KAZU is rethrown with a "HizukeWa " prefix.
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally

        End Try

        Exit Function

    End Function

End Class
End Namespace
