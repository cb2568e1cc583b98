' Appends rows of the 入所老人 table for one month, prefecture number and insurer number as CSV lines
' to a Shift_JIS file, and returns True when it ends without an exception. A single SQL string
' drives an ODBC reader, and each row becomes one line mixing fixed labels, fixed zeros and column
' values. Each written line increments the class field OUTCNT, which is reset at the start of
' every call. In the Finally block, OUTCNT decides whether an empty, newly created file is deleted
' or whether the count is added to TANCNT.
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public Function CSV_別表W_DT(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim wData As String = ""
        Dim FLG As Boolean = False
        '一覧表
        wSql = "select "
        wSql += " tb1.NENDO As tb1_NENDO"
        wSql += ",tb1.TUKI As tb1_TUKI"
        wSql += ",tb1.TCD As tb1_TCD"
        wSql += ",tb1.HCD As tb1_HCD"
        wSql += ",tb1.W1 As tb1_W1"
        wSql += ",tb1.W51 As tb1_W51"
        wSql += ",tb1.W4 As tb1_W4"
        wSql += ",tb1.W5 As tb1_W5"
        wSql += ",tb1.W52 As tb1_W52"
        wSql += ",tb1.W6 As tb1_W6"
        wSql += ",tb1.W97 As tb1_W97"
        wSql += ",tb1.W7 As tb1_W7"
        wSql += ",tb1.W8 As tb1_W8"
        wSql += ",tb1.W53 As tb1_W53"
        wSql += ",tb1.W54 As tb1_W54"
        wSql += ",tb1.W55 As tb1_W55"
        wSql += ",tb1.W56 As tb1_W56"
        wSql += ",tb1.W57 As tb1_W57"
        wSql += ",tb1.W59 As tb1_W59"
        wSql += ",tb1.W60 As tb1_W60"
        wSql += ",tb1.W61 As tb1_W61"
        wSql += ",tb1.W62 As tb1_W62"
        wSql += ",tb1.W63 As tb1_W63"
        wSql += ",tb1.W65 As tb1_W65"
        wSql += ",tb1.W25 As tb1_W25"
        wSql += ",tb1.W26 As tb1_W26"
        wSql += ",tb1.W27 As tb1_W27"
        wSql += ",tb1.W28 As tb1_W28"
        wSql += ",tb1.W30 As tb1_W30"
        wSql += ",tb1.W32 As tb1_W32"
        wSql += ",tb1.W33 As tb1_W33"
        wSql += ",tb1.W34 As tb1_W34"
        wSql += ",tb1.W35 As tb1_W35"
        wSql += ",tb1.W37 As tb1_W37"
        wSql += " from 入所老人 As tb1 "
        ' Single quotes in g年月 are doubled and Nothing becomes an empty string; the two integers
        ' are concatenated as plain numbers.
        wSql += "  where tb1.TUKI='" & If(g年月, "").Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 "
        wSql += " ORDER BY TUKI ASC , NENDO ASC "
        Dim RET As Boolean = False
        ' This is read before the writer opens, because append mode creates the file, and the
        ' cleanup in Finally must know whether the file existed before this call.
        Dim EXISTFILE As Boolean = File.Exists(pPATH)
        Dim writer As System.IO.StreamWriter
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) 'ShiftJIS
        ' Append mode keeps existing content. The writer is opened outside the Try, so if opening
        ' fails, no cleanup or count update runs.
        writer = New System.IO.StreamWriter(pPATH, True, enc)
        ' True means the writer is still open; the Finally block closes it only in that case, so
        ' the normal path does not close it twice.
        FLG = True
        Try
            OUTCNT = 0

            DR = db.ExecuteSql2(wSql)
            If DR.HasRows = True Then
                While DR.Read()

                    Dim wNENDO As Date = DR("tb1_NENDO")

                    wData = ""
                    ' Takes 2 characters from index 5 of the converted value; a shorter string
                    ' throws, and the Catch below wraps that exception.
                    wData += """" & GetWareki(DR("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes 4 characters from index 5, so the converted month needs at least 9
                    ' characters.
                    wData += ",""" & GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) & """"
                    ' Pads to at least two digits, e.g. 3 becomes "03"; a value such as 123 is
                    ' left as "123".
                    wData += "," & Int32.Parse(DR("tb1_TCD")).ToString("00")
                    ' Pads to three digits, e.g. 7 becomes "007".
                    wData += "," & Int32.Parse(DR("tb1_HCD")).ToString("000")
                    wData += ",""W00"""
                    wData += "," & 1
                    wData += ",""入所老人数等"""
                    wData += "," & DR("tb1_W1")
                    wData += "," & DR("tb1_W51")
                    wData += "," & DR("tb1_W4")
                    wData += "," & DR("tb1_W5")
                    wData += "," & DR("tb1_W52")
                    wData += "," & DR("tb1_W6")
                    wData += "," & DR("tb1_W97")
                    wData += ",""高額療養費"""
                    wData += "," & DR("tb1_W7")
                    wData += "," & DR("tb1_W8")
                    wData += "," & DR("tb1_W53")
                    wData += ",""入所老人"""
                    wData += ",""前期高齢療給"""
                    wData += "," & DR("tb1_W54")
                    wData += "," & DR("tb1_W55")
                    wData += "," & DR("tb1_W56")
                    wData += "," & DR("tb1_W57")
                    ' Fixed zero in a slot where no column is read; the same pattern repeats in
                    ' later groups.
                    wData += "," & 0
                    wData += "," & DR("tb1_W59")
                    wData += ",""前期高齢療養"""
                    wData += "," & DR("tb1_W60")
                    wData += "," & DR("tb1_W61")
                    wData += "," & DR("tb1_W62")
                    wData += "," & DR("tb1_W63")
                    wData += "," & 0
                    wData += "," & DR("tb1_W65")
                    wData += ",""その他療給"""
                    wData += "," & DR("tb1_W25")
                    wData += "," & DR("tb1_W26")
                    wData += "," & DR("tb1_W27")
                    wData += "," & DR("tb1_W28")
                    wData += "," & 0
                    wData += "," & DR("tb1_W30")
                    wData += ",""その他療養"""
                    wData += "," & DR("tb1_W32")
                    wData += "," & DR("tb1_W33")
                    wData += "," & DR("tb1_W34")
                    wData += "," & DR("tb1_W35")
                    wData += "," & 0
                    wData += "," & DR("tb1_W37")
                    'wDataの出力
                    writer.WriteLine(CNM_CUT(wData))
                    OUTCNT += 1
                End While
            End If
            writer.Close()
            FLG = False
        Catch ex As Exception
            ' Prefixes the method name and keeps the original as the inner exception; the Finally
            ' block still runs afterwards.
            Throw New Exception("CSV_別表W_DT " & ex.Message, ex)
        Finally
            If FLG = True Then
                writer.Close()
            End If
            ' When nothing was written and the file did not exist before, the empty file created
            ' by the writer is removed. Otherwise, rows written before any failure are still added
            ' to TANCNT.
            If OUTCNT = 0 And EXISTFILE = False Then
                If File.Exists(pPATH) = True Then
                    File.Delete(pPATH)
                End If

            Else
                TANCNT = TANCNT + OUTCNT
            End If
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try
        ' Only reached without an exception, so failures reach the caller as exceptions and never
        ' as False.
        RET = True

        Return RET
    End Function

End Class
End Namespace
