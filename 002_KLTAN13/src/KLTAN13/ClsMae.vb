Namespace KLTAN13
''' <summary>
''' 入力前処理です。入力画面を開く前に、その様式の当月（年報は当年度）の行が対象の保険者に有るかを
''' 見て、無ければ画面が読んで更新する行を作ります（キー・CHKKEY・UPDCHK。金額は表の既定値）。
''' Open してから TAN前_… を呼び、Close します。
''' </summary>
Public Class ClsMae

    ''' <summary>
    ''' One connection object per instance, used by Open, Close and every TAN前 call through 前作成.
    ''' </summary>
    Private db As New OdbcDbIf

    ''' <summary>データベースOPEN</summary>
    Public Function Open() As Boolean
        ' Open returns True or throws. A connect failure is rethrown with "Open " prefixed, so it
        ' never returns False.
        Open = False
        Try
            db.Connect("kokuho")
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>閉じる</summary>
    Public Function Close() As Boolean
        Close = False
        Try
            ' Disconnect runs before Dispose. Nothing here creates the field again afterwards.
            db.Disconnect()
            db.Dispose()
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>下表（基礎 V01_01 … N04_05）：TUKI・TCD・HCD・DIV・区分 の行</summary>
    Public Function TAN前_下(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                           ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        ' Each TAN前 wrapper passes the key columns for its table shape to 前作成. The wrappers differ
        ' only in which of TUKI and 区分 they pass as Nothing.
        Return 前作成("TAN前_下", gTBL, "TUKI,TCD,HCD,DIV,区分", gNENDO, gTUKI, gTCD, gHCD, gDIV, gKBN, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>調整表（CC_01・FC_01・FC_02）：TUKI・TCD・HCD・DIV・区分 の行</summary>
    Public Function TAN前_調(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                           ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 前作成("TAN前_調", gTBL, "TUKI,TCD,HCD,DIV,区分", gNENDO, gTUKI, gTCD, gHCD, gDIV, gKBN, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>月報の別表（別表V・N・U）：NENDO・TUKI・TCD・HCD・DIV・区分 の行</summary>
    Public Function TAN前_別月(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                            ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 前作成("TAN前_別月", gTBL, "NENDO,TUKI,TCD,HCD,DIV,区分", gNENDO, gTUKI, gTCD, gHCD, gDIV, gKBN, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>区分の無い月報の表（入所老人・KB_01-03）：NENDO・TUKI・TCD・HCD・DIV の行</summary>
    Public Function TAN前_別月2(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                             ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        ' gKBN is accepted but not used: 区分 goes in as Nothing, so it is neither checked nor
        ' inserted.
        Return 前作成("TAN前_別月2", gTBL, "NENDO,TUKI,TCD,HCD,DIV", gNENDO, gTUKI, gTCD, gHCD, gDIV, Nothing, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>年報の別表（別表V年・N年・U年・M年）：NENDO・TCD・HCD・区分 の行</summary>
    Public Function TAN前_別年(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                            ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        ' TUKI is Nothing here, so the inserted row has no TUKI column and its CHKKEY month part
        ' is 000000.
        Return 前作成("TAN前_別年", gTBL, "NENDO,TCD,HCD,区分", gNENDO, Nothing, gTCD, gHCD, gDIV, gKBN, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>区分の無い年報の表（入所老人年）：NENDO・TCD・HCD の行</summary>
    Public Function TAN前_別年2(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer,
                             ByVal gKBN As Integer, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Return 前作成("TAN前_別年2", gTBL, "NENDO,TCD,HCD", gNENDO, Nothing, gTCD, gHCD, gDIV, Nothing, g選択, gSTRHCD, gENDHCD)
    End Function

    ''' <summary>
    ''' 対象の保険者（g選択 0：gHCD、1：保険者マスタの SEL = 1。どちらも HCD は gSTRHCD から gENDHCD）
    ''' ごとに、pKeys の列が同じ行が無ければ作ります。pTUKI・pKBN が Nothing の表はその列を持ちません。
    ''' </summary>
    Private Function 前作成(ByVal pName As String, ByVal gTBL As String, ByVal pKeys As String, ByVal gNENDO As Date, ByVal pTUKI As Object,
                         ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer, ByVal pKBN As Object,
                         ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Try
            Dim wHCD As New List(Of Integer)
            If g選択 = 0 Then
                ' With g選択 0, a gHCD outside gSTRHCD–gENDHCD leaves the list empty. Nothing is
                ' inserted, and the method still returns True.
                If gHCD >= gSTRHCD AndAlso gHCD <= gENDHCD Then wHCD.Add(gHCD)
            Else
                For Each dr As DataRow In db.ExecuteSql("SELECT HCD FROM 保険者マスタ WHERE TCD = ? AND SEL = 1 AND HCD BETWEEN ? AND ? ORDER BY HCD",
                                                        New Object() {gTCD, gSTRHCD, gENDHCD}).Rows
                    wHCD.Add(CInt(dr("HCD")))
                Next
            End If

            For Each h As Integer In wHCD
                ' wCol and wVal are parallel lists: position i of one is the value for position i
                ' of the other. Every later Add keeps them aligned.
                Dim wCol As New List(Of String) From {"NENDO", "TCD", "HCD", "DIV"}
                Dim wVal As New List(Of Object) From {gNENDO, gTCD, h, gDIV}
                ' In a single-line If, both statements after Then run only when the test is true,
                ' so the column and its value are added together.
                If pTUKI IsNot Nothing Then wCol.Add("TUKI") : wVal.Add(CDate(pTUKI))
                If pKBN IsNot Nothing Then wCol.Add("区分") : wVal.Add(CInt(pKBN))
                ' 経理別表の KB_01-03 は 帳票区分（1：一般、2：退職）で結んで読むので、DIV と同じ値を持ちます
                If gTBL.StartsWith("KB_") Then wCol.Add("帳票区分") : wVal.Add(gDIV)

                Dim wKey() As String = pKeys.Split(","c)
                ' The keys "NENDO,TCD,HCD" give "WHERE NENDO = ? AND TCD = ? AND HCD = ?". DIV is
                ' always inserted but is only tested when it is in pKeys.
                Dim wSql As String = "SELECT COUNT(*) FROM " & gTBL & " WHERE " & String.Join(" AND ", wKey.Select(Function(k) k & " = ?"))
                ' Each key name is looked up in wCol to pick its value. A key that was never added
                ' to wCol gives index -1 and throws. A count of 0 means the row is missing.
                If CInt(db.ExecuteSql(wSql, wKey.Select(Function(k) wVal(wCol.IndexOf(k))).ToArray()).Rows(0)(0)) = 0 Then
                    ' CHKKEY は 年度(yyyy)・年月(yyyyMM、年報は 000000)・都道府県(00)・保険者(000)・"00"
                    Dim wNow As DateTime = DateTime.Now
                    ' These columns are added after the count query, so they never act as keys.
                    ' Their order must match the four wVal.Add calls below.
                    wCol.AddRange(New String() {"CHKKEY", "SEL", "CDATE", "UPDCHK"})
                    ' NENDO 2021-04-01, TUKI 2021-06-01, TCD 13 and h 5 give "20212021061300500".
                    wVal.Add(gNENDO.ToString("yyyy") & If(pTUKI Is Nothing, "000000", CDate(pTUKI).ToString("yyyyMM")) & gTCD.ToString("00") & h.ToString("000") & "00")
                    wVal.Add(0)
                    wVal.Add(wNow)
                    ' The timestamp is 19 characters, followed by the millisecond digits.
                    ' Substring(0, 20) keeps only the first digit, so 457 ms gives "…:ss4" and 7
                    ' ms gives "…:ss7".
                    wVal.Add((wNow.ToString("yyyy/MM/dd HH:mm:ss") & wNow.Millisecond).Substring(0, 20))
                    db.ExecuteSql5("INSERT INTO " & gTBL & " (" & String.Join(", ", wCol) & ") VALUES (" & String.Join(", ", wCol.Select(Function(c) "?")) & ")", wVal.ToArray())
                End If
            Next
        Catch ex As Exception
            ' The caller's wrapper name is prefixed to the message. Because failures throw, True
            ' is the only value this method returns.
            Throw New Exception(pName & " " & ex.Message, ex)
        End Try
        Return True
    End Function

End Class
End Namespace
