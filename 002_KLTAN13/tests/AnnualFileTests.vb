Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports KLTAN13

''' <summary>
''' 事業年報の交換ファイル（FPDCLASSnH30）：NEN 表 → FPD_OUT のファイル → FPD_IN → NEN 表。
''' 保険者 TCD 99 / HCD 987（例のデータに無い番号）の 2018 年度の行だけを作り、最後に消す。
''' </summary>
Public Class AnnualFileTests
    ''' <summary>
    ''' Both keys are numbers made up for these tests. The Finally blocks delete every row they
    ''' create, so existing data is never touched.
    ''' </summary>
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 987
    Private Const NENDO As String = "2018/01/01"
    ''' <summary>
    ''' Each test row goes into every table in this list. Snapshot, DeleteRows and the checks after
    ''' the round trip all walk this same list.
    ''' </summary>
    Private Shared ReadOnly NEN() As String = {"NENA0", "NENB0", "NENB02", "NENB2", "NENB3", "NENB4", "NENC0", "NENC02", "NENC03",
        "NENC04", "NENC05", "NENE0", "NENE2", "NENE3", "NENF0", "NENF02", "NENF03", "NENF04", "NENF05", "NENB県", "NENE県"}

    <Fact>
    Public Sub AnnualTablesExportedAndImportedBackGiveTheSameRows()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim dir As String = Path.Combine(Path.GetTempPath(), "fpdn_" & Guid.NewGuid().ToString("N"))
        Dim db As New OdbcDbIf
        Directory.CreateDirectory(dir)
        ' The culture is fixed to ja-JP before any export or import, so culture-dependent
        ' formatting is the same on every machine. The caller's culture is saved above and
        ' restored in Finally.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP")
        db.Connect("kokuho")
        Try
            ' Rows left behind by an interrupted earlier run are removed first. Otherwise the
            ' master inserts and the one-row counts below could fail.
            Cleanup(db)
            db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, SEL) VALUES (?, ?, 0, 1, 0)", New Object() {TCD, HCD})
            db.ExecuteSql5("INSERT INTO 報告マスタ (TCD, HCD, G_FPD, N_FPD) VALUES (?, ?, 1, 1)", New Object() {TCD, HCD})
            ' 金額の列ごとに違う値（列番号から作る）を入れた行を、どの表にも１行
            For Each t As String In NEN
                ' vals starts with the four values for the first four placeholders, in order:
                ' NENDO, TCD, HCD and CHKKEY. DIV and SEL are written as literal zeros in the
                ' INSERT.
                Dim cols As New List(Of String), vals As New List(Of Object) From {NENDO, TCD, HCD, Key()}
                ' The schema is looked up by the lower-case table name. Column names come back
                ' lower-case, which is why they are tested against "n0".
                For Each c As DataRow In db.GetSchema(t.ToLower).Rows
                    Dim n As String = c("COLUMN_NAME").ToString
                    ' Each amount column gets its own number, taken from its last digits. For
                    ' example, "n0a016" gives Substring(3) = "016", Val = 16, and 16*1000+7 =
                    ' 16007. Columns not starting with "n0" are left to their defaults.
                    If n.StartsWith("n0") Then cols.Add(n) : vals.Add(CDec(Val(n.Substring(3))) * 1000 + 7)
                Next
                ' There is one "?" for each amount column, after the four fixed placeholders, so
                ' the count matches vals.
                db.ExecuteSql5("INSERT INTO " & t & " (NENDO, TCD, HCD, DIV, CHKKEY, SEL, " & String.Join(",", cols) & ") VALUES (?, ?, ?, 0, ?, 0" &
                               String.Concat(Enumerable.Repeat(",?", cols.Count)) & ")", vals.ToArray())
            Next

            Dim file1 As String = Export(dir, "/DATA1")
            ' The rows are deleted between export and import, so rows1 can only hold what came
            ' back from the file.
            DeleteRows(db)
            Import(dir, "/DATA1")
            Dim rows1 As Dictionary(Of String, DataRow) = Snapshot(db)

            ' 入れた値が戻ったこと：Ａ表０２（既存の DNAIS02）、Ｂ２表０１・Ｂ表０９・Ｅ３表１３、Ｂ３表０２（100 倍で出て 100 で割って戻る）
            Assert.Equal(16007D, CDec(rows1("NENA0")("n0a016")))
            Assert.Equal(1007D, CDec(rows1("NENB2")("n0p001")))
            Assert.Equal(22007D, CDec(rows1("NENB3")("n0q022")))
            Assert.Equal(181007D, CDec(rows1("NENE3")("n0r181")))
            ' The column number 121 gives 121*1000+7 = 121007, by the same rule as the insert
            ' loop.
            Assert.Equal(121007D, CDec(rows1("NENB0")("n0b121")))
            ' Ｂ表１０の後期高齢者支援金分から介護納付金（n0b144～n0b147）は 2018 年度も出て戻る
            Assert.Equal(144007D, CDec(rows1("NENB0")("n0b144")))
            Assert.Equal(147007D, CDec(rows1("NENB0")("n0b147")))

            ' 取り込んだ表をもう一度出すと同じファイルになり、それを取り込むと（行は更新で）同じ行になる
            Dim file2 As String = Export(dir, "/DATA2")
            ' The file is compared as a whole string. Any change in order, padding or rounding
            ' between two exports fails here.
            Assert.Equal(file1, file2)
            Import(dir, "/DATA2")
            Dim rows2 As Dictionary(Of String, DataRow) = Snapshot(db)
            For Each t As String In NEN
                ' Importing the same file again must update the existing row. A second inserted
                ' row would make the count 2.
                Assert.Equal(1, CInt(db.ExecuteSql("SELECT count(*) FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD}).Rows(0)(0)))
                For Each c As DataColumn In rows1(t).Table.Columns
                    ' pkseq is left out of the comparison. Every other column must be equal, and
                    ' the failure message names the table and column.
                    If c.ColumnName <> "pkseq" Then Assert.True(rows1(t)(c.ColumnName).Equals(rows2(t)(c.ColumnName)), t & "." & c.ColumnName)
                Next
            Next

            ' 取り込む年度の範囲外の行は表に入らない
            DeleteRows(db)
            ' The file holds only 2018 rows, so importing with a 2019-only range must insert
            ' nothing.
            Import(dir, "/DATA2", "2019/01/01")
            For Each t As String In NEN
                Assert.Equal(0, db.ExecuteSql("SELECT * FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD}).Rows.Count)
            Next
        Finally
            ' The cleanup runs even when an assertion fails. The database is cleaned before
            ' disconnecting, then the culture is restored and the temporary folder is deleted
            ' recursively.
            Cleanup(db)
            db.Disconnect()
            Thread.CurrentThread.CurrentCulture = culture
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub 年報Ｕ表の出力は選んだ都道府県の保険者だけを出す()
        Dim db As New OdbcDbIf
        Dim fd As New FPDCLASSnH30
        db.Connect("kokuho")
        fd.db.Connect("kokuho")
        Try
            ' 同じ保険者番号 987 が都道府県 99 と 98 にある
            For Each t As Integer In {TCD, TCD - 1}
                ' The rows are deleted before they are inserted, so a rerun after a failure does
                ' not hit existing keys.
                db.ExecuteSql5("DELETE FROM 別表U年 WHERE TCD = ? AND HCD = ?", New Object() {t, HCD})
                db.ExecuteSql5("DELETE FROM 保険者マスタ WHERE TCD = ? AND HCD = ?", New Object() {t, HCD})
                db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, SEL) VALUES (?, ?, 0, 1, 0)", New Object() {t, HCD})
                db.ExecuteSql5("INSERT INTO 別表U年 (NENDO, TCD, HCD, DIV, 区分, SEL) VALUES (?, ?, ?, 0, 0, 0)", New Object() {NENDO, t, HCD})
            Next
            ' FDNTMENU4 の出力市町村と同じ呼び方（都道府県 "99"、保険者 "987"）
            Assert.True(fd.FDNUOS01(NENDO, NENDO, TCD.ToString("00"), HCD.ToString("000")))
            ' Rows with HCD 987 exist for two prefectures, 99 and 98. Only the one for the
            ' selected prefecture may be output.
            Assert.Equal(1, fd.DCNT)
            ' keys3 is read from index 1, so the first output row sits at 1. TCD.ToString("00") is
            ' "99".
            Assert.Equal(TCD.ToString("00"), fd.keys3(1))
        Finally
            For Each t As Integer In {TCD, TCD - 1}
                db.ExecuteSql5("DELETE FROM 別表U年 WHERE TCD = ? AND HCD = ?", New Object() {t, HCD})
                db.ExecuteSql5("DELETE FROM 保険者マスタ WHERE TCD = ? AND HCD = ?", New Object() {t, HCD})
            Next
            fd.db.Disconnect()
            db.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub 年報の作成年キーは行ごとに集計日付か年度から作る()
        Dim db As New OdbcDbIf
        Dim fd As New FPDCLASSnH30
        db.Connect("kokuho")
        fd.db.Connect("kokuho")
        Try
            Cleanup(db)
            db.ExecuteSql5("INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, SEL) VALUES (?, ?, 0, 1, 0)", New Object() {TCD, HCD})
            db.ExecuteSql5("INSERT INTO 報告マスタ (TCD, HCD, G_FPD, N_FPD) VALUES (?, ?, 1, 1)", New Object() {TCD, HCD})
            ' 集計日付のある 2018 年度の行の後に、集計日付の無い 2019 年度の行
            db.ExecuteSql5("INSERT INTO NENE3 (NENDO, TUKI, TCD, HCD, DIV, CHKKEY, SEL) VALUES ('2018/01/01', '2017/05/01', ?, ?, 0, ?, 0)", New Object() {TCD, HCD, Key()})
            db.ExecuteSql5("INSERT INTO NENE3 (NENDO, TCD, HCD, DIV, CHKKEY, SEL) VALUES ('2019/01/01', ?, ?, 0, ?, 0)", New Object() {TCD, HCD, Key()})
            ' The year range 2018 to 2019 covers both rows.
            Assert.True(fd.DNE3OS08(NENDO, "2019/01/01", TCD.ToString("00"), HCD.ToString("000")))
            Assert.Equal(2, fd.DCNT)
            ' The first row's key comes from TUKI 2017/05/01, giving "2017". The second row has no
            ' TUKI, so its key falls back to NENDO and gives "2019". The keys are sorted so the
            ' check does not rely on row order.
            Assert.Equal({"2017", "2019"}, {fd.keys1(1), fd.keys1(2)}.OrderBy(Function(k) k).ToArray())
        Finally
            Cleanup(db)
            fd.db.Disconnect()
            db.Disconnect()
        End Try
    End Sub

    Private Shared Function Key() As String
        ' With TCD 99 and HCD 987, this gives "2018000000" & "99" & "987" & "00" =
        ' "20180000009998700".
        Return "2018000000" & TCD.ToString("00") & HCD.ToString("000") & "00"
    End Function

    ''' <summary>FPD_OUT（年報・保険者 TCD/HCD）でファイルを書き、その中身を返す</summary>
    Private Shared Function Export(dir As String, name As String) As String
        ' A fresh instance is used for each export, and its own connection is closed in Finally.
        Dim fd As New FPDCLASSnH30
        ' gTCD and gHCD are set without padding ("99", "987") to select the insurer.
        fd.gTCD = TCD.ToString
        fd.gHCD = HCD.ToString
        fd.gPath = dir
        fd.gFname = name
        Try
            Assert.True(fd.FPD_OUT("年報", "0", NENDO, NENDO))
        Finally
            fd.db.Disconnect()
        End Try
        ' name starts with "/", so plain concatenation makes the path. Code page 932 is Shift_JIS.
        Return File.ReadAllText(dir & name, Text.Encoding.GetEncoding(932))
    End Function

    ''' <summary>FPD_IN（年報、年度 nen）でファイルを取り込む</summary>
    Private Shared Sub Import(dir As String, name As String, Optional nen As String = NENDO)
        Dim fd As New FPDCLASSnH30
        fd.gPath = dir
        fd.gFname = name
        ' Unlike Export, no insurer is set here. Which rows go into the tables depends on the file
        ' and the year range nen.
        Assert.True(fd.FPD_IN("年報", "0", nen, nen))
    End Sub

    Private Shared Function Snapshot(db As OdbcDbIf) As Dictionary(Of String, DataRow)
        Dim d As New Dictionary(Of String, DataRow)
        For Each t As String In NEN
            ' Rows(0) throws when a table has no row for the insurer, so a missing table row fails
            ' the test here.
            d(t) = db.ExecuteSql("SELECT * FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD}).Rows(0)
        Next
        Return d
    End Function

    Private Shared Sub DeleteRows(db As OdbcDbIf)
        For Each t As String In NEN
            db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Next
    End Sub

    Private Shared Sub Cleanup(db As OdbcDbIf)
        DeleteRows(db)
        ' SRTWKDSP is cleared by the two-digit string "99" only, for every HCD under that
        ' prefecture.
        db.ExecuteSql5("DELETE FROM SRTWKDSP WHERE TCD = ?", New Object() {TCD.ToString("00")})
        db.ExecuteSql5("DELETE FROM 報告マスタ WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        db.ExecuteSql5("DELETE FROM 保険者マスタ WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
    End Sub
End Class
