' Declares the server controls of an ASP.NET page and the per-instance state its code works with.
' The control fields are Protected and WithEvents so that the page class ASP.NET builds from the
' markup can assign them, and so that handlers can attach to their events with Handles clauses.
' The labels and text boxes fall into blocks, each holding one 項目10x label followed by a run of V_
' text boxes. Below the controls sit a nine-slot string array, a ClsCommon instance and a
' Param_Struct field, and all three are recreated with each new page object.
Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET assigns each of these fields by matching its name to a control ID in the page
    ''' markup, so renaming a field without changing that ID leaves the field Nothing at run time.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 項目101 is the first of four labels, 項目101 to 項目104, one in each block, unlike the LabelN
    ''' fields around it.
    ''' </summary>
    Protected WithEvents 項目101 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' First text box block, holding V_1, V_3, V_4, V_5, V_111 and V_6. The numbers are not
    ''' contiguous, so a box's name cannot be worked out from its position. Later blocks follow the
    ''' same pattern: V_12 to V_17 with V_113, V_23 to V_28 with V_115, and V_34 to V_38 with V_117.
    ''' </summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目102 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_113 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目103 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目104 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Fourth block, paired with 項目104, declaring V_34, V_36, V_37, V_38 and V_117.
    ''' </summary>
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_117 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Nine elements, so the valid indices are 0 through 8, and index 9 or higher throws
    ''' IndexOutOfRangeException. As an instance field initializer it is rebuilt for every page
    ''' object, and ASP.NET creates a new page object per request, so its contents do not carry over
    ''' to a postback on their own.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}   '更新チェック配列
    ''' <summary>
    ''' Dim at class level makes cm Private, and a fresh instance is created with each page object
    ''' before the constructor body runs.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Also Private, with no initializer, so it holds the default value of ClsCommon.Param_Struct
    ''' until something assigns it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct

    ''' <summary>
    ''' ASP.NET needs this public parameterless constructor to create the page, and the field
    ''' initializers above have already run when its empty body executes.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
