Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This partial class holds the page's control fields and its per-request state. Each control
    ''' field is bound by matching its name to a control ID in the markup, so renaming only one side
    ''' leaves the field Nothing at run time. The fields are Protected WithEvents so the page class
    ''' generated from the markup can assign them and handlers can attach with Handles clauses. Web
    ''' Forms allows one visible server form per page, and the text boxes and buttons must sit
    ''' inside it to post back or raise events.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' A Button submits the whole form when clicked, so every text box value is posted with it. Its
    ''' Click handler runs only after Load and after the posted values have been loaded into the
    ''' boxes. Because CausesValidation defaults to True, any validators on the page run before that
    ''' handler.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Label renders as a span element that the user cannot edit. These four therefore show only
    ''' what server code writes into their Text, and nothing typed in the browser can reach them.
    ''' </summary>
    Protected WithEvents 表題区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DIV and 診療月 are text boxes among labels, so their values return in the form post on every
    ''' round trip; labels keep their text across postbacks only through view state.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TextBox.Text is always a String, and an empty box gives an empty string rather than Nothing.
    ''' A month read from this box must be parsed and checked before it is used as a Date; for
    ''' example, a blank entry or 13 as a month fails a date conversion.
    ''' </summary>
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' 計算, 年月 and 区分名 are Labels like 区分. Any figure shown in them exists on the server only as the
    ''' Text that code last assigned, so a handler that needs the number must convert that text or
    ''' compute the number again.
    ''' </summary>
    Protected WithEvents 計算 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label11 to Label28 have numbered names, not descriptive ones. Only the markup shows which
    ''' caption or value each one carries, so look up the ID in the markup before changing a field
    ''' or its text.
    ''' </summary>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text001 is declared as a Label, not a TextBox, despite its name. It renders no input
    ''' element, so the user cannot type into it and the form post carries no value for it.
    ''' </summary>
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Within each group the box names run 1, 2, 3, 9, 8, 4, 5, 6. Declaration order has no effect
    ''' on binding, layout or tab order, which all come from the markup.
    ''' </summary>
    Protected WithEvents FC1_011 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each box in these groups returns its Text as a String on postback, and an empty box gives an
    ''' empty string. A typed value must be converted and range-checked before it is stored or used
    ''' in arithmetic; CInt("") throws InvalidCastException instead of giving 0.
    ''' </summary>
    Protected WithEvents FC1_012 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_013 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_019 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_018 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_014 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_015 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_016 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A block of nine Labels stands between each pair of box groups. This first block is Label37
    ''' to Label45, and the same block of nine repeats eight more times, ending with Label181 to
    ''' Label189 before the tenth group.
    ''' </summary>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' From this second group through the ninth, each group adds a column 0 box, such as FC1_020.
    ''' These groups hold nine boxes, while the first and the tenth hold eight. A loop that builds
    ''' names from group and column must allow for the column that exists only in some groups.
    ''' </summary>
    Protected WithEvents FC1_020 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_021 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_022 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_023 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_029 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_028 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_024 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_025 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_026 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A group number n from 1 to 9 becomes the two digits 0n. Group 3, column 4 is therefore
    ''' FC1_034: "FC1_" &amp; n.ToString("00") &amp; "4" gives that ID, but n.ToString() gives
    ''' FC1_34, which matches no field.
    ''' </summary>
    Protected WithEvents FC1_030 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_031 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_032 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_033 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_039 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_038 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_034 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_035 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_036 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FC1_040 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_041 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_042 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_043 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_049 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_048 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_044 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_045 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_046 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FC1_050 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_051 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_052 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_053 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_059 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_058 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_054 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_055 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_056 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label111 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FC1_060 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_061 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_062 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_063 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_069 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_068 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_064 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_065 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_066 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label128 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label130 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label131 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label132 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FC1_070 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_071 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_072 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_073 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_079 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_078 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_074 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_075 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_076 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label145 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label146 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FC1_080 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_081 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_082 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_083 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_089 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_088 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_084 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_085 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_086 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label163 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label164 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label165 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This ninth group, FC1_090 to FC1_099, is the last one with a column 0 box. It is also the
    ''' last group whose two-digit prefix starts with 0.
    ''' </summary>
    Protected WithEvents FC1_090 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_091 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_092 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_093 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_099 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_098 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_094 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_095 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_096 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The last block of nine Labels, Label181 to Label189, sits between the ninth box group and
    ''' the tenth.
    ''' </summary>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The names are FC1_ plus a two-digit group and a one-digit column, so this tenth group reads
    ''' 101 to 109 instead of continuing past 099.
    ''' </summary>
    Protected WithEvents FC1_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_103 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Formatting the group number with "00" turns 10 into "10", so the naming rule used for the
    ''' earlier groups reaches FC1_109 here without a special case. Column 0 has no box in this
    ''' group, so a name built as FC1_100 binds to nothing.
    ''' </summary>
    Protected WithEvents FC1_109 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FC1_106 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A handler written with Handles 登録ボタン.Click compiles only while this field stays WithEvents.
    ''' On a postback that handler runs after Page_Load, so anything Load sets, such as the private
    ''' fields below, is ready when it runs.
    ''' </summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Like any Button, this one posts the form and, unless CausesValidation is set to False, runs
    ''' page validation first. A failing validator on the boxes can therefore stop its Click from
    ''' doing anything, even if the button only navigates.
    ''' </summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD, TNM, HCD and HNM are four separate Labels, each with its own Text. Nothing in this
    ''' class ties one to another, so code that changes one must also set any of the others that
    ''' should agree with it.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Label206 and Label207 have numbered names, so their role shows only in the markup and in the
    ''' code that sets their Text.
    ''' </summary>
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' These fields live on the page instance, and Web Forms builds a new instance for every
    ''' request, so none of them carry over to a postback. Each one must be set again on every
    ''' request before it is read. Until then the Strings are Nothing, the Integers 0 and the Dates
    ''' 1 January of year 1.
    ''' </summary>
    Private guserid As String 'ユーザーID
    ''' <summary>
    ''' Held as an Integer, so a code written with leading zeros loses them, for example 01 becomes
    ''' 1. Text rebuilt from this value must be zero-filled again to match such a code.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer '当県県番号
    ''' <summary>
    ''' An Integer holds at most 2,147,483,647. A ten-digit code such as 3000000000 cannot be stored
    ''' here, and CInt on that text throws OverflowException.
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer '保険者番号
    ''' <summary>
    ''' A Date always carries a day, so a year-month held here is pinned to some fixed day.
    ''' Comparing it with another Date is sound only when both sides use that same day.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date 'メニュー画面表示年月
    ''' <summary>
    ''' A year held in a Date also carries a month and a day. If it is written to a Label through
    ''' ToString, the text follows the current culture's format, so an explicit format such as
    ''' "yyyy" keeps the display the same on every server.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date 'メニュー画面表示年度
    ''' <summary>
    ''' An Integer cannot be Nothing, so 0 stands both for "not yet set on this request" and for a
    ''' real value of 0. Code that must tell the two apart needs a separate flag.
    ''' </summary>
    Private gdiv As Integer '更新区分
    ''' <summary>
    ''' The VB = operator treats Nothing and an empty String as equal, so gmenu = "" is True before
    ''' any assignment. Calling gmenu.Length at that point throws NullReferenceException instead.
    ''' </summary>
    Private gmenu As String 'メニュー区分
    ''' <summary>
    ''' gikbn1 to gikbn3 are Integers and gskbn1 to gskbn3 are Strings, matched only by their
    ''' numeric suffix. Nothing in this class keeps an Integer and its String in step, so each must
    ''' be set on its own.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    ''' <summary>
    ''' Under the default Option Compare Binary, = compares this key ordinally. Two keys that differ
    ''' only in letter case, or in full-width versus half-width characters, do not match.
    ''' </summary>
    Private gchkkey As String

End Class
End Namespace
