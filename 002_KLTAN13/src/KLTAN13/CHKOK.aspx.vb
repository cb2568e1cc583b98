' Handles a check-completion page. Page_Load copies the shared parameters from session into page
' fields, and 終了_Click uses them once the completion checkbox is ticked. When gmenu names one of
' two menu pages, it calls TTS更 or TNS更. Each of these selects matching rows of 東単状況F and updates
' them one by one: it sets 印刷F and ＦＤF to 1 and stamps today's date and the current time. Every
' click then redirects to gmenu.
Imports System.Data.Odbc
Imports System.Web.UI

Namespace KLTAN13
Public Class CHKOK

    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields live only for the current request, because each postback builds a new page.
    ''' They must be filled by Page_Load before 終了_Click runs, and ASP.NET's event order guarantees
    ''' this.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Int32
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Int32
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Int32
    Dim gmenu As String
    Dim gmenu1 As String
    Dim gmenu2 As String
    Dim gmenu3 As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String

    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing   'Page間パラメーター構造体

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with one argument ends the response. The copies below therefore run
        ' only when the session holds the parameter structure.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If

        '操作者
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gmenu1 = pm.gmenu1
        gmenu2 = pm.gmenu2
        gmenu3 = pm.gmenu3
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Only "TGMENU.aspx" and "TNMENU.aspx" trigger an update. Any other gmenu value, or an
        ' unticked box, just redirects. Both calls pass g選択 = 0 and the HCD range 1 to 887.
        If チェック完了.Checked = True Then

            If gmenu = "TGMENU.aspx" Then
                TTS更(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0, 1, 887)
            ElseIf gmenu = "TNMENU.aspx" Then
                TNS更(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0, 1, 887)
            End If
        End If
        Response.Redirect(gmenu)
    End Sub
    ''' <summary>
    ''' Returns True whenever no exception occurs. It never returns False, even when no rows match.
    ''' </summary>
    Private Function TTS更(ByVal gTCD As Integer, ByVal gHCD As Integer, gTUKI As Date, g選択 As Integer, gSTRHCD As Integer, gENDHCD As Integer) As Boolean

        Dim cn As New OdbcDbIf
        Dim cm As New ClsCommon
        Dim strSQL As String = ""
        Dim dr As OdbcDataReader = Nothing


        Try

            strSQL = ""
            strSQL &= " SELECT * FROM 東単状況F as t1"
            ' With g選択 = 0, the second OR branch becomes "... AND 0=1", which is false, so only
            ' the row whose HCD equals gHCD qualifies. With g選択 = 1, rows qualify whose 保険者マスタ SEL
            ' is 1 for the same TCD and HCD. The BETWEEN is inclusive, so gHCD = 900 with range
            ' 1–887 selects nothing. The date is turned into text by implicit conversion, so its
            ' format follows the current culture.
            strSQL &= "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1)) AND t1.DIV=2 AND t1.HCD between " & gSTRHCD & " AND " & gENDHCD
            cn.Connect("kokuho")
            dr = cn.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                ' Each selected row gets its own UPDATE, keyed on the row's TUKI, TCD, HCD and
                ' DIV.
                While dr.Read
                    strSQL = ""
                    strSQL &= "UPDATE 東単状況F"
                    strSQL &= "   SET 印刷F  = 1"
                    strSQL &= "      ,ＦＤF  = 1"
                    strSQL &= "      ,ﾁｪｯｸ日付 = '" & DateTime.Today & "'"
                    strSQL &= "      ,ﾁｪｯｸ時間 = '" & Date.Now.ToLongTimeString() & "'"
                    strSQL &= " WHERE TUKI = '" & dr("TUKI") & "'"
                    strSQL &= "   AND TCD  = " & dr("TCD")
                    strSQL &= "   AND HCD  = " & dr("HCD")
                    strSQL &= "   AND DIV  = " & dr("DIV")
                    cn.ExecuteSql5(strSQL, -1)
                End While
            End If
            ' The reader is disposed only on the success path. Finally still disconnects on every
            ' path.
            dr.Dispose()

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New System.Exception("TTS更 " + ex.Message, ex)
        Finally
            cn.Disconnect()


        End Try
        Return True
    End Function
    ''' <summary>
    ''' Mirrors TTS更 but keys on NENDO instead of TUKI and restricts rows to DIV = 3 instead of 2.
    ''' </summary>
    Private Function TNS更(ByVal gTCD As Integer, ByVal gHCD As Integer, gNENDO As Date, g選択 As Integer, gSTRHCD As Integer, gENDHCD As Integer) As Boolean

        Dim cn As New OdbcDbIf
        Dim cm As New ClsCommon
        Dim strSQL As String = ""
        Dim dr As OdbcDataReader = Nothing


        Try

            strSQL = ""
            strSQL &= " SELECT * FROM 東単状況F as t1"
            strSQL &= "  WHERE NENDO = '" & gNENDO & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1)) AND t1.DIV=3 AND t1.HCD between " & gSTRHCD & " AND " & gENDHCD
            cn.Connect("kokuho")
            dr = cn.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read
                    strSQL = ""
                    strSQL &= "UPDATE 東単状況F"
                    strSQL &= "   SET 印刷F  = 1"
                    strSQL &= "      ,ＦＤF  = 1"
                    strSQL &= "      ,ﾁｪｯｸ日付 = '" & DateTime.Today & "'"
                    strSQL &= "      ,ﾁｪｯｸ時間 = '" & Date.Now.ToLongTimeString() & "'"
                    strSQL &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    strSQL &= "   AND TCD  = " & dr("TCD")
                    strSQL &= "   AND HCD  = " & dr("HCD")
                    strSQL &= "   AND DIV  = " & dr("DIV")
                    cn.ExecuteSql5(strSQL, -1)
                End While
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New System.Exception("TNS更 " + ex.Message, ex)
        Finally
            cn.Disconnect()


        End Try
        Return True
    End Function
    Private Sub Window_Open(ByVal pName As String, ByVal Optional pTitle As String = "印刷画面")
        Dim r As New Random
        ' The random number from 0 to 99998 makes the script key differ between calls.
        ' ClientScriptManager registers a given type and key only once per page.
        Dim key As Integer = r.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & key.ToString("00000"), "<script type='text/javascript'>" &
                                              "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" &
                                              "</script>")

    End Sub
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        'メッセージに改行コードがあればエラーになるので注意、httpException
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first message registered in a request is emitted.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1",
                                           "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

End Class
End Namespace
