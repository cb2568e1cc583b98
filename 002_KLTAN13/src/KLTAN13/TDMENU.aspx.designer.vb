Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class TDMENU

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
    '''大区分 コントロール。
    '''</summary>
    Protected WithEvents 大区分 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中区分 コントロール。
    '''</summary>
    Protected WithEvents 中区分 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''年月1 コントロール。
    '''</summary>
    Protected WithEvents 年月1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''区分 コントロール。
    '''</summary>
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事N作成 コントロール。
    '''</summary>
    Protected WithEvents 事N作成 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N作成減免 コントロール。
    '''</summary>
    Protected WithEvents 事N作成減免 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N作成訪 コントロール。
    '''</summary>
    Protected WithEvents 事N作成訪 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V14作成 コントロール。
    '''</summary>
    Protected WithEvents 事V14作成 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V15作成 コントロール。
    '''</summary>
    Protected WithEvents 事V15作成 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N301更新 コントロール。
    '''</summary>
    Protected WithEvents 事N301更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N302更新 コントロール。
    '''</summary>
    Protected WithEvents 事N302更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N303更新 コントロール。
    '''</summary>
    Protected WithEvents 事N303更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N304更新 コントロール。
    '''</summary>
    Protected WithEvents 事N304更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N305更新 コントロール。
    '''</summary>
    Protected WithEvents 事N305更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N306更新 コントロール。
    '''</summary>
    Protected WithEvents 事N306更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N307更新 コントロール。
    '''</summary>
    Protected WithEvents 事N307更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N308更新 コントロール。
    '''</summary>
    Protected WithEvents 事N308更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N309更新 コントロール。
    '''</summary>
    Protected WithEvents 事N309更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N310更新 コントロール。
    '''</summary>
    Protected WithEvents 事N310更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N311更新 コントロール。
    '''</summary>
    Protected WithEvents 事N311更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N313更新 コントロール。
    '''</summary>
    Protected WithEvents 事N313更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N315更新 コントロール。
    '''</summary>
    Protected WithEvents 事N315更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N316更新 コントロール。
    '''</summary>
    Protected WithEvents 事N316更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N318更新 コントロール。
    '''</summary>
    Protected WithEvents 事N318更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N319更新 コントロール。
    '''</summary>
    Protected WithEvents 事N319更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V401更新 コントロール。
    '''</summary>
    Protected WithEvents 事V401更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V402更新 コントロール。
    '''</summary>
    Protected WithEvents 事V402更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V403更新 コントロール。
    '''</summary>
    Protected WithEvents 事V403更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V404更新 コントロール。
    '''</summary>
    Protected WithEvents 事V404更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V405更新 コントロール。
    '''</summary>
    Protected WithEvents 事V405更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V406更新 コントロール。
    '''</summary>
    Protected WithEvents 事V406更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V407更新 コントロール。
    '''</summary>
    Protected WithEvents 事V407更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V408更新 コントロール。
    '''</summary>
    Protected WithEvents 事V408更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V409更新 コントロール。
    '''</summary>
    Protected WithEvents 事V409更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V410更新 コントロール。
    '''</summary>
    Protected WithEvents 事V410更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V411更新 コントロール。
    '''</summary>
    Protected WithEvents 事V411更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V412更新 コントロール。
    '''</summary>
    Protected WithEvents 事V412更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V413更新 コントロール。
    '''</summary>
    Protected WithEvents 事V413更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V414更新 コントロール。
    '''</summary>
    Protected WithEvents 事V414更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V416更新 コントロール。
    '''</summary>
    Protected WithEvents 事V416更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V417更新 コントロール。
    '''</summary>
    Protected WithEvents 事V417更新 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事V印刷4 コントロール。
    '''</summary>
    Protected WithEvents 事V印刷4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N印刷01 コントロール。
    '''</summary>
    Protected WithEvents 事N印刷01 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''事N印刷減免 コントロール。
    '''</summary>
    Protected WithEvents 事N印刷減免 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''V一覧削除 コントロール。
    '''</summary>
    Protected WithEvents V一覧削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''N一覧削除 コントロール。
    '''</summary>
    Protected WithEvents N一覧削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''X1一覧削除 コントロール。
    '''</summary>
    Protected WithEvents X1一覧削除 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''X3一覧削除 コントロール。
    '''</summary>
    Protected WithEvents X3一覧削除 As Global.System.Web.UI.WebControls.Button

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
