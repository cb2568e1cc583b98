Option Strict On
Option Explicit On


Namespace OBVATRA
Partial Public Class F_02画面2

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''表題区分 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 表題区分 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ﾈﾝﾄﾞ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents ﾈﾝﾄﾞ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ﾈﾝｹﾞﾂ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents ﾈﾝｹﾞﾂ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''明細表題区分 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 明細表題区分 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DIV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''区分 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''診療月 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''計算 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 計算 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年月 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''区分名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 区分名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Text001 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label23 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label24 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label25 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label26 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label28 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_011 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_011 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_012 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_012 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_013 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_013 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_019 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_019 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_018 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_018 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_014 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_014 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_015 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_015 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_016 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_016 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label37 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label38 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label40 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label41 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label42 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label43 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label44 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_020 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_020 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_021 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_021 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_022 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_022 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_023 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_023 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_029 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_029 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_028 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_028 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_024 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_024 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_025 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_025 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_026 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_026 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label55 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label62 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_030 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_030 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_031 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_031 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_032 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_032 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_033 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_033 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_039 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_039 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_038 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_038 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_034 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_034 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_035 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_035 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_036 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_036 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label73 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label74 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label75 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label76 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label77 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label78 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label79 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label80 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label81 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_040 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_040 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_041 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_041 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_042 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_042 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_043 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_043 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_049 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_049 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_048 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_048 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_044 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_044 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_045 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_045 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_046 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_046 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label91 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label92 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label93 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label94 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label95 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label96 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label97 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label99 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_050 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_050 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_051 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_051 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_052 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_052 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_053 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_053 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_059 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_059 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_058 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_058 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_054 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_054 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_055 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_055 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_056 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_056 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label110 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label111 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label111 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label112 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label113 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label114 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label115 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label116 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label117 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_060 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_060 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_061 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_061 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_062 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_062 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_063 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_063 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_069 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_069 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_068 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_068 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_064 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_064 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_065 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_065 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_066 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_066 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label127 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label128 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label128 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label129 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label130 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label130 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label131 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label131 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label132 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label132 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label133 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label134 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label135 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_070 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_070 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_071 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_071 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_072 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_072 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_073 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_073 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_079 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_079 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_078 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_078 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_074 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_074 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_075 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_075 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_076 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_076 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label145 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label145 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label146 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label146 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label147 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label148 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label149 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label150 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label151 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label152 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label153 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_080 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_080 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_081 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_081 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_082 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_082 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_083 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_083 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_089 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_089 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_088 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_088 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_084 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_084 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_085 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_085 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_086 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_086 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label163 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label163 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label164 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label164 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label165 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label165 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label166 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label167 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label168 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label169 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label170 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label171 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_090 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_090 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_091 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_091 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_092 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_092 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_093 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_093 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_099 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_099 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_098 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_098 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_094 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_094 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_095 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_095 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_096 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_096 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label181 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label182 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label183 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label184 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label185 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label186 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label187 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label188 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label189 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FC2_101 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_101 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_102 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_102 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_103 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_103 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_109 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_104 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_104 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_105 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_105 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FC2_106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents FC2_106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''登録ボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''戻るボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
