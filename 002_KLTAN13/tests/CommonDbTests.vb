Imports KLTAN13

''' <summary>ClsCommon の和暦・参照・ログ情報と OdbcDbIf のトランザクション（DSN kokuho の PostgreSQL）</summary>
Public Class CommonDbTests
    Private ReadOnly cm As New ClsCommon

    ''' <summary>
    ''' The connection is returned open. Callers own it and close it through Using.
    ''' </summary>
    Private Function Db() As OdbcDbIf
        Dim wDb As New OdbcDbIf
        wDb.Connect("kokuho")
        Return wDb
    End Function

    <Fact>
    Public Sub EraChangesOnFirstOfMay2019()
        ' The era changes on 2019/05/01: one day earlier is still 平成 31, and that day is 令和 1.
        Assert.Equal("平成 31", cm.GetWareki("2019/04/30"))
        Assert.Equal("令和 1", cm.GetWareki("2019/05/01"))
        Assert.Equal("平成 31", cm.GetWarekiR("2019/04/30"))
        ' GetWarekiR also accepts a date written with hyphens.
        Assert.Equal("令和 2", cm.GetWarekiR("2020-05-01"))
    End Sub

    <Fact>
    Public Sub ReferReferAndExistReadTheRowOrTheirDefault()
        Using wDb As OdbcDbIf = Db()
            ' Both DELETE statements run in one call. The same string runs again in Finally, so a
            ' failed run leaves nothing for the next one.
            wDb.ExecuteSql5("DELETE FROM 都道府県ﾏｽﾀ WHERE TCD = 98; DELETE FROM 東単状況F WHERE TCD = 98;", -1)
            wDb.ExecuteSql5("INSERT INTO 都道府県ﾏｽﾀ (TCD, TNM) VALUES (98, '試験県'); INSERT INTO 東単状況F (TUKI, TCD, HCD, DIV, 完了F) VALUES ('2024/04/01', 98, 1, 2, 1);", -1)
            Try
                Assert.Equal("試験県", cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = 98", ""))
                ' For a missing row, the default depends on the table read: "" for TNM here, but
                ' "0" for 完了F below.
                Assert.Equal("", cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = 97", ""))
                Assert.Equal("0", cm.Refer("東単状況F", "完了F", "TCD = 97", ""))
                ' Refer2 returns the value as a Decimal, with 0D for a missing row.
                Assert.Equal(1D, cm.Refer2("東単状況F", "完了F", "TCD = 98 AND DIV = 2", ""))
                Assert.Equal(0D, cm.Refer2("東単状況F", "完了F", "TCD = 97", ""))
                Assert.True(cm.Exist(1, "試験県", "都道府県ﾏｽﾀ", "TNM", "TCD = 98"))
                Assert.False(cm.Exist(0, "試験県", "都道府県ﾏｽﾀ", "TNM"))
                Assert.True(cm.Exist(0, 1, "東単状況F", "完了F", "TCD = 97"))
            Finally
                wDb.ExecuteSql5("DELETE FROM 都道府県ﾏｽﾀ WHERE TCD = 98; DELETE FROM 東単状況F WHERE TCD = 98;", -1)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LogPutWritesOneRowOfLogInfo()
        ' A random user id keeps this row apart from other log rows, so the query below finds
        ' exactly one.
        Dim wUser As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' cm has no connection of its own. The row must be visible to the separate connection
        ' opened below.
        cm.Log_Put(wUser, CDate("2024/01/01"), CDate("2024/04/01"), "試験保険者", "地単月報", "入力処理")
        Using wDb As OdbcDbIf = Db()
            Try
                Dim dt As DataTable = wDb.ExecuteSql("SELECT NENDO, TUKI, 保険者名, 業務, 動作内容, 備考 FROM log情報 WHERE USERID = ?", New Object() {wUser})
                Assert.Equal(1, dt.Rows.Count)
                Assert.Equal(CDate("2024/04/01"), CDate(dt.Rows(0)("TUKI")))
                Assert.Equal("入力処理", dt.Rows(0)("動作内容"))
                ' An omitted note is stored as an empty string, not NULL.
                Assert.Equal("", dt.Rows(0)("備考"))
            Finally
                wDb.ExecuteSql5("DELETE FROM log情報 WHERE USERID = ?", New Object() {wUser})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RollbackLeavesNoRow()
        Using wDb As OdbcDbIf = Db()
            wDb.BeginTransaction()
            wDb.ExecuteSql5("INSERT INTO 都道府県ﾏｽﾀ (TCD, TNM) VALUES (96, '取消県');", -1)
            Assert.Equal(1, wDb.ExecuteSql("SELECT TNM FROM 都道府県ﾏｽﾀ WHERE TCD = 96", -1).Rows.Count)
            ' Nothing is deleted afterwards, because the rollback must leave TCD 96 absent.
            wDb.RollbackTransaction()
            Assert.Equal(0, wDb.ExecuteSql("SELECT TNM FROM 都道府県ﾏｽﾀ WHERE TCD = 96", -1).Rows.Count)
        End Using
    End Sub
End Class
