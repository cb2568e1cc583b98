' Declares the TKMENU page's instance fields (parameter strings, flag arrays, year values and
' helper objects), all created anew with each page instance.
Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    Dim gklpara As String = ""        '共通ｸﾗｽのPOSTparaの保持変数
    Dim gken As String = ""
    Dim ggap As String = ""
    Dim gopt1 As String = ""
    ''' <summary>
    ''' VB array bounds are upper indexes, so gupdchk holds nine entries (0 to 8), g有無f1 holds 100
    ''' and g状況f holds 11.
    ''' </summary>
    Dim gupdchk(8) As String
    Dim g有無f1(99) As Integer        '1:初回　各番台別の行の有無
    Dim g状況f(10) As Integer         '0:無し,1:サ対,2:単独,3:併用,4:条件
    Dim cm As ClsCommon = New ClsCommon
    Dim pm As New ClsCommon.Param_Struct
    Dim mae As ClsMae = New ClsMae
    Dim tan As TanClass = New TanClass
    Dim kou As ClsKousin = New ClsKousin
    Dim Mn As New ClsCommon.MenuF
    Dim sNen As Integer = 0
    Dim eNen As Integer = 0
    Dim gNen As Integer = 0
    Dim Psel As New ClsCommon.PriSel_Struct
End Class
End Namespace
