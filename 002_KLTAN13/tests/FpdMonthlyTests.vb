Imports System.IO
Imports System.Text
Imports KLTAN13

''' <summary>
''' 月報のファイル交換（FPDCLASSg）：表 → データファイル → 表、表 → ＣＳＶ。
''' 手順は FDGTMENU3（出力市町村・入力市町村）と TGMENU（CSV出力処理）のとおり。行は TCD 99 で作り、最後に消す。
''' </summary>
Public Class FpdMonthlyTests
    Implements IDisposable

    Private Const TCD As Integer = 99
    ''' <summary>
    ''' The same month is passed as both start and end to every DGAOS and DGAIS call.
    ''' </summary>
    Private Const 年月 As String = "2023/06/01"
    Private ReadOnly 作業 As String = Path.Combine(Path.GetTempPath(), "fpdg_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every data and CSV file in this class is written and read as Shift-JIS.
    ''' </summary>
    Private ReadOnly sjis As Encoding = Encoding.GetEncoding(932)
    ''' <summary>
    ''' fd is opened in the constructor and closed in Dispose, and the tests also use its db for
    ''' setup.
    ''' </summary>
    Private ReadOnly fd As New FPDCLASSg

    Public Sub New()
        Directory.CreateDirectory(作業)
        fd.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only TCD 99 rows are removed here; the TCD 98 row is cleared by the test that adds it.
        For Each t As String In {"GETUA0", "CC_01", "報告マスタ", "保険者マスタ"}
            fd.db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD = ?", New Object() {TCD})
        Next
        fd.Close()
        Directory.Delete(作業, True)
    End Sub

    Private Sub 保険者(ByVal hcd As Integer)
        fd.db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, HNM) VALUES (?, ?, 0, 1, 'テスト')", New Object() {TCD, hcd})
        fd.db.ExecuteSql5("INSERT INTO 報告マスタ (TCD, HCD, G_FPD) VALUES (?, ?, 1)", New Object() {TCD, hcd})
    End Sub

    <Fact>
    Public Sub A表を出力して読み込むと同じ行に戻る()
        Const HCD As Integer = 871
        保険者(HCD)
        '欄毎に違う値（1つは負）
        Dim 列 As New List(Of String)
        ' These five values match NENDO, TUKI, TCD, HCD and CHKKEY; DIV and SEL are literal zeros
        ' in the SQL.
        Dim 値 As New List(Of Object)(New Object() {"2023/01/01", 年月, TCD, HCD, "2023202306" & TCD & HCD & "00"})
        For Each r As DataRow In fd.db.ExecuteSql("SELECT column_name FROM information_schema.columns WHERE table_name = 'getua0' AND column_name LIKE 'g0a%' ORDER BY column_name", New Object() {}).Rows
            列.Add(r(0).ToString)
            値.Add((列.Count * 1000 + 7) * If(列.Count = 4, -1, 1))
        Next
        ' One "?" per money column follows the five fixed ones; the fourth column gets -(4*1000+7)
        ' = -4007.
        fd.db.ExecuteSql5("INSERT INTO GETUA0 (NENDO, TUKI, TCD, HCD, CHKKEY, DIV, SEL, " & String.Join(",", 列) & ") VALUES (?,?,?,?,?,0,0" & String.Concat(Enumerable.Repeat(",?", 列.Count)) & ")", 値.ToArray())

        Dim 出力() As String = A表出力(HCD)
        ' The output must be 15 records of 256 characters each.
        Assert.Equal(15, 出力.Length)
        Assert.All(出力, Sub(l) Assert.Equal(256, l.Length))
        ' The row is deleted so the read has to recreate it from the file.
        fd.db.ExecuteSql5("DELETE FROM GETUA0 WHERE TCD = ?", New Object() {TCD})

        '入力市町村：読込み、画面の都道府県に揃え、A表を作って GETUA0 へ
        fd.db.BeginTransaction()
        ' DCNT starts at 0 and counts the records handled, which must be 15 by the end.
        fd.DCNT = 0
        fd.WORK_SET()
        ' This reads the file A表出力 just wrote to 作業\DATA.
        fd.DIWKTXT(Path.Combine(作業, "DATA"), 1)
        fd.SRTWKYM()
        fd.SRTDPYM()
        ' Each record's prefecture is set to "99", and Val followed by "000" rewrites the insurer
        ' number as three digits, e.g. "0871" becomes "871".
        For i As Integer = 0 To fd.SRTWK.GetLength(0) - 1
            fd.SRTWK(i, 2) = TCD.ToString("00")
            fd.SRTWK(i, 3) = Val(fd.SRTWK(i, 3)).ToString("000")
        Next
        ' DGAIS01 to DGAIS13 run in order by name before DGASIA0 writes the row.
        For n As Integer = 1 To 13
            CallByName(fd, "DGAIS" & n.ToString("00"), CallType.Method, 年月, 年月)
        Next
        fd.DGASIA0()
        fd.db.CommitTransaction()
        Assert.Equal(15, fd.DCNT)

        '読み込んだ行はファイルにある値を全て持つ（出し直すと作成日のほかは同じファイル）
        Dim dt As DataTable = fd.db.ExecuteSql("SELECT * FROM GETUA0 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("2023202306" & TCD & HCD & "00", dt.Rows(0)("chkkey"))
        Assert.Equal(CDate("2023/01/01"), dt.Rows(0)("nendo"))
        ' 列(3) is the fourth column, the one given the negative value.
        Assert.Equal(-4007D, dt.Rows(0)(列(3)))
        ' IndexOf is zero-based, hence the +1 when recomputing g0a150's value from its place in
        ' name order.
        Assert.Equal(CDec((列.IndexOf("g0a150") + 1) * 1000 + 7), dt.Rows(0)("g0a150"))
        ' Remove(16, 6) drops the six characters from index 16 of each record, the only part
        ' allowed to differ between the two outputs.
        Assert.Equal(出力.Select(Function(l) l.Remove(16, 6)), A表出力(HCD).Select(Function(l) l.Remove(16, 6)))
    End Sub

    <Fact>
    Public Sub A表の旧保険者番号は同じ都道府県の行から取る()
        Const HCD As Integer = 872
        '他の都道府県（98）の同じ保険者番号に旧番号 5 がある
        fd.db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, HNM) VALUES (98, ?, 5, 1, 'テスト')", New Object() {HCD})
        ' The Finally clause removes the TCD 98 row, which Dispose does not touch.
        Try
            保険者(HCD)
            fd.db.ExecuteSql5("INSERT INTO GETUA0 (NENDO, TUKI, TCD, HCD, CHKKEY, DIV, SEL) VALUES (?, ?, ?, ?, 'K', 0, 0)", New Object() {"2023/01/01", 年月, TCD, HCD})
            ' Characters 6 to 10 of every record must read "99872", the test's own TCD and HCD.
            Assert.All(A表出力(HCD), Sub(l) Assert.Equal(TCD & HCD.ToString, l.Substring(6, 5)))
        Finally
            fd.db.ExecuteSql5("DELETE FROM 保険者マスタ WHERE TCD = 98 AND HCD = ?", New Object() {HCD})
        End Try
    End Sub

    '出力市町村：A表の DGAOS01～15、並べ替えてデータファイルへ
    Private Function A表出力(ByVal hcd As Integer) As String()
        Dim ファイル As String = Path.Combine(作業, "DATA")
        fd.DCNT = 0
        ' Each array is reset to a single slot; the loops below use indexes 1 to DCNT, so slot 0
        ' holds no record.
        ReDim fd.ary(0) : ReDim fd.keys0(0) : ReDim fd.keys1(0) : ReDim fd.keys2(0) : ReDim fd.keys3(0) : ReDim fd.keys4(0) : ReDim fd.keys5(0)
        For n As Integer = 1 To 15
            CallByName(fd, "DGAOS" & n.ToString("00"), CallType.Method, 年月, 年月, TCD.ToString("00"), hcd.ToString("000"))
        Next
        For i As Integer = 1 To fd.DCNT
            ' The sort key is keys0, keys1, characters 2 to 5 of the record, and then keys2 to
            ' keys5.
            fd.keys0(i) = fd.keys0(i) & fd.keys1(i) & fd.ary(i).Substring(2, 4) & fd.keys2(i) & fd.keys3(i) & fd.keys4(i) & fd.keys5(i)
        Next
        ' Array.Sort reorders ary in step with keys0.
        Array.Sort(fd.keys0, fd.ary)
        Using sw As New StreamWriter(ファイル, False, sjis) With {.NewLine = vbCrLf}
            For i As Integer = 1 To fd.DCNT
                sw.WriteLine(fd.ary(i))
            Next
        End Using
        Return File.ReadAllLines(ファイル, sjis)
    End Function

    <Fact>
    Public Sub 読込みは月報のレコードだけを旧保険者番号を読み替えて取り込む()
        保険者(873)
        ' Giving insurer 873 the old number 870 makes records filed under 870 read as 873.
        fd.db.ExecuteSql5("UPDATE 保険者マスタ SET OLDHCD = 870 WHERE TCD = ? AND HCD = 873", New Object() {TCD})
        ' Fifteen 13-digit amounts, each equal to 12.
        Dim 金額 As String = String.Concat(Enumerable.Repeat("0000000000012", 15))
        Dim ファイル As String = Path.Combine(作業, "DATA")
        File.WriteAllText(ファイル, "05050699870A 01126121505063" & Space(34) & 金額 & vbCrLf &
                                    "05000099870A 01226121500003" & Space(34) & 金額 & vbCrLf, sjis)
        fd.DCNT = 0
        fd.WORK_SET()
        fd.DIWKTXT(ファイル, 1)

        ' Of the two records, only one is taken, and its insurer reads "873".
        Assert.Equal(1, fd.DCNT)
        Assert.Equal({"05", "0506", "99", "873", "A ", "01", "1"}, Enumerable.Range(0, 7).Select(Function(i) fd.SRTWK(0, i)))
        Assert.Equal("12", fd.SRTWK(0, 27))
        Assert.Equal("2023/01/01", fd.SRTWK(0, 29))
        Assert.Equal("2023/06/01", fd.SRTWK(0, 30))
        Assert.Equal({"05", "0506", "99", "873", " ", "1", "3", "1", "2023/01/01", "2023/06/01"}, Enumerable.Range(0, 10).Select(Function(i) fd.SRTWKDSP(0, i)))
        ' No second display row is filled.
        Assert.Null(fd.SRTWKDSP(1, 0))
    End Sub

    <Fact>
    Public Sub E表11の警報装置の減価償却累計額は警報装置の欄から取る()
        '欄 k（1～15）に k*1000+7。17.警報装置は 8 番目（SRTWK の 20 列）、15.ｶｰﾃﾝｳｨｰﾙは 6 番目
        Dim 金額 As String = String.Concat(Enumerable.Range(1, 15).Select(Function(k) (k * 1000 + 7).ToString("0000000000000")))
        Dim ファイル As String = Path.Combine(作業, "DATA")
        ' The first E record has all-zero amounts; the second carries k*1000+7 in field k.
        File.WriteAllText(ファイル, "05050699873E 01126121505063" & Space(34) & String.Concat(Enumerable.Repeat("0000000000000", 15)) & vbCrLf &
                                    "05050699873E 11126121505063" & Space(34) & 金額 & vbCrLf, sjis)
        fd.DCNT = 0
        fd.WORK_SET()
        fd.DIWKTXT(ファイル, 1)
        fd.SRTWKYM()
        fd.SRTDPYM()
        '入力市町村のとおり DGEIS01（表を取る）から DGEIS11 まで
        For Each n As Integer In {1, 2, 3, 4, 5, 6, 9, 10, 11}
            CallByName(fd, "DGEIS" & n.ToString("00"), CallType.Method, 年月, 年月)
        Next
        ' Field 8 holds 8*1000+7 = 8007, which appears as 12 digits.
        Assert.Equal("000000008007", fd.GETUES(0, 113))
    End Sub

    <Fact>
    Public Sub C表のＣＳＶに表の行が出る()
        Const HCD As Integer = 872
        ' CC_020 contains a line feed via chr(10), and CC_013 is 13.25.
        fd.db.ExecuteSql5("INSERT INTO CC_01 (NENDO, TUKI, TCD, HCD, DIV, 区分, CC_011, CC_012, CC_013, CC_019, CC_018, CC_020, CC_038, CC_039, CC_105, CC_106) " &
                          "VALUES ('2023/01/01', ?, ?, ?, 2, 0, 11, 12, 13.25, 19, 18, '備考' || chr(10) || '二行目', 38, 39, 105, 106)", New Object() {年月, TCD, HCD})
        Dim CSVファイル As String = Path.Combine(作業, "C表.csv")

        'CSV出力処理 "C10"：見出しの後に当月の行
        fd.TANCNT = 0
        ' The header is written first, then two CSV_CC_DT calls with 0 and 2 as the last argument.
        fd.CSVHEAD出力_CC(CSVファイル)
        fd.CSV_CC_DT(CSVファイル, "", 年月, TCD, HCD, 0)
        fd.CSV_CC_DT(CSVファイル, "", 年月, TCD, HCD, 2)

        Dim 行() As String = File.ReadAllLines(CSVファイル, sjis)
        Assert.Equal(2, fd.TANCNT)
        Assert.Equal(2, 行.Length)
        Dim 見出し() As String = 行(0).Split(","c)
        Dim 値() As String = 行(1).Split(","c)
        Assert.Equal(見出し.Length, 値.Length)
        ' Decimals are written with one place: 13.25 becomes 13.3 and 19 becomes 19.0.
        Assert.Equal("""05"",""0506"",99,872,""C10"",2,""実績"",11,12,13.3,19.0,18.0", String.Join(",", 値.Take(12)))
        ' The line feed is dropped from the note, which keeps the row on one line, so the count of
        ' two lines holds.
        Assert.Equal("""備考二行目""", 値(Array.IndexOf(見出し, """#CC_020""")))
        Assert.Equal("38.0", 値(Array.IndexOf(見出し, """#CC_038""")))
        Assert.Equal("39.0", 値(Array.IndexOf(見出し, """#CC_039""")))
        Assert.Equal("105.0", 値(Array.IndexOf(見出し, """#CC_105""")))
        Assert.Equal("106.0", 値(Array.IndexOf(見出し, """#CC_106""")))
    End Sub

End Class
