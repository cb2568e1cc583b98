' Writes the header row of column names for the FC1 and FC2 CSV outputs, one function per output,
' each appending a single line to the file at the given path in the Windows Japanese code page 932
' (Shift_JIS). Each function builds the row as one comma-separated string of double-quoted names
' and passes it through CNM_CUT before writing. Both set the class field OUTCNT to 1 and add it to
' the shared running total TANCNT in their Finally block, so every call raises TANCNT by one. Any
' error inside the write is rethrown with the function name prefixed, so callers get an exception
' rather than a False return.
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '*-------------------------------------------------------------------------------
    '*　機能：FC1帳票のCSV項目名の行を出力する
    '*　引数：s出力パス（VIW_FC1）
    '*　戻値：True=作成成功、False=作成失敗
    '*-------------------------------------------------------------------------------
    Public Function CSVHEAD出力_FC1(ByVal pPATH As String) As Boolean

        ' strOUT accumulates the whole header line before a single write, so the file receives
        ' either the complete row or nothing from this call.
        Dim strOUT As String = ""
        Dim objCSV As StreamWriter
        ' B records whether the stream is still open, so that it is closed exactly once, either in
        ' the Try on success or in the Finally after a failure.
        Dim B As Boolean = False


        ' The result starts as False and is set to True only at the very end. Any exception is
        ' rethrown, so a caller in practice sees True or an exception, never a returned False.
        CSVHEAD出力_FC1 = False

        '-----------------------
        'CSVデータオープン',ファイルが無ければ、ファイルを作成して書き込み
        '-----------------------
        objCSV = New System.IO.StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        ' The StreamWriter is opened in append mode, so an existing file is kept and the header is
        ' added after its last line. This also means calling the function twice on the same path
        ' writes the header twice. The constructor sits outside the Try, so if the open fails (for
        ' example, the path is invalid or the file is locked), the exception passes up unwrapped
        ' and the Finally block never runs, leaving OUTCNT and TANCNT unchanged.
        B = True

        Try

            'データＳＥＴ
            OUTCNT = 1
            ' strOUT is cleared again here, so the row always starts from empty.
            strOUT = ""

            ' The first column has no leading comma, and each later line adds "," and then the
            ' name wrapped in Chr(34), a double quote. For example, after this line and the next
            ' one, strOUT holds "年度","年月".
            strOUT = strOUT & "" & Chr(34) & "年度" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "年月" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "都番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "保険者番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "表識別" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "レコード番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "区分" & Chr(34) & ""
            ' The seven fixed key columns are followed by numbered groups of eight. Within each
            ' group, the suffix order is 1, 2, 3, 9, 8, 4, 5, 6, not numeric order. Any code that
            ' writes data rows under this header must produce values in this same order, or the
            ' columns will be misaligned.
            strOUT = strOUT & "," & Chr(34) & "#FC1_011" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_012" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_013" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_019" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_018" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_014" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_015" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_016" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_020" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_021" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_022" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_023" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_029" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_028" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_024" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_025" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_026" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_030" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_031" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_032" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_033" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_039" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_038" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_034" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_035" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_036" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_040" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_041" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_042" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_043" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_049" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_048" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_044" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_045" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_046" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_050" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_051" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_052" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_053" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_059" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_058" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_054" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_055" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_056" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_060" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_061" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_062" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_063" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_069" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_068" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_064" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_065" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_066" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_070" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_071" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_072" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_073" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_079" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_078" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_074" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_075" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_076" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_080" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_081" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_082" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_083" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_089" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_088" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_084" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_085" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_086" & Chr(34) & ""
            ' The 09x group is the last of the nine groups from 01x to 09x. Together they give 72
            ' columns, added to the 7 fixed columns above.
            strOUT = strOUT & "," & Chr(34) & "#FC1_090" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_091" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_092" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_093" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_099" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_098" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_094" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_095" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_096" & Chr(34) & ""
            ' 合計 sits between the 09x group and the 10x group, not at the end of the row. With the
            ' final group of eight, the header has 7 + 72 + 1 + 8 = 88 columns in total.
            strOUT = strOUT & "," & Chr(34) & "合計" & Chr(34) & ""
            ' The 10x group keeps the same 1, 2, 3, 9, 8, 4, 5, 6 suffix order as the earlier
            ' groups.
            strOUT = strOUT & "," & Chr(34) & "#FC1_101" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_102" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_103" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_109" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_108" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_104" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_105" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC1_106" & Chr(34) & ""

            '最終レコード出力
            objCSV.WriteLine(CNM_CUT(strOUT))
            ' The stream is closed inside the Try, so the line is flushed to disk before success
            ' is recorded. B is then cleared, so the Finally block does not close it a second
            ' time. If WriteLine or CNM_CUT throws, B stays True and the Finally block closes the
            ' stream instead.
            objCSV.Close()
            B = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the function name, so the caller can tell which header write failed.
            Throw New Exception("CSVHEAD出力_FC1 " & ex.Message, ex)

        Finally

            ' This close handles the failure path, where the stream was opened but the Try did not
            ' reach its own Close.
            If B = True Then
                objCSV.Close()
            End If

            ' And does not short-circuit, so File.Exists is evaluated even when OUTCNT is nonzero.
            ' Because OUTCNT was set to 1 at the start of the Try, the Else branch runs here even
            ' when writing failed. For example, TANCNT goes from 5 to 6 whether or not the header
            ' reached the file.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If

        End Try

        ' This line is reached only when the Try finished without an exception, since the Catch
        ' always rethrows.
        CSVHEAD出力_FC1 = True

    End Function

    '*-------------------------------------------------------------------------------
    '*　機能：FC2帳票のCSV項目名の行を出力する
    '*　引数：s出力パス（VIW_FC2）
    '*　戻値：True=作成成功、False=作成失敗
    '*-------------------------------------------------------------------------------
    Public Function CSVHEAD出力_FC2(ByVal pPATH As String) As Boolean

        ' This function has the same structure as CSVHEAD出力_FC1, with the FC2 column names. The
        ' two functions are kept separate, so a change to the shared layout or file handling has
        ' to be made in both.
        Dim strOUT As String = ""
        Dim objCSV As StreamWriter
        Dim B As Boolean = False


        ' As with FC1, False is only the starting value. Failures surface as exceptions rather
        ' than as this return value.
        CSVHEAD出力_FC2 = False

        '-----------------------
        'CSVデータオープン',ファイルが無ければ、ファイルを作成して書き込み
        '-----------------------
        objCSV = New System.IO.StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        ' The open happens before the Try, with append mode and code page 932, so a failed open
        ' skips the Finally block and leaves the counters unchanged.
        B = True

        Try

            'データＳＥＴ
            OUTCNT = 1
            ' The row is rebuilt from empty, so nothing carries over from an earlier call.
            strOUT = ""

            ' The fixed key columns match those of FC1 name for name, so the two files share the
            ' same leading layout.
            strOUT = strOUT & "" & Chr(34) & "年度" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "年月" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "都番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "保険者番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "表識別" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "レコード番号" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "区分" & Chr(34) & ""
            ' The FC2 groups use the same 1, 2, 3, 9, 8, 4, 5, 6 suffix order as FC1. Data rows
            ' for FC2 must follow this order.
            strOUT = strOUT & "," & Chr(34) & "#FC2_011" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_012" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_013" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_019" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_018" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_014" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_015" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_016" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_020" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_021" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_022" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_023" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_029" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_028" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_024" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_025" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_026" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_030" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_031" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_032" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_033" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_039" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_038" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_034" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_035" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_036" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_040" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_041" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_042" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_043" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_049" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_048" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_044" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_045" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_046" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_050" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_051" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_052" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_053" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_059" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_058" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_054" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_055" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_056" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_060" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_061" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_062" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_063" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_069" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_068" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_064" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_065" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_066" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_070" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_071" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_072" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_073" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_079" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_078" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_074" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_075" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_076" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_080" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_081" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_082" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_083" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_089" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_088" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_084" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_085" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_086" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_090" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_091" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_092" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_093" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_099" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_098" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_094" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_095" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_096" & Chr(34) & ""
            ' As in FC1, 合計 comes after the 09x group and before the 10x group, for 88 columns in
            ' total.
            strOUT = strOUT & "," & Chr(34) & "合計" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_101" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_102" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_103" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_109" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_108" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_104" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_105" & Chr(34) & ""
            strOUT = strOUT & "," & Chr(34) & "#FC2_106" & Chr(34) & ""

            '最終レコード出力
            objCSV.WriteLine(CNM_CUT(strOUT))
            ' Closing here flushes the line. Clearing B afterwards stops the Finally block from
            ' closing the stream again.
            objCSV.Close()
            B = False

        Catch ex As Exception
            ' The message is prefixed with this function's name, and the cause is kept as the
            ' inner exception.
            Throw New Exception("CSVHEAD出力_FC2 " & ex.Message, ex)

        Finally

            If B = True Then
                objCSV.Close()
            End If

            ' This is the same count logic as FC1. OUTCNT is already 1, so TANCNT rises by one on
            ' every call that got past opening the file, including calls that then failed.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If

        End Try

        ' True is returned only after the header line was written and the stream was closed
        ' without error.
        CSVHEAD出力_FC2 = True

    End Function


End Class
End Namespace
