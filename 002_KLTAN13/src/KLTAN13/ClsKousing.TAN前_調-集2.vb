Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' 集計前の総計(区分0)行の準備：ClsMae.TAN前_調（メニューと同じ呼び方）。C_01集2・F_01集2・F_02集2 が呼びます
    ''' </summary>
    Private Function TAN前_調(ByVal pTable As String, ByVal pNendo As Date, ByVal pTuki As Date,
                             ByVal pTcd As Integer, ByVal pHcd As Integer, ByVal pDiv As Integer,
                             ByVal pKbn1 As Integer, ByVal p複保F As Integer, ByVal pStrHcd As Integer, ByVal pEndHcd As Integer) As Boolean
        Dim mae As New ClsMae
        ' ClsMae gets its own object and connection through Open. The Finally makes Close run even
        ' when TAN前_調 throws.
        mae.Open()
        Try
            Call mae.TAN前_調(pTable, pNendo, pTuki, pTcd, pHcd, pDiv, pKbn1, p複保F, pStrHcd, pEndHcd)
        Finally
            mae.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' ＦＣ２表　集計２：FC_02 の区分1～4の額を FC_02W の集計行へ積み上げます（F_01集2 と同じ）
    ''' </summary>
    Public Function F_02集2(gdiv As Integer) As Boolean
        Try
            ' FC_02 sums 区分 1 to 4 and passes 299 as pEndHcd to TAN前_調.
            Return 集2("FC_02", "FC2_", 4, gdiv, 299)
        Catch ex As Exception
            Throw New Exception("F_02集2 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 集計２：ワークの行とキー(NENDO,TUKI,TCD,HCD,DIV)の同じ区分1～pKbn の行を足し上げます。
    ''' x1・x2 はそのまま、x3～x9 は足すごとに四捨五入（C_01集2・F_01集2 と同じ）
    ''' </summary>
    Private Function 集2(ByVal pTable As String, ByVal pPre As String, ByVal pKbn As Integer, ByVal gdiv As Integer, ByVal pEndHcd As Integer) As Boolean
        Dim items As List(Of String) = 集計項目(pPre)
        ' This selects the work row's key plus the 90 numeric columns of each detail row. The join
        ' keeps only rows that share the work row's NENDO, TUKI, TCD, HCD and DIV.
        Dim sql As String = "select w.NENDO as w_NENDO, w.TUKI as w_TUKI, w.TCD as w_TCD, w.HCD as w_HCD"
        For Each c As String In items
            sql &= ",tb2." & c
        Next
        sql &= " from " & pTable & "W as w inner join " & pTable & " as tb2 on w.NENDO = tb2.NENDO and w.TUKI = tb2.TUKI" &
               " and w.TCD = tb2.TCD and w.HCD = tb2.HCD and w.DIV = tb2.DIV" &
               " where tb2.区分 between 1 and ? and tb2.DIV = ?"
        Dim dt As DataTable = db.ExecuteSql(sql, New Object() {pKbn, gdiv})
        ' With no detail rows, the work row keeps its zeros from 集1 and TAN前_調 is skipped.
        If dt.Rows.Count = 0 Then Return True

        Dim r0 As DataRow = dt.Rows(0)
        ' The key comes from the first row because every row shares the single work row's key. The
        ' values 0, 0 and 1 go to pKbn1, p複保F and pStrHcd.
        Call TAN前_調(pTable, r0("w_NENDO"), r0("w_TUKI"), r0("w_TCD"), r0("w_HCD"), gdiv, 0, 0, 1, pEndHcd)

        Dim kei(items.Count - 1) As Decimal
        For Each r As DataRow In dt.Rows
            For i As Integer = 0 To items.Count - 1
                ' The last digit of the column name picks the rule, so CC_023 gives x = 3.
                Dim x As Integer = CInt(items(i).Substring(items(i).Length - 1))
                ' Running sums for positions 3–9 pass through cm.Round after every addition, so
                ' the result can differ from rounding once at the end.
                kei(i) = If(x <= 2, kei(i) + CDec(r(items(i))), cm.Round(kei(i) + CDec(r(items(i))), 0, 1))
            Next
        Next

        Dim sets As New List(Of String), vals As New List(Of Object)
        For i As Integer = 0 To items.Count - 1
            sets.Add(items(i) & " = ?") : vals.Add(kei(i))
        Next
        ' The key values follow the 90 SET values to fill the five ? in the WHERE clause.
        vals.AddRange(New Object() {r0("w_NENDO"), r0("w_TUKI"), r0("w_TCD"), r0("w_HCD"), gdiv})
        db.ExecuteSql5("UPDATE " & pTable & "W SET " & String.Join(",", sets) &
                       " where NENDO = ? and TUKI = ? and TCD = ? and HCD = ? and DIV = ?", vals.ToArray())
        Return True
    End Function

End Class
End Namespace
