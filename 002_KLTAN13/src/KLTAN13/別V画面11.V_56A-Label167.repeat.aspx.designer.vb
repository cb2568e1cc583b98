Option Strict On
Option Explicit On

Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label168 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 項目110 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_127 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label182 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label183 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label184 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label185 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 項目95 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 項目96 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_91A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_92A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_93A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_94A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_95A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_96A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 項目97 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 項目98 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label202 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label203 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents WK17 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label166 As Global.System.Web.UI.WebControls.Label

    '<remarks>
    '自動生成されたフィールド。
    '変更するには、フィールドの宣言をデザイナー ファイルから .vb ファイルのコード ビハインド ファイルに移動します。
    '</remarks>
    Protected WithEvents Label167 As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
