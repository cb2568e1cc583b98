' Keeps status rows in the 状況F, 状況県F and 状況WK tables of the "kokuho" ODBC source up to date, using
' the page's shared db object. Each function follows the same shape: connect, open a reader with a
' SELECT, issue one UPDATE or INSERT per row read through db.ExecuteSql5, then disconnect and
' dispose db in Finally. NSK件 rebuilds 状況WK from 状況F, and NSK更 reads 状況WK back through Exist, so
' NSK更's 印刷F test sees whatever NSK件 last wrote for that year and TCD. All SQL text is built by
' concatenation, and Option Strict Off lets reader values and dates turn into text or Date
' implicitly. Each function returns True or throws an Exception whose message starts with the
' function name.
Option Strict Off

Imports System.Data.Odbc

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

#Region "NSF作"
    ''' <summary>
    ''' 状況Fの作成
    ''' </summary>
    Public Function NSF作(ByVal g形式 As Integer) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim com As New ClsCommon

        ' Both year offsets are read through ClsCommon.Refer from the WORK変数 settings before the
        ' Try block. If CLng fails here, db is neither connected nor disposed.
        Dim ws和暦西暦変換変数 As Long = CLng(com.Refer("WORK変数", "和暦西暦変換変数", "", ""))
        Dim ws和暦西暦変数年 As Long = CLng(com.Refer("WORK変数", "和暦西暦変数年", "", ""))

        '初期処理
        Try
            SqlStr = ""
            SqlStr &= " SELECT * FROM SRTWKDSP"
            ' Only SRTWKDSP rows with SEL=1 and YMKIND '2' are processed; an empty result leaves
            ' 状況F untouched.
            SqlStr &= "  WHERE SEL=1 AND YMKIND='2'"
            db.Connect("kokuho")
            ' The reader stays open while ExecuteSql5 runs the per-row statements on the same db
            ' object.
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read
                    Dim wdATE As DateTime = DateTime.MinValue
                    ' NENDO is parsed as an integer and picks the offset: 20 and above adds
                    ' ws和暦西暦変換変数, lower values add ws和暦西暦変数年. For example, NENDO 5 gives ws和暦西暦変数年
                    ' + 5, padded to four digits and parsed as 1 January of that year. A blank or
                    ' non-numeric NENDO throws and ends the whole loop through the Catch.
                    If Integer.Parse(dbRED("NENDO")) >= 20 Then
                        wdATE = DateTime.Parse((ws和暦西暦変換変数 + Integer.Parse(dbRED("NENDO"))).ToString("0000") & "/01/01")
                    Else
                        wdATE = DateTime.Parse((ws和暦西暦変数年 + Integer.Parse(dbRED("NENDO"))).ToString("0000") & "/01/01")
                    End If
                    SqlStr = ""
                    SqlStr &= "UPDATE 状況F"
                    ' wdATE is embedded as its culture-dependent default text. The WHERE clause
                    ' and the INSERT use the same conversion, so the key written and the key
                    ' matched agree.
                    SqlStr &= "   SET NENDO = '" & wdATE & "'"
                    SqlStr &= "      ,TUKI  = Null"
                    ' Here TCD is the TCD of the SRTWKDSP row, as in the WHERE clause and the
                    ' INSERT below.
                    SqlStr &= "      ,TCD   = " & Integer.Parse(dbRED("TCD"))
                    SqlStr &= "      ,HCD   = " & dbRED("HCD")
                    SqlStr &= "      ,DIV   = 'N'"
                    SqlStr &= "      ,前処理F = 1"
                    SqlStr &= "      ,画面F   = 1"
                    SqlStr &= "      ,更新F   = 1"
                    SqlStr &= "      ,ﾁｪｯｸF   = 1"
                    SqlStr &= "      ,ﾁｪｯｸ未F = 0"
                    SqlStr &= "      ,印刷F   = "
                    ' g形式 = 1 sets 印刷F, ﾌﾛｯﾋﾟｨF and 完了F to 1 and stamps today's date and the
                    ' current time into both the check and print columns. Any other value writes 0
                    ' and Null there instead.
                    If g形式 = 1 Then
                        SqlStr &= "1"
                    Else
                        SqlStr &= "0"
                    End If
                    SqlStr &= "      ,集計F   = 0"
                    SqlStr &= "      ,ﾌﾛｯﾋﾟｨF = "
                    If g形式 = 1 Then
                        SqlStr &= "1"
                    Else
                        SqlStr &= "0"
                    End If
                    SqlStr &= "      ,完了F   = "
                    If g形式 = 1 Then
                        SqlStr &= "1"
                    Else
                        SqlStr &= "0"
                    End If
                    SqlStr &= "      ,ﾁｪｯｸ日付 = "
                    If g形式 = 1 Then
                        SqlStr &= "'" & System.DateTime.Today & "'"
                    Else
                        SqlStr &= "Null"
                    End If
                    SqlStr &= "      ,ﾁｪｯｸ時間 = "
                    If g形式 = 1 Then
                        SqlStr &= "'" & System.DateTime.Now.ToLongTimeString & "'"
                    Else
                        SqlStr &= "Null"
                    End If
                    SqlStr &= "      ,印刷日付 = "
                    If g形式 = 1 Then
                        SqlStr &= "'" & System.DateTime.Today & "'"
                    Else
                        SqlStr &= "Null"
                    End If
                    SqlStr &= "      ,印刷時間 = "
                    If g形式 = 1 Then
                        SqlStr &= "'" & System.DateTime.Now.ToLongTimeString & "'"
                    Else
                        SqlStr &= "Null"
                    End If
                    ' Report date and time are always cleared, whatever g形式 is.
                    SqlStr &= "      ,報告日付 = Null"
                    SqlStr &= "      ,報告時間 = Null"
                    ' The row key is NENDO, TCD, HCD and DIV 'N'. The SET list above rewrites the
                    ' key columns with the same values they are matched on.
                    SqlStr &= " WHERE NENDO = '" & wdATE & "'"
                    SqlStr &= "   AND TCD  = " & Integer.Parse(dbRED("TCD"))
                    SqlStr &= "   AND HCD  = " & Integer.Parse(dbRED("HCD"))
                    SqlStr &= "   AND DIV  = 'N'"
                    ' A zero result from ExecuteSql5 for the UPDATE is taken as no existing row.
                    ' It leads to an INSERT with the same values, so each SRTWKDSP row ends with
                    ' exactly one attempt to create or refresh its 状況F row.
                    If db.ExecuteSql5(SqlStr, -1) = 0 Then
                        SqlStr = ""
                        SqlStr &= "INSERT INTO 状況F"
                        SqlStr &= "  ("
                        SqlStr &= "   NENDO"
                        SqlStr &= "  ,TUKI"
                        SqlStr &= "  ,TCD"
                        SqlStr &= "  ,HCD"
                        SqlStr &= "  ,DIV"
                        SqlStr &= "  ,前処理F"
                        SqlStr &= "  ,画面F"
                        SqlStr &= "  ,更新F"
                        SqlStr &= "  ,ﾁｪｯｸF"
                        SqlStr &= "  ,ﾁｪｯｸ未F"
                        SqlStr &= "  ,印刷F"
                        SqlStr &= "  ,集計F"
                        SqlStr &= "  ,ﾌﾛｯﾋﾟｨF"
                        SqlStr &= "  ,完了F"
                        SqlStr &= "  ,ﾁｪｯｸ日付"
                        SqlStr &= "  ,ﾁｪｯｸ時間"
                        SqlStr &= "  ,印刷日付"
                        SqlStr &= "  ,印刷時間"
                        SqlStr &= "  ,報告日付"
                        SqlStr &= "  ,報告時間"
                        SqlStr &= ") Values  ("
                        ' Values follow the column list above position by position, so adding a
                        ' column means adding its value at the same position in both lists.
                        SqlStr &= "'" & wdATE & "'"
                        SqlStr &= ",Null"
                        SqlStr &= "," & Integer.Parse(dbRED("TCD"))
                        SqlStr &= "," & Integer.Parse(dbRED("HCD"))
                        SqlStr &= ",'N'"
                        SqlStr &= ",1"
                        SqlStr &= ",1"
                        SqlStr &= ",1"
                        SqlStr &= ",1"
                        SqlStr &= ",0"
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "1"
                        Else
                            SqlStr &= "0"
                        End If
                        SqlStr &= ",0"
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "1"
                        Else
                            SqlStr &= "0"
                        End If
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "1"
                        Else
                            SqlStr &= "0"
                        End If
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "'" & System.DateTime.Today & "'"
                        Else
                            SqlStr &= "Null"
                        End If
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "'" & System.DateTime.Now.ToLongTimeString & "'"
                        Else
                            SqlStr &= "Null"
                        End If
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "'" & System.DateTime.Today & "'"
                        Else
                            SqlStr &= "Null"
                        End If
                        SqlStr &= ","
                        If g形式 = 1 Then
                            SqlStr &= "'" & System.DateTime.Now.ToLongTimeString & "'"
                        Else
                            SqlStr &= "Null"
                        End If
                        SqlStr &= ",Null"
                        SqlStr &= ",Null"
                        SqlStr &= ")"
                        db.ExecuteSql5(SqlStr, -1)
                    End If
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            ' Any failure, parse errors included, is rethrown with the function name prefixed and
            ' the original kept as InnerException. Rows already written before the failure are not
            ' undone by this code.
            Throw New Exception("NSF作 " & ex.Message, ex)
        Finally
            ' Disconnect and Dispose run on success and failure alike, so every call ends with db
            ' disposed.
            db.Disconnect()
            db.Dispose()
        End Try
        ' The result is True whenever no exception escapes; failures surface only as exceptions,
        ' never as False.
        Return True
    End Function
#End Region


#Region "初期処理　【状況管理県FをCLEAR】"
    ''' <summary>
    ''' 状況管理県FをCLEAR
    ''' </summary>
    Public Function NSKCL(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gNENDO As Date) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim com As New ClsCommon

        '初期処理
        Try
            SqlStr = ""
            ' The join has no HCD condition between the tables. Every 状況県F row of this year and
            ' TCD pairs with the 報告マスタ row of that TCD whose HCD is gHCD, and N_ADD comes from
            ' that master row. With no such master row, nothing is returned and nothing is
            ' cleared.
            SqlStr &= " SELECT t1.*,t2.N_ADD"
            SqlStr &= "  FROM 状況県F As t1"
            SqlStr &= "      ,報告マスタ As t2"
            SqlStr &= " WHERE t1.NENDO = '" & gNENDO & "'"
            SqlStr &= "   AND t1.TCD   = " & gTCD
            SqlStr &= "   AND t1.DIV  = 'N'"
            SqlStr &= "   AND t1.TCD = t2.TCD"
            SqlStr &= "   AND t2.HCD  = " & gHCD
            db.Connect("kokuho")
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read

                    ' When that master row's N_ADD is 1, the 状況県F row is reset: all status flags
                    ' become 0 and the check and print dates and times become Null. Any other
                    ' N_ADD leaves the row as it is.
                    If dbRED("N_ADD") = 1 Then
                        SqlStr = ""
                        SqlStr &= "UPDATE 状況県F"
                        SqlStr &= "   SET 保険者F = 0"
                        SqlStr &= "      ,ﾁｪｯｸF   = 0"
                        SqlStr &= "      ,ﾁｪｯｸ未F = 0"
                        SqlStr &= "      ,集計F   = 0"
                        SqlStr &= "      ,印刷F   = 0"
                        SqlStr &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                        SqlStr &= "      ,完了F   = 0"
                        SqlStr &= "      ,ﾁｪｯｸ日付 = Null"
                        SqlStr &= "      ,ﾁｪｯｸ時間 = Null"
                        SqlStr &= "      ,印刷日付 = Null"
                        SqlStr &= "      ,印刷時間 = Null"
                        ' The key comes from the 状況県F columns read, including the row's own HCD,
                        ' so each matching row is reset individually.
                        SqlStr &= " WHERE NENDO = '" & dbRED("NENDO") & "'"
                        SqlStr &= "   AND TCD   = " & dbRED("TCD")
                        SqlStr &= "   AND HCD   = " & dbRED("HCD")
                        SqlStr &= "   AND DIV   = 'N'"
                        db.ExecuteSql5(SqlStr, -1)
                    End If
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSKCL " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function
#End Region

