Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    '''<summary>
    '''月WZ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月WZ As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月W control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月W As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月K1Z control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月K1Z As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月K2Z control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月K2Z As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月K1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月K1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月K2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月K2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C6 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C7 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月C8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月C8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH6 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH7 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FH8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FH8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK6 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK7 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月FK8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 月FK8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''有無VZ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無VZ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無V control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無V As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無N control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無N As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無U control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無U As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無WZ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無WZ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無W control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無W As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無K1Z control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無K1Z As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無K2Z control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無K2Z As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無K1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無K1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無K2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無K2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無C8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無C8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FH8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FH8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FK1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FK1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無FK2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents 有無FK2 As Global.System.Web.UI.WebControls.Label

End Class
End Namespace
