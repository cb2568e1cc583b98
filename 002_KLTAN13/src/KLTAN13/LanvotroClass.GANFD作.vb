Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class LanvotroClass

    ''' <summary>
    ''' 月年有無表作成（月報：NanClass.NANFD作 の月版）：取り込んだ月（SRTWKDSP の SEL=1、YMKIND='1'）ごとに、
    ''' 月報の各表（GS削1 と同じ表・同じ条件）に当月の行があるかを FLG01～FLG18 に記録し、TOTAL に件数を入れます。
    ''' 月年有無表の DIV 1 の行を更新し、無ければ追加します（年度は Null）
    ''' </summary>
    ''' <param name="gSTUKI">読込開始年月（各行の年月は SRTWKDSP の TUKI から求めます）</param>
    Public Function GANFD作(ByVal gSTUKI As Date) As Boolean
        ' Two year offsets are read here. TUKI values of 2104 and above are shifted by 変数月用 and
        ' smaller ones by 変数月. The sum is formatted as "0000/00" and gets "/01" appended, so a sum
        ' of 202404 becomes 2024/04/01.
        Dim cc As New ClsCommon
        ' 和暦西暦の変換（GSF作 と同じ）
        Dim 変数月用 As Long = cc.Refer("WORK変数", "和暦西暦変数月用", "", "")
        Dim 変数月 As Long = cc.Refer("WORK変数", "和暦西暦変数月", "", "")

        ' FLG01～FLG18 の表と、年度(NENDO)も条件にするか：0 = しない、1 = 当年度、2 = 4・5月だけ前年度で見る（他の月は 1・件数外）
        Dim 表() As String = {"GETUA0", "GETUB0", "GETUC0", "GETUD0", "GETUE0", "GETUF0", "GETUB0", "GETUE0", "GETUC02",
                             "GETUC03", "GETUC04", "GETUF02", "GETUF03", "GETUF04", "GETUB02", "GETUB02", "GETUC05", "GETUF05"}
        ' Each entry pairs with the 表 entry at the same index. Both arrays have 18 entries and
        ' must stay aligned, since index i becomes FLG(i+1).
        Dim 年度条件() As Integer = {0, 1, 0, 0, 1, 0, 2, 2, 0, 0, 0, 0, 0, 0, 1, 2, 0, 0}

        ' The connection is opened here and is always closed and disposed in Finally, even when a
        ' query fails.
        Try
            db.Connect("kokuho")
            Dim dt As DataTable = db.ExecuteSql("SELECT * FROM SRTWKDSP WHERE SEL = 1 AND YMKIND = '1'", New Object() {})
            For Each dr As DataRow In dt.Rows
                Dim YM As DateTime
                If Long.Parse(dr("TUKI")) >= 2104 Then
                    YM = DateTime.Parse((変数月用 + Long.Parse(dr("TUKI"))).ToString("0000/00") + "/01")
                Else
                    YM = DateTime.Parse((変数月 + Long.Parse(dr("TUKI"))).ToString("0000/00") + "/01")
                End If
                Dim tcd As Integer = Integer.Parse(CStr(dr("TCD")))
                Dim hcd As Integer = Integer.Parse(CStr(dr("HCD")))
                ' 年度の鍵：1 月～3 月は前年の 1/1、それ以外はその年の 1/1（GS削1 と同じ）
                Dim nendo As New Date(If(YM.Month <= 3, YM.Year - 1, YM.Year), 1, 1)
                ' Condition-2 tables are only queried when this is true, that is, for April and
                ' May.
                Dim 出納 As Boolean = YM.Month = 4 Or YM.Month = 5

                ' The array has 20 slots (0–19). Slots 18 and 19 are never set, so FLG19 and FLG20
                ' are written as 0.
                Dim flg(19) As Integer
                Dim total As Integer = 0
                For i As Integer = 0 To 17
                    ' Outside April and May a condition-2 table is marked 1 without any query, and
                    ' it does not add to TOTAL.
                    If 年度条件(i) = 2 And Not 出納 Then
                        flg(i) = 1
                        Continue For
                    End If
                    Dim sql As String = "SELECT HCD FROM " & 表(i) & " WHERE TUKI = ? AND TCD = ? AND HCD = ?"
                    Dim p As New List(Of Object) From {YM, tcd, hcd}
                    If 年度条件(i) > 0 Then
                        sql &= " AND NENDO = ?"
                        ' Condition 2 compares against the previous year's key. For example, YM
                        ' 2024/05/01 gives nendo 2024/01/01, so the query uses 2023/01/01.
                        p.Add(If(年度条件(i) = 2, nendo.AddYears(-1), nendo))
                    End If
                    If db.ExecuteSql(sql, p.ToArray()).Rows.Count > 0 Then
                        flg(i) = 1
                        total += 1
                    End If
                Next

                ' 順位：HCD 0 は 3、888 は 2、900～999 は 1、その他は 0（NANFD作 と同じ）
                Dim 順位 As Integer = If(hcd = 0, 3, If(hcd = 888, 2, If(hcd >= 900 And hcd <= 999, 1, 0)))

                Dim cols As New List(Of String) From {"NENDO", "TUKI", "TCD", "順位", "HCD", "DIV"}
                ' Values must follow cols in order, and each ? placeholder is filled in that
                ' order.
                Dim vals As New List(Of Object) From {Nothing, YM, tcd, 順位, hcd, 1}
                For i As Integer = 0 To 19
                    cols.Add("FLG" & (i + 1).ToString("00")) : vals.Add(flg(i))
                Next
                cols.Add("TOTAL") : vals.Add(total)
                cols.Add("削除後TOTAL") : vals.Add(0)

                ' The update parameters are the SET values first, then the three WHERE keys,
                ' matching the order of the ? marks.
                Dim upd As New List(Of Object)(vals)
                upd.AddRange(New Object() {YM, tcd, hcd})
                ' Only a result of 0 rows updated leads to an insert, so each month, TCD and HCD
                ' keep one DIV 1 row.
                If db.ExecuteSql5("UPDATE 月年有無表 SET " & String.Join(",", cols.Select(Function(c) c & " = ?")) &
                                  " WHERE TUKI = ? AND TCD = ? AND HCD = ? AND DIV = 1", upd.ToArray()) = 0 Then
                    '見つからない場合はINSERT
                    db.ExecuteSql5("INSERT INTO 月年有無表 (" & String.Join(",", cols) & ") VALUES (" &
                                   String.Join(",", Enumerable.Repeat("?", cols.Count)) & ")", vals.ToArray())
                End If
            Next
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("GANFD作 " + ex.Message, ex)
        Finally
            Call db.Disconnect()
            Call db.Dispose()
        End Try
        ' True is returned whenever no exception occurred, even when no SRTWKDSP row was selected.
        Return True
    End Function

End Class
End Namespace