#Region "初期処理　【状況管理県Fをclear】"
    ''' <summary>
    ''' 状況管理県Fをclear
    ''' </summary>
    Public Function NSKCLF(ByVal gTCD As Integer) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim com As New ClsCommon

        '初期処理
        Try
            db.Connect("kokuho")
            SqlStr = ""
            SqlStr &= " SELECT t1.*,t2.SEL"
            SqlStr &= "  FROM 状況県F  As t1"
            SqlStr &= "      ,SRTWKDSP As t2"
            ' Links 状況県F to the SRTWKDSP rows with SEL=1 by year and by TCD. The text TCD of
            ' SRTWKDSP is converted with TO_NUMBER and a two-digit mask before comparing.
            SqlStr &= " WHERE t1.NENDO = t2.年度"
            SqlStr &= "   AND t1.TCD  = " & gTCD
            SqlStr &= "   AND t1.TCD  = TO_NUMBER(t2.TCD,'99')"
            SqlStr &= "   AND t1.DIV  = 'N'"
            SqlStr &= "   AND t2.SEL  = 1"
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read
                    SqlStr = ""
                    SqlStr &= "UPDATE 状況県F"
                    SqlStr &= "   SET 保険者F = 0"
                    SqlStr &= "      ,ﾁｪｯｸF   = 0"
                    SqlStr &= "      ,ﾁｪｯｸ未F = 0"
                    SqlStr &= "      ,集計F   = 0"
                    SqlStr &= "      ,印刷F   = 0"
                    SqlStr &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SqlStr &= "      ,完了F   = 0"
                    SqlStr &= "      ,ﾁｪｯｸ日付 = Null"
                    SqlStr &= "      ,ﾁｪｯｸ時間 = Null"
                    SqlStr &= "      ,印刷日付 = Null"
                    SqlStr &= "      ,印刷時間 = Null"
                    ' The UPDATE key has no HCD, so the first matching row resets every 状況県F row
                    ' of that year and TCD. Further rows with the same year and TCD repeat the
                    ' same reset with no further effect.
                    SqlStr &= " WHERE NENDO = '" & dbRED("NENDO") & "'"
                    SqlStr &= "   AND TCD  = " & dbRED("TCD")
                    SqlStr &= "   AND DIV  = 'N'"
                    db.ExecuteSql5(SqlStr, -1)
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSKCLF " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
#End Region

#Region "NSK印"
    ''' <summary>
    ''' 状況管理県Fの印刷日付時間を更新する
    ''' </summary>
    Public Function NSK印(ByVal gTCD As Integer, ByVal gNENDO As Date) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim com As New ClsCommon

        '初期処理
        Try
            SqlStr = ""
            SqlStr &= " SELECT t1.*"
            SqlStr &= "  FROM 状況県F  As t1"
            SqlStr &= " WHERE t1.NENDO = '" & gNENDO & "'"
            SqlStr &= "   AND t1.TCD   = " & gTCD
            ' Only the HCD 0 row of the year and TCD is stamped; rows with other HCD values keep
            ' their print date and time.
            SqlStr &= "   AND t1.HCD   = 0"
            SqlStr &= "   AND t1.DIV   = 'N'"
            db.Connect("kokuho")
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read
                    SqlStr = ""
                    SqlStr &= "UPDATE 状況県F"
                    ' Date and time come separately from Today and Now and are stored as
                    ' default-format text, the same way NSF作 writes them.
                    SqlStr &= "   SET 印刷日付 = '" & System.DateTime.Today & "'"
                    SqlStr &= "      ,印刷時間 = '" & System.DateTime.Now.ToLongTimeString & "'"
                    SqlStr &= " WHERE NENDO = '" & dbRED("NENDO") & "'"
                    SqlStr &= "   AND TCD  = " & dbRED("TCD")
                    SqlStr &= "   AND HCD  = 0"
                    SqlStr &= "   AND DIV  = 'N'"
                    db.ExecuteSql5(SqlStr, -1)
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK印 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
#End Region

