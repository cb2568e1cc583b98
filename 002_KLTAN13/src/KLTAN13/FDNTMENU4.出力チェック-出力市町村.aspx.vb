Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Configuration
Imports FdNpCDLL

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the output request before any file is built and returns True only when every check
    ''' passes. Each rejection sets MSG_STR, sets MSG_KBN to "1" and returns False at once, so the
    ''' first failing check decides the message. Years are compared as text: for equal-length
    ''' four-digit years such as "2019" and "2020", text order matches numeric order.
    ''' </summary>
    Private Function 出力チェック() As Boolean

        Dim HKEY As String
        Dim TKEY As String
        Dim NENDO1 As String
        Dim NENDO2 As String
        Dim TNENDO As String
        Dim CNT As Integer
        Dim 開始年度FLG As Integer
        Dim 状況ok As Boolean


        Dim 様式SU As Integer

        出力チェック = False

        ' Val turns a blank or non-numeric field into 0, so an empty TCD becomes "00". Likewise
        ' HCD "7" becomes "007" and an empty HCD becomes "000". These padded keys are pasted into
        ' the lookup conditions below as bare numbers.
        TKEY = Val(TCD.Text).ToString("00")
        HKEY = Val(HCD.Text).ToString("000")

        ' Each year field gets "/01/01" appended, so "2020" becomes "2020/01/01". That text is
        ' both the date tested by IsDate and the NENDO value matched in the lookups.
        NENDO1 = 開始年度.Text + "/01/01"
        NENDO2 = 終了年度.Text + "/01/01"

        開始年度FLG = 1

        様式SU = YOUSIKI_SU()

        ' Blanks are rejected before the range comparison, because an empty string would otherwise
        ' compare lower than any year.
        If 開始年度.Text = "" Or 終了年度.Text = "" Then
            MSG_STR.Value = "処理年度が未入力です。" & vbCrLf & vbCrLf & "事業年報データの作成を中止します。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            出力チェック = False
            Exit Function
        End If

        ' The range check runs before the IsDate checks. A start year that sorts after the end
        ' year is therefore reported as a range error even if one of them is not a valid date.
        If 開始年度.Text > 終了年度.Text Then
            MSG_STR.Value = "年度エラー" & vbCrLf & vbCrLf & "処理年度の範囲に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            出力チェック = False
            Exit Function
        End If

        ' IsDate on "yyyy/01/01" rejects year texts that do not form a date. For example,
        ' "20x0/01/01" fails here.
        If IsDate(NENDO1) = False Then
            MSG_STR.Value = "開始年度に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            出力チェック = False
            Exit Function
        End If

        If IsDate(NENDO2) = False Then
            MSG_STR.Value = "終了年度に誤りがあります。"
            MSG_KBN.Value = "1"
            終了年度.Focus()
            出力チェック = False
            Exit Function
        End If

        ' The per-year readiness scan only runs for the 入出1 mode. Otherwise 開始年度FLG stays 1 and
        ' the completion check further down has nothing to report.
        If 入出1.Checked Then

            ' YOUSIKI_SU returns the number of selected forms. Zero stops the request, because
            ' there would be nothing to output.
            If 様式SU = 0 Then
                MSG_STR.Value = "出力する様式を選択して下さい。"
                MSG_KBN.Value = "1"
                出力チェック = False
                Exit Function
            End If

            ' The scan runs only when 運用 holds "1".
            If 運用.Value = "1" Then
                ' Rewriting NENDO1 as yyyy/MM/dd keeps it in the same layout as NENDO2, so the
                ' loop's text comparison orders them chronologically.
                NENDO1 = DateTime.Parse(NENDO1).ToString("yyyy/MM/dd")
                ' Visits every year from start to end inclusive. For 2019–2020 it checks
                ' "2019/01/01" and then "2020/01/01", and stops once NENDO1 reaches "2021/01/01".
                ' The loop relies on each step producing a later date.
                Do Until NENDO1 > NENDO2
                    ' For a single year the ﾌﾛｯﾋﾟｨF column of 状況F is consulted. For a range, the
                    ' 印刷F column of each year is checked instead.
                    If 開始年度.Text = 終了年度.Text Then
                        ' If the lookup for this year, prefecture, HCD and DIV='N' returns "0",
                        ' the flag is cleared. It is never set back to 1, so a single year
                        ' returning "0" marks the whole range.
                        If cm.Refer("状況F", "ﾌﾛｯﾋﾟｨF", "NENDO='" & NENDO1 & "' AND TCD=" & TKEY & " AND HCD=" & HKEY & " AND DIV='N'", "") = "0" Then
                            開始年度FLG = 0
                        End If
                    Else
                        If cm.Refer("状況F", "印刷F", "NENDO='" & NENDO1 & "' AND TCD=" & TKEY & " AND HCD=" & HKEY & " AND DIV='N'", "") = "0" Then
                            開始年度FLG = 0
                        End If
                    End If
                    ' The value HIdukeWA returns for (NENDO1, 1, "Y") is parsed and reformatted as
                    ' yyyy/MM/dd, and it becomes the next year to examine.
                    TNENDO = DateTime.Parse(HIdukeWA(NENDO1, 1, "Y")).ToString("yyyy/MM/dd")
                    NENDO1 = TNENDO
                Loop
            End If

        End If

        ' With 出力先1 only a single year is accepted. This check runs after the scan above, so the
        ' lookups still happen for a range that is then rejected here.
        If 出力先1.Checked = True And 開始年度.Text <> 終了年度.Text Then
            MSG_STR.Value = "複数年度指定の報告は行えません。" & vbCrLf & vbCrLf & "正しい「処理対象年度」を入力してください。"
            MSG_KBN.Value = "1"
            出力チェック = False
            Exit Function
        End If

        ' The readiness result only blocks output when 運用 is "1", 入出1 is chosen, and the result is
        ' to be compressed or reported over the network. Plain data output skips this gate.
        If 運用.Value = "1" And 入出1.Checked = True Then
            If 圧縮ファイル.Checked = True Or ﾈｯﾄﾜｰｸ報告.Checked = True Then
                ' The message depends on the request. For a single year it says the annual report
                ' is incomplete; for a range it says that some year in the range has not been
                ' through the check process.
                If 開始年度FLG = 0 Then
                    If 開始年度.Text = 終了年度.Text Then
                        MSG_STR.Value = "処理対象年度の「事業年報」が完成されていません。" & vbCrLf & vbCrLf & "「処理進行状況」を確認して下さい。"
                        MSG_KBN.Value = "1"
                        出力チェック = False
                        Exit Function
                    Else
                        If 開始年度.Text <> 終了年度.Text Then
                            MSG_STR.Value = "範囲内に「チェック処理」を行っていない年度が存在します。"
                            MSG_KBN.Value = "1"
                            出力チェック = False
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If


        出力チェック = True

    End Function

    ''' <summary>
    ''' Builds the output for the selected forms and returns True once it has been written. The
    ''' steps are: collect rows into td, sort them by their composite key, and write them as a
    ''' Shift_JIS text file in a fresh work directory. Optionally the file is then packed into an
    ''' .lzh archive with LHA32.EXE. The archive or text file's name and path are left in DWNAME and
    ''' DWPATH. Every failure sets MSG_STR and MSG_KBN to "1" and returns False.
    ''' </summary>
    Private Function 出力市町村() As Boolean

        ''''------------------------------------------------------------------------------------------------------
        '''' データの作成
        ''''------------------------------------------------------------------------------------------------------
        Dim 年ord As String
        Dim 月ord As String
        Dim Xord As Integer
        Dim TKEY As String
        Dim WTCD As String
        Dim WHCD As String
        Dim NENDO1 As String
        Dim NENDO2 As String
        Dim ExeFlg As Integer
        Dim DWNENDO2 As String
        Dim DWNAME2 As String
        Dim DWNAME3 As String
        Dim HokenSya As Integer

        DWNAME2 = ""
        DWNAME3 = ""

        ''''------------------------------------------------------------------------------------------------------
        '''' オブジェクトの生成
        ''''------------------------------------------------------------------------------------------------------
        Dim td As New FPDCLASSnH30
        ' Records whether td's database connection is open. Finally uses it to disconnect on every
        ' exit path, including the early Exit Function returns.
        Dim TDflg As Boolean = False
        Dim TransFlg As Boolean = False

        ''''------------------------------------------------------------------------------------------------------
        '''' 変数の初期化
        ''''------------------------------------------------------------------------------------------------------
        出力市町村 = False

        ' TKEY is reused: it first holds the two-digit TCD and is then overwritten with the
        ' three-digit HCD. Later, the archive name reads TKEY as the HCD part.
        TKEY = Val(TCD.Text).ToString("00")
        WTCD = TKEY

        TKEY = Val(HCD.Text).ToString("000")
        WHCD = TKEY

        ' NENDO1 is kept as typed plus "/01/01" and is not reformatted. The year-gated calls and
        ' the archive name both read it in this form.
        NENDO1 = 開始年度.Text + "/01/01"

        NENDO2 = 終了年度.Text + "/01/01"


        ''''２：ワークパスを取り出す
        Dim StrWorkPath As String
        ' The base folder for all output is taken from the WorkPath application setting. Every
        ' path built below is rooted there.
        StrWorkPath = ConfigurationManager.AppSettings("WorkPath")

        ''''３：ＯＵＴしたファイルを入れるディレクトリを作る
        Dim StrPath As String
        Dim StrDirName As String

        ' Both names are stamped to the millisecond with TCD and HCD. This gives each request its
        ' own folder, OUT_..., holding one data file, DATA_.... For TCD "05" and HCD "007", the
        ' folder looks like OUT_05007_yyyyMMdd_HHmmss_fff. Date.Now is read separately for each
        ' part, so the two stamps can differ slightly.
        StrDirName = "/DATA_" & WTCD & WHCD & "_" & Date.Now.ToString("yyyyMMdd") & "_" & Date.Now.ToString("HHmmss") & "_" & Date.Now.Millisecond.ToString("000")
        StrPath = "OUT_" & WTCD & WHCD & "_" & Date.Now.ToString("yyyyMMdd") & "_" & Date.Now.ToString("HHmmss") & "_" & Date.Now.Millisecond.ToString("000")

        Try
            ' With 保険者2, WHCD is blanked before being passed to the extract calls. TKEY still
            ' holds the HCD, so the archive name keeps it.
            If 保険者2.Checked Then
                WHCD = ""
            End If

            ' The folder must exist before the StreamWriter below opens a file inside it.
            IO.Directory.CreateDirectory(StrWorkPath & "\" & StrPath)

            ''''４：ファイルのＩ／Ｏ
            Dim key As String = ""
            Dim i As Integer
            Dim c As Integer
            Dim Yn As Integer
            Dim DW As String

            ' Resets td's row count and shrinks its row and key arrays to a single slot. This
            ' ensures only rows added by this request are counted and sorted. The loops below read
            ' slots 1 to DCNT, so slot 0 is not written out.
            td.DCNT = 0
            ReDim td.ary(0)
            ReDim Preserve td.keys0(0)
            ReDim Preserve td.keys1(0)
            ReDim Preserve td.keys2(0)
            ReDim Preserve td.keys3(0)
            ReDim Preserve td.keys4(0)
            ReDim Preserve td.keys5(0)

            ' The connection is opened before any extract call, and TDflg is raised immediately so
            ' Finally will close it even if a later step throws.
            td.db.Connect("kokuho")
            TDflg = True

            '事業年報Ａ表
            If 年報Ａ表.Checked Then
                ' Each checked form group runs its extract methods in a fixed order. Every call
                ' receives the same range and codes, and the rows accumulate in td.
                td.DNAOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNAOS15(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報Ｂ１表
            If 年報Ｂ１表.Checked Then
                td.DNBOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS15(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS16(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS17(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS18(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS19(NENDO1, NENDO2, WTCD, WHCD)
                td.DNBOS20(NENDO1, NENDO2, WTCD, WHCD)
                ' Only the start of the range is tested, as text against "2018/01/01". The
                ' DNBOS21–35 calls therefore run for a range starting in 2018 or later and are
                ' skipped for any range starting earlier, whatever its end year.
                If NENDO1 >= "2018/01/01" Then
                    td.DNBOS21(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS22(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS23(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS24(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS25(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS26(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS27(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS28(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS29(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS30(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS31(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS32(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS33(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS34(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNBOS35(NENDO1, NENDO2, WTCD, WHCD)
                End If
            End If

            '事業年報B-2表
            If 年報Ｂ２表.Checked Then
                td.DNB2OS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB2OS10(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報B-3表
            If 年報Ｂ３表.Checked Then
                td.DNB3OS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB3OS10(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報B-4表
            If 年報Ｂ４表.Checked Then
                td.DNB4OS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNB4OS10(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報Ｃ表
            If 年報Ｃ表.Checked Then
                td.DNCOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS15(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS16(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS17(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS18(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS19(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS20(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS21(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS22(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS23(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS24(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS25(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS26(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS27(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS28(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS29(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS30(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS31(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS32(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS33(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS34(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS35(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS36(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS37(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS38(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS39(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS40(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS41(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS42(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS43(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS44(NENDO1, NENDO2, WTCD, WHCD)
                td.DNCOS45(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報Ｅ１表
            If 年報Ｅ１表.Checked Then
                td.DNEOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNEOS15(NENDO1, NENDO2, WTCD, WHCD)
                ' The same start-year gate as the B1 group applies here: DNEOS16–20 run only when
                ' NENDO1 is "2018/01/01" or later as text.
                If NENDO1 >= "2018/01/01" Then
                    td.DNEOS16(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNEOS17(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNEOS18(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNEOS19(NENDO1, NENDO2, WTCD, WHCD)
                    td.DNEOS20(NENDO1, NENDO2, WTCD, WHCD)
                End If
            End If

            '事業年報Ｅ２表
            If 年報Ｅ２表.Checked Then
                td.DNE2OS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE2OS15(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報Ｅ３表
            If 年報Ｅ３表.Checked Then
                td.DNE3OS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNE3OS15(NENDO1, NENDO2, WTCD, WHCD)
            End If

            '事業年報Ｆ表
            If 年報Ｆ表.Checked Then
                td.DNFOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS10(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS11(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS12(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS13(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS14(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS15(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS16(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS17(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS18(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS19(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS20(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS21(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS22(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS23(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS24(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS25(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS26(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS27(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS28(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS29(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS30(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS31(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS32(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS33(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS34(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS35(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS36(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS37(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS38(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS39(NENDO1, NENDO2, WTCD, WHCD)
                td.DNFOS40(NENDO1, NENDO2, WTCD, WHCD)
            End If

            ' The V, N, U, W and M groups follow the same pattern through their FDN* methods.
            ' Their numeric suffixes vary from call to call and do not follow a single sequence.
            If 年報Ｖ表.Checked Then
                td.FDNVOS012(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS022(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS033(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS043(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS052(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS062(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS073(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS084(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS092(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNVOS102(NENDO1, NENDO2, WTCD, WHCD)
            End If
            If 年報Ｎ表.Checked Then
                td.FDNNOS012(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS022(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS033(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS044(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS052(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS062(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS073(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS083(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS092(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNNOS102(NENDO1, NENDO2, WTCD, WHCD)
            End If
            If 年報Ｕ表.Checked Then
                td.FDNUOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNUOS10(NENDO1, NENDO2, WTCD, WHCD)
            End If
            If 年報Ｗ表.Checked Then
                td.FDNWOS012(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS022(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS032(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS042(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS052(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS072(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNWOS10(NENDO1, NENDO2, WTCD, WHCD)
            End If
            If 年報Ｍ表.Checked Then
                td.FDNMOS01(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS02(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS03(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS04(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS05(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS06(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS07(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS08(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS09(NENDO1, NENDO2, WTCD, WHCD)
                td.FDNMOS10(NENDO1, NENDO2, WTCD, WHCD)
            End If
            ' A DCNT of zero after all extracts means none of the selected forms produced a row.
            ' The function leaves before creating any file, and Finally still disconnects.
            If td.DCNT = 0 Then
                MSG_STR.Value = "出力するデータがありません。" & vbCrLf & vbCrLf & "再度やり直して下さい。"
                MSG_KBN.Value = "1"
                出力市町村 = False
                Exit Function
            End If
            ' This is the download name used when no archive is made. The file on disk keeps its
            ' DATA_ stamped name.
            DW = "DATA"

            ' Code page 932 (Shift_JIS) is used, so the file is written in that encoding rather
            ' than UTF-8.
            Dim f As Encoding = Encoding.GetEncoding(932)
            Dim sw As StreamWriter
            ' The data file is created inside the new folder. Its path mixes "\" and "/", and
            ' Windows accepts both. False means an existing file of that name is overwritten.
            sw = New StreamWriter(StrWorkPath & "\" & StrPath & StrDirName, False, f)
            sw.NewLine = vbCrLf


            ' The six key parts of each row are concatenated into keys0. For example, parts "A",
            ' "01", "", "2", "", "X" give "A012X". The sort below then orders rows by the whole
            ' composite key.
            For i = 1 To td.DCNT
                td.keys0(i) = td.keys0(i) & td.keys1(i)
                td.keys0(i) = td.keys0(i) & td.keys2(i)
                td.keys0(i) = td.keys0(i) & td.keys3(i)
                td.keys0(i) = td.keys0(i) & td.keys4(i)
                td.keys0(i) = td.keys0(i) & td.keys5(i)
            Next
            ' Sorting keys0 moves the matching ary entries with it, so each output row stays
            ' paired with its key.
            Array.Sort(td.keys0, td.ary)
            For i = 1 To td.DCNT
                sw.WriteLine(td.ary(i))
            Next
            sw.Close()

            ''''４：圧縮ファイルの処理
            If 圧縮ファイル.Checked = False And ﾈｯﾄﾜｰｸ報告.Checked = False Then
                ' ExeFlg is only decided here when neither compression nor network reporting is
                ' chosen. It becomes 1 only for a single year under 保険者1 that also meets the
                ' condition on the next line; every other case gets 2.
                If 保険者1.Checked = True And 開始年度.Text = 終了年度.Text Then
                    ' Val(WHCD) must fall in 1–299 while HokenSya is 10, or in 300–887 while
                    ' HokenSya is 6, and Xord must equal 1. Any other combination yields 2.
                    If ((Val(WHCD) >= 1 And Val(WHCD) <= 299 And HokenSya = 10) _
                        Or (Val(WHCD) >= 300 And Val(WHCD) <= 887 And HokenSya = 6)) _
                        And Xord = 1 Then
                        ExeFlg = 1
                    Else
                        ExeFlg = 2
                    End If
                Else
                    ExeFlg = 2
                End If
            End If
            ' The archive path first renames the data file to a plain DATA file, so that the
            ' archive entry carries that name, and then runs LHA32.EXE on it.
            If 圧縮ファイル.Checked = True Or ﾈｯﾄﾜｰｸ報告.Checked = True Then
                ''''６：事業年報の圧縮（LHAで圧縮する）
                If 開始年度.Text = 終了年度.Text Then
                    ' For a single year the archive is named dn + TCD + HCD + start year + .lzh.
                    ' For example, TCD "05", HCD "007" and 2020 give "dn050072020.lzh".
                    DWNENDO2 = "dn" & Integer.Parse(WTCD).ToString("00") & Integer.Parse(TKEY).ToString("000") & DateTime.Parse(NENDO1).ToString("yyyy") & ".lzh"
                    DWNAME2 = DWNENDO2
                Else
                    ' For a range, both years are appended. For example, 2019–2020 gives
                    ' "dn0500720192020.lzh".
                    DWNENDO2 = "dn" & Integer.Parse(WTCD).ToString("00") & Integer.Parse(TKEY).ToString("000") & DateTime.Parse(NENDO1).ToString("yyyy") & DateTime.Parse(NENDO2).ToString("yyyy") & ".lzh"
                    DWNAME3 = DWNENDO2
                End If
                ' The data file is copied to DATA, overwriting any existing copy, and the stamped
                ' original is then deleted. Only the DATA file remains for the archiver.
                File.Copy(StrWorkPath & "\" & StrPath & StrDirName, StrWorkPath & "\" & StrPath & "/DATA", True)
                System.IO.File.Delete(StrWorkPath & "\" & StrPath & StrDirName)

                Dim arg0, arg1, arg2, arg3 As String

                ' Each argument is wrapped in double quotes so paths containing spaces reach
                ' LHA32.EXE intact. The archive path comes before the file to add.
                arg0 = """a"""
                arg1 = """ -r1 -jp0 -c1 -m1 -n1"""
                arg2 = """" & StrWorkPath & "\" & StrPath & "/" & DWNENDO2 & """"
                arg3 = """" & StrWorkPath & "\" & StrPath & "/DATA"""

                ' From here on, DW and StrDirName name the archive, so the download fields set
                ' later point at the .lzh file instead of the text file.
                StrDirName = "/" & DWNENDO2
                DW = DWNENDO2
                ' The archiver is taken from the site's bin folder, and the request blocks until
                ' it exits. Its exit code is the only success signal.
                Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(System.Web.HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", arg0 & " " & arg1 & " " & arg2 & " " & arg3)
                myProcess.WaitForExit()

                Dim rtCode As Long
                rtCode = myProcess.ExitCode
                myProcess.Dispose()
                ' A non-zero exit code is turned into text by ErrorMessage_Unlha32 and ends the
                ' request without writing a log entry. The DATA file is left in the folder.
                If Not rtCode = 0 Then
                    MSG_STR.Value = "ファイルの圧縮に失敗しました。ERR:" & ErrorMessage_Unlha32(rtCode)
                    MSG_KBN.Value = "1"
                    出力市町村 = False
                    Exit Function
                Else
                    'ファイルを削除する
                    System.IO.File.Delete(StrWorkPath & "\" & StrPath & "/DATA")
                    ' A successful archive always counts as normal completion, whatever the
                    ' earlier ExeFlg logic would have decided.
                    ExeFlg = 1
                End If
            End If


            ' A normal-completion entry is logged only when 運用 is "1". The unsuitable-data entry
            ' for ExeFlg 2 is logged regardless of 運用.
            If ExeFlg = 1 Then      '正常終了
                If 運用.Value = "1" Then
                    cm.Log_Put(userid.Value, NENDO1, NENDO2, HNAME.Text, "事業年報", "データ出力処理（正常終了）", "")
                End If
            End If
            If ExeFlg = 2 Then
                cm.Log_Put(userid.Value, NENDO1, NENDO2, HNAME.Text, "事業年報", "データ出力処理（報告に適していないデータ）", "")
            End If
            If ExeFlg = 3 Then
                cm.Log_Put(userid.Value, NENDO1, NENDO2, HNAME.Text, "事業年報", "データ出力処理（失敗）", "")
            End If

            ' DWNAME receives the name to offer, either "DATA" or the .lzh name. DWPATH receives
            ' the full path of the file on disk.
            DWNAME.Value = DW
            DWPATH.Value = StrWorkPath & "\" & StrPath & StrDirName
            ' TDflg is lowered before disconnecting so that Finally does not disconnect a second
            ' time.
            If TDflg = True Then
                TDflg = False
                td.db.Disconnect()
            End If
            出力市町村 = True

        Catch ex As Exception
            ' A rollback is attempted only when TransFlg was raised.
            If TransFlg = True Then
                TransFlg = False
                td.db.RollbackTransaction()
            End If

            ' Any exception, whether from file I/O, the extracts or the archiver launch, is shown
            ' as "ERR:" plus its message, and the function returns False.
            MSG_STR.Value = "ERR:" + ex.Message

            MSG_KBN.Value = "1"
            出力市町村 = False
        Finally     'エラー無関係に元に戻す
            ' This runs after normal completion, early exits and exceptions alike. It closes the
            ' connection whenever TDflg is still raised.
            If TDflg = True Then
                td.db.Disconnect()
            End If
        End Try

    End Function

End Class
End Namespace
