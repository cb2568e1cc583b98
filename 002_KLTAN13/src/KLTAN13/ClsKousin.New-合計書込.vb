Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousin

    ''' <summary>
    ''' Recalculates the detail rows of V01_01, V02_01, V04_01 and N01_01 for the prefecture,
    ''' insurer and month held in the class fields, and writes each row back by its PKSEQ. For every
    ''' table but V02_01, it then writes column totals into a summary row. The V functions share
    ''' V明細更新 for the row arithmetic, and all totals go through 合計書込, which builds one UPDATE. The
    ''' SQL fragments and their values are built in step in two lists, so the nth value binds to the
    ''' nth ? placeholder. A caller either lets the class own its interface (New, Open, update,
    ''' Close) or passes one in.
    ''' </summary>
    Public gﾈﾝﾄﾞ As Date
    Public gdiv As Integer

    ''' <summary>
    ''' メニューから：New ClsKousin → Open → 更新メソッド → Close（自分の接続）
    ''' </summary>
    Public Sub New()
        ' The class makes its own interface object, so Open has to run before any update and Close
        ' after.
        db = New OdbcDbIf
    End Sub

    ''' <summary>
    ''' 入力画面から：画面のトランザクション中の接続をそのまま使います（コミットは画面側）
    ''' </summary>
    Public Sub New(ByVal pDb As OdbcDbIf)
        ' The caller's object is stored in the same field, so every update runs on that object.
        db = pDb
    End Sub

    ''' <summary>
    ''' データベースOPEN
    ''' </summary>
    Public Function Open() As Boolean
        Open = False
        Try
            db.Connect("kokuho")
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' データベースCLOSE
    ''' </summary>
    Public Function Close() As Boolean
        Close = False
        Try
            db.Disconnect()
            ' Disconnect runs first. If it throws, Dispose is skipped and the error is rethrown
            ' with a "Close" prefix.
            db.Dispose()
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' V1更新02：V01_01 の各行を V3更新02 と同じに計算し、結・精(DIV 1・2)の 221～229 の合計を
    ''' V01_05（DIV 5、大合計）の VN1_501～509 へ書きます
    ''' </summary>
    Public Function V1更新02(ByVal gikbn1 As Integer) As Boolean
        Try
            Dim kei(9) As Decimal
            For Each w As Decimal() In V明細更新("V01_01", "VN1_", gikbn1)
                ' Only rows with DIV 1 or 2 count toward the total. Rows with other DIV values are
                ' still recalculated and written by V明細更新.
                If w(0) = 1 Or w(0) = 2 Then
                    For x As Integer = 1 To 9
                        kei(x) += w(x)
                    Next
                End If
            Next
            合計書込("V01_05", "VN1_50", kei, 9, " and DIV = 5", gikbn1)
            Return True
        Catch ex As Exception
            Throw New Exception("V1更新02 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' V2更新02：V02_01 の各行を V3更新02 と同じに計算します
    ''' </summary>
    Public Function V2更新02(ByVal gikbn1 As Integer) As Boolean
        Try
            ' The returned totals are dropped, so V02_01 gets no summary write.
            V明細更新("V02_01", "VN2_", gikbn1)
            Return True
        Catch ex As Exception
            Throw New Exception("V2更新02 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' V4更新02：V04_01 の各行を V3更新02 と同じに計算し（N4更新3 と同じ組立て）、V04_02 の
    ''' VN4_631～639 = V4更新02_V631～V639 + V04_01 の 221～229 の合計、VN4_641～649 = それ + V4更新02_V641～V649
    ''' </summary>
    Public Function V4更新02(ByVal gikbn1 As Integer) As Boolean
        Try
            Dim kei(9) As Decimal
            ' Unlike V1更新02, rows of every DIV are summed.
            For Each w As Decimal() In V明細更新("V04_01", "VN4_", gikbn1)
                For x As Integer = 1 To 9
                    kei(x) += w(x)
                Next
            Next
            Dim v63() As Decimal = {0, V4更新02_V631(), V4更新02_V632(), V4更新02_V633(), V4更新02_V634(), V4更新02_V635(),
                                    V4更新02_V636(), V4更新02_V637(), V4更新02_V638(), V4更新02_V639()}
            Dim v64() As Decimal = {0, V4更新02_V641(), V4更新02_V642(), V4更新02_V643(), V4更新02_V644(), V4更新02_V645(),
                                    V4更新02_V646(), V4更新02_V647(), V4更新02_V648(), V4更新02_V649()}
            Dim kei2(19) As Decimal
            ' Example: kei(1)=500 and V631=100 give kei2(1)=600 for VN4_631. Adding V641=20 gives
            ' kei2(11)=620 for VN4_641.
            For x As Integer = 1 To 9
                kei2(x) = v63(x) + kei(x)
                kei2(10 + x) = kei2(x) + v64(x)
            Next
            合計書込("V04_02", "VN4_63", kei2, 9, "", gikbn1, "VN4_64")
            Return True
        Catch ex As Exception
            Throw New Exception("V4更新02 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' N1更新3：N01_01 の各行を N2更新2 と同じに計算し、結・精(DIV 1・2)の 191～195 の合計を
    ''' N01_05（DIV 5、大合計）の NN1_501～505 へ書きます
    ''' </summary>
    Public Function N1更新3(gikbn1 As Integer) As Boolean
        Try
            Dim dt As DataTable = db.ExecuteSql("select * from N01_01 where TCD = ? and HCD = ? and TUKI = ? and 区分 = ?",
                                                New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1})
            Dim kei(5) As Decimal
            For Each r As DataRow In dt.Rows
                Dim sets As New List(Of String), vals As New List(Of Object)
                Dim t(5) As Decimal
                ' g runs from 10 to 18, so the names are NN1_101 to NN1_185. Column 3 is never
                ' read, only recalculated.
                For g As Integer = 10 To 18
                    Dim n(5) As Decimal
                    For x As Integer = 1 To 5
                        If x <> 3 Then n(x) = CDec(r("NN1_" & g & x))
                    Next
                    n(3) = n(2) - n(4) - n(5)                   '差引 = 2 - 4 - 5
                    sets.Add("NN1_" & g & "3 = ?") : vals.Add(n(3))
                    For x As Integer = 1 To 5
                        t(x) += n(x)
                    Next
                Next
                ' t holds each column summed over the nine lines and goes to NN1_191 to NN1_195.
                ' kei collects these totals only for DIV 1 or 2.
                For x As Integer = 1 To 5
                    sets.Add("NN1_19" & x & " = ?") : vals.Add(t(x))
                    If CInt(r("DIV")) = 1 Or CInt(r("DIV")) = 2 Then kei(x) += t(x)
                Next
                ' PKSEQ goes last because the where placeholder is the last ? in the text.
                vals.Add(r("PKSEQ"))
                db.ExecuteSql5("UPDATE N01_01 SET " & String.Join(",", sets) & " where PKSEQ = ?;", vals.ToArray())
            Next
            合計書込("N01_05", "NN1_50", kei, 5, " and DIV = 5", gikbn1)
            Return True
        Catch ex As Exception
            Throw New Exception("N1更新3 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' V3更新02 と同じ計算を pTable の当月・区分の各行に行います：12x 行は 10x・11x から、13x～21x 行の
    ''' 3 列目は 2 列目 - 5～8 列目、x9 列は 0、221～228 は各列の 12x～21x 行の合計。
    ''' 各行の { DIV, 221, …, 229 } を返します
    ''' </summary>
    Private Function V明細更新(ByVal pTable As String, ByVal pPre As String, ByVal gikbn1 As Integer) As List(Of Decimal())
        Dim ret As New List(Of Decimal())
        Dim dt As DataTable = db.ExecuteSql("select * from " & pTable & " where TCD = ? and HCD = ? and TUKI = ? and 区分 = ?",
                                            New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1})
        For Each r As DataRow In dt.Rows
            ' v is indexed by column number. Columns ending in 9 are never assigned, so they are
            ' written as 0.
            Dim v(229) As Decimal
            For Each n As Integer In New Integer() {101, 102, 104, 105, 106, 107, 108, 111, 115, 116, 118}
                v(n) = CDec(r(pPre & n))
            Next
            v(121) = v(101) - v(111)
            v(122) = v(102)
            v(124) = v(104)
            v(125) = v(105) - v(115)
            v(126) = v(106) - v(116)
            v(127) = v(107)
            v(128) = v(108) - v(118) - v(107)
            For g As Integer = 130 To 210 Step 10
                For x As Integer = 1 To 8
                    If x <> 3 Then v(g + x) = CDec(r(pPre & (g + x)))
                Next
            Next
            For g As Integer = 120 To 210 Step 10
                v(g + 3) = v(g + 2) - v(g + 5) - v(g + 6) - v(g + 7) - v(g + 8)
                For x As Integer = 1 To 8
                    v(220 + x) += v(g + x)
                Next
            Next

            Dim sets As New List(Of String), vals As New List(Of Object)
            For Each n As Integer In New Integer() {109, 119, 121, 122, 124, 125, 126, 127, 128}
                sets.Add(pPre & n & " = ?") : vals.Add(v(n))
            Next
            For g As Integer = 120 To 220 Step 10
                For Each x As Integer In If(g = 220, New Integer() {1, 2, 3, 4, 5, 6, 7, 8, 9}, New Integer() {3, 9})
                    sets.Add(pPre & (g + x) & " = ?") : vals.Add(v(g + x))
                Next
            Next
            vals.Add(r("PKSEQ"))
            db.ExecuteSql5("UPDATE " & pTable & " SET " & String.Join(",", sets) & " where PKSEQ = ?;", vals.ToArray())

            ' w(0) carries DIV so that callers can filter on it. w(9) is always 0.
            Dim w(9) As Decimal
            w(0) = CDec(r("DIV"))
            For x As Integer = 1 To 9
                w(x) = v(220 + x)
            Next
            ret.Add(w)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 合計の行（当月・区分、pCond の DIV）へ pPre & 1～pCnt = pKei(1～pCnt) を書きます
    ''' （pPre2 があれば pPre2 & 1～pCnt = pKei(11～10 + pCnt) も）
    ''' </summary>
    Private Sub 合計書込(ByVal pTable As String, ByVal pPre As String, ByVal pKei() As Decimal, ByVal pCnt As Integer,
                     ByVal pCond As String, ByVal gikbn1 As Integer, Optional ByVal pPre2 As String = "")
        Dim sets As New List(Of String), vals As New List(Of Object)
        ' Example: pPre "VN1_50" with x=1 names VN1_501.
        For x As Integer = 1 To pCnt
            sets.Add(pPre & x & " = ?") : vals.Add(pKei(x))
            ' With pPre2, pairs are interleaved and values come from pKei(11) onward, so pKei
            ' needs at least 11 + pCnt entries.
            If pPre2 <> "" Then sets.Add(pPre2 & x & " = ?") : vals.Add(pKei(10 + x))
        Next
        ' The key values go last, in the order of the where placeholders. pCond is joined as text
        ' with no value of its own, so it must not contain a ?.
        vals.AddRange(New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1})
        db.ExecuteSql5("UPDATE " & pTable & " SET " & String.Join(",", sets) &
                       " where TCD = ? and HCD = ? and TUKI = ? and 区分 = ?" & pCond & ";", vals.ToArray())
    End Sub

End Class
End Namespace