#Region "状況管理県Fの完了を更新する"
    ''' <summary>
    ''' 状況管理県Fの完了を更新する
    ''' </summary>
    ''' <param name="gTCD">TCD</param>
    ''' <param name="gNENDO">年度</param>
    Public Function NSK完(ByVal gTCD As Integer, ByVal gNENDO As Date) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim com As New ClsCommon

        '初期処理
        Try
            SqlStr = ""
            SqlStr &= " SELECT t1.*"
            SqlStr &= "  FROM 状況県F  As t1"
            SqlStr &= " WHERE t1.NENDO = '" & gNENDO & "'"
            SqlStr &= "   AND t1.TCD  = " & gTCD
            SqlStr &= "   AND t1.HCD  = 0"
            SqlStr &= "   AND t1.DIV  = 'N'"
            db.Connect("kokuho")
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read
                    SqlStr = ""
                    SqlStr &= "UPDATE 状況県F"
                    ' 完了F takes the value of the same row's ﾌﾛｯﾋﾟｨF, so afterwards the two columns
                    ' of the HCD 0 row agree: ﾌﾛｯﾋﾟｨF 1 gives 完了F 1, and 0 gives 0.
                    SqlStr &= "   SET 完了F = " & dbRED("ﾌﾛｯﾋﾟｨF")
                    SqlStr &= " WHERE NENDO = '" & dbRED("NENDO") & "'"
                    SqlStr &= "   AND TCD   = " & dbRED("TCD")
                    SqlStr &= "   AND HCD   = 0"
                    SqlStr &= "   AND DIV   = 'N'"
                    db.ExecuteSql5(SqlStr, -1)
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK完 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
#End Region


#Region "処理件数が無く自動処理にチェックがはいってる場合に状況管理ファイルの実体所にデータ作成 前処理処理"
    '処理件数が無く自動処理にチェックがはいってる場合に状況管理ファイルの実体所にデータ作成 前処理処理
    Public Function NSK件(ByVal gTCD As Integer, ByVal gNENDO As Date) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim coM As New ClsCommon

        '初期処理
        Try
            SqlStr = ""
            SqlStr &= " SELECT t1.*"
            SqlStr &= "  FROM 状況F       As t1"
            SqlStr &= " WHERE t1.NENDO = '" & gNENDO & "'"
            SqlStr &= "   AND t1.TCD  = " & gTCD
            ' Only 状況F rows whose HCD lies between 1 and 887 inclusive are copied, so HCD 0 is
            ' left out.
            SqlStr &= "   AND t1.HCD  between 1 and 887 "
            SqlStr &= "   AND t1.DIV  = 'N'"
            ' The scalar subquery keeps rows whose 報告マスタ entry has a non-zero N_ADD. A missing
            ' master row yields NULL, and NULL <> 0 is not true, so such rows are skipped. Under
            ' standard SQL, more than one master row for the same TCD and HCD makes the statement
            ' fail.
            SqlStr &= "   AND (SELECT N_ADD FROM 報告マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)<>0"

            db.Connect("kokuho")
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                ' 状況WK is emptied only when the query found rows. With no rows, the table keeps
                ' what an earlier call left, and NSK更 reads that.
                SqlStr = ""
                SqlStr &= "DELETE FROM 状況WK"
                db.ExecuteSql5(SqlStr, -1)

                Do While dbRED.Read

                    SqlStr = ""
                    SqlStr &= "INSERT INTO 状況WK ("
                    SqlStr &= " NENDO"
                    SqlStr &= ",TUKI"
                    SqlStr &= ",TCD"
                    SqlStr &= ",HCD"
                    SqlStr &= ",印刷F"
                    SqlStr &= ") Values  ("
                    ' NENDO and TUKI may be DBNull and are then written as SQL Null. TCD, HCD and
                    ' 印刷F are copied as plain text without a null check.
                    If IsDBNull(dbRED("NENDO")) = True Then
                        SqlStr &= "Null"
                    Else
                        SqlStr &= " '" & dbRED("NENDO") & "'"
                    End If
                    If IsDBNull(dbRED("TUKI")) = True Then
                        SqlStr &= ",Null"
                    Else
                        SqlStr &= ",'" & dbRED("TUKI") & "'"
                    End If
                    SqlStr &= "," & dbRED("TCD")
                    SqlStr &= "," & dbRED("HCD")
                    ' 印刷F is the column NSK更 later tests for 0 through Exist on 状況WK.
                    SqlStr &= "," & dbRED("印刷F")
                    SqlStr &= ")"
                    db.ExecuteSql5(SqlStr, -1)

                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK件 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function

#End Region


#Region "画面に出力された県で、状況管理県Fの日付が無いとき、同じ状況管理県Fの属する年度の件数ファイルに合わせる"
    '画面に出力された県で、状況管理県Fの日付が無いとき、同じ状況管理県Fの属する年度の件数ファイルに合わせる
    Public Function NSK更(ByVal gTCD As Integer, ByVal gNENDO As Date) As Boolean
        Dim SqlStr As String = ""
        Dim dbRED As OdbcDataReader = Nothing
        Dim coM As New ClsCommon

        '初期処理
        Try
            ' Every 状況県F row of the year and TCD with DIV 'N' is recomputed, whatever its HCD.
            SqlStr = ""
            SqlStr &= " SELECT t1.*"
            SqlStr &= "  FROM 状況県F As t1"
            SqlStr &= " WHERE NENDO = '" & gNENDO & "'"
            SqlStr &= "   AND TCD  = " & gTCD
            SqlStr &= "   AND DIV  = 'N'"
            db.Connect("kokuho")
            dbRED = db.ExecuteSql2(SqlStr, -1)
            If dbRED.HasRows Then
                Do While dbRED.Read
                    ' wCOUNT becomes 1 only when 保険者F is written as 1. It then decides whether the
                    ' remaining flags and timestamps keep their current values or are cleared.
                    Dim wCOUNT As Integer = 0
                    ' The row's NENDO is converted to Date by late binding; a DBNull NENDO would
                    ' throw here.
                    Dim wNENDO As Date = dbRED("NENDO")

                    SqlStr = ""
                    SqlStr &= "UPDATE 状況県F"
                    SqlStr &= "   SET 保険者F = "
                    ' 保険者F is 1 only when the Exist call on 状況F (this TCD and year, DIV 'N')
                    ' returns True and the one on 状況WK (same year and TCD, 印刷F 0) returns False.
                    ' Every other outcome writes 0.
                    If Exist(1, "状況F", "NENDO", "TCD=" & dbRED("TCD") & " AND DIV='N' AND NENDO='" & wNENDO & "'") = True Then
                        If Exist(1, "状況WK", "印刷F", "NENDO = '" & dbRED("NENDO") & "' AND TCD=" & dbRED("TCD") & " AND 印刷F=0") = True Then
                            SqlStr &= "0"
                        Else
                            SqlStr &= "1"
                            wCOUNT = 1
                        End If
                    Else
                        SqlStr &= "0"
                    End If

                    SqlStr &= "      ,集計F = "
                    ' 集計F repeats the same two Exist calls with the same conditions, so it always
                    ' gets the same value as 保険者F.
                    If Exist(1, "状況F", "NENDO", "TCD=" & dbRED("TCD") & " AND DIV='N' AND NENDO='" & wNENDO & "'") = True Then
                        If Exist(1, "状況WK", "印刷F", "NENDO = '" & dbRED("NENDO") & "' AND TCD=" & dbRED("TCD") & " AND 印刷F=0") = True Then
                            SqlStr &= "0"
                        Else
                            SqlStr &= "1"
                        End If
                    Else
                        SqlStr &= "0"
                    End If

                    SqlStr &= "      ,ﾁｪｯｸF = "
                    ' With wCOUNT 0 each flag is written as 0. With wCOUNT 1 each flag is written
                    ' back from the value just read, so the row keeps it.
                    If wCOUNT = 0 Then
                        SqlStr &= "0"
                    Else
                        SqlStr &= dbRED("ﾁｪｯｸF")
                    End If
                    SqlStr &= "      ,ﾁｪｯｸ未F ="
                    If wCOUNT = 0 Then
                        SqlStr &= "0"
                    Else
                        SqlStr &= dbRED("ﾁｪｯｸ未F")
                    End If
                    SqlStr &= "      ,印刷F   = "
                    If wCOUNT = 0 Then
                        SqlStr &= "0"
                    Else
                        SqlStr &= dbRED("印刷F")
                    End If

                    SqlStr &= "      ,ﾌﾛｯﾋﾟｨF = "
                    If wCOUNT = 0 Then
                        SqlStr &= "0"
                    Else
                        SqlStr &= dbRED("ﾌﾛｯﾋﾟｨF")
                    End If

                    SqlStr &= "      ,完了F   = "
                    If wCOUNT = 0 Then
                        SqlStr &= "0"
                    Else
                        SqlStr &= dbRED("完了F")
                    End If
                    ' Timestamps follow the same rule: cleared at wCOUNT 0, otherwise rewritten
                    ' from the value read via ToString, or Null when that value is already DBNull.
                    If wCOUNT = 0 Then
                        SqlStr &= "      ,ﾁｪｯｸ日付 = Null"
                    Else
                        If IsDBNull(dbRED("ﾁｪｯｸ日付")) = False Then
                            SqlStr &= "      ,ﾁｪｯｸ日付 = '" & dbRED("ﾁｪｯｸ日付").ToString & "'"
                        Else
                            SqlStr &= "      ,ﾁｪｯｸ日付 = Null"
                        End If
                    End If
                    If wCOUNT = 0 Then
                        SqlStr &= "      ,ﾁｪｯｸ時間 = Null"
                    Else
                        If IsDBNull(dbRED("ﾁｪｯｸ時間")) = False Then
                            SqlStr &= "      ,ﾁｪｯｸ時間 = '" & dbRED("ﾁｪｯｸ時間").ToString & "'"
                        Else
                            SqlStr &= "      ,ﾁｪｯｸ時間 = Null"
                        End If
                    End If
                    If wCOUNT = 0 Then
                        SqlStr &= "      ,印刷日付 = Null"
                    Else
                        If IsDBNull(dbRED("印刷日付")) = False Then
                            SqlStr &= "      ,印刷日付 = '" & dbRED("印刷日付").ToString & "'"
                        Else
                            SqlStr &= "      ,印刷日付 = Null"
                        End If
                    End If
                    If wCOUNT = 0 Then
                        SqlStr &= "      ,印刷時間 = Null"
                    Else
                        If IsDBNull(dbRED("印刷時間")) = False Then
                            SqlStr &= "      ,印刷時間 = '" & dbRED("印刷時間").ToString & "'"
                        Else
                            SqlStr &= "      ,印刷時間 = Null"
                        End If
                    End If
                    ' The key includes HCD, so each 状況県F row read gets its own UPDATE with its own
                    ' computed values.
                    SqlStr &= " WHERE NENDO = '" & dbRED("NENDO") & "'"
                    SqlStr &= "   AND TCD   = " & dbRED("TCD")
                    SqlStr &= "   AND HCD   = " & dbRED("HCD")
                    SqlStr &= "   AND DIV   = 'N'"

                    db.ExecuteSql5(SqlStr, -1)
                Loop
            End If
            dbRED.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK更 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function

#End Region

End Class
End Namespace
