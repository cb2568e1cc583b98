' Shows and saves one N03_01 row, chosen by the keys held in the session Param: TCD, HCD, the
' month, 区分 and DIV. On the first request Page_Load sets up the controls and headings, then calls
' Data_Set, which runs Sql_Select_Set and copies the row onto the screen through Gamen_Set.
' 登録ボタン_Click runs Gamen_Check, then Data_Update, kup.N3更新2 and a re-read inside one transaction.
' Saves compare the row's UPDCHK with the value kept in Session("UpdChk"), so a row changed by
' another request since the load is not overwritten. 戻るボタン_Click logs, may delete the row when
' nothing was saved, and redirects.
Option Explicit On

Imports System.Data.Odbc
Imports System.Reflection
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class N03画面01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Working copies of the pm values, set again on every request in Page_Load because a new page
    ''' object serves each request. gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1 and gdiv are the
    ''' row keys in the WHERE clause of every statement this page builds.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String

    Dim gchkkey As String
    ''' <summary>
    ''' Update-check slots carried between requests in Session("UpdChk"). Slot 1 holds the UPDCHK
    ''' value the row had when it was read, and the update's WHERE clause demands that value. Slot 0
    ''' holds the new stamp during a save; Gamen_Set and the failure path of 登録ボタン_Click clear it
    ''' again. There are nine slots and 登録ボタン_Click copies all nine, but the shown code reads and
    ''' writes only slots 0 and 1.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct  'ﾊﾟﾗﾒｰﾀ格納用

    ''' <summary>
    ''' Runs on every request. It restores the keys and the update-check slots from the session
    ''' first, because the button handlers run after it and read them. Control setup, headings, the
    ''' first read and the first focus happen only on the non-postback request, because later
    ''' requests get that state back from ViewState.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim cntl As Object

        ' A missing Session("Param") means the session has expired or was never set up.
        ' Response.Redirect ends the request, so the casts below never run against a missing
        ' struct.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = CType(pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Integer)
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CType(pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Integer)
        gﾈﾝｹﾞﾂ = CType(pm.gﾈﾝｹﾞﾂ, Date)
        gﾈﾝﾄﾞ = CType(pm.gﾈﾝﾄﾞ, Date)
        gdiv = CType(pm.gdiv, Integer)
        gmenu = CType(pm.gmenu, String)
        gikbn1 = CType(pm.gikbn1, Integer)
        gikbn2 = CType(pm.gikbn2, Integer)
        gikbn3 = CType(pm.gikbn3, Integer)
        gskbn1 = CType(pm.gskbn1, String)
        gskbn2 = CType(pm.gskbn2, String)
        gskbn3 = CType(pm.gskbn3, String)

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Picks up the slots left by an earlier request of this page, so a later save compares
        ' against the UPDCHK value read at load time. In a session with no stored slots, the nine
        ' empty defaults stay.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If


        If Not IsPostBack Then

            '終了ボタンに確認ﾒｯｾｰｼﾞを表示
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            'ラベル
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            'DIV
            DIV.ReadOnly = True
            ' DIV stays read-only and hidden, which also keeps it out of the first-focus search at
            ' the end of this block.
            DIV.Visible = False

            明細表題区分１.Visible = False   'False
            明細表題区分２.Visible = False   'False

            ''地単用
            NN3_103.ReadOnly = True
            ' Boxes ending in 3, NN3_103 above included, are read-only and left out of
            ' Gamen_Check. Their text comes only from Gamen_Set, which writes either a formatted
            ' number or "0", so Decimal.Parse in Sql_Update_Set_01 can read it back. ASP.NET keeps
            ' a read-only TextBox's ViewState text and does not take its posted value.
            NN3_113.ReadOnly = True
            NN3_123.ReadOnly = True
            NN3_133.ReadOnly = True
            NN3_143.ReadOnly = True
            NN3_153.ReadOnly = True
            NN3_163.ReadOnly = True
            NN3_173.ReadOnly = True
            NN3_183.ReadOnly = True

            ' NN3_191 to NN3_195 follow the same rule as the boxes ending in 3: they are shown
            ' from the row, never checked, and written back as last shown by Sql_Update_Set_01.
            NN3_191.ReadOnly = True
            NN3_192.ReadOnly = True
            NN3_193.ReadOnly = True
            NN3_194.ReadOnly = True
            NN3_195.ReadOnly = True

            'Gotfocus
            DIV.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus lets a typed value replace the old one instead
            ' of being added to it. For example, typing 5 into a box that shows 1,200 gives 5, not
            ' 1,2005.
            NN3_101.Attributes.Add("onfocus", "this.select();")
            NN3_102.Attributes.Add("onfocus", "this.select();")
            NN3_103.Attributes.Add("onfocus", "this.select();")
            NN3_104.Attributes.Add("onfocus", "this.select();")
            NN3_105.Attributes.Add("onfocus", "this.select();")
            NN3_110.Attributes.Add("onfocus", "this.select();")
            NN3_111.Attributes.Add("onfocus", "this.select();")
            NN3_112.Attributes.Add("onfocus", "this.select();")
            NN3_113.Attributes.Add("onfocus", "this.select();")
            NN3_114.Attributes.Add("onfocus", "this.select();")
            NN3_115.Attributes.Add("onfocus", "this.select();")
            NN3_120.Attributes.Add("onfocus", "this.select();")
            NN3_121.Attributes.Add("onfocus", "this.select();")
            NN3_122.Attributes.Add("onfocus", "this.select();")
            NN3_123.Attributes.Add("onfocus", "this.select();")
            NN3_124.Attributes.Add("onfocus", "this.select();")
            NN3_125.Attributes.Add("onfocus", "this.select();")
            NN3_130.Attributes.Add("onfocus", "this.select();")
            NN3_131.Attributes.Add("onfocus", "this.select();")
            NN3_132.Attributes.Add("onfocus", "this.select();")
            NN3_133.Attributes.Add("onfocus", "this.select();")
            NN3_134.Attributes.Add("onfocus", "this.select();")
            NN3_135.Attributes.Add("onfocus", "this.select();")
            NN3_140.Attributes.Add("onfocus", "this.select();")
            NN3_141.Attributes.Add("onfocus", "this.select();")
            NN3_142.Attributes.Add("onfocus", "this.select();")
            NN3_143.Attributes.Add("onfocus", "this.select();")
            NN3_144.Attributes.Add("onfocus", "this.select();")
            NN3_145.Attributes.Add("onfocus", "this.select();")
            NN3_150.Attributes.Add("onfocus", "this.select();")
            NN3_151.Attributes.Add("onfocus", "this.select();")
            NN3_152.Attributes.Add("onfocus", "this.select();")
            NN3_153.Attributes.Add("onfocus", "this.select();")
            NN3_154.Attributes.Add("onfocus", "this.select();")
            NN3_155.Attributes.Add("onfocus", "this.select();")
            NN3_160.Attributes.Add("onfocus", "this.select();")
            NN3_161.Attributes.Add("onfocus", "this.select();")
            NN3_162.Attributes.Add("onfocus", "this.select();")
            NN3_163.Attributes.Add("onfocus", "this.select();")
            NN3_164.Attributes.Add("onfocus", "this.select();")
            NN3_165.Attributes.Add("onfocus", "this.select();")

            NN3_170.Attributes.Add("onfocus", "this.select();")
            NN3_171.Attributes.Add("onfocus", "this.select();")
            NN3_172.Attributes.Add("onfocus", "this.select();")
            NN3_173.Attributes.Add("onfocus", "this.select();")
            NN3_174.Attributes.Add("onfocus", "this.select();")
            NN3_175.Attributes.Add("onfocus", "this.select();")
            NN3_180.Attributes.Add("onfocus", "this.select();")
            NN3_181.Attributes.Add("onfocus", "this.select();")
            NN3_182.Attributes.Add("onfocus", "this.select();")
            NN3_183.Attributes.Add("onfocus", "this.select();")
            NN3_184.Attributes.Add("onfocus", "this.select();")
            NN3_185.Attributes.Add("onfocus", "this.select();")
            NN3_191.Attributes.Add("onfocus", "this.select();")
            NN3_192.Attributes.Add("onfocus", "this.select();")
            NN3_193.Attributes.Add("onfocus", "this.select();")
            NN3_194.Attributes.Add("onfocus", "this.select();")
            NN3_195.Attributes.Add("onfocus", "this.select();")


            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            '-----------------------------------
            '見出し項目設定
            '-----------------------------------
            明細表題区分１.Text = If(gdiv = 1, "大気汚染関連疾病（法制番号８２）", If(gdiv = 2, "Ｃ型ウイルス肝炎（法制番号８６）", If(gdiv = 3, "妊娠中毒症（法制番号８７）　　　", " ")))
            区分名.Text = cm.区分名表示1(gikbn1)
            明細表題区分２.Text = If(gdiv = 2, "（法制番号８５：Ｂ型・Ｃ型ウイルス肝炎経過措置含む）", " ")
            明細表題区分.Text = 明細表題区分１.Text.Substring(0, 明細表題区分１.Text.Length) + 明細表題区分２.Text

            '見出し管轄
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' TCD.Text is the code padded to two digits, so 1 becomes "01". It goes unquoted into
            ' the filter "TCD = 01", and the label shows whatever cm.Refer returns for that table,
            ' column and filter.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' HCD is padded to three digits, so 5 becomes "005". Both padded codes form the filter
            ' for the HNM lookup below.
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' HNM.Text is set only here, on the first request. 戻るボタン_Click later passes it to
            ' cm.Log_Put, which relies on the label keeping its text in ViewState across
            ' postbacks.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'DB該当ﾃﾞｰﾀ取得及び画面へ展開
            Call Data_Set()

            '最初のフォーカスの寄り付け
            For Each cntl In Me.Page.Controls
                ' Focus goes to the first visible, editable TextBox found one level below each
                ' top-level page control, so the read-only boxes and the hidden DIV are skipped.
                ' Reordering the boxes in the markup changes which one gets focus.
                For Each ct In cntl.Controls
                    ' The test compares the exact type name, so a control derived from TextBox is
                    ' never chosen.
                    If ct.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If ct.Visible = True And ct.ReadOnly = False Then
                            ct.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Called from Page_Load on the first request. It opens its own "kokuho" connection, reads at
    ''' most the first row of Sql_Select_Set and passes it to Gamen_Set. Any error is shown with
    ''' JMsgBox and returned as False instead of an exception, so the page still renders. With no
    ''' matching row, the boxes keep their markup values and Session("UpdChk") stays as it was.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim MyDB As New OdbcDbIf
        Dim blnReturn As Boolean = False

        strSQL = Sql_Select_Set()
        Try
            Call MyDB.Connect("kokuho")
            Rd = MyDB.ExecuteSql2(strSQL, -1)

            ' HasRows guards the Read, so Gamen_Set is only called when the reader has a current
            ' row; any rows after the first are ignored.
            If Rd.HasRows = True Then
                Call Rd.Read()
                ' Gamen_Set also stores the update-check slots in the session, so a successful
                ' first load sets the UPDCHK value that the next save must match.
                Call Gamen_Set(Rd)
            End If

            blnReturn = True
        Catch ex As Exception
            ' JMsgBox is the only report of a failed load. Page_Load ignores the False result and
            ' goes on to the focus search.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            ' The Finally block runs after success and after failure alike, so the connection is
            ' released even when Gamen_Set throws.
            Call MyDB.Disconnect()
            If Not Rd Is Nothing Then
                Call Rd.Dispose()
            End If
        End Try

        Return blnReturn
    End Function
    ''' <summary>
    ''' Save-time variant. It runs the same select on the caller's connection, so inside
    ''' 登録ボタン_Click's transaction it sees the row as already updated, and it neither connects nor
    ''' disconnects. On failure it builds a line from cm.ErrorLogMessageFormat, passes it to
    ''' cm.LogWrite and rethrows, leaving the rollback to the caller.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim blnReturn As Boolean = False
        Dim strMsg As String = ""
        Dim strPGcode As String = "N03画面01"
        ' The current method's name, taken by reflection, fills the method slot of the log line.
        ' Data_Update and 登録ボタン_Click get it the same way.
        Dim strPgSyoriMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        strSQL = Sql_Select_Set()
        Try
            ' There is no Connect here, so db must already be connected; 登録ボタン_Click connects it
            ' and opens a transaction before calling.
            Rd = db.ExecuteSql2(strSQL, -1)

            If Rd.HasRows = True Then
                Call Rd.Read()
                Call Gamen_Set(Rd)
            End If

            ' The reader is disposed here on success and in the Catch on failure, because this
            ' overload has no Finally block.
            Call Rd.Dispose()

            blnReturn = True
        Catch ex As Exception
            If Rd IsNot Nothing Then Call Rd.Dispose()
            ' Client address, browser name plus version, user id, page code, method name,
            ' exception source and message fill the slots of cm.ErrorLogMessageFormat in that
            ' order.
            Dim client_ip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browsor_info As String = Request.Browser.Browser & Request.Browser.Version
            strMsg = String.Format(cm.ErrorLogMessageFormat, client_ip, Browsor_info, guserid, strPGcode, strPgSyoriMsg, ex.Source, ex.Message)
            Call cm.LogWrite(strMsg)
            ' Rethrowing sends control to 登録ボタン_Click's Catch, which rolls back the Data_Update
            ' already made in the same transaction.
            Throw ex
        End Try

        Return blnReturn
    End Function
    ''' <summary>
    ''' Writes the edited values with an optimistic check. A new stamp goes into gupdchk(0), and the
    ''' UPDATE sets UPDCHK to it only where UPDCHK still equals gupdchk(1), the value read at load.
    ''' A zero result from ExecuteSql5 is treated as the row being changed or gone and raised as an
    ''' exception. It neither commits nor rolls back, so it must run inside the caller's
    ''' transaction.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim blnReturn As Boolean = False
        Dim strMsg As String = ""
        Dim strPGcode As String = "N03画面01"
        Dim strPgSyoriMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim dteUpd As DateTime = DateTime.Now
        ' With one-character date and time separators, the yyyy/MM/dd HH:mm:ss text is 19
        ' characters, followed by the unpadded millisecond count. Cutting to 20 keeps only the
        ' first millisecond digit: 457 ms leaves "4" and 7 ms leaves "7". The count always has at
        ' least one digit, so the text is long enough for Substring.
        gupdchk(0) = dteUpd.ToString("yyyy/MM/dd HH:mm:ss") & dteUpd.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            'ヘッダの更新
            strSQL = Sql_Update_Set_01()
            ' Sql_Update_Set_01 reads both gupdchk(0) and gupdchk(1), so both must be set before
            ' this call.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' Slot 1 takes the new stamp only after the update succeeds, so the next save in this
            ' session matches the UPDCHK just written. If the update throws, slot 1 keeps its old
            ' value.
            gupdchk(1) = gupdchk(0)

            ' The slots are stored before the transaction commits. If a later step fails,
            ' 登録ボタン_Click copies back the slots it saved and stores them again, so the session
            ' does not keep a stamp from a rolled-back update.
            Session("UpdChk") = gupdchk


            blnReturn = True
        Catch ex As Exception
            Dim client_ip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browsor_info As String = Request.Browser.Browser & Request.Browser.Version
            strMsg = String.Format(cm.ErrorLogMessageFormat, client_ip, Browsor_info, guserid, strPGcode, strPgSyoriMsg, ex.Source, ex.Message)
            Call cm.LogWrite(strMsg)
            Throw ex

        End Try
        Return blnReturn
    End Function
    ''' <summary>
    ''' Builds the select for the single N03_01 row of this page's keys and gives every column a
    ''' tb1_ alias. Gamen_Set reads the reader by those alias names, so a column added here needs
    ''' the same alias there. TCD, HCD, 区分 and DIV go in as bare numbers, and TUKI goes in as a
    ''' quoted string.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strReturn As String = ""

        strReturn = "select "
        strReturn += " tb1.NENDO as tb1_NENDO"               '空白
        strReturn += ",tb1.DIV as tb1_DIV"               '空白
        strReturn += ",tb1.区分 as tb1_区分"             '空白
        strReturn += ",tb1.TCD as tb1_TCD"               '空白
        strReturn += ",tb1.HCD as tb1_HCD"               '空白
        strReturn += ",tb1.NN3_101 as tb1_NN3_101"       '空白
        strReturn += ",tb1.NN3_102 as tb1_NN3_102"
        strReturn += ",tb1.NN3_104 as tb1_NN3_104"
        strReturn += ",tb1.NN3_105 as tb1_NN3_105"
        strReturn += ",tb1.NN3_111 as tb1_NN3_111"
        strReturn += ",tb1.NN3_112 as tb1_NN3_112"
        strReturn += ",tb1.NN3_114 as tb1_NN3_114"
        strReturn += ",tb1.NN3_115 as tb1_NN3_115"
        strReturn += ",tb1.NN3_121 as tb1_NN3_121"
        strReturn += ",tb1.NN3_122 as tb1_NN3_122"
        strReturn += ",tb1.NN3_124 as tb1_NN3_124"
        strReturn += ",tb1.NN3_125 as tb1_NN3_125"
        strReturn += ",tb1.NN3_131 as tb1_NN3_131"       '空白
        strReturn += ",tb1.NN3_132 as tb1_NN3_132"       '空白
        strReturn += ",tb1.NN3_134 as tb1_NN3_134"       '空白
        strReturn += ",tb1.NN3_135 as tb1_NN3_135"       '空白
        strReturn += ",tb1.NN3_141 as tb1_NN3_141"       '空白
        strReturn += ",tb1.NN3_142 as tb1_NN3_142"
        strReturn += ",tb1.NN3_144 as tb1_NN3_144"
        strReturn += ",tb1.NN3_145 as tb1_NN3_145"
        strReturn += ",tb1.NN3_151 as tb1_NN3_151"       '空白
        strReturn += ",tb1.NN3_152 as tb1_NN3_152"       '空白
        strReturn += ",tb1.NN3_154 as tb1_NN3_154"       '空白
        strReturn += ",tb1.NN3_155 as tb1_NN3_155"       '空白
        strReturn += ",tb1.NN3_161 as tb1_NN3_161"       '空白
        strReturn += ",tb1.NN3_162 as tb1_NN3_162"       '空白
        strReturn += ",tb1.NN3_164 as tb1_NN3_164"       '空白
        strReturn += ",tb1.NN3_165 as tb1_NN3_165"       '空白
        strReturn += ",tb1.NN3_171 as tb1_NN3_171"       '空白
        strReturn += ",tb1.NN3_172 as tb1_NN3_172"
        strReturn += ",tb1.NN3_174 as tb1_NN3_174"
        strReturn += ",tb1.NN3_175 as tb1_NN3_175"
        strReturn += ",tb1.NN3_181 as tb1_NN3_181"       '空白
        strReturn += ",tb1.NN3_182 as tb1_NN3_182"       '空白
        strReturn += ",tb1.NN3_184 as tb1_NN3_184"       '空白
        strReturn += ",tb1.NN3_185 as tb1_NN3_185"       '空白
        strReturn += ",tb1.NN3_120 as tb1_NN3_120"       '空白
        strReturn += ",tb1.NN3_130 as tb1_NN3_130"       '空白
        strReturn += ",tb1.NN3_140 as tb1_NN3_140"       '空白
        strReturn += ",tb1.NN3_150 as tb1_NN3_150"       '空白
        strReturn += ",tb1.NN3_160 as tb1_NN3_160"       '空白
        strReturn += ",tb1.NN3_170 as tb1_NN3_170"       '空白
        strReturn += ",tb1.NN3_180 as tb1_NN3_180"       '空白
        strReturn += ",tb1.NN3_110 as tb1_NN3_110"       '空白
        strReturn += ",tb1.NN3_103 as tb1_NN3_103"       '空白
        strReturn += ",tb1.NN3_113 as tb1_NN3_113"       '空白
        strReturn += ",tb1.NN3_123 as tb1_NN3_123"       '空白
        strReturn += ",tb1.NN3_133 as tb1_NN3_133"       '空白
        strReturn += ",tb1.NN3_143 as tb1_NN3_143"       '空白
        strReturn += ",tb1.NN3_153 as tb1_NN3_153"       '空白
        strReturn += ",tb1.NN3_163 as tb1_NN3_163"       '空白
        strReturn += ",tb1.NN3_173 as tb1_NN3_173"       '空白
        strReturn += ",tb1.NN3_183 as tb1_NN3_183"       '空白
        strReturn += ",tb1.NN3_191 as tb1_NN3_191"       '空白
        strReturn += ",tb1.NN3_192 as tb1_NN3_192"       '空白
        strReturn += ",tb1.NN3_193 as tb1_NN3_193"       '空白
        strReturn += ",tb1.NN3_194 as tb1_NN3_194"       '空白
        strReturn += ",tb1.NN3_195 as tb1_NN3_195"       '空白
        strReturn += ",tb1.UPDCHK as tb1_UPDCHK"
        strReturn += " from N03_01 as tb1"
        ' gﾈﾝｹﾞﾂ is joined with &, which uses Visual Basic's default Date-to-String conversion for
        ' the current culture. Sql_Update_Set_01 and the delete in 戻るボタン_Click build TUKI the same
        ' way, so all three must keep the same form to reach the same row.
        strReturn += "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & " and " & " tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & " and " & " tb1.TUKI = " & " '" & gﾈﾝｹﾞﾂ & "'" & " and " & " tb1.区分 = " & " " & gikbn1 & " And tb1.DIV = " & gdiv
        strReturn += ";"

        Return strReturn
    End Function
    ''' <summary>
    ''' Copies the reader's current row onto the screen, takes the row's UPDCHK into gupdchk(1),
    ''' clears slot 0 and stores the slots in the session; the caller must already have called Read.
    ''' Numbers are shown with group separators, so 1234567 becomes "1,234,567", and a NULL number
    ''' shows as "0". Every numeric box therefore ends up with text Decimal.Parse accepts. The text
    ''' columns NN3_110 to NN3_180 show "" for NULL.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '-----------------------------
        '画面情報設定
        '-----------------------------
        NN3_101.Text = IIf(Not IsDBNull(Rd("tb1_NN3_101")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_101")), "0")
        ' Both format strings give the same output. The extra # groups add no padding, and digits
        ' beyond the placeholders are still printed, so 12345678901 shows as "12,345,678,901". A
        ' fraction is rounded for display, so 12.6 shows as "13".
        NN3_102.Text = IIf(Not IsDBNull(Rd("tb1_NN3_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_102")), "0")
        NN3_103.Text = IIf(Not IsDBNull(Rd("tb1_NN3_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_103")), "0")
        NN3_104.Text = IIf(Not IsDBNull(Rd("tb1_NN3_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_104")), "0")
        NN3_105.Text = IIf(Not IsDBNull(Rd("tb1_NN3_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_105")), "0")

        ' Text columns are assigned as they come from the reader; only NULL is replaced, with an
        ' empty string.
        NN3_110.Text = IIf(Not IsDBNull(Rd("tb1_NN3_110")), Rd("tb1_NN3_110"), "")
        NN3_111.Text = IIf(Not IsDBNull(Rd("tb1_NN3_111")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_111")), "0")
        NN3_112.Text = IIf(Not IsDBNull(Rd("tb1_NN3_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_112")), "0")
        NN3_113.Text = IIf(Not IsDBNull(Rd("tb1_NN3_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_113")), "0")
        NN3_114.Text = IIf(Not IsDBNull(Rd("tb1_NN3_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_114")), "0")
        NN3_115.Text = IIf(Not IsDBNull(Rd("tb1_NN3_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_115")), "0")

        NN3_120.Text = IIf(Not IsDBNull(Rd("tb1_NN3_120")), Rd("tb1_NN3_120"), "")
        NN3_121.Text = IIf(Not IsDBNull(Rd("tb1_NN3_121")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_121")), "0")
        NN3_122.Text = IIf(Not IsDBNull(Rd("tb1_NN3_122")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_122")), "0")
        NN3_123.Text = IIf(Not IsDBNull(Rd("tb1_NN3_123")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_123")), "0")
        NN3_124.Text = IIf(Not IsDBNull(Rd("tb1_NN3_124")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_124")), "0")
        NN3_125.Text = IIf(Not IsDBNull(Rd("tb1_NN3_125")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_125")), "0")

        NN3_130.Text = IIf(Not IsDBNull(Rd("tb1_NN3_130")), Rd("tb1_NN3_130"), "")
        NN3_131.Text = IIf(Not IsDBNull(Rd("tb1_NN3_131")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_131")), "0")
        NN3_132.Text = IIf(Not IsDBNull(Rd("tb1_NN3_132")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_132")), "0")
        NN3_133.Text = IIf(Not IsDBNull(Rd("tb1_NN3_133")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_133")), "0")
        NN3_134.Text = IIf(Not IsDBNull(Rd("tb1_NN3_134")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_134")), "0")
        NN3_135.Text = IIf(Not IsDBNull(Rd("tb1_NN3_135")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_135")), "0")

        NN3_140.Text = IIf(Not IsDBNull(Rd("tb1_NN3_140")), Rd("tb1_NN3_140"), "")
        NN3_141.Text = IIf(Not IsDBNull(Rd("tb1_NN3_141")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_141")), "0")
        NN3_142.Text = IIf(Not IsDBNull(Rd("tb1_NN3_142")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_142")), "0")
        NN3_143.Text = IIf(Not IsDBNull(Rd("tb1_NN3_143")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_143")), "0")
        NN3_144.Text = IIf(Not IsDBNull(Rd("tb1_NN3_144")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_144")), "0")
        NN3_145.Text = IIf(Not IsDBNull(Rd("tb1_NN3_145")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_145")), "0")

        NN3_150.Text = IIf(Not IsDBNull(Rd("tb1_NN3_150")), Rd("tb1_NN3_150"), "")
        NN3_151.Text = IIf(Not IsDBNull(Rd("tb1_NN3_151")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_151")), "0")
        NN3_152.Text = IIf(Not IsDBNull(Rd("tb1_NN3_152")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_152")), "0")
        NN3_153.Text = IIf(Not IsDBNull(Rd("tb1_NN3_153")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_153")), "0")
        NN3_154.Text = IIf(Not IsDBNull(Rd("tb1_NN3_154")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_154")), "0")
        NN3_155.Text = IIf(Not IsDBNull(Rd("tb1_NN3_155")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_155")), "0")

        NN3_160.Text = IIf(Not IsDBNull(Rd("tb1_NN3_160")), Rd("tb1_NN3_160"), "")
        NN3_161.Text = IIf(Not IsDBNull(Rd("tb1_NN3_161")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_161")), "0")
        NN3_162.Text = IIf(Not IsDBNull(Rd("tb1_NN3_162")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_162")), "0")
        NN3_163.Text = IIf(Not IsDBNull(Rd("tb1_NN3_163")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_163")), "0")
        NN3_164.Text = IIf(Not IsDBNull(Rd("tb1_NN3_164")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_164")), "0")
        NN3_165.Text = IIf(Not IsDBNull(Rd("tb1_NN3_165")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_165")), "0")

        NN3_170.Text = IIf(Not IsDBNull(Rd("tb1_NN3_170")), Rd("tb1_NN3_170"), "")
        NN3_171.Text = IIf(Not IsDBNull(Rd("tb1_NN3_171")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_171")), "0")
        NN3_172.Text = IIf(Not IsDBNull(Rd("tb1_NN3_172")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_172")), "0")
        NN3_173.Text = IIf(Not IsDBNull(Rd("tb1_NN3_173")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_173")), "0")
        NN3_174.Text = IIf(Not IsDBNull(Rd("tb1_NN3_174")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_174")), "0")
        NN3_175.Text = IIf(Not IsDBNull(Rd("tb1_NN3_175")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_175")), "0")

        NN3_180.Text = IIf(Not IsDBNull(Rd("tb1_NN3_180")), Rd("tb1_NN3_180"), "")
        NN3_181.Text = IIf(Not IsDBNull(Rd("tb1_NN3_181")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_181")), "0")
        NN3_182.Text = IIf(Not IsDBNull(Rd("tb1_NN3_182")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_182")), "0")
        NN3_183.Text = IIf(Not IsDBNull(Rd("tb1_NN3_183")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_183")), "0")
        NN3_184.Text = IIf(Not IsDBNull(Rd("tb1_NN3_184")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_184")), "0")
        NN3_185.Text = IIf(Not IsDBNull(Rd("tb1_NN3_185")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_185")), "0")

        NN3_191.Text = IIf(Not IsDBNull(Rd("tb1_NN3_191")), String.Format("{0:###,###,##0}", Rd("tb1_NN3_191")), "0")
        NN3_192.Text = IIf(Not IsDBNull(Rd("tb1_NN3_192")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_192")), "0")
        NN3_193.Text = IIf(Not IsDBNull(Rd("tb1_NN3_193")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_193")), "0")
        NN3_194.Text = IIf(Not IsDBNull(Rd("tb1_NN3_194")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_194")), "0")
        NN3_195.Text = IIf(Not IsDBNull(Rd("tb1_NN3_195")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN3_195")), "0")


        'DATE
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        'DIV
        gupdchk(0) = ""  '変更チェック用
        ' This UPDCHK value is what the next Sql_Update_Set_01 demands in its WHERE clause. Slot 0
        ' was cleared just before, so no stamp from an earlier save stays pending.
        gupdchk(1) = CType(Rd("tb1_UPDCHK"), String)
        ' The slots are stored right away because on the next postback Page_Load restores them
        ' from the session before any button handler runs.
        Session("UpdChk") = gupdchk

        Gamen_Set = True
    End Function
    ''' <summary>
    ''' Normalizes and checks every editable box before a save and returns False if any numeric box
    ''' is bad. Each numeric box is first narrowed with StrConv, so full-width "１２３" becomes "123",
    ''' then tested with this class's IsNumeric. A good value is rewritten with group separators,
    ''' and a bad one is set to "0". Checking continues after a failure, so every bad box is reset.
    ''' The text boxes NN3_110 to NN3_180 only pass through cm.StrCut and are never rejected.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim blnNG As Boolean = False
        Dim strMsg As String = ""
        Dim fcsNG As Control = Nothing
        ' Sql_Update_Set_01 parses the text left here, so this check must pass first. Afterwards,
        ' every editable numeric box holds a formatted whole number.
        NN3_101.Text = Strings.StrConv(NN3_101.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_101.Text) Then
            NN3_101.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_101
            End If
        Else
            ' Reformatting adds separators and rounds fractions, so "1234567" becomes "1,234,567"
            ' and "12.6" becomes "13". The rounded text is what gets saved.
            NN3_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_101.Text))
        End If
        NN3_102.Text = Strings.StrConv(NN3_102.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_102.Text) Then
            ' An empty box also fails TryParse, so a cleared field shows "0" and blocks this save;
            ' pressing 登録ボタン again then saves 0.
            NN3_102.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_102
            End If
        Else
            NN3_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_102.Text))
        End If
        NN3_104.Text = Strings.StrConv(NN3_104.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_104.Text) Then
            NN3_104.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_104
            End If
        Else
            NN3_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_104.Text))
        End If
        NN3_105.Text = Strings.StrConv(NN3_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_105.Text) Then
            NN3_105.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_105
            End If
        Else
            NN3_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_105.Text))
        End If
        ' This box is not checked; its text and MaxLength are passed to cm.StrCut, and the result
        ' replaces the text.
        NN3_110.Text = cm.StrCut(NN3_110.Text, NN3_110.MaxLength)
        NN3_111.Text = Strings.StrConv(NN3_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_111.Text) Then
            NN3_111.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_111
            End If
        Else
            NN3_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_111.Text))
        End If
        NN3_112.Text = Strings.StrConv(NN3_112.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_112.Text) Then
            NN3_112.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_112
            End If
        Else
            NN3_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_112.Text))
        End If
        NN3_114.Text = Strings.StrConv(NN3_114.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_114.Text) Then
            NN3_114.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_114
            End If
        Else
            NN3_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_114.Text))
        End If
        NN3_115.Text = Strings.StrConv(NN3_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_115.Text) Then
            NN3_115.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_115
            End If
        Else
            NN3_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_115.Text))
        End If
        NN3_120.Text = cm.StrCut(NN3_120.Text, NN3_120.MaxLength)
        NN3_121.Text = Strings.StrConv(NN3_121.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_121.Text) Then
            NN3_121.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_121
            End If
        Else
            NN3_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_121.Text))
        End If
        NN3_122.Text = Strings.StrConv(NN3_122.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_122.Text) Then
            NN3_122.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_122
            End If
        Else
            NN3_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_122.Text))
        End If
        NN3_124.Text = Strings.StrConv(NN3_124.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_124.Text) Then
            NN3_124.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_124
            End If
        Else
            NN3_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_124.Text))
        End If
        NN3_125.Text = Strings.StrConv(NN3_125.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_125.Text) Then
            NN3_125.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_125
            End If
        Else
            NN3_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_125.Text))
        End If
        NN3_130.Text = cm.StrCut(NN3_130.Text, NN3_130.MaxLength)
        NN3_131.Text = Strings.StrConv(NN3_131.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_131.Text) Then
            NN3_131.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_131
            End If
        Else
            NN3_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_131.Text))
        End If
        NN3_132.Text = Strings.StrConv(NN3_132.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_132.Text) Then
            NN3_132.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_132
            End If
        Else
            NN3_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_132.Text))
        End If
        NN3_134.Text = Strings.StrConv(NN3_134.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_134.Text) Then
            NN3_134.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_134
            End If
        Else
            NN3_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_134.Text))
        End If
        NN3_135.Text = Strings.StrConv(NN3_135.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_135.Text) Then
            NN3_135.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_135
            End If
        Else
            NN3_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_135.Text))
        End If

        NN3_140.Text = cm.StrCut(NN3_140.Text, NN3_140.MaxLength)
        NN3_141.Text = Strings.StrConv(NN3_141.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_141.Text) Then
            NN3_141.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_141
            End If
        Else
            NN3_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_141.Text))
        End If
        NN3_142.Text = Strings.StrConv(NN3_142.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_142.Text) Then
            NN3_142.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_142
            End If
        Else
            NN3_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_142.Text))
        End If
        NN3_144.Text = Strings.StrConv(NN3_144.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_144.Text) Then
            NN3_144.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_144
            End If
        Else
            NN3_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_144.Text))
        End If
        NN3_145.Text = Strings.StrConv(NN3_145.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_145.Text) Then
            NN3_145.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_145
            End If
        Else
            NN3_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_145.Text))
        End If
        NN3_150.Text = cm.StrCut(NN3_150.Text, NN3_150.MaxLength)
        NN3_151.Text = Strings.StrConv(NN3_151.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_151.Text) Then
            NN3_151.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_151
            End If
        Else
            NN3_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_151.Text))
        End If
        NN3_152.Text = Strings.StrConv(NN3_152.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_152.Text) Then
            NN3_152.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_152
            End If
        Else
            NN3_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_152.Text))
        End If
        NN3_154.Text = Strings.StrConv(NN3_154.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_154.Text) Then
            NN3_154.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_154
            End If
        Else
            NN3_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_154.Text))
        End If
        NN3_155.Text = Strings.StrConv(NN3_155.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_155.Text) Then
            NN3_155.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_155
            End If
        Else
            NN3_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_155.Text))
        End If
        NN3_160.Text = cm.StrCut(NN3_160.Text, NN3_160.MaxLength)
        NN3_161.Text = Strings.StrConv(NN3_161.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_161.Text) Then
            NN3_161.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_161
            End If
        Else
            NN3_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_161.Text))
        End If
        NN3_162.Text = Strings.StrConv(NN3_162.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_162.Text) Then
            NN3_162.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_162
            End If
        Else
            NN3_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_162.Text))
        End If
        NN3_164.Text = Strings.StrConv(NN3_164.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_164.Text) Then
            NN3_164.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_164
            End If
        Else
            NN3_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_164.Text))
        End If
        NN3_165.Text = Strings.StrConv(NN3_165.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_165.Text) Then
            NN3_165.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_165
            End If
        Else
            NN3_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_165.Text))
        End If

        NN3_170.Text = cm.StrCut(NN3_170.Text, NN3_170.MaxLength)
        NN3_171.Text = Strings.StrConv(NN3_171.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_171.Text) Then
            NN3_171.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_171
            End If
        Else
            NN3_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_171.Text))
        End If
        NN3_172.Text = Strings.StrConv(NN3_172.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_172.Text) Then
            NN3_172.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_172
            End If
        Else
            NN3_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_172.Text))
        End If
        NN3_174.Text = Strings.StrConv(NN3_174.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_174.Text) Then
            NN3_174.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_174
            End If
        Else
            NN3_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_174.Text))
        End If
        NN3_175.Text = Strings.StrConv(NN3_175.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_175.Text) Then
            NN3_175.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_175
            End If
        Else
            NN3_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_175.Text))
        End If
        NN3_180.Text = cm.StrCut(NN3_180.Text, NN3_180.MaxLength)
        NN3_181.Text = Strings.StrConv(NN3_181.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_181.Text) Then
            NN3_181.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_181
            End If
        Else
            NN3_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_181.Text))
        End If
        NN3_182.Text = Strings.StrConv(NN3_182.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_182.Text) Then
            NN3_182.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_182
            End If
        Else
            NN3_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_182.Text))
        End If
        NN3_184.Text = Strings.StrConv(NN3_184.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_184.Text) Then
            NN3_184.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_184
            End If
        Else
            NN3_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_184.Text))
        End If
        NN3_185.Text = Strings.StrConv(NN3_185.Text, VbStrConv.Narrow)
        If Not IsNumeric(NN3_185.Text) Then
            NN3_185.Text = CType(0, String)
            If blnNG = False Then
                blnNG = True
                fcsNG = NN3_185
            End If
        Else
            NN3_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_185.Text))
        End If

        ' blnNG is set only by the first failure, so fcsNG points at the first bad box in check
        ' order. If NN3_104 and NN3_152 both fail, NN3_104 gets focus.
        If blnNG = True Then
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            fcsNG.Focus()
            ' Returning False makes 登録ボタン_Click exit before any database work, leaving the reset
            ' texts on screen for correction.
            Gamen_Check = False
        Else
            Gamen_Check = True
        End If
    End Function
    ''' <summary>
    ''' Builds the UPDATE for the same row as Sql_Select_Set and writes every NN3 column, read-only
    ''' ones included. Numeric texts are parsed back with Decimal.Parse, which accepts the group
    ''' separators that Gamen_Check and Gamen_Set added, so "1,234,567" is written as 1234567.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strReturn As String
        strReturn = "UPDATE N03_01 SET "
        ' Decimal.Parse throws on text it cannot read. A passed Gamen_Check, plus Gamen_Set
        ' filling the read-only boxes, is what keeps every box readable here.
        strReturn += " NN3_101 = " & " " & Decimal.Parse(NN3_101.Text).ToString    '空白
        strReturn += ",NN3_102 = " & " " & Decimal.Parse(NN3_102.Text).ToString    '空白
        strReturn += ",NN3_103 = " & " " & Decimal.Parse(NN3_103.Text).ToString    '空白
        strReturn += ",NN3_104 = " & " " & Decimal.Parse(NN3_104.Text).ToString    '空白
        strReturn += ",NN3_105 = " & " " & Decimal.Parse(NN3_105.Text).ToString    '空白

        ' Text columns are passed through cm.SanitizeSQL and wrapped in single quotes, unlike the
        ' numeric ones.
        strReturn += ",NN3_110 = " & "'" & cm.SanitizeSQL(NN3_110.Text) & "'"      '空白
        strReturn += ",NN3_111 = " & " " & Decimal.Parse(NN3_111.Text).ToString    '空白
        strReturn += ",NN3_112 = " & " " & Decimal.Parse(NN3_112.Text).ToString    '空白
        strReturn += ",NN3_113 = " & " " & Decimal.Parse(NN3_113.Text).ToString    '空白
        strReturn += ",NN3_114 = " & " " & Decimal.Parse(NN3_114.Text).ToString    '空白
        strReturn += ",NN3_115 = " & " " & Decimal.Parse(NN3_115.Text).ToString    '空白

        strReturn += ",NN3_120 = " & "'" & cm.SanitizeSQL(NN3_120.Text) & "'"      ''空白
        strReturn += ",NN3_121 = " & " " & Decimal.Parse(NN3_121.Text).ToString    '空白
        strReturn += ",NN3_122 = " & " " & Decimal.Parse(NN3_122.Text).ToString    '空白
        strReturn += ",NN3_123 = " & " " & Decimal.Parse(NN3_123.Text).ToString    '空白
        strReturn += ",NN3_124 = " & " " & Decimal.Parse(NN3_124.Text).ToString    '空白
        strReturn += ",NN3_125 = " & " " & Decimal.Parse(NN3_125.Text).ToString    '空白

        strReturn += ",NN3_130 = " & "'" & cm.SanitizeSQL(NN3_130.Text) & "'"      '空白
        strReturn += ",NN3_131 = " & " " & Decimal.Parse(NN3_131.Text).ToString    '空白
        strReturn += ",NN3_132 = " & " " & Decimal.Parse(NN3_132.Text).ToString    '空白
        strReturn += ",NN3_133 = " & " " & Decimal.Parse(NN3_133.Text).ToString    '空白
        strReturn += ",NN3_134 = " & " " & Decimal.Parse(NN3_134.Text).ToString    '空白
        strReturn += ",NN3_135 = " & " " & Decimal.Parse(NN3_135.Text).ToString    '空白

        strReturn += ",NN3_140 = " & "'" & cm.SanitizeSQL(NN3_140.Text) & "'"      '空白
        strReturn += ",NN3_141 = " & " " & Decimal.Parse(NN3_141.Text).ToString    '空白
        strReturn += ",NN3_142 = " & " " & Decimal.Parse(NN3_142.Text).ToString    '空白
        strReturn += ",NN3_143 = " & " " & Decimal.Parse(NN3_143.Text).ToString    '空白
        strReturn += ",NN3_144 = " & " " & Decimal.Parse(NN3_144.Text).ToString    '空白
        strReturn += ",NN3_145 = " & " " & Decimal.Parse(NN3_145.Text).ToString    '空白

        strReturn += ",NN3_150 = " & "'" & cm.SanitizeSQL(NN3_150.Text) & "'"  '空白
        strReturn += ",NN3_151 = " & " " & Decimal.Parse(NN3_151.Text).ToString    '空白
        strReturn += ",NN3_152 = " & " " & Decimal.Parse(NN3_152.Text).ToString    '空白
        strReturn += ",NN3_153 = " & " " & Decimal.Parse(NN3_153.Text).ToString    '空白
        strReturn += ",NN3_154 = " & " " & Decimal.Parse(NN3_154.Text).ToString    '空白
        strReturn += ",NN3_155 = " & " " & Decimal.Parse(NN3_155.Text).ToString    '空白

        strReturn += ",NN3_160 = " & "'" & cm.SanitizeSQL(NN3_160.Text) & "'"      '空白
        strReturn += ",NN3_161 = " & " " & Decimal.Parse(NN3_161.Text).ToString    '空白
        strReturn += ",NN3_162 = " & " " & Decimal.Parse(NN3_162.Text).ToString    '空白
        strReturn += ",NN3_163 = " & " " & Decimal.Parse(NN3_163.Text).ToString    '空白
        strReturn += ",NN3_164 = " & " " & Decimal.Parse(NN3_164.Text).ToString    '空白
        strReturn += ",NN3_165 = " & " " & Decimal.Parse(NN3_165.Text).ToString    '空白

        strReturn += ",NN3_170 = " & "'" & cm.SanitizeSQL(NN3_170.Text) & "'"      '空白
        strReturn += ",NN3_171 = " & " " & Decimal.Parse(NN3_171.Text).ToString    '空白
        strReturn += ",NN3_172 = " & " " & Decimal.Parse(NN3_172.Text).ToString    '空白
        strReturn += ",NN3_173 = " & " " & Decimal.Parse(NN3_173.Text).ToString    '空白
        strReturn += ",NN3_174 = " & " " & Decimal.Parse(NN3_174.Text).ToString    '空白
        strReturn += ",NN3_175 = " & " " & Decimal.Parse(NN3_175.Text).ToString    '空白

        strReturn += ",NN3_180 = " & "'" & cm.SanitizeSQL(NN3_180.Text) & "'"     '空白
        strReturn += ",NN3_181 = " & " " & Decimal.Parse(NN3_181.Text).ToString    '空白
        strReturn += ",NN3_182 = " & " " & Decimal.Parse(NN3_182.Text).ToString    '空白
        strReturn += ",NN3_183 = " & " " & Decimal.Parse(NN3_183.Text).ToString    '空白
        strReturn += ",NN3_184 = " & " " & Decimal.Parse(NN3_184.Text).ToString    '空白
        strReturn += ",NN3_185 = " & " " & Decimal.Parse(NN3_185.Text).ToString    '空白


        strReturn += ",NN3_191 = " & " " & Decimal.Parse(NN3_191.Text).ToString    '空白
        strReturn += ",NN3_192 = " & " " & Decimal.Parse(NN3_192.Text).ToString    '空白
        strReturn += ",NN3_193 = " & " " & Decimal.Parse(NN3_193.Text).ToString    '空白
        strReturn += ",NN3_194 = " & " " & Decimal.Parse(NN3_194.Text).ToString    '空白
        strReturn += ",NN3_195 = " & " " & Decimal.Parse(NN3_195.Text).ToString    '空白

        ' UPDCHK is set to the new stamp in gupdchk(0), while the WHERE clause below demands the
        ' old one in gupdchk(1). The statement therefore changes nothing if another save wrote the
        ' row first.
        strReturn += ",UPDCHK = '" & gupdchk(0) & "'"

        ' The keys and their text forms match Sql_Select_Set, so both statements address the same
        ' row.
        strReturn += "  where TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & "  and  " & " HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & "  and  " & " TUKI = " & " '" & gﾈﾝｹﾞﾂ & "'" & "  and  " & " 区分 = " & " " & gikbn1 & "  and  " & " DIV = " & " " & gdiv
        ' If there is still no row for these keys, nothing matches here either, so Data_Update
        ' raises its exception and the save rolls back.
        strReturn += " AND UPDCHK = '" & gupdchk(1) & "';"

        Sql_Update_Set_01 = strReturn
    End Function

    ''' <summary>
    ''' Checks the screen, then connects and opens one transaction that covers Data_Update,
    ''' kup.N3更新2 and Data_Set(MyDB). It commits only after all three have finished. On any
    ''' exception it restores the update-check slots, rolls back, logs and shows the exception's
    ''' message.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim MyDB As New OdbcDbIf
        Dim kup As ClsKousin
        ' tmpupdchk(8) has nine slots, matching gupdchk and the count of 9 passed to both
        ' Array.Copy calls.
        Dim tmpupdchk(8) As String
        Dim strPGcode As String = "N03画面01"
        Dim strPgSyoriMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim strMsg As String = ""

        'ヘッダーﾁｪｯｸOK
        If Gamen_Check() = False Then
            Exit Sub
        End If
        ' The copy is taken after Gamen_Check and before any database work, so the Catch can
        ' restore the slots as they were when the click arrived.
        Array.Copy(gupdchk, tmpupdchk, 9)

        Try
            Call MyDB.Connect("kokuho")
            Call MyDB.BeginTransaction()

            'ヘッダの更新
            Call Data_Update(MyDB)

            ' kup is built on the same MyDB that holds the open transaction. The page's keys are
            ' copied into it before N3更新2 runs.
            kup = New ClsKousin(MyDB)
            kup.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kup.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kup.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kup.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kup.gdiv = gdiv
            kup.gikbn1 = gikbn1

            Call kup.N3更新2(gikbn1)
            ' The re-read runs inside the transaction, so the screen, read-only boxes included,
            ' shows the row after Data_Update and kup.N3更新2. gupdchk(1) is reset from the stored
            ' UPDCHK.
            Call Data_Set(MyDB)

            Call MyDB.CommitTransaction()
            ' An empty OnClientClick is the saved flag read by 戻るボタン_Click. It lives in ViewState,
            ' so it lasts through later postbacks of this page. It is cleared after the commit.
            Me.戻るボタン.OnClientClick = ""

            Call JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
            Exit Sub
        Catch ex As Exception
            ' Restores the slots from before the click and empties the pending stamp, so the next
            ' attempt again compares against the UPDCHK read at load. 戻るボタン.OnClientClick keeps
            ' its confirm text on this path, so leaving afterwards takes the cancel branch.
            Array.Copy(tmpupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' The rollback comes after the session is repaired. If the rollback throws, the
            ' Finally block still disconnects.
            Call MyDB.RollbackTransaction()

            Dim client_ip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browsor_info As String = Request.Browser.Browser & Request.Browser.Version
            strMsg = String.Format(cm.ErrorLogMessageFormat, client_ip, Browsor_info, guserid, strPGcode, strPgSyoriMsg, ex.Source, ex.Message)
            Call cm.LogWrite(strMsg)

            ' The user sees the exception's own text here, such as the message Data_Update raises
            ' when no row was updated.
            Call JMsgBox(strPgSyoriMsg, ex.Message)
            Exit Sub

        Finally
            ' Runs after Exit Sub in both the Try and the Catch, so the connection is closed on
            ' every path.
            Call MyDB.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the page. An empty 戻るボタン.OnClientClick means a save committed during this visit, so
    ''' TanClass.TKS画 runs and a plain log line is written. Otherwise the user accepted the confirm
    ''' dialog; the N03_01 row may be deleted and the log line gets （キャンセル）. Either way, the method
    ''' ends with a redirect.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim Msg_Buff As String = "入力処理"
        Dim W_Kbn As Integer = 0
        Dim W_Flg As String = ""
        Dim TanClass As TanClass

        ' gdiv picks the message suffix and the 東単有無表 column read below. A value outside 1 to 4
        ' leaves the plain message and an empty column name.
        Select Case gdiv
            Case 1
                Msg_Buff = Msg_Buff & "　Ｎ表82負なし"
                W_Flg = "FLG22"
            Case 2
                Msg_Buff = Msg_Buff & "　Ｎ表82負あり"
                W_Flg = "FLG23"
            Case 3
                Msg_Buff = Msg_Buff & "　Ｎ表86"
                W_Flg = "FLG24"
            Case 4
                Msg_Buff = Msg_Buff & "　Ｎ表87"
                W_Flg = "FLG25"
        End Select

        ' gikbn1 picks the suffix and W_Kbn, which is 10 plus gikbn1 for the listed values, so 3
        ' gives 13. A gikbn1 of 1, or any other unlisted value, leaves W_Kbn at 0.
        Select Case gikbn1
            Case 0
                Msg_Buff = Msg_Buff & "（全体）"
                W_Kbn = 10
            Case 2
                Msg_Buff = Msg_Buff & "（70一般）"
                W_Kbn = 12
            Case 3
                Msg_Buff = Msg_Buff & "（70現役）"
                W_Kbn = 13
            Case 4
                Msg_Buff = Msg_Buff & "（未就学）"
                W_Kbn = 14
            Case 5
                Msg_Buff = Msg_Buff & "（前高齢）"
                W_Kbn = 15
        End Select

        ' While the text is not empty, the confirm dialog returns false on Cancel and stops the
        ' postback, so reaching the Else branch means the user chose OK.
        If 戻るボタン.OnClientClick = "" Then
            TanClass = New TanClass
            Call TanClass.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", Msg_Buff, "")
        Else
            Dim MyDB As New OdbcDbIf

            ' The delete uses the same five keys as Sql_Select_Set, with TUKI built by the same
            ' Date-to-String conversion, so it targets the row this page showed.
            Dim str As String = "Delete From N03_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            ' The row is deleted only when cm.Refer2 returns 0 for column W_Flg of 東単有無表 under
            ' these filters; any other result keeps the row. DIV in this filter is W_Kbn, derived
            ' from gikbn1, while the delete's DIV is gdiv.
            If cm.Refer2("東単有無表", W_Flg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " And DIV = " & W_Kbn, "") = 0 Then
                ' The delete runs on its own connection with no transaction, and the Finally block
                ' disconnects and disposes it even if ExecuteSql5 throws.
                Try
                    MyDB.Connect("kokuho")
                    ' The result is not used, so zero matching rows raises no error here.
                    Call MyDB.ExecuteSql5(str, -1)
                Finally
                    Call MyDB.Disconnect()
                    Call MyDB.Dispose()
                End Try
            End If

            ' This log line is written whether or not the delete ran.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", Msg_Buff & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TKMENU.aspx; otherwise gmenu, as it came from the session
        ' Param, is used as the URL.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim objRandom As New System.Random()
        'キーはランダムにしておく
        Dim CallKey As Integer = objRandom.Next(99999)
        Const csWinPram As String = "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750"

        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & CallKey.ToString("00000"),
                                          "<script type='text/javascript'>" &
                                          "window.open('" & pName & "','" &
                                          pTitle & "','" & csWinPram &
                                          "')" &
                                          "</script>")
    End Sub
    ''' <summary>
    ''' Shows an alert by registering a client script block under the fixed key "Mess1". ASP.NET
    ''' keeps only the first block registered for a type and key, so only the first JMsgBox of a
    ''' request appears. pMsg2 has CR, LF, single and double quotes removed before it goes inside
    ''' alert('...'), so "it's" becomes "its". "\n" puts pMsg2 on the line below pMsg1.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")   'Chr(34) -> "',CrLfは削除
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>" & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " & "</script>")
    End Sub

End Class
End Namespace
