Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class NET読選

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''選択 コントロール。
    '''</summary>
    Protected WithEvents 選択 As Global.System.Web.UI.WebControls.CheckBoxList

    '''<summary>
    '''読込 コントロール。
    '''</summary>
    Protected WithEvents 読込 As Global.System.Web.UI.WebControls.Button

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
