' Checks whether a table holds rows matching a query, relabels a button depending on whether any
' numbered SEL_ checkbox is ticked, and fills Psel.Sel with a 1 or 0 per item, which PriSelSet
' then stores in the session as "PriSel". SelStatus and PriSelSet both walk the controls SEL_001
' up to SEL_ followed by 選択数, so the checkbox names must stay in step with that count.
Imports System.Data
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Flag fields held together as one value; 継続F is its only String field and 選択F an array
    ''' without a preset size.
    ''' </summary>
    Private Structure MenuF
        Dim 処理F As Integer
        Dim 被保F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer
        Dim 選択F() As Integer
    End Structure

    Public Function Exist(pKbn As Integer, pTable As String, pData As String,
                           Optional pCond As String = "") As Boolean
        Dim bExist As Boolean = False
        Dim dsGetData As DataSet
        Dim strSQL As String = ""
        Dim DB As New OdbcDbIf

        'SQL文設定
        strSQL = "SELECT " & pData & " FROM " & pTable
        ' With an empty condition no WHERE clause is added, so any row in the table counts.
        If pCond <> "" Then
            strSQL = strSQL & " WHERE " & pCond
        End If
        strSQL = strSQL & ";"
        DB.Connect("kokuho")
        Try
            Dim myReader As OdbcDataReader
            myReader = DB.ExecuteSql2(strSQL, -1)

            ' pKbn 1 returns True when rows come back; any other pKbn inverts this, so pKbn 2 with
            ' no rows returns True.
            If myReader.HasRows Then
                If pKbn = 1 Then
                    bExist = True
                Else
                    bExist = False
                End If
            Else
                If pKbn = 1 Then
                    bExist = False
                Else
                    bExist = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            ' Errors are rethrown with an "Exist " prefix, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            ' Runs in Finally, so the connection is closed and disposed even when the query
            ' throws.
            DB.Disconnect()
            DB.Dispose()
        End Try
        EXIT_PROC:
        Return bExist
    End Function
    '******************************************************************************************
    '機能：処理種別チェックーボックスのON/OFF処理
    '引数：（入力）sender
    '　　：（入力）e
    '機能詳細：
    '備考：
    '******************************************************************************************
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) _
        Handles SEL_001.CheckedChanged _
              , SEL_002.CheckedChanged _
              , SEL_003.CheckedChanged _
              , SEL_004.CheckedChanged _
              , SEL_005.CheckedChanged _
              , SEL_006.CheckedChanged _
              , SEL_007.CheckedChanged _
              , SEL_008.CheckedChanged _
              , SEL_009.CheckedChanged _
              , SEL_010.CheckedChanged _
              , SEL_011.CheckedChanged _
              , SEL_012.CheckedChanged _
              , SEL_013.CheckedChanged _
              , SEL_014.CheckedChanged _
              , SEL_015.CheckedChanged _
              , SEL_016.CheckedChanged _
              , SEL_017.CheckedChanged _
              , SEL_018.CheckedChanged _
              , SEL_019.CheckedChanged _
              , SEL_020.CheckedChanged _
              , SEL_021.CheckedChanged _
              , SEL_022.CheckedChanged _
              , SEL_023.CheckedChanged _
              , SEL_024.CheckedChanged _
              , SEL_025.CheckedChanged _
              , SEL_026.CheckedChanged
        ' The caption becomes 選択処理 as soon as one box is ticked, and goes back to 一括処理 when none
        ' are.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If
    End Sub
    '******************************************************************************************
    '機能：チェック状態の取得
    '引数：（戻り値）チェック値有無
    '機能詳細：
    '備考：
    '******************************************************************************************
    Private Function SelStatus() As Boolean
        Dim ret As Boolean = False
        ' Index 1 becomes "SEL_001" through the "000" format, and the loop stops at the first
        ' ticked box. When 選択数 is 0 the loop does not run and the result is False.
        For i As Integer = 1 To 選択数
            Dim csb As CheckBox = Me.Page.FindControl("SEL_" & i.ToString("000"))
            If csb.Checked = True Then
                ret = True
                Exit For
            End If
        Next
        SelStatus = ret
    End Function
    '******************************************************************************************
    '機能：画面内容の取得
    '引数：（入力）wSel, 0:一括処理、999:選択処理、その他:単票選択処理 （※対象SEL_nnn）
    '機能詳細：
    '備考：
    '******************************************************************************************
    Private Sub PriSelSet(ByVal wSel As Integer)
        Dim idx As Integer
        ' A wSel of 0 marks every item, 999 copies the checkbox states, and any other value marks
        ' only that one index.
        If wSel = 0 Then
            '一括処理（全選択）
            For idx = 1 To 選択数
                ' ReDim Preserve grows the array by one each pass and keeps earlier values, so it
                ' ends with upper bound 選択数; element 0 is never written here.
                ReDim Preserve Psel.Sel(idx)
                Psel.Sel(idx) = 1
            Next
        ElseIf wSel = 999 Then
            '選択（チェック数分ループ対象）
            For idx = 1 To 選択数
                ReDim Preserve Psel.Sel(idx)
                Dim csb As CheckBox = Me.Page.FindControl("SEL_" & idx.ToString("000"))
                If csb.Checked = True Then
                    Psel.Sel(idx) = 1
                Else
                    Psel.Sel(idx) = 0
                End If
            Next
        Else
            '単票選択（指定の対象のみ選択）
            For idx = 1 To 選択数
                ReDim Preserve Psel.Sel(idx)
                ' For wSel = 5, only Sel(5) gets 1. A value above 選択数 that is not 999 leaves every
                ' element at 0.
                If idx = wSel Then
                    Psel.Sel(idx) = 1
                Else
                    Psel.Sel(idx) = 0
                End If
            Next
        End If

        ' Whatever Psel now holds is stored under the "PriSel" session key.
        Session("PriSel") = Psel
    End Sub
End Class
End Namespace
