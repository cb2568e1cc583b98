Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page

    '''<summary>
    '''VN2_136 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_136 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_137 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_137 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_138 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_138 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label78 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label79 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label80 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label81 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label82 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label83 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label84 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label85 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label86 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN2_140 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_140 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_141 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_141 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_142 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_142 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_143 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_143 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_144 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_144 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_145 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_145 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_146 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_146 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_147 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_147 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_148 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_148 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label96 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label97 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label99 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label100 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label101 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label101 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label102 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label102 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label103 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label103 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label104 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label104 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN2_150 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_150 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_151 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_151 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_152 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_152 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_153 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_153 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_154 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_154 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_155 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_155 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_156 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_156 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_157 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_157 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_158 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_158 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label114 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label115 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label116 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label117 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label118 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label119 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label119 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label120 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label120 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label121 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label122 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN2_160 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_160 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_161 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_161 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_162 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_162 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_163 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_163 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_164 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_164 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_165 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_165 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_166 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_166 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_167 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_167 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_168 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_168 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label132 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label132 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label133 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label133 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label134 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label134 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label135 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label136 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label137 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label138 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label139 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label140 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN2_170 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_170 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_171 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_171 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_172 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_172 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_173 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_173 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_174 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_174 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_175 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_175 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_176 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_176 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_177 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_177 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN2_178 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents VN2_178 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label150 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label151 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    ''' コード ファイルへ移動します。
    '''</remarks>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label

End Class
End Namespace
