Imports System.Data.SqlClient
Imports System.Math

Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each Protected WithEvents field binds by name to the server control with the same ID on the
    ''' page, so renaming one without renaming the control leaves the field Nothing. WithEvents is
    ''' what allows handlers to attach through Handles clauses, so it should stay on any control
    ''' whose events are handled.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' ButtonDefault is a server Button, so a click submits form1 and runs the page life cycle
    ''' again on a new page object, with Load running before any Click handler attached through this
    ''' field.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Label3 and the other Label fields only display text: a Label's Text is not part of the
    ''' posted form data, so after a postback it comes back only through view state and never from
    ''' anything the user could edit.
    ''' </summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These Labels share their names with the Date fields gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ minus the g. Text is a
    ''' String and those fields are Date, so every move between them is a conversion, and the text
    ''' shown depends on the format and culture used.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV is the only TextBox declared before the VN1_ boxes. Unlike the Labels around it, its
    ''' Text is posted back by the browser, so on postback it holds what the user last typed, as a
    ''' String that may be empty.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label1, Label2 and Label4 onward skip Label3, declared above, and Label13 to Label15 are
    ''' missing. Like the VN1_ boxes, the label numbers have gaps, so label IDs built from a counter
    ''' find no control for those numbers.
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
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numeric suffixes of the VN1_ boxes are not contiguous: 103, 109, 110, 112 to 114, 117,
    ''' 119, 120, 129, 139, 149 and others are absent. Code that builds these IDs from a counter
    ''' must skip the gaps or guard against a lookup that finds no control.
    ''' </summary>
    Protected WithEvents VN1_101 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each VN1_ box returns its Text as a String. An empty box gives an empty string, which CInt
    ''' rejects with an InvalidCastException, so a blank cell needs its own case before any
    ''' arithmetic. If this row's seven boxes are indexed by last digit, VN1_104 goes to slot 4, and
    ''' slots 0, 3 and 9 never get a box.
    ''' </summary>
    Protected WithEvents VN1_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_108 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Five labels sit between this row and the next, but nine sit between later rows, and the
    ''' numbering jumps from Label38 to Label43. The count of labels between box rows is therefore
    ''' not fixed.
    ''' </summary>
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This row has four entry boxes where the neighbouring rows have seven to nine, so rows cannot
    ''' be assumed to be the same width.
    ''' </summary>
    Protected WithEvents VN1_111 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' After VN1_111 the next box is VN1_115, so the units digits in this row are 1, 5, 6 and 8. A
    ''' loop over columns 1 to 8 finds only these four and gets nothing for the other four numbers.
    ''' </summary>
    Protected WithEvents VN1_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_118 As Global.System.Web.UI.WebControls.TextBox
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
    ''' This row runs VN1_121 to VN1_128, eight boxes with units digits 1 to 8. The blocks from 130
    ''' onward start at units digit 0, so the same column sits at a different units digit here than
    ''' in those blocks.
    ''' </summary>
    Protected WithEvents VN1_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' From here there are five blocks of nine: 130 to 138, 140 to 148, 150 to 158, 160 to 168 and
    ''' 170 to 178. The tens digit picks the block and the units digit 0 to 8 the position, so
    ''' VN1_157 is the eighth box of the 150 block. No box in these blocks ends in 9.
    ''' </summary>
    Protected WithEvents VN1_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_135 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_136 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_137 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_138 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_140 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_141 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_142 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_143 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_144 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_145 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_146 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_147 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_148 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label101 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label102 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label103 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label104 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_150 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_151 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_152 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_153 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_154 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_155 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_156 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_157 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_158 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label119 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_160 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_161 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_162 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_163 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_164 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_165 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_166 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_167 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_168 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN1_170 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_171 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_172 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_173 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_174 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_175 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_176 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_177 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_178 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label151 is followed by Label229 to Label231, a jump of 78 in the numbering. Only four
    ''' labels separate the 170 block from the 220 block, against nine between the earlier blocks.
    ''' </summary>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numbers go straight from 178 to 221. In all there are 72 VN1_ boxes across the span 101
    ''' to 228, so 56 of its 128 numbers have no control, and a loop over the whole span must skip
    ''' or guard every one of those misses.
    ''' </summary>
    Protected WithEvents VN1_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_227 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN1_228 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' 登録ボタン and 戻るボタン both post back. Each click arrives as a new request on a new instance of
    ''' this page class, so when a handler for either runs, the Dim fields below hold nothing from
    ''' the request that rendered the page.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels, so text set on them on the first load reaches later
    ''' requests only through view state. If view state is turned off for them, they render empty
    ''' after a postback unless they are set again on that request.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label248 and Label249 follow Label231 with another gap in the numbering, so these two can be
    ''' reached only by their own names, not by counting on from the labels before them.
    ''' </summary>
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label249 As Global.System.Web.UI.WebControls.Label

    '------------------------------------------------------------------------------------------------------------
    ' メンバー宣言
    '------------------------------------------------------------------------------------------------------------
    Dim guserid As String

    ''' <summary>
    ''' Both numbers are held as Integer, so a leading zero in a textual form of either value is
    ''' lost. Any fixed-width text has to be formatted back out explicitly.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Integer tops out at 2,147,483,647, so a digit string longer than ten digits, such as
    ''' "12345678901", cannot be held. Converting it with Integer.Parse or CInt throws an
    ''' OverflowException instead of truncating.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so both variables are Date. An
    ''' unassigned Date holds DateTime.MinValue rather than Nothing, so a missing value cannot be
    ''' told apart by a null check.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Defaults to 0 until assigned, so a zero here is indistinguishable from a value that was
    ''' never set.
    ''' </summary>
    Dim gdiv As Integer

    ''' <summary>
    ''' A Dim at class level in VB is Private, so gmenu and the other g fields are visible only
    ''' inside this class, including its other partial files. Like the rest of the page's state,
    ''' they start over with each new page instance on every request.
    ''' </summary>
    Dim gmenu As String

    '区分用
    Dim gikbn1, gikbn2, gikbn3 As Integer
    ''' <summary>
    ''' All three are String and start as Nothing rather than an empty string, so string methods
    ''' called on them before assignment throw.
    ''' </summary>
    Dim gskbn1, gskbn2, gskbn3 As String

    ''' <summary>
    ''' Starts as Nothing until assigned on the current request.
    ''' </summary>
    Dim gchkkey As String

End Class
End Namespace
