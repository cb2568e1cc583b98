' Declares the server control fields and the private per-request state of an ASP.NET Web Forms
' page. The page framework assigns each Protected WithEvents TextBox, Label and Button field to
' the control whose ID matches its name, and WithEvents lets methods subscribe to that control's
' events through Handles clauses. The private fields below hold values for the page object.
' ASP.NET builds a new page object for each request, so these fields start at their type defaults
' on every postback unless set again during that request. Option Strict On makes implicit
' narrowing conversions and late binding compile errors, so text read from a TextBox must be
' converted explicitly before it goes into the Integer or Date fields.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient


Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The framework only fills a field whose name equals a control ID. Renaming the field or the
    ''' control on one side only leaves the field Nothing at run time, and reading it then throws a
    ''' NullReferenceException.
    ''' </summary>
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_45 through V_50 form a run of six TextBox fields, with V_119 placed between V_49 and V_50
    ''' rather than at the end. Declaration order in the class has no effect on rendering or tab
    ''' order.
    ''' </summary>
    Protected WithEvents V_45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_47 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_48 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_49 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_119 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_50 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目118A As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The A suffix is part of the name, so V_61A to V_65A are different controls from the V_61
    ''' declared below, and each can hold its own text.
    ''' </summary>
    Protected WithEvents V_61A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_62A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_63A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_64A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_118A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_65A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_300 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_302 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_303 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_304 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_305 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label126 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_56 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_60 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_61 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label142 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_67 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_69 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_70 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_71 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_72 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This run and the one starting at V_56A hold five TextBox fields each, one fewer than the
    ''' six-field runs above. Code that handles these runs together must not assume a single run
    ''' length.
    ''' </summary>
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label162 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label202 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_91A to V_98A is the longest run: eight TextBox fields in a row with no Label between them.
    ''' </summary>
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_901, V_902 and V_903 are declared one at a time between Labels rather than as a run, so
    ''' any grouping by position in this list does not apply to them.
    ''' </summary>
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label213 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label216 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label217 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label219 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' WK17 is a TextBox like the V_ fields but does not carry the V_ prefix, so code that selects
    ''' controls by that prefix will not reach it.
    ''' </summary>
    Protected WithEvents WK17 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A Button submits the form by default, which causes a postback and a fresh page instance.
    ''' WithEvents allows a Click handler to be bound with a Handles clause.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels and only display text. When view state is enabled, a Label
    ''' keeps its Text across postbacks, unlike the private fields below.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label


    ''' <summary>
    ''' These private fields are held neither in view state nor in session state. Any value needed
    ''' on a later request must be stored and reloaded by other means on each request.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Integer fields default to 0 until assigned, so a stored 0 cannot be told apart from a field
    ''' that was never set.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date is a value type, so these fields are never Nothing. An unassigned field holds the
    ''' default Date value, and any check for a missing date has to compare against that default.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date

    ''' <summary>
    ''' gdiv starts at 0 and gmenu at Nothing. A String field is Nothing, not empty, until assigned,
    ''' although VB's = operator treats Nothing and an empty string as equal.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String

    ''' <summary>
    ''' gikbn1 to gikbn3 and gskbn1 to gskbn3 pair up by number, an Integer and a String each. Under
    ''' Option Strict, moving a value between a pair needs CInt or CStr, and CInt throws
    ''' InvalidCastException on non-numeric text.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer

    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    ''' <summary>
    ''' Like the other String fields, gchkkey is Nothing at the start of every request until
    ''' something assigns it.
    ''' </summary>
    Private gchkkey As String

End Class
End Namespace
