' Code-behind for an ASP.NET data-entry page built from text boxes, labels and two buttons
' declared in this partial class. On every request Page_Load requires a parameter structure in
' session, redirecting to the login page in timeout mode when it is absent. It then copies user,
' region, period and classification values from that structure into page-level variables, builds a
' composite check key, and picks up any update-check array from session. On the first request
' only, it sets up the page: a confirmation prompt on the back button, read-only flags,
' select-on-focus scripts, header labels from master-table lookups, Data_Set to fill the fields,
' and finally input focus on an editable text box.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page

    '''<summary>
    '''V_60A コントロール。
    '''</summary>
    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label161 コントロール。
    '''</summary>
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label168 コントロール。
    '''</summary>
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label169 コントロール。
    '''</summary>
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label170 コントロール。
    '''</summary>
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label171 コントロール。
    '''</summary>
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目110 コントロール。
    '''</summary>
    Protected WithEvents 項目110 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label173 コントロール。
    '''</summary>
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label174 コントロール。
    '''</summary>
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_89 コントロール。
    '''</summary>
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_91 コントロール。
    '''</summary>
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_92 コントロール。
    '''</summary>
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_93 コントロール。
    '''</summary>
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_127 コントロール。
    '''</summary>
    Protected WithEvents V_127 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_94 コントロール。
    '''</summary>
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label181 コントロール。
    '''</summary>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label182 コントロール。
    '''</summary>
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label183 コントロール。
    '''</summary>
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label184 コントロール。
    '''</summary>
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label185 コントロール。
    '''</summary>
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目95 コントロール。
    '''</summary>
    Protected WithEvents 項目95 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目96 コントロール。
    '''</summary>
    Protected WithEvents 項目96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label188 コントロール。
    '''</summary>
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_91A コントロール。
    '''</summary>
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_92A コントロール。
    '''</summary>
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_93A コントロール。
    '''</summary>
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_94A コントロール。
    '''</summary>
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_95A コントロール。
    '''</summary>
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_96A コントロール。
    '''</summary>
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_97A コントロール。
    '''</summary>
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_98A コントロール。
    '''</summary>
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label195 コントロール。
    '''</summary>
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label196 コントロール。
    '''</summary>
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label197 コントロール。
    '''</summary>
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_901 コントロール。
    '''</summary>
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label199 コントロール。
    '''</summary>
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目97 コントロール。
    '''</summary>
    Protected WithEvents 項目97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目98 コントロール。
    '''</summary>
    Protected WithEvents 項目98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label202 コントロール。
    '''</summary>
    Protected WithEvents Label202 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label203 コントロール。
    '''</summary>
    Protected WithEvents Label203 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_902 コントロール。
    '''</summary>
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label205 コントロール。
    '''</summary>
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_903 コントロール。
    '''</summary>
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''登録ボタン コントロール。
    '''</summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''戻るボタン コントロール。
    '''</summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HCD コントロール。
    '''</summary>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HNM コントロール。
    '''</summary>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label166 コントロール。
    '''</summary>
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label167 コントロール。
    '''</summary>
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Runs for both the first request and postbacks, so the session check and the copying of
    ''' values into page-level variables happen every time. The one-time UI setup and data loading
    ''' are guarded by IsPostBack further down.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Declared as Object, so ctl.Controls and the property reads on the inner loop variable
        ' are resolved at run time through late binding rather than checked at compile time.
        Dim ctl As Object

        ' Every later line reads from pm, so a missing or expired session has to be caught before
        ' any of the assignments below run.
        If Session("Param") Is Nothing Then
            ' The single-argument Response.Redirect ends the response, so execution does not fall
            ' through to the pm reads below with an unset structure. The query string tells the
            ' login page the cause was a timeout.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")    '20210916
        Else
            ' The session value must be a ClsCommon.Param_Struct. Any other type makes this CType
            ' throw instead of returning Nothing.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'ユーザー情報
        guserid = pm.guserid
        ' These values are copied afresh from the session structure on every request, so changes
        ' another page makes to Session("Param") show up here on the next load.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        ' The three ikbn and three skbn values are copied as they stand. Only gikbn1 is used in
        ' this method, to build the heading label.
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Joins the formatted parts with no separators, so each part's width fixes the key's
        ' layout. For example, a fiscal-year date in 2020, a month of May 2020, prefecture 13,
        ' insurer 7 and div 1 give "2020" + "202005" + "13" + "007" + "01" = "20202020051300701",
        ' 17 characters. A number wider than its padding makes the key longer and shifts every
        ' later part.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' The update-check array is optional. When it is absent from session, gupdchk keeps
        ' whatever value it had before this line.
        If Session("UpdChk") IsNot Nothing Then
            ' The cast expects a String array, and any other stored type throws here.
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Runs only on the first request. ReadOnly, OnClientClick and the added attributes are
        ' kept in view state, so they need not be set again on postback.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' These six A-suffixed boxes cannot be edited in the browser. Because they are
            ' read-only, the focus search at the end of this method also passes over them.
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_95A.ReadOnly = True
            V_96A.ReadOnly = True


            '/*フォーカス設定*/
            項目101.Attributes.Add("onfocus", "this.select();")

            ' Each text box gets a client script that selects its whole content on focus, so
            ' typing replaces the existing value instead of inserting into it. The same attribute
            ' is added group by group below.
            V_1.Attributes.Add("onfocus", "this.select();")
            V_3.Attributes.Add("onfocus", "this.select();")
            V_4.Attributes.Add("onfocus", "this.select();")
            V_5.Attributes.Add("onfocus", "this.select();")
            V_111.Attributes.Add("onfocus", "this.select();")
            V_6.Attributes.Add("onfocus", "this.select();")
            項目102.Attributes.Add("onfocus", "this.select();")

            V_12.Attributes.Add("onfocus", "this.select();")
            V_14.Attributes.Add("onfocus", "this.select();")
            V_15.Attributes.Add("onfocus", "this.select();")
            V_16.Attributes.Add("onfocus", "this.select();")
            V_113.Attributes.Add("onfocus", "this.select();")
            V_17.Attributes.Add("onfocus", "this.select();")
            項目103.Attributes.Add("onfocus", "this.select();")

            V_23.Attributes.Add("onfocus", "this.select();")
            V_25.Attributes.Add("onfocus", "this.select();")
            V_26.Attributes.Add("onfocus", "this.select();")
            V_27.Attributes.Add("onfocus", "this.select();")
            V_115.Attributes.Add("onfocus", "this.select();")
            V_28.Attributes.Add("onfocus", "this.select();")
            項目104.Attributes.Add("onfocus", "this.select();")

            V_34.Attributes.Add("onfocus", "this.select();")
            V_36.Attributes.Add("onfocus", "this.select();")
            V_37.Attributes.Add("onfocus", "this.select();")
            V_38.Attributes.Add("onfocus", "this.select();")
            V_117.Attributes.Add("onfocus", "this.select();")
            V_39.Attributes.Add("onfocus", "this.select();")
            項目105.Attributes.Add("onfocus", "this.select();")

            V_45.Attributes.Add("onfocus", "this.select();")
            V_47.Attributes.Add("onfocus", "this.select();")
            V_48.Attributes.Add("onfocus", "this.select();")
            V_49.Attributes.Add("onfocus", "this.select();")
            V_119.Attributes.Add("onfocus", "this.select();")
            V_50.Attributes.Add("onfocus", "this.select();")
            項目106.Attributes.Add("onfocus", "this.select();")

            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_304.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")
            項目107.Attributes.Add("onfocus", "this.select();")

            V_56.Attributes.Add("onfocus", "this.select();")
            V_58.Attributes.Add("onfocus", "this.select();")
            V_59.Attributes.Add("onfocus", "this.select();")
            V_60.Attributes.Add("onfocus", "this.select();")
            V_121.Attributes.Add("onfocus", "this.select();")
            V_61.Attributes.Add("onfocus", "this.select();")
            項目108.Attributes.Add("onfocus", "this.select();")

            V_67.Attributes.Add("onfocus", "this.select();")
            V_69.Attributes.Add("onfocus", "this.select();")
            V_70.Attributes.Add("onfocus", "this.select();")
            V_71.Attributes.Add("onfocus", "this.select();")
            V_123.Attributes.Add("onfocus", "this.select();")
            V_72.Attributes.Add("onfocus", "this.select();")

            ' The A-suffixed boxes from 51A to 60A get select-on-focus like the other entry boxes,
            ' and unlike 91A to 96A they are not made read-only here.
            V_51A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_52A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_53A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_54A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_55A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_56A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_57A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_58A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_59A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            V_60A.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06
            項目110.Attributes.Add("onfocus", "this.select();")   'Mod 2019/12/06

            ' The same select-on-focus behaviour is applied to the 89 and 91 to 94 group and the
            ' 127 box.
            V_89.Attributes.Add("onfocus", "this.select();")
            V_91.Attributes.Add("onfocus", "this.select();")
            V_92.Attributes.Add("onfocus", "this.select();")
            V_93.Attributes.Add("onfocus", "this.select();")
            V_127.Attributes.Add("onfocus", "this.select();")
            V_94.Attributes.Add("onfocus", "this.select();")
            項目95.Attributes.Add("onfocus", "this.select();")
            項目96.Attributes.Add("onfocus", "this.select();")

            ' These boxes were made read-only above, but they still get select-on-focus, so a user
            ' can focus one and copy its full value.
            V_91A.Attributes.Add("onfocus", "this.select();")
            V_92A.Attributes.Add("onfocus", "this.select();")
            V_93A.Attributes.Add("onfocus", "this.select();")
            V_94A.Attributes.Add("onfocus", "this.select();")
            V_95A.Attributes.Add("onfocus", "this.select();")
            V_96A.Attributes.Add("onfocus", "this.select();")


            ' The 901 to 903 boxes and the 97A and 98A boxes below are left editable and get the
            ' same focus script.
            V_901.Attributes.Add("onfocus", "this.select();")
            項目97.Attributes.Add("onfocus", "this.select();")
            項目98.Attributes.Add("onfocus", "this.select();")
            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")

            V_97A.Attributes.Add("onfocus", "this.select();")
            V_98A.Attributes.Add("onfocus", "this.select();")

            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            区分名.Text = cm.区分名表示1(gikbn1)
            ' The "00" format pads to two digits, so prefecture 7 is shown as "07". That same text
            ' is put into the lookup conditions below.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The name is found by a WHERE-style condition built by string concatenation from the
            ' padded code, such as "TCD = 07", so the lookup depends on TCD.Text holding only
            ' digits.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' Pads the insurer number to three digits, so 7 is shown as "007".
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name is looked up with both the prefecture and insurer codes, so the
            ' same insurer number under a different prefecture gives a different row.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Runs after the header labels and read-only flags are set and before the focus
            ' search. Any Visible or ReadOnly changes Data_Set makes are therefore taken into
            ' account when focus is chosen.
            Data_Set()

            ' Searches only two levels deep, checking the children of each top-level page control.
            ' Text boxes nested inside further containers are not considered.
            For Each ctl In Page.Controls
                For Each CTL2 As Object In ctl.Controls
                    ' Compares the exact type name, so subclasses of TextBox are skipped. AndAlso
                    ' makes sure Visible and ReadOnly are read only from controls that are real
                    ' TextBoxes, since other controls have no ReadOnly property to bind to late.
                    If CTL2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso (CTL2.Visible = True And CTL2.ReadOnly = False) Then
                        ' Focus makes the browser place the cursor in this box when the page is
                        ' first shown.
                        CTL2.Focus()
                        ' Leaves only the inner loop, so the outer loop goes on to the next
                        ' top-level control.
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

End Class
End Namespace
