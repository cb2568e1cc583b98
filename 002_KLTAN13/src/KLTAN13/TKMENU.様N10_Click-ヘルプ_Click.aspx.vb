' Page code-behind for a menu of table buttons. Each button runs one shared pattern that depends
' on which 処理 option is checked. Each handler first calls Prs_処理Ctrl and then Prs_ParamSet with a
' number from 1 to 4. It then runs up to three independent blocks in order: the 処理1 block
' (preparation through mae, an update through kou, then a redirect to an entry screen), the 処理3
' block (print setup and logging), and the 処理4 block (a CSV export named by the checked 被保
' option). The page-level values gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv and gikbn1 are
' shared state that every block reads.
Option Strict Off

Imports Microsoft.VisualBasic.Strings

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the table No.1 button with parameter set 1, and is the only No.1 handler that also
    ''' offers the print and CSV blocks. The three If blocks are tested one after another rather
    ''' than as ElseIf, so in principle more than one could run. However, Response.Redirect with
    ''' only a URL ends the response, so when 処理1 is checked the later blocks are not reached.
    ''' </summary>
    Protected Sub 様N10_Click(sender As Object, e As EventArgs) Handles 様N10.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(1)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            ' Two preparation passes run for No.1. The N01_05 pass puts the literal 5 where the
            ' N01_01 pass puts gdiv, and both passes end with the same 1, 887 pair used by every
            ' TAN前_下 and TKS印 call in this file.
            mae.TAN前_下("N01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            ' mae is closed before kou is opened, so the two objects are never open together in
            ' this handler.
            mae.Close()
            kou.Open()
            ' kou receives its own copies of the page values before N1更新3 runs. gikbn1 is copied
            ' here and is also passed as the argument. If a copy is moved below the update call,
            ' the update would see whatever kou held before.
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N1更新3(gikbn1)
            kou.Close()
            ' The redirect ends the request here, so nothing after this line in the handler
            ' executes when 処理1 is checked.
            Response.Redirect("N01画面01.aspx")
        End If


        ' The print steps run in a fixed order: the print selection number is set, then
        ' TPRINT.aspx is opened with P=T1, then tan.TKS印 runs, then the log message is written,
        ' and finally Prs_状況Set is called.
        If 処理3.Checked = True Then        '処理3の時
            ''オンライン印刷処理
            Call PriSelSet(14)
            Call Window_Open("TPRINT.aspx?P=T1", "Ｎ表No.1印刷")
            '抽出テーブル-> テーブル
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｎ表No.1" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()
        End If

        If 処理4.Checked = True Then        '処理4の時
            'CSV出力処理
            If CSV_DATECHK() Then         '抽出日付のExcel/CSVﾁｪｯｸ
                ' Select Case True takes the first 被保 option whose Checked is True, and does
                ' nothing if none is checked. The code is "N", then a group digit, then the table
                ' digit. The group digit does not equal the option index. For example, 被保2 maps to
                ' "N51" with file name "下表N1(前期).csv", while 被保3 maps to "N21" with
                ' "下表N1(70一).csv".
                Select Case True
                    Case 被保1.Checked      '全体
                        Call CSVFILE_NAME_SET(Mn.複保F, "N11", "Ｎ表No.1(全体)", "下表N1" & "(全体).csv")
                    Case 被保2.Checked      '前高齢
                        Call CSVFILE_NAME_SET(Mn.複保F, "N51", "Ｎ表No.1(前高齢)", "下表N1" & "(前期).csv")
                    Case 被保3.Checked      '７０一般
                        Call CSVFILE_NAME_SET(Mn.複保F, "N21", "Ｎ表No.1(70一般)", "下表N1" & "(70一).csv")
                    Case 被保4.Checked      '７０現役
                        Call CSVFILE_NAME_SET(Mn.複保F, "N31", "Ｎ表No.1(70現役)", "下表N1" & "(70現).csv")
                    Case 被保5.Checked      '未就学
                        Call CSVFILE_NAME_SET(Mn.複保F, "N41", "Ｎ表No.1(未就学)", "下表N1" & "(未就).csv")
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' This runs the same No.1 preparation and update as 様N10_Click but with parameter set 2. It
    ''' has no print or CSV block, so checking 処理3 or 処理4 does nothing beyond the two initial calls.
    ''' </summary>
    Protected Sub 様N21_Click(sender As Object, e As EventArgs) Handles 様N21.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(2)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N1更新3(gikbn1)
            kou.Close()
            Response.Redirect("N01画面01.aspx")
        End If
    End Sub
    ''' <summary>
    ''' This is the No.1 path with parameter set 3. After the update it redirects to N01画面01M.aspx
    ''' instead of N01画面01.aspx.
    ''' </summary>
    Protected Sub 様N88A_Click(sender As Object, e As EventArgs) Handles 様N88A.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N1更新3(gikbn1)
            kou.Close()
            Response.Redirect("N01画面01M.aspx")
        End If
    End Sub
    ''' <summary>
    ''' This uses parameter set 4 and redirects to the same M screen as 様N88A_Click. The two
    ''' handlers differ only in the number passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 様N88N_Click(sender As Object, e As EventArgs) Handles 様N88N.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(4)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N1更新3(gikbn1)
            kou.Close()
            Response.Redirect("N01画面01M.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This handles table No.2 with parameter set 1. Unlike No.1 it makes a single preparation pass
    ''' (N02_01 with gdiv), and it updates with N2更新2.
    ''' </summary>
    Protected Sub 様N41_Click(sender As Object, e As EventArgs) Handles 様N41.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(1)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N2更新2(gikbn1)
            kou.Close()
            Response.Redirect("N02画面01.aspx")
        End If

        ' The print selection number is 18 here, against 14 for No.1, 22 for No.3 and 26 for No.4.
        ' These numbers and the window title are the only parts of the print block that differ
        ' between tables.
        If 処理3.Checked = True Then        '処理3の時
            ''オンライン印刷処理
            Call PriSelSet(18)
            Call Window_Open("TPRINT.aspx?P=T1", "Ｎ表No.2印刷")
            '抽出テーブル-> テーブル
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｎ表No.2" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()
        End If

        If 処理4.Checked = True Then        '処理4の時
            'CSV出力処理
            If CSV_DATECHK() Then         '抽出日付のExcel/CSVﾁｪｯｸ
                ' Same option-to-code mapping as No.1, with the table digit 2. For example, 被保5
                ' gives "N42" and "下表N2(未就).csv".
                Select Case True
                    Case 被保1.Checked      '全体
                        Call CSVFILE_NAME_SET(Mn.複保F, "N12", "Ｎ表No.2(全体)", "下表N2" & "(全体).csv")
                    Case 被保2.Checked      '前高齢
                        Call CSVFILE_NAME_SET(Mn.複保F, "N52", "Ｎ表No.2(前高齢)", "下表N2" & "(前期).csv")
                    Case 被保3.Checked      '７０一般
                        Call CSVFILE_NAME_SET(Mn.複保F, "N22", "Ｎ表No.2(70一般)", "下表N2" & "(70一).csv")
                    Case 被保4.Checked      '７０現役
                        Call CSVFILE_NAME_SET(Mn.複保F, "N32", "Ｎ表No.2(70現役)", "下表N2" & "(70現).csv")
                    Case 被保5.Checked      '未就学
                        Call CSVFILE_NAME_SET(Mn.複保F, "N42", "Ｎ表No.2(未就学)", "下表N2" & "(未就).csv")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the No.2 preparation and update path with parameter set 2. It has no print or CSV
    ''' handling.
    ''' </summary>
    Protected Sub 様N51_Click(sender As Object, e As EventArgs) Handles 様N51.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(2)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N2更新2(gikbn1)
            kou.Close()
            Response.Redirect("N02画面01.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This is the No.2 path with parameter set 3. It redirects to the same N02画面01.aspx page as
    ''' the other No.2 buttons.
    ''' </summary>
    Protected Sub 様N80_Click(sender As Object, e As EventArgs) Handles 様N80.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N2更新2(gikbn1)
            kou.Close()
            Response.Redirect("N02画面01.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This is the No.2 path with parameter set 4. The four No.2 handlers differ only in the number
    ''' passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 様N81_Click(sender As Object, e As EventArgs) Handles 様N81.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(4)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N2更新2(gikbn1)
            kou.Close()
            Response.Redirect("N02画面01.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This handles table No.3 with parameter set 1. It makes a single N03_01 preparation pass,
    ''' updates with N3更新2, and then picks the entry screen by month.
    ''' </summary>
    Protected Sub 様N82N_Click(sender As Object, e As EventArgs) Handles 様N82N.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(1)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N3更新2(gikbn1)
            kou.Close()
            ' The comparison uses >=, so a gﾈﾝｹﾞﾂ equal to the cutoff date already goes to
            ' N03画面02.aspx. Only earlier months go to N03画面01.aspx.
            If gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                Response.Redirect("N03画面02.aspx")
            Else
                Response.Redirect("N03画面01.aspx")
            End If
        End If

        ' This is the No.3 print block. It uses selection number 22 and the title "Ｎ表No.3印刷", and
        ' otherwise runs the same steps as the No.1 block.
        If 処理3.Checked = True Then        '処理3の時
            ''オンライン印刷処理
            Call PriSelSet(22)
            Call Window_Open("TPRINT.aspx?P=T1", "Ｎ表No.3印刷")
            '抽出テーブル-> テーブル
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｎ表No.3" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()
        End If

        If 処理4.Checked = True Then        '処理4の時
            'CSV出力処理
            If CSV_DATECHK() Then         '抽出日付のExcel/CSVﾁｪｯｸ
                ' The codes for No.3 are N13, N53, N23, N33 and N43, in the same option order as
                ' the other tables.
                Select Case True
                    Case 被保1.Checked      '全体
                        Call CSVFILE_NAME_SET(Mn.複保F, "N13", "Ｎ表No.3(全体)", "下表N3" & "(全体).csv")
                    Case 被保2.Checked      '前高齢
                        Call CSVFILE_NAME_SET(Mn.複保F, "N53", "Ｎ表No.3(前高齢)", "下表N3" & "(前期).csv")
                    Case 被保3.Checked      '７０一般
                        Call CSVFILE_NAME_SET(Mn.複保F, "N23", "Ｎ表No.3(70一般)", "下表N3" & "(70一).csv")
                    Case 被保4.Checked      '７０現役
                        Call CSVFILE_NAME_SET(Mn.複保F, "N33", "Ｎ表No.3(70現役)", "下表N3" & "(70現).csv")
                    Case 被保5.Checked      '未就学
                        Call CSVFILE_NAME_SET(Mn.複保F, "N43", "Ｎ表No.3(未就学)", "下表N3" & "(未就).csv")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the No.3 preparation, update and month-based redirect, with parameter set 2.
    ''' </summary>
    Protected Sub 様N82A_Click(sender As Object, e As EventArgs) Handles 様N82A.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(2)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N3更新2(gikbn1)
            kou.Close()
            If gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                Response.Redirect("N03画面02.aspx")
            Else
                Response.Redirect("N03画面01.aspx")
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This is the same No.3 path with parameter set 3.
    ''' </summary>
    Protected Sub 様N86_Click(sender As Object, e As EventArgs) Handles 様N86.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N3更新2(gikbn1)
            kou.Close()
            If gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                Response.Redirect("N03画面02.aspx")
            Else
                Response.Redirect("N03画面01.aspx")
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This is the same No.3 path with parameter set 4. As with the other No.3 buttons, the screen
    ''' depends on gﾈﾝｹﾞﾂ and not on the parameter set.
    ''' </summary>
    Protected Sub 様N87_Click(sender As Object, e As EventArgs) Handles 様N87.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(4)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N3更新2(gikbn1)
            kou.Close()
            If gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                Response.Redirect("N03画面02.aspx")
            Else
                Response.Redirect("N03画面01.aspx")
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This handles table No.4 with parameter set 1. Like No.1, it makes two preparation passes
    ''' (N04_01 with gdiv, then N04_05 with the literal 5), and it updates with N4更新3.
    ''' </summary>
    Protected Sub 様N88_Click(sender As Object, e As EventArgs) Handles 様N88.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(1)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N04_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N4更新3(gikbn1)
            kou.Close()
            Response.Redirect("N04画面01.aspx")
        End If

        ' This is the No.4 print block. It uses selection number 26 and the title "Ｎ表No.4印刷".
        If 処理3.Checked = True Then        '処理3の時
            ''オンライン印刷処理
            Call PriSelSet(26)
            Call Window_Open("TPRINT.aspx?P=T1", "Ｎ表No.4印刷")
            '抽出テーブル-> テーブル
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｎ表No.4" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()
        End If

        If 処理4.Checked = True Then        '処理4の時
            'CSV出力処理
            If CSV_DATECHK() Then         '抽出日付のExcel/CSVﾁｪｯｸ
                ' The codes for No.4 are N14, N54, N24, N34 and N44. For example, 被保1 gives "N14"
                ' and "下表N4(全体).csv".
                Select Case True
                    Case 被保1.Checked      '全体
                        Call CSVFILE_NAME_SET(Mn.複保F, "N14", "Ｎ表No.4(全体)", "下表N4" & "(全体).csv")
                    Case 被保2.Checked      '前高齢
                        Call CSVFILE_NAME_SET(Mn.複保F, "N54", "Ｎ表No.4(前高齢)", "下表N4" & "(前期).csv")
                    Case 被保3.Checked      '７０一般
                        Call CSVFILE_NAME_SET(Mn.複保F, "N24", "Ｎ表No.4(70一般)", "下表N4" & "(70一).csv")
                    Case 被保4.Checked      '７０現役
                        Call CSVFILE_NAME_SET(Mn.複保F, "N34", "Ｎ表No.4(70現役)", "下表N4" & "(70現).csv")
                    Case 被保5.Checked      '未就学
                        Call CSVFILE_NAME_SET(Mn.複保F, "N44", "Ｎ表No.4(未就学)", "下表N4" & "(未就).csv")
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' This is the No.4 preparation and update path with parameter set 2, and it redirects to
    ''' N04画面01.aspx.
    ''' </summary>
    Protected Sub 様N89A_Click(sender As Object, e As EventArgs) Handles 様N89A.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(2)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N04_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N4更新3(gikbn1)
            kou.Close()
            Response.Redirect("N04画面01.aspx")
        End If
    End Sub
    ''' <summary>
    ''' This is the No.4 path with parameter set 3. Unlike the No.1 M-suffixed buttons, it redirects
    ''' to the same screen as the other No.4 buttons.
    ''' </summary>
    Protected Sub 様N89N_Click(sender As Object, e As EventArgs) Handles 様N89N.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3)
        If 処理1.Checked = True Then        '処理１の時
            '前処理
            mae.Open()
            mae.TAN前_下("N04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, _
                                1, 887)
            mae.TAN前_下("N04_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, _
                     1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.N4更新3(gikbn1)
            kou.Close()
            Response.Redirect("N04画面01.aspx")
        End If
    End Sub


    '=====================================
    ''ヘルプ処理 2023.11.09
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        ' This opens the help PDF by a relative path under the PDF folder. Unlike the table
        ' buttons, it calls neither Prs_処理Ctrl nor Prs_ParamSet, so it reads no shared state.
        Call Window_Open("PDF/HELP_TOKYO1.pdf", "ヘルプ")
    End Sub

End Class
End Namespace
