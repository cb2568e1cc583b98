Namespace KLTAN13
Partial Public Class ERR様

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''見出し コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label9 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''詳細01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細01 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細02 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細03 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細04 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細05 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細06 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細07 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細08 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細09 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細10 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細11 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細12 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細13 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細14 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細15 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細16 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細17 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細18 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細19 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細20 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細21 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細22 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細23 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細23 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細24 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細25 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細26 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細27 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細28 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細29 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細29 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細30 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細31 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細31 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細32 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細33 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細34 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細35 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細35 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細36 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細36 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細37 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細38 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細39 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細40 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細41 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細42 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細43 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細44 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細45 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細46 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細46 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細47 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細48 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細49 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細50 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細50 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細51 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細51 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細52 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細52 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細53 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細53 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細54 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細54 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細55 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細56 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細57 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細58 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細59 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細60 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細61 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細62 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''詳細63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 詳細63 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''様式01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式01 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式10 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式11 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式13 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式18 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式19 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式20 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式21 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式22 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式23 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式23 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式24 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式29 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式29 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式30 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式31 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式31 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式32 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式33 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式35 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式35 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式36 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式36 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式38 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式40 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式41 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式42 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式43 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式44 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式45 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式46 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式46 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式47 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式48 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式49 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式50 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式50 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式51 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式51 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式52 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式52 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式53 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式53 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式54 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式54 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式55 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式57 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式58 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式62 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''様式63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 様式63 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤01 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤10 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤11 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤13 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤18 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤19 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤20 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤21 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤22 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤23 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤23 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤24 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤29 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤29 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤30 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤31 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤31 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤32 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤33 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤35 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤35 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤36 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤36 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤38 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤40 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤41 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤42 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤43 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤44 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤45 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤46 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤46 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤47 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤48 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤49 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤50 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤50 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤51 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤51 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤52 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤52 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤53 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤53 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤54 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤54 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤55 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤57 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤58 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤62 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''正誤63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 正誤63 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN01 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN10 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN11 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN13 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN18 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN19 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN20 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN21 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN22 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN23 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN23 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN24 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN29 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN29 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN30 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN31 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN31 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN32 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN33 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN35 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN35 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN36 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN36 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN38 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN40 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN41 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN42 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN43 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN44 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN45 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN46 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN46 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN47 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN48 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN49 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN50 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN50 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN51 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN51 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN52 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN52 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN53 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN53 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN54 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN54 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN55 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN57 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN58 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN62 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KBN63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents KBN63 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''終了 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''全エラー1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 全エラー1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''全エラー2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 全エラー2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label269 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label269 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label270 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label270 As Global.System.Web.UI.WebControls.Label

End Class
End Namespace
