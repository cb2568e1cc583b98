Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class 入老画面年3

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年度 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label9 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W51 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W51 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W52 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W52 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W97 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W97 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label29 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label31 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W8 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W8 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W53 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W53 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label46 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W54 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W54 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W55 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W57 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W62 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W63 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W65 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W65 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label68 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label71 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label70 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label69 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label72 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label73 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label74 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label75 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label76 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W25 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W26 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W27 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W28 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W30 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W30 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label82 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label83 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label84 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label85 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label86 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label87 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label88 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label89 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label89 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W32 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W32 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W33 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W33 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W34 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W34 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W35 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W35 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W37 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label95 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label96 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label97 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label99 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label100 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W901 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W901 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label102 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label102 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''W902 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W902 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''W903 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents W903 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label105 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''登録ボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''戻るボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label113 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label114 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を fieldname.designer.vb ファイルから
    '''コード ファイルの背後にある fieldname 定義ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
