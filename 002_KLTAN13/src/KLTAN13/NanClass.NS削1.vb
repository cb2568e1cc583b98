' Recalculates the presence flags of the 月年有無表 summary table for one TCD across a NENDO range,
' covering only DIV 2 rows and optionally only rows whose 保険者マスタ entry has SEL = 1. NS削1 opens a
' reader over the matching rows. For each row it probes twenty-one detail tables through Exist,
' using that row's NENDO, TCD and HCD, and writes 1 or 0 into FLG01 to FLG21. The number of flags
' set to 1 is stored as 削除後TOTAL, and TOTAL is written back unchanged. Each UPDATE is issued while
' the reader is still on its row, so rows are rewritten one at a time in read order.
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.SqlServer.Server
Imports System.Web.Security.AntiXss
Imports System.Web
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Web.Management
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True whenever no exception escapes. Any failure in the select, a probe or an update
    ''' is rethrown wrapped, so callers never receive False from this function.
    ''' </summary>
    Public Function NS削1(ByVal Db As OdbcDbIf,
                          ByVal gTCD As Integer,
                          ByVal gHCD As Integer,
                          ByVal gSYYYY As Date,
                          ByVal gEYYYY As Date,
                         ByVal g選択 As Integer) As Boolean
        '*****************************************************************************************
        '　機能：月年有無表再集計
        '  戻値：True-正常終了
        '*****************************************************************************************
        Dim s As String = ""
        ' Declared outside the Try so the Finally block can dispose it both when the loop
        ' completes and when an error is rethrown.
        Dim drM As OdbcDataReader = Nothing
        Dim clsCom As New ClsCommon
        Try
            ' Counts how many of the twenty-one probed tables have a match for the current row
            ' only; it is reset to 0 before each row's probes.
            Dim うち受診者 As Integer

            s = ""
            s = s & " SELECT * FROM 月年有無表 as t1"
            ' String concatenation turns the Date parameters into text, and they are compared to
            ' NENDO as quoted literals, so both bounds are inclusive.
            s = s & "  WHERE t1.NENDO between '" & (gSYYYY) & "' AND '" & (gEYYYY) & "'"
            s = s & "    AND t1.TCD  = " & gTCD
            s = s & "    AND t1.DIV  = 2"
            ' g選択 is embedded as a literal. A value of 0 makes the first branch true and keeps
            ' every DIV 2 row for the TCD. A value of 1 keeps only rows whose 保険者マスタ record for
            ' the same TCD and HCD has SEL = 1. Any other value, such as 2, satisfies neither
            ' branch, so nothing is selected and no row is updated.
            s = s & "    AND ((" & g選択 & " = 0) OR "
            s = s & "         ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & " = 1))"


            ' The second argument -1 is passed unchanged here and to ExecuteSql5 below.
            drM = Db.ExecuteSql2(s, -1)
            ' When no rows match, the loop is skipped and the function still returns True.
            If drM.HasRows Then

                While (drM.Read())
                    '**************
                    '*  ０をセット
                    '**************
                    '各フラグ項目　再ゼロセット
                    s = ""
                    s = s & "UPDATE 月年有無表"
                    s = s & "   SET "

                    ' NENDO, TCD and HCD are set to the values they already hold. This gives the
                    ' flag assignments below a leading item, so each of them can start with a
                    ' comma.
                    s = s & "   NENDO  = '" & drM("NENDO") & "'"
                    s = s & "  ,TCD    = " & drM("TCD")
                    s = s & "  ,HCD    = " & drM("HCD")
                    '20180119 追加：削除後のTOTALを求める
                    うち受診者 = 0

                    'S07項目
                    s = s & "      ,FLG01 = "
                    ' Every probe uses the same condition built from the current row's NENDO, TCD
                    ' and HCD, and only the table name changes. A match sets the flag to 1 and
                    ' adds one to the count; otherwise the flag is 0.
                    If Exist(Db, 1, "NENA0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S09項目
                    s = s & "      ,FLG02 = "
                    If Exist(Db, 1, "NENB0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    s = s & "      ,FLG03 = "
                    If Exist(Db, 1, "NENB2", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S01項目
                    s = s & "      ,FLG04 = "
                    If Exist(Db, 1, "NENC0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S06項目
                    s = s & "      ,FLG05 = "
                    If Exist(Db, 1, "NEND0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S08項目
                    s = s & "      ,FLG06 = "
                    If Exist(Db, 1, "NENE0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S03項目
                    s = s & "      ,FLG07 = "
                    If Exist(Db, 1, "NENF0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S04項目
                    s = s & "      ,FLG08 = "
                    If Exist(Db, 1, "NENG0", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S05項目
                    s = s & "      ,FLG09 = "
                    If Exist(Db, 1, "NENB3", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S11項目
                    s = s & "      ,FLG10 = "
                    If Exist(Db, 1, "NENE2", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S12項目
                    s = s & "      ,FLG11 = "
                    If Exist(Db, 1, "NENE3", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S20項目　→　S02項目
                    s = s & "      ,FLG12 = "
                    If Exist(Db, 1, "NENC02", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S21項目　→　S13項目
                    s = s & "      ,FLG13 = "
                    If Exist(Db, 1, "NENC03", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S22項目　→　S14項目
                    s = s & "      ,FLG14 = "
                    If Exist(Db, 1, "NENC04", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S18項目　→　S15項目
                    s = s & "      ,FLG15 = "
                    If Exist(Db, 1, "NENF02", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S19項目　→　S16項目
                    s = s & "      ,FLG16 = "
                    If Exist(Db, 1, "NENF03", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    'S23項目　→　S17項目
                    s = s & "      ,FLG17 = "
                    If Exist(Db, 1, "NENF04", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    ' FLG18 through FLG21 follow the same probe-and-count pattern as the flags
                    ' above, against NENB4, NENC05, NENF05 and NENB02.
                    s = s & "      ,FLG18 = "
                    If Exist(Db, 1, "NENB4", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    s = s & "      ,FLG19 = "
                    If Exist(Db, 1, "NENC05", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    s = s & "      ,FLG20 = "
                    If Exist(Db, 1, "NENF05", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    s = s & "      ,FLG21 = "
                    If Exist(Db, 1, "NENB02", "HCD", "NENDO = '" & drM("NENDO") & "' And " & "TCD = " & drM("TCD") & " And HCD = " & drM("HCD")) Then
                        s = s & "1"
                        うち受診者 = うち受診者 + 1
                    Else
                        s = s & "0"
                    End If

                    ' TOTAL is copied back from the value that was read, so only the flags and
                    ' 削除後TOTAL change in the stored row.
                    s = s & "      ,TOTAL = " & drM("TOTAL")
                    ' The value ranges from 0 to 21. For example, if only NENA0, NENC0 and NENB02
                    ' report a match for this row, FLG01, FLG04 and FLG21 become 1 and 削除後TOTAL
                    ' becomes 3.
                    s = s & "      ,削除後TOTAL = " & うち受診者
                    ' The WHERE clause uses the read row's NENDO, TCD, HCD and DIV, so the update
                    ' targets the same row that was just probed.
                    s = s & " WHERE NENDO = '" & drM("NENDO") & "'"
                    s = s & "   AND TCD   = " & drM("TCD")
                    s = s & "   AND HCD   = " & drM("HCD")
                    s = s & "   AND DIV   = " & drM("DIV")

                    ' Runs inside the read loop. A failure here leaves the loop through the Catch
                    ' block, and the remaining rows are not processed.
                    Db.ExecuteSql5(s, -1)
                End While
            End If
            ' Exit Try leaves the block normally, and the Finally block still runs before the
            ' Return below.
            Exit Try
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with "NS削1 " so callers can tell which routine failed.
            Throw New Exception("NS削1 " & ex.Message, ex)
        Finally
            ' Disposing here also covers the error path, where the reader may still be open.
            If drM IsNot Nothing Then drM.Dispose()
        End Try
        Return True
    End Function
End Class
End Namespace
