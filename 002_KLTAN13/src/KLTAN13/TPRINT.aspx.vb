Imports System.Collections.Generic

Namespace KLTAN13
''' <summary>
''' 印刷画面（メニューが別窓で開く）。TPRINT.aspx?P=T1（基礎：TKMENU）/ T2（月報：TGMENU）/ T3（年報：TNMENU）。
''' Session("PriSel") の Sel(n) = 1 の様式を ClsPrint の &lt;帳票&gt;_Print で PDF にし（P=ERR2 はチェック結果 ERR様 の
''' エラー印刷：ERR印2_Print が pm の gikbn1・gikbn2・gskbn3 で ERR の行を）、Pdf_Add で一つにまとめて
''' その URL（gPdfFileUrl）へ移ります。状況F の印刷済みはメニューが TKS印/TTS印/TNS印 で付けます。
''' </summary>
Partial Public Class TPRINT
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These values are copied from the session's Param struct on each load and then handed to
    ''' ClsPrint; gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ also decide below which layout version of each form is printed.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing   'Page間パラメーター構造体
    ''' <summary>
    ''' Psel keeps this fresh value when the session holds no PriSel, and Sel checks its Sel array
    ''' for Nothing, so in that case no form counts as selected and the page shows the no-data
    ''' message.
    ''' </summary>
    Dim Psel As ClsCommon.PriSel_Struct = New ClsCommon.PriSel_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response, so the copies from pm below
            ' are not reached while pm is still Nothing.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        If Session("PriSel") IsNot Nothing Then
            Psel = CType(Session("PriSel"), ClsCommon.PriSel_Struct)
        End If

        ' pr and pdf are declared outside the Try so that the final branch can still read
        ' pdf.Count and pr.gPdfFileUrl after the Try ends.
        Dim pr As New ClsPrint
        Dim pdf As New List(Of String)
        Try
            pr.gdsn = cm.gDsn
            pr.gCurrentDir = Server.MapPath(Request.ApplicationPath + "/")
            ' The page's values are handed to pr here; 月報_Print later overwrites pr.gﾈﾝﾄﾞ per
            ' form, while the page's own gﾈﾝﾄﾞ keeps the session value.
            pr.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            pr.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            pr.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            pr.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            pr.gdiv = gdiv
            pr.gikbn1 = gikbn1
            pr.gikbn2 = gikbn2
            pr.gikbn3 = gikbn3
            pr.gskbn1 = gskbn1
            pr.gskbn2 = gskbn2
            pr.gskbn3 = gskbn3
            pr.Open()
            Try
                ' A missing or unknown P matches no Case, so pdf stays empty and the no-data
                ' message is shown.
                Select Case Request.QueryString("P")
                    Case "T1"
                        基礎_Print(pr, pdf)
                    Case "T2"
                        月報_Print(pr, pdf)
                    Case "T3"
                        年報_Print(pr, pdf)
                    Case "ERR2"
                        ' Each *_Print returns True when it produced a file, and gPdfFile is read
                        ' right after each successful call, one path per call, into pdf.
                        If pr.ERR印2_Print() Then pdf.Add(pr.gPdfFile)
                End Select
                If pdf.Count > 0 Then
                    ' Pdf_Add receives every collected path in call order and is only called when
                    ' at least one file exists.
                    pr.Pdf_Add(pdf.ToArray())
                End If
            Finally
                ' The Finally closes pr whether printing succeeds or throws, before the outer
                ' Catch logs the error.
                pr.Close()
            End Try
        Catch ex As Exception
            Dim sIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, sIP, sBrowser, guserid, "TPRINT", "Page_Load", ex.Source, ex.Message))
            ' The error text goes to the page, and Exit Sub skips the redirect and the no-data
            ' check.
            MSG.Text = ex.Message
            Exit Sub
        End Try

        If pdf.Count = 0 Then
            MSG.Text = "印刷するデータがありません。"
        Else
            ' Passing False leaves the response running instead of ending it, since nothing after
            ' this line needs to be skipped.
            Response.Redirect(pr.gPdfFileUrl, False)
        End If
    End Sub

    '基礎（TKMENU：SEL_001～030、表ごとに一枚）
    Private Sub 基礎_Print(ByVal pr As ClsPrint, ByVal pdf As List(Of String))
        ' Sel with several indexes is True if any one of them is selected, so each group of menu
        ' checkboxes causes at most one print call, and AndAlso skips the call entirely when none
        ' is set.
        If Sel(1, 2, 3, 4) AndAlso pr.V1帳票02_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(5, 6, 7) AndAlso pr.V2帳票02_Print() Then pdf.Add(pr.gPdfFile)
        ' The If operator evaluates only the branch it picks, so just one layout version runs,
        ' chosen by comparing gﾈﾝｹﾞﾂ with the cutoff.
        If Sel(8, 9, 10, 11) AndAlso If(gﾈﾝｹﾞﾂ >= CDate("2018/07/01"), pr.V3帳票03_Print(), pr.V3帳票02_Print()) Then pdf.Add(pr.gPdfFile)
        If Sel(12, 13, 27, 28) AndAlso If(gﾈﾝｹﾞﾂ >= CDate("2023/05/01"), pr.V4帳票03_Print(), pr.V4帳票02_Print()) Then pdf.Add(pr.gPdfFile)
        If Sel(14, 15, 16, 17) AndAlso pr.N1帳票01_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(18, 19, 20, 21) AndAlso pr.N2帳票01_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(22, 23, 24, 25) AndAlso If(gﾈﾝｹﾞﾂ >= CDate("2018/07/01"), pr.N3帳票02_Print(), pr.N3帳票01_Print()) Then pdf.Add(pr.gPdfFile)
        If Sel(26, 29, 30) AndAlso pr.N4帳票01_Print() Then pdf.Add(pr.gPdfFile)
    End Sub

    '月報（TGMENU：SEL_001～034。Ｃ表・Ｆ表は４つで一枚）
    Private Sub 月報_Print(ByVal pr As ClsPrint, ByVal pdf As List(Of String))
        If Sel(1) Then
            pr.gﾈﾝﾄﾞ = 月報年度("VZ")
            ' Here the layout is chosen from pr.gﾈﾝﾄﾞ as just set by 月報年度("VZ"), whereas Sel(2)
            ' below compares gﾈﾝｹﾞﾂ.
            If 別V_Print(pr, pr.gﾈﾝﾄﾞ >= CDate("2023/01/01")) Then pdf.Add(pr.gPdfFile)
        End If
        If Sel(2) Then
            pr.gﾈﾝﾄﾞ = 月報年度("V")
            If 別V_Print(pr, gﾈﾝｹﾞﾂ >= CDate("2023/05/01")) Then pdf.Add(pr.gPdfFile)
        End If
        If Sel(3) Then
            pr.gﾈﾝﾄﾞ = 月報年度("N")
            If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
                ' gikbn1 = 0 picks the first variant of each pair, and any other value picks the
                ' second.
                If If(gikbn1 = 0, pr.別N印刷31_Print(), pr.別N印刷32_Print()) Then pdf.Add(pr.gPdfFile)
            ElseIf gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                If If(gikbn1 = 0, pr.別N印刷21_Print(), pr.別N印刷22_Print()) Then pdf.Add(pr.gPdfFile)
            Else
                If If(gikbn1 = 0, pr.別N印刷11_Print(), pr.別N印刷12_Print()) Then pdf.Add(pr.gPdfFile)
            End If
        End If
        If Sel(4) Then
            pr.gﾈﾝﾄﾞ = 月報年度("U")
            If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
                If pr.別U印刷02_Print() Then pdf.Add(pr.gPdfFile)
            ElseIf gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
                If pr.別U印刷01_Print() Then pdf.Add(pr.gPdfFile)
            Else
                If pr.別U印刷_Print() Then pdf.Add(pr.gPdfFile)
            End If
        End If
        ' pr.gﾈﾝﾄﾞ is set even when the form is not selected; each later group sets its own year
        ' before its calls, so no leftover value reaches a print call.
        pr.gﾈﾝﾄﾞ = 月報年度("WZ")
        If Sel(5) AndAlso pr.入老印刷3_Print() Then pdf.Add(pr.gPdfFile)
        pr.gﾈﾝﾄﾞ = 月報年度("W")
        If Sel(6) AndAlso pr.入老印刷3_Print() Then pdf.Add(pr.gPdfFile)
        pr.gﾈﾝﾄﾞ = 月報年度("KZ")
        ' KB_1 and KB_2 are called again under Sel(9) and Sel(10), differing only in the year set
        ' into pr.gﾈﾝﾄﾞ, KZ here and K there.
        If Sel(7) AndAlso pr.KB_1印刷_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(8) AndAlso pr.KB_2印刷_Print() Then pdf.Add(pr.gPdfFile)
        pr.gﾈﾝﾄﾞ = 月報年度("K")
        If Sel(9) AndAlso pr.KB_1印刷_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(10) AndAlso pr.KB_2印刷_Print() Then pdf.Add(pr.gPdfFile)
        pr.gﾈﾝﾄﾞ = 月報年度("C")
        If Sel(11, 12, 13, 14) AndAlso pr.C_01帳票2_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(15, 16, 17, 18) AndAlso pr.C_02帳票2_Print() Then pdf.Add(pr.gPdfFile)
        pr.gﾈﾝﾄﾞ = 月報年度("F")
        If Sel(19, 20, 21, 22) AndAlso pr.F_11帳票2_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(23, 24, 25, 26) AndAlso pr.F_12帳票2_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(27, 28, 29, 30) AndAlso pr.F_21帳票2_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(31, 32, 33, 34) AndAlso pr.F_22帳票2_Print() Then pdf.Add(pr.gPdfFile)
    End Sub

    '年報（TNMENU：SEL_001～005）
    Private Sub 年報_Print(ByVal pr As ClsPrint, ByVal pdf As List(Of String))
        ' 年報 does not touch pr.gﾈﾝﾄﾞ, so these forms print with the gﾈﾝﾄﾞ taken from the session.
        If Sel(1) Then
            If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                If If(gikbn1 = 0, pr.別V印刷年21_Print(), pr.別V印刷年22_Print()) Then pdf.Add(pr.gPdfFile)
            Else
                If If(gikbn1 = 0, pr.別V印刷年11_Print(), pr.別V印刷年12_Print()) Then pdf.Add(pr.gPdfFile)
            End If
        End If
        If Sel(2) Then
            If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                If If(gikbn1 = 0, pr.別N印刷年21_Print(), pr.別N印刷年22_Print()) Then pdf.Add(pr.gPdfFile)
            Else
                If If(gikbn1 = 0, pr.別N印刷年11_Print(), pr.別N印刷年12_Print()) Then pdf.Add(pr.gPdfFile)
            End If
        End If
        If Sel(3) AndAlso If(gﾈﾝﾄﾞ >= CDate("2018/01/01"), pr.別U印刷年01_Print(), pr.別U印刷年_Print()) Then pdf.Add(pr.gPdfFile)
        If Sel(4) AndAlso pr.入老印刷年3_Print() Then pdf.Add(pr.gPdfFile)
        If Sel(5) AndAlso pr.別M印刷年2_Print() Then pdf.Add(pr.gPdfFile)
    End Sub

    '別表Ｖ（全体は 11/21/31、ほかは 12/22/32。w新：制度変更R5 以降）
    Private Function 別V_Print(ByVal pr As ClsPrint, ByVal w新 As Boolean) As Boolean
        ' w新 takes precedence, and only when it is False does gﾈﾝｹﾞﾂ choose between the two older
        ' layouts.
        If w新 Then
            Return If(gikbn1 = 0, pr.別V印刷31_Print(), pr.別V印刷32_Print())
        ElseIf gﾈﾝｹﾞﾂ >= CDate("2018/07/01") Then
            Return If(gikbn1 = 0, pr.別V印刷21_Print(), pr.別V印刷22_Print())
        Else
            Return If(gikbn1 = 0, pr.別V印刷11_Print(), pr.別V印刷12_Print())
        End If
    End Function

    ' 様式ごとの年度：TGMENU の Prs_ParamSet が各様式のボタンで決めるもの（印刷では 処理1 は選ばれていない）。
    ' 一括・選択の印刷は Prs_ParamSet("") の年度で来るので、前年分（VZ・WZ・KZ）などはここで決め直します。
    Private Function 月報年度(ByVal w様式 As String) As Date
        ' Example with gﾈﾝｹﾞﾂ in April of year Y: W and K give Y, V gives Y when gikbn1 = 0 and
        ' otherwise Y−1, C/F/N/U/VZ give Y−1, and WZ/KZ give Y−1; in June, all give Y except WZ
        ' and KZ.
        Dim y As Integer = gﾈﾝｹﾞﾂ.Year
        Select Case w様式
            Case "W", "K"
                If gﾈﾝｹﾞﾂ.Month <= 3 Then y -= 1
            Case "V"
                ' AndAlso binds tighter than OrElse, so this reads Month <= 3 OrElse (Month = 4
                ' AndAlso gikbn1 <> 0).
                If gﾈﾝｹﾞﾂ.Month <= 3 OrElse gﾈﾝｹﾞﾂ.Month = 4 AndAlso gikbn1 <> 0 Then y -= 1
            Case "C", "F", "N", "U", "VZ"
                If gﾈﾝｹﾞﾂ.Month <= 5 Then y -= 1
            Case "WZ", "KZ"
                y -= 1
        End Select
        ' Only the year matters to callers; the result is always 1 January of y, and an unknown
        ' code leaves y at gﾈﾝｹﾞﾂ's year.
        Return CDate(y & "/01/01")
    End Function

    'Sel(n) = 1 の様式があるか（添字はメニューの SEL_nnn）
    Private Function Sel(ByVal ParamArray pIdx() As Integer) As Boolean
        For Each i As Integer In pIdx
            ' Indexes beyond the array's upper bound count as unselected rather than throwing, and
            ' only the value 1 marks a form as chosen.
            If Psel.Sel IsNot Nothing AndAlso i <= UBound(Psel.Sel) AndAlso Psel.Sel(i) = 1 Then Return True
        Next
        Return False
    End Function

End Class
End Namespace
