' Declares the server controls and private state of the V01画面02 page class. The page framework
' binds each control field to the markup control whose ID matches its name. WithEvents lets
' handler methods in the class attach to those controls with Handles clauses. The text boxes fall
' into numbered groups, VN1_1xx, VN1_2xx and VN2_5xx, placed beside caption labels, and 登録ボタン and
' 戻るボタン are the page's actions. A new page instance serves each request, so every private field
' starts at its default each time and must be set again on postbacks.
Imports System.Data.SqlClient
Imports System.Math

Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV is a TextBox, unlike the Label fields around it, so its Text is posted back by the
    ''' browser and reflects whatever the client submits.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The VN1_1xx numbers have gaps: 103, 109, 110, 112 to 114, 117, 119, 120 and 129 do not
    ''' exist. Any code that builds IDs from a running number must skip those, because FindControl
    ''' returns Nothing for an ID with no control.
    ''' </summary>
    Protected WithEvents VN1_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label246 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label247 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VN1_221 through VN1_228 form an unbroken run of eight, matching the eight in VN1_121 through
    ''' VN1_128, so the two ranges can be walked in step by adding 100 to the number.
    ''' </summary>
    Protected WithEvents VN1_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_227 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_228 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VN2_501 through VN2_508 are also eight consecutive boxes, so a loop from 501 to 508 reaches
    ''' each one exactly once.
    ''' </summary>
    Protected WithEvents VN2_501 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_502 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_503 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_504 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_505 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_506 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_507 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_508 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Both buttons cause a postback by default, so their handlers run after the page's load-stage
    ''' code on that same request.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' These four are Labels, so their Text is not part of the posted form data and survives a
    ''' postback only through view state.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label265 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label266 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Stays Nothing until assigned; string comparisons with = treat Nothing as equal to a
    ''' zero-length string, but calling a method on it throws.
    ''' </summary>
    Private guserid As String

    ''' <summary>
    ''' Integer fields start at 0 on every request, so 0 cannot be told apart from not yet set
    ''' unless the code restores them first.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Both are full Date values rather than year or month numbers, so they carry a day and time
    ''' part that comparisons include.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv is an Integer while the DIV box holds text, so moving a value between them needs a
    ''' conversion such as CInt, which throws on non-numeric text.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String
    ''' <summary>
    ''' By their comments, each of these three flags is set to 1 on one rate's detail screen; any
    ''' other value, including the default 0, means the flag was not set.
    ''' </summary>
    Private gikbn1 As Integer '1:8%明細画面の場合、設定
    Private gikbn2 As Integer '1:6.24%明細画面の場合、設定
    Private gikbn3 As Integer '1:10%明細画面の場合、設定
    ''' <summary>
    ''' String counterparts of the integer flags, so checks against them compare text such as "1",
    ''' not the number 1, and they start as Nothing.
    ''' </summary>
    Private gskbn1 As String '1:8%明細画面の場合、設定
    Private gskbn2 As String '1:6.24%明細画面の場合、設定
    Private gskbn3 As String '1:10%明細画面の場合、設定
    Private gchkkey As String
    ''' <summary>
    ''' Nine slots, indices 0 through 8, each starting as a zero-length string rather than Nothing,
    ''' so reading an element before it is assigned yields a string instead of a null reference.
    ''' Index 9 or higher raises an IndexOutOfRangeException.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    '共通クラス
    Private cm As New ClsCommon
    Private pm As ClsCommon.Param_Struct
End Class
End Namespace
