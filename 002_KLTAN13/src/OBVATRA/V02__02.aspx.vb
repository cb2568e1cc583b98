Imports System.Data.SqlClient

Namespace OBVATRA
Partial Public Class V02画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field is wired to the markup control with the same ID when the page is
    ''' built. Renaming a field or an ID on only one side leaves the field Nothing, and the first
    ''' use throws NullReferenceException.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These IDs use half-width katakana. The markup IDs must match character for character; a
    ''' full-width form is a different name.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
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
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_135 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Holds exactly nine entries, indexes 0 to 8, and index 9 or higher throws
    ''' IndexOutOfRangeException. They start as empty strings rather than Nothing, so comparisons
    ''' and concatenation work before anything is set. As an instance field it is rebuilt on every
    ''' request, so values set in one postback are gone in the next unless stored elsewhere.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Created fresh with each page instance, so nothing held here carries from one request to the
    ''' next.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' ASP.NET creates a new page object per request and runs this before any control exists, so
    ''' the control fields are still Nothing here.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
