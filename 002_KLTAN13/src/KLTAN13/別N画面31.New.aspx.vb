' Declares the server controls of an ASP.NET page as protected fields, along with three per-page
' working fields. The controls are a form, one button, many labels and six groups of four text
' boxes. Nothing here reads or writes them. The fields are created fresh with each page instance.
' The constructor adds no work of its own.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls.WebControl
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are Protected so that the class ASP.NET builds from the page markup, which
    ''' derives from this one, can bind controls to them by matching ID. WithEvents lets handlers
    ''' elsewhere in the partial class use Handles clauses. Renaming a field without changing the
    ''' control ID in the markup breaks that binding.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' This is the only Button declared here. Any click handling for it has to be attached through
    ''' Handles or in the markup.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_900 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text boxes come in groups of four with consecutive numbers: 2–5, 12–15, 22–25, 32–35 and
    ''' 42–45. A sixth group, 61A–64A, follows the same four-wide pattern. That makes 24 input boxes
    ''' in all, and each group is set apart by its own labels.
    ''' </summary>
    Protected WithEvents N_2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_13 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_22 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_24 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_32 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_33 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_35 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents N_42 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_43 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_44 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This group breaks the numbering pattern of the other five by adding an "A" suffix. Code that
    ''' builds control IDs from numbers, such as via FindControl, would need to handle it
    ''' separately.
    ''' </summary>
    Protected WithEvents N_61A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_62A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_63A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_64A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Holds nine string slots, indices 0 to 8, each starting as an empty string. It is an instance
    ''' field, and ASP.NET creates a new page object per request. Anything written here is therefore
    ''' lost on the next postback unless it is stored elsewhere, for example in ViewState or
    ''' Session.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Each page instance gets its own ClsCommon object. Nothing carries it between requests.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' This is created alongside cm for every request. It starts in whatever state the Param_Struct
    ''' constructor or default values give it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' The field initializers above run as part of construction, before this empty body. That means
    ''' gupdchk, cm and pm already exist before any page event fires.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
