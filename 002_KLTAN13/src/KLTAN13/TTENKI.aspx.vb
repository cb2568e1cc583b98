Imports System.Web.UI

Namespace KLTAN13
''' <summary>
''' データ転記・集計。メニューが ClsMae で行を作ってから開き、開くとすぐに処理して、状況を画面済みにし、
''' 開いたメニュー（pm.gmenu）へ戻ります。
''' P=T2,n（TGMENU の新入力）：調整下表（V01_01 … N04_01）から月報の別表へ転記（ClsKousing の 別V転記・別N転記）。
'''   n 1：別表Ｖ（前年）、2：別表Ｖ、3：別表Ｎ（pm の年度・区分の行）、9：一括（当月に有る別表Ｖ・別表Ｎの行すべて）。
''' P=T3,9（TNMENU の集計）：当年度の別表Ｖ・Ｎ・Ｕを別表V年・N年・U年へ集計（ClsSummn の 別?更新年）。
''' </summary>
Partial Public Class TTENKI
    Inherits System.Web.UI.Page

    Dim cm As New ClsCommon
    ''' <summary>
    ''' This stays Nothing until Page_Load copies the session Param into it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing   'Page間パラメーター構造体
    ''' <summary>
    ''' This is used only after a successful run, to mark the status rows as entered through the
    ''' screen.
    ''' </summary>
    Dim tan As New TanClass

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Redirect without False aborts the request, so a timed-out session never reaches the
        ' processing below.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Only the first open does the work; a postback, such as from 戻る, must not transfer or
        ' summarise again.
        If IsPostBack Then Exit Sub

        ' Appending a comma guarantees at least two parts: "T3" splits into "T3" and "", and a
        ' missing P gives two empty parts that match no Case; "T2" without a number fails in CInt
        ' and lands in the Catch.
        Dim wP() As String = Split(Request.QueryString("P") & ",", ",")
        Try
            Select Case wP(0)
                Case "T2"
                    月報転記(CInt(wP(1)))
                    ' After the transfer, the month's DIV 2 status row gets 前処理F and 画面F set to 1,
                    ' and its later flags reset; 更新F and ﾁｪｯｸF become 0 unless they are already 1.
                    tan.TTS画(pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, pm.gﾈﾝｹﾞﾂ, 0)
                Case "T3"
                    年報集計()
                    tan.TNS画(pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, pm.gﾈﾝﾄﾞ, 0)
            End Select
        Catch ex As Exception
            ' The error stays on this page with its message; the redirect back to the menu is
            ' reached only when the work succeeds.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, Request.UserHostAddress, Request.Browser.Browser & Request.Browser.Version,
                                      pm.guserid, "TTENKI", "Page_Load", ex.Source, ex.Message))
            MSG.Text = ex.Message
            JMsgBox("データ転記処理でエラーが発生しました。", ex.Message)
            Exit Sub
        End Try
        Response.Redirect(pm.gmenu)
    End Sub

    Protected Sub 戻る_Click(sender As Object, e As EventArgs) Handles 戻る.Click
        Response.Redirect(pm.gmenu)
    End Sub

    '----------------------------------------------------------------------------------------
    '   月報：調整下表から別表Ｖ・別表Ｎへ転記
    '----------------------------------------------------------------------------------------
    Private Sub 月報転記(ByVal n As Integer)
        ' Open is called before the Try, and Close runs in Finally, so the connection is released
        ' even when a transfer throws.
        Dim kou As New ClsKousing
        kou.Open()
        Try
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            kou.gdiv = pm.gdiv
            Select Case n
                Case 1
                    別V転記(kou, pm.gﾈﾝﾄﾞ, pm.gikbn1, True)
                Case 2
                    別V転記(kou, pm.gﾈﾝﾄﾞ, pm.gikbn1, False)
                Case 3
                    別N転記(kou, pm.gﾈﾝﾄﾞ, pm.gikbn1)
                Case 9
                    ' 一括：TGMENU が区分ごとに作った当月の行（4・5月は前年度の行も）
                    For Each dr As DataRow In 当月行("別表V").Rows
                        別V転記(kou, CDate(dr("NENDO")), CInt(dr("区分")), CDate(dr("NENDO")).Year < pm.gﾈﾝｹﾞﾂ.Year)
                    Next
                    ' 別表N rows carry no previous-year flag; each distinct 年度 and 区分 pair is
                    ' transferred with its own values.
                    For Each dr As DataRow In 当月行("別表N").Rows
                        別N転記(kou, CDate(dr("NENDO")), CInt(dr("区分")))
                    Next
            End Select
        Finally
            kou.Close()
        End Try
    End Sub

    ' 版は TGMENU の更新と同じ時点で替わります（前年の別表Ｖは年度、当年は年月で 31 へ）
    Private Sub 別V転記(ByVal kou As ClsKousing, ByVal wﾈﾝﾄﾞ As Date, ByVal wikbn1 As Integer, ByVal w前年 As Boolean)
        ' The same ClsKousing object serves every row of the 一括 loop, so its 年度 and 区分 are
        ' overwritten before each call.
        kou.gﾈﾝﾄﾞ = wﾈﾝﾄﾞ
        kou.gikbn1 = wikbn1
        ' Only the chosen branch of If() is evaluated; for example, 前年 with 年度 2022/04/01 fails
        ' the 2023/01/01 test and then picks 21 if the month is 2018/07 or later, while the
        ' current year with month 2023/05/01 picks 31.
        If If(w前年, wﾈﾝﾄﾞ >= CDate("2023/01/01"), pm.gﾈﾝｹﾞﾂ >= CDate("2023/05/01")) Then
            kou.別V転記31(wikbn1)
        ElseIf pm.gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
            kou.別V転記21(wikbn1)
        Else
            kou.別V転記11(wikbn1)
        End If
    End Sub

    ' 別N転記5 は 2018/07 からの欄（N_61A … N_64A）も転記します
    Private Sub 別N転記(ByVal kou As ClsKousing, ByVal wﾈﾝﾄﾞ As Date, ByVal wikbn1 As Integer)
        kou.gﾈﾝﾄﾞ = wﾈﾝﾄﾞ
        kou.gikbn1 = wikbn1
        ' The 別表N version depends only on the processing month, not on the row's 年度.
        If pm.gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
            kou.別N転記5(wikbn1)
        Else
            kou.別N転記4(wikbn1)
        End If
    End Sub

    Private Function 当月行(ByVal pTBL As String) As DataTable
        ' The Using block disposes the connection even though Return leaves from inside it.
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            ' The table name is concatenated into the SQL and is only ever one of the two literals
            ' passed above; the month and the two codes go in as parameters.
            Return db.ExecuteSql("SELECT DISTINCT NENDO, 区分 FROM " & pTBL & " WHERE TUKI = ? AND TCD = ? AND HCD = ?",
                                 New Object() {pm.gﾈﾝｹﾞﾂ, pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ})
        End Using
    End Function

    '----------------------------------------------------------------------------------------
    '   年報：当年度の月報を年報の別表へ集計（2018 年度から欄の増えた版）
    '   年度の行の有る月：別表Ｖは 4 月から翌年 5 月（4・5 月は前年分）、別表Ｎ・Ｕは 6 月から翌年 5 月
    '----------------------------------------------------------------------------------------
    Private Sub 年報集計()
        ' For example, a 年度 in 2022 gives "2022/04/01" to "2023/05/01".
        Dim wSYM As String = pm.gﾈﾝﾄﾞ.ToString("yyyy") & "/04/01"
        Dim wEYM As String = pm.gﾈﾝﾄﾞ.AddYears(1).ToString("yyyy") & "/05/01"
        Dim sumn As New ClsSummn
        sumn.Open()
        Try
            sumn.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sumn.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            sumn.gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            ' Any 年度 date in 2018 or later takes the newer set of four summaries.
            If pm.gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                sumn.別V更新年31(wSYM, wEYM)
                sumn.別V更新年32(wSYM, wEYM)
                sumn.別N更新年7(wSYM, wEYM)
                sumn.別U更新年01(wSYM, wEYM)
            Else
                sumn.別V更新年11(wSYM, wEYM)
                sumn.別V更新年22(wSYM, wEYM)
                sumn.別N更新年6(wSYM, wEYM)
                sumn.別U更新年(wSYM, wEYM)
            End If
            ' 別V更新年13 runs after either set, for every 年度.
            sumn.別V更新年13(wSYM, wEYM)
        Finally
            sumn.Close()
        End Try
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'メッセージに改行コードがあればエラーになるので注意、httpException
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" lets only one alert register per response.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1",
                                               "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
