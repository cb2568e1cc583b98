' Keeps yearly status rows in 状況F and the presence flags in 月年有無表 current, using the shared db
' object over the "kokuho" ODBC connection. NS作 and NS作ALL pick insurers from 保険者マスタ that have no
' DIV 'N' row in 状況F for the given NENDO, and insert one such row for each, with every flag 0 and
' every date and time Null. NS削1 reads DIV 2 rows of 月年有無表 for a NENDO range, asks Exist about 21
' tables for each row, and writes back FLG01–FLG21 and their count. Each method runs its updates
' while its reader is still open, then disconnects and disposes db in Finally. Failures surface as
' exceptions prefixed with the method name.
Imports System.Data.Odbc

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    '********************************************************************************************
    '*　募集管理
    '********************************************************************************************
    '---[NS作 状況Fの作成]---
    Public Function NS作(ByVal gTCD As Integer,
                        ByVal gHCD As Integer,
                        ByVal gNENDO As Date,
                        ByVal g選択 As Integer
    ) As Boolean
        Dim sSql As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cmCD As New ClsCommon

        Try
            sSql = ""
            sSql += " SELECT * FROM 保険者マスタ as t1"
            ' The first OR branch (g選択 = 0) keeps only the row whose HCD equals gHCD, and the
            ' second (g選択 = 1) keeps every row with SEL = 1. Any other g選択 value matches nothing.
            ' For example, gTCD=3, gHCD=5, g選択=0 selects insurer 3/5 only if HCD is not 0, 888 or
            ' 999 and 状況F has no DIV 'N' row for that NENDO. The NOT EXISTS makes a repeat call
            ' with the same NENDO insert nothing for insurers it already covered.
            sSql += "  WHERE t1.TCD = " & gTCD & " AND ((HCD = " & gHCD & " AND " & g選択 & " = 0) Or  (t1.SEL = 1 AND " & g選択 & " = 1)) AND t1.HCD <> 0 AND t1.HCD<>888 AND t1.HCD<>999 AND NOT EXISTS(SELECT HCD FROM 状況F WHERE NENDO ='" & gNENDO & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV='N')"

            ' The connection opened here stays open through every INSERT in the loop and is closed
            ' only in Finally.
            db.Connect("kokuho")
            dr = db.ExecuteSql2(sSql, -1)
            ' When no insurer qualifies, the loop is skipped and the method still returns True.
            If dr.HasRows = True Then
                Do While dr.Read
                    ' sSql is reused for the INSERT. The SELECT text is no longer needed once the
                    ' reader holds its result.
                    sSql = ""
                    sSql += "INSERT INTO 状況F"
                    sSql += "  ("
                    sSql += "   NENDO"
                    sSql += "  ,TUKI"
                    sSql += "  ,TCD"
                    sSql += "  ,HCD"
                    sSql += "  ,DIV"
                    sSql += "  ,前処理F"
                    sSql += "  ,画面F"
                    sSql += "  ,更新F"
                    sSql += "  ,ﾁｪｯｸF"
                    sSql += "  ,ﾁｪｯｸ未F"
                    sSql += "  ,印刷F"
                    sSql += "  ,集計F"
                    sSql += "  ,ﾌﾛｯﾋﾟｨF"
                    sSql += "  ,完了F"
                    sSql += "  ,ﾁｪｯｸ日付"
                    sSql += "  ,ﾁｪｯｸ時間"
                    sSql += "  ,印刷日付"
                    sSql += "  ,印刷時間"
                    sSql += "  ,報告日付"
                    sSql += "  ,報告時間"
                    sSql += ") Values  ("
                    ' Values follow the column list position by position: NENDO, TUKI Null, TCD,
                    ' HCD, DIV 'N', nine zeroed flags (前処理F to 完了F), then six Null date and time
                    ' columns. Adding or removing a column needs the same change in both lists.
                    sSql += "'" & gNENDO & "'"
                    sSql += ",Null"
                    ' TCD and HCD come from the current master row. gTCD is not used here,
                    ' although the WHERE already restricts the rows to it.
                    sSql += "," & dr("TCD")
                    sSql += "," & dr("HCD")
                    sSql += ",'N'"
                    sSql += ",0"     '--FLG
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ")"

                    ' Each insert runs at once, one statement per selected insurer, while the
                    ' reader is still being read on the same db object.
                    db.ExecuteSql5(sSql, -1)
                Loop
            End If

            ' The reader is disposed only on the normal path. On an exception, control goes
            ' straight to Catch and then Finally.
            dr.Dispose()

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed so the
            ' failing method can be identified.
            Throw New Exception("NS作 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so every call ends with db disconnected and
            ' disposed.
            db.Disconnect()
            db.Dispose()
        End Try

        ' Success is signalled only by this True. Every failure leaves by the rethrow above, never
        ' by returning False.
        Return True
    End Function
    '---[NS作ALL 状況Fの作成]---
    Public Function NS作ALL(ByVal gTCD As Integer,
                            ByVal gHCD As Integer,
                            ByVal gNENDO As Date,
                            ByVal g選択 As Integer
    ) As Boolean
        Dim sSql As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cmCD As New ClsCommon

        ' Same insert as NS作. The insurer set here is every insurer under gTCD that has a 報告マスタ
        ' row with N_ADD = 1, apart from HCD 0, 888 and 999 and those already holding a DIV 'N'
        ' row for gNENDO.
        Try
            sSql = ""
            sSql += " SELECT"
            ' Both columns are aliased because the join makes TCD and HCD ambiguous. The loop
            ' reads them back as t1_TCD and t1_HCD.
            sSql += " t1.TCD as t1_TCD"
            sSql += ",t1.HCD as t1_HCD"
            sSql += " FROM 保険者マスタ as t1"
            sSql += " INNER JOIN 報告マスタ as t2"
            ' An INNER JOIN, so an insurer with no matching 報告マスタ row is never given a status row
            ' here.
            sSql += " ON t1.TCD = t2.TCD AND t1.HCD = t2.HCD"
            sSql += " WHERE t1.TCD = " & gTCD
            ' 000 is the number 0, the same exclusion NS作 writes as HCD <> 0.
            sSql += " AND t1.HCD <> 000"
            sSql += " AND t1.HCD <> 888"
            sSql += " AND t1.HCD <> 999"
            sSql += " AND t2.N_ADD = 1"
            ' The NENDO literal is built by the same implicit Date-to-string conversion as the
            ' INSERT below. That keeps the existence check and the stored value in the same text
            ' form.
            sSql += " AND NOT EXISTS(SELECT HCD FROM 状況F WHERE NENDO ='" & gNENDO & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV='N')"
            sSql += ";"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    sSql = ""
                    sSql += "INSERT INTO 状況F"
                    sSql += "  ("
                    sSql += "   NENDO"
                    sSql += "  ,TUKI"
                    sSql += "  ,TCD"
                    sSql += "  ,HCD"
                    sSql += "  ,DIV"
                    sSql += "  ,前処理F"
                    sSql += "  ,画面F"
                    sSql += "  ,更新F"
                    sSql += "  ,ﾁｪｯｸF"
                    sSql += "  ,ﾁｪｯｸ未F"
                    sSql += "  ,印刷F"
                    sSql += "  ,集計F"
                    sSql += "  ,ﾌﾛｯﾋﾟｨF"
                    sSql += "  ,完了F"
                    sSql += "  ,ﾁｪｯｸ日付"
                    sSql += "  ,ﾁｪｯｸ時間"
                    sSql += "  ,印刷日付"
                    sSql += "  ,印刷時間"
                    sSql += "  ,報告日付"
                    sSql += "  ,報告時間"
                    sSql += ") Values  ("
                    ' Columns and values match NS作 exactly: DIV 'N', nine zero flags and six Null
                    ' date and time columns.
                    sSql += "'" & gNENDO & "'"
                    sSql += ",Null"
                    sSql += "," & dr("t1_TCD")
                    sSql += "," & dr("t1_HCD")
                    sSql += ",'N'"
                    sSql += ",0"         '--FLG
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",0"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ",Null"
                    sSql += ")"

                    ' One INSERT per joined row, issued while the reader is open.
                    db.ExecuteSql5(sSql, -1)
                Loop
            End If

            dr.Dispose()

        Catch ex As Exception
            ' Wrapped the same way as in NS作, with the method name in front of the original
            ' message.
            Throw New Exception("NS作ALL " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        ' Returns True whenever no exception was raised, including when no row qualified.
        Return True
    End Function
    '---[NS削1 状況Fの更新]---
    Public Function NS削1(ByVal gTCD As Integer,
                        ByVal gHCD As Integer,
                        ByVal gSYYYY As Date,
                        ByVal gEYYYY As Date,
                        ByVal g選択 As Integer
    ) As Boolean
        Dim sSql As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cmCD As New ClsCommon

        ' The result for each 月年有無表 row is a fresh set of 21 flags, plus 削除後TOTAL, the number of
        ' flags that came out as 1.
        Try
            sSql = ""
            sSql += " SELECT * FROM 月年有無表 as t1"
            ' BETWEEN includes both ends, so rows whose NENDO equals gSYYYY or gEYYYY are
            ' processed. If gSYYYY is later than gEYYYY, no rows match.
            sSql += "  WHERE t1.NENDO between '" & gSYYYY & "' AND '" & gEYYYY & "'"
            sSql += "    AND t1.TCD  = " & gTCD
            sSql += "    AND t1.DIV  = 2"
            sSql += "    AND ((" & g選択 & " = 0) OR "
            ' The scalar subquery yields NULL when 保険者マスタ has no row for this TCD/HCD. The
            ' comparison is then not true, so with g選択 = 1 such rows are skipped, while g選択 = 0
            ' keeps them.
            sSql += "         ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & " = 1))"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    ' The counter is reset for each row, so counts from one row never carry into
                    ' the next.
                    Dim intTOTAL As Integer = 0

                    sSql = ""
                    sSql += "UPDATE 月年有無表"
                    sSql += "   SET "
                    ' NENDO, TCD and HCD are set to the values the row already has, the same
                    ' values the WHERE matches on. The row's key is left unchanged.
                    sSql += "   NENDO  = '" & dr("NENDO") & "'"
                    sSql += "  ,TCD    = " & dr("TCD")
                    sSql += "  ,HCD    = " & dr("HCD")
                    sSql += "      ,FLG01 = "
                    ' Each FLGnn is tied to one fixed table name, in the order written here. It is
                    ' 1 when Exist returns True for that table with a condition on this row's
                    ' NENDO, TCD and HCD, and 0 otherwise. Each 1 also adds to intTOTAL.
                    ' Reordering these blocks would change which flag stands for which table.
                    If Exist(1, "NENA0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG02 = "
                    If Exist(1, "NENB0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG03 = "
                    If Exist(1, "NENB2",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    ' From FLG04 on the pattern is unchanged; only the table name passed to Exist
                    ' differs.
                    sSql += "      ,FLG04 = "
                    If Exist(1, "NENC0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG05 = "
                    If Exist(1, "NEND0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG06 = "
                    If Exist(1, "NENE0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG07 = "
                    If Exist(1, "NENF0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG08 = "
                    If Exist(1, "NENG0",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG09 = "
                    If Exist(1, "NENB3",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG10 = "
                    If Exist(1, "NENE2",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG11 = "
                    If Exist(1, "NENE3",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG12 = "
                    ' FLG12 onward uses the longer table names. They are checked one by one in the
                    ' same way and add to the same counter.
                    If Exist(1, "NENC02",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG13 = "
                    If Exist(1, "NENC03",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG14 = "
                    If Exist(1, "NENC04",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG15 = "
                    If Exist(1, "NENF02",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG16 = "
                    If Exist(1, "NENF03",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG17 = "
                    If Exist(1, "NENF04",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG18 = "
                    If Exist(1, "NENB4",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG19 = "
                    If Exist(1, "NENC05",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG20 = "
                    If Exist(1, "NENF05",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    sSql += "      ,FLG21 = "
                    ' FLG21 is the last check, so after this block intTOTAL is between 0 and 21.
                    If Exist(1, "NENB02",
                             "HCD", "NENDO = '" & dr("NENDO") & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")
                             ) = True Then
                        sSql += "1"
                        intTOTAL = intTOTAL + 1
                    Else
                        sSql += "0"
                    End If
                    ' TOTAL is written back with the value read from the row, so it stays as
                    ' stored, while 削除後TOTAL receives the new count. For example, if Exist is True
                    ' only for NENA0, NENB0 and NENC0, then FLG01, FLG02 and FLG04 become 1 and
                    ' the other flags 0; 削除後TOTAL becomes 3, and TOTAL keeps its old value, such
                    ' as 5.
                    sSql += "      ,TOTAL = " & dr("TOTAL")
                    sSql += "      ,削除後TOTAL = " & intTOTAL
                    sSql += " WHERE NENDO = '" & dr("NENDO") & "'"
                    sSql += "   AND TCD   = " & dr("TCD")
                    sSql += "   AND HCD   = " & dr("HCD")
                    ' The WHERE matches the row just read, so each pass updates that single 月年有無表
                    ' row.
                    sSql += "   AND DIV   = " & dr("DIV")

                    ' Runs per row while the reader is open. Each Exist call in the row is made
                    ' before this UPDATE is sent.
                    db.ExecuteSql5(sSql, -1)
                Loop
            End If

            dr.Dispose()

        Catch ex As Exception
            ' The message is prefixed with NS削1, and the original exception is kept as
            ' InnerException.
            Throw New Exception("NS削1 " & ex.Message, ex)
        Finally
            ' Disconnects and disposes db whether the loop finished or failed.
            db.Disconnect()
            db.Dispose()
        End Try

        ' True means every selected row was rewritten. An empty selection also returns True.
        Return True
    End Function
    '********************************************************************************************
    '*　募集管理　ここまで
    '********************************************************************************************
End Class
End Namespace
