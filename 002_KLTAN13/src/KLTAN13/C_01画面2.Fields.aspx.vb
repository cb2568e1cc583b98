' Declares the server controls and working fields of the C_01画面2 page. The other part of this
' partial class holds the event code. ASP.NET fills each Protected WithEvents field at run time
' with the control in the page markup whose ID matches the field name. If a field is renamed here
' but its markup ID is not, that field stays Nothing. The input area is a block of CC_ text boxes
' named by row and column, with a run of labels before each row. The g-prefixed fields are private
' instance fields, so their values last only as long as one request's page object.
Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The one server-side form on the page. Every input control below must sit inside it for its
    ''' value to be posted back and reloaded into these fields.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents lets the other part of the class attach a Click handler to this button with a
    ''' Handles clause. If this declaration is removed or renamed, that clause no longer compiles.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 計算 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV, 診療月 and NENTUKI are text boxes among labels of similar names. On a postback, a TextBox
    ''' takes its Text from the posted form values, while a Label's Text is never posted by the
    ''' browser. So these three return what the user sent, not what the server last wrote.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These two labels share their names, minus the g prefix, with the Date fields gﾈﾝﾄﾞ and
    ''' gﾈﾝｹﾞﾂ, but they are separate members. The labels hold strings and the fields hold Date
    ''' values, so any value moved between them must be converted each way.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENTUKI As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text001 is declared as a Label, the same type as the numbered labels around it, not as a
    ''' TextBox. Code that reads or sets it works through Label members only.
    ''' </summary>
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' CC_ names encode a row and a column: CC_0RC for rows 1 to 9 and CC_10C for row 10. For
    ''' example, CC_034 is row 3, column 4. Columns 1 to 6, 8 and 9 appear in every row, and column
    ''' 0 appears only in rows 2 to 9. No row has a column 7. The declaration order within a row (0,
    ''' 1, 2, 3, 9, 8, 4, 5, 6) does not affect the layout, which comes from the markup.
    ''' </summary>
    Protected WithEvents CC_011 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_012 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_013 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_019 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_018 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_014 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_015 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_016 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each run of nine labels comes just before a row of CC_ boxes. The runs start at Label38,
    ''' Label56, Label74 and so on, each 18 above the last. No Label47 to Label55 or similar gaps
    ''' are declared, so code that addresses these labels by number must follow the same steps.
    ''' </summary>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Row 2 is the first row with a column 0 box. Code that builds IDs such as CC_010 with
    ''' FindControl gets Nothing for that ID, because row 1 has no such control, and must check for
    ''' Nothing before using the result.
    ''' </summary>
    Protected WithEvents CC_020 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_021 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_022 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_023 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_029 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_028 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_024 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_025 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_026 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_030 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_031 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_032 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_033 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_039 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_038 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_034 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_035 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_036 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_040 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_041 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_042 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_043 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_049 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_048 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_044 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_045 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_046 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_050 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_051 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_052 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_053 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_059 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_058 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_054 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_055 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_056 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label111 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_060 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_061 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_062 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_063 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_069 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_068 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_064 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_065 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_066 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label128 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label130 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label131 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label132 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_070 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_071 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_072 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_073 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_079 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_078 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_074 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_075 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_076 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label146 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_080 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_081 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_082 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_083 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_089 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_088 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_084 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_085 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_086 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label164 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label165 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CC_090 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_091 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_092 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_093 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_099 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_098 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_094 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_095 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_096 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Row 10 uses the prefix CC_10, so the rule "two-digit row plus column digit" still builds
    ''' every name. Row 10, column 9 gives "10" and "9", which is CC_109. Like row 1, this row has
    ''' no column 0 box, so there is no CC_100.
    ''' </summary>
    Protected WithEvents CC_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_103 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_109 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CC_106 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' 登録ボタン and 戻るボタン are declared WithEvents so their Click handlers can be wired with Handles
    ''' clauses in the other part of the class. Both post the form like any Button.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are display-only labels. Their Text on a postback comes from view
    ''' state or from code, never from the browser's posted values.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label207 and Label208 are declared after the buttons and the four display labels, apart from
    ''' the numbered runs before the CC_ rows. Their numbers follow the last run, which ends at
    ''' Label190.
    ''' </summary>
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label

    'ユーザのID
    Dim guserid As String
    ''' <summary>
    ''' Integer field that starts at 0 for each new page object. Any method that reads it before it
    ''' is assigned in the current request sees 0, not a value from an earlier request.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    '保険者対象を保持
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    '年月の内容を保持
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Declared as a Date like gﾈﾝｹﾞﾂ. Date is a value type, so until it is assigned it holds
    ''' Date.MinValue rather than a null reference. In VB, comparing it with Nothing tests for that
    ''' default value.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    '区分を保持
    Dim gdiv As Integer
    ''' <summary>
    ''' String field that is Nothing at the start of each request. A member call on it, such as Trim
    ''' or Substring, raises NullReferenceException if it runs before the field is assigned.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 to gikbn3 and gskbn1 to gskbn3 form three Integer and String pairs with matching
    ''' digits. Each Integer starts at 0 and each String at Nothing per request. Code that sets one
    ''' half of a pair does not change the other half.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    ''' <summary>
    ''' String field kept only on the current page object. On a later postback it is Nothing again
    ''' unless some method sets it during that request.
    ''' </summary>
    Dim gchkkey As String

    'ｸﾗｽobjの設定
    'Class内のすべてのｸﾗｽ、ﾒｿｯﾄﾞで使えるよう共有とします。
    ''' <summary>
    ''' Shared in the comment above means usable from every method of the class. Without the Shared
    ''' keyword these are instance fields, so each request's page object has its own cm and pm.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct 'ﾊﾟﾗﾒｰﾀ用


End Class

End Namespace
