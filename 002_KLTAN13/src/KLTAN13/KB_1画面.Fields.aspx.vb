Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The page fills each control field from the markup element whose ID matches the field's name.
    ''' If a field or ID is renamed on only one side, the field stays Nothing and throws when used.
    ''' The Global prefix anchors System at the root namespace, so a namespace or type called System
    ''' inside KLTAN13 cannot shadow it.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' A Button posts the whole form, and its Click handler runs late in the postback, after posted
    ''' values are loaded and after Page_Load. If code in Load sets a TextBox's Text on every
    ''' request without an IsPostBack check, it overwrites the user's entry before any Click handler
    ''' reads it.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Label writes its Text into the page as raw HTML without encoding it. Text built from
    ''' stored data or user entries should go through HttpUtility.HtmlEncode first, or a &lt; or
    ''' &amp; in the value will change the page's markup.
    ''' </summary>
    Protected WithEvents 表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ﾈﾝﾄﾞ and ﾈﾝｹﾞﾂ are Labels holding text, while gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ are Dates. Showing either
    ''' value here means formatting a Date into a String, and reading one back means parsing it
    ''' again.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Date.ToString with no format follows the current thread culture, so the same month can print
    ''' differently on servers with different culture settings. Writing with an explicit format
    ''' string, and reading back with Date.ParseExact and that same format, keeps the round trip
    ''' identical everywhere.
    ''' </summary>
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A TextBox's Text is taken from the posted form on every postback. What the user typed, or
    ''' cleared, replaces whatever code set before the page was sent.
    ''' </summary>
    Protected WithEvents 転記区分 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' TextBox.Text never reads as Nothing: an untouched or cleared box gives an empty string.
    ''' Integer.TryParse on "" returns False and puts 0 in its output, so a blank box and a typed 0
    ''' look alike unless the return value is checked.
    ''' </summary>
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Setting Visible to False leaves a Label out of the rendered HTML altogether, rather than
    ''' hiding it by style. Its Text stays in ViewState, so it shows again when Visible is set back
    ''' to True.
    ''' </summary>
    Protected WithEvents N_900 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Like 表題区分, this Label sends its Text to the browser without HTML encoding.
    ''' </summary>
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 年月 above is a Label and NENTUKI is a TextBox, so only NENTUKI's value comes back from the
    ''' browser.
    ''' </summary>
    Protected WithEvents NENTUKI As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' DIV holds text, while gdiv is an Integer. Converting DIV's Text to a number throws if the
    ''' box is blank or not numeric.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label numbers skip: no field here is named Label4 or Label7 through Label13, and later gaps
    ''' follow. A label's number therefore gives neither its position on the page nor a count, so a
    ''' label has to be found by its exact ID.
    ''' </summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These are the entry boxes. The digits after KB_ run in blocks, and here the last digit goes
    ''' from 1 to 6. Each Text is a String from the browser. A blank box, or one with non-numeric
    ''' text, throws when passed to CInt or Integer.Parse, so such entries need handling before any
    ''' sum or save. Any amount converted to Integer overflows above 2,147,483,647.
    ''' </summary>
    Protected WithEvents KB_101 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Integer.Parse allows surrounding spaces and a leading sign, so " 12 " gives 12 and "-5"
    ''' gives -5, which means a negative amount passes unless checked. With its default style it
    ''' rejects "1,000" with a FormatException because group separators are not allowed. It also
    ''' rejects full-width digits, such as those typed through a Japanese input method.
    ''' </summary>
    Protected WithEvents KB_102 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' If the six boxes in a block are added as Integers, six entries of 400,000,000 make
    ''' 2,400,000,000, which is beyond 2,147,483,647. VB checks integer arithmetic by default, so it
    ''' raises OverflowException; adding into a Long holds that total.
    ''' </summary>
    Protected WithEvents KB_103 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Blocks of six start ten apart, at 101, 111, 121 and so on, so an ID is "KB_" followed by
    ''' block × 10 + column, with column 1 to 6; block 13, column 4 gives KB_134. Page.FindControl
    ''' with such a string finds the box only if no control implementing INamingContainer lies
    ''' between the page and the box.
    ''' </summary>
    Protected WithEvents KB_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_112 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_113 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_114 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' On render, each box's name attribute is its UniqueID, which for a box placed directly in
    ''' form1 is just its ID. The browser posts KB_121=text, and the framework copies that text into
    ''' Text before Load. Moving the box into a naming container prefixes the name, but matching
    ''' still works because the same UniqueID is used both ways.
    ''' </summary>
    Protected WithEvents KB_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label88 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TextChanged is raised on a postback only when the posted text differs from what the box last
    ''' rendered, and only if a handler is attached. Without AutoPostBack it waits for the next
    ''' postback caused by another control, and change events run before that control's Click.
    ''' </summary>
    Protected WithEvents KB_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_135 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_136 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_141 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_142 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_143 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_144 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_145 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_146 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label111 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label119 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label125 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label126 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Val reads digits until the first character it cannot use and gives 0 for an empty string, so
    ''' Val("12a") is 12 and raises no error, while Integer.Parse throws on the same text. Val
    ''' returns a Double, so its result still needs converting to Integer.
    ''' </summary>
    Protected WithEvents KB_151 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_152 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_153 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_154 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_155 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_156 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' CInt on a string converts through a Double and rounds half to even. Under a culture whose
    ''' decimal mark is a point, CInt("2.5") is 2 and CInt("3.5") is 4, while Integer.Parse throws
    ''' on both.
    ''' </summary>
    Protected WithEvents KB_161 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_162 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_163 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_164 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_165 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_166 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label146 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label156 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label157 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label158 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label159 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label160 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label162 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label163 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label164 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' IDs must be unique within a naming container. Copying a row in the markup without
    ''' renumbering every ID in it gives two controls the same ID, which stops the page from being
    ''' built or loaded.
    ''' </summary>
    Protected WithEvents KB_171 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_172 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_173 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_174 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_175 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_176 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The browser does not post a box whose Enabled is False, and the server ignores the posted
    ''' value of a box whose ReadOnly is True. In both cases Text after a postback is what ViewState
    ''' carried, so a value set in code survives but nothing changed in the browser does.
    ''' </summary>
    Protected WithEvents KB_181 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_182 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_183 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_184 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_185 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_186 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label191 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label192 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label200 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label201 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The TextBox HTML-encodes Text set in code when writing it into the value attribute, so
    ''' quotes and &lt; in it do not break the markup. A Label, by contrast, writes its Text
    ''' unencoded.
    ''' </summary>
    Protected WithEvents KB_191 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' CInt accepts forms that Integer.Parse rejects: CInt("&amp;H10") is 16 and CInt("1e3") is
    ''' 1000, while Integer.Parse throws on both. The two conversions are therefore not
    ''' interchangeable for checking entries.
    ''' </summary>
    Protected WithEvents KB_192 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_193 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_194 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_195 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_196 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label213 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label214 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label215 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label216 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label217 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label218 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label219 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label220 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label221 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label222 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label223 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' After KB_196 comes KB_201 because the tens and hundreds digits rise together. A block number
    ''' is therefore the ID with its last digit dropped, so 201 gives block 20, not the hundreds
    ''' digit alone.
    ''' </summary>
    Protected WithEvents KB_201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_203 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_204 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_205 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_206 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label233 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label234 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label235 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label236 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label238 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label239 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label240 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label241 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label242 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label243 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label244 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label245 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label246 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label247 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' MaxLength, if set in the markup, limits typing in the browser only. The server does not
    ''' check a posted value against it, so text of any length can arrive in Text and must be
    ''' checked again before it is stored.
    ''' </summary>
    Protected WithEvents KB_211 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_212 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_213 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_214 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_215 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_216 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label255 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label256 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label257 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label258 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label259 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label260 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label261 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label268 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label269 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label270 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label271 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label272 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label273 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label274 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_231 to KB_236 close the run of blocks whose last digit goes 1 to 6. That run has fourteen
    ''' blocks, 10 through 23, for 84 boxes from KB_101 on. A loop building these IDs ends at block
    ''' 23, because the names that follow change pattern.
    ''' </summary>
    Protected WithEvents KB_231 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_232 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_233 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_234 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_235 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_236 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label281 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label282 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label283 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label284 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label285 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label286 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label287 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label288 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label289 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label290 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label291 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label292 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label293 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label numbering jumps from Label293 to Label298 and from Label306 to Label313. A plain
    ''' numeric loop over labels must therefore check each lookup for Nothing.
    ''' </summary>
    Protected WithEvents Label298 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label299 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label300 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label301 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label302 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label303 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label304 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label305 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label306 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label313 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label314 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' From here on, each box stands between pairs of labels, one box per pair. The suffixes run
    ''' from 241 to 249.
    ''' </summary>
    Protected WithEvents KB_241 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' After KB_241 and KB_242, the next box in this class is KB_271, so suffixes 243 to 270 name
    ''' no field here. A FindControl lookup that walks suffixes upward from 241 returns Nothing at
    ''' 243.
    ''' </summary>
    Protected WithEvents Label316 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label317 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_242 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label319 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label398 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label399 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label400 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label401 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label402 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label403 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label404 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label405 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label406 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label407 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label408 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_271 to KB_279 are nine boxes in a row, with last digit 1 to 9 rather than 1 to 6. The
    ''' six-column rule of the earlier blocks gives wrong IDs here: column 7 of group 27 is KB_277,
    ''' which has no counterpart in any block above.
    ''' </summary>
    Protected WithEvents KB_271 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_272 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_273 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_274 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_275 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_276 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_277 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_278 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_279 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label418 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label419 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label420 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label421 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label422 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label423 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label424 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label425 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label426 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label427 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_281 to KB_289 are nine single boxes that use the same 1-to-9 last digit as KB_271 to
    ''' KB_279 above and KB_291 to KB_299 below. The three groups therefore line up column for
    ''' column: KB_275, KB_285 and KB_295 all end in 5.
    ''' </summary>
    Protected WithEvents KB_281 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label429 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label430 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_282 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label432 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label433 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_283 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label435 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label436 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_284 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label438 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label439 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_285 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label441 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label442 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_286 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label444 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label445 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_287 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label447 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label448 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_288 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label450 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label451 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_289 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label453 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label454 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label455 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label456 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label457 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label458 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label459 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label460 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label461 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label462 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label463 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_291 to KB_299 repeat the nine-box row of KB_271 to KB_279, ten higher, so group 29 with
    ''' last digit 3 is KB_293.
    ''' </summary>
    Protected WithEvents KB_291 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_292 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_293 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_294 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_295 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_296 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_297 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_298 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_299 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label473 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label474 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label475 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label554 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label555 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label556 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label557 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label558 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label559 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' From here the last digit runs 4 to 9 instead of 1 to 6, so a row of six is group × 10 + 4
    ''' through group × 10 + 9. Group 33 gives KB_334 to KB_339.
    ''' </summary>
    Protected WithEvents KB_334 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_335 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_336 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_337 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_338 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_339 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label566 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label567 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label568 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label569 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label570 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label571 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label572 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_344 to KB_349 form the next row, ten above KB_334. Column c from 4 to 9 in group g is KB_
    ''' followed by g × 10 + c, so group 34, column 7 is KB_347.
    ''' </summary>
    Protected WithEvents KB_344 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_345 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_346 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_347 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_348 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_349 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label579 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label580 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label581 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label582 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label583 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label584 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label585 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label586 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Every third group in this stretch, namely 35, 38 and 41, is laid out as single boxes between
    ''' label pairs rather than a row of six. Its suffixes still run 4 to 9, so KB_354 to KB_359 fit
    ''' the same g × 10 + c rule.
    ''' </summary>
    Protected WithEvents KB_354 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label588 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label589 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_355 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label591 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label592 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_356 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label594 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label595 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_357 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label597 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label598 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_358 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label600 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label601 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_359 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label603 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label604 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label605 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label606 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label607 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label608 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label609 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label610 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_364 to KB_369 return to a row of six, in group 36.
    ''' </summary>
    Protected WithEvents KB_364 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_365 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_366 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_367 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_368 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_369 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label617 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label618 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label619 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label620 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label621 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label622 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label623 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Group 37 is again a row of six. Rows and single-box groups alternate two to one through this
    ''' stretch: 33 and 34 are rows, 35 singles, 36 and 37 rows, 38 singles, and so on to 43.
    ''' </summary>
    Protected WithEvents KB_374 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_375 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_376 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_377 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_378 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_379 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label630 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label631 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label632 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label633 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label634 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label635 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label636 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_384 to KB_389, group 38, are single boxes like group 35. Each is declared after the two
    ''' labels that precede it, and they appear in suffix order.
    ''' </summary>
    Protected WithEvents KB_384 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label638 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label639 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_385 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label641 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label642 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_386 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label644 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label645 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_387 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label647 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label648 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_388 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label650 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label651 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_389 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label653 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label654 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label655 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label656 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label657 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label658 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label659 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label660 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Group 39, KB_394 to KB_399, is the last row before the suffixes pass 400.
    ''' </summary>
    Protected WithEvents KB_394 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_395 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_396 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_397 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_398 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_399 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label667 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label668 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label669 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label670 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label671 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label672 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_404 begins group 40. The hundreds digit changes here, but the groups simply continue from
    ''' 39, so 404 still splits into group 40 and column 4.
    ''' </summary>
    Protected WithEvents KB_404 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_405 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_406 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_407 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_408 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_409 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label679 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label680 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label681 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label682 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label683 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label684 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label685 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Group 41, KB_414 to KB_419, is the third and last run of single boxes.
    ''' </summary>
    Protected WithEvents KB_414 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label687 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label688 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_415 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label690 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label691 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_416 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label693 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label694 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_417 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label696 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label697 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_418 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label699 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label700 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KB_419 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label702 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label703 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label704 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label705 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label706 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label707 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label708 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label709 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Groups 42 and 43 are the final two rows; group 42 gives KB_424 to KB_429.
    ''' </summary>
    Protected WithEvents KB_424 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_425 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_426 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_427 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_428 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_429 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label716 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label717 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label718 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label719 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label720 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label721 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label722 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_434 to KB_439, group 43, end the 4-to-9 rows. From KB_334 on there are eleven groups, 33
    ''' to 43, each of six boxes, 66 in all.
    ''' </summary>
    Protected WithEvents KB_434 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_435 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_436 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_437 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_438 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_439 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' KB_901 to KB_903 share the 900 numbering with the N_900 label. Like the other boxes, they
    ''' are bound by ID.
    ''' </summary>
    Protected WithEvents KB_901 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label730 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' KB_901 to KB_903 fit neither the block rule nor the group rule above, so a loop over block
    ''' or group IDs never reaches them; they are read by name.
    ''' </summary>
    Protected WithEvents KB_902 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KB_903 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label733 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label734 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' dmy is a TextBox like the entry boxes, so its Text also comes from the posted form on each
    ''' postback, and it is bound by its ID.
    ''' </summary>
    Protected WithEvents dmy As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' WithEvents lets a method subscribe to this button's events with a Handles clause. Removing
    ''' WithEvents from a control turns every Handles clause that names it into a compile error.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Button's CausesValidation is True unless the markup sets it to False. If the page has
    ''' validators, they run when this button is clicked and can stop the postback in the browser,
    ''' so a Click handler should check Page.IsValid before acting on entries.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Labels are not input fields, and the browser never posts their Text back. A value set in
    ''' code reaches the next postback only through ViewState. It is lost if ViewState is off for
    ''' the label or the page.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TNM is a separate Label from TCD, and setting one leaves the other's Text as it was, so each
    ''' must be set explicitly.
    ''' </summary>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' HCD and HNM, like TCD and TNM, are Labels. Reading them on a postback returns what ViewState
    ''' restored, not anything browser script changed on screen.
    ''' </summary>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label311 and Label312 are declared after the buttons, though their numbers fall between
    ''' Label306 and Label313 above. The markup decides where a control appears, and binding goes by
    ''' ID, so declaration order here affects neither.
    ''' </summary>
    Protected WithEvents Label311 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label312 As Global.System.Web.UI.WebControls.Label

    '   1. ﾛｰｶﾙ変数

    Dim guserid As String                   'ﾕｰｻﾞｰID

    ''' <summary>
    ''' Dim at class level makes these fields Private to the page. A new page object is built for
    ''' every request, postbacks included. So each of these starts again at its declared default on
    ''' every request, and must be refilled from something that lasts, such as Session or ViewState,
    ''' before it is read.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer        '都道府県番号
    ''' <summary>
    ''' An Integer keeps the number but not its width. An eight-digit number written with a leading
    ''' zero, such as 01234567, is held as 1234567, so any fixed-width display or key must pad it
    ''' back. Values above 2,147,483,647 do not fit.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '保険者番号

    ''' <summary>
    ''' A Date carries a day and a time as well as the year and month. Two values in the same month
    ''' compare unequal if their days differ, so compare on Year and Month where only the month
    ''' counts. Until assigned, it holds Date.MinValue, the same value VB gives for Nothing.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                      '計算年月
    ''' <summary>
    ''' This is also a full Date, so the same default and comparison rules as gﾈﾝｹﾞﾂ apply.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' This is an Integer, so it is 0 until assigned. A stored 0 cannot be told apart from a value
    ''' that was never set.
    ''' </summary>
    Dim gdiv As Integer                     '処理区分
    ''' <summary>
    ''' This is a String, so it is Nothing until assigned.
    ''' </summary>
    Dim gmenu As String

    ''' <summary>
    ''' Each of these three is 0 until assigned. Only the trailing comments pair a field with the
    ''' codes 1, 2 and 3. Nothing in the type enforces that pairing, so it must be kept in step by
    ''' hand.
    ''' </summary>
    Dim gikbn1 As Integer                   '1:資格取得
    ''' <summary>
    ''' A value meant for the next request must be stored in Session or ViewState before the page
    ''' saves its state. A ViewState entry written after SaveStateComplete is not sent to the
    ''' browser and is gone on the next postback.
    ''' </summary>
    Dim gikbn2 As Integer                   '2:資格喪失
    Dim gikbn3 As Integer                   '3:被扶養者届

    ''' <summary>
    ''' Strings default to Nothing, not to an empty string. VB's = operator treats Nothing as equal
    ''' to "". Calling a member such as .Length or .Trim() on Nothing still throws
    ''' NullReferenceException.
    ''' </summary>
    Dim gskbn1 As String                    'ファイル番号種別　ＳＹＲＴＡ
    ''' <summary>
    ''' String.IsNullOrEmpty(gskbn2) is True for both Nothing and an empty string, matching VB's =
    ''' rule. gskbn2.Equals(""), however, throws while gskbn2 is Nothing.
    ''' </summary>
    Dim gskbn2 As String
    ''' <summary>
    ''' The &amp; operator treats Nothing as an empty string, so "A" &amp; gskbn3 gives "A" without
    ''' an exception before gskbn3 is assigned.
    ''' </summary>
    Dim gskbn3 As String

    ''' <summary>
    ''' This is a String, so it is Nothing until assigned. The same rules as the fields above apply.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' This array is declared without bounds, so it is Nothing until a ReDim or an assignment gives
    ''' it one. Until then, UBound, Length or any index throws. A ReDim without Preserve discards
    ''' the entries already held.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' cm is declared without New, so it stays Nothing until an instance is assigned. Any member
    ''' access before that throws.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' pm's type is nested in ClsCommon. Declared without New or an initializer, pm holds that
    ''' type's default until assigned: Nothing if Param_Struct is a class, or every field at its own
    ''' default if it is a structure. Like each field here, it starts over on every request.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct

End Class
End Namespace
