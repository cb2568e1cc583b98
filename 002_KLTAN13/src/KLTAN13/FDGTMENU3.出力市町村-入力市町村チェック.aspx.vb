' Builds monthly report data for download and accepts report files uploaded to the server. The
' export function opens one FPDCLASSg object, runs the row-building methods for each report table
' whose checkbox is set, and lets them collect rows and sort keys in that object's shared arrays.
' It then sorts those rows and writes them to a code page 932 file. Depending on the options, it
' either rates the file against the report rules or packs it with LHA32.EXE. The import check
' validates the chosen file name, saves the upload under the work path and records it in the
' session. Both functions report problems only through the MSG_STR and MSG_KBN hidden fields, and
' they return True only when they finish.
Imports System.Net.Mail
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Text
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.Configuration
Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page
    '**********************************************************************************************
    '　処理名　：市町村データ出力
    '　
    '　処理概要：　入力された条件に従ってＣＳＶファイルに出力する
    '
    '
    '　戻引数　：なし
    '
    '　備考　　：
    '**********************************************************************************************
    Private Function 出力市町村() As Boolean

        出力市町村 = False
        ' The two code strings start empty and are filled from TCD and HCD inside the Try; any
        ' name built before that point carries only a timestamp.
        Dim msTCD As String = ""                                     '　戻引数(町村コード)
        Dim msY_CD As String = ""                                    '　戻引数(介護保険者コード)
        Dim msS_CD As String = ""                                    '　戻引数(介護事業所コード)
        Dim msF_DATE As String = ""                                  '　戻引数(抽出開始年月)
        Dim msT_DATE As String = ""                                  '　戻引数(抽出終了年月)
        Dim myHTML As String = ""                                    '
        Dim mySTR As String = ""
        Dim miSTS As Integer = 0                                     '検索状態
        ' Gcls is used only to write the outcome log entry near the end.
        Dim Gcls As New ClsCommon
        Dim cMT As New LanvotroClass
        '**************************************************              '1:正常終了。2:報告に適していないデータ、3:異常終了
        Dim sMGN As String = ""
        ' wCLASS owns the database connection and the row buffers (ary, keys0 to keys5, DCNT) that
        ' every report method below appends to.
        Dim wCLASS As New FPDCLASSg

        Dim Dline As String                                     ''ＣＳＶ出力データ
        Dim Sdr() As DataRow

        Dim mj1 As Integer
        Dim mj2 As Integer
        Dim j As Integer
        Dim mj As Integer
        Dim mj5 As Integer
        Dim mj6 As Integer

        Dim mResultCode As Long

        Dim sv_day(5) As String
        Dim Flg_ZAI As Integer
        Dim hh(3) As Integer
        Dim yy As String = ""
        Dim DB_STR As String
        Dim DBA_STR As String
        Dim DBR_STR As String
        Dim intTEXTKBN As Integer = 0
        Dim strKaigodo As String = ""
        Dim TMPOPEN As Boolean = False
        Dim DBOPEN As Boolean = False
        Dim TRNOPEN As Boolean = False

        ' Root folder for all work and output files, read from the WorkPath appSetting.
        Dim strWORKPATH As String = ConfigurationManager.AppSettings("WorkPath")
        ' msTCD and msY_CD are still empty here, so this first work file name is only "/DATA_"
        ' plus a timestamp with milliseconds; the leading slash puts it inside the output folder
        ' when joined to it.
        Dim strTEMPFILENAME1 As String = "/DATA_" & msTCD & msY_CD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")                 'ワークファイル名
        Dim strTEMPFILENAME2 As String = ""                 'ワークファイル名(ZIP)
        ' Per-request output folder name, made unique by date, time and milliseconds; every file
        ' of this export is created inside it.
        Dim strOUTPUTFILENAME As String = "OUT_" & msTCD & msY_CD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")                'OUTファイル名
        Dim strWORKCD As String
        Dim strDLFILENAME As String
        Dim strTMPHCD As String = ""
        Dim strTMPHHCD As String = ""
        Dim strTMPSTART As String = ""
        Dim strTMPEND As String = ""
        Dim intFILECNT As Integer = 0
        Dim intCOMFLG As Integer = 0


        Try

            strWORKCD = ""

            ' Val turns a blank or non-numeric entry into 0, so the town code is always two
            ' digits, e.g. "7" becomes "07" and "" becomes "00".
            msTCD = Val(TCD.Text).ToString("00")
            ' An insurer entry of "12" becomes "012", while a blank entry becomes "000".
            msY_CD = Val(HCD.Text).ToString("000")

            ' The output folder has to exist before the StreamWriter below can create its file
            ' inside it.
            System.IO.Directory.CreateDirectory(strWORKPATH & "\" & strOUTPUTFILENAME.ToString())
            ' An insurer code of zero or blank is passed on as an empty string rather than "000".
            If msY_CD = "000" Then
                msY_CD = ""
            End If

            ' The screen gives year and month only, so "/01" turns them into a first-of-month date
            ' string that the report methods and Date.Parse below can use.
            msF_DATE = 開始年月.Text & "/01"
            msT_DATE = 終了年月.Text & "/01"

            Dim YoushikiSu As Integer   '当月項目数格納

            ' YoushikiSu is the item count used later to decide whether a single-month export fits
            ' the report rules.
            YoushikiSu = YOUSIKI_SU()

            msF_DATE = 開始年月.Text & "/01"
            msT_DATE = 終了年月.Text & "/01"

            ' Choosing the 保険者2 option clears the insurer code and overrides whatever HCD held.
            If 保険者2.Checked = True Then
                msY_CD = ""
            End If

            ' Resets the shared row count and shrinks every buffer to one slot before any report
            ' method appends; stale rows would otherwise be written again.
            wCLASS.DCNT = 0
            ReDim wCLASS.ary(0)
            ReDim Preserve wCLASS.keys0(0)
            ReDim Preserve wCLASS.keys1(0)
            ReDim Preserve wCLASS.keys2(0)
            ReDim Preserve wCLASS.keys3(0)
            ReDim Preserve wCLASS.keys4(0)
            ReDim Preserve wCLASS.keys5(0)


            ' The connection must be open before any report method runs; DBOPEN tells the Finally
            ' block to close it if the function leaves early or fails.
            wCLASS.Open()
            DBOPEN = True
            '帳票作成
            If 月報Ａ表.Checked = True Then
                ' The table A methods run in a fixed order and all take the same start month, end
                ' month, town code and insurer code.
                wCLASS.DGAOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS10(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS11(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS12(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS13(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGAOS15(msF_DATE, msT_DATE, msTCD, msY_CD)
            End If


            If 月報Ｂ表.Checked = True Then
                ' And binds tighter than Or, so table B runs when 運用 is "1", or otherwise only
                ' when an insurer code remains after the clearing steps above.
                If 運用.Value = "1" Or 運用.Value <> "1" And msY_CD <> "" Then
                    wCLASS.DGBOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS10(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS11(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS12(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS13(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS15(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS16(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS17(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS18(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS19(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS20(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS21(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS22(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS23(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS24(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS25(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS26(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS27(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS28(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS29(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS30(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS31(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS32(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS33(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS34(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGBOS35(msF_DATE, msT_DATE, msTCD, msY_CD)
                End If
            End If

            If 月報Ｃ表.Checked = True Then
                wCLASS.DGCOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS10(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS11(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS12(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS13(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS15(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS16(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS17(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS18(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS19(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS20(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS21(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS22(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS23(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS24(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS25(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS26(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS27(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS28(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS29(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS30(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS31(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS32(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS33(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS34(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS35(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS36(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS37(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS38(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS39(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS40(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS41(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS42(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS43(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS44(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGCOS45(msF_DATE, msT_DATE, msTCD, msY_CD)
            End If

            If 月報Ｄ表.Checked = True Then
                'XLS用はクライスアント側で作成するので 'などを作成を行うCSV処理を出力しない

            End If


            If 月報Ｅ表.Checked = True Then
                ' The 状況2 option selects the plain methods for every table E item; otherwise items
                ' 02 to 06 and 09 to 13 use the _A variants, while the rest stay the same.
                If 状況2.Checked = True Then
                    wCLASS.DGEOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS10(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS11(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS12(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS13(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS15(msF_DATE, msT_DATE, msTCD, msY_CD)

                Else
                    wCLASS.DGEOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS02_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS03_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS04_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS05_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS06_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS09_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS10_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS11_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS12_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS13_A(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.DGEOS15(msF_DATE, msT_DATE, msTCD, msY_CD)
                End If
            End If

            If 月報Ｆ表.Checked = True Then
                wCLASS.DGFOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS10(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS11(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS12(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS13(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS14(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS15(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS16(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS17(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS18(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS19(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS20(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS21(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS22(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS23(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS24(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS25(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS26(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS27(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS28(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS29(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS30(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS31(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS32(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS33(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS34(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS35(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS36(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS37(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS38(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS39(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.DGFOS40(msF_DATE, msT_DATE, msTCD, msY_CD)

            End If

            If 月報Ｖ表.Checked = True Then
                ' Table V always emits the same items, except for item 09, whose method depends on
                ' the start month.
                wCLASS.FDGVOS012(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS022(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS033(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS043(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS052(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS062(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS074(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGVOS084(msF_DATE, msT_DATE, msTCD, msY_CD)
                ' This compares strings, which orders correctly only because both sides are
                ' zero-padded year/month/day text; only the start month is tested, so a range that
                ' crosses the cutoff uses one variant for all its months.
                If msF_DATE >= "2023/05/01" Then
                    wCLASS.FDGVOS093(msF_DATE, msT_DATE, msTCD, msY_CD)
                Else
                    wCLASS.FDGVOS092(msF_DATE, msT_DATE, msTCD, msY_CD)
                End If
                wCLASS.FDGVOS102(msF_DATE, msT_DATE, msTCD, msY_CD)
            End If

            If 月報Ｎ表.Checked = True Then
                wCLASS.FDGNOS012(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS022(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS033(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS044(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS052(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS062(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS074(msF_DATE, msT_DATE, msTCD, msY_CD)
                ' Same start-month string test as table V, but with its own cutoff month, which
                ' picks item 08's method.
                If msF_DATE >= "2023/06/01" Then
                    wCLASS.FDGNOS084(msF_DATE, msT_DATE, msTCD, msY_CD)
                Else
                    wCLASS.FDGNOS083(msF_DATE, msT_DATE, msTCD, msY_CD)
                End If
                wCLASS.FDGNOS092(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGNOS102(msF_DATE, msT_DATE, msTCD, msY_CD)
            End If

            If 月報Ｗ表.Checked = True Then
                wCLASS.FDGWOS012(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS023(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS033(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS043(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS053(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS062(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS073(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS082(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGWOS10(msF_DATE, msT_DATE, msTCD, msY_CD)

            End If


            If 月報Ｕ表.Checked = True Then
                wCLASS.FDGUOS01(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS02(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS03(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS04(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS05(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS06(msF_DATE, msT_DATE, msTCD, msY_CD)
                ' Items 07 and 08 switch together, so both either use the newer methods or both
                ' use the older ones, decided by the start month.
                If msF_DATE >= "2023/06/01" Then
                    wCLASS.FDGUOS071(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.FDGUOS081(msF_DATE, msT_DATE, msTCD, msY_CD)
                Else
                    wCLASS.FDGUOS07(msF_DATE, msT_DATE, msTCD, msY_CD)
                    wCLASS.FDGUOS08(msF_DATE, msT_DATE, msTCD, msY_CD)
                End If
                wCLASS.FDGUOS09(msF_DATE, msT_DATE, msTCD, msY_CD)
                wCLASS.FDGUOS10(msF_DATE, msT_DATE, msTCD, msY_CD)

            End If


            ' If no selected table produced a row, the user is told there is nothing to output and
            ' the function returns False; the Finally block still closes the database.
            If wCLASS.DCNT = 0 Then
                MSG_STR.Value = "出力するデータがありません。" + ControlChars.CrLf + ControlChars.CrLf + _
                     "再度やり直して下さい。"
                MSG_KBN.Value = "1"
                出力市町村 = False
                Exit Function
            End If

            strDLFILENAME = "DATA"
            '   ＣＳＶファイル作成()
            Dim Mwe As System.Text.Encoding = _
                System.Text.Encoding.GetEncoding(932)
            ' The second argument False makes the writer overwrite rather than append; the file
            ' lands in the output folder because the temp name begins with a slash.
            Dim sw As New System.IO.StreamWriter(strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & strTEMPFILENAME1, False, Mwe)
            ' Setting CRLF explicitly keeps the record separator fixed no matter what the platform
            ' default is.
            sw.NewLine = vbCrLf                                 'レコードの区切りは CRLF（読込みは CRLF で分ける）


            ' Builds each row's composite sort key in keys0: keys0, keys1, then four characters of
            ' the row text starting at index 2, then keys2 to keys5 in that order; rows are
            ' expected at indexes 1 to DCNT.
            For mj1 = 1 To wCLASS.DCNT
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.keys1(mj1)
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.ary(mj1).Substring(2, 4)
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.keys2(mj1)
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.keys3(mj1)
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.keys4(mj1)
                wCLASS.keys0(mj1) = wCLASS.keys0(mj1) & wCLASS.keys5(mj1)
            Next

            ' Sorting keys0 together with ary reorders the row texts into key order, so the file
            ' order follows the composite key built above.
            Array.Sort(wCLASS.keys0, wCLASS.ary)

            ' Only indexes 1 to DCNT are written, matching the range the key loop filled.
            For mj = 1 To wCLASS.DCNT
                sw.WriteLine(wCLASS.ary(mj))
            Next
            '
            sw.Close()
            '*************************************************************************
            If 圧縮ファイル.Checked = False And
                ﾈｯﾄﾜｰｸ報告.Checked = False Then

                ' And binds tighter than Or, so the result is status 1 only when 保険者1 is set, the
                ' range is one month, 運用-style flag ﾌﾛｯﾋﾟｨF is "1", and either the insurer code is
                ' 1 to 299 with YoushikiSu 6 or it is 300 to 887 with YoushikiSu 4; for example,
                ' code 150 with YoushikiSu 4 gives status 2.
                If 保険者1.Checked = True And
                    開始年月.Text = 終了年月.Text And
                    (Val(msY_CD) >= 1 And Val(msY_CD) <= 299 And YoushikiSu = 6 Or
                     Val(msY_CD) >= 300 And Val(msY_CD) <= 887 And YoushikiSu = 4) And
                    ﾌﾛｯﾋﾟｨF.Value = "1" Then

                    ' Status 1 is written to the log as a normal finish.
                    miSTS = 1               '   1:正常終了

                Else

                    ' Status 2 still keeps the file for download; it changes only the log text.
                    miSTS = 2               '   2:報告に適していないデータ

                End If


            End If

            ' Compression and network reporting both take this path, which archives the file and
            ' always ends with status 1 unless the archiver fails.
            If 圧縮ファイル.Checked = True Or
                ﾈｯﾄﾜｰｸ報告.Checked = True Then

                Dim strFilename As String = ""

                ' Archive name is "dg", two-digit town code, three-digit insurer code and the
                ' start year-month, e.g. town 7, insurer 12 gives "dg07012" plus six digits plus
                ' ".lzh", 17 characters, the length the import check accepts.
                If 開始年月.Text = 終了年月.Text Then
                    strTEMPFILENAME2 = "dg" & Integer.Parse(msTCD).ToString("00") & Val(msY_CD).ToString("000") & Date.Parse(msF_DATE).ToString("yyyyMM") & ".lzh"
                Else
                    ' For a range, the end year-month is added as well, which makes the name 23
                    ' characters long, the other length the import check accepts.
                    strTEMPFILENAME2 = "dg" & Integer.Parse(msTCD).ToString("00") & Val(msY_CD).ToString("000") & Date.Parse(msF_DATE).ToString("yyyyMM") & Date.Parse(msT_DATE).ToString("yyyyMM") & ".lzh"
                End If

                ' The download name becomes the archive name instead of "DATA".
                strDLFILENAME = strTEMPFILENAME2

                ' The data is copied to a fixed name, DATA, so that the archive entry has that
                ' name; the import check expects the same name for unpacked uploads.
                System.IO.File.Copy(strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & strTEMPFILENAME1, _
                            strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & "/DATA", True)

                ' Arguments for LHA32.EXE, each wrapped in quotes: the command, the switches, the
                ' archive path inside the output folder, and the DATA file to add.
                Dim shlcmds As String = """a""" 'xとか?に代えたりする
                Dim shlcmds2 As String = """ -r1 -jp0 -c1 -m1 -n1"""
                Dim shlcmds3 As String = """" & strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "\" & strTEMPFILENAME2 & """"

                Dim shlcmds4 As String = ""

                If strFilename <> "" Then
                    shlcmds4 = """" & strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "\DATA"" """ & strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "\" & strFilename & """"
                Else
                    shlcmds4 = """" & strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "\DATA"""
                End If

                Dim shell1 As Long

                ' MapPath("./") resolves the page's folder, so the archiver is expected in its bin
                ' subfolder.
                Dim PGPATH As String = System.Web.HttpContext.Current.Server.MapPath("./")

                Dim objWaitGZ As Process

                ' The process runs synchronously; the page waits for it to exit and keeps its exit
                ' code, where 0 means success.
                objWaitGZ = System.Diagnostics.Process.Start(PGPATH & "/bin/LHA32.EXE", shlcmds & " " & shlcmds2 & " " & shlcmds3 & " " & shlcmds4)
                objWaitGZ.WaitForExit()
                shell1 = objWaitGZ.ExitCode
                objWaitGZ.Dispose()

                ' Both the work file and the DATA copy are deleted whatever the archiver's result.
                System.IO.File.Delete(strWORKPATH & "\" & strOUTPUTFILENAME.ToString & strTEMPFILENAME1)
                System.IO.File.Delete(strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "/DATA")

                If strFilename <> "" Then
                    System.IO.File.Delete(strWORKPATH & "\" & strOUTPUTFILENAME.ToString & "\" & strFilename)
                End If

                ' A fresh work name is built, this time with the town and insurer codes, and the
                ' archive is copied to it so the download path below points to the archive.
                strTEMPFILENAME1 = "/DATA_" & msTCD & msY_CD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")

                If shell1 = 0 Then
                    System.IO.File.Copy(strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & "/" & strTEMPFILENAME2, _
                                strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & "\" & strTEMPFILENAME1, True)
                End If

                ' The archive's own name is removed, leaving only the timestamped copy; if the
                ' archiver failed, there may be no archive to delete.
                System.IO.File.Delete(strWORKPATH & "\" & strOUTPUTFILENAME.ToString() & "\" & strTEMPFILENAME2)

                If shell1 <> 0 Then
                    ' Converting the exit code to hex text and parsing it back yields the same
                    ' number, which ErrorMessage_Unlha32 turns into the message text.
                    MSG_STR.Value = "ファイルの圧縮に失敗しました。ERR:" & ErrorMessage_Unlha32(Long.Parse(Hex(shell1), System.Globalization.NumberStyles.HexNumber))
                    MSG_KBN.Value = "1"
                    出力市町村 = False
                    Exit Function
                End If

                miSTS = 1               '   1:正常終了

            End If

            ' Exactly one log entry is written, chosen by status, with the user id, the month
            ' range and the name shown on screen.
            If miSTS = 1 Then
                Gcls.Log_Put(userid.Value, _
                   msF_DATE, msT_DATE, HNAME.Text, _
                   "事業月報", _
                   "データ出力処理（正常終了）", "")

            End If
            If miSTS = 2 Then
                Gcls.Log_Put(userid.Value, _
                   msF_DATE, msT_DATE, HNAME.Text, _
                   "事業月報", _
                   "データ出力処理（報告に適していないデータ）", "")

            End If
            If miSTS = 3 Then
                Gcls.Log_Put(userid.Value, _
                   msF_DATE, msT_DATE, HNAME.Text, _
                   "事業月報", _
                   "データ出力処理（失敗）", "")

            End If
            ' After a normal run the connection is disconnected here and DBOPEN is cleared, so the
            ' Finally block does not close it a second time.
            If DBOPEN Then
                DBOPEN = False
                wCLASS.db.Disconnect()
            End If
            ' The hidden fields pass the download name ("DATA" or the archive name) and the full
            ' server path of the file to the client side.
            DWNAME.Value = strDLFILENAME
            ' When no compression is used, this path is still the first work file, whose name
            ' holds no codes.
            DWPATH.Value = strWORKPATH & "\" & strOUTPUTFILENAME.ToString & strTEMPFILENAME1
            出力市町村 = True
        Catch ex As Exception
            If TRNOPEN Then
                TRNOPEN = False
                wCLASS.db.RollbackTransaction()
            End If
            If 入出1.Checked = True Or 入出2.Checked = True Then
            End If
            ' The exception message goes to the same hidden fields the page uses for every other
            ' error; the function's result stays False.
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"

        Finally

            ' On an exception or an early Exit Function, DBOPEN is still True, so the connection
            ' opened at the start gets closed.
            If DBOPEN Then
                wCLASS.Close()
            End If
        End Try

    End Function


    '**********************************************************************************************
    '　処理名　：入力市町村データチェック
    '
    '　処理概要：入力された内容をチェックする
    '**********************************************************************************************

    Private Function 入力市町村チェック() As Boolean

        入力市町村チェック = False
        ' The codes are used only to build the server-side file name for the upload.
        Dim msTCD As String = ""                                     '　戻引数(町村コード)
        Dim msY_CD As String = ""                                    '　戻引数(介護事業所コード)
        ' MSCNT starts at -1 and is raised once, so each call stores a single upload at UPFILE
        ' index 0.
        Dim MSCNT As Integer = -1
        ' Uploads are saved in the WorkPath root, not in a per-request folder.
        Dim SVPATH As String = ConfigurationManager.AppSettings("WorkPath")
        Try

            msTCD = Val(TCD.Text).ToString("00")
            msY_CD = Val(HCD.Text).ToString("000")
            ' An empty FileName means no file was chosen in the upload control.
            If FileUp市.FileName.Length = 0 Then
                MSG_STR.Value = "入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If
            ' Names shorter than four characters are rejected, which also keeps the later
            ' four-character extension Substring calls in range.
            If FileUp市.FileName.Length < 4 Then
                MSG_STR.Value = "正しい入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If
            If 圧縮ファイル.Checked = True Then

                ' The name must start with "dg" in any letter case, matching the archive names the
                ' export produces.
                If FileUp市.FileName.Substring(0, 2).ToLower <> "dg" Then
                    MSG_STR.Value = "正しいファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If

                ' Only 17 or 23 characters are allowed, i.e. "dg" plus 11 or 17 digits plus a
                ' four-character extension, as built by the export for a single month or a range.
                If FileUp市.FileName.Length <> 17 And FileUp市.FileName.Length <> 23 Then
                    MSG_STR.Value = "正しいファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                If FileUp市.FileName.Length = 17 Then
                    ' For a 17-character name, the 11 characters after "dg" must be numeric.
                    If Not IsNumeric(FileUp市.FileName.Substring(2, 11)) = True Then
                        MSG_STR.Value = "正しいファイルを選択して下さい。"
                        MSG_KBN.Value = "1"
                        入力市町村チェック = False
                        Exit Function
                    End If
                End If
                If FileUp市.FileName.Length = 23 Then
                    ' For a 23-character name, the 17 characters after "dg" must be numeric.
                    If Not IsNumeric(FileUp市.FileName.Substring(2, 17)) = True Then
                        MSG_STR.Value = "正しいファイルを選択して下さい。"
                        MSG_KBN.Value = "1"
                        入力市町村チェック = False
                        Exit Function
                    End If
                End If
                ' Both .lzh and .zip archives are accepted, regardless of letter case.
                If FileUp市.FileName.Substring(FileUp市.FileName.Length - 4, 4).ToLower <> ".lzh" And _
                    FileUp市.FileName.Substring(FileUp市.FileName.Length - 4, 4).ToLower <> ".zip" Then
                    MSG_STR.Value = "圧縮ファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                ' The saved name gets a millisecond timestamp and "up", and it keeps the original
                ' extension so the archive type can be told apart later.
                Dim bFILENAME As String = "/DATA_" & msTCD & msY_CD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")
                If FileUp市.FileName.Substring(FileUp市.FileName.Length - 4, 4).ToLower.Equals(".zip") = True Then
                    bFILENAME = bFILENAME & "up" & ".zip"
                Else
                    bFILENAME = bFILENAME & "up" & ".lzh"
                End If

                Try
                    ' A failed save is caught here and gets its own upload message instead of the
                    ' general "ERR:" text.
                    FileUp市.PostedFile.SaveAs(SVPATH + "\" + bFILENAME)
                    MSCNT += 1
                    ' ReDim Preserve with index 0 keeps UPFILE at one entry, which is then
                    ' overwritten with this upload's folder, saved name and original name.
                    ReDim Preserve UPFILE(MSCNT)
                    UPFILE(MSCNT).Initialize()
                    UPFILE(MSCNT).PATH = SVPATH
                    UPFILE(MSCNT).FNAME = bFILENAME
                    UPFILE(MSCNT).MOTO = FileUp市.FileName
                    If MSCNT > -1 Then
                        ' Any earlier session entry is removed first so that Session.Add does not
                        ' fail on a duplicate key; the session then holds the current UPFILE
                        ' array.
                        If Not Session("月FMENU1_FILE") Is Nothing Then
                            Session.Remove("月FMENU1_FILE")
                        End If
                        Session.Add("月FMENU1_FILE", UPFILE)
                    End If
                Catch ex As Exception
                    MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End Try
            Else
                ' An uncompressed upload must be named exactly "data", in any letter case, the
                ' same entry name the export puts inside its archives.
                If FileUp市.FileName.ToLower() <> "data" Then
                    MSG_STR.Value = "ＤＡＴＡファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If

                ' The name for an uncompressed upload has seconds but no milliseconds and no
                ' extension, only the "up" suffix.
                Dim bFILENAME As String = "/DATA_" & msTCD & msY_CD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & "up"
                Try
                    ' The save and the session bookkeeping follow the compressed branch, under the
                    ' same session key.
                    FileUp市.PostedFile.SaveAs(SVPATH + "\" + bFILENAME)
                    MSCNT += 1
                    ReDim Preserve UPFILE(MSCNT)
                    UPFILE(MSCNT).Initialize()
                    UPFILE(MSCNT).PATH = SVPATH
                    UPFILE(MSCNT).FNAME = bFILENAME
                    UPFILE(MSCNT).MOTO = FileUp市.FileName
                    If MSCNT > -1 Then
                        If Not Session("月FMENU1_FILE") Is Nothing Then
                            Session.Remove("月FMENU1_FILE")
                        End If
                        Session.Add("月FMENU1_FILE", UPFILE)
                    End If
                Catch ex As Exception
                    MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End Try
            End If


            入力市町村チェック = True
        Catch ex As Exception

            ' Unexpected failures outside the upload saves end here; the result stays False.
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally
        End Try

    End Function


End Class
End Namespace
