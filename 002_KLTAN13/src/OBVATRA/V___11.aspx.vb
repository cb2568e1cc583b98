Imports System.Data.SqlClient

Namespace OBVATRA
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page

    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label202 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label203 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Button.CausesValidation defaults to True, so any validators on the page also run for these
    ''' buttons. A postback from either button is blocked while a validated box holds invalid input.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The fields from here on are not controls. A new page instance is created for every request,
    ''' including postbacks, so they hold values only for the current request and must be set again
    ''' each time.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Integer fields start at 0 until assigned, so an unassigned number cannot be told apart from
    ''' a real 0.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date fields start at Date.MinValue (1/1/0001 00:00:00) until assigned. Code that formats or
    ''' compares them before they are set works on that value without any error.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    ''' <summary>
    ''' String fields start as Nothing, not "". In VB, `= ""` treats Nothing as equal to "", but
    ''' calling a member such as .Length or .Trim on Nothing throws NullReferenceException.
    ''' </summary>
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String

    Private pm As ClsCommon.Param_Struct  '画面遷移用引数クラス

End Class
End Namespace
