Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault コントロール。
    '''</summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label2 コントロール。
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ﾈﾝﾄﾞ コントロール。
    '''</summary>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ﾈﾝｹﾞﾂ コントロール。
    '''</summary>
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年月 コントロール。
    '''</summary>
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''区分名 コントロール。
    '''</summary>
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''診療月 コントロール。
    '''</summary>
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 コントロール。
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TUKI コントロール。
    '''</summary>
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label3 コントロール。
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 コントロール。
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 コントロール。
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 コントロール。
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 コントロール。
    '''</summary>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label12 コントロール。
    '''</summary>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 コントロール。
    '''</summary>
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 コントロール。
    '''</summary>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label16 コントロール。
    '''</summary>
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label17 コントロール。
    '''</summary>
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label18 コントロール。
    '''</summary>
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label19 コントロール。
    '''</summary>
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label21 コントロール。
    '''</summary>
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label22 コントロール。
    '''</summary>
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label23 コントロール。
    '''</summary>
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label24 コントロール。
    '''</summary>
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label25 コントロール。
    '''</summary>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目101 コントロール。
    '''</summary>
    Protected WithEvents 項目101 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label27 コントロール。
    '''</summary>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label28 コントロール。
    '''</summary>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_1 コントロール。
    '''</summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_3 コントロール。
    '''</summary>
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_4 コントロール。
    '''</summary>
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_5 コントロール。
    '''</summary>
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_111 コントロール。
    '''</summary>
    Protected WithEvents V_111 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_6 コントロール。
    '''</summary>
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label35 コントロール。
    '''</summary>
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label36 コントロール。
    '''</summary>
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label37 コントロール。
    '''</summary>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label38 コントロール。
    '''</summary>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label39 コントロール。
    '''</summary>
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目102 コントロール。
    '''</summary>
    Protected WithEvents 項目102 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label41 コントロール。
    '''</summary>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label42 コントロール。
    '''</summary>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_12 コントロール。
    '''</summary>
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_14 コントロール。
    '''</summary>
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_15 コントロール。
    '''</summary>
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_16 コントロール。
    '''</summary>
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_113 コントロール。
    '''</summary>
    Protected WithEvents V_113 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_17 コントロール。
    '''</summary>
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label49 コントロール。
    '''</summary>
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label50 コントロール。
    '''</summary>
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label51 コントロール。
    '''</summary>
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label52 コントロール。
    '''</summary>
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label53 コントロール。
    '''</summary>
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目103 コントロール。
    '''</summary>
    Protected WithEvents 項目103 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label55 コントロール。
    '''</summary>
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label56 コントロール。
    '''</summary>
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_23 コントロール。
    '''</summary>
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_25 コントロール。
    '''</summary>
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_26 コントロール。
    '''</summary>
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_27 コントロール。
    '''</summary>
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_115 コントロール。
    '''</summary>
    Protected WithEvents V_115 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_28 コントロール。
    '''</summary>
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label63 コントロール。
    '''</summary>
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label64 コントロール。
    '''</summary>
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label65 コントロール。
    '''</summary>
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label66 コントロール。
    '''</summary>
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label67 コントロール。
    '''</summary>
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目104 コントロール。
    '''</summary>
    Protected WithEvents 項目104 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label69 コントロール。
    '''</summary>
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label70 コントロール。
    '''</summary>
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_34 コントロール。
    '''</summary>
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_36 コントロール。
    '''</summary>
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_37 コントロール。
    '''</summary>
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_38 コントロール。
    '''</summary>
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_117 コントロール。
    '''</summary>
    Protected WithEvents V_117 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_39 コントロール。
    '''</summary>
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label77 コントロール。
    '''</summary>
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label78 コントロール。
    '''</summary>
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label79 コントロール。
    '''</summary>
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label80 コントロール。
    '''</summary>
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label81 コントロール。
    '''</summary>
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目105 コントロール。
    '''</summary>
    Protected WithEvents 項目105 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label83 コントロール。
    '''</summary>
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label84 コントロール。
    '''</summary>
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_45 コントロール。
    '''</summary>
    Protected WithEvents V_45 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_47 コントロール。
    '''</summary>
    Protected WithEvents V_47 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_48 コントロール。
    '''</summary>
    Protected WithEvents V_48 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_49 コントロール。
    '''</summary>
    Protected WithEvents V_49 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_119 コントロール。
    '''</summary>
    Protected WithEvents V_119 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_50 コントロール。
    '''</summary>
    Protected WithEvents V_50 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label91 コントロール。
    '''</summary>
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label92 コントロール。
    '''</summary>
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label93 コントロール。
    '''</summary>
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label94 コントロール。
    '''</summary>
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label95 コントロール。
    '''</summary>
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label96 コントロール。
    '''</summary>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目106 コントロール。
    '''</summary>
    Protected WithEvents 項目106 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 コントロール。
    '''</summary>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label99 コントロール。
    '''</summary>
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_300 コントロール。
    '''</summary>
    Protected WithEvents V_300 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_301 コントロール。
    '''</summary>
    Protected WithEvents V_301 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_302 コントロール。
    '''</summary>
    Protected WithEvents V_302 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_303 コントロール。
    '''</summary>
    Protected WithEvents V_303 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_304 コントロール。
    '''</summary>
    Protected WithEvents V_304 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_305 コントロール。
    '''</summary>
    Protected WithEvents V_305 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label106 コントロール。
    '''</summary>
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label107 コントロール。
    '''</summary>
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label108 コントロール。
    '''</summary>
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label109 コントロール。
    '''</summary>
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label110 コントロール。
    '''</summary>
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目107 コントロール。
    '''</summary>
    Protected WithEvents 項目107 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label112 コントロール。
    '''</summary>
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label113 コントロール。
    '''</summary>
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_56 コントロール。
    '''</summary>
    Protected WithEvents V_56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_58 コントロール。
    '''</summary>
    Protected WithEvents V_58 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_59 コントロール。
    '''</summary>
    Protected WithEvents V_59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_60 コントロール。
    '''</summary>
    Protected WithEvents V_60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_121 コントロール。
    '''</summary>
    Protected WithEvents V_121 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_61 コントロール。
    '''</summary>
    Protected WithEvents V_61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label120 コントロール。
    '''</summary>
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label121 コントロール。
    '''</summary>
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label122 コントロール。
    '''</summary>
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label123 コントロール。
    '''</summary>
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label124 コントロール。
    '''</summary>
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label125 コントロール。
    '''</summary>
    Protected WithEvents Label125 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''項目108 コントロール。
    '''</summary>
    Protected WithEvents 項目108 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label127 コントロール。
    '''</summary>
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label128 コントロール。
    '''</summary>
    Protected WithEvents Label128 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_67 コントロール。
    '''</summary>
    Protected WithEvents V_67 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_69 コントロール。
    '''</summary>
    Protected WithEvents V_69 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_70 コントロール。
    '''</summary>
    Protected WithEvents V_70 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_71 コントロール。
    '''</summary>
    Protected WithEvents V_71 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_123 コントロール。
    '''</summary>
    Protected WithEvents V_123 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_72 コントロール。
    '''</summary>
    Protected WithEvents V_72 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label135 コントロール。
    '''</summary>
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label136 コントロール。
    '''</summary>
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label137 コントロール。
    '''</summary>
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label138 コントロール。
    '''</summary>
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label139 コントロール。
    '''</summary>
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label140 コントロール。
    '''</summary>
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label141 コントロール。
    '''</summary>
    Protected WithEvents Label141 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_51A コントロール。
    '''</summary>
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_52A コントロール。
    '''</summary>
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_53A コントロール。
    '''</summary>
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_54A コントロール。
    '''</summary>
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_55A コントロール。
    '''</summary>
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label147 コントロール。
    '''</summary>
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label148 コントロール。
    '''</summary>
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label149 コントロール。
    '''</summary>
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label150 コントロール。
    '''</summary>
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label151 コントロール。
    '''</summary>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label152 コントロール。
    '''</summary>
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label153 コントロール。
    '''</summary>
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_56A コントロール。
    '''</summary>
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_57A コントロール。
    '''</summary>
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_58A コントロール。
    '''</summary>
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_59A コントロール。
    '''</summary>
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox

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
    '''WK17 コントロール。
    '''</summary>
    Protected WithEvents WK17 As Global.System.Web.UI.WebControls.Label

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
    ''' Dim at class level makes these fields Private to this page. ASP.NET builds a new page object
    ''' for every request, so each postback starts with every field below at its default value.
    ''' Anything that must last from one request to the next has to be reloaded each time from a
    ''' store that outlives the page; a value set only while IsPostBack is False is gone on the next
    ''' postback.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Integer fields start at 0, not Nothing. So a value of 0 on a postback cannot tell "never
    ''' loaded" apart from a real 0. Under Option Strict On, filling this from an Object source such
    ''' as a session or view state entry needs an explicit conversion like CInt or CType.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Like the field above, this is 0 until assigned on each request. It also needs an explicit
    ''' conversion from Object under Option Strict On.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' A Date field starts as Date.MinValue, which is 1/1/0001 at midnight, until it is assigned. A
    ''' Date always carries a day and a time. Any test of "same month" against another Date must
    ''' compare Year and Month, not the whole value, unless both sides are stored with the same day
    ''' and time.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Like the field above, this holds Date.MinValue until set on the current request. A Date
    ''' cannot be Nothing, so an unset value shows up as that minimum date and not as an empty
    ''' value.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' This starts at 0 on every request. Under Option Strict On, converting it from a String or
    ''' Object needs CInt or Integer.Parse. Integer.Parse throws on text that is not a number, while
    ''' CInt rounds text like "1.5" to the nearest even whole number.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' String fields start as Nothing, not "". In Visual Basic, the = operator treats Nothing and
    ''' "" as equal. But a member call such as .Length or .Trim() on Nothing throws a
    ''' NullReferenceException, so such calls need a guard until the field is assigned.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' These three Integer fields all start at 0 on every request. They are read and written
    ''' separately, so changing one never changes the others.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    ''' <summary>
    ''' These three String fields are Nothing until assigned. Each one needs the same Nothing guard
    ''' as the fields above before any member call on it.
    ''' </summary>
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' This is Nothing until assigned on the current request. If its value has to match a value
    ''' stored on an earlier request, it must be rebuilt from the same inputs each time, because the
    ''' field itself does not survive the postback.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' This is declared with its type only and no initializer. Its starting value is that type's
    ''' default, and any state it needs must be set again on each request, like the other fields in
    ''' this page.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct

End Class
End Namespace
