' Declares the server-control fields and the page-level working values for this part of the KB_1画面
' page class. Each control field is Protected WithEvents and typed as a concrete Web control.
' ASP.NET assigns each field the server control whose ID matches its name, and WithEvents lets
' methods of the class react to that control through Handles clauses. The text boxes include three
' groups of six, KB_101–KB_106, KB_111–KB_116 and KB_121–KB_126, with labels in between. A
' nine-slot string array, a ClsCommon instance and a parameter value hold state that the class's
' methods share, and only for one request, because ASP.NET builds a new Page object for every
' request and postback.
Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The server-side form that carries the page's inputs; ButtonDefault and the text boxes need
    ''' it to post their values back to the server.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Clicking this button posts the form back and raises Click, which a method with a matching
    ''' Handles clause can process; WithEvents is what makes that clause legal here.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text boxes, unlike the labels, receive the user's edited Text on postback, so 転記区分, TUKI,
    ''' NENTUKI, DIV and the KB_ boxes are what the page reads back as input, while labels only
    ''' carry text the code or markup sets.
    ''' </summary>
    Protected WithEvents 転記区分 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_900 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENTUKI As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The KB_ text boxes come in groups of six whose numbers step by ten per group, for example
    ''' 101, 111 and 121 start each group and 106, 116 and 126 end it, so the last digit, 1 to 6, is
    ''' the position inside a group.
    ''' </summary>
    Protected WithEvents KB_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_103 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_112 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_113 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_114 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label

    'チェックデータ一時変数
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Created by the field initializer when the page object is constructed, so each request gets
    ''' its own ClsCommon before any page event handler runs; the nine-element gupdchk array above
    ''' is set up the same way, with every slot starting as an empty string rather than Nothing.
    ''' </summary>
    Private cm As New ClsCommon     'よく使う処理集
    ''' <summary>
    ''' Has no initializer, so it keeps its type's default value until a method of the class assigns
    ''' it. Like every field here, its value is lost between postbacks unless it is stored somewhere
    ''' else.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct

End Class
End Namespace
