Namespace KLTAN13
Partial Public Class V03画面03 : Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET fills each Protected WithEvents field with the server control whose ID has the same
    ''' name. A field name must stay equal to its ID in the .aspx markup, or the field stays
    ''' Nothing. WithEvents is what lets a Handles clause in this class attach to the control's
    ''' events, so removing it breaks any such handler at compile time.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 明細表題区分 has no suffix, while the next field and 明細表題区分２ add one. The three are separate
    ''' controls, and renaming any of them in the markup leaves the matching field Nothing.
    ''' </summary>
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The suffix here is the full-width digit one. An ID string built with the ASCII digit, such
    ''' as "明細表題区分" &amp; 1, yields 明細表題区分1 and does not match this control.
    ''' </summary>
    Protected WithEvents 明細表題区分１ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV is a TextBox while its neighbours are labels, so its text is posted back with the form
    ''' and can arrive changed by the browser.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' 明細表題区分２ also ends with a full-width digit, two. The same rule applies: an ID assembled from
    ''' an ASCII 2 names a control that does not exist.
    ''' </summary>
    Protected WithEvents 明細表題区分２ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 年月 is a Label, so its text is for display only. On a postback it comes back only through
    ''' view state, never from the browser, so any value the server needs must be kept or reloaded
    ''' by the server itself.
    ''' </summary>
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label1 and Label2 are declared after Label3 and the title labels. The order of these fields
    ''' has no effect on where controls appear, which comes from the markup alone.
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
    ''' <summary>
    ''' Label16 follows Label12 directly, because Label13 to Label15 have no field. A loop that
    ''' builds "Label" &amp; n for n from 1 to 23 must expect those three lookups to find nothing.
    ''' </summary>
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The VN3_ numbers are not contiguous. This row has seven boxes, 101, 102 and 104 through 108,
    ''' with no 103, and the next row has only 111, 115, 116 and 118. Code that builds an ID as
    ''' "VN3_" &amp; n and looks it up must expect no control for the numbers that are skipped.
    ''' </summary>
    Protected WithEvents VN3_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_102 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' With no VN3_103, position and number part company from here on. Counting boxes in this row
    ''' from one, the third box is VN3_104 and the seventh is VN3_108. Code that indexes by position
    ''' must map positions to numbers rather than add the position to 100.
    ''' </summary>
    Protected WithEvents VN3_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_108 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label36 to Label40 are five labels between the first and second box rows. Their numbers do
    ''' not continue from Label23, so the label numbering has gaps just as the box numbering does.
    ''' </summary>
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VN3_111 opens the shortest row. For n from 110 to 118, a box exists only when n mod 10 is 1,
    ''' 5, 6 or 8, so VN3_112 to VN3_114 and VN3_117 are absent.
    ''' </summary>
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
    ''' <summary>
    ''' From here the rows are denser. 121 through 128 give eight boxes, and each row from 130 to
    ''' 210 gives nine, x0 through x8, so 130 through 138 is one row.
    ''' </summary>
    Protected WithEvents VN3_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_128 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' From Label62 on, each label group holds nine consecutive numbers, and the groups start 18
    ''' apart: 62, 80, 98 and so on up to 224. The nine numbers between two groups belong to no
    ''' Label field.
    ''' </summary>
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VN3_130 begins the first full row. A row r, counted from 0, starts at 130 + 10 * r. For
    ''' example, r = 4 gives VN3_170, and that row ends at VN3_178.
    ''' </summary>
    Protected WithEvents VN3_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_135 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_136 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_137 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_138 As Global.System.Web.UI.WebControls.TextBox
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
    ''' No VN3_ number ends in 9. VN3_109, VN3_119 and every x9 up to VN3_219 are absent, so a loop
    ''' over x0 to x9 must stop at x8 or skip the missing ID.
    ''' </summary>
    Protected WithEvents VN3_140 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_141 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_142 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_143 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_144 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_145 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_146 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_147 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_148 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label101 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label102 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label103 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label104 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_150 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_151 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_152 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_153 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_154 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_155 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_156 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_157 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_158 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label119 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each of these boxes posts its text back as a string, and an empty box posts an empty string.
    ''' CInt or CDec on that empty string throws InvalidCastException, so the empty case has to be
    ''' handled before any numeric conversion.
    ''' </summary>
    Protected WithEvents VN3_160 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_161 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_162 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_163 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_164 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_165 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_166 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_167 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_168 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label142 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text in a box reaches the server exactly as typed, with any spaces, letters or separators
    ''' left in. Anything that reads these boxes as numbers must therefore cope with text that is
    ''' not a number.
    ''' </summary>
    Protected WithEvents VN3_170 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_171 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_172 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_173 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_174 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_175 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_176 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_177 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_178 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label156 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label157 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label158 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label159 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label160 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_180 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_181 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_182 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_183 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_184 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_185 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The boxes from VN3_130 to VN3_218 form a nine-by-nine grid. The row is (n - 130) \ 10 and
    ''' the column is n mod 10, so this box, VN3_186, sits in row 5 and column 6, both counted from
    ''' 0.
    ''' </summary>
    Protected WithEvents VN3_186 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_187 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_188 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label177 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label178 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VN3_190 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_191 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_192 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_193 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_194 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_195 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_196 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_197 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_198 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label191 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label192 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' As Protected fields of the page, these boxes are reachable from this class and from any
    ''' class derived from it. Each field refers only to the control built for the current request.
    ''' </summary>
    Protected WithEvents VN3_200 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_203 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_204 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_205 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_206 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_207 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_208 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label213 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label214 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VN3_210 to VN3_218 is the last full row of nine. The row after it has no VN3_220, so the
    ''' pattern of starting each row at x0 ends here.
    ''' </summary>
    Protected WithEvents VN3_210 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_211 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_212 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_213 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_214 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_215 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_216 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_217 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_218 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label224 to Label232 form the last nine-label group. No label lies between the final box row
    ''' and the two buttons, and Label233 to Label248 have no field.
    ''' </summary>
    Protected WithEvents Label224 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label225 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label226 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label227 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The last row starts at 221, not 220, so it holds eight boxes, 221 through 228.
    ''' </summary>
    Protected WithEvents VN3_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_227 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' VN3_228 is the highest box number. Of the 128 IDs from VN3_101 to VN3_228, only 108 have
    ''' controls, so a loop over that whole range finds nothing for 20 of them.
    ''' </summary>
    Protected WithEvents VN3_228 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Both buttons post the whole form back, so the contents of every VN3_ box reach the server on
    ''' either click, not only when saving.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A click on this button runs the full page lifecycle. Page_Load runs before the Click
    ''' handler, so any code there that is not guarded by IsPostBack also runs when this button is
    ''' clicked.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels, so the browser never sends their text back. A value shown
    ''' in them and needed again on a postback must be kept by the server, for example in view
    ''' state.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label249 and Label250 sit after the four labels above. They are the only labels with numbers
    ''' above Label232.
    ''' </summary>
    Protected WithEvents Label249 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label250 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' These class-level Dim fields are Private. A new page instance serves each request, so every
    ''' value here starts over on each postback and must be set again before use.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' As Integer these numbers keep no leading zeros, so any padded text form must be rebuilt
    ''' wherever one is shown or compared as text.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' An Integer holds at most 2,147,483,647. Converting text of eleven or more digits, or a
    ''' ten-digit value above that limit, with CInt throws OverflowException.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer

    ''' <summary>
    ''' Until assigned, both Date fields hold the Date default, midnight on 1 January of year 1. In
    ''' VB, comparing that value with = Nothing gives True.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' A Date carries a time of day as well as a date. Comparing gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ, or either of
    ''' them against another Date, with = treats the same day at two different times as unequal.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv is an Integer while DIV is a TextBox, so moving a value between them means converting
    ''' it each way. CInt on DIV's posted text throws InvalidCastException when that text is empty
    ''' or is not a number.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' gmenu starts as Nothing on each request. A Select Case or an = test against "" treats that
    ''' Nothing as an empty string, so the unset value and an empty string take the same branch.
    ''' </summary>
    Dim gmenu As String

    ''' <summary>
    ''' The Integer fields start at 0 and the String fields at Nothing. A String left at Nothing
    ''' equals "" under VB's = operator, but calling a member such as Length on it throws.
    ''' </summary>
    Dim gikbn1 As Integer
    ''' <summary>
    ''' Because 0 is also the starting value, gikbn1 to gikbn3 give no way to tell a field
    ''' deliberately set to 0 from one that was never set on this request.
    ''' </summary>
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    ''' <summary>
    ''' Under VB's &amp; operator, Nothing &amp; "x" gives "x". Concatenating an unset gskbn field
    ''' therefore adds nothing rather than throwing, while a method call on it still fails.
    ''' </summary>
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    ''' <summary>
    ''' gchkkey starts as Nothing on each request. Compared with = against another string, it tests
    ''' equal to both Nothing and "", so an unset key matches an empty one.
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Declared with empty parentheses and no size, gupdchk is Nothing, not a zero-length array,
    ''' until it is assigned or ReDim'd. Length or UBound on it before then throws, and a ReDim
    ''' without Preserve discards what it held.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' cm is Nothing until an instance is assigned, so any call through it before that throws.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' pm is created by its field initializer whenever a page instance is built. Every request gets
    ''' a new pm, and nothing stored in it carries over to the next postback.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

End Class
End Namespace
