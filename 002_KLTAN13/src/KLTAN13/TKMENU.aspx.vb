' Holds the state of a partial ASP.NET page class: per-request instance fields and three start/end
' pairs of integer code-range constants.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    '----------------------------------
    'グローバル変数定義
    '----------------------------------
    Dim guserid As String               'ユーザＩＤ
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer    '-------- 2011/3/24 -----
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer        '-----2011/12/2 追加-----
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date

    Dim gdiv As Integer

    Dim gmenu As String                 'メニューコード 
    Dim gmenu1 As String
    Dim gmenu2 As String
    Dim gmenu3 As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Private gchkkey As String           'ﾁｪｯｸ関数に渡すキー


    ''' <summary>
    ''' In VB.NET both names take the As Date type, so neither becomes Object.
    ''' </summary>
    Dim dtNen, dtNenG As Date

    Dim csvDate1, csvDate2 As Date

    ''' <summary>
    ''' The 市 range 1–299 and the 組 range 300–887 meet with no gap or overlap, so together they
    ''' cover exactly the 全 range 1–887.
    ''' </summary>
    Const StHcd全 As Integer = 1
    Const EdHcd全 As Integer = 887
    Const StHcd市 As Integer = 1
    Const EdHcd市 As Integer = 299
    Const StHcd組 As Integer = 300
    Const EdHcd組 As Integer = 887

End Class
End Namespace
