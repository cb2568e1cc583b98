' Exports report data month by month to a CSV file and manages selection state and data cleanup
' for the TGMENU page. CSV出力処理 reads the year, codes and month range from page fields, creates a
' work folder and opens an FPDCLASSg on the session DSN. For each month it writes the header once,
' then the rows chosen by the form code in 様式. The summed row count decides between publishing a
' download path and reporting no data. Exist and DATA_DEL run their own SQL over ODBC, while the
' checkbox handlers and PriSelSet keep the button caption and the session PriSel array in step
' with the SEL_ grid.
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Linq
Imports System.Data.SqlTypes
Imports System.Configuration

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    '//隠
    Private Function CSV出力処理(複数保険者 As Integer, 様式名 As String) As Boolean
        ' Returns True only when at least one row was counted across all months; on no data or any
        ' exception it returns False and leaves a message in MSG_STR with MSG_KBN set to "1".
        Dim PR_NEN As String = ""
        Dim PR_TCD As String = ""
        Dim PR_HCD As String = ""
        Dim 開始 As String = ""
        Dim 終了 As String = ""
        Dim EXCEL As FPDCLASSg = New FPDCLASSg
        Dim openF As Boolean = False
        Dim tran As Boolean = False
        CSV出力処理 = False

        PR_NEN = 年度_SV.Value
        ' Val parses the leading number and the result is stored back as text, so a code such as
        ' "007" becomes "7"; that text goes into the folder name and is passed through CInt to
        ' every export routine.
        PR_TCD = Val(TCD_SV.Value)
        PR_HCD = Val(HCD_SV.Value)

        '//////////////////////////////////////////////////////////////////////////////
        pm = CType(Session("Param"), ClsCommon.Param_Struct)
        '//////////////////////////////////////////////////////////////////////////////

        開始 = 開始月.Text + "/01"
        終了 = 終了月.Text + "/01"

        Dim VI As Integer = 0
        Dim SC As Integer
        ' DateDiff counts month boundaries between the two first-of-month values, and the loop
        ' runs SC + 1 times: a start three months before the end gives SC = 3 and four passes,
        ' while an end before the start gives a negative SC and no passes, which ends in the
        ' no-data branch.
        SC = DateDiff("m", 開始, 終了)
        '//////ワークフォルダー(後で削除)
        Dim temppath As String = ConfigurationManager.AppSettings("WorkPath")
        ' The name joins the normalized codes with the current date, time and milliseconds so
        ' repeated exports normally get separate folders; it is created before the Try, so a
        ' failure here reaches the caller without being logged.
        Dim FOLD As String = "OUT_" + PR_TCD + PR_HCD + "_" + DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000")
        Directory.CreateDirectory(temppath & "\" & FOLD)
        Try
            Dim DSN As String = "kokuho"
            ' The session may override the default DSN; one EXCEL instance stays open for the
            ' whole loop and is closed in Finally only if Open returned.
            If Not Session("DSN") Is Nothing Then DSN = CType(Session("DSN"), String)
            EXCEL.gBack = False
            EXCEL.Open(DSN)
            openF = True
            ' Running total across months; EXCEL.TANCNT is reset before each pass and added here
            ' afterwards, so each month's count is added exactly once.
            Dim TANCNT = 0 '//対象件数0けん時
            ' Every month writes to this same path, built from the work folder and the file-name
            ' part of the CSV field.
            Dim TPATH As String = temppath & "\" & FOLD & "\" & Path.GetFileName(CSV.Value)
            For VI = 0 To SC
                EXCEL.TANCNT = 0
                ' DateAdd returns a Date that is stored back into the String, so after the loop 開始
                ' holds the last month processed, and that value, not the requested start, is what
                ' the log calls receive.
                If VI >= 1 Then
                    開始 = DateAdd("m", 1, 開始)
                End If

                ' The form code picks a header routine and a data routine, and the header runs
                ' only on the first pass; a code not listed writes nothing and leads to the
                ' no-data branch.
                Select Case 様式.Value
                    Case "V10"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        ' This is a string comparison on the end month, applied to every pass, so
                        ' the whole range goes to either the 01 routine or the other one; it
                        ' relies on 終了月 being zero-padded year/month text so that string order
                        ' matches date order.
                        If 終了 >= "2023/05/01" Then
                            EXCEL.CSV_別表V_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        Else
                            EXCEL.CSV_別表V_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        End If
                    Case "V20"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/05/01" Then
                            EXCEL.CSV_別表V_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                        Else
                            EXCEL.CSV_別表V_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                        End If

                    Case "V30"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/05/01" Then
                            EXCEL.CSV_別表V_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                        Else
                            EXCEL.CSV_別表V_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                        End If
                    Case "V40"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/05/01" Then
                            EXCEL.CSV_別表V_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                        Else
                            EXCEL.CSV_別表V_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                        End If
                    Case "V50"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/05/01" Then
                            EXCEL.CSV_別表V_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 5)
                        Else
                            EXCEL.CSV_別表V_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 5)
                        End If
                    ' The N and U forms switch to their 01 routines at a later cutoff than the V
                    ' forms above.
                    Case "N10"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表N_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        Else
                            EXCEL.CSV_別表N_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        End If

                    Case "N20"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表N_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                        Else
                            EXCEL.CSV_別表N_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                        End If

                    Case "N30"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表N_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                        Else
                            EXCEL.CSV_別表N_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                        End If

                    Case "N40"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表N_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                        Else
                            EXCEL.CSV_別表N_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                        End If

                    Case "N50"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表N_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 5)
                        Else
                            EXCEL.CSV_別表N_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 5)
                        End If

                    Case "U00"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        If 終了 >= "2023/06/01" Then
                            EXCEL.CSV_別表U_DT01(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        Else
                            EXCEL.CSV_別表U_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                        End If
                    ' The W, K, C and F forms have a single data routine each, so no cutoff check
                    ' applies.
                    Case "W00"
                        If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)
                        EXCEL.CSV_別表W_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)

                    Case "K00"
                        If VI = 0 Then EXCEL.CSVHEAD出力_KB(TPATH)
                        EXCEL.CSV_KB_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)

                    ' C10 to C60 share one header and one data routine and differ only in the
                    ' final argument passed through.
                    Case "C10"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                    Case "C20"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                    Case "C30"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                    Case "C40"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                    Case "C50"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 5)
                    Case "C60"
                        If VI = 0 Then EXCEL.CSVHEAD出力_CC(TPATH)
                        EXCEL.CSV_CC_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 1)

                    ' F11 to F16 share the FC1 routines and F21 to F26 the FC2 routines, varying
                    ' only the final argument.
                    Case "F11"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC1(TPATH)
                        EXCEL.CSV_FC01_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                    Case "F12"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC1(TPATH)
                        EXCEL.CSV_FC01_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                    Case "F13"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC1(TPATH)
                        EXCEL.CSV_FC01_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                    Case "F16"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC1(TPATH)
                        EXCEL.CSV_FC01_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 1)

                    Case "F21"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC2(TPATH)
                        EXCEL.CSV_FC02_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 0)
                    Case "F22"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC2(TPATH)
                        EXCEL.CSV_FC02_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 2)
                    Case "F23"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC2(TPATH)
                        EXCEL.CSV_FC02_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 3)
                    Case "F24"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC2(TPATH)
                        EXCEL.CSV_FC02_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 4)
                    Case "F26"
                        If VI = 0 Then EXCEL.CSVHEAD出力_FC2(TPATH)
                        EXCEL.CSV_FC02_DT(TPATH, "", 開始, CInt(PR_TCD), CInt(PR_HCD), 1)

                End Select
                TANCNT = TANCNT + EXCEL.TANCNT
            Next VI
            ' On success the file name and full path are put in hidden fields and 処理 is set so the
            ' page can offer the download; the work folder is left in place for that.
            If TANCNT > 0 Then
                cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報", "ＣＳＶ出力　" + 様式名 + "（正常終了）", "") '20180724
                DWNAME.Value = Path.GetFileName(CSV.Value)
                DWPATH.Value = TPATH
                処理.Value = "ダウンロード"
                CSV出力処理 = True

            Else
                ' With no rows the created folder is not removed here; the result is reported only
                ' through the message fields and the log.
                MSG_STR.Value = "出力対象データが有りませんでした。"
                MSG_KBN.Value = "1"
                cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報", "ＣＳＶ出力　" + 様式名 + "（対象無し）", "") '20180724
                CSV出力処理 = False
            End If

        Catch ex As Exception
            ' On failure the work folder and anything already written to it are deleted before
            ' logging.
            If Directory.Exists(temppath & "\" & FOLD) = True Then
                Directory.Delete(temppath & "\" & FOLD, True)
            End If
            cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報", "ＣＳＶ出力　" + 様式名 + "（失敗）", "") '20180724
            If tran = True Then
                tran = False
                EXCEL.db.RollbackTransaction()
            End If
            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"
            CSV出力処理 = False
        Finally
            If openF = True Then
                EXCEL.Close()
            End If
        End Try


    End Function

    'pTable テーブル名
    'pData  フィールド名
    'pCond  条件 
    Public Function Exist(ByVal pKbn As Integer, ByVal pTable As String, ByVal pData As String, Optional ByVal pCond As String = "") As Boolean
        ' Uses the fixed kokuho DSN, not the session DSN; Connect sits outside the Try, so a
        ' connection failure is neither wrapped nor followed by Disconnect.
        Dim db As OdbcDbIf = New OdbcDbIf()
        Dim sql As String = ""
        Dim readSchool As OdbcDataReader
        Exist = False

        ' pData, pTable and pCond are inserted verbatim, so callers must pass valid SQL text; an
        ' empty pCond selects from the whole table.
        sql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " WHERE " & pCond
        End If
        sql = sql & ";"
        db.Connect("kokuho")

        Try
            readSchool = db.ExecuteSql2(sql, -1)
            ' pKbn = 1 asks whether any row matches; any other value inverts the answer, returning
            ' True only when no row matches.
            If readSchool.HasRows = True Then
                If pKbn = 1 Then   'あり？
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then    'あり？
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            readSchool.Dispose()
        Catch ex As Exception
            ' Errors are rethrown with the method name as prefix and the original as inner
            ' exception; Finally still closes the connection.
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' One handler serves all 34 SEL_ checkboxes; 一括処理 shows 選択処理 while any box is checked.
    ''' </summary>
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles _
                                    SEL_001.CheckedChanged, SEL_002.CheckedChanged, SEL_003.CheckedChanged, SEL_004.CheckedChanged, SEL_005.CheckedChanged,
                                    SEL_006.CheckedChanged, SEL_007.CheckedChanged, SEL_008.CheckedChanged, SEL_009.CheckedChanged, SEL_010.CheckedChanged,
                                    SEL_011.CheckedChanged, SEL_012.CheckedChanged, SEL_013.CheckedChanged, SEL_014.CheckedChanged, SEL_015.CheckedChanged,
                                    SEL_016.CheckedChanged, SEL_017.CheckedChanged, SEL_018.CheckedChanged, SEL_019.CheckedChanged, SEL_020.CheckedChanged,
                                    SEL_021.CheckedChanged, SEL_022.CheckedChanged, SEL_023.CheckedChanged, SEL_024.CheckedChanged, SEL_025.CheckedChanged,
                                    SEL_026.CheckedChanged, SEL_027.CheckedChanged, SEL_028.CheckedChanged, SEL_029.CheckedChanged, SEL_030.CheckedChanged,
                                    SEL_031.CheckedChanged, SEL_032.CheckedChanged, SEL_033.CheckedChanged, SEL_034.CheckedChanged

        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    Private Function SelStatus() As Boolean
        Dim vI As Integer
        SelStatus = False
        For vI = 1 To 選択数
            ' Controls are found by name as SEL_ plus a three-digit index, so 選択数 must not exceed
            ' the number of such checkboxes, or FindControl yields Nothing and reading Checked
            ' throws.
            If CType(Page.FindControl("SEL_" + vI.ToString("000")), CheckBox).Checked = True Then
                SelStatus = True
                Exit For
            End If
        Next
    End Function


    ''' <summary>
    ''' Fills Psel.Sel from 1 to 選択数 with 1 for selected and 0 otherwise, then stores Psel in the
    ''' session as PriSel. wSel = 0 selects all, 999 copies the checkboxes, any other value selects
    ''' that index only: with 選択数 = 3 and wSel = 2 the entries become 0, 1, 0, and a value outside 1
    ''' to 選択数 leaves all zero.
    ''' </summary>
    Private Sub PriSelSet(ByVal wSel As Integer)
        Dim vI As Integer
        If wSel = 0 Then
            'クリア（全て選択）
            For vI = 1 To 選択数
                ' Growing the array with Preserve on each pass ends at upper bound 選択数; index 0 is
                ' never assigned here.
                ReDim Preserve Psel.Sel(vI)
                Psel.Sel(vI) = 1
            Next vI
        ElseIf wSel = 999 Then
            For vI = 1 To 選択数
                ReDim Preserve Psel.Sel(vI)
                If CType(Page.FindControl("SEL_" + vI.ToString("000")), CheckBox).Checked = True Then
                    Psel.Sel(vI) = 1
                Else
                    Psel.Sel(vI) = 0
                End If
            Next vI
        Else
            For vI = 1 To 選択数
                ReDim Preserve Psel.Sel(vI)
                If vI = wSel Then
                    Psel.Sel(vI) = 1
                Else
                    Psel.Sel(vI) = 0
                End If
            Next vI
        End If
        Session("PriSel") = Psel
    End Sub

    ''' <summary>
    ''' Sends one batch of delete statements over the fixed kokuho DSN and returns True only if it
    ''' ran; errors are shown through JMsgBox and yield False, with Dispose still run from Finally.
    ''' </summary>
    Private Function DATA_DEL() As Boolean
        Dim SQL As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf()
        DATA_DEL = False
        Try
            SQL = "Delete From 別表V Where 区分 = 1;"
            ' Rows with 区分 = 1 are removed from both 別表V and 別表N on every call.
            SQL = SQL & "Delete From 別表N Where 区分 = 1;"
            ' Only when gﾈﾝｹﾞﾂ is in month 04 are 別表V rows with any nonzero 区分 for that year's
            ' NENDO and TUKI also deleted; the year is the first four characters of gﾈﾝｹﾞﾂ's
            ' string form.
            If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Then
                SQL = SQL & "Delete From 別表V Where 区分 <> 0 And NENDO ='" & Left(gﾈﾝｹﾞﾂ, 4) & "/01/01' And TUKI ='" & Left(gﾈﾝｹﾞﾂ, 4) & "/04/01';"
            End If

            db.Connect("kokuho")
            db.ExecuteSql(SQL, -1)
            ' Disconnect runs only on the success path; after an exception only Dispose is called.
            db.Disconnect()

            DATA_DEL = True
        Catch ex As Exception
            Call JMsgBox("DATA_DEL", ex.Message)
            Exit Function
        Finally
            db.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Groups per-menu flags; 選択F is a dynamic array and must be ReDim'd before its elements are
    ''' used.
    ''' </summary>
    Private Structure MenuF
        Dim 処理F As Integer
        Dim 被保F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer
        Dim 選択F() As Integer
    End Structure

End Class
End Namespace
