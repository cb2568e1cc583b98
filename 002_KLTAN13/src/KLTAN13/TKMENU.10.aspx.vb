Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 画面の作業変数と部品（TGMENU と同じ組、更新は基礎の ClsKousin）。要求毎に作り直される。
    ''' </summary>
    Dim gklpara As String = ""
    Dim gken As String = ""
    Dim ggap As String = ""
    Dim g有無f1(99) As Integer
    Dim g状況f(10) As Integer

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct
    Dim mae As New ClsMae
    Dim tan As New TanClass
    Dim kou As New ClsKousin

    Dim Mn As New ClsCommon.MenuF

    Dim sNen As Integer = 0
    Dim eNen As Integer = 0
    Dim gNen As Integer = 0
    Dim Psel As New ClsCommon.PriSel_Struct

End Class
End Namespace
