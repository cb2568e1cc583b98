' Declares the server controls and working fields of the V01画面02 page. ASP.NET links each control
' field to the control in the page markup whose ID matches the field name, so renaming a field
' without its markup ID, or the reverse, leaves that field Nothing at run time. WithEvents lets
' any method of the class handle a control's events through a Handles clause. A new page object,
' and with it every field here, is created for each request, so values that must outlive a
' postback have to be kept in view state, session or the controls themselves.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The single server-side form that encloses the Button and TextBox controls below; controls
    ''' that post back must sit inside it, and its submission carries their values to the server.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Clicking this button posts form1 back, and its Click event is raised only after the posted
    ''' text box values have been loaded into the controls, so a handler reads what the user typed.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Unlike the labels around it, this is a TextBox, so on postback its Text comes from the value
    ''' the browser sends rather than only from view state.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numeric suffixes of these text boxes skip values (for example there is no VN1_103,
    ''' VN1_109 or VN1_110), so code that builds control names from a running number will find no
    ''' field or control for the missing ones.
    ''' </summary>
    Protected WithEvents VN1_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_134 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Nine slots, valid indexes 0 to 8, each starting as an empty string; because a field
    ''' initializer runs for every new page object, the contents are back to empty at the start of
    ''' each request.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Each page object gets its own ClsCommon, created before any page event runs.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Declared without an initializer, so it holds its type's default value until some code
    ''' assigns it during the request.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct

End Class
End Namespace
