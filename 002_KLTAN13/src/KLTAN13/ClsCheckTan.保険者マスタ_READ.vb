Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' 保険者マスタ読込：都道府県(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)の保険者を HCD 順に 保険者マスタ(項目, 行) へ入れます。
    ''' 項目は WORK_SET の FDWFLD(1, 1) の順（ERRCHK と同じく 2 次元目が行）。Null や表に無い項目は ""。
    ''' </summary>
    Public Function 保険者マスタ_READ() As Boolean
        Try
            Dim items() As String = CStr(FDWFLD(1, 1)).Split(","c)
            Dim dt As DataTable = dbj.ExecuteSql("SELECT * FROM 保険者マスタ WHERE TCD = ? ORDER BY HCD", New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ})
            ' Without Preserve, earlier contents are dropped; with no matching insurer the row
            ' bound is -1, leaving an empty second dimension.
            ReDim 保険者マスタ(items.Length - 1, dt.Rows.Count - 1)
            For j As Integer = 0 To dt.Rows.Count - 1
                For i As Integer = 0 To items.Length - 1
                    ' Checking Columns first means a listed name that the table lacks gives ""
                    ' instead of an exception.
                    Dim v As Object = If(dt.Columns.Contains(items(i)), dt.Rows(j)(items(i)), DBNull.Value)
                    保険者マスタ(i, j) = If(IsDBNull(v), "", v.ToString)
                Next
            Next
            Return True
        Catch ex As Exception
            ' Failures are rethrown with the method name as a prefix, so the function never
            ' returns False.
            Throw New Exception("保険者マスタ_READ " & ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
