' Declares the server controls and per-request state of an ASP.NET page: text boxes, drop-down
' lists, radio buttons and check boxes for input, large parallel sets of buttons, labels and check
' boxes, hidden fields that carry values between browser and server, and AJAX controls for partial
' updates and a modal popup. Each control field is WithEvents, so handler methods can attach with
' Handles clauses, and ASP.NET assigns each one the markup control with the same ID while building
' the control tree. A new page object serves every request, so the plain Private and Dim fields
' start at their type defaults each time, and only posted values, hidden fields and view state
' survive between postbacks. Importing ConfigurationManager as a type lets its shared members such
' as ConnectionStrings be named without the class prefix, next to the SqlClient types. The integer
' constants define inclusive code ranges that share endpoints.
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationManager

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Web Forms renders only one server-side form at a time, so every control that posts back must
    ''' sit inside this one for its value to reach the server.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Labels are display-only; Text set from code is written into view state when view state is
    ''' enabled, so it persists across postbacks without being reassigned.
    ''' </summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 下表MSG As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 作成MSG As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SelectedValue is always a string and is restored from the posted form data on postback, so
    ''' it must be converted before any date arithmetic with the Date fields.
    ''' </summary>
    Protected WithEvents NenGetsuY As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents NenGetsuM As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' TextBox.Text returns an empty string, not Nothing, when the user leaves the box blank, so
    ''' numeric conversion needs an empty check first.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A Button inside an UpdatePanel triggers a partial postback by default; outside one it
    ''' triggers a full postback and the whole page is re-rendered.
    ''' </summary>
    Protected WithEvents ヘルプ As Global.System.Web.UI.WebControls.Button
    Protected WithEvents データ入出力 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月報チェック As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' UpdatePanel and AjaxControlToolkit extenders need a ScriptManager on the page to work, and a
    ''' page may hold only one ScriptManager.
    ''' </summary>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    ''' <summary>
    ''' During a partial postback only updated panels are re-rendered, so changes made in code to
    ''' controls outside the panel do not reach the browser in that response.
    ''' </summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ﾁｪｯｸ日時 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 印刷日時 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 開始月 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 終了月 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' RadioButtons that share a GroupName are mutually exclusive in the browser; Checked reflects
    ''' the posted state after postback.
    ''' </summary>
    Protected WithEvents 処理3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 状況1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 状況2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 状況3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 状況4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 矢1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 矢2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 矢3 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The 月 buttons come in 34 variants whose suffixes, in order VZ, V, N, U, WZ, W, K1Z, K2Z, K1,
    ''' K2, C1 to C8, FH1 to FH8 and FK1 to FK8, repeat exactly in the 有無 labels.
    ''' </summary>
    Protected WithEvents 月VZ As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月V As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月N As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月U As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月WZ As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月W As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月K1Z As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月K2Z As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月K1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月K2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C3 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C4 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C5 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C6 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C7 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月C8 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH3 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH4 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH5 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH6 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH7 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FH8 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK3 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK4 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK5 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK6 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK7 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 月FK8 As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Same 34 suffixes in the same order as the 月 buttons; any code that forms a control ID from a
    ''' prefix plus suffix relies on both lists staying in step, so add or rename suffixes in both
    ''' sets together.
    ''' </summary>
    Protected WithEvents 有無VZ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無V As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無N As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無U As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無WZ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無W As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無K1Z As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無K2Z As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無K1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無K2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無C8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FH8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無FK8 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 34 check boxes, the same count as the 月 buttons, with zero-padded three-digit numbers, so an
    ''' ID for index 7 is built as "SEL_" &amp; 7.ToString("000"), giving "SEL_007".
    ''' </summary>
    Protected WithEvents SEL_001 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_002 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_003 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_004 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_005 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_006 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_007 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_008 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_009 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_010 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_011 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_012 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_013 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_014 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_015 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_016 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_017 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_018 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_019 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_020 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_021 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_022 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_023 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_024 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_025 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_026 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_027 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_028 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_029 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_030 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_031 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_032 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_033 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_034 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents 一括処理 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents DummyButton As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ModalPopupExtender displays a panel as a modal overlay in the browser and can be opened or
    ''' closed from server code with Show() and Hide(); it depends on the ScriptManager above.
    ''' </summary>
    Protected WithEvents 実行中 As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents 実行中Dialog As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents panel99 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A HiddenField Value is a plain string that round-trips on every postback and can be read or
    ''' changed by client script, so any number or date kept here must be parsed again on the
    ''' server.
    ''' </summary>
    Protected WithEvents userid As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents menu As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' The _SV hidden fields keep values in the posted form rather than in the page object, which
    ''' is what lets them outlive a single request, unlike the Private fields below.
    ''' </summary>
    Protected WithEvents 年度_SV As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents TUKI1_SV As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents TUKI2_SV As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents TCD_SV As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents HCD_SV As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents HNM_SV As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Hidden 処理 is a separate control from the 処理3 radio button; they share only a name prefix.
    ''' </summary>
    Protected WithEvents 処理 As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents DWNAME As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents DWPATH As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents 様式 As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents CSV As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' MSG_STR and MSG_KBN are both strings, so any kind or category code placed in MSG_KBN must be
    ''' compared as text.
    ''' </summary>
    Protected WithEvents MSG_STR As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents MSG_KBN As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents 様式名称 As Global.System.Web.UI.WebControls.HiddenField

    ''' <summary>
    ''' Instance fields are reset with every request; guserid starts as Nothing and must be
    ''' refilled, from posted data or other storage, before use on each postback.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Integer fields start at 0 on each request until assigned.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date fields start at Date.MinValue on each request, so a comparison against an unassigned
    ''' one treats it as earlier than every real date.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer

    ''' <summary>
    ''' Three parallel sets numbered 1 to 3: a String in gmenuN, an Integer in gikbnN and a String
    ''' in gskbnN, while gmenu has no number.
    ''' </summary>
    Private gmenu As String
    Private gmenu1 As String
    Private gmenu2 As String
    Private gmenu3 As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    Private gchkkey As String


    ''' <summary>
    ''' Dim at class level declares a Private field, so these behave exactly like the Private fields
    ''' above and also reset each request.
    ''' </summary>
    Dim dtNen As Date
    Dim dtNenG As Date

    ''' <summary>
    ''' Like the other Date fields, csvDate1 and csvDate2 hold Date.MinValue until assigned.
    ''' </summary>
    Dim csvDate1 As Date
    Dim csvDate2 As Date

    ''' <summary>
    ''' Const without an access modifier inside a class is Private; the 全 range is inclusive, so For
    ''' h = StHcd全 To EdHcd全 runs 887 times.
    ''' </summary>
    Const StHcd全 As Integer = 1
    Const EdHcd全 As Integer = 887

    ''' <summary>
    ''' StHcd市 equals StHcd全, so a range starting at StHcd市 begins at the same code as the full
    ''' range.
    ''' </summary>
    Const StHcd市 As Integer = 1
    ''' <summary>
    ''' The 組 range 300 to 887 inclusive holds 887 - 300 + 1 = 588 codes and ends where the 全 range
    ''' ends; code 299, for example, falls inside 全 but outside 組.
    ''' </summary>
    Const StHcd組 As Integer = 300
    Const EdHcd組 As Integer = 887

    '帳票用変数Select

    '選択控除数
End Class
End Namespace
