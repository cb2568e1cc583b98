Option Strict On
Option Explicit On

Namespace KLTAN13
Partial Public Class 別V画面年22

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault control.
    '''</summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''見出し control.
    '''</summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年度 control.
    '''</summary>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''区分名 control.
    '''</summary>
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label143 As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents Label162 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label163 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label164 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label165 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label177 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label178 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label179 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''登録ボタン control.
    '''</summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''戻るボタン control.
    '''</summary>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button

    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
