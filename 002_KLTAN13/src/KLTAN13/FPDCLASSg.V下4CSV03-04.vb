' Two report routines each read nine totals from V04_02 for one month, prefecture, insurer number
' and insurer category (DIV 3 rows only), and append them as CSV lines in code page 932 to the
' file at pPATH. Each call resets OUTCNT to its own line count and adds it to the running TANCNT
' total, unless the call created the file and wrote nothing to it. The file is opened before the
' query runs, so a call that finds no rows still creates the file and then removes it. The two
' methods differ only in the columns read and the constant code and label in each line.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Returns True whenever it returns normally. Any failure inside the Try is rethrown with the
    ''' method name in front, so callers never receive False.
    ''' </summary>
    Public Function V下4CSV03(ByVal pPATH As String, ByVal g年度 As String, _
                           ByVal g年月 As String, _
                           ByVal g都道府県番号 As Integer, _
                           ByVal g保険者番号 As Integer, _
                           ByVal g保険者区分 As Integer) As Boolean

        Dim adoDr As OdbcDataReader = Nothing
        Dim w_sql As String = ""

        Dim w_dt As Date
        Dim wF1 As Boolean

        Dim wLine As String = ""

        w_sql = "select "
        w_sql = w_sql & " tb1.NENDO As tb1_NENDO"
        w_sql = w_sql & ",tb1.TUKI As tb1_TUKI"
        w_sql = w_sql & ",tb1.TCD As tb1_TCD"
        w_sql = w_sql & ",tb1.HCD As tb1_HCD"
        w_sql = w_sql & ",tb1.DIV As tb1_DIV"
        w_sql = w_sql & ",tb1.区分 As tb1_区分"
        w_sql = w_sql & ",tb1.VN4_631 As tb1_VN4_631"
        w_sql = w_sql & ",tb1.VN4_632 As tb1_VN4_632"
        w_sql = w_sql & ",tb1.VN4_633 As tb1_VN4_633"
        w_sql = w_sql & ",tb1.VN4_634 As tb1_VN4_634"
        w_sql = w_sql & ",tb1.VN4_635 As tb1_VN4_635"
        w_sql = w_sql & ",tb1.VN4_636 As tb1_VN4_636"
        w_sql = w_sql & ",tb1.VN4_637 As tb1_VN4_637"
        w_sql = w_sql & ",tb1.VN4_638 As tb1_VN4_638"
        w_sql = w_sql & ",tb1.VN4_639 As tb1_VN4_639"
        w_sql = w_sql & " from V04_02 As tb1 "

        ' The month is the only string filter, and doubling its single quotes keeps it inside the
        ' SQL literal. The other filters are concatenated as integers.
        w_sql = w_sql & "  where tb1.TUKI=" & "'" & Replace(g年月, "'", "''") & "'"
        w_sql = w_sql & " AND " & "tb1.TCD" & "=" & g都道府県番号
        w_sql = w_sql & " AND " & "tb1.HCD" & "=" & g保険者番号
        w_sql = w_sql & " AND " & "tb1.DIV=3"
        w_sql = w_sql & " AND " & "tb1.区分" & "=" & g保険者区分

        w_sql = w_sql & " ORDER BY NENDO ASC "

        V下4CSV03 = False

        ' This is checked before the writer is created because append mode creates a missing file.
        ' Finally uses the flag so it deletes only a file that this call created.
        Dim wExists As Boolean = System.IO.File.Exists(pPATH)

        ' Code page 932 is the Windows Japanese encoding, which the kanji label field needs.
        Dim objEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The writer is opened outside the Try, so a failure here skips the wrapping and the
        ' cleanup in Finally.
        Dim w_file As New System.IO.StreamWriter(pPATH, True, objEncode)
        ' wF1 stays True until the normal Close succeeds, so Finally closes the writer only on the
        ' error path and never twice.
        wF1 = True

        Try

            ' OUTCNT is a class field. It is reset here so that after the call it holds only this
            ' call's line count.
            OUTCNT = 0
            adoDr = db.ExecuteSql2(w_sql)

            If adoDr.HasRows Then

                While adoDr.Read()

                    w_dt = adoDr("tb1_NENDO")

                    Dim w_div As String = adoDr("tb1_DIV")
                    ' A category of 0 is written as 1. Under Option Strict Off the late-bound
                    ' comparison gives, for example, 区分 0 → "V14" and 区分 2 → "V24".
                    Dim w_kbn As String = If(adoDr("tb1_区分") = 0, 1, adoDr("tb1_区分"))

                    wLine = ""

                    ' Two characters are taken from index 5 of the converted year, and four from
                    ' index 5 of the converted month. A shorter string throws, and the Catch below
                    ' wraps that exception.
                    wLine = wLine & """" & GetWareki(adoDr("tb1_NENDO")).Substring(5, 2) & """"
                    wLine = wLine & ",""" & GetWarekiYM(adoDr("tb1_TUKI")).Substring(5, 4) & """"
                    ' Codes are zero-padded, so TCD 7 becomes 07 and HCD 12 becomes 012.
                    wLine = wLine & "," & Integer.Parse(adoDr("tb1_TCD")).ToString("00")
                    wLine = wLine & "," & Integer.Parse(adoDr("tb1_HCD")).ToString("000")
                    wLine = wLine & ",""V" & w_kbn & "4"""
                    ' 03 is a numeric literal, so this field is written as 3 with no leading zero.
                    wLine = wLine & "," & 03
                    wLine = wLine & ",""" & "大合計" & """"

                    wLine = wLine & "," & adoDr("tb1_VN4_631")
                    wLine = wLine & "," & adoDr("tb1_VN4_632")
                    wLine = wLine & "," & adoDr("tb1_VN4_633")
                    wLine = wLine & "," & adoDr("tb1_VN4_634")
                    wLine = wLine & "," & adoDr("tb1_VN4_635")
                    wLine = wLine & "," & adoDr("tb1_VN4_636")
                    wLine = wLine & "," & adoDr("tb1_VN4_637")
                    wLine = wLine & "," & adoDr("tb1_VN4_638")
                    wLine = wLine & "," & adoDr("tb1_VN4_639")

                    ' Each line passes through CNM_CUT before it is written, and only written
                    ' lines are counted.
                    w_file.WriteLine(CNM_CUT(wLine))
                    OUTCNT += 1

                End While
            End If

            w_file.Close()
            wF1 = False

        Catch ex As Exception
            ' The Finally block still runs before this exception reaches the caller.
            Throw New Exception("V下4CSV03 " & ex.Message, ex)
        Finally
            If wF1 Then
                w_file.Close()
            End If
            ' The And operator evaluates all three tests. If an exception stops the loop partway,
            ' the lines already written are still added to TANCNT.
            If OUTCNT = 0 And wExists = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If

            ' The reader can be Nothing if ExecuteSql2 threw before returning.
            If adoDr IsNot Nothing Then adoDr.Dispose()
        End Try

        V下4CSV03 = True

    End Function
    ''' <summary>
    ''' The flow matches V下4CSV03, but it reads VN4_641 to VN4_649 and writes code 4 with the label
    ''' 総合計.
    ''' </summary>
    Public Function V下4CSV04(ByVal pPATH As String, ByVal g年度 As String, _
                           ByVal g年月 As String, _
                           ByVal g都道府県番号 As Integer, _
                           ByVal g保険者番号 As Integer, _
                           ByVal g保険者区分 As Integer) As Boolean

        Dim adoDr As OdbcDataReader = Nothing
        Dim w_sql As String = ""

        Dim w_dt As Date
        Dim wF1 As Boolean

        Dim wLine As String = ""

        w_sql = "select "
        w_sql = w_sql & " tb1.NENDO As tb1_NENDO"
        w_sql = w_sql & ",tb1.TUKI As tb1_TUKI"
        w_sql = w_sql & ",tb1.TCD As tb1_TCD"
        w_sql = w_sql & ",tb1.HCD As tb1_HCD"
        w_sql = w_sql & ",tb1.DIV As tb1_DIV"
        w_sql = w_sql & ",tb1.区分 As tb1_区分"
        w_sql = w_sql & ",tb1.VN4_641 As tb1_VN4_641"
        w_sql = w_sql & ",tb1.VN4_642 As tb1_VN4_642"
        w_sql = w_sql & ",tb1.VN4_643 As tb1_VN4_643"
        w_sql = w_sql & ",tb1.VN4_644 As tb1_VN4_644"
        w_sql = w_sql & ",tb1.VN4_645 As tb1_VN4_645"
        w_sql = w_sql & ",tb1.VN4_646 As tb1_VN4_646"
        w_sql = w_sql & ",tb1.VN4_647 As tb1_VN4_647"
        w_sql = w_sql & ",tb1.VN4_648 As tb1_VN4_648"
        w_sql = w_sql & ",tb1.VN4_649 As tb1_VN4_649"
        w_sql = w_sql & " from V04_02 As tb1 "

        w_sql = w_sql & "  where tb1.TUKI=" & "'" & Replace(g年月, "'", "''") & "'"
        w_sql = w_sql & " AND " & "tb1.TCD" & "=" & g都道府県番号
        w_sql = w_sql & " AND " & "tb1.HCD" & "=" & g保険者番号
        w_sql = w_sql & " AND " & "tb1.DIV=3"
        w_sql = w_sql & " AND " & "tb1.区分" & "=" & g保険者区分

        w_sql = w_sql & " ORDER BY NENDO ASC "


        V下4CSV04 = False

        ' The flag must be read before the writer below creates the file, or the empty-file
        ' cleanup in Finally would never apply.
        Dim wExists As Boolean = System.IO.File.Exists(pPATH)

        Dim objEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim w_file As New System.IO.StreamWriter(pPATH, True, objEncode)
        wF1 = True

        Try

            ' The count is reset per call. TANCNT in Finally accumulates across calls.
            OUTCNT = 0
            adoDr = db.ExecuteSql2(w_sql)

            If adoDr.HasRows Then

                While adoDr.Read()

                    w_dt = adoDr("tb1_NENDO")

                    Dim w_div As String = adoDr("tb1_DIV")
                    Dim w_kbn As String = If(adoDr("tb1_区分") = 0, 1, adoDr("tb1_区分"))

                    wLine = ""

                    wLine = wLine & """" & GetWareki(adoDr("tb1_NENDO")).Substring(5, 2) & """"
                    wLine = wLine & ",""" & GetWarekiYM(adoDr("tb1_TUKI")).Substring(5, 4) & """"

                    wLine = wLine & "," & Integer.Parse(adoDr("tb1_TCD")).ToString("00")
                    wLine = wLine & "," & Integer.Parse(adoDr("tb1_HCD")).ToString("000")
                    wLine = wLine & ",""V" & w_kbn & "4"""
                    ' The numeric literal 04 is written as 4.
                    wLine = wLine & "," & 04
                    wLine = wLine & ",""" & "総合計" & """"

                    wLine = wLine & "," & adoDr("tb1_VN4_641")
                    wLine = wLine & "," & adoDr("tb1_VN4_642")
                    wLine = wLine & "," & adoDr("tb1_VN4_643")
                    wLine = wLine & "," & adoDr("tb1_VN4_644")
                    wLine = wLine & "," & adoDr("tb1_VN4_645")
                    wLine = wLine & "," & adoDr("tb1_VN4_646")
                    wLine = wLine & "," & adoDr("tb1_VN4_647")
                    wLine = wLine & "," & adoDr("tb1_VN4_648")
                    wLine = wLine & "," & adoDr("tb1_VN4_649")

                    w_file.WriteLine(CNM_CUT(wLine))
                    OUTCNT += 1

                End While
            End If

            ' Closing here flushes the buffered lines before Finally checks the file.
            w_file.Close()
            wF1 = False

        Catch ex As Exception
            Throw New Exception("V下4CSV04 " & ex.Message, ex)
        Finally
            If wF1 Then
                w_file.Close()
            End If
            ' If no lines were written and the file is new, it is deleted. Otherwise this call's
            ' count is added to TANCNT.
            If OUTCNT = 0 And wExists = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If

            ' The reader is released even when the query or a row conversion failed.
            If adoDr IsNot Nothing Then adoDr.Dispose()
        End Try

        V下4CSV04 = True

    End Function
End Class
End Namespace
