' Loads one row of 別表V年 for the current prefecture code, insurer code, fiscal year and 区分 and
' passes it to Gamen_Set to fill the screen, and writes screen changes back with an update check.
' Sql_Select_Set builds the SELECT that both Data_Set overloads run. The first overload opens and
' closes its own "kokuho" connection and reports errors with JMsgBox. The second uses the caller's
' connection, logs errors and rethrows them. Data_Update stamps gupdchk(0), runs the update, and
' on success copies the stamp to gupdchk(1) and stores the array in Session("UpdChk").
Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page

    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing 'DataReader
        Dim ssql As String = "" 'SQL文
        Dim cn As New OdbcDbIf  'OdbcDbインスタンス生成

        ' This False is what the caller gets when the Catch runs, because Return True is then
        ' skipped and the function ends without another Return.
        Data_Set = False        '初期値：データセット失敗
        ssql = Sql_Select_Set() 'SELECT文生成

        Try
            cn.Connect("kokuho") 'DB接続
            'SQL文発行
            dr = cn.ExecuteSql2(ssql, -1)
            ' With no matching row, Gamen_Set is not called and the screen keeps its current
            ' values, but the method still returns True.
            If dr.HasRows() = True Then
                ' Only the first row is read; any further rows are ignored.
                dr.Read()
                '画面にデータを表示
                Call Gamen_Set(dr)
            End If

            ' The Finally block still runs before this value is returned, so the connection is
            ' closed on success as well as on failure.
            Return True
        Catch ex As Exception
            '例外が発生した時の処理
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            'DB切断
            cn.Disconnect()
            '後処理
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' The caller supplies an already connected OdbcDbIf and keeps ownership of it, so this
    ''' overload neither connects nor disconnects.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        Dim dr As OdbcDataReader = Nothing 'DataReader
        Dim ssql As String = "" 'SQL文
        Dim msg As String
        Data_Set = False        '初期値：データセット失敗
        ' The method's own name, "Data_Set", is recorded in the error log entry.
        msg = System.Reflection.MethodBase.GetCurrentMethod().Name
        ssql = Sql_Select_Set() 'SELECT文生成

        Try

            'SQL文発行
            dr = db.ExecuteSql2(ssql, -1)
            If dr.HasRows() = True Then
                dr.Read()
                '画面にデータを表示
                Call Gamen_Set(dr)
            End If
            '後処理
            dr.Dispose()
            ' The reader was disposed just above, so only the Catch path needs its own Dispose.
            Return True
        Catch ex As Exception
            ' The success path's Dispose was skipped when the exception was raised, so the reader
            ' is released here before logging.
            If dr IsNot Nothing Then dr.Dispose()
            'ログ出力
            Dim errorPage As String = HttpContext.Current.Request.UserHostAddress
            Dim errorBrowser As String = Request.Browser.Browser + Request.Browser.Version
            ' The log entry holds the client address, browser name and version, user id, screen
            ' name, method name, and the exception's source and message; the exception is then
            ' rethrown so the caller decides what happens next.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, errorPage, errorBrowser, guserid, "別V画面年11", msg, ex.Source, ex.Message))
            'スロー
            Throw ex
        End Try

    End Function

    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim ssql As String = "" 'SQL文
        Dim msg As String
        Data_Update = False        '初期値：データセット失敗
        msg = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' タイムスタンプ作成
        Dim strTime As DateTime = DateTime.Now
        ' "yyyy/MM/dd HH:mm:ss" gives 19 characters, and Millisecond is appended without padding.
        ' A millisecond of 7 makes 20 characters, while 456 makes 22, which the next line cuts to
        ' 20 by keeping only the leading "4". The stamp therefore always has at least 20
        ' characters, so the Substring cannot fail.
        gupdchk(0) = strTime.ToString("yyyy/MM/dd HH:mm:ss") & strTime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20) '先頭20文字に切り出し
        Try

            'SQL文生成
            ssql = Sql_Update_Set_01()
            'SQL文発行
            If db.ExecuteSql5(ssql, -1) = 0 Then
                ' This exception is caught by the Catch below, logged, and rethrown to the caller.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                '更新処理成功の場合gupdchkの値を保存している値にコピー
                gupdchk(1) = gupdchk(0)
                ' Storing the whole array in the session keeps the new stamp available on later
                ' requests for this user.
                Session("UpdChk") = gupdchk
            End If

            Return True
        Catch ex As Exception
            'ログ出力
            Dim errorPage As String = HttpContext.Current.Request.UserHostAddress
            Dim errorBrowser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, errorPage, errorBrowser, guserid, "別V画面年11", msg, ex.Source, ex.Message))
            'スロー
            Throw ex
        End Try

    End Function

    Private Function Sql_Select_Set() As String
        Dim sp1 As String = "" 'SQL格納変数

        '画面表示用データ取得SQL文の作成
        'TABLE：別表V年
        sp1 = "select "
        ' Each column is aliased with a tb1_ prefix, so the reader exposes names such as tb1_V_1
        ' rather than the bare column names.
        sp1 = sp1 & " tb1.TUKI as tb1_TUKI"
        sp1 = sp1 & ",tb1.NENDO as tb1_NENDO"
        sp1 = sp1 & ",tb1.TCD as tb1_TCD"
        sp1 = sp1 & ",tb1.HCD as tb1_HCD"
        sp1 = sp1 & ",tb1.V_1 as tb1_V_1"
        sp1 = sp1 & ",tb1.V_3 as tb1_V_3"
        sp1 = sp1 & ",tb1.V_4 as tb1_V_4"
        sp1 = sp1 & ",tb1.V_5 as tb1_V_5"
        sp1 = sp1 & ",tb1.V_111 as tb1_V_111"
        sp1 = sp1 & ",tb1.V_6 as tb1_V_6"
        sp1 = sp1 & ",tb1.V_12 as tb1_V_12"
        sp1 = sp1 & ",tb1.V_14 as tb1_V_14"
        sp1 = sp1 & ",tb1.V_15 as tb1_V_15"
        sp1 = sp1 & ",tb1.V_16 as tb1_V_16"
        sp1 = sp1 & ",tb1.V_113 as tb1_V_113"
        sp1 = sp1 & ",tb1.V_17 as tb1_V_17"
        sp1 = sp1 & ",tb1.V_23 as tb1_V_23"
        sp1 = sp1 & ",tb1.V_25 as tb1_V_25"
        sp1 = sp1 & ",tb1.V_26 as tb1_V_26"
        sp1 = sp1 & ",tb1.V_27 as tb1_V_27"
        sp1 = sp1 & ",tb1.V_115 as tb1_V_115"
        sp1 = sp1 & ",tb1.V_28 as tb1_V_28"
        sp1 = sp1 & ",tb1.V_34 as tb1_V_34"
        sp1 = sp1 & ",tb1.V_36 as tb1_V_36"
        sp1 = sp1 & ",tb1.V_37 as tb1_V_37"
        sp1 = sp1 & ",tb1.V_38 as tb1_V_38"
        sp1 = sp1 & ",tb1.V_117 as tb1_V_117"
        sp1 = sp1 & ",tb1.V_39 as tb1_V_39"
        sp1 = sp1 & ",tb1.V_45 as tb1_V_45"
        sp1 = sp1 & ",tb1.V_47 as tb1_V_47"
        sp1 = sp1 & ",tb1.V_48 as tb1_V_48"
        sp1 = sp1 & ",tb1.V_49 as tb1_V_49"
        sp1 = sp1 & ",tb1.V_119 as tb1_V_119"
        sp1 = sp1 & ",tb1.V_50 as tb1_V_50"
        sp1 = sp1 & ",tb1.V_56 as tb1_V_56"
        sp1 = sp1 & ",tb1.V_58 as tb1_V_58"
        sp1 = sp1 & ",tb1.V_59 as tb1_V_59"
        sp1 = sp1 & ",tb1.V_60 as tb1_V_60"
        sp1 = sp1 & ",tb1.V_121 as tb1_V_121"
        sp1 = sp1 & ",tb1.V_61 as tb1_V_61"
        sp1 = sp1 & ",tb1.V_67 as tb1_V_67"
        sp1 = sp1 & ",tb1.V_69 as tb1_V_69"
        sp1 = sp1 & ",tb1.V_70 as tb1_V_70"
        sp1 = sp1 & ",tb1.V_71 as tb1_V_71"
        sp1 = sp1 & ",tb1.V_123 as tb1_V_123"
        sp1 = sp1 & ",tb1.V_72 as tb1_V_72"
        sp1 = sp1 & ",tb1.V_51A as tb1_V_51A"
        sp1 = sp1 & ",tb1.V_52A as tb1_V_52A"
        sp1 = sp1 & ",tb1.V_53A as tb1_V_53A"
        sp1 = sp1 & ",tb1.V_54A as tb1_V_54A"
        sp1 = sp1 & ",tb1.V_55A as tb1_V_55A"
        sp1 = sp1 & ",tb1.V_89 as tb1_V_89"
        sp1 = sp1 & ",tb1.V_91 as tb1_V_91"
        sp1 = sp1 & ",tb1.V_92 as tb1_V_92"
        sp1 = sp1 & ",tb1.V_93 as tb1_V_93"
        sp1 = sp1 & ",tb1.V_127 as tb1_V_127"
        sp1 = sp1 & ",tb1.V_94 as tb1_V_94"
        sp1 = sp1 & ",tb1.V_901 as tb1_V_901"
        sp1 = sp1 & ",tb1.V_902 as tb1_V_902"
        sp1 = sp1 & ",tb1.V_903 as tb1_V_903"
        sp1 = sp1 & ",tb1.V_300 as tb1_V_300"
        sp1 = sp1 & ",tb1.V_301 as tb1_V_301"
        sp1 = sp1 & ",tb1.V_302 as tb1_V_302"
        sp1 = sp1 & ",tb1.V_303 as tb1_V_303"
        sp1 = sp1 & ",tb1.V_304 as tb1_V_304"
        sp1 = sp1 & ",tb1.V_305 as tb1_V_305"
        sp1 = sp1 & ",tb1.V_97A as tb1_V_97A"
        sp1 = sp1 & ",tb1.V_98A as tb1_V_98A"
        sp1 = sp1 & ",tb1.V_60A as tb1_V_60A"
        sp1 = sp1 & ",tb1.V_59A as tb1_V_59A"
        sp1 = sp1 & ",tb1.V_58A as tb1_V_58A"
        sp1 = sp1 & ",tb1.V_57A as tb1_V_57A"
        sp1 = sp1 & ",tb1.V_56A as tb1_V_56A"
        sp1 = sp1 & ",tb1.V_900 as tb1_V_900"
        sp1 = sp1 & ",tb1.V_91A as tb1_V_91A"
        sp1 = sp1 & ",tb1.V_92A as tb1_V_92A"
        sp1 = sp1 & ",tb1.V_93A as tb1_V_93A"
        sp1 = sp1 & ",tb1.V_94A as tb1_V_94A"
        sp1 = sp1 & ",tb1.V_95A as tb1_V_95A"
        sp1 = sp1 & ",tb1.V_96A as tb1_V_96A"
        ' UPDCHK is read together with the display data.
        sp1 = sp1 & ",tb1.UPDCHK as tb1_UPDCHK"
        sp1 = sp1 & " from 別表V年 as tb1"
        ' TCD and HCD are compared with the unquoted string forms of their values, and 区分 with
        ' gikbn1 unquoted, while the year gﾈﾝﾄﾞ is wrapped in single quotes and compared as text.
        sp1 = sp1 & "  where " _
            & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and " _
            & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and " _
            & "  '" & gﾈﾝﾄﾞ & "' = tb1.NENDO " _
            & " and " _
            & " tb1." & "区分" & " =  " & gikbn1
        sp1 = sp1 & ";"

        Return sp1
    End Function

End Class
End Namespace
