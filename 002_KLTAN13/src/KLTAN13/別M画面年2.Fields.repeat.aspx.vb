' Declares the server controls and private fields of an ASP.NET page class that inherits
' System.Web.UI.Page. Each Protected WithEvents field is bound by the page framework to the markup
' control whose ID matches its name, so renaming either side breaks that link at run time. The
' page holds a form, a button, many labels and seventeen text boxes named M_1 to M_17, along with
' three private fields. Those private fields last only for one request, because a new page
' instance is built for each request.
Namespace KLTAN13
Partial Public Class 別M画面年2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents on this field and on those below lets handlers be wired with Handles clauses.
    ''' Each field stays Nothing until the framework assigns its control during page initialization,
    ''' so code must not use it before then.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Because this button is declared WithEvents, a method can handle its Click with a Handles
    ''' ButtonDefault.Click clause.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' 見出し and 年度 are Label controls that render as span elements by default, so code can assign
    ''' their Text on each request.
    ''' </summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The text boxes M_1 to M_17 are numbered in sequence but interleaved with labels. Their
    ''' posted Text values are loaded by the framework before event handlers run on a postback.
    ''' </summary>
    Protected WithEvents M_1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_8 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_9 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_10 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_11 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_13 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_17 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' This nine-element string array has indices 0 to 8, and each element starts as an empty
    ''' string. As an instance field it is rebuilt with these values on every request, so anything
    ''' stored in it must be saved elsewhere to survive a postback.
    ''' </summary>
    Private gupdchk As String() = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' A fresh ClsCommon instance is created with each page object, so any state it holds lasts
    ''' only for the current request.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Param_Struct is a type nested in ClsCommon, and New gives this field a newly constructed
    ''' value for each page instance.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

End Class
End Namespace
