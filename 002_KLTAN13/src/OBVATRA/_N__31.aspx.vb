Namespace OBVATRA
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    '変数定義
    Dim guserid As String
    ''' <summary>
    ''' Every name in this list is Integer; fields reset with each request's new page.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk() As String
    Dim cm As ClsCommon
    Dim pm As ClsCommon.Param_Struct
End Class
End Namespace
