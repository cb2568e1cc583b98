' Declares the server controls of the V03画面03 Web Forms page as protected fields, plus three
' private fields that carry state for a single request. The page framework fills each control
' field while it builds the control tree from the markup, matching the field name to a control ID.
' Because of that, the fields are Nothing inside the constructor and only usable once the tree
' exists. WithEvents lets Handles clauses attach to the controls' events. The string array and the
' two ClsCommon-typed fields are created again with every page instance, so nothing they hold
' carries over between requests on its own.
Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Server-side form that the other controls render inside; Web Forms input controls such as
    ''' TextBox and Button refuse to render outside a runat=server form, so this must stay their
    ''' container.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Clicking this button posts the form back; a method with Handles ButtonDefault.Click runs
    ''' during that postback, after the posted text box values have been loaded.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These half-width katakana names must match the control IDs in the markup exactly, character
    ''' width included, or the field is left unassigned.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分１ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Despite its name this is a TextBox, so its Text comes back from the browser on postback
    ''' rather than only being displayed.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 明細表題区分２ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The VN3_ text boxes are referenced individually rather than through a collection, so each
    ''' one has to be read or set by its own field name; renaming a field without renaming its
    ''' markup ID leaves that field Nothing at run time.
    ''' </summary>
    Protected WithEvents VN3_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_133 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Nine-element array, indices 0 through 8, each starting as an empty string; Dim at class
    ''' level makes it private to the page, and reading index 9 or above throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' One ClsCommon instance is created with each page object, so any state it keeps lives only
    ''' for the current request.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Param_Struct value created fresh for each page instance; fields set on it during one request
    ''' are gone on the next postback.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

End Class
End Namespace
