Namespace OBVATRA
Partial Public Class 別V画面年21
    Inherits System.Web.UI.Page

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault control.
    '''</summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年度 control.
    '''</summary>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''区分名 control.
    '''</summary>
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 control.
    '''</summary>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label12 control.
    '''</summary>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 control.
    '''</summary>
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 control.
    '''</summary>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label16 control.
    '''</summary>
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label17 control.
    '''</summary>
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label18 control.
    '''</summary>
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label19 control.
    '''</summary>
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label21 control.
    '''</summary>
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label22 control.
    '''</summary>
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label23 control.
    '''</summary>
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label24 control.
    '''</summary>
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label25 control.
    '''</summary>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目101 control.
    '''</summary>
    Protected WithEvents 項目101 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label27 control.
    '''</summary>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label28 control.
    '''</summary>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_1 control.
    '''</summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_3 control.
    '''</summary>
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_4 control.
    '''</summary>
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_5 control.
    '''</summary>
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_111 control.
    '''</summary>
    Protected WithEvents V_111 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_6 control.
    '''</summary>
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label35 control.
    '''</summary>
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label36 control.
    '''</summary>
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label37 control.
    '''</summary>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label38 control.
    '''</summary>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label39 control.
    '''</summary>
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目102 control.
    '''</summary>
    Protected WithEvents 項目102 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label41 control.
    '''</summary>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label42 control.
    '''</summary>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_12 control.
    '''</summary>
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_14 control.
    '''</summary>
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_15 control.
    '''</summary>
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_16 control.
    '''</summary>
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_113 control.
    '''</summary>
    Protected WithEvents V_113 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_17 control.
    '''</summary>
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label49 control.
    '''</summary>
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label50 control.
    '''</summary>
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label51 control.
    '''</summary>
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label52 control.
    '''</summary>
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label53 control.
    '''</summary>
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目103 control.
    '''</summary>
    Protected WithEvents 項目103 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label55 control.
    '''</summary>
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label56 control.
    '''</summary>
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_23 control.
    '''</summary>
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_25 control.
    '''</summary>
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_26 control.
    '''</summary>
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_27 control.
    '''</summary>
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_115 control.
    '''</summary>
    Protected WithEvents V_115 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_28 control.
    '''</summary>
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label63 control.
    '''</summary>
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label64 control.
    '''</summary>
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label65 control.
    '''</summary>
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label66 control.
    '''</summary>
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label67 control.
    '''</summary>
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目104 control.
    '''</summary>
    Protected WithEvents 項目104 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label69 control.
    '''</summary>
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label70 control.
    '''</summary>
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_34 control.
    '''</summary>
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_36 control.
    '''</summary>
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_37 control.
    '''</summary>
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_38 control.
    '''</summary>
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_117 control.
    '''</summary>
    Protected WithEvents V_117 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_39 control.
    '''</summary>
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label77 control.
    '''</summary>
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label78 control.
    '''</summary>
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label79 control.
    '''</summary>
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Nine update-check slots, indexes 0 through 8, all starting as empty strings. Code that reads
    ''' a slot should treat an empty string as its untouched starting state. Because the array is
    ''' created per instance, any value set here lasts only for the current request unless it is
    ''' copied elsewhere. Adding or removing a slot changes which indexes are valid, so every index
    ''' used against this array has to stay within 0 to 8.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' A separate ClsCommon object is created for each page instance. It is not shared between
    ''' requests or between users.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' The parameter holder is also created fresh for each page instance. Whatever is placed in it
    ''' during one request is gone on the next, so values it needs must be set again each time.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' The constructor body is empty, yet the field initializers above still run for each new
    ''' instance, after the implicit call to the Page base constructor. ASP.NET builds a new page
    ''' object for every request, postbacks included. So the flags, the ClsCommon object and the
    ''' parameter holder all start over each time, and nothing kept only in these fields reaches the
    ''' next request.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
