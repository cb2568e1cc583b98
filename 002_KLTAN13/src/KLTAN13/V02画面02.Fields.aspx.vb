' Declares the server controls of a Web Forms page as WithEvents fields, plus a set of private
' per-request variables. ASP.NET fills each control field with the instance whose ID in the page
' markup matches the field name. Handlers in the same partial class can then reach controls by
' name and attach to their events with Handles clauses. The page object is created anew for every
' request, postbacks included. So the control fields are bound afresh each time, and the plain
' variables start from their type defaults on every request.
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The form field must match the form's ID in the markup, or it stays Nothing at run time. The
    ''' buttons below can post back only from inside this server form.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents lets a method declare Handles ButtonDefault.Click. ASP.NET raises Click on
    ''' postback after the page's Load event, so a click handler sees any state that Load has
    ''' already set.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Labels do not post their text back. Across postbacks their Text survives only through view
    ''' state, so reading a label's Text on postback returns the earlier value only while view state
    ''' is enabled for it.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Unlike the labels, DIV is a TextBox, so on postback its Text is restored from the posted
    ''' form value, which the user may have changed. It always arrives as a String and must be
    ''' converted before any numeric use.
    ''' </summary>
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
    ''' <summary>
    ''' Each VN2_ field name must equal a control ID in the markup. A field with no matching control
    ''' stays Nothing, and any access to it throws NullReferenceException.
    ''' </summary>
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
    ''' <summary>
    ''' Like the other VN2_ boxes, these return on postback whatever text was typed, so any numeric
    ''' or date content arrives as raw text and must be parsed by the code that reads it.
    ''' </summary>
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
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label156 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label157 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label158 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_180 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_181 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_182 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_183 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_184 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_185 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_186 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_187 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_188 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_190 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_191 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_192 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_193 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_194 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_195 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_196 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_197 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_198 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label191 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label192 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_200 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_203 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_204 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_205 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_206 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_207 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_208 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label204 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_210 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_211 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_212 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_213 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_214 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_215 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_216 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_217 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_218 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label222 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label223 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label224 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label225 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label226 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label227 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN2_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_227 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN2_228 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' 登録ボタン and 戻るボタン are the page's other two Button controls besides ButtonDefault. Each one's
    ''' Click handler runs after Load, on the request that the button submits.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are labels, so values shown in them are output only and are not read
    ''' back from the posted form. A value needed again on a later request must come from view state
    ''' or be recomputed.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label247 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' A class-level Dim makes these fields Private, and they live only as long as this page
    ''' instance. Nothing stored here carries over to the next request unless it is saved elsewhere,
    ''' such as view state or session state, and reloaded.
    ''' </summary>
    Dim guserid As String 'ユーザーID
    ''' <summary>
    ''' Integer fields start at 0 before assignment, so a 0 here cannot be told apart from a value
    ''' that was never set. Converting text outside -2,147,483,648 to 2,147,483,647 with CInt throws
    ''' OverflowException.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date fields default to DateTime.MinValue until assigned. A Date also carries a time part, so
    ''' two values for the same calendar day compare unequal unless both times are midnight.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv is an Integer while the DIV control holds text, so moving a value between them needs an
    ''' explicit conversion. An empty DIV box makes CInt or Integer.Parse throw.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' String fields start as Nothing rather than an empty string. Calling an instance method such
    ''' as Trim on one before assignment throws NullReferenceException.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 through gikbn3 and gskbn1 through gskbn3 form three Integer and String pairs with
    ''' matching suffixes. Nothing in these declarations links a pair, so keeping them in step is up
    ''' to the code that assigns them.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' gchkkey, like the other variables, is reset to Nothing on every request. Any value it holds
    ''' must be set again on each request before a check that depends on it.
    ''' </summary>
    Dim gchkkey As String
End Class
End Namespace
