Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class TSMENU

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''NENDO コントロール。
    '''</summary>
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TUKI コントロール。
    '''</summary>
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label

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
    '''年月1 コントロール。
    '''</summary>
    Protected WithEvents 年月1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''年月2 コントロール。
    '''</summary>
    Protected WithEvents 年月2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''区分 コントロール。
    '''</summary>
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''集V前 コントロール。
    '''</summary>
    Protected WithEvents 集V前 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計50 コントロール。
    '''</summary>
    Protected WithEvents 集V集計50 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計51 コントロール。
    '''</summary>
    Protected WithEvents 集V集計51 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計52 コントロール。
    '''</summary>
    Protected WithEvents 集V集計52 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計61 コントロール。
    '''</summary>
    Protected WithEvents 集V集計61 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計62 コントロール。
    '''</summary>
    Protected WithEvents 集V集計62 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計70 コントロール。
    '''</summary>
    Protected WithEvents 集V集計70 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V集計72 コントロール。
    '''</summary>
    Protected WithEvents 集V集計72 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計4 コントロール。
    '''</summary>
    Protected WithEvents 集N集計4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計5 コントロール。
    '''</summary>
    Protected WithEvents 集N集計5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計14 コントロール。
    '''</summary>
    Protected WithEvents 集N集計14 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計15 コントロール。
    '''</summary>
    Protected WithEvents 集N集計15 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計31 コントロール。
    '''</summary>
    Protected WithEvents 集N集計31 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N集計32 コントロール。
    '''</summary>
    Protected WithEvents 集N集計32 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U前 コントロール。
    '''</summary>
    Protected WithEvents 集U前 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U前01 コントロール。
    '''</summary>
    Protected WithEvents 集U前01 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U集計 コントロール。
    '''</summary>
    Protected WithEvents 集U集計 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U集計01 コントロール。
    '''</summary>
    Protected WithEvents 集U集計01 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U集計02 コントロール。
    '''</summary>
    Protected WithEvents 集U集計02 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷11 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷11 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷12 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷12 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷21 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷21 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷22 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷22 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷31 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷31 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V印刷32 コントロール。
    '''</summary>
    Protected WithEvents 集V印刷32 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷11 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷11 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷12 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷12 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷21 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷21 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷22 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷22 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷31 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷31 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N印刷32 コントロール。
    '''</summary>
    Protected WithEvents 集N印刷32 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U印刷 コントロール。
    '''</summary>
    Protected WithEvents 集U印刷 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U印刷01 コントロール。
    '''</summary>
    Protected WithEvents 集U印刷01 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U印刷02 コントロール。
    '''</summary>
    Protected WithEvents 集U印刷02 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集V削除 コントロール。
    '''</summary>
    Protected WithEvents 集V削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集N削除 コントロール。
    '''</summary>
    Protected WithEvents 集N削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''集U削除 コントロール。
    '''</summary>
    Protected WithEvents 集U削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''戻る コントロール。
    '''</summary>
    Protected WithEvents 戻る As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MSG1 コントロール。
    '''</summary>
    Protected WithEvents MSG1 As Global.System.Web.UI.WebControls.Label

End Class
End Namespace
