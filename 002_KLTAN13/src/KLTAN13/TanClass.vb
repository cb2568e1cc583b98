Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' 東単（地単）の作成状況です。東単状況F は様式群ごとの進み具合（DIV 1：基礎、2：月報は TUKI で、
''' 3：年報は NENDO で引きます）、東単有無表 は被保険者区分ごとの様式の有無（DIV 10-15：基礎、
''' 20-25：月報は TUKI で、30-35：年報は NENDO で引き、下一桁が区分。FLGnn が様式、TOTAL が有る様式の数）
''' を持ちます。どの処理も呼ぶたびに接続し、終われば切断します。失敗は処理名をつけて投げます。
''' </summary>
Public Class TanClass

    ''' <summary>
    ''' All methods share this one connection object; each public method connects at its start and
    ''' disposes in Finally, so the private helpers that query through db (件数, 対象HCD, 様式有無, 有無表作)
    ''' work only while such a call has it open.
    ''' </summary>
    Dim db As New OdbcDbIf

    ''' <summary>
    ''' 東単有無表の FLG01 から順の様式です（表,DIV,条件）。DIV が空なら問いません。条件 K は表の区分を
    ''' 有無表の DIV の下一桁と合わせ、K の無い表は区分を持たないので全体（下一桁 0）だけで数えます。
    ''' Z は前年度・T は当年度の行で、4・5月だけ分かれます（他の月は Z は無し、T は年度を問いません）。
    ''' </summary>
    Private Shared ReadOnly 基礎様式 As String() = {
        "V01_01,1,K", "V01_01,2,K", "V01_01,3,K", "V01_01,4,K", "V02_01,1,K", "V02_01,2,K", "V02_01,3,K",
        "V03_01,1,K", "V03_01,2,K", "V03_01,3,K", "V03_01,4,K", "V04_01,1,K", "V04_01,2,K",
        "N01_01,1,K", "N01_01,2,K", "N01_01,3,K", "N01_01,4,K", "N02_01,1,K", "N02_01,2,K", "N02_01,3,K", "N02_01,4,K",
        "N03_01,1,K", "N03_01,2,K", "N03_01,3,K", "N03_01,4,K", "N04_01,1,K", "V04_01,3,K", "V04_01,4,K",
        "N04_01,2,K", "N04_01,3,K"}
    ''' <summary>
    ''' This list has 34 entries, the longest of the three; 有無表作 zeroes FLG01 up to that length for
    ''' every DIV, which also covers the 30 基礎 and 5 年報 entries.
    ''' </summary>
    Private Shared ReadOnly 月報様式 As String() = {
        "別表V,,KZ", "別表V,,KT", "別表N,,K", "別表U,,K", "入所老人,,Z", "入所老人,,T",
        "KB_01,1,Z", "KB_01,2,Z", "KB_01,1,T", "KB_01,2,T",
        "CC_01,1,K", "CC_01,2,K", "CC_01,3,K", "CC_01,4,K", "CC_01,5,K", "CC_01,6,K", "CC_01,7,K", "CC_01,8,K",
        "FC_01,1,K", "FC_01,2,K", "FC_01,3,K", "FC_01,4,K", "FC_01,5,K", "FC_01,6,K", "FC_01,7,K", "FC_01,8,K",
        "FC_02,1,K", "FC_02,2,K", "FC_02,3,K", "FC_02,4,K", "FC_02,5,K", "FC_02,6,K", "FC_02,7,K", "FC_02,8,K"}
    ''' <summary>
    ''' 入所老人年 has no K, so it is looked up only for the whole-group DIV ending in 0 and reads as
    ''' absent for DIV 31 to 35.
    ''' </summary>
    Private Shared ReadOnly 年報様式 As String() = {"別表V年,,K", "別表N年,,K", "別表U年,,K", "入所老人年,,", "別表M年,,K"}

    '----------------------------------------------------------------------------------------
    '   東単状況Ｆ作成（無いときだけ、各フラグ 0）
    '----------------------------------------------------------------------------------------
    Public Function TKS作(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal g選択 As Integer) As Boolean
        ' The DIV passed here (1, 2 or 3) decides whether 状況作 keys the row by TUKI or by NENDO.
        Return 状況作("TKS作", 1, gTUKI, gTCD, gHCD, g選択)
    End Function

    Public Function TTS作(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal g選択 As Integer) As Boolean
        Return 状況作("TTS作", 2, gTUKI, gTCD, gHCD, g選択)
    End Function

    Public Function TNS作(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gNENDO As Date, ByVal g選択 As Integer) As Boolean
        Return 状況作("TNS作", 3, gNENDO, gTCD, gHCD, g選択)
    End Function

    '----------------------------------------------------------------------------------------
    '   東単状況Ｆ画面実績（画面で登録した。更新F・ﾁｪｯｸF は 1 なら 1 のまま、他は gFLG）
    '----------------------------------------------------------------------------------------
    Public Function TKS画(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, Optional ByVal gFLG As Integer = 0) As Boolean
        Return 状況画("TKS画", 1, gTUKI, gTCD, gHCD, gFLG)
    End Function

    Public Function TTS画(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal gFLG As Integer) As Boolean
        Return 状況画("TTS画", 2, gTUKI, gTCD, gHCD, gFLG)
    End Function

    Public Function TNS画(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gNENDO As Date, ByVal gFLG As Integer) As Boolean
        Return 状況画("TNS画", 3, gNENDO, gTCD, gHCD, gFLG)
    End Function

    '----------------------------------------------------------------------------------------
    '   東単状況Ｆ印刷日付（g選択 0：gHCD、1：保険者マスタの SEL = 1。HCD は gSTRHCD から gENDHCD）
    '----------------------------------------------------------------------------------------
    Public Function TKS印(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 状況印("TKS印", 1, gTUKI, gTCD, gHCD, g選択, gSTRHCD, gENDHCD)
    End Function

    Public Function TTS印(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 状況印("TTS印", 2, gTUKI, gTCD, gHCD, g選択, gSTRHCD, gENDHCD)
    End Function

    Public Function TNS印(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gNENDO As Date, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 状況印("TNS印", 3, gNENDO, gTCD, gHCD, g選択, gSTRHCD, gENDHCD)
    End Function

    '----------------------------------------------------------------------------------------
    '   東単状況Ｆ完了（県への報告。完了F は ＦＤF を引き継ぎます）
    '----------------------------------------------------------------------------------------
    Public Function TTS完2(ByVal gSTUKI As Date, ByVal gETUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean
        ' Every month in the range, both ends included, gets 完了F copied from its own ＦＤF.
        Return 状況更新("TTS完2", "UPDATE 東単状況F SET 完了F = ＦＤF WHERE TUKI BETWEEN ? AND ? AND TCD = ? AND HCD = ? AND DIV = 2",
                      New Object() {gSTUKI, gETUKI, gTCD, gHCD})
    End Function

    Public Function TNS完2(ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean
        Return 状況更新("TNS完2", "UPDATE 東単状況F SET 完了F = ＦＤF WHERE NENDO = ? AND TCD = ? AND HCD = ? AND DIV = 3",
                      New Object() {gNENDO, gTCD, gHCD})
    End Function

    '----------------------------------------------------------------------------------------
    '   東単有無表作成（無いときだけ、FLG・TOTAL は 0）
    '----------------------------------------------------------------------------------------
    Public Function TTAN作(ByVal g選択 As Integer, ByVal gDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer) As Boolean
        ' DIV 30 and above are 年報 rows keyed by NENDO; 10 to 25 are keyed by TUKI.
        Dim wKey As String = If(gDIV >= 30, "NENDO", "TUKI")
        Try
            db.Connect("kokuho")
            For Each wHCD As Integer In 対象HCD(g選択, gTCD, gHCD)
                ' A row is inserted only where the count is 0, so an existing row keeps its FLG
                ' and TOTAL values.
                If 件数("SELECT COUNT(*) FROM 東単有無表 WHERE " & wKey & " = ? AND TCD = ? AND HCD = ? AND DIV = ?", gDATE, gTCD, wHCD, gDIV) = 0 Then
                    有無表作(wKey, gDATE, gTCD, wHCD, gDIV)
                End If
            Next
        Catch ex As Exception
            ' The caller's message gains the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("TTAN作 " & ex.Message, ex)
        Finally
            db.Dispose()
        End Try
        Return True
    End Function

    '----------------------------------------------------------------------------------------
    '   東単有無表更新（様式の表に行があれば FLG を 1 に。pCount は有る様式の数、月報は給付別表・
    '   入所老人・経理別表（FLG01-10）の数です）
    '----------------------------------------------------------------------------------------
    Public Function TTAN更新1(ByVal g選択 As Integer, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer, ByRef pCount As Integer) As Boolean
        Return 有無更新("TTAN更新1", 基礎様式, 基礎様式.Length, g選択, gTUKI, gTCD, gHCD, gDIV, pCount)
    End Function

    Public Function TTAN更新2(ByVal g選択 As Integer, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer, ByRef pCount As Integer) As Boolean
        ' All 34 flags and TOTAL are written, but only the first 10 entries count toward pCount.
        Return 有無更新("TTAN更新2", 月報様式, 10, g選択, gTUKI, gTCD, gHCD, gDIV, pCount)
    End Function

    Public Function TTAN更新3(ByVal g選択 As Integer, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer, ByRef pCount As Integer) As Boolean
        Return 有無更新("TTAN更新3", 年報様式, 年報様式.Length, g選択, gNENDO, gTCD, gHCD, gDIV, pCount)
    End Function

#Region "Private Function"

    Private Function 状況作(ByVal pName As String, ByVal pDIV As Integer, ByVal pDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal g選択 As Integer) As Boolean
        Dim wKey As String = If(pDIV = 3, "NENDO", "TUKI")
        Try
            db.Connect("kokuho")
            For Each wHCD As Integer In 対象HCD(g選択, gTCD, gHCD)
                ' Existing status rows are left untouched, so calling this again never resets
                ' their progress flags.
                If 件数("SELECT COUNT(*) FROM 東単状況F WHERE " & wKey & " = ? AND TCD = ? AND HCD = ? AND DIV = ?", pDATE, gTCD, wHCD, pDIV) = 0 Then
                    db.ExecuteSql5("INSERT INTO 東単状況F (" & wKey & ", TCD, HCD, DIV, 前処理F, 画面F, 更新F, ﾁｪｯｸF, ﾁｪｯｸ未F, 印刷F, 集計F, ＦＤF, 完了F)" &
                                   " VALUES (?, ?, ?, ?, 0, 0, 0, 0, 0, 0, 0, 0, 0)", New Object() {pDATE, gTCD, wHCD, pDIV})
                End If
            Next
        Catch ex As Exception
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            db.Dispose()
        End Try
        Return True
    End Function

    Private Function 状況画(ByVal pName As String, ByVal pDIV As Integer, ByVal pDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gFLG As Integer) As Boolean
        ' Screen entry restarts the later steps; 更新F and ﾁｪｯｸF that are already 1 stay 1, and any
        ' other value becomes gFLG, so gFLG 0 turns a 0 into 0 and a 2 into 0.
        Dim wSql As String = "UPDATE 東単状況F SET 更新F = CASE WHEN 更新F = 1 THEN 1 ELSE ? END" &
                             ", ﾁｪｯｸF = CASE WHEN ﾁｪｯｸF = 1 THEN 1 ELSE ? END" &
                             ", 前処理F = 1, 画面F = 1, 印刷F = 0, 集計F = 0, ＦＤF = 0, 完了F = 0" &
                             ", ﾁｪｯｸ日付 = Null, ﾁｪｯｸ時間 = Null, 印刷日付 = Null, 印刷時間 = Null" &
                             " WHERE " & If(pDIV = 3, "NENDO", "TUKI") & " = ? AND TCD = ? AND HCD = ? AND DIV = ?"
        ' The values follow the order of the ? marks: gFLG twice for the two CASEs, then the four
        ' WHERE values.
        Return 状況更新(pName, wSql, New Object() {gFLG, gFLG, pDATE, gTCD, gHCD, pDIV})
    End Function

    Private Function 状況印(ByVal pName As String, ByVal pDIV As Integer, ByVal pDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer,
                         ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        ' The alias t1 lets the 保険者マスタ subquery below refer to the row being updated.
        Dim wSql As String = "UPDATE 東単状況F AS t1 SET 印刷日付 = ?, 印刷時間 = ?" &
                             " WHERE " & If(pDIV = 3, "NENDO", "TUKI") & " = ? AND TCD = ? AND DIV = ? AND HCD BETWEEN ? AND ?"
        Dim wPrm As New List(Of Object) From {Date.Today, DateTime.Now.ToLongTimeString(), pDATE, gTCD, pDIV, gSTRHCD, gENDHCD}
        If g選択 = 0 Then
            ' The BETWEEN range still applies, so with g選択 0 a gHCD outside gSTRHCD to gENDHCD
            ' updates no row.
            wSql &= " AND HCD = ?"
            wPrm.Add(gHCD)
        Else
            ' A row whose insurer has no 保険者マスタ entry gives a NULL subquery, which is not 1, so
            ' that row is skipped.
            wSql &= " AND (SELECT SEL FROM 保険者マスタ WHERE TCD = t1.TCD AND HCD = t1.HCD) = 1"
        End If
        Return 状況更新(pName, wSql, wPrm.ToArray())
    End Function

    Private Function 状況更新(ByVal pName As String, ByVal pSql As String, ByVal pValues() As Object) As Boolean
        Try
            db.Connect("kokuho")
            db.ExecuteSql5(pSql, pValues)
        Catch ex As Exception
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            db.Dispose()
        End Try
        Return True
    End Function

    Private Function 有無更新(ByVal pName As String, ByVal p様式() As String, ByVal p数える As Integer, ByVal g選択 As Integer, ByVal pDATE As Date,
                          ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer, ByRef pCount As Integer) As Boolean
        Dim wKey As String = If(gDIV >= 30, "NENDO", "TUKI")
        Try
            db.Connect("kokuho")
            For Each wHCD As Integer In 対象HCD(g選択, gTCD, gHCD)
                Dim wSql As String = "UPDATE 東単有無表 SET "
                Dim wPrm As New List(Of Object)
                Dim wTotal As Integer = 0
                ' pCount is reset for each insurer, so with several insurers the caller receives
                ' the count for the last one in HCD order.
                pCount = 0
                For i As Integer = 0 To p様式.Length - 1
                    ' The last digit of the DIV is the 区分; DIV 23 checks 区分 3, and DIV 20 checks
                    ' the whole group as 0.
                    Dim wFlg As Integer = If(様式有無(p様式(i), wKey, pDATE, gTCD, wHCD, gDIV Mod 10), 1, 0)
                    ' The flag column follows the list position: entry 0 is FLG01 and entry 33 is
                    ' FLG34.
                    wSql &= "FLG" & (i + 1).ToString("00") & " = ?, "
                    wPrm.Add(wFlg)
                    wTotal += wFlg
                    ' TOTAL counts every present 様式, while pCount counts only the first p数える; for
                    ' 月報, the CC and FC entries add to TOTAL but not to pCount.
                    If i < p数える Then pCount += wFlg
                Next
                wSql &= "TOTAL = ? WHERE " & wKey & " = ? AND TCD = ? AND HCD = ? AND DIV = ?"
                wPrm.AddRange(New Object() {wTotal, pDATE, gTCD, wHCD, gDIV})
                ' 行が無ければ（TTAN作 を通らない取込みのとき）作ってから更新します
                If db.ExecuteSql5(wSql, wPrm.ToArray()) = 0 Then
                    有無表作(wKey, pDATE, gTCD, wHCD, gDIV)
                    db.ExecuteSql5(wSql, wPrm.ToArray())
                End If
            Next
        Catch ex As Exception
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>様式（表,DIV,条件）の行が有るかを返します。p区分 は有無表の DIV の下一桁です。</summary>
    Private Function 様式有無(ByVal p様式 As String, ByVal pKey As String, ByVal pDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal p区分 As Integer) As Boolean
        ' Each entry needs two commas, since the third part w(2) is always read, even when it is
        ' empty.
        Dim w() As String = p様式.Split(","c)
        Dim wSql As String = "SELECT COUNT(*) FROM " & w(0) & " WHERE " & pKey & " = ? AND TCD = ? AND HCD = ?"
        Dim wPrm As New List(Of Object) From {pDATE, gTCD, gHCD}
        ' An empty DIV part means the 様式's table is not filtered by DIV.
        If w(1) <> "" Then
            wSql &= " AND DIV = ?"
            wPrm.Add(CInt(w(1)))
        End If
        If w(2).Contains("K") Then
            wSql &= " AND 区分 = ?"
            wPrm.Add(p区分)
        ElseIf p区分 <> 0 Then
            Return False
        End If
        ' Z and T split only in April and May; with pDATE 2023/04/01, Z looks for NENDO before
        ' 2023/01/01 and T for NENDO from then on, while in June Z is absent and T has no NENDO
        ' filter.
        Dim w4月5月 As Boolean = (pDATE.Month = 4 OrElse pDATE.Month = 5)
        If w(2).Contains("Z") Then
            If Not w4月5月 Then Return False
            wSql &= " AND NENDO < ?"
            wPrm.Add(New Date(pDATE.Year, 1, 1))
        ElseIf w(2).Contains("T") AndAlso w4月5月 Then
            wSql &= " AND NENDO >= ?"
            wPrm.Add(New Date(pDATE.Year, 1, 1))
        End If
        Return 件数(wSql, wPrm.ToArray()) > 0
    End Function

    Private Sub 有無表作(ByVal pKey As String, ByVal pDATE As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer)
        Dim wCol As String = ""
        Dim wVal As String = ""
        ' 月報様式.Length is 34, so FLG01 to FLG34 are inserted as 0 together with TOTAL 0.
        For i As Integer = 1 To 月報様式.Length
            wCol &= ", FLG" & i.ToString("00")
            wVal &= ", 0"
        Next
        db.ExecuteSql5("INSERT INTO 東単有無表 (" & pKey & ", TCD, HCD, DIV" & wCol & ", TOTAL) VALUES (?, ?, ?, ?" & wVal & ", 0)",
                       New Object() {pDATE, gTCD, gHCD, gDIV})
    End Sub

    ''' <summary>g選択 0 は gHCD だけ、1 は保険者マスタの SEL = 1 の保険者（0・888・999 を除く）です。</summary>
    Private Function 対象HCD(ByVal g選択 As Integer, ByVal gTCD As Integer, ByVal gHCD As Integer) As List(Of Integer)
        Dim wHCD As New List(Of Integer)
        If g選択 = 0 Then
            wHCD.Add(gHCD)
        Else
            ' Codes 0, 888 and 999 are excluded even when SEL is 1, and the ORDER BY fixes the
            ' processing order.
            For Each dr As DataRow In db.ExecuteSql("SELECT HCD FROM 保険者マスタ WHERE TCD = ? AND SEL = 1 AND HCD <> 0 AND HCD <> 888 AND HCD <> 999 ORDER BY HCD", New Object() {gTCD}).Rows
                wHCD.Add(CInt(dr("HCD")))
            Next
        End If
        Return wHCD
    End Function

    Private Function 件数(ByVal pSql As String, ByVal ParamArray pValues() As Object) As Integer
        ' The query must return at least one row; the first column of the first row, such as a
        ' COUNT(*), is converted with CInt.
        Return CInt(db.ExecuteSql(pSql, pValues).Rows(0)(0))
    End Function

#End Region

End Class
End Namespace
