Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    '''<summary>
    '''Label232 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label233 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label233 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label234 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label234 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label235 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label235 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label236 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label236 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label237 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label238 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label238 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label239 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label239 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label240 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label240 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label241 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label241 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label242 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label242 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label243 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label243 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label244 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label244 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label245 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label245 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label246 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label246 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label247 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label247 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label248 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label248 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KB_211 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_211 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_212 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_212 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_213 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_213 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_214 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_214 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_215 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_215 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_216 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_216 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label255 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label255 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label256 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label256 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label257 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label257 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label258 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label258 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label259 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label259 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label260 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label260 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label261 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label261 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KB_221 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_221 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_222 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_222 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_223 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_223 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_224 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_224 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_225 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_225 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_226 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_226 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label268 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label268 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label269 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label269 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label270 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label270 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label271 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label271 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label272 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label272 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label273 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label273 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label274 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label274 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KB_231 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_231 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_232 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_232 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_233 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_233 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_234 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_234 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_235 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_235 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''KB_236 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_236 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label281 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label281 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label282 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label282 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label283 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label283 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label284 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label284 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label285 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label285 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label286 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label286 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label287 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label287 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label288 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label288 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label289 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label289 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label290 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label290 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label291 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label291 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label292 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label292 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label293 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label293 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label298 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label298 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label299 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label299 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label300 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label300 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label301 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label301 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label302 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label302 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label303 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label303 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label304 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label304 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label305 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label305 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label306 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label306 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label313 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label313 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label314 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label314 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KB_241 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_241 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label316 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label316 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label317 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label317 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KB_242 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents KB_242 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label319 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''至衍生類別修改欄位宣告。
    '''</remarks>
    Protected WithEvents Label319 As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
