Namespace KLTAN13
Partial Public Class 別M画面年2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This partial class holds the page's server controls and working fields. The page markup's
    ''' Inherits attribute must name KLTAN13.別M画面年2, so renaming the namespace or class means
    ''' changing the markup too. ASP.NET builds a page class that derives from this one and assigns
    ''' each control to the field whose name matches the control's ID. That is why these fields are
    ''' Protected rather than Private. A field and its control ID must be renamed together, or the
    ''' field stays Nothing at run time.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Every control field in this class is Nothing while the page object is being constructed.
    ''' ASP.NET fills them as it builds the control tree, before the Init event. Code from Init
    ''' onward, including Page_Load and Click handlers, can use them, but field initializers and the
    ''' constructor cannot.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Text assigned to a Label in code is written to view state and comes back on postback, unless
    ''' view state is turned off for the control or the page. A heading set on the first request
    ''' therefore need not be set again on later ones.
    ''' </summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This Label holds only text and has no link to the Date fields gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ below, so
    ''' changing one leaves the other as it was. A Date put into Text with ToString uses the current
    ''' culture's format unless a format string is given.
    ''' </summary>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label IDs here are not in order and not continuous. Label8 comes before Label1, and no field
    ''' is declared for Label2 or Label7. A name such as "Label" &amp; i built in a loop therefore
    ''' finds no control for some values of i, and FindControl returns Nothing for those.
    ''' </summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numbering jumps from Label27 to Label29 here, another gap of the kind noted at Label8.
    ''' </summary>
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The input boxes come in blocks of six, most followed by a pair, as with M_1 to M_6 and then
    ''' M_7 and M_8. The same layout repeats down the page, so adding or removing a box shifts the
    ''' pattern for every block after it.
    ''' </summary>
    Protected WithEvents M_1 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' An empty box posts back an empty string in Text, never Nothing. CInt or CDec on that empty
    ''' string throws InvalidCastException, so a numeric read needs the text checked first.
    ''' </summary>
    Protected WithEvents M_2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_6 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' There are three Labels between the six boxes and the pair here. The next two groups have
    ''' two, the group before M_31 has three and the one before M_39 has two. The same 3, 2, 2, 3, 2
    ''' run repeats from M_61 on.
    ''' </summary>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' In the first half the place of box n in its group of eight is (n - 1) Mod 8, and the values
    ''' 6 and 7 mark the pair. For example, M_23 gives 22 Mod 8 = 6, the first box of a pair, and
    ''' M_12 gives 11 Mod 8 = 3, one of the six.
    ''' </summary>
    Protected WithEvents M_7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_8 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label numbers rise past each run of boxes, as here from Label39 to Label42 across M_7 and
    ''' M_8. A Label's number therefore does not tell which box it sits beside.
    ''' </summary>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_9 to M_14 begin the second group of eight, which runs to M_16.
    ''' </summary>
    Protected WithEvents M_9 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_10 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_11 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_13 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_17 to M_22 open the third group. 17 is 2 × 8 + 1, so group g, counting from 0, starts at
    ''' box 8g + 1 in the first half, up to g = 5, which starts at M_41.
    ''' </summary>
    Protected WithEvents M_17 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_18 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_19 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_20 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_21 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_22 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_24 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label88 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label89 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label90 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_25 starts group 3 under the 8g + 1 rule, since 8 × 3 + 1 = 25.
    ''' </summary>
    Protected WithEvents M_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_27 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_28 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_29 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_30 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Three Labels stand here before the pair M_31 and M_32, matching the 3, 2, 2, 3, 2 run noted
    ''' at Label37.
    ''' </summary>
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_31 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_32 As Global.System.Web.UI.WebControls.TextBox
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
    ''' <summary>
    ''' M_33 to M_40 form the last full group of the first half. With M_41 to M_46 after them, the
    ''' first half holds 46 boxes: five groups of eight plus six.
    ''' </summary>
    Protected WithEvents M_33 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_35 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_37 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_38 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label130 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_39 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_40 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label142 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label143 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label144 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_41 to M_46 have no following pair, and the next box is M_61. A control name built from a
    ''' counter between 47 and 60 finds no control.
    ''' </summary>
    Protected WithEvents M_41 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The first half ends at M_46. The next box declared, M_61, is 60 above M_1, and the second
    ''' half keeps that offset throughout.
    ''' </summary>
    Protected WithEvents M_42 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_43 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_44 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_46 As Global.System.Web.UI.WebControls.TextBox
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
    Protected WithEvents Label165 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_61 opens the second half. Each box from M_61 to M_106 is 60 above a first-half box in the
    ''' same place of its group. M_67 is the first of a pair just as M_7 is, and M_106 ends the
    ''' second half as M_46 ends the first.
    ''' </summary>
    Protected WithEvents M_61 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_62 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_63 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_64 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_65 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_66 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' In the second half the place in a group is (n - 61) Mod 8. For example, M_75 gives 14 Mod 8
    ''' = 6, the first of the pair that follows M_69 to M_74.
    ''' </summary>
    Protected WithEvents M_67 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_68 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label191 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label192 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numbering goes from Label194 to Label197 here, with no fields named Label195 or
    ''' Label196. Label207 and Label208 are declared near the end of the class instead of in this
    ''' run.
    ''' </summary>
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label200 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label201 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label202 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_69 to M_74 are the six boxes of the second group in the second half, each 60 above M_9 to
    ''' M_14.
    ''' </summary>
    Protected WithEvents M_69 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_70 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_71 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_72 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_73 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_74 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label215 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label216 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_75 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_76 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label219 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label220 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label221 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label222 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label223 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label224 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label225 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label226 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label227 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_77 to M_84 mirror M_17 to M_24, 60 apart box for box.
    ''' </summary>
    Protected WithEvents M_77 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_78 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_79 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_80 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_81 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_82 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label238 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_83 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_84 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label241 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label242 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label243 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label244 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label245 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label246 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label247 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label249 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label250 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label251 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label252 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label253 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_85 to M_92 mirror M_25 to M_32. Like that group, it has three Labels, Label260 to
    ''' Label262, before its pair.
    ''' </summary>
    Protected WithEvents M_85 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_86 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_87 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_88 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_89 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_90 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label260 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label261 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label262 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_91 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_92 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label265 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label266 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label267 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label268 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label269 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label270 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label271 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label272 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label273 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label274 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label275 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label276 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_93 to M_100 form the last full group of eight. (93 - 61) Mod 8 = 0 shows that M_93 is the
    ''' first of its six.
    ''' </summary>
    Protected WithEvents M_93 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_94 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_95 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_96 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_97 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_98 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label283 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label284 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_99 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_100 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label287 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label288 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label289 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label290 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label291 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label292 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label293 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label294 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label295 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label296 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label297 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label298 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' M_101 to M_106 end the numbered blocks, again without a following pair.
    ''' </summary>
    Protected WithEvents M_101 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The second half has 46 boxes, M_61 to M_106, the same count as M_1 to M_46, so the two
    ''' halves hold 92 boxes in all.
    ''' </summary>
    Protected WithEvents M_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_103 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents M_105 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A loop of n from 1 to 46 that also reads box n + 60 reaches every grouped box exactly once
    ''' and builds no name that finds nothing. For example, n = 46 reads M_46 and M_106.
    ''' </summary>
    Protected WithEvents M_106 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' M_901 to M_903 are numbered apart from the blocks. A loop over M_1 to M_106 never reaches
    ''' them.
    ''' </summary>
    Protected WithEvents M_901 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Label306 and Label307 lie between M_901 and M_902, and Label309 between M_902 and M_903.
    ''' These three boxes do not follow the six-and-pair pattern.
    ''' </summary>
    Protected WithEvents Label306 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label307 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_902 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label309 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents M_903 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' WK3 is a TextBox, so its Text is posted back with the form and restored on each postback,
    ''' while the Private fields below start over on every request.
    ''' </summary>
    Protected WithEvents WK3 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' WithEvents lets a Click handler attach with a Handles clause on this button. Removing
    ''' WithEvents, or renaming the field alone, makes such a clause fail to compile.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Clicking either button posts the form back. Page_Load runs again before the Click handler,
    ''' on the same new page object, so work in Page_Load that is not guarded by IsPostBack repeats
    ''' before the click is handled.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are Labels, so text the code puts in them is carried in view state
    ''' across postbacks, unlike the Private fields below.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These two Labels are declared apart from Label202 and Label215, which are near them in
    ''' number. Binding goes by control ID, not by the order of declarations, so their place in this
    ''' file has no effect.
    ''' </summary>
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' This field and the ones below it belong to the page instance. ASP.NET creates a new page
    ''' object for every request, including postbacks. Any value set here is gone on the next
    ''' request unless it is restored each time, for example from ViewState or Session.
    ''' </summary>
    Private guserid As String '★ログインＩＤ

    ''' <summary>
    ''' Before assignment this holds 0, and so does the field below it. A real row number of 0
    ''' therefore cannot be told apart from no row being set.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer '★登録時の都道府県行番号
    ''' <summary>
    ''' This holds the insurer row number at registration and is set apart from the prefecture row
    ''' number above, so assigning one leaves the other at 0.
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer '★登録時の保険者行番号
    ''' <summary>
    ''' Both year fields have the same existing comment and both are Date, not a year number. Before
    ''' assignment they hold the default Date value, Date.MinValue, which is not a year from the
    ''' table.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date '★年度(Ｍ表用)
    ''' <summary>
    ''' Date.MinValue.Year is 1, so reading Year from either field before assignment gives 1.
    ''' Comparing with = compares the full date and time, so two values in the same year but in
    ''' different months are not equal.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date '★年度(Ｍ表用)

    ''' <summary>
    ''' gdiv starts at 0 and gmenu starts as Nothing. Because these fields do not survive a
    ''' postback, a value passed in from the previous screen must be stored again on every request
    ''' if it is needed at registration.
    ''' </summary>
    Private gdiv As Integer '★試算結果画面から(登録用)
    ''' <summary>
    ''' gmenu Is Nothing is True before assignment, and gmenu = "" is also True then, so only an Is
    ''' Nothing test tells an unset value from an empty one. gdiv likewise holds 0 both before
    ''' assignment and after a 0 is passed in.
    ''' </summary>
    Private gmenu As String '★試算結果メニューから(登録用)

    ''' <summary>
    ''' These three Integer fields start at 0, and the three String fields below start as Nothing.
    ''' In VB the = operator treats Nothing as equal to an empty string. Calling a String method on
    ''' Nothing, such as Trim or Length, throws instead.
    ''' </summary>
    Private gikbn1 As Integer
    ''' <summary>
    ''' The trailing numbers 1 to 3 match across gikbn and gskbn, but nothing in these declarations
    ''' links gikbn1 to gskbn1, so each of the six fields is set and read on its own.
    ''' </summary>
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    ''' <summary>
    ''' Concatenating Nothing with &amp; yields the other operand without an exception, so gskbn1
    ''' &amp; "x" gives "x" before gskbn1 is assigned.
    ''' </summary>
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    ''' <summary>
    ''' This key starts as Nothing until it is set.
    ''' </summary>
    Private gchkkey As String '数値チェック
    ''' <summary>
    ''' This array is declared without a size, so it is Nothing until it is assigned or given a size
    ''' with ReDim. Reading its Length or any element before then throws a NullReferenceException. A
    ''' ReDim without Preserve throws away whatever it held before.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' The initializer runs each time a page object is constructed, which is once per request, so
    ''' state held by this instance does not carry from one request to the next.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' This value is also created anew with each page object, before Page_Load runs, so anything
    ''' stored in it on one request is absent on the next postback.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct
End Class
End Namespace
