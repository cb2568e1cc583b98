' Refreshes the status data for one month, prefecture code and insurer code, then fills a panel of
' 34 labels on the TGMENU page with 有 in blue or 無 in red, one per flag read back. The month,
' prefecture and insurer come from shared fields (gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) that must
' be set before Prs_有無Set runs. The flags are also left in the shared array g有無f1. The steps run
' in a fixed order: tan.TTAN作 for divisions 20 to 25, then tan.TTAN更新2 for each division with a
' count check that may fill 作成MSG, then one query on 東単有無表. That query is filtered by the 被保
' options and its flags are folded according to the 処理 options. A failing create or update step
' shows a message and leaves before the query runs.
Imports System.Drawing
Imports KLTAN13.cm
Imports KLTAN13.GCM
Imports KLTAN13.KCM
Imports KLTAN13.TCM
Imports KLTAN13.TANCM
Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Takes no parameters and returns nothing; problems are reported through JMsgBox and the 作成MSG
    ''' label. Before the create steps it hides 下表MSG when cm.Refer2 returns 1 for column 完了F of
    ''' 東単状況F with the current month, prefecture, insurer and DIV 1. For any other result 下表MSG is
    ''' shown.
    ''' </summary>
    Private Sub Prs_有無Set()

        ' Stays Nothing until ExecuteSql2 assigns it inside the Try.
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing        '共通
        Dim mySql As String = ""                '共通
        ' Created outside the Try so the Finally block can dispose it even when Connect throws.
        Dim Lodbc As New OdbcDbIf       '共通
        Dim i As Integer
        ' Handed to each TTAN更新2 call and compared afterwards against an expected count. It is set
        ' to 0 before every call so each comparison starts from zero rather than from the previous
        ' division's value.
        Dim iHst月報有無 As Integer

        ' Clears all 100 slots, so no flag from an earlier run of this page survives. Slots that
        ' the later branches never fill stay 0 and so show 無.
        For i = 0 To 99
            g有無f1(i) = 0
        Next

        '********************************************************
        If cm.Refer2("東単状況F", "完了F", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" &
                                " And DIV = 1", "") = 1 Then
            下表MSG.Visible = False
        Else
            下表MSG.Visible = True
        End If

        '****************************************
        '   マスターの更新
        '****************************************

        作成MSG.Text = ""

        ' Division codes follow the comments on the 被保 filter below: 20 全体, 21 一般, 22 70歳一般, 23
        ' 70歳現役, 24 未就学児, 25 前期高齢者. Each call must return True before the next one runs. The first
        ' failure names its division and leaves the sub, so the labels keep whatever text they
        ' already had.
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 20) Then
            JMsgBox("有無ファイル", "全体の作成に失敗しました。")
            Exit Sub
        End If
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 21) Then
            JMsgBox("有無ファイル", "一般分の作成に失敗しました。")
            Exit Sub
        End If
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 22) Then
            JMsgBox("有無ファイル", "70歳一般の作成に失敗しました。")
            Exit Sub
        End If
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 23) Then
            JMsgBox("有無ファイル", "70歳現役の作成に失敗しました。")
            Exit Sub
        End If
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 24) Then
            JMsgBox("有無ファイル", "未就学児の作成に失敗しました。")
            Exit Sub
        End If
        If Not tan.TTAN作(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 25) Then
            JMsgBox("有無ファイル", "前期高齢者の作成に失敗しました。")
            Exit Sub
        End If
        '********************************************************

        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 20, iHst月報有無) Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If
        ' The expected count for 全体 depends on the month and on the 2021/04/01 cutoff. From the
        ' cutoff on, April or May expects 8 and other months expect 5. Example: gﾈﾝｹﾞﾂ 2022/05/01
        ' with a count of 7 gives 7 <> 8, so the 全体 warning is written.
        If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then '2021年4月以降から
            ' Each check writes only while 作成MSG is still empty. The first mismatching division
            ' therefore decides the message, in the order 全体, 前期高齢者, 70歳一般, 70歳現役, 未就学児.
            If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 8, "※「全体」に作成されていない給付別表・経理別表が存在します。", 作成MSG.Text)
            Else
                作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 5, "※「全体」に作成されていない給付別表・経理別表が存在します。", 作成MSG.Text)
            End If
        Else
            ' Before the cutoff the expected counts are 10 for April or May and 6 otherwise. The
            ' warning here also names 入所老人.
            If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 10, "※「全体」に作成されていない給付別表・入所老人・経理別表が存在します。", 作成MSG.Text)
            Else
                作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 6, "※「全体」に作成されていない給付別表・入所老人・経理別表が存在します。", 作成MSG.Text)
            End If
        End If

        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 21, iHst月報有無) Then
            ' The 一般 division (21) is updated, but no count check follows; only the return value
            ' matters for it.
            JMsgBox("月報有無ファイル", "一般分の更新に失敗しました。")
            Exit Sub
        End If
        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 25, iHst月報有無) Then
            JMsgBox("月報有無ファイル", "前期高齢者の更新に失敗しました。")
            Exit Sub
        End If
        ' For the age-band divisions only May raises the expected count, from 2 to 3. April is
        ' treated like any other month here, unlike the 全体 check. Example: a June run with a count
        ' of 1 gives 1 <> 2 and writes this warning if 作成MSG is still empty.
        If gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 3, "※「前期高齢者分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        Else
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 2, "※「前期高齢者分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        End If

        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 22, iHst月報有無) Then
            JMsgBox("月報有無ファイル", "70歳一般の更新に失敗しました。")
            Exit Sub
        End If
        ' Same month rule as for 前期高齢者: 3 in May, 2 otherwise.
        If gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 3, "※「70歳以上一般分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        Else
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 2, "※「70歳以上一般分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        End If

        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 23, iHst月報有無) Then
            JMsgBox("月報有無ファイル", "70歳現役の更新に失敗しました。")
            Exit Sub
        End If
        ' Same month rule as for 前期高齢者: 3 in May, 2 otherwise.
        If gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 3, "※「70歳以上現役並み所得者分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        Else
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 2, "※「70歳以上現役並み所得者分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        End If

        '********************************************************
        iHst月報有無 = 0 : If Not tan.TTAN更新2(0, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 24, iHst月報有無) Then
            JMsgBox("月報有無ファイル", "未就学児の更新に失敗しました。")
            Exit Sub
        End If
        ' Same month rule as for 前期高齢者: 3 in May, 2 otherwise. This is the last check, so its
        ' warning appears only if every earlier check matched.
        If gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 3, "※「未就学児分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        Else
            作成MSG.Text = If(作成MSG.Text = "" And iHst月報有無 <> 2, "※「未就学児分」に作成されていない給付別表が存在します。", 作成MSG.Text)
        End If
        '********************************************************

        'SELECT文の編集 

        '共通メニューで選択されたデータを取得する
        mySql = "Select"
        ' The statement is built by concatenation. The month value is put in quotes, while the
        ' prefecture and insurer codes go in unquoted as numbers.
        mySql = mySql & " *"
        mySql = mySql & " From 東単有無表"
        mySql = mySql & " Where tuki ='" & gﾈﾝｹﾞﾂ & "'"
        mySql = mySql & "   And tcd =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        mySql = mySql & "   And hcd =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ' Each checked 被保 option appends its own div condition. If none is checked there is no div
        ' filter, and the first row returned is used whatever its division.
        If 被保1.Checked = True Then mySql = mySql & " And div = 20"      '全体
        If 被保2.Checked = True Then mySql = mySql & " And div = 21"       '一般
        If 被保3.Checked = True Then mySql = mySql & " And div = 25"      '前期高齢者
        If 被保4.Checked = True Then mySql = mySql & " And div = 22"       '70歳一般
        If 被保5.Checked = True Then mySql = mySql & " And div = 23"       '70歳現役
        If 被保6.Checked = True Then mySql = mySql & " And div = 24"       '未就学児

        mySql = mySql & ";"

        ' Clears only slots 0 to 選択数, which are the slots the branches below can fill.
        For i = 0 To 選択数
            g有無f1(i) = 0
        Next

        Try

            ' "kokuho" is the data source name handed to the wrapper.
            Lodbc.Connect("kokuho")
            '読込
            myReader = Lodbc.ExecuteSql2(mySql, -1)

            ' With no matching row, the Else branch at the end sets all 34 labels to 無 in red and
            ' g有無f1 stays all zero.
            If myReader.HasRows = True Then
                ' Only the first row is read; any further rows are ignored.
                myReader.Read()
                ' 処理1, 処理2 and 処理3 are handled alike: each flag column is copied to the slot with
                ' its number. The exception is flg34, which goes to slot 選択数, the slot that also
                ' drives 有無FK8. The assignments read reader values as Object, which compiles only
                ' with Option Strict Off.
                If 処理1.Checked = True Or 処理2.Checked = True Or 処理3.Checked = True Then
                    g有無f1(1) = myReader("flg01")
                    g有無f1(2) = myReader("flg02")
                    g有無f1(3) = myReader("flg03")
                    g有無f1(4) = myReader("flg04")
                    g有無f1(5) = myReader("flg05")
                    g有無f1(6) = myReader("flg06")
                    g有無f1(7) = myReader("flg07")
                    g有無f1(8) = myReader("flg08")
                    g有無f1(9) = myReader("flg09")
                    g有無f1(10) = myReader("flg10")
                    g有無f1(11) = myReader("flg11")
                    g有無f1(12) = myReader("flg12")
                    g有無f1(13) = myReader("flg13")
                    g有無f1(14) = myReader("flg14")
                    g有無f1(15) = myReader("flg15")
                    g有無f1(16) = myReader("flg16")
                    g有無f1(17) = myReader("flg17")
                    g有無f1(18) = myReader("flg18")
                    g有無f1(19) = myReader("flg19")
                    g有無f1(20) = myReader("flg20")
                    g有無f1(21) = myReader("flg21")
                    g有無f1(22) = myReader("flg22")
                    g有無f1(23) = myReader("flg23")
                    g有無f1(24) = myReader("flg24")
                    g有無f1(25) = myReader("flg25")
                    g有無f1(26) = myReader("flg26")
                    g有無f1(27) = myReader("flg27")
                    g有無f1(28) = myReader("flg28")
                    g有無f1(29) = myReader("flg29")
                    g有無f1(30) = myReader("flg30")
                    g有無f1(31) = myReader("flg31")
                    g有無f1(32) = myReader("flg32")
                    g有無f1(33) = myReader("flg33")
                    g有無f1(選択数) = myReader("flg34")

                ElseIf 処理4.Checked = True Then
                    ' Under 処理4 the first ten flags are copied one-for-one. Columns 11 to 34 are
                    ' folded in groups of four into the first slot of each group.
                    g有無f1(1) = myReader("flg01")
                    g有無f1(2) = myReader("flg02")
                    g有無f1(3) = myReader("flg03")
                    g有無f1(4) = myReader("flg04")
                    g有無f1(5) = myReader("flg05")
                    g有無f1(6) = myReader("flg06")
                    g有無f1(7) = myReader("flg07")
                    g有無f1(8) = myReader("flg08")
                    g有無f1(9) = myReader("flg09")
                    g有無f1(10) = myReader("flg10")
                    ' Example: flg11 to flg14 of 1, 1, 0 and 1 sum to 3, not 4, so slot 11 gets 0
                    ' and 有無C1 shows 無. Slots 12 to 14 are never written here, so 有無C2 to 有無C4
                    ' always show 無 under 処理4.
                    g有無f1(11) = If((myReader("flg11") + myReader("flg12") + myReader("flg13") + myReader("flg14")) = 4, 1, 0)
                    g有無f1(15) = If((myReader("flg15") + myReader("flg16") + myReader("flg17") + myReader("flg18")) = 4, 1, 0)
                    g有無f1(19) = If((myReader("flg19") + myReader("flg20") + myReader("flg21") + myReader("flg22")) = 4, 1, 0)
                    g有無f1(23) = If((myReader("flg23") + myReader("flg24") + myReader("flg25") + myReader("flg26")) = 4, 1, 0)
                    g有無f1(27) = If((myReader("flg27") + myReader("flg28") + myReader("flg29") + myReader("flg30")) = 4, 1, 0)
                    ' The last group takes in flg34 and lands in slot 31. Slot 選択数 is not written
                    ' in this branch.
                    g有無f1(31) = If((myReader("flg31") + myReader("flg32") + myReader("flg33") + myReader("flg34")) = 4, 1, 0)

                Else
                    ' When no 処理 option is checked, only slots 2, 3, 4, 6 and 9 are copied. Slots
                    ' 1, 5, 7, 8 and 10 stay 0, so 有無VZ, 有無WZ, 有無K1Z, 有無K2Z and 有無K2 show 無.
                    g有無f1(2) = myReader("flg02")
                    g有無f1(3) = myReader("flg03")
                    g有無f1(4) = myReader("flg04")
                    g有無f1(6) = myReader("flg06")
                    g有無f1(9) = myReader("flg09")
                    ' Eight columns fold into one slot, so among the C, FH and FK labels only
                    ' 有無C1, 有無FH1 and 有無FK1 can show 有. Example: flg11 to flg18 all 1 sum to 8, so
                    ' slot 11 becomes 1; a single 0 among them makes it 0.
                    g有無f1(11) = If((myReader("flg11") + myReader("flg12") + myReader("flg13") + myReader("flg14") + myReader("flg15") + myReader("flg16") + myReader("flg17") + myReader("flg18")) = 8, 1, 0)
                    g有無f1(19) = If((myReader("flg19") + myReader("flg20") + myReader("flg21") + myReader("flg22") + myReader("flg23") + myReader("flg24") + myReader("flg25") + myReader("flg26")) = 8, 1, 0)
                    g有無f1(27) = If((myReader("flg27") + myReader("flg28") + myReader("flg29") + myReader("flg30") + myReader("flg31") + myReader("flg32") + myReader("flg33") + myReader("flg34")) = 8, 1, 0)
                End If
                ' Only a value of exactly 1 shows 有 in blue; 0 or any other value shows 無 in red.
                ' The same rule repeats for every label below.
                If g有無f1(1) = 1 Then
                    有無VZ.Text = "有"
                    有無VZ.ForeColor = Color.Blue
                Else
                    有無VZ.Text = "無"
                    有無VZ.ForeColor = Color.Red
                End If
                If g有無f1(2) = 1 Then
                    有無V.Text = "有"
                    有無V.ForeColor = Color.Blue
                Else
                    有無V.Text = "無"
                    有無V.ForeColor = Color.Red
                End If
                If g有無f1(3) = 1 Then
                    有無N.Text = "有"
                    有無N.ForeColor = Color.Blue
                Else
                    有無N.Text = "無"
                    有無N.ForeColor = Color.Red
                End If
                If g有無f1(4) = 1 Then
                    有無U.Text = "有"
                    有無U.ForeColor = Color.Blue
                Else
                    有無U.Text = "無"
                    有無U.ForeColor = Color.Red
                End If
                If g有無f1(5) = 1 Then
                    有無WZ.Text = "有"
                    有無WZ.ForeColor = Color.Blue
                Else
                    有無WZ.Text = "無"
                    有無WZ.ForeColor = Color.Red
                End If
                If g有無f1(6) = 1 Then
                    有無W.Text = "有"
                    有無W.ForeColor = Color.Blue
                Else
                    有無W.Text = "無"
                    有無W.ForeColor = Color.Red
                End If
                If g有無f1(7) = 1 Then
                    有無K1Z.Text = "有"
                    有無K1Z.ForeColor = Color.Blue
                Else
                    有無K1Z.Text = "無"
                    有無K1Z.ForeColor = Color.Red
                End If
                If g有無f1(8) = 1 Then
                    有無K2Z.Text = "有"
                    有無K2Z.ForeColor = Color.Blue
                Else
                    有無K2Z.Text = "無"
                    有無K2Z.ForeColor = Color.Red
                End If
                If g有無f1(9) = 1 Then
                    有無K1.Text = "有"
                    有無K1.ForeColor = Color.Blue
                Else
                    有無K1.Text = "無"
                    有無K1.ForeColor = Color.Red
                End If
                If g有無f1(10) = 1 Then
                    有無K2.Text = "有"
                    有無K2.ForeColor = Color.Blue
                Else
                    有無K2.Text = "無"
                    有無K2.ForeColor = Color.Red
                End If
                ' The labels 有無C1 to 有無C8 follow slots 11 to 18.
                If g有無f1(11) = 1 Then
                    有無C1.Text = "有"
                    有無C1.ForeColor = Color.Blue
                Else
                    有無C1.Text = "無"
                    有無C1.ForeColor = Color.Red
                End If
                If g有無f1(12) = 1 Then
                    有無C2.Text = "有"
                    有無C2.ForeColor = Color.Blue
                Else
                    有無C2.Text = "無"
                    有無C2.ForeColor = Color.Red
                End If
                If g有無f1(13) = 1 Then
                    有無C3.Text = "有"
                    有無C3.ForeColor = Color.Blue
                Else
                    有無C3.Text = "無"
                    有無C3.ForeColor = Color.Red
                End If
                If g有無f1(14) = 1 Then
                    有無C4.Text = "有"
                    有無C4.ForeColor = Color.Blue
                Else
                    有無C4.Text = "無"
                    有無C4.ForeColor = Color.Red
                End If
                If g有無f1(15) = 1 Then
                    有無C5.Text = "有"
                    有無C5.ForeColor = Color.Blue
                Else
                    有無C5.Text = "無"
                    有無C5.ForeColor = Color.Red
                End If
                If g有無f1(16) = 1 Then
                    有無C6.Text = "有"
                    有無C6.ForeColor = Color.Blue
                Else
                    有無C6.Text = "無"
                    有無C6.ForeColor = Color.Red
                End If
                If g有無f1(17) = 1 Then
                    有無C7.Text = "有"
                    有無C7.ForeColor = Color.Blue
                Else
                    有無C7.Text = "無"
                    有無C7.ForeColor = Color.Red
                End If
                If g有無f1(18) = 1 Then
                    有無C8.Text = "有"
                    有無C8.ForeColor = Color.Blue
                Else
                    有無C8.Text = "無"
                    有無C8.ForeColor = Color.Red
                End If
                ' The labels 有無FH1 to 有無FH8 follow slots 19 to 26.
                If g有無f1(19) = 1 Then
                    有無FH1.Text = "有"
                    有無FH1.ForeColor = Color.Blue
                Else
                    有無FH1.Text = "無"
                    有無FH1.ForeColor = Color.Red
                End If
                If g有無f1(20) = 1 Then
                    有無FH2.Text = "有"
                    有無FH2.ForeColor = Color.Blue
                Else
                    有無FH2.Text = "無"
                    有無FH2.ForeColor = Color.Red
                End If
                If g有無f1(21) = 1 Then
                    有無FH3.Text = "有"
                    有無FH3.ForeColor = Color.Blue
                Else
                    有無FH3.Text = "無"
                    有無FH3.ForeColor = Color.Red
                End If
                If g有無f1(22) = 1 Then
                    有無FH4.Text = "有"
                    有無FH4.ForeColor = Color.Blue
                Else
                    有無FH4.Text = "無"
                    有無FH4.ForeColor = Color.Red
                End If
                If g有無f1(23) = 1 Then
                    有無FH5.Text = "有"
                    有無FH5.ForeColor = Color.Blue
                Else
                    有無FH5.Text = "無"
                    有無FH5.ForeColor = Color.Red
                End If
                If g有無f1(24) = 1 Then
                    有無FH6.Text = "有"
                    有無FH6.ForeColor = Color.Blue
                Else
                    有無FH6.Text = "無"
                    有無FH6.ForeColor = Color.Red
                End If
                If g有無f1(25) = 1 Then
                    有無FH7.Text = "有"
                    有無FH7.ForeColor = Color.Blue
                Else
                    有無FH7.Text = "無"
                    有無FH7.ForeColor = Color.Red
                End If
                If g有無f1(26) = 1 Then
                    有無FH8.Text = "有"
                    有無FH8.ForeColor = Color.Blue
                Else
                    有無FH8.Text = "無"
                    有無FH8.ForeColor = Color.Red
                End If
                ' The labels 有無FK1 to 有無FK7 follow slots 27 to 33.
                If g有無f1(27) = 1 Then
                    有無FK1.Text = "有"
                    有無FK1.ForeColor = Color.Blue
                Else
                    有無FK1.Text = "無"
                    有無FK1.ForeColor = Color.Red
                End If
                If g有無f1(28) = 1 Then
                    有無FK2.Text = "有"
                    有無FK2.ForeColor = Color.Blue
                Else
                    有無FK2.Text = "無"
                    有無FK2.ForeColor = Color.Red
                End If
                If g有無f1(29) = 1 Then
                    有無FK3.Text = "有"
                    有無FK3.ForeColor = Color.Blue
                Else
                    有無FK3.Text = "無"
                    有無FK3.ForeColor = Color.Red
                End If
                If g有無f1(30) = 1 Then
                    有無FK4.Text = "有"
                    有無FK4.ForeColor = Color.Blue
                Else
                    有無FK4.Text = "無"
                    有無FK4.ForeColor = Color.Red
                End If
                If g有無f1(31) = 1 Then
                    有無FK5.Text = "有"
                    有無FK5.ForeColor = Color.Blue
                Else
                    有無FK5.Text = "無"
                    有無FK5.ForeColor = Color.Red
                End If
                If g有無f1(32) = 1 Then
                    有無FK6.Text = "有"
                    有無FK6.ForeColor = Color.Blue
                Else
                    有無FK6.Text = "無"
                    有無FK6.ForeColor = Color.Red
                End If
                If g有無f1(33) = 1 Then
                    有無FK7.Text = "有"
                    有無FK7.ForeColor = Color.Blue
                Else
                    有無FK7.Text = "無"
                    有無FK7.ForeColor = Color.Red
                End If
                ' 有無FK8 reads slot 選択数, the slot into which flg34 was copied under 処理1 to 処理3.
                If g有無f1(選択数) = 1 Then
                    有無FK8.Text = "有"
                    有無FK8.ForeColor = Color.Blue
                Else
                    有無FK8.Text = "無"
                    有無FK8.ForeColor = Color.Red
                End If
            Else
                有無VZ.Text = "無"
                有無VZ.ForeColor = Color.Red
                有無V.Text = "無"
                有無V.ForeColor = Color.Red
                有無N.Text = "無"
                有無N.ForeColor = Color.Red
                有無U.Text = "無"
                有無U.ForeColor = Color.Red
                有無WZ.Text = "無"
                有無WZ.ForeColor = Color.Red
                有無W.Text = "無"
                有無W.ForeColor = Color.Red
                有無K1Z.Text = "無"
                有無K1Z.ForeColor = Color.Red
                有無K2Z.Text = "無"
                有無K2Z.ForeColor = Color.Red
                有無K1.Text = "無"
                有無K1.ForeColor = Color.Red
                有無K2.Text = "無"
                有無K2.ForeColor = Color.Red
                有無C1.Text = "無"
                有無C1.ForeColor = Color.Red
                有無C2.Text = "無"
                有無C2.ForeColor = Color.Red
                有無C3.Text = "無"
                有無C3.ForeColor = Color.Red
                有無C4.Text = "無"
                有無C4.ForeColor = Color.Red
                有無C5.Text = "無"
                有無C5.ForeColor = Color.Red
                有無C6.Text = "無"
                有無C6.ForeColor = Color.Red
                有無C7.Text = "無"
                有無C7.ForeColor = Color.Red
                有無C8.Text = "無"
                有無C8.ForeColor = Color.Red
                有無FH1.Text = "無"
                有無FH1.ForeColor = Color.Red
                有無FH2.Text = "無"
                有無FH2.ForeColor = Color.Red
                有無FH3.Text = "無"
                有無FH3.ForeColor = Color.Red
                有無FH4.Text = "無"
                有無FH4.ForeColor = Color.Red
                有無FH5.Text = "無"
                有無FH5.ForeColor = Color.Red
                有無FH6.Text = "無"
                有無FH6.ForeColor = Color.Red
                有無FH7.Text = "無"
                有無FH7.ForeColor = Color.Red
                有無FH8.Text = "無"
                有無FH8.ForeColor = Color.Red
                有無FK1.Text = "無"
                有無FK1.ForeColor = Color.Red
                有無FK2.Text = "無"
                有無FK2.ForeColor = Color.Red
                有無FK3.Text = "無"
                有無FK3.ForeColor = Color.Red
                有無FK4.Text = "無"
                有無FK4.ForeColor = Color.Red
                有無FK5.Text = "無"
                有無FK5.ForeColor = Color.Red
                有無FK6.Text = "無"
                有無FK6.ForeColor = Color.Red
                有無FK7.Text = "無"
                有無FK7.ForeColor = Color.Red
                有無FK8.Text = "無"
                有無FK8.ForeColor = Color.Red
            End If
            ' Disconnect and the reader's Dispose run only when everything above completed. After
            ' an exception neither call runs, and the Finally block disposes only Lodbc.
            Lodbc.Disconnect()

            myReader.Dispose()
        Catch ex As Exception
            ' Labels are set one after another. When an exception is shown here, the labels
            ' reached before it keep their new values and the rest keep their old ones.
            JMsgBox("有無Set", ex.Message)
        Finally


            ' Runs on every path that reaches the Try, whether it succeeds or throws. The earlier
            ' Exit Sub paths leave before the Try.
            Lodbc.Dispose()

        End Try

    End Sub

End Class
End Namespace
