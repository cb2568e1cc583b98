Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field name must equal the ID of a control in the .aspx markup. The class built
    ''' from the markup derives from this one and assigns each field by that name, which is why the
    ''' fields are Protected and not Private. A field whose ID is missing from the markup stays
    ''' Nothing.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents is what lets a method in any part of this partial class attach to this button's
    ''' Click with a Handles clause; without it such a clause does not compile. A Button submits the
    ''' form by default, so its click arrives as a postback, and Page_Load runs before the click
    ''' handler does.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Text that code assigns to a Label is kept in view state while view state is enabled, so on a
    ''' postback the label shows the last assigned text unless code assigns it again.
    ''' </summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ﾈﾝﾄﾞ and ﾈﾝｹﾞﾂ share their names with the Date fields gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ, less the g.
    ''' Label.Text takes a String, so a Date placed here goes through a format, and Date.ToString
    ''' with no argument follows the current thread culture, so the same date can show differently
    ''' under different server settings.
    ''' </summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Label renders as plain text, not as an input, so the browser does not post its text back;
    ''' anything the server needs from it on the next request must come from view state or from a
    ''' posted field.
    ''' </summary>
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' No Label2 field is declared between Label1 and Label3, so any control with that ID can only
    ''' be reached by looking it up, for example with FindControl.
    ''' </summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' VB identifiers ignore case, so Tuki or tuki written in code refers to this same field.
    ''' </summary>
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TextBox.Text is always a String and may be empty or hold non-digits. Each V_ value therefore
    ''' has to be converted and checked before numeric use.
    ''' </summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The V_ suffixes skip numbers, and some carry an A. The boxes cannot be reached by counting
    ''' from V_1 upward without hitting names that are not declared.
    ''' </summary>
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' V_1 and V_3 to V_6 form one run of five boxes. The runs starting at V_12, V_23, V_34, V_45,
    ''' V_56 and V_67 keep the same shape: one number, a gap of one, then four in a row, for example
    ''' V_12 then V_14 to V_17.
    ''' </summary>
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each run of boxes is followed by a block of Label fields, here seven from Label31 to
    ''' Label37; the Label numbers keep rising down the class but skip values between blocks.
    ''' </summary>
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Worked conversions: CInt("2.5") gives 2 and CInt("3.5") gives 4, because CInt rounds halves
    ''' to the even number, while CInt("") and CInt("abc") throw InvalidCastException.
    ''' Integer.TryParse returns False for all of "2.5", "" and "abc".
    ''' </summary>
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' On a postback TextBox.Text holds what the browser sent, even with view state off, because
    ''' the input is posted with the form. A MaxLength set in markup is applied only by the browser,
    ''' so posted text can still be longer.
    ''' </summary>
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_47 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_48 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_49 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_50 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_61A is declared before V_61, and both are separate boxes; V_56, V_58, V_59 and V_60 also
    ''' each have an A twin, so adding or dropping the A reads a different box. The A runs, 51A to
    ''' 65A, have no gaps, unlike the plain runs.
    ''' </summary>
    Protected WithEvents V_61A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_62A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_63A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_64A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_65A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The V_300 run breaks the shape of the runs above: 300, 301, 302, 303, then 305, with no
    ''' V_304. Its place between V_65A and V_56 shows that declaration order follows no numeric
    ''' order; fields are bound by name, so moving a declaration does not change which control it
    ''' holds.
    ''' </summary>
    Protected WithEvents V_300 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_302 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_303 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_305 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label104 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_56 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_60 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_61 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label119 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_67 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_69 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_70 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_71 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_72 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label130 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label131 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label132 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' V_51A to V_55A come after V_61A to V_65A in the class, so walking the A boxes in numeric
    ''' order means naming them from 51A to 65A rather than following the order of declaration.
    ''' </summary>
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label142 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Dim at class level makes a Private field. A new page instance serves every request, so
    ''' guserid and each field below start empty on every postback. They must be set again, for
    ''' example from the request or view state, before any handler reads them.
    ''' </summary>
    Dim guserid As String

    'PARAM
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Integer fields that are never assigned read as 0, so a 0 here cannot tell an unset key from
    ''' a real zero.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' An unassigned Date field holds Date.MinValue, not Nothing. A test for "not yet set" has to
    ''' compare against that default.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Date is System.DateTime and keeps a time of day, so two values for the same day compare
    ''' equal only when their time parts match too; 1 April at 00:00 and 1 April at 09:30 are not
    ''' equal.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv is a 32-bit Integer, so a value parsed into it must lie between -2147483648 and
    ''' 2147483647; CInt on a longer digit string throws OverflowException, and Integer.TryParse
    ''' returns False.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' gmenu starts as Nothing, not "". In VB, gmenu = "" is True for Nothing as well as for the
    ''' empty string, but gmenu.Length or gmenu.Trim() throws NullReferenceException until a value
    ''' is assigned.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 to gikbn3 are Integers while gskbn1 to gskbn3, with matching numbers, are Strings;
    ''' moving a value between a pair goes through a conversion, and CInt on a String holding no
    ''' whole number throws InvalidCastException.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    ''' <summary>
    ''' gskbn1 to gskbn3 start as Nothing, like gmenu; String.IsNullOrEmpty returns True both for
    ''' that unset case and for an empty string.
    ''' </summary>
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' String comparison with = follows Option Compare, which is Binary unless set otherwise, so a
    ''' key of "A" and one of "a" are not equal; String.Equals with
    ''' StringComparison.OrdinalIgnoreCase treats them as equal.
    ''' </summary>
    Dim gchkkey As String


End Class
End Namespace
