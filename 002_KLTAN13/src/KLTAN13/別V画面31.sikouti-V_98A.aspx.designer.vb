Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class 別V画面31

    '''<summary>
    '''sikouti コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents sikouti As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SIKOUTI2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents SIKOUTI2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''V_39 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_45 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_45 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_47 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_47 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_48 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_48 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_49 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_49 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_119 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_119 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_50 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_50 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_61A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_61A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_62A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_62A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_63A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_63A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_64A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_64A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_118A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_118A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_65A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_65A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_300 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_300 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_301 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_301 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_302 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_302 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_303 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_303 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_304 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_304 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_305 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_305 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_56 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_56 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_58 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_59 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_60 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_60 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_121 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_121 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_67 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_67 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_69 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_69 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_70 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_70 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_71 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_71 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_123 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_123 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_72 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_72 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_51A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_52A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_53A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_54A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_55A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_56A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_57A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_58A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_59A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_60A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_60A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_121A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_121A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_122A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_122A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_123A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_123A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_124A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_124A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_125A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_125A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_126A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_126A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_127A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_127A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_128A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_128A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_129A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_129A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_130A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_130A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_89 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_89 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_91 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_91 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_92 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_92 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_93 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_93 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_127 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_127 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_94 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_94 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_901 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_901 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_902 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_902 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_903 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_903 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_97A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_97A As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''V_98A コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ビハインドのファイルに移動します。
    '''</remarks>
    Protected WithEvents V_98A As Global.System.Web.UI.WebControls.TextBox

End Class
End Namespace
