' Edits one N03_01 row, picked by prefecture code, insurer code, month, 区分 and DIV from the
' session's Param structure, through a page of text boxes. On first load Page_Load fills the
' headings and calls Data_Set. Data_Set runs the Sql_Select_Set query and passes the first row to
' Gamen_Set, which fills the boxes and stores the row's UPDCHK stamp in gupdchk and
' Session("UpdChk"). On save, Gamen_Check normalizes and checks the editable numbers. Data_Update
' then writes them with an UPDATE that must match the stored stamp, ClsKousin.N3更新2 runs in the
' same transaction, and Data_Set rereads the row before the commit. The back button either
' finishes through TanClass.TKS画 or, when nothing was saved, may delete the row before going back
' to the menu.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Web
Imports KLTAN13.ClsCommon
Imports System.Data.Odbc

Namespace KLTAN13
Public Class N03画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' TryParse with no style argument uses NumberStyles.Number, the same style as
        ' Decimal.Parse(String). So "12,345" and "-5" pass, while "" and "abc" return False.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' The fields from guserid through gskbn3 are copied again from the session Param in every
    ''' Page_Load. A new page instance serves each request, and none of them is kept in view state.
    ''' </summary>
    Dim guserid As String                       'ユーザーID
    ''' <summary>
    ''' Prefecture code. In TCD.Text it is padded to two digits (7 gives "07"); in the SQL text it
    ''' is written without padding.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Insurer code. It is padded to three digits for HCD.Text (5 gives "005") and written without
    ''' padding in the SQL text.
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Target month. Its text form is compared with TUKI in the select, the update and the
    ''' back-button delete, and it is passed to cm.GetWareki for the month headings.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date                      '値渡し用
    ''' <summary>
    ''' Fiscal-year date. Only its year part and its cm.GetWareki text are used on this page.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date                       '値渡し用
    ''' <summary>
    ''' gdiv picks the heading text in Page_Load, the DIV key in every SQL statement, and the flag
    ''' column checked by 戻るボタン_Click.
    ''' </summary>
    Private gdiv As Integer
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 is the 区分 key in the SQL text, the argument for 区分名, and it picks sTukikan in
    ''' 戻るボタン_Click.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Built as the year of gﾈﾝﾄﾞ, then the year and month of gﾈﾝｹﾞﾂ, then the padded codes. For
    ''' example, codes 7 and 5 with div 2 end the key with "07" &amp; "005" &amp; "02".
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Nine stamp slots. Slot 0 holds the stamp the current save is writing and is empty otherwise.
    ''' Slot 1 holds the UPDCHK value last read or written by this page, which the UPDATE requires
    ''' to be unchanged. The other slots are only copied.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' ClsCommon instance whose Refer, Refer2, GetWareki, StrCut, SanitizeSQL, Log_Put and LogWrite
    ''' this page calls.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Stays Nothing until Page_Load reads Session("Param").
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without Param no row key is known. The single-argument Response.Redirect ends the
        ' request, so the copies below are not reached.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session value is assigned through late conversion to the structure type.
            pm = Session("Param")
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = (pm.gﾈﾝｹﾞﾂ)
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' The key mixes formats: "yyyy" keeps only the fiscal year, and "d2"/"d3" pad with zeros,
        ' so 7 becomes "07" and 5 becomes "005".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' The stamps are restored here, before any click handler runs. This lets 登録ボタン_Click match
        ' the UPDCHK read on an earlier request; without it slot 1 would stay empty and the UPDATE
        ' would compare UPDCHK with an empty string.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' This block runs only on the first request. The read-only flags, visibility, attributes
        ' and texts it sets are carried in view state across postbacks.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' The DIV box is hidden and locked; the DIV value in SQL comes from gdiv, not from
            ' this box.
            DIV.ReadOnly = True
            DIV.Visible = False
            明細表題区分１.Visible = False
            明細表題区分２.Visible = False
            ' The x03 box of each row and the boxes 191–195 are locked. Gamen_Set fills them,
            ' Gamen_Check leaves them as they are, and Sql_Update_Set_01 parses their displayed
            ' text back into numbers.
            NN3_103.ReadOnly = True
            NN3_113.ReadOnly = True
            NN3_123.ReadOnly = True
            NN3_133.ReadOnly = True
            NN3_143.ReadOnly = True
            NN3_153.ReadOnly = True
            NN3_163.ReadOnly = True
            NN3_173.ReadOnly = True
            NN3_183.ReadOnly = True

            NN3_191.ReadOnly = True
            NN3_192.ReadOnly = True
            NN3_193.ReadOnly = True
            NN3_194.ReadOnly = True
            NN3_195.ReadOnly = True

            ' Selecting all text on focus lets a typed value replace the whole entry, including
            ' its grouping commas.
            DIV.Attributes.Add("onfocus", "this.select();")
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

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & "　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" + gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "大気汚染関連疾病（法制番号８２　自己負担なし）",
                              If(gdiv = 2, "大気汚染関連疾病（法制番号８２　自己負担あり）",
                              If(gdiv = 3, "Ｃ型ウイルス肝炎（法制番号８６）",
                              If(gdiv = 4, "妊娠中毒症（法制番号８７）　　　",
                              " "))))
            区分名.Text = cm.区分名表示1(gikbn1)
            明細表題区分２.Text = If(gdiv = 3, "（法制番号８５：Ｂ型・Ｃ型ウイルス肝炎経過措置含む）", " ")
            明細表題区分.Text = 明細表題区分１.Text.Substring(0, 明細表題区分１.Text.Length) & 明細表題区分２.Text
            ' Padded to two digits, e.g. 7 gives "07". The Refer condition below is built from
            ' this padded text.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The condition text becomes "TCD = 07" for code 7, with the number written without
            ' quotes.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' HNM.Text is reused later as the insurer name in the Log_Put calls of 戻るボタン_Click.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            '画面初期データセット
            Data_Set()
            'textbox初期Focusセット
            For Each Ctlist In Page.Controls
                ' Only two levels of the control tree are scanned, the page's children and their
                ' children. The type name must equal TextBox exactly, so derived box types and
                ' boxes nested deeper are skipped.
                For Each CtText In Ctlist.Controls
                    If CtText.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If CtText.Visible = True And CtText.ReadOnly = False Then
                            CtText.Focus()
                            ' Exit For leaves only the inner loop. A later top-level control that
                            ' holds such a box calls Focus again.
                            Exit For
                        End If
                    End If
                Next
            Next Ctlist
        End If

    End Sub

    ''' <summary>
    ''' Uses its own connection for the first load. Any failure is shown through JMsgBox and the
    ''' function returns False instead of throwing, so the page still renders. With no matching row,
    ''' the boxes keep their markup values and gupdchk keeps what the session held.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim sql As String = ""      'SQL Select
        Dim Cn As OdbcDbIf = New OdbcDbIf
        Dim rtn As Boolean = False

        sql = Sql_Select_Set()
        Try
            Cn.Connect("kokuho")
            Rs = Cn.ExecuteSql2(sql)
            ' Only the first matching row is read; the five key conditions are expected to select
            ' one row.
            If Rs.HasRows Then
                Rs.Read()
                Gamen_Set(Rs)
            End If
            rtn = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The Finally block closes the connection and disposes the reader on both the success
            ' and the error path.
            Cn.Disconnect()
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Runs on the caller's open connection and transaction, and opens or closes nothing itself.
    ''' Errors are logged with the client address and browser and then rethrown, so 登録ボタン_Click
    ''' rolls back the whole save.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim sql As String = ""                              'SQL Select
        Dim rtn As Boolean = False                          'メソッドの戻り値
        Dim method_name As String = MethodBase.GetCurrentMethod.Name

        sql = Sql_Select_Set()
        Try
            Rs = db.ExecuteSql2(sql)
            If Rs.HasRows Then
                Rs.Read()
                Gamen_Set(Rs)
            End If
            ' The reader is disposed before the caller issues its next command on the same
            ' connection.
            Rs.Dispose()
            rtn = True
        Catch ex As Exception
            If Rs IsNot Nothing Then Rs.Dispose()
            Dim IPAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim BrowserInfo As String = Request.Browser.Browser + Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, BrowserInfo, guserid, "N03画面02", method_name, ex.Source, ex.Message))
            ' Rethrowing hands the failure to 登録ボタン_Click's catch, which restores the stamps and
            ' rolls back.
            Throw ex
        End Try
        Return rtn
    End Function

    '-------------------------------------------------------------------------------
    '   更新処理
    '-------------------------------------------------------------------------------
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        ' Writes the edited boxes under an optimistic check: the UPDATE matches only while UPDCHK
        ' still holds gupdchk(1), and it writes the new stamp from gupdchk(0).
        Dim up_sql As String = ""
        Dim rtn As Boolean = False                          'メソッドの戻り値
        Dim method_name As String = MethodBase.GetCurrentMethod.Name
        ' The clock is read once so that the date, the time and the millisecond in the stamp come
        ' from the same instant.
        Dim t1 As Date = Date.Now

        ' "yyyy/MM/dd HH:mm:ss" is 19 characters, and the millisecond follows without padding. For
        ' millisecond 457 the text ends in ":ss457"; for millisecond 5 it ends in ":ss5".
        gupdchk(0) = t1.ToString("yyyy/MM/dd HH:mm:ss") & t1.Millisecond
        ' Keeps 20 characters, so only the first millisecond digit remains: 457 becomes "4" and 5
        ' stays "5".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            up_sql = Sql_Update_Set_01()
            ' ExecuteSql5's result is used as the count of rows changed.
            Dim recCount As Integer = db.ExecuteSql5(up_sql)
            ' Zero rows means the stamp in the table no longer equals gupdchk(1), or the row is
            ' gone. The exception carries the message shown to the user by 登録ボタン_Click.
            If recCount = 0 Then
                Throw New Exception("他のユーザが処理しました。" & "メニューに戻ってください。")
            End If
            ' From here on, the written stamp is the one the next save must match. The session is
            ' updated before the commit, so 登録ボタン_Click restores its copy if a later step fails.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            rtn = True

        Catch ex As Exception
            Dim IPAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim BrowserInfo As String = Request.Browser.Browser + Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, BrowserInfo, guserid, "N03画面02", method_name, ex.Source, ex.Message))
            Throw ex
        End Try
        Return rtn
    End Function
    '-------------------------------------------------------------------------------
    '   SQL文生成
    '-------------------------------------------------------------------------------
    Private Function Sql_Select_Set() As String
        ' The tb1_ aliases are the names Gamen_Set reads. A column renamed or removed here must
        ' change there too, or Rd.Item throws.
        Dim str As String = ""
        'SQL Select 

        str = "select "
        str += " tb1.NENDO as tb1_NENDO"
        str += ",tb1.DIV as tb1_DIV"
        str += ",tb1.区分 as tb1_区分"
        str += ",tb1.TCD as tb1_TCD"
        str += ",tb1.HCD as tb1_HCD"

        str += ",tb1.NN3_101 as tb1_NN3_101"
        str += ",tb1.NN3_102 as tb1_NN3_102"
        str += ",tb1.NN3_104 as tb1_NN3_104"
        str += ",tb1.NN3_105 as tb1_NN3_105"

        str += ",tb1.NN3_111 as tb1_NN3_111"
        str += ",tb1.NN3_112 as tb1_NN3_112"
        str += ",tb1.NN3_114 as tb1_NN3_114"
        str += ",tb1.NN3_115 as tb1_NN3_115"

        str += ",tb1.NN3_121 as tb1_NN3_121"
        str += ",tb1.NN3_122 as tb1_NN3_122"
        str += ",tb1.NN3_124 as tb1_NN3_124"
        str += ",tb1.NN3_125 as tb1_NN3_125"

        str += ",tb1.NN3_131 as tb1_NN3_131"
        str += ",tb1.NN3_132 as tb1_NN3_132"
        str += ",tb1.NN3_134 as tb1_NN3_134"
        str += ",tb1.NN3_135 as tb1_NN3_135"

        str += ",tb1.NN3_141 as tb1_NN3_141"
        str += ",tb1.NN3_142 as tb1_NN3_142"
        str += ",tb1.NN3_144 as tb1_NN3_144"
        str += ",tb1.NN3_145 as tb1_NN3_145"

        str += ",tb1.NN3_151 as tb1_NN3_151"
        str += ",tb1.NN3_152 as tb1_NN3_152"
        str += ",tb1.NN3_154 as tb1_NN3_154"
        str += ",tb1.NN3_155 as tb1_NN3_155"

        str += ",tb1.NN3_161 as tb1_NN3_161"
        str += ",tb1.NN3_162 as tb1_NN3_162"
        str += ",tb1.NN3_164 as tb1_NN3_164"
        str += ",tb1.NN3_165 as tb1_NN3_165"

        str += ",tb1.NN3_171 as tb1_NN3_171"
        str += ",tb1.NN3_172 as tb1_NN3_172"
        str += ",tb1.NN3_174 as tb1_NN3_174"
        str += ",tb1.NN3_175 as tb1_NN3_175"

        str += ",tb1.NN3_181 as tb1_NN3_181"
        str += ",tb1.NN3_182 as tb1_NN3_182"
        str += ",tb1.NN3_184 as tb1_NN3_184"
        str += ",tb1.NN3_185 as tb1_NN3_185"

        str += ",tb1.NN3_120 as tb1_NN3_120"
        str += ",tb1.NN3_130 as tb1_NN3_130"
        str += ",tb1.NN3_140 as tb1_NN3_140"
        str += ",tb1.NN3_150 as tb1_NN3_150"
        str += ",tb1.NN3_160 as tb1_NN3_160"
        str += ",tb1.NN3_170 as tb1_NN3_170"
        str += ",tb1.NN3_180 as tb1_NN3_180"
        str += ",tb1.NN3_110 as tb1_NN3_110"

        str += ",tb1.NN3_103 as tb1_NN3_103"
        str += ",tb1.NN3_113 as tb1_NN3_113"
        str += ",tb1.NN3_123 as tb1_NN3_123"
        str += ",tb1.NN3_133 as tb1_NN3_133"
        str += ",tb1.NN3_143 as tb1_NN3_143"
        str += ",tb1.NN3_153 as tb1_NN3_153"
        str += ",tb1.NN3_163 as tb1_NN3_163"
        str += ",tb1.NN3_173 as tb1_NN3_173"
        str += ",tb1.NN3_183 as tb1_NN3_183"

        str += ",tb1.NN3_191 as tb1_NN3_191"
        str += ",tb1.NN3_192 as tb1_NN3_192"
        str += ",tb1.NN3_193 as tb1_NN3_193"
        str += ",tb1.NN3_194 as tb1_NN3_194"
        str += ",tb1.NN3_195 as tb1_NN3_195"

        ' UPDCHK is read so that Gamen_Set can store it in gupdchk(1) for the next UPDATE.
        str += ",tb1.UPDCHK as tb1_UPDCHK"

        str += " from N03_01 as tb1"

        ' These five keys also appear in Sql_Update_Set_01 and in the back-button delete. All
        ' three must stay identical to address the same row.
        str += ("  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
        str += ("  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString())
        ' The month is turned into text by VB's default Date-to-String conversion inside the
        ' quotes. The update and the delete build it the same way.
        str += ("  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'")
        str += ("  and  tb1.区分 =  " & gikbn1)
        str += (" And tb1.DIV = " & gdiv)
        str += ";"

        Return str
    End Function

    '-------------------------------------------------------------------------------
    '   画面転送処理
    '-------------------------------------------------------------------------------
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' A DBNull number shows as "0" so that Gamen_Check and Decimal.Parse later have a number.
        ' Both format patterns print the integer part grouped by thousands and round any fraction:
        ' 1234567 gives "1,234,567" and 12.6 gives "13".
        NN3_101.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_101")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_101")), "0")
        NN3_102.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_102")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_102")), "0")
        NN3_103.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_103")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_103")), "0")
        NN3_104.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_104")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_104")), "0")
        NN3_105.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_105")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_105")), "0")
        ' The x10…x80 text columns are copied unformatted, and DBNull gives an empty box.
        NN3_110.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_110")), Rd.Item("tb1_NN3_110"), "")
        NN3_111.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_111")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_111")), "0")
        NN3_112.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_112")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_112")), "0")
        NN3_113.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_113")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_113")), "0")
        NN3_114.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_114")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_114")), "0")
        NN3_115.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_115")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_115")), "0")

        NN3_120.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_120")), Rd.Item("tb1_NN3_120"), "")
        NN3_121.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_121")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_121")), "0")
        NN3_122.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_122")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_122")), "0")
        NN3_123.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_123")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_123")), "0")
        NN3_124.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_124")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_124")), "0")
        NN3_125.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_125")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_125")), "0")
        NN3_130.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_130")), Rd.Item("tb1_NN3_130"), "")
        NN3_131.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_131")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_131")), "0")
        NN3_132.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_132")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_132")), "0")
        NN3_133.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_133")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_133")), "0")
        NN3_134.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_134")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_134")), "0")
        NN3_135.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_135")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_135")), "0")
        NN3_140.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_140")), Rd.Item("tb1_NN3_140"), "")
        NN3_141.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_141")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_141")), "0")
        NN3_142.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_142")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_142")), "0")
        NN3_143.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_143")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_143")), "0")
        NN3_144.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_144")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_144")), "0")
        NN3_145.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_145")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_145")), "0")
        NN3_150.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_150")), Rd.Item("tb1_NN3_150"), "")
        NN3_151.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_151")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_151")), "0")
        NN3_152.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_152")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_152")), "0")
        NN3_153.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_153")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_153")), "0")
        NN3_154.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_154")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_154")), "0")
        NN3_155.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_155")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_155")), "0")
        NN3_160.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_160")), Rd.Item("tb1_NN3_160"), "")
        NN3_161.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_161")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_161")), "0")
        NN3_162.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_162")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_162")), "0")
        NN3_163.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_163")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_163")), "0")
        NN3_164.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_164")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_164")), "0")
        NN3_165.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_165")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_165")), "0")
        NN3_170.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_170")), Rd.Item("tb1_NN3_170"), "")
        NN3_171.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_171")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_171")), "0")
        NN3_172.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_172")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_172")), "0")
        NN3_173.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_173")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_173")), "0")
        NN3_174.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_174")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_174")), "0")
        NN3_175.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_175")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_175")), "0")
        NN3_180.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_180")), Rd.Item("tb1_NN3_180"), "")
        NN3_181.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_181")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_181")), "0")
        NN3_182.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_182")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_182")), "0")
        NN3_183.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_183")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_183")), "0")
        NN3_184.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_184")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_184")), "0")
        NN3_185.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_185")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_185")), "0")

        NN3_191.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_191")), String.Format("{0:###,###,##0}", Rd.Item("tb1_NN3_191")), "0")
        NN3_192.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_192")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_192")), "0")
        NN3_193.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_193")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_193")), "0")
        NN3_194.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_194")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_194")), "0")
        NN3_195.Text = IIf(Not IsDBNull(Rd.Item("tb1_NN3_195")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_NN3_195")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        ' Clearing slot 0 marks that no save is pending. Slot 1 takes the row's stamp, so the next
        ' UPDATE succeeds only if nobody changed the row after this read.
        gupdchk(0) = ""
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True

    End Function

    ''' <summary>
    ''' For each editable number box, StrConv turns full-width characters into narrow ones, the
    ''' class's IsNumeric checks the result, and a valid value is rewritten in grouped form. For
    ''' example, "１２３４５" becomes "12345" and then "12,345". A failing box is set to "0" and the
    ''' first failing box is kept for focus. The text boxes go through cm.StrCut with their
    ''' MaxLength.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim nf1 As Boolean = False              '誤りフラグ
        Dim ntxt1 As TextBox = Nothing

        NN3_101.Text = StrConv(NN3_101.Text, vbNarrow)
        If Not IsNumeric(NN3_101.Text) Then
            ' Assigning the integer 0 stores the text "0". The pass continues, so every box is
            ' normalized in one call.
            NN3_101.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_101
            End If
        Else
            ' The grouped text still parses later: "12,345" gives 12345 in Sql_Update_Set_01. A
            ' fraction is rounded here, so "12.6" becomes "13", and 13 is the value stored.
            NN3_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_101.Text))
        End If

        NN3_102.Text = StrConv(NN3_102.Text, vbNarrow)
        If Not IsNumeric(NN3_102.Text) Then
            NN3_102.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_102
            End If
        Else
            NN3_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_102.Text))
        End If
        NN3_104.Text = StrConv(NN3_104.Text, vbNarrow)
        If Not IsNumeric(NN3_104.Text) Then
            NN3_104.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_104
            End If
        Else
            NN3_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_104.Text))
        End If
        NN3_105.Text = StrConv(NN3_105.Text, vbNarrow)
        If Not IsNumeric(NN3_105.Text) Then
            NN3_105.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_105
            End If
        Else
            NN3_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_105.Text))
        End If

        ' The free-text box of this row goes through cm.StrCut with its own MaxLength before
        ' Sql_Update_Set_01 quotes it.
        NN3_110.Text = cm.StrCut(NN3_110.Text, NN3_110.MaxLength)

        NN3_111.Text = StrConv(NN3_111.Text, vbNarrow)
        If Not IsNumeric(NN3_111.Text) Then
            NN3_111.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_111
            End If
        Else
            NN3_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_111.Text))
        End If

        NN3_112.Text = StrConv(NN3_112.Text, vbNarrow)
        If Not IsNumeric(NN3_112.Text) Then
            NN3_112.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_112
            End If
        Else
            NN3_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_112.Text))
        End If
        NN3_114.Text = StrConv(NN3_114.Text, vbNarrow)
        If Not IsNumeric(NN3_114.Text) Then
            NN3_114.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_114
            End If
        Else
            NN3_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_114.Text))
        End If
        NN3_115.Text = StrConv(NN3_115.Text, vbNarrow)
        If Not IsNumeric(NN3_115.Text) Then
            NN3_115.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_115
            End If
        Else
            NN3_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_115.Text))
        End If

        NN3_120.Text = cm.StrCut(NN3_120.Text, NN3_120.MaxLength)

        NN3_121.Text = StrConv(NN3_121.Text, vbNarrow)
        If Not IsNumeric(NN3_121.Text) Then
            NN3_121.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_121
            End If
        Else
            NN3_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_121.Text))
        End If
        NN3_122.Text = StrConv(NN3_122.Text, vbNarrow)
        If Not IsNumeric(NN3_122.Text) Then
            NN3_122.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_122
            End If
        Else
            NN3_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_122.Text))
        End If
        NN3_124.Text = StrConv(NN3_124.Text, vbNarrow)
        If Not IsNumeric(NN3_124.Text) Then
            NN3_124.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_124
            End If
        Else
            NN3_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_124.Text))
        End If
        NN3_125.Text = StrConv(NN3_125.Text, vbNarrow)
        If Not IsNumeric(NN3_125.Text) Then
            NN3_125.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_125
            End If
        Else
            NN3_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_125.Text))
        End If

        NN3_130.Text = cm.StrCut(NN3_130.Text, NN3_130.MaxLength)

        NN3_131.Text = StrConv(NN3_131.Text, vbNarrow)
        If Not IsNumeric(NN3_131.Text) Then
            NN3_131.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_131
            End If
        Else
            NN3_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_131.Text))
        End If
        NN3_132.Text = StrConv(NN3_132.Text, vbNarrow)
        If Not IsNumeric(NN3_132.Text) Then
            NN3_132.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_132
            End If
        Else
            NN3_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_132.Text))
        End If
        NN3_134.Text = StrConv(NN3_134.Text, vbNarrow)
        If Not IsNumeric(NN3_134.Text) Then
            NN3_134.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_134
            End If
        Else
            NN3_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_134.Text))
        End If
        NN3_135.Text = StrConv(NN3_135.Text, vbNarrow)
        If Not IsNumeric(NN3_135.Text) Then
            NN3_135.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_135
            End If
        Else
            NN3_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_135.Text))
        End If

        NN3_140.Text = cm.StrCut(NN3_140.Text, NN3_140.MaxLength)

        NN3_141.Text = StrConv(NN3_141.Text, vbNarrow)
        If Not IsNumeric(NN3_141.Text) Then
            NN3_141.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_141
            End If
        Else
            NN3_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_141.Text))
        End If
        NN3_142.Text = StrConv(NN3_142.Text, vbNarrow)
        If Not IsNumeric(NN3_142.Text) Then
            NN3_142.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_142
            End If
        Else
            NN3_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_142.Text))
        End If
        NN3_144.Text = StrConv(NN3_144.Text, vbNarrow)
        If Not IsNumeric(NN3_144.Text) Then
            NN3_144.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_144
            End If
        Else
            NN3_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_144.Text))
        End If
        NN3_145.Text = StrConv(NN3_145.Text, vbNarrow)
        If Not IsNumeric(NN3_145.Text) Then
            NN3_145.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_145
            End If
        Else
            NN3_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_145.Text))
        End If

        NN3_150.Text = cm.StrCut(NN3_150.Text, NN3_150.MaxLength)

        NN3_151.Text = StrConv(NN3_151.Text, vbNarrow)
        If Not IsNumeric(NN3_151.Text) Then
            NN3_151.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_151
            End If
        Else
            NN3_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_151.Text))
        End If
        NN3_152.Text = StrConv(NN3_152.Text, vbNarrow)
        If Not IsNumeric(NN3_152.Text) Then
            NN3_152.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_152
            End If
        Else
            NN3_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_152.Text))
        End If
        NN3_154.Text = StrConv(NN3_154.Text, vbNarrow)
        If Not IsNumeric(NN3_154.Text) Then
            NN3_154.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_154
            End If
        Else
            NN3_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_154.Text))
        End If
        NN3_155.Text = StrConv(NN3_155.Text, vbNarrow)
        If Not IsNumeric(NN3_155.Text) Then
            NN3_155.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_155
            End If
        Else
            NN3_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_155.Text))
        End If

        NN3_160.Text = cm.StrCut(NN3_160.Text, NN3_160.MaxLength)

        NN3_161.Text = StrConv(NN3_161.Text, vbNarrow)
        If Not IsNumeric(NN3_161.Text) Then
            NN3_161.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_161
            End If
        Else
            NN3_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_161.Text))
        End If
        NN3_162.Text = StrConv(NN3_162.Text, vbNarrow)
        If Not IsNumeric(NN3_162.Text) Then
            NN3_162.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_162
            End If
        Else
            NN3_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_162.Text))
        End If
        NN3_164.Text = StrConv(NN3_164.Text, vbNarrow)
        If Not IsNumeric(NN3_164.Text) Then
            NN3_164.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_164
            End If
        Else
            NN3_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_164.Text))
        End If
        NN3_165.Text = StrConv(NN3_165.Text, vbNarrow)
        If Not IsNumeric(NN3_165.Text) Then
            NN3_165.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_165
            End If
        Else
            NN3_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_165.Text))
        End If

        NN3_170.Text = cm.StrCut(NN3_170.Text, NN3_170.MaxLength)

        NN3_171.Text = StrConv(NN3_171.Text, vbNarrow)
        If Not IsNumeric(NN3_171.Text) Then
            NN3_171.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_171
            End If
        Else
            NN3_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_171.Text))
        End If
        NN3_172.Text = StrConv(NN3_172.Text, vbNarrow)
        If Not IsNumeric(NN3_172.Text) Then
            NN3_172.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_172
            End If
        Else
            NN3_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_172.Text))
        End If
        NN3_174.Text = StrConv(NN3_174.Text, vbNarrow)
        If Not IsNumeric(NN3_174.Text) Then
            NN3_174.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_174
            End If
        Else
            NN3_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_174.Text))
        End If
        NN3_175.Text = StrConv(NN3_175.Text, vbNarrow)
        If Not IsNumeric(NN3_175.Text) Then
            NN3_175.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_175
            End If
        Else
            NN3_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_175.Text))
        End If

        NN3_180.Text = cm.StrCut(NN3_180.Text, NN3_180.MaxLength)

        NN3_181.Text = StrConv(NN3_181.Text, vbNarrow)
        If Not IsNumeric(NN3_181.Text) Then
            NN3_181.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_181
            End If
        Else
            NN3_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN3_181.Text))
        End If
        NN3_182.Text = StrConv(NN3_182.Text, vbNarrow)
        If Not IsNumeric(NN3_182.Text) Then
            NN3_182.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_182
            End If
        Else
            NN3_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_182.Text))
        End If
        NN3_184.Text = StrConv(NN3_184.Text, vbNarrow)
        If Not IsNumeric(NN3_184.Text) Then
            NN3_184.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_184
            End If
        Else
            NN3_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_184.Text))
        End If
        NN3_185.Text = StrConv(NN3_185.Text, vbNarrow)
        If Not IsNumeric(NN3_185.Text) Then
            NN3_185.Text = 0
            If Not nf1 Then
                nf1 = True
                ntxt1 = NN3_185
            End If
        Else
            NN3_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN3_185.Text))
        End If

        '本文エラー有り
        If nf1 Then
            ' Only the first failing box, in the order checked above, gets the focus. The message
            ' is registered through JMsgBox and shows when the page returns.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ntxt1.Focus()
            Gamen_Check = False
            Exit Function
        End If

        ' Reached only when every checked box held a number, so each one now holds grouped numeric
        ' text.
        Gamen_Check = True

    End Function
    ''' <summary>
    ''' Depends on Gamen_Check having run first. Decimal.Parse throws on any text it cannot read,
    ''' and Data_Update then logs and rethrows that exception.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim str As String = ""

        str = "UPDATE N03_01 SET "
        ' Parsing and re-printing drops the grouping, so "1,234" is written as 1234 and no commas
        ' reach the SQL text.
        str += " NN3_101 =  " & Decimal.Parse(NN3_101.Text).ToString()
        str += ",NN3_102 =  " & Decimal.Parse(NN3_102.Text).ToString()
        str += ",NN3_103 =  " & Decimal.Parse(NN3_103.Text).ToString()
        str += ",NN3_104 =  " & Decimal.Parse(NN3_104.Text).ToString()
        str += ",NN3_105 =  " & Decimal.Parse(NN3_105.Text).ToString()

        ' The text columns go through cm.SanitizeSQL and are wrapped in single quotes; the numeric
        ' columns are written without quotes.
        str += ",NN3_110 = '" & cm.SanitizeSQL(NN3_110.Text) & "'"
        str += ",NN3_111 =  " & Decimal.Parse(NN3_111.Text).ToString()
        str += ",NN3_112 =  " & Decimal.Parse(NN3_112.Text).ToString()
        str += ",NN3_113 =  " & Decimal.Parse(NN3_113.Text).ToString()
        str += ",NN3_114 =  " & Decimal.Parse(NN3_114.Text).ToString()
        str += ",NN3_115 =  " & Decimal.Parse(NN3_115.Text).ToString()

        str += ",NN3_120 = '" & cm.SanitizeSQL(NN3_120.Text) & "'"
        str += ",NN3_121 =  " & Decimal.Parse(NN3_121.Text).ToString()
        str += ",NN3_122 =  " & Decimal.Parse(NN3_122.Text).ToString()
        str += ",NN3_123 =  " & Decimal.Parse(NN3_123.Text).ToString()
        str += ",NN3_124 =  " & Decimal.Parse(NN3_124.Text).ToString()
        str += ",NN3_125 =  " & Decimal.Parse(NN3_125.Text).ToString()

        str += ",NN3_130 = '" & cm.SanitizeSQL(NN3_130.Text) & "'"
        str += ",NN3_131 =  " & Decimal.Parse(NN3_131.Text).ToString()
        str += ",NN3_132 =  " & Decimal.Parse(NN3_132.Text).ToString()
        str += ",NN3_133 =  " & Decimal.Parse(NN3_133.Text).ToString()
        str += ",NN3_134 =  " & Decimal.Parse(NN3_134.Text).ToString()
        str += ",NN3_135 =  " & Decimal.Parse(NN3_135.Text).ToString()

        str += ",NN3_140 = '" & cm.SanitizeSQL(NN3_140.Text) & "'"
        str += ",NN3_141 =  " & Decimal.Parse(NN3_141.Text).ToString()
        str += ",NN3_142 =  " & Decimal.Parse(NN3_142.Text).ToString()
        str += ",NN3_143 =  " & Decimal.Parse(NN3_143.Text).ToString()
        str += ",NN3_144 =  " & Decimal.Parse(NN3_144.Text).ToString()
        str += ",NN3_145 =  " & Decimal.Parse(NN3_145.Text).ToString()

        str += ",NN3_150 = '" & cm.SanitizeSQL(NN3_150.Text) & "'"
        str += ",NN3_151 =  " & Decimal.Parse(NN3_151.Text).ToString()
        str += ",NN3_152 =  " & Decimal.Parse(NN3_152.Text).ToString()
        str += ",NN3_153 =  " & Decimal.Parse(NN3_153.Text).ToString()
        str += ",NN3_154 =  " & Decimal.Parse(NN3_154.Text).ToString()
        str += ",NN3_155 =  " & Decimal.Parse(NN3_155.Text).ToString()

        str += ",NN3_160 = '" & cm.SanitizeSQL(NN3_160.Text) & "'"
        str += ",NN3_161 =  " & Decimal.Parse(NN3_161.Text).ToString()
        str += ",NN3_162 =  " & Decimal.Parse(NN3_162.Text).ToString()
        str += ",NN3_163 =  " & Decimal.Parse(NN3_163.Text).ToString()
        str += ",NN3_164 =  " & Decimal.Parse(NN3_164.Text).ToString()
        str += ",NN3_165 =  " & Decimal.Parse(NN3_165.Text).ToString()

        str += ",NN3_170 = '" & cm.SanitizeSQL(NN3_170.Text) & "'"
        str += ",NN3_171 =  " & Decimal.Parse(NN3_171.Text).ToString()
        str += ",NN3_172 =  " & Decimal.Parse(NN3_172.Text).ToString()
        str += ",NN3_173 =  " & Decimal.Parse(NN3_173.Text).ToString()
        str += ",NN3_174 =  " & Decimal.Parse(NN3_174.Text).ToString()
        str += ",NN3_175 =  " & Decimal.Parse(NN3_175.Text).ToString()

        str += ",NN3_180 = '" & cm.SanitizeSQL(NN3_180.Text) & "'"
        str += ",NN3_181 =  " & Decimal.Parse(NN3_181.Text).ToString()
        str += ",NN3_182 =  " & Decimal.Parse(NN3_182.Text).ToString()
        str += ",NN3_183 =  " & Decimal.Parse(NN3_183.Text).ToString()
        str += ",NN3_184 =  " & Decimal.Parse(NN3_184.Text).ToString()
        str += ",NN3_185 =  " & Decimal.Parse(NN3_185.Text).ToString()

        str += ",NN3_191 =  " & Decimal.Parse(NN3_191.Text).ToString()
        str += ",NN3_192 =  " & Decimal.Parse(NN3_192.Text).ToString()
        str += ",NN3_193 =  " & Decimal.Parse(NN3_193.Text).ToString()
        str += ",NN3_194 =  " & Decimal.Parse(NN3_194.Text).ToString()
        str += ",NN3_195 =  " & Decimal.Parse(NN3_195.Text).ToString()

        ' Writes the new stamp from Data_Update. After the commit it is the value the next save
        ' must match.
        str += ",UPDCHK = '" & gupdchk(0) & "'"

        str += ("  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString())
        str += ("   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString())
        str += ("   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'")
        str += ("  and   区分 =  " & gikbn1)
        str += ("  and   DIV =  " & gdiv)
        ' The row is changed only if its UPDCHK still equals the stamp this page last read or
        ' wrote; otherwise zero rows change and Data_Update throws.
        str += (" AND UPDCHK = '" & gupdchk(1) & "'")
        str += ";"

        Return str
    End Function
    ''' <summary>
    ''' Saves the screen. The steps are: check the input, run the stamp-checked update, run
    ''' ClsKousin.N3更新2, then reread the row, all in one transaction. Afterwards it clears the back
    ''' button's confirm and reports success, or restores the stamps, rolls back and reports the
    ''' error.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDbIf
        Dim cs(8) As String
        Dim method_name As String = MethodBase.GetCurrentMethod.Name
        Dim kokuho As KLTAN13.ClsKousin

        '画面情報DB Format
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' A snapshot of all nine slots. The catch restores it because Data_Update writes
        ' Session("UpdChk") before the transaction commits.
        Array.Copy(gupdchk, cs, 9)

        Try

            db.Connect("kokuho")
            ' The update, N3更新2 and the reread share this transaction, so a failure in any of them
            ' rolls back all of them.
            db.BeginTransaction()

            ' After the commit, the back button's confirm is cleared. OnClientClick is kept in
            ' view state, and 戻るボタン_Click treats an empty value as "a save ran on this page".
            Data_Update(db)

            ' ClsKousin gets the same connection, so its work is inside this transaction. Its key
            ' properties are set before N3更新2 is called.
            kokuho = New KLTAN13.ClsKousin(db)
            kokuho.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kokuho.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kokuho.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kokuho.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kokuho.gdiv = gdiv
            kokuho.gikbn1 = gikbn1
            kokuho.N3更新2(gikbn1)

            ' The row is reread inside the transaction. The boxes then show the values left after
            ' N3更新2, gupdchk(1) gets the newly written stamp, and slot 0 is cleared.
            Data_Set(db)

            db.CommitTransaction()
            戻るボタン.OnClientClick = ""

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
            ' Exit Sub inside Try still runs the Finally block, which disconnects.
            Exit Sub

        Catch ex As Exception
            ' Restoring the snapshot and clearing slot 0 lets the next attempt match the stamp
            ' that was in place before this one.
            Array.Copy(cs, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            db.RollbackTransaction()
            Dim IPAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim BrowserInfo As String = Request.Browser.Browser + Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, BrowserInfo, guserid, "N03画面02", method_name, ex.Source, ex.Message))
            ' The logged message is also shown to the user; JMsgBox strips quotes and line breaks
            ' from it.
            JMsgBox(method_name, ex.Message)
            Exit Sub
        Finally
            db.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the page. If this page saved (empty OnClientClick), it calls TanClass.TKS画 and writes
    ''' a completion log. Otherwise it may delete the unsaved row and writes a cancel log. In both
    ''' cases it redirects to gmenu or to TKMENU.aspx.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim cTitle As String = "入力処理"
        Dim sTukikan As Integer = 0
        Dim sFlg As String = ""
        Select Case gdiv
            Case 1
                cTitle += "　Ｎ表82負なし"
                sFlg = "FLG22"
            Case 2
                cTitle += "　Ｎ表82負あり"
                sFlg = "FLG23"
            Case 3
                cTitle += "　Ｎ表86"
                sFlg = "FLG24"
            Case 4
                cTitle += "　Ｎ表87"
                sFlg = "FLG25"
        End Select
        ' Values of gikbn1 outside 0 and 2–5 leave sTukikan at 0 and add no suffix to cTitle.
        Select Case gikbn1
            Case 0
                cTitle += "（全体）"
                sTukikan = 10
            Case 2
                cTitle += "（70一般）"
                sTukikan = 12
            Case 3
                cTitle += "（70現役）"
                sTukikan = 13
            Case 4
                cTitle += "（未就学）"
                sTukikan = 14
            Case 5
                cTitle += "（前高齢）"
                sTukikan = 15
        End Select
        ' An empty client script means 登録ボタン_Click committed a save on this page. The value is
        ' kept in view state; before any save it still holds the confirm set in Page_Load.
        If 戻るボタン.OnClientClick = "" Then

            With New TanClass
                .TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ)
            End With

            '作成ログの書込
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", cTitle)
        Else
            Dim db1 As OdbcDbIf = New OdbcDbIf
            Dim sqlstr1 As String
            Dim kekka As Decimal
            sqlstr1 = "Delete From N03_01" & _
                      " Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" & _
                        " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                        " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & _
                        " And DIV = " & gdiv & _
                        " And 区分 = " & gikbn1 & ";"
            ' The row is deleted only when this lookup returns 0. The column named by sFlg follows
            ' gdiv, and its DIV condition uses sTukikan rather than gdiv.
            kekka = cm.Refer2("東単有無表", sFlg, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" & _
                        " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                        " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & _
                        " And DIV = " & sTukikan)
            If kekka = 0 Then
                Try
                    db1.Connect("kokuho")
                    db1.ExecuteSql5(sqlstr1)
                Finally
                    db1.Disconnect()
                    db1.Dispose()
                End Try
            End If

            '作成ログの書込
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", cTitle + "（キャンセル）")
        End If
        ' gmenu comes from the session Param; when it is empty, TKMENU.aspx is the fallback
        ' target.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub
    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle. The random key, 0
    ''' to 99998 padded to five digits, keeps scripts from several calls in one request under
    ''' different keys.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        '乱数発生
        Dim iNo As Integer = New Random().Next(99999)

        'Windowを開くスクリプトをサーバー側から送信する
        Call ClientScript.RegisterStartupScript(Me.GetType, "Key" & iNo.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    ''' <summary>
    ''' Shows pMsg1 and pMsg2 as one alert on two lines. The fixed key "Mess1" means that only the
    ''' first block registered in a request is kept, so a later call in the same request shows
    ''' nothing.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' CR, LF and both quote kinds are removed so the message fits inside the single-quoted
        ' JavaScript literal. pMsg1 is not cleaned this way.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        'メッセージボックスを表示する
        Call ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub
End Class
End Namespace
