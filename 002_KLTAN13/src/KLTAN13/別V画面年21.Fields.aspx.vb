Imports System.Data.SqlClient
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.FriendlyUrls.Resolvers
Imports System.Math
Namespace KLTAN13
Partial Public Class 別V画面年21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field is bound to the markup element with the same ID when the page is built. A
    ''' field renamed here without renaming its ID stays Nothing, and its first use throws a
    ''' NullReferenceException.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Declares the server controls and per-request variables of the page 別V画面年21. Gamen_Check, in
    ''' the other part of this partial class, uses the V_ text boxes. They form rows of amount
    ''' entries, six per row except two rows of five. Gamen_Check reads every row, rewrites each
    ''' box, and writes column sums into V_91A through V_96A. Labels such as 年度, 区分名 and the 項目
    ''' series only display text, and the Button fields raise the page's click events. The
    ''' g-prefixed variables at the end start at their type defaults on every request.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' 年度 and 区分名 are Labels, so the browser does not post their text back. A value set in code
    ''' survives a postback only through view state, and is lost if view state is turned off for the
    ''' control or the page.
    ''' </summary>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The 項目 labels (項目101 to 項目108, 項目110, 項目118 and 項目95 to 項目98) are interleaved with the rows
    ''' of text boxes. Only their IDs tie them to the markup, so moving their declarations here has
    ''' no effect on the page layout.
    ''' </summary>
    Protected WithEvents 項目101 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The text box numbers are not contiguous and do not follow declaration order. For example,
    ''' V_111 sits between V_5 and V_6, and V_300 to V_305 sit between V_65A and V_56. Code that
    ''' walks the boxes therefore cannot rely on numeric sequence.
    ''' </summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Editable, enabled text boxes post their current text back on each postback. Gamen_Check
    ''' therefore works on what the user last typed, not on a value set in code during an earlier
    ''' request.
    ''' </summary>
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' V_111 is declared fifth in the first row, before V_6. Gamen_Check adds it into V_95A, while
    ''' V_6 goes to V_96A. V_113, V_115, V_117, V_119, V_121, V_123 and V_127 take the same fifth
    ''' slot in later rows.
    ''' </summary>
    Protected WithEvents V_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目102 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_12 opens the second row. Like every full row, its six boxes are declared in the column
    ''' order of V_91A to V_96A, which is also the order Gamen_Check checks them in, and so the
    ''' order that decides focus.
    ''' </summary>
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_113 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目103 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目104 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_117 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 項目105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents 項目118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The A suffix does not mark a total here. V_61A to V_65A and V_118A are input boxes that are
    ''' checked and summed like the others, and V_61A is a separate control from V_61, which is
    ''' declared further down.
    ''' </summary>
    Protected WithEvents V_61A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_62A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_63A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_64A As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' V_118A fills the fifth column of its row, even though its number sits outside the V_61A to
    ''' V_65A run around it.
    ''' </summary>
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
    ''' <summary>
    ''' V_300 to V_305 is the only full row numbered consecutively. Gamen_Check checks it between
    ''' the V_61A row and the V_56 row, matching this declaration order.
    ''' </summary>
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
    ''' <summary>
    ''' V_56 and V_56A are different controls in different rows, and the same holds for V_58 and
    ''' V_58A, V_59 and V_59A, and V_60 and V_60A. V_56 belongs to the six-box row ending in V_61,
    ''' V_56A belongs to a five-box row, and both feed V_91A.
    ''' </summary>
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
    ''' V_51A to V_55A form a row of five boxes with no fifth-column entry. Gamen_Check therefore
    ''' has no term from this row in the V_95A sum, which has ten terms where the other totals have
    ''' twelve.
    ''' </summary>
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label163 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_56A to V_60A is the second five-box row. Its first four boxes feed V_91A to V_94A, and
    ''' V_60A feeds V_96A.
    ''' </summary>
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
    ''' <summary>
    ''' In this last input row, V_89 feeds V_91A. V_91, V_92 and V_93 feed V_92A, V_93A and V_94A,
    ''' and V_94 feeds V_96A. Each of these boxes is one step off from the total box whose number it
    ''' shares.
    ''' </summary>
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
    ''' V_91A to V_96A receive computed sums. Gamen_Check overwrites their Text on every call, so
    ''' anything typed into them is replaced and never validated.
    ''' </summary>
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' V_97A and V_98A sit after the six totals but are plain amount inputs. Gamen_Check validates
    ''' and formats them, but they are not part of any sum.
    ''' </summary>
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_901, V_902 and V_903 are the only text boxes whose content is not treated as a number.
    ''' Gamen_Check passes each box's Text and MaxLength to cm.StrCut and stores the result, so the
    ''' MaxLength set in the markup decides what is passed.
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
    ''' Handles clauses on these buttons need the WithEvents field. Removing WithEvents or renaming
    ''' the field without updating the handlers stops the click handlers from compiling.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' 戻るボタン, like 登録ボタン, is a WithEvents Button. A click handler bound to it runs during the
    ''' postback, after the text boxes have already taken their posted values.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    '○画面共通        '共通クラス


    '★変数
    Dim guserid As String               'ログインユーザーＩＤ
    ''' <summary>
    ''' This is declared as Integer, so leading zeros in the code are not kept. A code entered as 01
    ''' is held as 1 and has to be padded again when it is shown or compared as text.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer      'ログインユーザーの所属する都道府県コード
    ''' <summary>
    ''' The same Integer rule as for the prefecture code applies, so leading zeros are not kept.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer         'ログインユーザーの所属する保健者コード
    ''' <summary>
    ''' A Date also carries a day and a time, but only the year and month are meaningful here, so
    ''' comparisons should ignore the rest. Until it is assigned, it holds the default 1/1/0001
    ''' rather than a null, so an unset period compares equal to Date.MinValue.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                  '処理年月（この年月のデータを表示）
    ''' <summary>
    ''' This is another Date with the same 1/1/0001 default. It is kept separately from gﾈﾝｹﾞﾂ, so
    ''' assigning one does not update the other.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' The variables from here on are instance fields of the page. ASP.NET builds a new page object
    ''' for each request, so a value assigned during one request is gone on the next postback unless
    ''' code sets it again. gdiv is an Integer and so starts at 0.
    ''' </summary>
    Dim gdiv As Integer                 '事業者の抽出単位（'1':健保組合、’2’:市町村、’3’:国保組合）
    ''' <summary>
    ''' gmenu is a String, so it starts as Nothing rather than an empty string. VB's = operator
    ''' treats Nothing and "" as equal, but calling a member such as Length on it throws until it is
    ''' assigned.
    ''' </summary>
    Dim gmenu As String                 'メニュー画面で選択された処理名
    ''' <summary>
    ''' gikbn1 to gikbn3 start at 0 and gskbn1 to gskbn3 start at Nothing. A 0 or Nothing read from
    ''' them cannot tell an unassigned field from one set to that value.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' gchkkey is Nothing until assigned, and it has the same per-request lifetime as the fields
    ''' above.
    ''' </summary>
    Dim gchkkey As String


End Class
End Namespace
