' Drives creation and update of presence data through tan.TTAN作 and tan.TTAN更新1, then shows on the
' page whether each output form is present, as a blue 有 or a red 無 label. Prs_有無Set first creates
' data for division codes 10, 12, 13, 14 and 15, stopping at the first failure. It then updates
' each division and compares the count it gets back with the count expected for the month. Last,
' it reads one row of 東単有無表 into the shared g有無f1 flag array, either one flag per column or one
' combined flag per group, and paints every label from that array.
Imports System.Data.Common
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Number of flag columns, flg01 to flg30, and so the highest g有無f1 index read from the row. It
    ''' is also the expected form count for months from the later cutoff on.
    ''' </summary>
    Private Const 選択数 As Integer = 30

    ''' <summary>
    ''' Relies on gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ being set before the call. g有無f1 must hold
    ''' at least 100 elements, because the first clearing loop writes indices 0 to 99.
    ''' </summary>
    Private Sub Prs_有無Set()
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim DB As OdbcDbIf = New OdbcDbIf()
        Dim i As Integer
        ' Receives the count from each TTAN更新1 call and is reset to 0 before every call, so a call
        ' that leaves it untouched compares as 0.
        Dim cnt As Integer
        ' Expected count for the month, chosen below and compared against cnt after each update.
        Dim cnt2 As Integer

        ' The expected count grows with the month. It is 30 (選択数) from the later cutoff on, 28 for
        ' exactly the earlier cutoff month, and 26 otherwise. These counts match the flag columns
        ' in use, because flg27 and flg28 join the grouping at the earlier cutoff and flg29 and
        ' flg30 join at the later one.
        If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
            cnt2 = 選択数
        ElseIf gﾈﾝｹﾞﾂ = CDate("2023/05/01") Then
            cnt2 = 28
        Else
            cnt2 = 26
        End If

        ' Clears the whole flag array, so no flag from an earlier call survives when the method
        ' exits early on a failed step.
        For i = 0 To 99
            g有無f1(i) = 0
        Next i

        作成MSG.Text = ""

        ' Division codes 10, 12, 13, 14 and 15 are created in turn. The first call that returns
        ' False shows a message naming that division and exits, so later divisions, all updates
        ' and the label refresh are skipped, and the labels keep their previous values.
        If tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 10) = False Then
            JMsgBox("有無ファイル", "全体の作成に失敗しました。")
            Exit Sub
        End If

        If tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 12) = False Then
            JMsgBox("有無ファイル", "70歳一般の作成に失敗しました。")
            Exit Sub
        End If

        If tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 13) = False Then
            JMsgBox("有無ファイル", "70歳現役の作成に失敗しました。")
            Exit Sub
        End If

        If tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 14) = False Then
            JMsgBox("有無ファイル", "未就学児の作成に失敗しました。")
            Exit Sub
        End If

        If tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 15) = False Then
            JMsgBox("有無ファイル", "前期高齢者の作成に失敗しました。")
            Exit Sub
        End If

        ' cnt is reset so the comparison uses only this division's count. The following If writes
        ' a warning only while 作成MSG is still empty, so the first division whose count differs
        ' from cnt2 decides the message. For example, with cnt2 = 30 and a count of 29 here, the
        ' 全体 warning is shown and later mismatches do not replace it.
        cnt = 0
        If tan.TTAN更新1(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 10, cnt) = False Then
            JMsgBox("月報有無ファイル", "全体の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = If(作成MSG.Text = "" And cnt <> cnt2, "※「全体」に作成されていない様式が存在します。", 作成MSG.Text)

        cnt = 0
        ' Updates run in the order 10, 15, 12, 13, 14, the same order as the 被保1 to 被保5 boxes and
        ' their div filters, so the warning names the first mismatch in that order.
        If tan.TTAN更新1(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 15, cnt) = False Then
            JMsgBox("月報有無ファイル", "前期高齢者の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = If(作成MSG.Text = "" And cnt <> cnt2, "※「前期高齢者分」に作成されていない様式が存在します。", 作成MSG.Text)

        cnt = 0
        If tan.TTAN更新1(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 12, cnt) = False Then
            JMsgBox("月報有無ファイル", "70歳一般の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = If(作成MSG.Text = "" And cnt <> cnt2, "※「70歳以上一般分」に作成されていない様式が存在します。", 作成MSG.Text)

        cnt = 0
        If tan.TTAN更新1(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 13, cnt) = False Then
            JMsgBox("月報有無ファイル", "70歳現役の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = If(作成MSG.Text = "" And cnt <> cnt2, "※「70歳以上現役並み所得者分」に作成されていない様式が存在します。", 作成MSG.Text)

        cnt = 0
        If tan.TTAN更新1(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 14, cnt) = False Then
            JMsgBox("月報有無ファイル", "未就学児の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = If(作成MSG.Text = "" And cnt <> cnt2, "※「未就学児分」に作成されていない様式が存在します。", 作成MSG.Text)

        ' Selects the presence row for the month, prefecture number and insurer number. Each
        ' checked 被保 box adds its div code as a further condition.
        strSQL = "Select"
        strSQL += " *"
        strSQL += " From 東単有無表"
        strSQL += " Where tuki ='" & gﾈﾝｹﾞﾂ & "'"
        strSQL += "   And tcd =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        strSQL += "   And hcd =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Box-to-code mapping: 被保1 is 10, 被保2 is 15, 被保3 is 12, 被保4 is 13 and 被保5 is 14, the same
        ' codes passed to TTAN作 and TTAN更新1 above.
        If 被保1.Checked = True Then
            strSQL += " And div = 10"
        End If
        If 被保2.Checked = True Then
            strSQL += " And div = 15"
        End If
        If 被保3.Checked = True Then
            strSQL += " And div = 12"
        End If
        If 被保4.Checked = True Then
            strSQL += " And div = 13"
        End If
        If 被保5.Checked = True Then
            strSQL += " And div = 14"
        End If
        strSQL += ";"

        ' Clears indices 0 to 選択数 again before reading. Any flag the branch below does not set,
        ' such as indices 2 to 4 in the grouped branch, therefore stays 0 and shows 無.
        For i = 0 To 選択数
            g有無f1(i) = 0
        Next i

        Try

            ' Connects to the ODBC source kokuho. Any exception from here on, while querying or
            ' reading, is reported through JMsgBox, and the Finally block still disposes DB.
            DB.Connect("kokuho")
            myReader = DB.ExecuteSql2(strSQL, -1)

            ' Only the first returned row is read. When there is no row, the Else part sets every
            ' label to 無 in red without touching the flag array.
            If myReader.HasRows Then
                myReader.Read()

                ' When 処理1 or 処理2 is checked, each flg column is copied to the array index with
                ' the same number, giving one flag per label.
                If 処理1.Checked = True Or 処理2.Checked = True Then
                    g有無f1(1) = CInt(myReader("flg01")) 'V10	    全体		 10
                    g有無f1(2) = CInt(myReader("flg02")) 'Ｖ21			 11
                    g有無f1(3) = CInt(myReader("flg03")) 'Ｖ88Ａ			 13
                    g有無f1(4) = CInt(myReader("flg04")) 'Ｖ88Ｎ			 14
                    g有無f1(5) = CInt(myReader("flg05")) 'V41			    40 汎用基金
                    g有無f1(6) = CInt(myReader("flg06")) 'V51			    50 資格喪失
                    g有無f1(7) = CInt(myReader("flg07")) 'V80            後期 80
                    g有無f1(8) = CInt(myReader("flg08")) 'V81            療養1 81
                    g有無f1(9) = CInt(myReader("flg09")) 'V82N            療養2 82
                    g有無f1(10) = CInt(myReader("flg10")) 'V82A             療養2 82
                    g有無f1(11) = CInt(myReader("flg11")) 'V86			療養1 86
                    g有無f1(12) = CInt(myReader("flg12")) 'Ｖ87			療養1  87
                    g有無f1(13) = CInt(myReader("flg13")) 'Ｖ88			療養 88
                    g有無f1(14) = CInt(myReader("flg14")) 'N10			全体 10
                    g有無f1(15) = CInt(myReader("flg15")) 'Ｎ21			 11
                    g有無f1(16) = CInt(myReader("flg16")) 'Ｎ88Ａ			 13
                    g有無f1(17) = CInt(myReader("flg17")) 'Ｎ88Ｎ			 14
                    g有無f1(18) = CInt(myReader("flg18")) 'N41			    40 汎用基金
                    g有無f1(19) = CInt(myReader("flg19")) 'N51			    50 資格喪失
                    g有無f1(20) = CInt(myReader("flg20")) 'N80            後期 80
                    g有無f1(21) = CInt(myReader("flg21")) 'N81            療養1 81
                    g有無f1(22) = CInt(myReader("flg22")) 'N82N            療養2 82
                    g有無f1(23) = CInt(myReader("flg23")) 'N82A             療養2 82
                    g有無f1(24) = CInt(myReader("flg24")) 'N86			療養1 86
                    g有無f1(25) = CInt(myReader("flg25")) 'Ｎ87			療養1  87
                    g有無f1(26) = CInt(myReader("flg26")) 'Ｎ88			療養 88

                    g有無f1(27) = CInt(myReader("flg27")) 'V89A			療養 89A
                    g有無f1(28) = CInt(myReader("flg28")) 'V89N			療養 89N
                    g有無f1(29) = CInt(myReader("flg29")) 'N89A			療養 89A
                    ' Index 選択数 is 30, so flg30 lands in the last slot the clearing loop above
                    ' reset.
                    g有無f1(選択数) = CInt(myReader("flg30")) 'N89N			療養 89N
                Else
                    ' Otherwise flags are grouped. The first index of each group becomes 1 only
                    ' when every column in the group is 1, and the group's other indices stay 0.
                    ' The sum assumes 0/1 values: for example, flg01 to flg04 of 1, 1, 0, 1 add up
                    ' to 3, not 4, so g有無f1(1) is 0 and V10 shows 無.
                    g有無f1(1) = If(myReader("flg01") + myReader("flg02") + myReader("flg03") + myReader("flg04") = 4, 1, 0)
                    ' flg05 to flg07 form a three-column group stored at index 5, so indices 6 and
                    ' 7 stay 0 and V51 and V80 show 無.
                    g有無f1(5) = If(myReader("flg05") + myReader("flg06") + myReader("flg07") = 3, 1, 0)
                    ' flg08 to flg11 are grouped at index 8, leaving indices 9 to 11 at 0.
                    g有無f1(8) = If(myReader("flg08") + myReader("flg09") + myReader("flg10") + myReader("flg11") = 4, 1, 0)

                    ' From the earlier cutoff on, flg27 and flg28 join the group at index 12, so
                    ' all four columns must be 1. Before that, only flg12 and flg13 count. Indices
                    ' 13, 27 and 28 stay 0 either way.
                    If gﾈﾝｹﾞﾂ >= CDate("2023/05/01") Then
                        g有無f1(12) = If(myReader("flg12") + myReader("flg13") + myReader("flg27") + myReader("flg28") = 4, 1, 0)
                    Else
                        g有無f1(12) = If(myReader("flg12") + myReader("flg13") = 2, 1, 0)
                    End If

                    ' The N columns repeat the V pattern shifted by 13: flg14 to flg17 at index
                    ' 14, flg18 to flg21 at index 18, and flg22 to flg25 at index 22.
                    g有無f1(14) = If(myReader("flg14") + myReader("flg15") + myReader("flg16") + myReader("flg17") = 4, 1, 0)
                    g有無f1(18) = If(myReader("flg18") + myReader("flg19") + myReader("flg20") + myReader("flg21") = 4, 1, 0)
                    g有無f1(22) = If(myReader("flg22") + myReader("flg23") + myReader("flg24") + myReader("flg25") = 4, 1, 0)
                    ' From the later cutoff on, index 26 needs flg26, flg29 and flg30 all set to
                    ' 1. Earlier, flg26 is copied alone, and indices 29 and 30 stay 0.
                    If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
                        g有無f1(26) = If(myReader("flg26") + myReader("flg29") + myReader("flg30") = 3, 1, 0)
                    Else
                        g有無f1(26) = CInt(myReader("flg26"))
                    End If
                End If
                ' Each label shows 有 in blue only when its flag is exactly 1. Any other value,
                ' including a 0 left by the grouped branch, shows 無 in red.
                If g有無f1(1) = 1 Then
                    有無V10.Text = "有"
                    有無V10.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V10.Text = "無"
                    有無V10.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(2) = 1 Then
                    有無V21.Text = "有"
                    有無V21.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V21.Text = "無"

                    有無V21.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(3) = 1 Then
                    有無V88A.Text = "有"
                    有無V88A.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V88A.Text = "無"
                    有無V88A.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(4) = 1 Then
                    有無V88N.Text = "有"
                    有無V88N.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V88N.Text = "無"
                    有無V88N.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(5) = 1 Then
                    有無V41.Text = "有"

                    有無V41.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V41.Text = "無"
                    有無V41.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(6) = 1 Then
                    有無V51.Text = "有"

                    有無V51.ForeColor = System.Drawing.Color.Blue

                Else
                    有無V51.Text = "無"
                    有無V51.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(7) = 1 Then
                    有無V80.Text = "有"
                    有無V80.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V80.Text = "無"
                    有無V80.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(8) = 1 Then
                    有無V81.Text = "有"
                    有無V81.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V81.Text = "無"

                    有無V81.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(9) = 1 Then
                    有無V82N.Text = "有"
                    有無V82N.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V82N.Text = "無"
                    有無V82N.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(10) = 1 Then
                    有無V82A.Text = "有"
                    有無V82A.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V82A.Text = "無"
                    有無V82A.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(11) = 1 Then
                    有無V86.Text = "有"
                    有無V86.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V86.Text = "無"

                    有無V86.ForeColor = System.Drawing.Color.Red
                End If
                ' 有無V87 reads index 12. In the grouped branch, index 12 holds the combined result
                ' of flg12 and flg13, plus flg27 and flg28 from the earlier cutoff on.
                If g有無f1(12) = 1 Then
                    有無V87.Text = "有"
                    有無V87.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V87.Text = "無"
                    有無V87.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(13) = 1 Then
                    有無V88.Text = "有"
                    有無V88.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V88.Text = "無"
                    有無V88.ForeColor = System.Drawing.Color.Red
                End If
                ' V89A and V89N read indices 27 and 28, not the next V indices. In the grouped
                ' branch they always show 無, because their columns are folded into index 12.
                If g有無f1(27) = 1 Then
                    有無V89A.Text = "有"
                    有無V89A.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V89A.Text = "無"
                    有無V89A.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(28) = 1 Then
                    有無V89N.Text = "有"
                    有無V89N.ForeColor = System.Drawing.Color.Blue
                Else
                    有無V89N.Text = "無"
                    有無V89N.ForeColor = System.Drawing.Color.Red
                End If
                ' N labels start at index 14, mirroring the V labels that start at index 1.
                If g有無f1(14) = 1 Then
                    有無N10.Text = "有"
                    有無N10.ForeColor = System.Drawing.Color.Blue
                Else
                    有無N10.Text = "無"
                    有無N10.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(15) = 1 Then

                    有無N21.Text = "有"
                    有無N21.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N21.Text = "無"
                    有無N21.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(16) = 1 Then

                    有無N88A.Text = "有"
                    有無N88A.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N88A.Text = "無"
                    有無N88A.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(17) = 1 Then

                    有無N88N.Text = "有"
                    有無N88N.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N88N.Text = "無"
                    有無N88N.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(18) = 1 Then

                    有無N41.Text = "有"
                    有無N41.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N41.Text = "無"
                    有無N41.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(19) = 1 Then

                    有無N51.Text = "有"
                    有無N51.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N51.Text = "無"
                    有無N51.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(20) = 1 Then

                    有無N80.Text = "有"
                    有無N80.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N80.Text = "無"
                    有無N80.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(21) = 1 Then

                    有無N81.Text = "有"
                    有無N81.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N81.Text = "無"
                    有無N81.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(22) = 1 Then

                    有無N82N.Text = "有"
                    有無N82N.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N82N.Text = "無"
                    有無N82N.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(23) = 1 Then

                    有無N82A.Text = "有"
                    有無N82A.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N82A.Text = "無"
                    有無N82A.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f1(24) = 1 Then

                    有無N86.Text = "有"
                    有無N86.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N86.Text = "無"
                    有無N86.ForeColor = System.Drawing.Color.Red
                End If
                If g有無f1(25) = 1 Then

                    有無N87.Text = "有"
                    有無N87.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N87.Text = "無"
                    有無N87.ForeColor = System.Drawing.Color.Red
                End If

                ' 有無N88 reads index 26. In the grouped branch, index 26 carries flg26 combined
                ' with flg29 and flg30 from the later cutoff on.
                If g有無f1(26) = 1 Then

                    有無N88.Text = "有"
                    有無N88.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N88.Text = "無"
                    有無N88.ForeColor = System.Drawing.Color.Red
                End If


                ' Index 29 is set only by the per-column branch, so the grouped branch always
                ' shows 無 here.
                If g有無f1(29) = 1 Then

                    有無N89A.Text = "有"
                    有無N89A.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N89A.Text = "無"
                    有無N89A.ForeColor = System.Drawing.Color.Red
                End If
                ' Index 選択数 (30) holds flg30 only in the per-column branch, so the grouped branch
                ' always shows 無 for N89N.
                If g有無f1(選択数) = 1 Then

                    有無N89N.Text = "有"
                    有無N89N.ForeColor = System.Drawing.Color.Blue
                Else

                    有無N89N.Text = "無"
                    有無N89N.ForeColor = System.Drawing.Color.Red
                End If

            Else


                有無V10.Text = "無"
                有無V10.ForeColor = System.Drawing.Color.Red
                有無V21.Text = "無"
                有無V21.ForeColor = System.Drawing.Color.Red
                有無V88A.Text = "無"
                有無V88A.ForeColor = System.Drawing.Color.Red

                有無V88N.Text = "無"
                有無V88N.ForeColor = System.Drawing.Color.Red
                有無V41.Text = "無"
                有無V41.ForeColor = System.Drawing.Color.Red
                有無V51.Text = "無"
                有無V51.ForeColor = System.Drawing.Color.Red
                有無V80.Text = "無"
                有無V80.ForeColor = System.Drawing.Color.Red
                有無V81.Text = "無"
                有無V81.ForeColor = System.Drawing.Color.Red
                有無V82N.Text = "無"
                有無V82N.ForeColor = System.Drawing.Color.Red
                有無V82A.Text = "無"
                有無V82A.ForeColor = System.Drawing.Color.Red
                有無V86.Text = "無"
                有無V86.ForeColor = System.Drawing.Color.Red
                有無V87.Text = "無"
                有無V87.ForeColor = System.Drawing.Color.Red
                有無V88.Text = "無"
                有無V88.ForeColor = System.Drawing.Color.Red

                有無V89A.Text = "無"
                有無V89A.ForeColor = System.Drawing.Color.Red

                有無V89N.Text = "無"
                有無V89N.ForeColor = System.Drawing.Color.Red

                有無N10.Text = "無"
                有無N10.ForeColor = System.Drawing.Color.Red
                有無N21.Text = "無"
                有無N21.ForeColor = System.Drawing.Color.Red
                有無N88A.Text = "無"
                有無N88A.ForeColor = System.Drawing.Color.Red
                有無N88N.Text = "無"
                有無N88N.ForeColor = System.Drawing.Color.Red
                有無N41.Text = "無"
                有無N41.ForeColor = System.Drawing.Color.Red
                有無N51.Text = "無"
                有無N51.ForeColor = System.Drawing.Color.Red
                有無N80.Text = "無"
                有無N80.ForeColor = System.Drawing.Color.Red
                有無N81.Text = "無"
                有無N81.ForeColor = System.Drawing.Color.Red
                有無N82N.Text = "無"
                有無N82N.ForeColor = System.Drawing.Color.Red
                有無N82A.Text = "無"
                有無N82A.ForeColor = System.Drawing.Color.Red
                有無N86.Text = "無"
                有無N86.ForeColor = System.Drawing.Color.Red
                有無N87.Text = "無"
                有無N87.ForeColor = System.Drawing.Color.Red
                有無N88.Text = "無"
                有無N88.ForeColor = System.Drawing.Color.Red

                有無N89A.Text = "無"
                有無N89A.ForeColor = System.Drawing.Color.Red

                有無N89N.Text = "無"
                有無N89N.ForeColor = System.Drawing.Color.Red

            End If

            ' The connection is closed and the reader disposed here on the normal path. DB itself
            ' is disposed in Finally whether or not an exception occurred.
            DB.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            ' Shows the exception text under the 有無Set title. Labels set before the failure keep
            ' whatever values they had reached.
            JMsgBox("有無Set", ex.Message)
        Finally
            DB.Dispose()

        End Try

    End Sub
End Class
End Namespace
