' Keeps monthly status rows with DIV 'G' in 状況F and in 状況県F through one ODBC connection, named
' kokuho, held in the db field. GSF作 turns SEL=1 rows of the SRTWKDSP work table into per-HCD rows
' of 状況F. GSK作 seeds a zeroed HCD=0 row in 状況県F. GSK件 copies the qualifying 状況F rows into the 状況WK
' work table, and GSK更 reads that table to keep or clear the flags in 状況県F. The other methods
' stamp the print time, copy a flag, or reset 状況県F flags. Each method streams a reader while
' sending updates through the same db object, then closes it in Finally, so GSK件 must run before
' GSK更 for the same TCD and month.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by every method. Each call connects to kokuho, then disconnects and disposes it in
    ''' its Finally block, so no connection is held between calls.
    ''' </summary>
    Dim db As New OdbcDbIf

    '-------------------------------------------------------------------------------
    '   月報内部作成
    '-------------------------------------------------------------------------------
    Function GSF作(ByVal g形式 As Integer) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSF作 = False

        Dim cc As New ClsCommon
        ' These are two month offsets read from WORK変数. Each TUKI value below is added to one of
        ' them to build a yyyyMM number.
        Dim 変数月用 As Long
        Dim 変数月 As Long

        変数月用 = cc.Refer("WORK変数", "和暦西暦変数月用", "", "")
        変数月 = cc.Refer("WORK変数", "和暦西暦変数月", "", "")

        Try

            '取り込まれをSELECT
            SqlString = ""
            SqlString += " SELECT * FROM SRTWKDSP"
            ' Only rows marked SEL=1 with YMKIND '1' become status rows. Their TUKI is a number
            ' that gets added to an offset, not a date.
            SqlString += "  WHERE SEL=1 AND YMKIND='1'"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)
            ' With no marked rows nothing is written, and the method still returns True.
            If dr.HasRows Then

                '登録データ作成
                While dr.Read

                    Dim YM As DateTime = DateTime.MinValue

                    ' TUKI values of 2104 or more take the 変数月用 offset, and smaller ones take 変数月.
                    ' The sum is formatted with "0000/00" and "/01" is appended, so a sum of
                    ' 202307 becomes "2023/07/01", the first of that month. A sum that does not
                    ' form a valid year and month makes DateTime.Parse throw, and the Catch then
                    ' ends the whole run.
                    If Long.Parse(dr("TUKI")) >= 2104 Then
                        YM = DateTime.Parse((変数月用 + Long.Parse(dr("TUKI"))).ToString("0000/00") + "/01")
                    Else
                        YM = DateTime.Parse((変数月 + Long.Parse(dr("TUKI"))).ToString("0000/00") + "/01")
                    End If

                    '該当の集計年月のレコードを更新
                    SqlString = ""
                    ' This is an upsert. It first tries to update the existing G row for this TCD,
                    ' HCD and month. The key columns in SET repeat the WHERE values, so only the
                    ' flags and timestamps actually change.
                    SqlString += "UPDATE 状況F"
                    SqlString += "   SET NENDO = Null"
                    ' YM is written into the SQL in its default string form for the current
                    ' culture. The database must therefore accept that text as a TUKI value, both
                    ' here and in the WHERE clause.
                    SqlString += "      ,TUKI  = '" & YM & "'"
                    SqlString += "      ,TCD   = " & dr("TCD")
                    SqlString += "      ,HCD   = " & dr("HCD")
                    SqlString += "      ,DIV   = 'G'"
                    ' 前処理F, 画面F, 更新F and ﾁｪｯｸF are forced to 1, while ﾁｪｯｸ未F and 集計F are forced to
                    ' 0. Only 印刷F, ﾌﾛｯﾋﾟｨF and 完了F follow g形式.
                    SqlString += "      ,前処理F = 1"
                    SqlString += "      ,画面F   = 1"
                    SqlString += "      ,更新F   = 1"
                    SqlString += "      ,ﾁｪｯｸF   = 1"
                    SqlString += "      ,ﾁｪｯｸ未F = 0"
                    SqlString += "      ,印刷F   = " & g形式
                    SqlString += "      ,集計F   = 0"
                    SqlString += "      ,ﾌﾛｯﾋﾟｨF = " & g形式
                    SqlString += "      ,完了F   = " & g形式
                    SqlString += "      ,ﾁｪｯｸ日付 = "
                    ' Only when g形式 is 1 do the check and print dates get today's date and the
                    ' times get the current time. Any other value writes Null, so g形式 = 0 leaves a
                    ' row with 完了F 0 and no timestamps.
                    If g形式 = 1 Then
                        SqlString += "'" & DateTime.Today & "'"
                    Else
                        SqlString += "Null"
                    End If
                    SqlString += "      ,ﾁｪｯｸ時間 = "
                    If g形式 = 1 Then
                        SqlString += "'" & DateTime.Now.ToLongTimeString & "'"
                    Else
                        SqlString += "Null"
                    End If
                    SqlString += "      ,印刷日付 = "
                    If g形式 = 1 Then
                        SqlString += "'" & DateTime.Today & "'"
                    Else
                        SqlString += "Null"
                    End If
                    SqlString += "      ,印刷時間 = "
                    If g形式 = 1 Then
                        SqlString += "'" & DateTime.Now.ToLongTimeString & "'"
                    Else
                        SqlString += "Null"
                    End If
                    ' The report date and time are cleared on every pass, whatever g形式 is.
                    SqlString += "      ,報告日付 = Null"
                    SqlString += "      ,報告時間 = Null"
                    SqlString += " WHERE TCD  = " & dr("TCD")
                    SqlString += "   AND HCD  = " & dr("HCD")
                    SqlString += "   AND TUKI = '" & YM & "'"
                    SqlString += "   AND DIV  = 'G'"

                    ' A result of 0 from ExecuteSql5 is taken to mean no row matched, and the row
                    ' is inserted instead. The inserted values mirror the SET list above, so both
                    ' paths leave the same state.
                    If db.ExecuteSql5(SqlString, -1) = 0 Then

                        SqlString = ""
                        SqlString += "INSERT INTO 状況F"
                        SqlString += "  ("
                        SqlString += "   NENDO"
                        SqlString += "  ,TUKI"
                        SqlString += "  ,TCD"
                        SqlString += "  ,HCD"
                        SqlString += "  ,DIV"
                        SqlString += "  ,前処理F"
                        SqlString += "  ,画面F"
                        SqlString += "  ,更新F"
                        SqlString += "  ,ﾁｪｯｸF"
                        SqlString += "  ,ﾁｪｯｸ未F"
                        SqlString += "  ,印刷F"
                        SqlString += "  ,集計F"
                        SqlString += "  ,ﾌﾛｯﾋﾟｨF"
                        SqlString += "  ,完了F"
                        SqlString += "  ,ﾁｪｯｸ日付"
                        SqlString += "  ,ﾁｪｯｸ時間"
                        SqlString += "  ,印刷日付"
                        SqlString += "  ,印刷時間"
                        SqlString += "  ,報告日付"
                        SqlString += "  ,報告時間"
                        SqlString += ") Values  ("
                        SqlString += "Null"
                        SqlString += ",'" & YM & "'"
                        SqlString += "," & dr("TCD")
                        SqlString += "," & dr("HCD")
                        SqlString += ",'G'"
                        SqlString += ",1"
                        SqlString += ",1"
                        SqlString += ",1"
                        SqlString += ",1"
                        SqlString += ",0"
                        SqlString += "," & g形式
                        SqlString += ",0"
                        SqlString += "," & g形式
                        SqlString += "," & g形式
                        SqlString += ","
                        If g形式 = 1 Then
                            SqlString += "'" & DateTime.Today & "'"
                        Else
                            SqlString += "Null"
                        End If
                        SqlString += ","
                        If g形式 = 1 Then
                            SqlString += "'" & DateTime.Now.ToLongTimeString & "'"
                        Else
                            SqlString += "Null"
                        End If
                        SqlString += ","
                        If g形式 = 1 Then
                            SqlString += "'" & DateTime.Today & "'"
                        Else
                            SqlString += "Null"
                        End If
                        SqlString += ","
                        If g形式 = 1 Then
                            SqlString += "'" & DateTime.Now.ToLongTimeString & "'"
                        Else
                            SqlString += "Null"
                        End If
                        SqlString += ",Null"
                        SqlString += ",Null"
                        SqlString += ")"
                        db.ExecuteSql5(SqlString, -1)
                    End If
                End While

            End If

            dr.Dispose()

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. The Finally block still closes db.
            Throw New Exception("GSF作 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        ' Callers only ever receive True. Any failure reaches them as the wrapped exception thrown
        ' from the Catch.
        Return True

    End Function


    '-------------------------------------------------------------------------------
    '   月報内部クリア
    '-------------------------------------------------------------------------------
    Function GSKCL(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSKCL = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""

            ' This joins the 状況県F rows for this TCD and month with the 報告マスタ rows of the same TCD
            ' whose HCD equals gHCD. t1.HCD itself is not filtered, so 状況県F rows of every HCD for
            ' that TCD and month can come back.
            SqlString += " SELECT t1.*,t2.G_ADD"
            SqlString += "  FROM 状況県F As t1"
            SqlString += "      ,報告マスタ As t2"
            SqlString += " WHERE t1.TUKI = '" & gTUKI & "'"
            SqlString += "   AND t1.TCD   = " & gTCD
            SqlString += "   AND t1.DIV  = 'G'"
            SqlString += "   AND t1.TCD = t2.TCD"
            SqlString += "   AND t2.HCD  = " & gHCD

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)

            If dr.HasRows Then

                While dr.Read

                    ' A row is reset only when the master row's G_ADD is 1; any other value leaves
                    ' it untouched. The reset targets the row's own TUKI, TCD and HCD, so rows
                    ' whose HCD differs from gHCD are cleared as well.
                    If dr("G_ADD") = 1 Then

                        SqlString = ""
                        SqlString += "UPDATE 状況県F"
                        ' Every flag and every check and print timestamp returns to the values
                        ' GSK作 inserts: all 0 and Null.
                        SqlString += "   SET 保険者F = 0"
                        SqlString += "      ,ﾁｪｯｸF   = 0"
                        SqlString += "      ,ﾁｪｯｸ未F = 0"
                        SqlString += "      ,集計F   = 0"
                        SqlString += "      ,印刷F   = 0"
                        SqlString += "      ,ﾌﾛｯﾋﾟｨF = 0"
                        SqlString += "      ,完了F   = 0"
                        SqlString += "      ,ﾁｪｯｸ日付 = Null"
                        SqlString += "      ,ﾁｪｯｸ時間 = Null"
                        SqlString += "      ,印刷日付 = Null"
                        SqlString += "      ,印刷時間 = Null"
                        SqlString += " WHERE TUKI = '" & dr("TUKI") & "'"
                        SqlString += "   AND TCD   = " & dr("TCD")
                        SqlString += "   AND HCD   = " & dr("HCD")
                        SqlString += "   AND DIV   = 'G'"
                        db.ExecuteSql5(SqlString, -1)

                    End If

                End While

            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSKCL " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   月報内部クリア（県単位）
    '-------------------------------------------------------------------------------
    Function GSKCLF(ByVal gTCD As Integer) As Boolean
        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing
        GSKCLF = False
        Dim cc As New ClsCommon
        Try
            db.Connect("kokuho")
            SqlString = ""
            ' This selects this TCD's G rows in 状況県F whose month matches a SEL=1 row of SRTWKDSP.
            ' TO_NUMBER turns the work table's TCD into a number so it can be compared with the
            ' numeric TCD. TUKI is compared with the work table's 年月 column directly.
            SqlString += " SELECT t1.*,t2.SEL"
            SqlString += "  FROM 状況県F  As t1"
            SqlString += "      ,SRTWKDSP As t2"
            SqlString += " WHERE t1.TCD  = " & gTCD
            SqlString += "   AND t1.TCD  = TO_NUMBER(t2.TCD,'99')"
            SqlString += "   AND t1.TUKI = t2.年月"
            SqlString += "   AND t1.DIV  = 'G'"
            SqlString += "   AND t2.SEL  = 1"
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows Then
                While dr.Read
                    SqlString = ""
                    SqlString += "UPDATE 状況県F"
                    SqlString += "   SET 保険者F = 0"
                    SqlString += "      ,ﾁｪｯｸF   = 0"
                    SqlString += "      ,ﾁｪｯｸ未F = 0"
                    SqlString += "      ,集計F   = 0"
                    SqlString += "      ,印刷F   = 0"
                    SqlString += "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SqlString += "      ,完了F   = 0"
                    SqlString += "      ,ﾁｪｯｸ日付 = Null"
                    SqlString += "      ,ﾁｪｯｸ時間 = Null"
                    SqlString += "      ,印刷日付 = Null"
                    SqlString += "      ,印刷時間 = Null"
                    ' The WHERE clause has no HCD, so one update clears every HCD row of this TCD
                    ' and month. When several rows match, the same reset simply runs again.
                    SqlString += " WHERE TCD  = " & dr("TCD")
                    SqlString += "   AND TUKI = '" & dr("TUKI") & "'"
                    SqlString += "   AND DIV  = 'G'"
                    db.ExecuteSql5(SqlString, -1)
                End While
            End If
            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("GSKCLF " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    '-------------------------------------------------------------------------------
    '   月報集計(県全体)
    '-------------------------------------------------------------------------------
    Function GSK印(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSK印 = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""

            ' Only the HCD=0 summary row for this TCD and month is selected. If GSK作 has not
            ' created that row yet, nothing is stamped.
            SqlString += " SELECT t1.*"
            SqlString += "  FROM 状況県F  As t1"
            SqlString += " WHERE t1.TCD  = " & gTCD
            SqlString += "   AND t1.HCD  = 0"
            SqlString += "   AND t1.TUKI = '" & gTUKI & "'"
            SqlString += "   AND t1.DIV  = 'G'"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows Then
                While dr.Read

                    SqlString = ""

                    SqlString += "UPDATE 状況県F"
                    ' The print date and time are overwritten with today and the current time as
                    ' text, replacing any earlier stamp.
                    SqlString += "   SET 印刷日付 = '" & DateTime.Today & "'"
                    SqlString += "      ,印刷時間 = '" & DateTime.Now.ToLongTimeString & "'"
                    SqlString += " WHERE TCD  = " & dr("TCD")
                    SqlString += "   AND HCD  = 0"
                    SqlString += "   AND TUKI = '" & dr("TUKI") & "'"
                    SqlString += "   AND DIV  = 'G'"
                    db.ExecuteSql5(SqlString, -1)

                End While
            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSK印 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   月報集計(県全体)
    '-------------------------------------------------------------------------------
    Function GSK完(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSK完 = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""

            SqlString += " SELECT t1.*"
            SqlString += "  FROM 状況県F  As t1"
            SqlString += " WHERE t1.TCD  = " & gTCD
            ' Like GSK印, this works only on the HCD=0 summary row that GSK作 inserts.
            SqlString += "   AND t1.HCD  = 0"
            SqlString += "   AND t1.TUKI = '" & gTUKI & "'"
            SqlString += "   AND t1.DIV  = 'G'"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows Then
                While dr.Read

                    SqlString = ""

                    SqlString += "UPDATE 状況県F"
                    ' 完了F is copied from the same row's ﾌﾛｯﾋﾟｨF. A row with ﾌﾛｯﾋﾟｨF 1 becomes
                    ' complete, and 0 clears completion.
                    SqlString += "   SET 完了F = " & dr("ﾌﾛｯﾋﾟｨF")
                    SqlString += " WHERE TCD  = " & dr("TCD")
                    SqlString += "   AND HCD  = 0"
                    SqlString += "   AND TUKI = '" & dr("TUKI") & "'"
                    SqlString += "   AND DIV  = 'G'"
                    db.ExecuteSql5(SqlString, -1)

                End While
            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSK完 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   月報集計(件数)
    '-------------------------------------------------------------------------------
    Function GSK件(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSK件 = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""

            ' This takes the month's G rows for this TCD with HCD from 1 to 887 inclusive, so HCD
            ' 0 is left out, and keeps only rows whose 報告マスタ G_ADD is non-zero. A row with no
            ' master entry yields Null, fails the <> 0 test and is dropped.
            SqlString += " SELECT t1.*"
            SqlString += "  FROM 状況F       As t1"
            SqlString += " WHERE t1.TUKI = '" & gTUKI & "'"
            SqlString += "   AND t1.TCD  = " & gTCD
            SqlString += "   AND t1.HCD  between 1 and 887 "
            SqlString += "   AND t1.DIV  = 'G'"
            SqlString += "   AND (SELECT G_ADD FROM 報告マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)<>0"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)

            If dr.HasRows Then

                ' 状況WK is emptied completely, not just for this TCD and month, and only when at
                ' least one row was found. With no rows, the earlier contents stay in place for
                ' GSK更 to read.
                SqlString = ""
                SqlString += "DELETE FROM 状況WK"
                db.ExecuteSql5(SqlString, -1)

                While dr.Read

                    SqlString = ""

                    SqlString += "INSERT INTO 状況WK ("
                    SqlString += " NENDO"
                    SqlString += ",TUKI"
                    SqlString += ",TCD"
                    SqlString += ",HCD"
                    SqlString += ",印刷F"
                    SqlString += ") Values  ("

                    ' NENDO and TUKI may be Null and are quoted otherwise. TCD, HCD and 印刷F are
                    ' written unquoted, as numbers.
                    If IsDBNull(dr("NENDO")) Then
                        SqlString += "Null"
                    Else
                        SqlString += " '" & dr("NENDO") & "'"
                    End If

                    If IsDBNull(dr("TUKI")) Then
                        SqlString += ",Null"
                    Else
                        SqlString += ",'" & dr("TUKI") & "'"
                    End If

                    SqlString += "," & dr("TCD")
                    SqlString += "," & dr("HCD")
                    SqlString += "," & dr("印刷F")
                    SqlString += ")"

                    db.ExecuteSql5(SqlString, -1)

                End While

            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSK件 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   月報集計(更新)
    '-------------------------------------------------------------------------------
    Function GSK更(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSK更 = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""
            ' This walks every G row of 状況県F for this TCD and month, including the HCD=0 row from
            ' GSK作, and builds one UPDATE per row.
            SqlString += " SELECT t1.*"
            SqlString += "  FROM 状況県F As t1"
            SqlString += " WHERE TUKI = '" & gTUKI & "'"
            SqlString += "   AND TCD  = " & gTCD
            SqlString += "   AND DIV  = 'G'"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows Then
                While dr.Read

                    ' 完了 stays 0 unless the 保険者F test below succeeds, and it then decides every
                    ' column after 集計F.
                    Dim 完了 As Integer = 0

                    SqlString = ""
                    SqlString += "UPDATE 状況県F"

                    SqlString += "   SET 保険者F = "
                    ' The 状況F condition includes TUKI, so only a 'G' row for this TCD in the same
                    ' month satisfies it. 保険者F becomes 1 only when this first Exist call is true and the
                    ' second is false, and 完了 records that case for the columns after it.
                    If Exist(1, "状況F", "TUKI", "TUKI = '" & dr("TUKI") & "' And TCD=" & dr("TCD") & " And DIV='G'") Then
                        If Exist(1, "状況WK", "印刷F", "TUKI = '" & dr("TUKI") & "' And TCD=" & dr("TCD") & " AND 印刷F=0") Then
                            SqlString += "0"
                        Else
                            SqlString += "1"
                            完了 = 1
                        End If
                    Else
                        SqlString += "0"
                    End If

                    ' 集計F repeats the 保険者F test with the same arguments, against tables this loop
                    ' never writes, so the two flags end up equal. For example, if 状況WK holds any
                    ' row of this TCD and month with 印刷F = 0, both become 0.
                    SqlString += "      ,集計F = "
                    If Exist(1, "状況F", "TUKI", "TUKI = '" & dr("TUKI") & "' And TCD=" & dr("TCD") & " And DIV='G'") Then
                        If Exist(1, "状況WK", "印刷F", "TUKI = '" & dr("TUKI") & "' And TCD=" & dr("TCD") & " AND 印刷F=0") Then
                            SqlString += "0"
                        Else
                            SqlString += "1"
                        End If
                    Else
                        SqlString += "0"
                    End If

                    SqlString += "      ,ﾁｪｯｸF = "
                    ' When 完了 is 0 the flag resets to 0. When 完了 is 1 it is written back with the
                    ' value just read, so the row keeps its state; the same rule applies to the
                    ' four flags that follow.
                    If 完了 = 0 Then
                        SqlString += "0"
                    Else
                        SqlString &= dr("ﾁｪｯｸF")
                    End If

                    SqlString += "      ,ﾁｪｯｸ未F ="
                    If 完了 = 0 Then
                        SqlString += "0"
                    Else
                        SqlString &= dr("ﾁｪｯｸ未F")
                    End If

                    SqlString += "      ,印刷F   = "
                    If 完了 = 0 Then
                        SqlString += "0"
                    Else
                        SqlString &= dr("印刷F")
                    End If

                    SqlString += "      ,ﾌﾛｯﾋﾟｨF = "
                    If 完了 = 0 Then
                        SqlString += "0"
                    Else
                        SqlString &= dr("ﾌﾛｯﾋﾟｨF")
                    End If

                    SqlString += "      ,完了F   = "
                    If 完了 = 0 Then
                        SqlString += "0"
                    Else
                        SqlString &= dr("完了F")
                    End If

                    ' The dates follow the same rule. A non-null value is written back through
                    ' ToString, so its text form must be one the database accepts.
                    If 完了 = 0 Then
                        SqlString += "      ,ﾁｪｯｸ日付 = Null"
                    Else
                        If IsDBNull(dr("ﾁｪｯｸ日付")) = False Then
                            SqlString += "      ,ﾁｪｯｸ日付 = '" & dr("ﾁｪｯｸ日付").ToString & "'"
                        Else
                            SqlString += "      ,ﾁｪｯｸ日付 = Null"
                        End If
                    End If

                    If 完了 = 0 Then
                        SqlString += "      ,ﾁｪｯｸ時間 = Null"
                    Else
                        If IsDBNull(dr("ﾁｪｯｸ時間")) = False Then
                            SqlString += "      ,ﾁｪｯｸ時間 = '" & dr("ﾁｪｯｸ時間").ToString & "'"
                        Else
                            SqlString += "      ,ﾁｪｯｸ時間 = Null"
                        End If
                    End If

                    If 完了 = 0 Then
                        SqlString += "      ,印刷日付 = Null"
                    Else
                        If IsDBNull(dr("印刷日付")) = False Then
                            SqlString += "      ,印刷日付 = '" & dr("印刷日付").ToString & "'"
                        Else
                            SqlString += "      ,印刷日付 = Null"
                        End If
                    End If

                    If 完了 = 0 Then
                        SqlString += "      ,印刷時間 = Null"
                    Else
                        If IsDBNull(dr("印刷時間")) = False Then
                            SqlString += "      ,印刷時間 = '" & dr("印刷時間").ToString & "'"
                        Else
                            SqlString += "      ,印刷時間 = Null"
                        End If
                    End If

                    ' HCD comes from the row itself, so each 状況県F row is updated on its own, with
                    ' its own flags.
                    SqlString += " WHERE TCD  = " & dr("TCD")
                    SqlString += "   AND HCD  = " & dr("HCD")
                    SqlString += "   AND TUKI = '" & dr("TUKI") & "'"
                    SqlString += "   AND DIV  = 'G'"
                    db.ExecuteSql5(SqlString, -1)

                End While
            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSK更 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   月報集計(作成)
    '-------------------------------------------------------------------------------
    Function GSK作(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean

        Dim SqlString As String = ""
        Dim dr As OdbcDataReader = Nothing

        GSK作 = False

        '---[旧]関数-------------------------------------------------------
        Dim cc As New ClsCommon
        '------------------------------------------------------------------

        Try

            SqlString = ""
            ' This picks the 都道府県ﾏｽﾀ row for this TCD only when 状況県F has no G row of any HCD for
            ' the month. A second call for the same TCD and month therefore inserts nothing.
            SqlString += " SELECT * FROM 都道府県ﾏｽﾀ as t1"
            SqlString += "  WHERE TCD=" & gTCD
            SqlString += "    AND NOT EXISTS(SELECT TCD FROM 状況県F WHERE TUKI='" & gTUKI & "' AND TCD=t1.TCD AND DIV='G')"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows Then

                While dr.Read

                    SqlString = ""
                    SqlString += "INSERT INTO 状況県F"
                    SqlString += "  ("
                    SqlString += "   NENDO"
                    SqlString += "  ,TUKI"
                    SqlString += "  ,TCD"
                    SqlString += "  ,HCD"
                    SqlString += "  ,DIV"
                    SqlString += "  ,保険者F"
                    SqlString += "  ,ﾁｪｯｸF"
                    SqlString += "  ,ﾁｪｯｸ未F"
                    SqlString += "  ,集計F"
                    SqlString += "  ,印刷F"
                    SqlString += "  ,ﾌﾛｯﾋﾟｨF"
                    SqlString += "  ,完了F"
                    SqlString += "  ,ﾁｪｯｸ日付"
                    SqlString += "  ,ﾁｪｯｸ時間"
                    SqlString += "  ,印刷日付"
                    SqlString += "  ,印刷時間"
                    SqlString += ") Values  ("
                    ' This inserts the HCD=0 summary row with NENDO Null, every flag 0 and every
                    ' date Null, which is the same state GSKCL and GSKCLF reset rows to.
                    SqlString += "Null"
                    SqlString += ",'" & gTUKI & "'"
                    SqlString += "," & dr("TCD")
                    SqlString += ",0"
                    SqlString += ",'G'"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",0"
                    SqlString += ",Null"
                    SqlString += ",Null"
                    SqlString += ",Null"
                    SqlString += ",Null"
                    SqlString += ")"
                    db.ExecuteSql5(SqlString, -1)

                End While

            End If

            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("GSK作 " & ex.Message, ex)

        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True

    End Function

End Class
End Namespace
