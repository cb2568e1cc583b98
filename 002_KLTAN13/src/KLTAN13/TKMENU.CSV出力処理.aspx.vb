Imports System.IO
Imports System.Configuration

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 基礎（下表）のＣＳＶ出力：様式.Value は "V" または "N"、保険者区分の組(1=全体 2=70一般 3=70現役 4=未就学 5=前高齢)、表No.(1～4)。
    ''' 開始月から終了月までの各月について、その表の V下n / N下n の各欄（DIV 毎）を CSVHEAD出力 の見出しに続けて書く。
    ''' </summary>
    Private Function CSV出力処理(複数保険者 As Integer, 様式名 As String) As Boolean
        Dim PR_TCD As String = ""
        Dim PR_HCD As String = ""
        Dim 開始 As String = ""
        Dim 終了 As String = ""
        Dim EXCEL As FPDCLASSg = New FPDCLASSg
        Dim openF As Boolean = False
        CSV出力処理 = False

        ' Val drops leading zeros before the code is stored as text, e.g. 01 becomes 1; the folder
        ' name and the CInt values below use this form.
        PR_TCD = Val(TCD_SV.Value)
        PR_HCD = Val(HCD_SV.Value)

        開始 = 開始月.Text + "/01"
        終了 = 終了月.Text + "/01"

        '表識別：種類(V/N)、保険者区分(全体は0)、表No.
        Dim 種類 As String = Left(様式.Value, 1)
        ' For example 様式 V23 gives 種類 V, 区分 2 and 表No 3, selecting case V3; a second character of
        ' 1 becomes 区分 0.
        Dim 区分 As Integer = Val(Mid(様式.Value, 2, 1))
        If 区分 = 1 Then 区分 = 0
        Dim 表No As String = Mid(様式.Value, 3, 1)

        Dim VI As Integer = 0
        ' The loop runs SC + 1 times, once per month inclusive, e.g. 2024/04 to 2024/06 gives SC 2
        ' and three passes.
        Dim SC As Integer = DateDiff("m", 開始, 終了)
        '//////ワークフォルダー(後で削除)
        Dim temppath As String = ConfigurationManager.AppSettings("WorkPath")
        ' The codes plus the current time to the millisecond give each run its own folder.
        Dim FOLD As String = "OUT_" + PR_TCD + PR_HCD + "_" + DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000")
        ' The folder is created before the Try, so a failure here is not handled by the Catch
        ' below.
        Directory.CreateDirectory(temppath & "\" & FOLD)
        Try
            Dim DSN As String = "kokuho"
            If Not Session("DSN") Is Nothing Then DSN = CType(Session("DSN"), String)
            EXCEL.gBack = False
            EXCEL.Open(DSN)
            openF = True
            ' TANCNT accumulates over all months, while EXCEL.TANCNT is reset at the start of each
            ' pass.
            Dim TANCNT = 0 '//対象件数0けん時
            Dim TPATH As String = temppath & "\" & FOLD & "\" & Path.GetFileName(CSV.Value)
            Dim T As Integer = CInt(PR_TCD)
            Dim H As Integer = CInt(PR_HCD)
            For VI = 0 To SC
                EXCEL.TANCNT = 0
                ' From the second pass 開始 moves forward one month, so after the loop it holds the
                ' last month, and that is the start value the log entries below record.
                If VI >= 1 Then
                    開始 = DateAdd("m", 1, 開始)
                End If
                ' The header is written only once, on the first pass.
                If VI = 0 Then EXCEL.CSVHEAD出力(TPATH)

                ' A combination outside V1 to V4 and N1 to N4 writes nothing for that month.
                Select Case 種類 & 表No
                    Case "V1"
                        EXCEL.V下1CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下1CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下1CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下1CSV04(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下1CSV05(TPATH, "", 開始, T, H, 区分)
                    Case "V2"
                        EXCEL.V下2CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下2CSV03(TPATH, "", 開始, T, H, 区分)
                    Case "V3"
                        EXCEL.V下3CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下3CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下3CSV04(TPATH, "", 開始, T, H, 区分)
                    Case "V4"
                        EXCEL.V下4CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下4CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下4CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.V下4CSV04(TPATH, "", 開始, T, H, 区分)
                    Case "N1"
                        EXCEL.N下1CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下1CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下1CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下1CSV04(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下1CSV05(TPATH, "", 開始, T, H, 区分)
                    Case "N2"
                        EXCEL.N下2CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下2CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下2CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下2CSV04(TPATH, "", 開始, T, H, 区分)
                    Case "N3"
                        EXCEL.N下3CSV01(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下3CSV02(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下3CSV03(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下3CSV04(TPATH, "", 開始, T, H, 区分)
                    Case "N4"
                        ' N4 calls N下4CSV001 three times, once for each division 1 to 3.
                        For wDIV As Integer = 1 To 3
                            EXCEL.N下4CSV001(TPATH, "", 開始, T, H, 区分, wDIV)
                        Next
                        EXCEL.N下4CSV004(TPATH, "", 開始, T, H, 区分)
                        EXCEL.N下4CSV005(TPATH, "", 開始, T, H, 区分)
                End Select
                TANCNT = TANCNT + EXCEL.TANCNT
            Next VI
            '見出し1行のみは対象無し
            If TANCNT > 1 Then
                cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報基礎", "ＣＳＶ出力　" + 様式名 + "（正常終了）", "")
                ' On success the work folder is kept, and the file name, path and ダウンロード marker
                ' stay in hidden fields for the download step.
                DWNAME.Value = Path.GetFileName(CSV.Value)
                DWPATH.Value = TPATH
                処理.Value = "ダウンロード"
                CSV出力処理 = True
            Else
                MSG_STR.Value = "出力対象データが有りませんでした。"
                MSG_KBN.Value = "1"
                cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報基礎", "ＣＳＶ出力　" + 様式名 + "（対象無し）", "")
                CSV出力処理 = False
            End If

        Catch ex As Exception
            ' On an exception the work folder and its contents are deleted; when no data is found
            ' the folder stays.
            If Directory.Exists(temppath & "\" & FOLD) = True Then
                Directory.Delete(temppath & "\" & FOLD, True)
            End If
            cm.Log_Put(userid.Value, 開始, 終了, HNM.Text, "地単月報基礎", "ＣＳＶ出力　" + 様式名 + "（失敗）", "")
            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"
            CSV出力処理 = False
        Finally
            ' openF makes Close run only after Open succeeded.
            If openF = True Then
                EXCEL.Close()
            End If
        End Try

    End Function

End Class
End Namespace
