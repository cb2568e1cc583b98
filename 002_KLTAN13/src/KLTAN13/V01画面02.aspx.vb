' Loads one record for the session's prefecture, insurer, month, category and DIV, and shows it in
' a grid of text boxes whose visibility depends on the category and DIV. It also writes edits back
' with a concurrency check. Page_Load copies the session parameter object into page fields,
' rebuilds gchkkey and restores the gupdchk array from Session("UpdChk"). On the first request it
' sets up the controls, fills the header labels, then calls Data_Set. Data_Set builds the query
' with Sql_Select_Set and passes the first row to Gamen_Set. Data_Update stamps gupdchk(0), runs
' two update statements and saves the new stamps back to the session.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System
Imports System.Linq

Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Without Session("Param") the user is sent to the login page in timeout mode.
    ''' Response.Redirect(url) ends the response by default, so the field copies below never run on
    ''' a null pm.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' pm is the parameter object stored in the session by the calling screen; every screen
            ' key below comes from it.
            pm = Session("Param")
        End If

        ' Copies into page fields so Sql_Select_Set, the update path and the error log lines can
        ' read them without going back to the session.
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

        ' gchkkey joins the four-digit fiscal year, the six-digit year-month, and zero-padded
        ' prefecture, insurer and DIV numbers. For example, prefecture 1, insurer 5 and DIV 3 add
        ' "01", "005" and "03" after the ten date digits, giving 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' gupdchk is replaced only when the session holds one, so on a first visit it keeps its
        ' field initial value. Data_Update writes it back after each successful update.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Control setup runs once; on postbacks the visibility, attributes and texts set here are
        ' kept through view state.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' DIV is shown only through the header label, so its text box is locked and hidden.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            ' These boxes are display-only. ASP.NET does not process posted text for a ReadOnly
            ' TextBox, so their values cannot be changed from the browser.
            VN1_127.ReadOnly = True
            VN1_121.ReadOnly = True
            VN1_122.ReadOnly = True
            VN1_123.ReadOnly = True
            VN1_124.ReadOnly = True
            VN1_125.ReadOnly = True
            VN1_126.ReadOnly = True
            VN1_128.ReadOnly = True
            VN1_133.ReadOnly = True
            VN1_143.ReadOnly = True
            VN1_153.ReadOnly = True
            VN1_163.ReadOnly = True
            VN1_173.ReadOnly = True
            VN1_183.ReadOnly = True
            VN1_193.ReadOnly = True
            VN1_203.ReadOnly = True
            VN1_213.ReadOnly = True
            VN1_221.ReadOnly = True
            VN1_222.ReadOnly = True
            VN1_223.ReadOnly = True
            VN1_224.ReadOnly = True
            VN1_225.ReadOnly = True
            VN1_226.ReadOnly = True
            VN1_227.ReadOnly = True
            VN1_228.ReadOnly = True
            VN2_501.ReadOnly = True
            VN2_502.ReadOnly = True
            VN2_503.ReadOnly = True
            VN2_504.ReadOnly = True
            VN2_505.ReadOnly = True
            VN2_506.ReadOnly = True
            VN2_507.ReadOnly = True
            VN2_508.ReadOnly = True

            ' A nonzero gikbn1 hides the fourth column of every row (the ids ending in 4) and
            ' VN2_504. The DIV blocks below may show some of them again.
            If gikbn1 <> 0 Then
                VN1_104.Visible = False
                VN1_124.Visible = False
                VN1_134.Visible = False
                VN1_144.Visible = False
                VN1_154.Visible = False
                VN1_164.Visible = False
                VN1_174.Visible = False
                VN1_184.Visible = False
                VN1_194.Visible = False
                VN1_204.Visible = False
                VN1_214.Visible = False
                VN1_224.Visible = False
                VN2_504.Visible = False
            End If
            ' For any DIV other than 3 or 4, the VN1_200 to VN1_218 rows are hidden here. The
            ' block that follows runs last, so its settings decide the final state.
            If gdiv <> 3 And gdiv <> 4 Then
                VN1_200.Visible = False
                VN1_201.Visible = False
                VN1_202.Visible = False
                VN1_203.Visible = False
                VN1_204.Visible = False
                VN1_205.Visible = False
                VN1_206.Visible = False
                VN1_207.Visible = False
                VN1_208.Visible = False
                VN1_210.Visible = False
                VN1_211.Visible = False
                VN1_212.Visible = False
                VN1_213.Visible = False
                VN1_214.Visible = False
                VN1_215.Visible = False
                VN1_216.Visible = False
                VN1_217.Visible = False
                VN1_218.Visible = False
            End If
            ' DIV 1 or 2 shows the VN2_50x boxes and hides the VN1_2xx rows; any other DIV does
            ' the reverse. For example, with gdiv = 1 and gikbn1 = 1, VN2_504 stays hidden from
            ' the earlier block because the reshow needs gikbn1 = 0.
            If gdiv = 1 Or gdiv = 2 Then
                VN2_501.Visible = True
                VN2_502.Visible = True
                VN2_503.Visible = True
                ' VN2_504 comes back only when gikbn1 is 0, matching the column hidden above for
                ' nonzero categories.
                If gikbn1 = 0 Then
                    VN2_504.Visible = True
                End If
                VN2_505.Visible = True
                VN2_506.Visible = True
                VN2_507.Visible = True
                VN2_508.Visible = True

                VN1_200.Visible = False
                VN1_201.Visible = False
                VN1_202.Visible = False
                VN1_203.Visible = False
                VN1_204.Visible = False
                VN1_205.Visible = False
                VN1_206.Visible = False
                VN1_207.Visible = False
                VN1_208.Visible = False
                VN1_210.Visible = False
                VN1_211.Visible = False
                VN1_212.Visible = False
                VN1_213.Visible = False
                VN1_214.Visible = False
                VN1_215.Visible = False
                VN1_216.Visible = False
                VN1_217.Visible = False
                VN1_218.Visible = False
            Else
                VN2_501.Visible = False
                VN2_502.Visible = False
                VN2_503.Visible = False
                VN2_504.Visible = False
                VN2_505.Visible = False
                VN2_506.Visible = False
                VN2_507.Visible = False
                VN2_508.Visible = False

                VN1_200.Visible = True
                VN1_201.Visible = True
                VN1_202.Visible = True
                VN1_203.Visible = True
                ' In the else branch, VN1_204 and VN1_214 reappear only for gikbn1 = 1. For other
                ' nonzero values they stay hidden from the first block.
                If gikbn1 = 1 Then
                    VN1_204.Visible = True
                End If
                VN1_205.Visible = True
                VN1_206.Visible = True
                VN1_207.Visible = True
                VN1_208.Visible = True
                VN1_210.Visible = True
                VN1_211.Visible = True
                VN1_212.Visible = True
                VN1_213.Visible = True
                If gikbn1 = 1 Then
                    VN1_214.Visible = True
                End If
                VN1_215.Visible = True
                VN1_216.Visible = True
                VN1_217.Visible = True
                VN1_218.Visible = True
            End If
            ' Selecting the whole content on focus lets a typed number replace the old one instead
            ' of being appended to it.
            DIV.Attributes.Add("onfocus", "this.select();")
            VN1_101.Attributes.Add("onfocus", "this.select();")
            VN1_102.Attributes.Add("onfocus", "this.select();")
            VN1_104.Attributes.Add("onfocus", "this.select();")
            VN1_105.Attributes.Add("onfocus", "this.select();")
            VN1_106.Attributes.Add("onfocus", "this.select();")
            VN1_107.Attributes.Add("onfocus", "this.select();")
            VN1_108.Attributes.Add("onfocus", "this.select();")
            VN1_111.Attributes.Add("onfocus", "this.select();")
            VN1_115.Attributes.Add("onfocus", "this.select();")
            VN1_116.Attributes.Add("onfocus", "this.select();")
            VN1_118.Attributes.Add("onfocus", "this.select();")
            VN1_127.Attributes.Add("onfocus", "this.select();")
            VN1_121.Attributes.Add("onfocus", "this.select();")
            VN1_122.Attributes.Add("onfocus", "this.select();")
            VN1_123.Attributes.Add("onfocus", "this.select();")
            VN1_124.Attributes.Add("onfocus", "this.select();")
            VN1_125.Attributes.Add("onfocus", "this.select();")
            VN1_126.Attributes.Add("onfocus", "this.select();")
            VN1_128.Attributes.Add("onfocus", "this.select();")
            VN1_130.Attributes.Add("onfocus", "this.select();")
            VN1_131.Attributes.Add("onfocus", "this.select();")
            VN1_132.Attributes.Add("onfocus", "this.select();")
            VN1_133.Attributes.Add("onfocus", "this.select();")
            VN1_134.Attributes.Add("onfocus", "this.select();")
            VN1_135.Attributes.Add("onfocus", "this.select();")
            VN1_136.Attributes.Add("onfocus", "this.select();")
            VN1_137.Attributes.Add("onfocus", "this.select();")
            VN1_138.Attributes.Add("onfocus", "this.select();")
            VN1_140.Attributes.Add("onfocus", "this.select();")
            VN1_141.Attributes.Add("onfocus", "this.select();")
            VN1_142.Attributes.Add("onfocus", "this.select();")
            VN1_143.Attributes.Add("onfocus", "this.select();")
            VN1_144.Attributes.Add("onfocus", "this.select();")
            VN1_145.Attributes.Add("onfocus", "this.select();")
            VN1_146.Attributes.Add("onfocus", "this.select();")
            VN1_147.Attributes.Add("onfocus", "this.select();")
            VN1_148.Attributes.Add("onfocus", "this.select();")
            VN1_150.Attributes.Add("onfocus", "this.select();")
            VN1_151.Attributes.Add("onfocus", "this.select();")
            VN1_152.Attributes.Add("onfocus", "this.select();")
            VN1_153.Attributes.Add("onfocus", "this.select();")
            VN1_154.Attributes.Add("onfocus", "this.select();")
            VN1_155.Attributes.Add("onfocus", "this.select();")
            VN1_156.Attributes.Add("onfocus", "this.select();")
            VN1_157.Attributes.Add("onfocus", "this.select();")
            VN1_158.Attributes.Add("onfocus", "this.select();")
            VN1_160.Attributes.Add("onfocus", "this.select();")
            VN1_161.Attributes.Add("onfocus", "this.select();")
            VN1_162.Attributes.Add("onfocus", "this.select();")
            VN1_163.Attributes.Add("onfocus", "this.select();")
            VN1_164.Attributes.Add("onfocus", "this.select();")
            VN1_165.Attributes.Add("onfocus", "this.select();")
            VN1_166.Attributes.Add("onfocus", "this.select();")
            VN1_167.Attributes.Add("onfocus", "this.select();")
            VN1_168.Attributes.Add("onfocus", "this.select();")
            VN1_170.Attributes.Add("onfocus", "this.select();")
            VN1_171.Attributes.Add("onfocus", "this.select();")
            VN1_172.Attributes.Add("onfocus", "this.select();")
            VN1_173.Attributes.Add("onfocus", "this.select();")
            VN1_174.Attributes.Add("onfocus", "this.select();")
            VN1_175.Attributes.Add("onfocus", "this.select();")
            VN1_176.Attributes.Add("onfocus", "this.select();")
            VN1_177.Attributes.Add("onfocus", "this.select();")
            VN1_178.Attributes.Add("onfocus", "this.select();")
            VN1_180.Attributes.Add("onfocus", "this.select();")
            VN1_181.Attributes.Add("onfocus", "this.select();")
            VN1_182.Attributes.Add("onfocus", "this.select();")
            VN1_183.Attributes.Add("onfocus", "this.select();")
            VN1_184.Attributes.Add("onfocus", "this.select();")
            VN1_185.Attributes.Add("onfocus", "this.select();")
            VN1_186.Attributes.Add("onfocus", "this.select();")
            VN1_187.Attributes.Add("onfocus", "this.select();")
            VN1_188.Attributes.Add("onfocus", "this.select();")
            VN1_190.Attributes.Add("onfocus", "this.select();")
            VN1_191.Attributes.Add("onfocus", "this.select();")
            VN1_192.Attributes.Add("onfocus", "this.select();")
            VN1_193.Attributes.Add("onfocus", "this.select();")
            VN1_194.Attributes.Add("onfocus", "this.select();")
            VN1_195.Attributes.Add("onfocus", "this.select();")
            VN1_196.Attributes.Add("onfocus", "this.select();")
            VN1_197.Attributes.Add("onfocus", "this.select();")
            VN1_198.Attributes.Add("onfocus", "this.select();")
            VN1_200.Attributes.Add("onfocus", "this.select();")
            VN1_201.Attributes.Add("onfocus", "this.select();")
            VN1_202.Attributes.Add("onfocus", "this.select();")
            VN1_203.Attributes.Add("onfocus", "this.select();")
            VN1_204.Attributes.Add("onfocus", "this.select();")
            VN1_205.Attributes.Add("onfocus", "this.select();")
            VN1_206.Attributes.Add("onfocus", "this.select();")
            VN1_207.Attributes.Add("onfocus", "this.select();")
            VN1_208.Attributes.Add("onfocus", "this.select();")
            VN1_210.Attributes.Add("onfocus", "this.select();")
            VN1_211.Attributes.Add("onfocus", "this.select();")
            VN1_212.Attributes.Add("onfocus", "this.select();")
            VN1_213.Attributes.Add("onfocus", "this.select();")
            VN1_214.Attributes.Add("onfocus", "this.select();")
            VN1_215.Attributes.Add("onfocus", "this.select();")
            VN1_216.Attributes.Add("onfocus", "this.select();")
            VN1_217.Attributes.Add("onfocus", "this.select();")
            VN1_218.Attributes.Add("onfocus", "this.select();")
            VN1_221.Attributes.Add("onfocus", "this.select();")
            VN1_222.Attributes.Add("onfocus", "this.select();")
            VN1_223.Attributes.Add("onfocus", "this.select();")
            VN1_224.Attributes.Add("onfocus", "this.select();")
            VN1_225.Attributes.Add("onfocus", "this.select();")
            VN1_226.Attributes.Add("onfocus", "this.select();")
            VN1_227.Attributes.Add("onfocus", "this.select();")
            VN1_228.Attributes.Add("onfocus", "this.select();")
            VN2_501.Attributes.Add("onfocus", "this.select();")
            VN2_502.Attributes.Add("onfocus", "this.select();")
            VN2_503.Attributes.Add("onfocus", "this.select();")
            VN2_504.Attributes.Add("onfocus", "this.select();")
            VN2_505.Attributes.Add("onfocus", "this.select();")
            VN2_506.Attributes.Add("onfocus", "this.select();")
            VN2_507.Attributes.Add("onfocus", "this.select();")
            VN2_508.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度" & "　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""
            明細表題区分.Text = If(gdiv = 1, "結・精　適用医療（法制番号１０）", If(gdiv = 2, "結・精　適用医療（法制番号２１）", If(gdiv = 3, "義務教育就学児医療(法制番号８８　自己負担あり)",
                                    If(gdiv = 4, "義務教育就学児医療(法制番号８８　自己負担なし)", " "))))
            ' The codes are padded to two and three digits for display. The padded text is also
            ' put straight into the lookup conditions, so "TCD = 01" is compared as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer fetches the prefecture name from 都道府県ﾏｽﾀ using the condition string built
            ' from TCD.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup needs both the prefecture and insurer codes, because HCD
            ' alone is used together with TCD in the condition.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            '------------------------------------------------------------------------
            '   データセット処理    
            '------------------------------------------------------------------------
            Call Data_Set()
            ' Puts the cursor in the first visible, editable text box. Only the page's direct
            ' children and their children are searched.
            For Each Ctl As Object In Page.Controls
                For Each cCtl As Object In Ctl.Controls
                    ' The type is matched by its full name string, so controls derived from
                    ' TextBox do not match. AndAlso ensures the late-bound ReadOnly is read only
                    ' on real text boxes.
                    If cCtl.GetType.ToString() = "System.Web.UI.WebControls.TextBox" AndAlso
                        (cCtl.Visible = True And cCtl.ReadOnly = False) Then
                        cCtl.Focus()
                        ' Exit For ends only the inner loop, so the outer loop still goes on
                        ' through the remaining top-level controls.
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
    ''' -----------------------------------------------------------------
    ''' <summary>
    '''     Pageデータ設定処理 - コネクションが貼られていない場合
    ''' </summary>
    ''' <returns>True ｵｰﾙOK, False NG</returns>
    ''' <remarks>コネクション用意/クローズはこの中
    '''           データ件数ゼロの場合、取得フィールドに空白設定</remarks>
    ''' -----------------------------------------------------------------
    Private Function Data_Set() As Boolean

        ' dr starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim dr As OdbcDataReader = Nothing
        Dim strＳQL As String = ""
        ' This overload opens and closes its own connection, unlike the one that takes a db
        ' argument.
        Dim db As OdbcDbIf = New OdbcDbIf

        ' The result stays False unless the query and screen fill finish without an exception.
        Data_Set = False

        ' The SQL is built before the Try block; Sql_Select_Set only joins strings and reads page
        ' fields.
        strＳQL = Sql_Select_Set()

        Try
            ' Opens the connection named "kokuho"; every query on this screen runs against it.
            db.Connect("kokuho")
            dr = db.ExecuteSql2(strＳQL, -1)

            ' With no matching row, Gamen_Set is not called and the controls keep their markup
            ' values. The method still returns True.
            If dr.HasRows() = True Then
                ' Only the first row is read; the WHERE clause in Sql_Select_Set is expected to
                ' match one record.
                dr.Read()
                Gamen_Set(dr)
            End If
            Data_Set = True
        Catch ex As Exception
            ' Errors are shown through JMsgBox and swallowed, so the caller only sees False.
            ' Page_Load ignores that return value.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            ' Finally runs on both paths, so the connection is released even when the query
            ' throws. The Nothing check covers the case where no reader was created.
            db.Disconnect()
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

    ''' -----------------------------------------------------------------
    ''' <summary>
    '''     Pageデータ設定処理 - コネクションが貼られている場合
    ''' </summary>
    ''' <param name="db">    I/O DB Connection</param>
    ''' <returns>True ｵｰﾙOK, False NG</returns>
    ''' <remarks>データ件数ゼロの場合、取得フィールドに空白設定</remarks>
    ''' -----------------------------------------------------------------
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' This overload uses a connection the caller already opened and leaves it open; the caller
        ' owns connect and disconnect.
        Dim dr As OdbcDataReader = Nothing
        Dim sqlSction As String = ""
        Dim sSQL As String = ""
        Data_Set = False

        ' The current method's name is captured for the error log entry.
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        'SQL
        sSQL = Sql_Select_Set()

        Try
            ' The same SELECT as the self-connecting overload, run on the caller's connection.
            dr = db.ExecuteSql2(sSQL, -1)

            ' As in the other overload, no row means the screen is left untouched and True is
            ' still returned.
            If dr.HasRows() Then
                dr.Read()
                Gamen_Set(dr)
            End If

            ' The reader is closed here on success and in the Catch on failure, because there is
            ' no Finally block.
            dr.Dispose()

            Data_Set = True

        Catch ex As Exception
            '例外情報
            Dim UserHostAddress As String = HttpContext.Current.Request.UserHostAddress
            ' The client address and browser name plus version are collected only for the log
            ' line.
            Dim Browser As String = Request.Browser.Browser & Request.Browser.Version
            If dr IsNot Nothing Then dr.Dispose()
            ' Logs host, browser, user id, screen name, method and exception details, then
            ' rethrows. Unlike the other overload, the caller receives the error instead of a
            ' False result.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, Browser, guserid, "V01画面02", msg, ex.Source, ex.Message))
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Runs two update statements on the caller's connection after stamping gupdchk(0) with the
    ''' current time. It throws when either statement changes no rows.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim sSQL As String = ""
        ' False until both statements report changed rows.
        Data_Update = False
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        'SQL
        Dim dt As DateTime = DateTime.Now
        ' The 19-character "yyyy/MM/dd HH:mm:ss" stamp gets the unpadded millisecond count
        ' appended, so it is 20 to 22 characters long.
        gupdchk(0) = dt.ToString("yyyy/MM/dd HH:mm:ss") & dt.Millisecond
        ' Cutting to 20 characters keeps only the first millisecond digit: 45 ms gives "…:ss4" and
        ' 7 ms gives "…:ss7". gupdchk needs at least three elements for the writes below.
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            ' Sql_Update_Set_01 builds the first statement; it is built after gupdchk(0) is set so
            ' the new stamp is available to it.
            sSQL = Sql_Update_Set_01()

            ' ExecuteSql5 returns the affected row count. Zero is treated as the record having
            ' been changed or taken by another user, and the thrown message tells the user to
            ' return to the menu.
            If db.ExecuteSql5(sSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' The second statement runs only after the first changed a row; both go through the
            ' same db connection.
            sSQL = Sql_Update_Set_02()

            ' The same zero-row rule applies to the second update.
            If db.ExecuteSql5(sSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after both updates succeed are slots 1 and 2 set to the new stamp. Saving the
            ' array to the session lets the next request's Page_Load restore it.
            gupdchk(1) = gupdchk(0)
            gupdchk(2) = gupdchk(0)
            Session("UpdChk") = gupdchk

            ' True is returned only on this path; every failure leaves through the rethrow.
            Data_Update = True

        Catch ex As Exception
            '例外情報
            Dim UserHostAddress As String = HttpContext.Current.Request.UserHostAddress
            ' Same diagnostic data as in Data_Set, so failed updates can be told apart from failed
            ' reads by the method name in msg.
            Dim Browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, Browser, guserid, "V01画面02", msg, ex.Source, ex.Message))
            ' Rethrowing leaves the user message and any connection cleanup to the caller.
            Throw ex
        End Try


    End Function
    ''' -----------------------------------------------------------------
    ''' <summary>
    '''     検索用SELECT SQL作成処理
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' -----------------------------------------------------------------
    Private Function Sql_Select_Set() As String
        ' Builds a single SELECT joining V01_01 (tb1) and V01_05 (tb2) on prefecture, insurer,
        ' month and category.
        Dim strSQL As String = ""

        'SQL取得
        strSQL = "select "

        ' Every column is given a tb1_ or tb2_ alias, so the reader's column names differ from the
        ' raw table columns.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.VN1_101 as tb1_VN1_101"
        strSQL += ",tb1.VN1_102 as tb1_VN1_102"
        strSQL += ",tb1.VN1_104 as tb1_VN1_104"
        strSQL += ",tb1.VN1_105 as tb1_VN1_105"
        strSQL += ",tb1.VN1_106 as tb1_VN1_106"
        strSQL += ",tb1.VN1_107 as tb1_VN1_107"
        strSQL += ",tb1.VN1_108 as tb1_VN1_108"
        strSQL += ",tb1.VN1_115 as tb1_VN1_115"
        strSQL += ",tb1.VN1_116 as tb1_VN1_116"
        strSQL += ",tb1.VN1_118 as tb1_VN1_118"
        strSQL += ",tb1.VN1_131 as tb1_VN1_131"
        strSQL += ",tb1.VN1_132 as tb1_VN1_132"
        strSQL += ",tb1.VN1_134 as tb1_VN1_134"
        strSQL += ",tb1.VN1_135 as tb1_VN1_135"
        strSQL += ",tb1.VN1_136 as tb1_VN1_136"
        strSQL += ",tb1.VN1_137 as tb1_VN1_137"
        strSQL += ",tb1.VN1_138 as tb1_VN1_138"
        strSQL += ",tb1.VN1_141 as tb1_VN1_141"
        strSQL += ",tb1.VN1_142 as tb1_VN1_142"
        strSQL += ",tb1.VN1_144 as tb1_VN1_144"
        strSQL += ",tb1.VN1_145 as tb1_VN1_145"
        strSQL += ",tb1.VN1_146 as tb1_VN1_146"
        strSQL += ",tb1.VN1_147 as tb1_VN1_147"
        strSQL += ",tb1.VN1_148 as tb1_VN1_148"
        strSQL += ",tb1.VN1_151 as tb1_VN1_151"
        strSQL += ",tb1.VN1_152 as tb1_VN1_152"
        strSQL += ",tb1.VN1_154 as tb1_VN1_154"
        strSQL += ",tb1.VN1_155 as tb1_VN1_155"
        strSQL += ",tb1.VN1_156 as tb1_VN1_156"
        strSQL += ",tb1.VN1_157 as tb1_VN1_157"
        strSQL += ",tb1.VN1_158 as tb1_VN1_158"
        strSQL += ",tb1.VN1_161 as tb1_VN1_161"
        strSQL += ",tb1.VN1_162 as tb1_VN1_162"
        strSQL += ",tb1.VN1_164 as tb1_VN1_164"
        strSQL += ",tb1.VN1_166 as tb1_VN1_166"
        strSQL += ",tb1.VN1_167 as tb1_VN1_167"
        strSQL += ",tb1.VN1_168 as tb1_VN1_168"
        strSQL += ",tb1.VN1_171 as tb1_VN1_171"
        strSQL += ",tb1.VN1_172 as tb1_VN1_172"
        strSQL += ",tb1.VN1_174 as tb1_VN1_174"
        strSQL += ",tb1.VN1_175 as tb1_VN1_175"
        strSQL += ",tb1.VN1_176 as tb1_VN1_176"
        strSQL += ",tb1.VN1_177 as tb1_VN1_177"
        strSQL += ",tb1.VN1_178 as tb1_VN1_178"
        strSQL += ",tb1.VN1_181 as tb1_VN1_181"
        strSQL += ",tb1.VN1_182 as tb1_VN1_182"
        strSQL += ",tb1.VN1_184 as tb1_VN1_184"
        strSQL += ",tb1.VN1_185 as tb1_VN1_185"
        strSQL += ",tb1.VN1_186 as tb1_VN1_186"
        strSQL += ",tb1.VN1_187 as tb1_VN1_187"
        strSQL += ",tb1.VN1_188 as tb1_VN1_188"
        strSQL += ",tb1.VN1_191 as tb1_VN1_191"
        strSQL += ",tb1.VN1_192 as tb1_VN1_192"
        strSQL += ",tb1.VN1_194 as tb1_VN1_194"
        strSQL += ",tb1.VN1_195 as tb1_VN1_195"
        strSQL += ",tb1.VN1_196 as tb1_VN1_196"
        strSQL += ",tb1.VN1_197 as tb1_VN1_197"
        strSQL += ",tb1.VN1_198 as tb1_VN1_198"

        ' The VN1_2xx columns are always selected, even when the DIV blocks in Page_Load hide
        ' their text boxes.
        strSQL += ",tb1.VN1_201 as tb1_VN1_201"
        strSQL += ",tb1.VN1_202 as tb1_VN1_202"
        strSQL += ",tb1.VN1_204 as tb1_VN1_204"
        strSQL += ",tb1.VN1_205 as tb1_VN1_205"
        strSQL += ",tb1.VN1_206 as tb1_VN1_206"
        strSQL += ",tb1.VN1_207 as tb1_VN1_207"
        strSQL += ",tb1.VN1_208 as tb1_VN1_208"
        strSQL += ",tb1.VN1_211 as tb1_VN1_211"
        strSQL += ",tb1.VN1_212 as tb1_VN1_212"
        strSQL += ",tb1.VN1_214 as tb1_VN1_214"
        strSQL += ",tb1.VN1_215 as tb1_VN1_215"
        strSQL += ",tb1.VN1_216 as tb1_VN1_216"
        strSQL += ",tb1.VN1_217 as tb1_VN1_217"
        strSQL += ",tb1.VN1_218 as tb1_VN1_218"

        strSQL += ",tb1.VN1_130 as tb1_VN1_130"
        strSQL += ",tb1.VN1_140 as tb1_VN1_140"
        strSQL += ",tb1.VN1_150 as tb1_VN1_150"
        strSQL += ",tb1.VN1_160 as tb1_VN1_160"
        strSQL += ",tb1.VN1_170 as tb1_VN1_170"
        strSQL += ",tb1.VN1_180 as tb1_VN1_180"
        strSQL += ",tb1.VN1_190 as tb1_VN1_190"
        strSQL += ",tb1.VN1_200 as tb1_VN1_200"
        strSQL += ",tb1.VN1_210 as tb1_VN1_210"
        strSQL += ",tb1.VN1_165 as tb1_VN1_165"
        strSQL += ",tb1.VN1_111 as tb1_VN1_111"

        ' This group holds the columns whose text boxes Page_Load makes read-only; they are read
        ' but not edited on this screen.
        strSQL += ",tb1.VN1_127 as tb1_VN1_127"
        strSQL += ",tb1.VN1_121 as tb1_VN1_121"
        strSQL += ",tb1.VN1_122 as tb1_VN1_122"
        strSQL += ",tb1.VN1_123 as tb1_VN1_123"
        strSQL += ",tb1.VN1_124 as tb1_VN1_124"
        strSQL += ",tb1.VN1_125 as tb1_VN1_125"
        strSQL += ",tb1.VN1_126 as tb1_VN1_126"
        strSQL += ",tb1.VN1_128 as tb1_VN1_128"
        strSQL += ",tb1.VN1_133 as tb1_VN1_133"
        strSQL += ",tb1.VN1_143 as tb1_VN1_143"
        strSQL += ",tb1.VN1_153 as tb1_VN1_153"
        strSQL += ",tb1.VN1_163 as tb1_VN1_163"
        strSQL += ",tb1.VN1_173 as tb1_VN1_173"
        strSQL += ",tb1.VN1_183 as tb1_VN1_183"
        strSQL += ",tb1.VN1_193 as tb1_VN1_193"
        strSQL += ",tb1.VN1_203 as tb1_VN1_203"
        strSQL += ",tb1.VN1_213 as tb1_VN1_213"

        strSQL += ",tb1.VN1_221 as tb1_VN1_221"
        strSQL += ",tb1.VN1_222 as tb1_VN1_222"
        strSQL += ",tb1.VN1_223 as tb1_VN1_223"
        strSQL += ",tb1.VN1_224 as tb1_VN1_224"
        strSQL += ",tb1.VN1_225 as tb1_VN1_225"
        strSQL += ",tb1.VN1_226 as tb1_VN1_226"
        strSQL += ",tb1.VN1_227 as tb1_VN1_227"
        strSQL += ",tb1.VN1_228 as tb1_VN1_228"

        ' tb2 stores these values in columns named VN1_501 to VN1_508, while the page controls are
        ' VN2_501 to VN2_508.
        strSQL += ",tb2.VN1_501 as tb2_VN1_501"
        strSQL += ",tb2.VN1_502 as tb2_VN1_502"
        strSQL += ",tb2.VN1_503 as tb2_VN1_503"
        strSQL += ",tb2.VN1_504 as tb2_VN1_504"
        strSQL += ",tb2.VN1_505 as tb2_VN1_505"
        strSQL += ",tb2.VN1_506 as tb2_VN1_506"
        strSQL += ",tb2.VN1_507 as tb2_VN1_507"
        strSQL += ",tb2.VN1_508 as tb2_VN1_508"

        ' Both tables have an UPDCHK column, and the prefixed aliases keep the two values apart in
        ' the same row.
        strSQL += ",tb1.UPDCHK as tb1_UPDCHK"
        strSQL += ",tb2.UPDCHK as tb2_UPDCHK"

        ' The inner join drops the V01_01 row when V01_05 has no match on all four keys. In that
        ' case the reader has no rows and Data_Set leaves the screen empty.
        strSQL += " from V01_01 as tb1"
        strSQL += " inner join V01_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' The key values are concatenated directly into the SQL. TUKI is compared as a quoted
        ' string made from gﾈﾝｹﾞﾂ's default conversion, while the other keys are unquoted numbers.
        ' DIV filters only tb1.
        strSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The trailing semicolon is part of the string passed to ExecuteSql2.
        strSQL += ";"

        Return strSQL

    End Function

End Class
End Namespace
