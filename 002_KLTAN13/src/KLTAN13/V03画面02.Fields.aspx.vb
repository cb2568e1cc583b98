' Declares the controls and per-instance fields of the V03画面02 web page as one part of a partial
' class that derives from System.Web.UI.Page. A form, a button and many labels are Protected
' WithEvents fields, so the page framework can assign the declared controls to them and Handles
' clauses can attach handlers. The Dim fields below hold plain values owned by a single page
' object.
Imports System.Data.SqlClient
Imports KLTAN13.ClsMain
Imports Microsoft.ReportingServices

Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Protected access lets the class compiled from the page markup, which inherits from this one,
    ''' fill these fields for controls with matching IDs; a field with no matching control stays
    ''' Nothing, and using it then throws NullReferenceException.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents is what allows a method marked Handles ButtonDefault.Click to compile and be
    ''' wired to this button.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Katakana and kanji field names are kept exactly as written because each must equal its
    ''' control's ID, so a rename here needs the same change in the markup.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分１ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分２ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label numbers skip 13 to 15, 24 to 35, 41 to 44 and 54 to 61, so a typed field exists only
    ''' for the numbers listed.
    ''' </summary>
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
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label

    '画面データ関連
    Dim gikbn2 As Integer
    ''' <summary>
    ''' Class-level Dim fields are Private, and ASP.NET builds a new page object for every request,
    ''' so these start at 0 or Nothing on each request, postbacks included, unless code restores
    ''' them.
    ''' </summary>
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Until assigned, gchkkey and the gskbn strings are Nothing: VB's = operator treats that as an
    ''' empty string, but calling a member such as Length throws.
    ''' </summary>
    Dim gchkkey As String

End Class
End Namespace
