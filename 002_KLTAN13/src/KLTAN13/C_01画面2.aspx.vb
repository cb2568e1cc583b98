' Loads one CC_01 row selected by the session's prefecture number, insurer number, month, 区分 and
' DIV, and shows it on a form whose header total boxes are read-only. Page_Load copies the session
' parameter structure into page fields and builds gchkkey from them. On the first request it also
' sets up labels, hidden controls and select-on-focus behaviour before calling Data_Set and then
' ReadOnlySet. Sql_Select_Set reads those same page fields, so they must be assigned before either
' Data_Set overload runs. Data_Update stamps gupdchk(0) with the current time and runs the update
' SQL; only when a row changes does it copy the stamp to gupdchk(1) and store the array back in
' Session("UpdChk").
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with a single argument ends the current response, so the copying below
        ' is reached only on the branch where Session("Param") was found and pm was loaded.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Each parameter is copied into a page field because Sql_Select_Set, the title logic and
        ' the error logging read these fields rather than pm.
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' The key joins fixed-width pieces: a four-digit year from gﾈﾝﾄﾞ, six digits of year and
        ' month from gﾈﾝｹﾞﾂ, then the prefecture number padded to two digits, the insurer number
        ' padded to three and gdiv padded to two. For example, prefecture 7, insurer 45 and DIV 3
        ' contribute "07", "045" and "03", giving 17 characters when each number fits its width.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        ' The array is replaced only when the session holds one; Data_Update writes to gupdchk(0)
        ' and gupdchk(1), so it needs an array of at least two elements to be in place before an
        ' update.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        '起動時処理
        If IsPostBack = False Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            '非表示項目
            計算.Visible = False
            区分.Visible = False
            ' A control with Visible = False is not rendered to the browser, but its Text can
            ' still be set and read on the server. 診療月 is hidden this way, yet its text is still
            ' built below and copied into the 年月 label.
            DIV.ReadOnly = True
            DIV.Visible = False
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.ReadOnly = True
            診療月.Visible = False
            ' NENTUKI is both hidden and given an onfocus handler below; the handler has no effect
            ' while the control is not rendered.
            NENTUKI.Visible = False

            '総点数(ヘッダー)の入力項目は使用不可
            CC_014.ReadOnly = True
            ' Because these boxes are read-only, the focus loop at the end of Page_Load passes
            ' over them; that loop picks only TextBoxes with ReadOnly = False.
            CC_101.ReadOnly = True
            CC_102.ReadOnly = True
            CC_103.ReadOnly = True
            CC_109.ReadOnly = True
            CC_108.ReadOnly = True
            CC_104.ReadOnly = True
            CC_105.ReadOnly = True
            CC_106.ReadOnly = True

            '入力項目にfocus設定
            表題区分.Attributes.Add("onfocus", "this.select();")
            ' this.select() highlights the whole value when a box gets focus, so typing replaces
            ' it. These attributes are added only on the first request and are carried through
            ' postbacks in view state.
            DIV.Attributes.Add("onfocus", "this.select();")
            診療月.Attributes.Add("onfocus", "this.select();")
            NENTUKI.Attributes.Add("onfocus", "this.select();")
            ' The CC_0xx boxes are registered in the same order, row by row. Each row goes 1, 2,
            ' 3, 9, 8, 4, 5, 6 in the last digit, with the 0-ending box starting the next row, so
            ' this listing follows that layout rather than numeric order.
            CC_011.Attributes.Add("onfocus", "this.select();")
            CC_012.Attributes.Add("onfocus", "this.select();")
            CC_013.Attributes.Add("onfocus", "this.select();")
            CC_019.Attributes.Add("onfocus", "this.select();")
            CC_018.Attributes.Add("onfocus", "this.select();")
            CC_014.Attributes.Add("onfocus", "this.select();")
            CC_015.Attributes.Add("onfocus", "this.select();")
            CC_016.Attributes.Add("onfocus", "this.select();")
            CC_020.Attributes.Add("onfocus", "this.select();")
            CC_021.Attributes.Add("onfocus", "this.select();")
            CC_022.Attributes.Add("onfocus", "this.select();")
            CC_023.Attributes.Add("onfocus", "this.select();")
            CC_029.Attributes.Add("onfocus", "this.select();")
            CC_028.Attributes.Add("onfocus", "this.select();")
            CC_024.Attributes.Add("onfocus", "this.select();")
            CC_025.Attributes.Add("onfocus", "this.select();")
            CC_026.Attributes.Add("onfocus", "this.select();")
            CC_030.Attributes.Add("onfocus", "this.select();")
            CC_031.Attributes.Add("onfocus", "this.select();")
            CC_032.Attributes.Add("onfocus", "this.select();")
            CC_033.Attributes.Add("onfocus", "this.select();")
            CC_039.Attributes.Add("onfocus", "this.select();")
            CC_038.Attributes.Add("onfocus", "this.select();")
            CC_034.Attributes.Add("onfocus", "this.select();")
            CC_035.Attributes.Add("onfocus", "this.select();")
            CC_036.Attributes.Add("onfocus", "this.select();")
            CC_040.Attributes.Add("onfocus", "this.select();")
            CC_041.Attributes.Add("onfocus", "this.select();")
            CC_042.Attributes.Add("onfocus", "this.select();")
            CC_043.Attributes.Add("onfocus", "this.select();")
            CC_049.Attributes.Add("onfocus", "this.select();")
            CC_048.Attributes.Add("onfocus", "this.select();")
            CC_044.Attributes.Add("onfocus", "this.select();")
            CC_045.Attributes.Add("onfocus", "this.select();")
            CC_046.Attributes.Add("onfocus", "this.select();")
            CC_050.Attributes.Add("onfocus", "this.select();")
            CC_051.Attributes.Add("onfocus", "this.select();")
            CC_052.Attributes.Add("onfocus", "this.select();")
            CC_053.Attributes.Add("onfocus", "this.select();")
            CC_059.Attributes.Add("onfocus", "this.select();")
            CC_058.Attributes.Add("onfocus", "this.select();")
            CC_054.Attributes.Add("onfocus", "this.select();")
            CC_055.Attributes.Add("onfocus", "this.select();")
            CC_056.Attributes.Add("onfocus", "this.select();")
            CC_060.Attributes.Add("onfocus", "this.select();")
            CC_061.Attributes.Add("onfocus", "this.select();")
            CC_062.Attributes.Add("onfocus", "this.select();")
            CC_063.Attributes.Add("onfocus", "this.select();")
            CC_069.Attributes.Add("onfocus", "this.select();")
            CC_068.Attributes.Add("onfocus", "this.select();")
            CC_064.Attributes.Add("onfocus", "this.select();")
            CC_065.Attributes.Add("onfocus", "this.select();")
            CC_066.Attributes.Add("onfocus", "this.select();")
            CC_070.Attributes.Add("onfocus", "this.select();")
            CC_071.Attributes.Add("onfocus", "this.select();")
            CC_072.Attributes.Add("onfocus", "this.select();")
            CC_073.Attributes.Add("onfocus", "this.select();")
            CC_079.Attributes.Add("onfocus", "this.select();")
            CC_078.Attributes.Add("onfocus", "this.select();")
            CC_074.Attributes.Add("onfocus", "this.select();")
            CC_075.Attributes.Add("onfocus", "this.select();")
            CC_076.Attributes.Add("onfocus", "this.select();")
            CC_080.Attributes.Add("onfocus", "this.select();")
            CC_081.Attributes.Add("onfocus", "this.select();")
            CC_082.Attributes.Add("onfocus", "this.select();")
            CC_083.Attributes.Add("onfocus", "this.select();")
            CC_089.Attributes.Add("onfocus", "this.select();")
            CC_088.Attributes.Add("onfocus", "this.select();")
            CC_084.Attributes.Add("onfocus", "this.select();")
            CC_085.Attributes.Add("onfocus", "this.select();")
            CC_086.Attributes.Add("onfocus", "this.select();")
            CC_090.Attributes.Add("onfocus", "this.select();")
            CC_091.Attributes.Add("onfocus", "this.select();")
            CC_092.Attributes.Add("onfocus", "this.select();")
            CC_093.Attributes.Add("onfocus", "this.select();")
            CC_099.Attributes.Add("onfocus", "this.select();")
            CC_098.Attributes.Add("onfocus", "this.select();")
            CC_094.Attributes.Add("onfocus", "this.select();")
            CC_095.Attributes.Add("onfocus", "this.select();")
            CC_096.Attributes.Add("onfocus", "this.select();")
            ' The read-only header totals also get the handler, so clicking one selects its text
            ' even though it cannot be edited.
            CC_101.Attributes.Add("onfocus", "this.select();")
            CC_102.Attributes.Add("onfocus", "this.select();")
            CC_103.Attributes.Add("onfocus", "this.select();")
            CC_109.Attributes.Add("onfocus", "this.select();")
            CC_108.Attributes.Add("onfocus", "this.select();")
            CC_104.Attributes.Add("onfocus", "this.select();")
            CC_105.Attributes.Add("onfocus", "this.select();")
            CC_106.Attributes.Add("onfocus", "this.select();")

            '表題設定
            If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Then
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") + "診療分"
            Else
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") + "診療分"
            End If

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & "　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"
            表題区分.Text = If(gdiv < 5, "Ｃ表・診療報酬等・調整表（１）", "Ｃ表・診療報酬等・調整表（２）")
            明細表題区分.Text = If(gdiv = 1, "１．医科・入院", If(gdiv = 2, "２．医科・入院外", If(gdiv = 3, "３．歯科・入院", If(gdiv = 4, "４．歯科・入院外", If(gdiv = 5, "５．調剤", If(gdiv = 6, "６．訪問看護", If(gdiv = 7, "７．医科・食事療養費", "８．歯科・食事療養費")))))))
            区分.Text = ""
            区分名.Text = cm.区分名表示1(gikbn1)

            ' 都道府県と保険者名を表示する 
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' TCD.Text is formatted as two digits just above, and it is inserted into the
            ' condition unquoted.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' For prefecture 7 and insurer 45, the condition reads TCD = 07 And HCD = 045, because
            ' both codes were padded before being written into the labels.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            ' This overload opens and closes its own connection, unlike Data_Set(db), which works
            ' on a connection the caller already holds open. Data_Set runs before ReadOnlySet, so
            ' ReadOnlySet runs after Gamen_Set has filled whatever the row provided.
            Call Data_Set()
            Call ReadOnlySet()

            'Enter キーカーソル移動
            Dim c As Object
            ' The controls are late-bound as Object, so Visible, ReadOnly and Focus are resolved
            ' at run time.
            Dim c2 As Object
            ' The search goes only two levels deep: the page's direct children, then each child's
            ' own controls. Text boxes nested more deeply are not examined.
            For Each c In Me.Page.Controls
                For Each c2 In c.Controls
                    ' The exact type-name comparison matches plain TextBox controls only; a class
                    ' derived from TextBox would not match.
                    If c2.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If c2.Visible = True And c2.ReadOnly = False Then
                            Call c2.Focus()
                            ' Exit For leaves only the inner loop. Each top-level container
                            ' therefore calls Focus on its first eligible box, and the outer loop
                            ' goes on to the next container.
                            Exit For
                        End If
                    End If
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Reads one record with a connection it manages itself, passes the record to Gamen_Set, and
    ''' reports failures in a message box instead of throwing.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim db As New OdbcDbIf

        ' The result stays False unless the whole Try block completes. A query that returns no
        ' rows still counts as success and leaves the form fields untouched.
        Data_Set = False
        Sql = Sql_Select_Set() '１レコード読み
        Try
            db.Connect("kokuho")
            dr = db.ExecuteSql2(Sql, -1)
            ' Only the first row is passed to Gamen_Set; any further rows matching the WHERE
            ' clause are ignored.
            If dr.HasRows = True Then
                dr.Read()
                Call Gamen_Set(dr)
            End If
            Data_Set = True
        Catch ex As Exception
            ' The error is shown through JMsgBox rather than rethrown, so the caller sees only the
            ' False result.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            ' On both success and failure, the connection is released first and the reader is
            ' disposed after it.
            db.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Unlike the parameterless overload, this one neither connects nor disconnects. It disposes
    ''' its own reader, logs any error and then rethrows it, leaving the connection and error
    ''' handling to the caller.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        Dim dr As OdbcDataReader = Nothing 'データリーダークラス
        Dim Sql As String = ""             'SQLステートメント
        Dim MethodName As String = ""      'メソッド名

        Data_Set = False

        ' The method name comes from reflection, so the log entry reads "Data_Set" without a
        ' hard-coded string.
        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name
        Sql = Sql_Select_Set() '１レコード読み
        Try
            dr = db.ExecuteSql2(Sql, -1)
            If dr.HasRows = True Then
                dr.Read()
                Call Gamen_Set(dr)
            End If
            dr.Dispose()
            Data_Set = True
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Dispose()
            'エラーはLOGに出力
            Dim str As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim str2 As String = Request.Browser.Browser + Request.Browser.Version
            ' The log line combines the client address, the browser name and version, the user id,
            ' the page name, the method name, and the exception's source and message, using the
            ' shared format string.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, str, str2, guserid, "C_01画面2", MethodName, ex.Source, ex.Message))
            ' Rethrowing after logging lets the caller that owns db see the failure, since this
            ' overload returns False only if it never reaches the end of the Try block.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the update for the current record on the caller's open connection and treats an update
    ''' that touches no rows as a conflict with another user.
    ''' </summary>
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim Sql As String = ""             'SQLステートメント
        Dim MethodName As String = ""      'メソッド名

        Data_Update = False
        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

        '更新用チェックキー(更新時の排他チェックに使用)
        Dim timeabs As DateTime = DateTime.Now
        ' The stamp is the date and time to the second, written with the current culture's date
        ' and time separators, followed by the millisecond count without padding. A millisecond
        ' value of 7 adds "7", while 456 adds "456".
        gupdchk(0) = timeabs.ToString("yyyy/MM/dd HH:mm:ss") & timeabs.Millisecond
        ' The date-and-time part is 19 characters and the milliseconds add at least one more, so
        ' the cut to 20 always succeeds and keeps only the first millisecond digit: 456 becomes
        ' "4".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            Sql = Sql_Update_Set_01() '１レコード更新
            ' A count of zero changed rows is raised as an exception whose message says another
            ' user has already processed the data and asks the user to return to the menu; the
            ' catch below logs it and rethrows it.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            '更新用チェックキーを前更新用チェックキーに入れて終了
            gupdchk(1) = gupdchk(0)
            ' The session is updated only after the update succeeded, and Page_Load reloads this
            ' array on the next request.
            Session("UpdChk") = gupdchk
            Data_Update = True
        Catch ex As Exception
            'エラーはLOGに出力
            Dim str As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim str2 As String = Request.Browser.Browser + Request.Browser.Version
            ' The log entry uses the same format and fields as in Data_Set(db), with MethodName
            ' resolving to "Data_Update".
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, str, str2, guserid, "C_01画面2", MethodName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the SELECT for CC_01. Every column comes back under a tb1_ alias, so code reading the
    ''' resulting reader has to use those aliased names.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        '-------------------------------------------------------------------------------
        '   項目の取得  SELECT文 
        '-------------------------------------------------------------------------------
        Dim Sql As String = ""
        Sql = "select "
        Sql += " tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.DIV as tb1_DIV"
        Sql += ",tb1.CC_020 as tb1_CC_020"
        Sql += ",tb1.CC_030 as tb1_CC_030"
        Sql += ",tb1.CC_040 as tb1_CC_040"
        Sql += ",tb1.CC_050 as tb1_CC_050"
        Sql += ",tb1.CC_060 as tb1_CC_060"
        Sql += ",tb1.CC_070 as tb1_CC_070"
        Sql += ",tb1.CC_080 as tb1_CC_080"
        Sql += ",tb1.CC_090 as tb1_CC_090"
        Sql += ",tb1.区分 as tb1_区分"
        Sql += ",tb1.CC_081 as tb1_CC_081"
        Sql += ",tb1.CC_071 as tb1_CC_071"
        Sql += ",tb1.CC_061 as tb1_CC_061"
        Sql += ",tb1.CC_051 as tb1_CC_051"
        Sql += ",tb1.CC_011 as tb1_CC_011"
        Sql += ",tb1.CC_021 as tb1_CC_021"
        Sql += ",tb1.CC_031 as tb1_CC_031"
        Sql += ",tb1.CC_041 as tb1_CC_041"
        Sql += ",tb1.CC_092 as tb1_CC_092"
        Sql += ",tb1.CC_082 as tb1_CC_082"
        Sql += ",tb1.CC_072 as tb1_CC_072"
        Sql += ",tb1.CC_062 as tb1_CC_062"
        Sql += ",tb1.CC_052 as tb1_CC_052"
        Sql += ",tb1.CC_042 as tb1_CC_042"
        Sql += ",tb1.CC_032 as tb1_CC_032"
        Sql += ",tb1.CC_022 as tb1_CC_022"
        Sql += ",tb1.CC_012 as tb1_CC_012"
        Sql += ",tb1.CC_013 as tb1_CC_013"
        Sql += ",tb1.CC_023 as tb1_CC_023"
        Sql += ",tb1.CC_033 as tb1_CC_033"
        Sql += ",tb1.CC_043 as tb1_CC_043"
        Sql += ",tb1.CC_053 as tb1_CC_053"
        Sql += ",tb1.CC_063 as tb1_CC_063"
        Sql += ",tb1.CC_073 as tb1_CC_073"
        Sql += ",tb1.CC_083 as tb1_CC_083"
        Sql += ",tb1.CC_093 as tb1_CC_093"
        Sql += ",tb1.CC_094 as tb1_CC_094"
        Sql += ",tb1.CC_084 as tb1_CC_084"
        Sql += ",tb1.CC_074 as tb1_CC_074"
        Sql += ",tb1.CC_064 as tb1_CC_064"
        Sql += ",tb1.CC_054 as tb1_CC_054"
        Sql += ",tb1.CC_044 as tb1_CC_044"
        Sql += ",tb1.CC_034 as tb1_CC_034"
        Sql += ",tb1.CC_024 as tb1_CC_024"
        Sql += ",tb1.CC_018 as tb1_CC_018"
        Sql += ",tb1.CC_028 as tb1_CC_028"
        Sql += ",tb1.CC_038 as tb1_CC_038"
        Sql += ",tb1.CC_048 as tb1_CC_048"
        Sql += ",tb1.CC_058 as tb1_CC_058"
        Sql += ",tb1.CC_068 as tb1_CC_068"
        Sql += ",tb1.CC_078 as tb1_CC_078"
        Sql += ",tb1.CC_088 as tb1_CC_088"
        Sql += ",tb1.CC_098 as tb1_CC_098"
        Sql += ",tb1.CC_016 as tb1_CC_016"
        Sql += ",tb1.CC_026 as tb1_CC_026"
        Sql += ",tb1.CC_036 as tb1_CC_036"
        Sql += ",tb1.CC_046 as tb1_CC_046"
        Sql += ",tb1.CC_056 as tb1_CC_056"
        Sql += ",tb1.CC_066 as tb1_CC_066"
        Sql += ",tb1.CC_076 as tb1_CC_076"
        Sql += ",tb1.CC_086 as tb1_CC_086"
        Sql += ",tb1.CC_096 as tb1_CC_096"
        Sql += ",tb1.CC_091 as tb1_CC_091"
        Sql += ",tb1.CC_019 as tb1_CC_019"
        Sql += ",tb1.CC_029 as tb1_CC_029"
        Sql += ",tb1.CC_039 as tb1_CC_039"
        Sql += ",tb1.CC_049 as tb1_CC_049"
        Sql += ",tb1.CC_059 as tb1_CC_059"
        Sql += ",tb1.CC_069 as tb1_CC_069"
        Sql += ",tb1.CC_079 as tb1_CC_079"
        Sql += ",tb1.CC_089 as tb1_CC_089"
        Sql += ",tb1.CC_099 as tb1_CC_099"
        Sql += ",tb1.CC_095 as tb1_CC_095"
        Sql += ",tb1.CC_085 as tb1_CC_085"
        Sql += ",tb1.CC_075 as tb1_CC_075"
        Sql += ",tb1.CC_065 as tb1_CC_065"
        Sql += ",tb1.CC_055 as tb1_CC_055"
        Sql += ",tb1.CC_045 as tb1_CC_045"
        Sql += ",tb1.CC_035 as tb1_CC_035"
        Sql += ",tb1.CC_025 as tb1_CC_025"
        Sql += ",tb1.CC_015 as tb1_CC_015"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.CC_014 as tb1_CC_014"
        Sql += ",tb1.CC_101 as tb1_CC_101"
        Sql += ",tb1.CC_102 as tb1_CC_102"
        Sql += ",tb1.CC_103 as tb1_CC_103"
        Sql += ",tb1.CC_109 as tb1_CC_109"
        Sql += ",tb1.CC_108 as tb1_CC_108"
        Sql += ",tb1.CC_104 as tb1_CC_104"
        Sql += ",tb1.CC_105 as tb1_CC_105"
        Sql += ",tb1.CC_106 as tb1_CC_106"
        ' UPDCHK is fetched along with the data columns.
        Sql += ",tb1.UPDCHK as tb1_UPDCHK"
        Sql += " from CC_01 as tb1"
        ' The numbers go in unquoted and without padding; prefecture 7 and insurer 45 give tb1.TCD
        ' = 7 and tb1.HCD = 45, unlike the padded TCD.Text and HCD.Text used for the labels.
        ' gﾈﾝｹﾞﾂ is placed inside quotes in its default string form, so TUKI is compared as text
        ' in that format.
        Sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & " and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & " and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The statement ends with a semicolon, and the finished text is returned through the
        ' function name.
        Sql += ";"
        Sql_Select_Set = Sql
    End Function

End Class
End Namespace
