Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' データ入出力（FDGTMENU3・FDNTMENU4）とメニューの CSV 出力を、ページのコードのとおりに：
''' 出力市町村が表の行を LHA32 で dg／dn….lzh にし、その行を消して入力市町村で読み込むと同じ行に戻る。
''' TGMENU・TKMENU の Button3（処理＝出力処理）は表の行を Shift-JIS の CSV にしてダウンロードに置く。
''' 行は TCD 99・HCD 886（見本データに無い保険者）に作り、終わりに消します。WorkPath は一時フォルダ。
''' </summary>
Public Class DataInOutTests
    Implements IDisposable

    ''' <summary>
    ''' Every row these tests create is filed under this one TCD and HCD pair, and 片付け, Dispose and
    ''' 出して読む delete by the same values, so changing either constant changes which rows get cleared.
    ''' </summary>
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 886
    ''' <summary>
    ''' 片付け clears each of these tables for TCD; a table written by a test but not listed here would
    ''' keep its rows, and the next run could then hit a duplicate INSERT or fail the one-row check
    ''' in 行の値.
    ''' </summary>
    Private Shared ReadOnly 表() As String = {"GETUA0", "NENA0", "別表N", "別表N年", "入所老人年", "CC_01", "V01_01", "月年有無表", "状況F", "東単有無表", "東単状況F",
                                              "SRTWKDSP", "ﾈｯﾄﾜｰｸＦ", "報告マスタ", "保険者マスタ"}
    ''' <summary>
    ''' A new GUID gives each test instance its own folder under the temp directory, so runs never
    ''' share files; Dispose deletes the folder with everything in it.
    ''' </summary>
    Private ReadOnly 作業 As String = Path.Combine(Path.GetTempPath(), "inout_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This connection is opened in the constructor and closed in Dispose, and every helper below
    ''' uses it.
    ''' </summary>
    Private ReadOnly db As New OdbcDbIf

    Public Sub New()
        ' The folder must exist before 開く points WorkPath at it and before 出して読む copies the .lzh
        ' file into it.
        Directory.CreateDirectory(作業)
        ' The connection has to be open before 片付け runs; clearing first removes rows left by an
        ' earlier run that stopped early, so the two INSERTs below do not meet existing rows.
        db.Connect("kokuho")
        片付け()
        ' These master rows give the pages an insurer to work with under TCD 99 and HCD 886.
        db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, SEL, HNM) VALUES (?, ?, 0, 1, 0, 'テスト')", New Object() {TCD, HCD})
        db.ExecuteSql5("INSERT INTO 報告マスタ (TCD, HCD, G_FPD, N_FPD) VALUES (?, ?, 1, 1)", New Object() {TCD, HCD})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The context that 開く installs is dropped first, so it does not leak into the next test
        ' run on the same thread.
        HttpContext.Current = Nothing
        片付け()
        ' This table is cleared by the user ID that 開く writes into the session parameter, not by
        ' TCD.
        db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-inout'", New Object() {})
        db.Disconnect()
        ' The True argument also removes the files the pages wrote into the folder.
        Directory.Delete(作業, True)
    End Sub

    Private Sub 片付け()
        For Each t As String In 表
            ' TCD is cast to text and compared with its string form, so one statement works for
            ' every table in 表; with TCD 99 it removes the rows whose TCD reads as "99".
            db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD::text = ?", New Object() {TCD.ToString})
        Next
    End Sub

    ''' <summary>
    ''' Builds the session parameter for the test insurer and month, then creates page T. For
    ''' FDGTMENU3 and FDNTMENU4 it also installs a real HttpContext with a session and runs
    ''' Page_Load. The menu pages use whatever context PageHarness.NewSession provides.
    ''' </summary>
    Private Function 開く(Of T As {Page, New})(ByVal 年月 As Date, ByVal 年度 As Date) As T
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test-inout"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
        pm.gﾈﾝｹﾞﾂ = 年月
        pm.gﾈﾝﾄﾞ = 年度
        Dim 入出力 As Boolean = GetType(T) Is GetType(FDGTMENU3) OrElse GetType(T) Is GetType(FDNTMENU4)
        ' NewSession is called in both cases; for the in/out pages, its context is then replaced
        ' by the one built below.
        PageHarness.NewSession()
        If 入出力 Then
            ' LHA32.EXE を Server.MapPath("./") & "/bin" に探すので、MapPath がページの置き場所を返す要求
            HttpContext.Current = New HttpContext(New 要求())
            ' An InProc session with a fresh GUID ID and a 20-minute timeout gives
            ' Session("Param") and the upload array set in 出して読む a place to live.
            SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, New HttpSessionStateContainer(Guid.NewGuid().ToString("N"),
                New SessionStateItemCollection(), New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        End If
        HttpContext.Current.Session("Param") = pm
        ' AppSettings is shared across the AppDomain, so WorkPath is set before the page is
        ' created to make the page write into this test's folder.
        ConfigurationManager.AppSettings.Set("WorkPath", 作業)
        Dim pg As T = PageHarness.NewPage(Of T)()
        ' Only the in/out pages get Page_Load; the menu pages are driven through Button3_Click
        ' alone.
        If 入出力 Then PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Return pg
    End Function

    ''' <summary>MapPath がページの置き場所（出力フォルダの KLTAN13、LHA32.EXE はその bin）を返す要求</summary>
    Private Class 要求
        Inherits SimpleWorkerRequest
        Public Sub New()
            ' The request is rooted at the test assembly's base directory with a page under
            ' KLTAN13; the response goes to a throwaway StringWriter.
            MyBase.New("/", AppDomain.CurrentDomain.BaseDirectory, "KLTAN13/page.aspx", "", New StringWriter())
        End Sub
        Public Overrides Function MapPath(ByVal virtualPath As String) As String
            ' Every virtual path maps to the same KLTAN13 folder, whatever virtualPath is passed.
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KLTAN13")
        End Function
    End Class

    Private Shared Function 欄(ByVal pg As Page, ByVal id As String) As HiddenField
        ' CType throws if the control is not a HiddenField; an id that is not found gives Nothing,
        ' and the caller's .Value then fails.
        Return CType(pg.FindControl(id), HiddenField)
    End Function

    ''' <summary>表に金額の列（接頭で始まる列）ごとに違う値の行を 1 つ入れ、その値を返す</summary>
    Private Function 行を入れる(ByVal t As String, ByVal 接頭 As String, ByVal keys As String, ByVal keyVals() As Object) As Dictionary(Of String, Decimal)
        ' The key values come first in 値, in the same order as the names in keys; one value per
        ' matching column is appended after them.
        Dim 列 As New List(Of String), 値 As New List(Of Object)(keyVals)
        ' Column names come back in name order, and the table name is lowercased for the
        ' information_schema lookup. Column n gets n*1000+7, so the first is 1007 and the second
        ' 2007, which makes a value landing in the wrong column visible.
        For Each r As DataRow In db.ExecuteSql("SELECT column_name FROM information_schema.columns WHERE table_name = ? AND column_name LIKE ? ORDER BY column_name", New Object() {t.ToLower, 接頭 & "%"}).Rows
            列.Add(r(0).ToString) : 値.Add(列.Count * 1000 + 7)
        Next
        ' The column list and the placeholder list come out the same length, because there is one
        ' "?" for each entry in 値, keys included.
        db.ExecuteSql5("INSERT INTO " & t & " (" & keys & "," & String.Join(",", 列) & ") VALUES (" & String.Join(",", 値.Select(Function(v) "?")) & ")", 値.ToArray())
        ' Values are read back from the table, so the dictionary holds what the database stored
        ' rather than what was sent.
        Return 行の値(t, 接頭)
    End Function

    Private Function 行の値(ByVal t As String, ByVal 接頭 As String) As Dictionary(Of String, Decimal)
        Dim dt As DataTable = db.ExecuteSql("SELECT * FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        ' Exactly one row must exist for the test insurer; a leftover row or a missing row fails
        ' here.
        Assert.Equal(1, dt.Rows.Count)
        ' A NULL in any column with the prefix would make CDec throw.
        Return dt.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName.StartsWith(接頭)).ToDictionary(Function(c) c.ColumnName, Function(c) CDec(dt.Rows(0)(c)))
    End Function

    ''' <summary>読み込んだ行の金額：ファイルが運ぶ欄（0 でない欄、全体の半分より多い）はどれも元の値</summary>
    Private Shared Sub 同じ行(ByVal 元 As Dictionary(Of String, Decimal), ByVal 後 As Dictionary(Of String, Decimal))
        ' Only non-zero columns count as carried back by the file. More than half of the original
        ' columns must be among them: with 30 columns, at least 16 must be non-zero.
        Dim 戻った = 後.Where(Function(kv) kv.Value <> 0).ToList()
        Assert.True(戻った.Count * 2 > 元.Count, 戻った.Count & " / " & 元.Count)
        ' Each carried column must equal the value originally inserted under the same name.
        Assert.All(戻った, Sub(kv) Assert.Equal(元(kv.Key), kv.Value))
    End Sub

    ''' <summary>出力市町村で作った .lzh を、アップロードされたファイルのように Session に置いて入力市町村で読む</summary>
    Private Sub 出して読む(ByVal pg As Page, ByVal t As String, ByVal セッション As String, ByVal 名前 As String)
        ' On failure, the page's MSG_STR message becomes the assertion text.
        Assert.True(CBool(PageHarness.Invoke(pg, "出力市町村")), 欄(pg, "MSG_STR").Value)
        Assert.Equal(名前, 欄(pg, "DWNAME").Value)
        ' The source row is deleted after the file is written, so the read has to rebuild it from
        ' the file alone.
        db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})

        ' The page's output is copied under a fixed name; the PATH and FNAME fields set below join
        ' to this copy's path.
        File.Copy(欄(pg, "DWPATH").Value, 作業 & "/up.lzh")
        Dim ft As Type = pg.GetType().GetNestedType("tag_FILE", BindingFlags.NonPublic)
        Dim f As ValueType = CType(Activator.CreateInstance(ft), ValueType)   ' As Object なら VB は渡すたびに写しを作る
        ' SetValue on a boxed ValueType changes that same box; array.SetValue then copies the
        ' filled struct into the array slot.
        ft.GetField("PATH").SetValue(f, 作業) : ft.GetField("FNAME").SetValue(f, "/up.lzh") : ft.GetField("MOTO").SetValue(f, 名前)
        ' The array's element type is the page's own nested tag_FILE, so the page can read the
        ' session value as its own array type.
        Dim files As Array = Array.CreateInstance(ft, 1)
        files.SetValue(f, 0)
        ' The tests pass "月FMENU1_FILE" or "年FMENU1_FILE" as the session key that the page reads
        ' the upload list from.
        HttpContext.Current.Session(セッション) = files
        PageHarness.Invoke(pg, "入力市町村")
    End Sub

    <Fact>
    Public Sub 月報の出力ファイルを入力するとA表の行が戻る()
        ' CHKKEY is fiscal year, year-month, TCD, HCD and "00": "2023202306" & 99 & 886 & "00"
        ' gives "20232023069988600".
        Dim 元 = 行を入れる("GETUA0", "g0a", "NENDO,TUKI,TCD,HCD,CHKKEY,DIV,SEL", New Object() {#1/1/2023#, #6/1/2023#, TCD, HCD, "2023202306" & TCD & HCD & "00", 0, 0})
        Dim pg As FDGTMENU3 = 開く(Of FDGTMENU3)(#6/1/2023#, #1/1/2023#)
        出して読む(pg, "GETUA0", "月FMENU1_FILE", "dg" & TCD & HCD & "202306.lzh")
        Assert.Equal("「事業月報」データ入力処理が完了しました。", 欄(pg, "MSG_STR").Value)
        同じ行(元, 行の値("GETUA0", "g0a"))
    End Sub

    <Fact>
    Public Sub 年報の出力ファイルを入力するとA表の行が戻る()
        ' Annual rows put "000000" where the monthly key has the month: "2018000000" & 99 & 886 &
        ' "00".
        Dim 元 = 行を入れる("NENA0", "n0a", "NENDO,TCD,HCD,CHKKEY,DIV,SEL", New Object() {#1/1/2018#, TCD, HCD, "2018000000" & TCD & HCD & "00", 0, 0})
        Dim pg As FDNTMENU4 = 開く(Of FDNTMENU4)(#6/1/2018#, #1/1/2018#)
        出して読む(pg, "NENA0", "年FMENU1_FILE", "dn" & TCD & HCD & "2018.lzh")
        Assert.Equal("「事業年報」データ入力処理が完了しました。", 欄(pg, "MSG_STR").Value)
        同じ行(元, 行の値("NENA0", "n0a"))
    End Sub

    ''' <summary>県の読込：市町村が出した dg….lzh を UpPath に置き、ﾈｯﾄﾜｰｸＦ で選ばれたものを県読込処理が表へ書く</summary>
    <Fact>
    Public Sub 月報の出力ファイルを県読込処理で読むと別表Nの行が戻る()
        ' N_2 and N_3 start at 12 and 13; they are zeroed after the file is made and must come
        ' back from the file.
        db.ExecuteSql5("INSERT INTO 別表N (NENDO, TUKI, TCD, HCD, DIV, 区分, CHKKEY, SEL, N_2, N_3) VALUES ('2019/01/01', '2019/04/01', ?, ?, 0, 0, ?, 0, 12, 13)",
                       New Object() {TCD, HCD, "2019201904" & TCD & HCD & "00"})
        Dim pg As FDGTMENU3 = 開く(Of FDGTMENU3)(#4/1/2019#, #1/1/2019#)
        CType(pg.FindControl("月報Ｎ表"), CheckBox).Checked = True
        Assert.True(CBool(PageHarness.Invoke(pg, "出力市町村")), 欄(pg, "MSG_STR").Value)
        ' UpPath is this folder, where the file is copied under its DWNAME; CompPath is a comp
        ' subfolder created next.
        ConfigurationManager.AppSettings.Set("UpPath", 作業) : ConfigurationManager.AppSettings.Set("CompPath", 作業 & "/comp")
        Directory.CreateDirectory(作業 & "/comp")
        File.Copy(欄(pg, "DWPATH").Value, 作業 & "/" & 欄(pg, "DWNAME").Value)
        ' The ﾈｯﾄﾜｰｸＦ row records the copied file's name for the test insurer and April 2019, so
        ' it is inserted after the copy exists.
        db.ExecuteSql5("INSERT INTO ﾈｯﾄﾜｰｸＦ (TUKI, TCD, HCD, DIV, 圧縮ファイル, 読込Ｆ) VALUES ('2019/04/01', ?, ?, 'G', ?, 1)", New Object() {TCD, HCD, 欄(pg, "DWNAME").Value})
        ' The row is zeroed rather than deleted, so the only source of 12 and 13 afterwards is the
        ' file.
        db.ExecuteSql5("UPDATE 別表N SET N_2 = 0, N_3 = 0 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})

        PageHarness.Invoke(pg, "県読込処理")

        Assert.Equal("「事業月報」データ入力処理が完了しました。", 欄(pg, "MSG_STR").Value)
        Dim dt As DataTable = db.ExecuteSql("SELECT N_2, N_3 FROM 別表N WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        ' Both figures are compared together as Decimals.
        Assert.Equal({12D, 13D}, {CDec(dt.Rows(0)(0)), CDec(dt.Rows(0)(1))})
    End Sub

    <Fact>
    Public Sub 年報の出力ファイルを入力すると別表N年の行が戻り入所老人年の行も読める()
        db.ExecuteSql5("INSERT INTO 別表N年 (NENDO, TCD, HCD, DIV, 区分, CHKKEY, SEL, N_2, N_3) VALUES ('2018/01/01', ?, ?, 0, 0, ?, 0, 12, 13)",
                       New Object() {TCD, HCD, "2018000000" & TCD & HCD & "00"})
        ' 出して読む deletes only from 別表N年, so this 入所老人年 row is still in the table when the file
        ' written with 年報Ｗ表 is read back.
        db.ExecuteSql5("INSERT INTO 入所老人年 (NENDO, TCD, HCD, DIV, CHKKEY, SEL, W1, W4) VALUES ('2018/01/01', ?, ?, 1, ?, 0, 21, 24)",
                       New Object() {TCD, HCD, "2018000000" & TCD & HCD & "00"})
        Dim pg As FDNTMENU4 = 開く(Of FDNTMENU4)(#6/1/2018#, #1/1/2018#)
        CType(pg.FindControl("年報Ｎ表"), CheckBox).Checked = True : CType(pg.FindControl("年報Ｗ表"), CheckBox).Checked = True
        出して読む(pg, "別表N年", "年FMENU1_FILE", "dn" & TCD & HCD & "2018.lzh")
        Assert.Equal("「事業年報」データ入力処理が完了しました。", 欄(pg, "MSG_STR").Value)
        Dim dt As DataTable = db.ExecuteSql("SELECT N_2, N_3 FROM 別表N年 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Assert.Equal({12D, 13D}, {CDec(dt.Rows(0)(0)), CDec(dt.Rows(0)(1))})
    End Sub

    ''' <summary>メニューの CSV 出力：Button3 が 処理＝出力処理 で CSV を作り、処理＝ダウンロード でその置き場所を渡す</summary>
    Private Function CSV出力(ByVal pg As Page, ByVal 様式 As String) As String()
        ' With both months set to 2023/06, the output covers only the month that the inserted rows
        ' use.
        CType(pg.FindControl("開始月"), TextBox).Text = "2023/06"
        CType(pg.FindControl("終了月"), TextBox).Text = "2023/06"
        欄(pg, "TCD_SV").Value = TCD.ToString : 欄(pg, "HCD_SV").Value = HCD.ToString : 欄(pg, "userid").Value = "test-inout"
        欄(pg, "様式").Value = 様式 : 欄(pg, "CSV").Value = "出力.csv" : 欄(pg, "処理").Value = "出力処理"
        ' With 処理 set to "出力処理", the click is expected to write the CSV, switch 処理 to "ダウンロード" and
        ' fill DWNAME and DWPATH.
        PageHarness.Invoke(pg, "Button3_Click", pg, EventArgs.Empty)
        Assert.Equal("ダウンロード", 欄(pg, "処理").Value)
        Assert.Equal("出力.csv", 欄(pg, "DWNAME").Value)
        ' Code page 932 is Shift-JIS; a header plus one data row gives two lines.
        Return File.ReadAllLines(欄(pg, "DWPATH").Value, Encoding.GetEncoding(932))
    End Function

    <Fact>
    Public Sub 月報メニューのCSVにC表の行が出る()
        ' A DIV 2 row with 11 and 12; in the expected line it appears labelled "実績" with 11,12
        ' after the form code.
        db.ExecuteSql5("INSERT INTO CC_01 (NENDO, TUKI, TCD, HCD, DIV, 区分, CC_011, CC_012) VALUES ('2023/01/01', '2023/06/01', ?, ?, 2, 0, 11, 12)", New Object() {TCD, HCD})
        Dim 行() As String = CSV出力(開く(Of TGMENU)(#6/1/2023#, #1/1/2023#), "C10")
        Assert.Equal(2, 行.Length)
        Assert.StartsWith("""05"",""0506"",99,886,""C10"",2,""実績"",11,12,", 行(1))
    End Sub

    <Fact>
    Public Sub 基礎メニューのCSVにV表No1の行が出る()
        ' VN1_103 is not set, so it appears as 0 between 22 and 44 in the expected line.
        db.ExecuteSql5("INSERT INTO V01_01 (NENDO, TUKI, TCD, HCD, DIV, 区分, VN1_101, VN1_102, VN1_104) VALUES ('2023/01/01', '2023/06/01', ?, ?, 1, 0, 11, 22, 44)", New Object() {TCD, HCD})
        Dim 行() As String = CSV出力(開く(Of TKMENU)(#6/1/2023#, #1/1/2023#), "V11")
        Assert.Equal(2, 行.Length)
        Assert.StartsWith("""05"",""0506"",99,886,""V11"",1,""計"",11,22,0,44,", 行(1))
    End Sub

End Class
