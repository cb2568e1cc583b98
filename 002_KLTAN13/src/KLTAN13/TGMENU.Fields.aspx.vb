' Declares page-level fields of the TGMENU web page, shared by its other partial parts: string
' flags, fixed-size integer and string arrays, helper object instances, and year values starting
' at zero.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    Dim gklpara As String = ""
    Dim gken As String = ""
    Dim ggap As String = ""
    Dim gopt1 As String = ""
    ''' <summary>
    ''' VB array sizes give the highest index, so this holds nine entries, indexes 0 through 8.
    ''' </summary>
    Dim gupdchk(8) As String
    Dim g有無f1(99) As Integer
    Dim g状況f(10) As Integer

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct
    Dim mae As New ClsMae
    Dim tan As New TanClass
    Dim kou As New ClsKousing


    Dim Mn As New ClsCommon.MenuF

    Dim sNen As Integer = 0
    Dim eNen As Integer = 0
    Dim gNen As Integer = 0
    Dim Psel As New ClsCommon.PriSel_Struct

End Class
End Namespace
