' Declares the server-control fields and per-request state of a Web Forms page that derives from
' System.Web.UI.Page, as one part of a partial class whose other parts hold the page's logic. The
' ASP.NET page framework fills each Protected WithEvents field with the control whose ID matches
' the field name, so a field's name and its control's ID must change together. Most fields are
' Labels, seven are TextBoxes and two are Buttons. The Private fields after the controls are
' shared by every part of this class but last only as long as one page instance.
Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These are Protected rather than Private so that the class the framework generates from the
    ''' page, which derives from this one, can assign the control. WithEvents lets a method in any
    ''' part of the partial class attach to the control's events with a Handles clause.
    ''' </summary>
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This name breaks the LabelNN pattern, but binding is by exact ID. It must therefore match
    ''' its control's ID character for character, including the full-width characters, or the field
    ''' stays Nothing and the first use of it throws.
    ''' </summary>
    Protected WithEvents 項目105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目118A As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label126 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label142 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label162 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label219 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label220 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label221 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label222 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label223 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label226 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_91A to V_96A are the only TextBoxes in this run. Their Text comes back from the browser as
    ''' a string on each postback, so code that reads them must handle empty or non-numeric input
    ''' itself.
    ''' </summary>
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label233 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label234 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label235 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label240 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label241 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label243 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' WK17 is a TextBox that stands apart from the V_ group. Like those fields, its Text is
    ''' whatever the browser posted, not a value the server can assume was kept unchanged.
    ''' </summary>
    Protected WithEvents WK17 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Clicking either Button posts the page back. Its Click event is raised after Load, so
    ''' anything that Load restores or prepares is already in place when the handler runs.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels. Text set on them in code is kept across postbacks through
    ''' view state while view state is enabled, unlike the Private fields below.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Each request builds a new page object. These instance fields therefore start at their
    ''' defaults every time and hold values only within that request, unless code restores them from
    ''' a store that outlives the page.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Integer fields default to 0. An unassigned number and an assigned zero look the same to any
    ''' check made on them.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date fields default to Date.MinValue (#1/1/0001#) until assigned. In VB, comparing a Date to
    ''' Nothing tests for that same value.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv and the gikbn fields default to 0 on every request. Any branching on them sees 0 unless
    ''' they are set earlier in the same request.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    ''' <summary>
    ''' The gskbn fields, like the other String fields here, are Nothing until assigned. Calling an
    ''' instance method on one before assignment throws NullReferenceException, while VB's =
    ''' operator treats Nothing as equal to an empty string.
    ''' </summary>
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String

End Class
End Namespace
