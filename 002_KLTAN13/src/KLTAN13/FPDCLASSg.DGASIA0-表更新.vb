Namespace KLTAN13
Partial Public Class FPDCLASSg

    'A表(GETUAS)をGETUA0へ
    Public Function DGASIA0() As Boolean
        ' With a start month of 4, a row is kept when its month is April or later in the NENDO
        ' year, or January to May of the following year; e.g. NENDO 2018 with TUKI 2019/05 is
        ' written, with TUKI 2019/07 it is skipped.
        DGASIA0 = GETU_SI("DGASIA0", "GETUA0", "GETUAS", GETUAS, 4)
    End Function

    'B表添え2(GETUBS2)をGETUB02へ
    Public Function DGBSIB2() As Boolean
        DGBSIB2 = GETU_SI("DGBSIB2", "GETUB02", "GETUBS2", GETUBS2, 4)
    End Function

    'C表(GETUCS～GETUCS4)をGETUC0～GETUC04へ
    Public Function DGCSIC0() As Boolean
        ' The C tables pass 6, so only June to December of the NENDO year and January to May of
        ' the next year pass the filter.
        DGCSIC0 = GETU_SI("DGCSIC0", "GETUC0", "GETUCS", GETUCS, 6)
    End Function
    Public Function DGCSIC2() As Boolean
        DGCSIC2 = GETU_SI("DGCSIC2", "GETUC02", "GETUCS2", GETUCS2, 6)
    End Function
    Public Function DGCSIC3() As Boolean
        DGCSIC3 = GETU_SI("DGCSIC3", "GETUC03", "GETUCS3", GETUCS3, 6)
    End Function
    Public Function DGCSIC4() As Boolean
        DGCSIC4 = GETU_SI("DGCSIC4", "GETUC04", "GETUCS4", GETUCS4, 6)
    End Function

    'F表(GETUFS～GETUFS5)をGETUF0～GETUF05へ
    Public Function DGFSIF0() As Boolean
        DGFSIF0 = GETU_SI("DGFSIF0", "GETUF0", "GETUFS", GETUFS, 4)
    End Function
    Public Function DGFSIF2() As Boolean
        DGFSIF2 = GETU_SI("DGFSIF2", "GETUF02", "GETUFS2", GETUFS2, 4)
    End Function
    Public Function DGFSIF3() As Boolean
        DGFSIF3 = GETU_SI("DGFSIF3", "GETUF03", "GETUFS3", GETUFS3, 4)
    End Function
    Public Function DGFSIF4() As Boolean
        DGFSIF4 = GETU_SI("DGFSIF4", "GETUF04", "GETUFS4", GETUFS4, 4)
    End Function
    Public Function DGFSIF5() As Boolean
        DGFSIF5 = GETU_SI("DGFSIF5", "GETUF05", "GETUFS5", GETUFS5, 4)
    End Function

    ''' <summary>
    ''' 作業配列 pData の各行(先頭から、年度が空の行まで)を表 pTable へ書く。列名は WORK_SET の見出し pLayout の
    ''' 同じ位置の名前（空の位置は書かない）。年度と年月の組合せが合う行だけ（年月が p月 月以降なら同じ年、
    ''' 6月より前なら前年の年度）、CHKKEY の行を更新し、無ければ追加する。
    ''' </summary>
    Private Function GETU_SI(ByVal pName As String, ByVal pTable As String, ByVal pLayout As String, ByVal pData(,) As String, ByVal p月 As Integer) As Boolean
        Try
            Dim 列名() As String = Nothing
            ' If several FDWFLD entries match pLayout, the last one's comma-separated names are
            ' used.
            For IX As Integer = 0 To FDWFLD.GetLength(0) - 1
                If FDWFLD(IX, 0) = pLayout Then 列名 = FDWFLD(IX, 1).Split(","c)
            Next
            ' No work array counts as success and writes nothing.
            If pData Is Nothing Then Return True

            For I As Integer = 0 To pData.GetLength(0) - 1
                ' The first row with an empty NENDO cell ends the scan, so filled rows after it
                ' are not written.
                If pData(I, 0) = "" Then
                    Exit For
                End If
                ' An unparsable date raises an error, which is rethrown below with pName in front.
                Dim w年度 As Date = DateTime.Parse(pData(I, 0))
                Dim w年月 As Date = DateTime.Parse(pData(I, 1))
                If Not ((w年月.Month >= p月 And w年度.Year = w年月.Year) Or (w年月.Month < 6 And w年度.Year = w年月.Year - 1)) Then
                    Continue For
                End If

                Dim 列 As New List(Of String)
                Dim 値 As New List(Of Object)
                For C As Integer = 0 To 列名.Length - 1
                    ' Empty header positions are skipped rather than removed, so name C still
                    ' pairs with data column C.
                    If 列名(C) = "" Then Continue For
                    列.Add(列名(C))
                    Select Case 列名(C)
                        ' For these date columns, a blank, all-space or "0" cell is sent as
                        ' Nothing instead of text.
                        Case "NENDO", "TUKI", "CDATE", "FDATE"
                            値.Add(If(pData(I, C) = "" OrElse pData(I, C).Trim = "" OrElse pData(I, C).Trim = "0", Nothing, pData(I, C)))
                        Case Else
                            値.Add(pData(I, C))
                    End Select
                Next
                表更新(pTable, 列, 値, New String() {"CHKKEY"}, New Object() {pData(I, 5)})
            Next
        Catch ex As Exception
            Throw New Exception(pName & " " & ex.Message, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 表 pTable の条件(p条件列 = p条件値)の行の列 p列 を p値 に更新し、無ければ p列 で1行追加する
    ''' </summary>
    Private Sub 表更新(ByVal pTable As String, ByVal p列 As List(Of String), ByVal p値 As List(Of Object),
                      ByVal p条件列() As String, ByVal p条件値() As Object)
        Dim SQL As String = ""
        SQL &= "UPDATE " & pTable
        ' For columns A and B this builds "SET A = ?,B = ? WHERE CHKKEY = ?"; parameters are
        ' positional, so the values must come before the condition values.
        SQL &= "   SET " & String.Join(" = ?,", p列) & " = ?"
        SQL &= " WHERE " & String.Join(" = ? AND ", p条件列) & " = ?"
        ' A result of zero or less is taken to mean no row has that key, and the row is inserted
        ' instead.
        If CInt(db.ExecuteSql5(SQL, p値.Concat(p条件値).ToArray())) <= 0 Then
            SQL = ""
            SQL &= "INSERT INTO " & pTable
            SQL &= "  (" & String.Join(",", p列) & ")"
            ' One placeholder per column, bound to the values alone without the key.
            SQL &= " VALUES (" & String.Join(",", Enumerable.Repeat("?", p列.Count)) & ")"
            db.ExecuteSql5(SQL, p値.ToArray())
        End If
    End Sub

End Class
End Namespace
