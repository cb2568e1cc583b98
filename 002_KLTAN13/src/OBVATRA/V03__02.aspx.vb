Imports System.Data.SqlClient
Imports OBVATRA.ClsMain
Imports Microsoft.ReportingServices

Namespace OBVATRA
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field must stay Protected or Public and keep the same name as its control ID in
    ''' the .aspx page. The runtime builds the page class as a subclass of this one and assigns
    ''' controls to inherited fields by matching name. A Private field, or one renamed on one side
    ''' only, stays Nothing and fails on first use.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents is what lets a handler here attach with a Handles clause such as Handles
    ''' ButtonDefault.Click. Removing it breaks every Handles clause that names this field.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分１ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV is a TextBox among the header labels. Its Text comes back in the posted form data on
    ''' every postback, even with view state off.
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
    ''' The VN3_ numbers have gaps, so code that builds an ID from a number can get Nothing back
    ''' from FindControl. Rows 130 to 218 each run 0 to 8 with no 9. Row 100 lacks 100, 103 and 109.
    ''' Row 110 has only 111, 115, 116 and 118. Row 120 lacks 120 and 129. Row 220 runs 221 to 228.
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
    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_227 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_228 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Handlers attach with Handles 登録ボタン.Click. The button must keep this field name and its
    ''' control ID for the event to fire.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' This field name must match its control ID, just as for the register button, or its Handles
    ''' clause never fires.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels, and a Label's Text is never posted back. On a postback its
    ''' Text holds the value set on an earlier request only if view state is enabled for it.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label249 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label250 As Global.System.Web.UI.WebControls.Label

    '画面データ関連
    Dim guserid As String
    ''' <summary>
    ''' These fields, like guserid above, are plain instance fields of the page. ASP.NET creates a
    ''' new page object for every request, so each one starts at its default on each postback.
    ''' Anything read here must be set again earlier in the same request.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' A Date that is never assigned holds #1/1/0001#, not Nothing. A test against Nothing is true
    ''' for that default, and formatting it shows year 1 rather than failing.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Like gﾈﾝｹﾞﾂ, this defaults to #1/1/0001# until assigned in the current request.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' An Integer that is never assigned is 0. Code that treats 0 as a real key cannot tell an
    ''' unset gdiv from a real one.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String
    ''' <summary>
    ''' The three Integer keys default to 0 and the three String keys below default to Nothing. The
    ''' two groups must be checked differently when deciding whether a key was set.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    ''' <summary>
    ''' An unassigned String is Nothing. VB's = operator treats it as equal to "", but calling a
    ''' member on it, such as Trim or Length, throws NullReferenceException.
    ''' </summary>
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' gchkkey is Nothing until assigned in the current request, with the same rules for = and
    ''' member calls as the String keys above.
    ''' </summary>
    Dim gchkkey As String

End Class
End Namespace
