Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class V01画面02
    Inherits Global.System.Web.UI.Page

    '''<summary>
    '''Label169 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label169 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label170 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label170 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label171 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label171 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label172 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label172 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label173 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label173 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label174 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label174 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label175 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label176 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN1_180 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_180 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_181 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_181 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_182 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_182 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_183 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_183 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_184 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_184 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_185 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_185 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_186 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_186 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_187 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_187 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_188 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_188 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label186 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label186 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label187 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label187 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label188 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label188 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label189 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label189 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label190 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label190 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label191 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label191 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label192 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label192 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label193 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label193 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label194 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN1_190 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_190 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_191 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_191 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_192 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_192 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_193 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_193 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_194 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_194 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_195 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_195 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_196 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_196 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_197 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_197 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_198 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_198 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label204 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label204 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label205 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label205 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label206 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label207 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label208 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label209 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label209 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label210 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label210 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label211 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label211 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label212 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN1_200 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_200 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_201 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_201 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_202 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_202 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_203 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_203 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_204 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_204 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_205 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_205 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label222 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label222 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label223 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label223 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label224 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label224 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label225 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label225 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label226 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label226 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label227 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label227 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label228 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label229 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label230 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VN1_210 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_210 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_211 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_211 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_212 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_212 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_213 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_213 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_214 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_214 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_215 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_215 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_216 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_216 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_217 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_217 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VN1_218 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents VN1_218 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label240 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label240 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label241 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label241 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label242 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label242 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label243 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label243 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label244 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label244 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label245 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコントロール宣言からコードビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label245 As Global.System.Web.UI.WebControls.Label


End Class
End Namespace
