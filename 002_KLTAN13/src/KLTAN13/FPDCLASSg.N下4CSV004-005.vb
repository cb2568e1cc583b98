' Exports rows of table N04_05 as CSV lines appended to a Shift JIS file, one writer per report
' variant. Both functions build the same filtered query, format each row into a fixed seven-column
' header followed by five numeric columns, and write it through CNM_CUT. They share the class
' fields OUTCNT, which each call resets and fills with its own line count, and TANCNT, which
' accumulates lines across calls. A target file that did not exist before the call and received no
' lines is deleted again, so an empty result leaves nothing behind.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends one CSV line per matching row with columns NN4_501 to NN4_505, tagged as report type
    ''' 4 "大合計". Returns True whenever it finishes; any failure is rethrown as an exception instead.
    ''' </summary>
    Function N下4CSV004(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim csvline As String = ""
        Dim fileExists13 As Boolean = False
        Dim wNEN13 As Date
        Dim wKOST13, wDIV13 As String

        SQLSTR = "select "
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        SQLSTR += ",tb1.区分 As tb1_区分"
        SQLSTR += ",tb1.NN4_501 As tb1_NN4_501"
        SQLSTR += ",tb1.NN4_502 As tb1_NN4_502"
        SQLSTR += ",tb1.NN4_503 As tb1_NN4_503"
        SQLSTR += ",tb1.NN4_504 As tb1_NN4_504"
        SQLSTR += ",tb1.NN4_505 As tb1_NN4_505"
        SQLSTR += " from N04_05 As tb1 "
        ' Rows are filtered by billing month, prefecture, insurer number and category, with DIV
        ' fixed at 5; g年度 takes no part in the filter. Rows come out in ascending NENDO order.
        SQLSTR += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "'"
        SQLSTR += " AND tb1.TCD=" & g都道府県番号
        SQLSTR += " AND tb1.HCD=" & g保険者番号
        SQLSTR += " AND tb1.DIV=5"
        SQLSTR += " AND tb1.区分=" & g保険者区分
        SQLSTR += " ORDER BY NENDO ASC "

        ' This value is overwritten by the Return True at the end, so callers never receive False
        ' from a normal exit.
        N下4CSV004 = False

        ' The check must come before the StreamWriter is opened, because opening it in append mode
        ' creates a missing file; the cleanup in Finally depends on this earlier state.
        fileExists13 = File.Exists(pPATH) 'Fileの存在を調べる
        Dim sjis As Encoding = Encoding.GetEncoding(932) 'Shift JISを表すEncodingを取得
        Dim sw1 As StreamWriter = New StreamWriter(pPATH, True, sjis) 'Shift JISで書き込む
        ' Stays True until the normal close succeeds, so Finally closes the writer only when an
        ' exception skipped that close.
        Dim fuFLG As Boolean = True 'ファイルOPEN中

        Try
            ' OUTCNT is a class field, so it is reset here and the Finally block then reads only
            ' this call's count.
            OUTCNT = 0

            Reader = db.ExecuteSql2(SQLSTR)

            If Reader.HasRows = True Then
                Do While Reader.Read = True

                    wNEN13 = CDate(Reader("tb1_NENDO"))
                    wDIV13 = CStr(Reader("tb1_DIV"))
                    ' A category of 0 is written as 1, so 区分 0 gives "N14" in column 5 and 区分 2
                    ' gives "N24".
                    wKOST13 = CStr(If(Reader("tb1_区分") = 0, 1, Reader("tb1_区分")))

                    '--出力項目をここから指定------
                    csvline = ""

                    ' Takes two characters starting at index 5 of the GetWareki result; a shorter
                    ' result throws and surfaces as the wrapped exception.
                    csvline &= """" & GetWareki(Reader("tb1_NENDO")).Substring(5, 2) & """" '年度(1カラム目)
                    csvline &= ",""" & GetWarekiYM(Reader("tb1_TUKI")).Substring(5, 4) & """"   '請求年月(2カラム目)
                    ' Zero-padding only widens values: TCD 7 becomes "07" and HCD 12 becomes
                    ' "012", while larger numbers keep all their digits.
                    csvline &= "," & Integer.Parse(Reader("tb1_TCD")).ToString("00")      '都道府県(3カラム目)
                    csvline &= "," & Integer.Parse(Reader("tb1_HCD")).ToString("000")     '保険者番号(右ヅメ)(4カラム目)
                    csvline &= ",""N" & wKOST13 & "4"""                       '国保区分(5カラム目)
                    csvline &= "," & CStr(4)                         '帳票区分(レセプト種別-6カラム目)
                    csvline &= ",""大合計"""          '集計名称(レセプト種別-7カラム目)

                    ' The five figures are appended unquoted, in the form the reader returns them.
                    csvline = csvline & "," & Reader("tb1_NN4_501")
                    csvline = csvline & "," & Reader("tb1_NN4_502")
                    csvline = csvline & "," & Reader("tb1_NN4_503")
                    csvline = csvline & "," & Reader("tb1_NN4_504")
                    csvline = csvline & "," & Reader("tb1_NN4_505")


                    sw1.WriteLine(CNM_CUT(csvline)) 'ファイル書込

                    OUTCNT += 1

                Loop
            End If

            sw1.Close() 'ファイルのクローズ
            fuFLG = False

        Catch ex As Exception
            ' The method name is prefixed to the message and the original is kept as the inner
            ' exception; Finally still closes, cleans up and disposes first.
            Throw New Exception("N下4CSV004 " & ex.Message, ex)

        Finally
            If fuFLG = True Then
                sw1.Close()
            End If

            ' A file is deleted only when this call created it and wrote no lines. For example, a
            ' new path with zero rows is removed and TANCNT stays unchanged. A file that already
            ' existed is always kept, even if it received no lines.
            If OUTCNT = 0 And fileExists13 = False Then
                If File.Exists(pPATH) Then   'ファイルの存在を調べる
                    File.Delete(pPATH)         'ファイルを削除する
                End If

            Else
                TANCNT += OUTCNT

            End If

            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If

        End Try

        Return True

    End Function
    ''' <summary>
    ''' Mirrors N下4CSV004 with the same filter, but writes columns NN4_601 to NN4_605 and tags each
    ''' line as report type 5 "総合計".
    ''' </summary>
    Function N下4CSV005(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim csvline As String = ""
        Dim fileExists13 As Boolean = False
        Dim wNEN13 As Date
        Dim wKOST13, wDIV13 As String

        SQLSTR = "select "
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        SQLSTR += ",tb1.区分 As tb1_区分"
        SQLSTR += ",tb1.NN4_601 As tb1_NN4_601"
        SQLSTR += ",tb1.NN4_602 As tb1_NN4_602"
        SQLSTR += ",tb1.NN4_603 As tb1_NN4_603"
        SQLSTR += ",tb1.NN4_604 As tb1_NN4_604"
        SQLSTR += ",tb1.NN4_605 As tb1_NN4_605"
        SQLSTR += " from N04_05 As tb1 "
        SQLSTR += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "'"
        SQLSTR += " AND tb1.TCD=" & g都道府県番号
        SQLSTR += " AND tb1.HCD=" & g保険者番号
        SQLSTR += " AND tb1.DIV=5"
        SQLSTR += " AND tb1.区分=" & g保険者区分
        SQLSTR += " ORDER BY NENDO ASC "

        N下4CSV005 = False

        fileExists13 = File.Exists(pPATH) 'Fileの存在を調べる
        Dim sjis As Encoding = Encoding.GetEncoding(932) 'Shift JISを表すEncodingを取得
        Dim sw1 As StreamWriter = New StreamWriter(pPATH, True, sjis) 'Shift JISで書き込む
        Dim fuFLG As Boolean = True 'ファイルOPEN中

        Try
            OUTCNT = 0

            Reader = db.ExecuteSql2(SQLSTR)

            If Reader.HasRows = True Then
                Do While Reader.Read = True

                    wNEN13 = CDate(Reader("tb1_NENDO"))
                    wDIV13 = CStr(Reader("tb1_DIV"))
                    ' As in N下4CSV004, category 0 is output as 1 in the "N?4" column.
                    wKOST13 = CStr(If(Reader("tb1_区分") = 0, 1, Reader("tb1_区分")))

                    '--出力項目をここから指定------
                    csvline = ""

                    csvline &= """" & GetWareki(Reader("tb1_NENDO")).Substring(5, 2) & """" '年度(1カラム目)
                    csvline &= ",""" & GetWarekiYM(Reader("tb1_TUKI")).Substring(5, 4) & """"   '請求年月(2カラム目)
                    csvline &= "," & Integer.Parse(Reader("tb1_TCD")).ToString("00")      '都道府県(3カラム目)
                    csvline &= "," & Integer.Parse(Reader("tb1_HCD")).ToString("000")     '保険者番号(右ヅメ)(4カラム目)
                    csvline &= ",""N" & wKOST13 & "4"""                       '国保区分(5カラム目)
                    csvline &= "," & CStr(5)                         '帳票区分(レセプト種別-6カラム目)
                    csvline &= ",""総合計"""          '集計名称(レセプト種別-7カラム目)

                    csvline = csvline & "," & Reader("tb1_NN4_601")
                    csvline = csvline & "," & Reader("tb1_NN4_602")
                    csvline = csvline & "," & Reader("tb1_NN4_603")
                    csvline = csvline & "," & Reader("tb1_NN4_604")
                    csvline = csvline & "," & Reader("tb1_NN4_605")


                    sw1.WriteLine(CNM_CUT(csvline)) 'ファイル書込

                    OUTCNT += 1

                Loop
            End If

            sw1.Close() 'ファイルのクローズ
            fuFLG = False

        Catch ex As Exception
            Throw New Exception("N下4CSV005 " & ex.Message, ex)

        Finally
            If fuFLG = True Then
                sw1.Close()
            End If

            ' Deletion depends on the pre-open existence check, so appending to an existing file
            ' never removes it.
            If OUTCNT = 0 And fileExists13 = False Then
                If File.Exists(pPATH) Then   'ファイルの存在を調べる
                    File.Delete(pPATH)         'ファイルを削除する
                End If

            Else
                TANCNT += OUTCNT

            End If

            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If

        End Try

        Return True

    End Function
End Class
End Namespace
