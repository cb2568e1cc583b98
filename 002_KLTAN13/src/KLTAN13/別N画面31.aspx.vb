' Shows one record of the table 別表N for the prefecture, insurer, month, category and DIV values
' held in the session's Param_Struct. Page_Load copies those values into page-level fields, builds
' a check key from them and, on the first request only, sets up the input boxes and headings and
' then fills the form through Data_Set. Both Data_Set overloads use the query text from
' Sql_Select_Set and pass the first row to Gamen_Set. Data_Update stamps gupdchk(0) with the
' current time, runs the update statement and, if a row was changed, stores the array back in
' Session("UpdChk").
Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session Param the page cannot know which record to show, so it sends the user
        ' to the login page in timeout mode; Response.Redirect with one argument ends the
        ' response, so the code below does not run in that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../VELDANIA/login.aspx?mode=timeout")
        Else
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Every field below is copied on each request, postbacks included, because page fields do
        ' not survive between requests while the session does.
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' The key joins fixed-width parts: the 4-digit year of gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ as yyyyMM, and the
        ' two codes and gdiv padded with zeros. For example, year 2023, month 2023-04, codes 5 and
        ' 12 and gdiv 1 give "2023" & "202304" & "05" & "012" & "01" = "20232023040501201", which
        ' is 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") &
                gﾈﾝｹﾞﾂ.ToString("yyyyMM") &
                gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") &
                gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") &
                gdiv.ToString("d2")

        ' gupdchk is only replaced when the session holds an array, so Data_Update depends on an
        ' earlier step having stored one with at least two elements.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Setup and the database read happen only on the first request, so values typed by the
        ' user are not overwritten on postback.
        If IsPostBack = False Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False

            N_900.Visible = False
            TUKI.Visible = False

            ' N_5 is made read-only and also hidden, so it cannot be edited and is skipped by the
            ' focus search at the end of Page_Load.
            N_5.ReadOnly = True

            N_5.Visible = False

            ' N_91A to N_94A stay visible but read-only, so they show values without letting the
            ' user change them; their onfocus handlers below still select the text.
            N_91A.ReadOnly = True

            N_92A.ReadOnly = True

            N_93A.ReadOnly = True

            N_94A.ReadOnly = True

            ' Selecting the whole text on focus lets a new number replace the old one when typed,
            ' instead of being added to it.
            N_2.Attributes("onfocus") = "this.select();"
            N_3.Attributes("onfocus") = "this.select();"
            N_4.Attributes("onfocus") = "this.select();"
            N_5.Attributes("onfocus") = "this.select();"

            N_12.Attributes("onfocus") = "this.select();"
            N_13.Attributes("onfocus") = "this.select();"
            N_14.Attributes("onfocus") = "this.select();"
            N_15.Attributes("onfocus") = "this.select();"

            N_22.Attributes("onfocus") = "this.select();"
            N_23.Attributes("onfocus") = "this.select();"
            N_24.Attributes("onfocus") = "this.select();"
            N_25.Attributes("onfocus") = "this.select();"

            N_32.Attributes("onfocus") = "this.select();"
            N_33.Attributes("onfocus") = "this.select();"
            N_34.Attributes("onfocus") = "this.select();"
            N_35.Attributes("onfocus") = "this.select();"

            N_42.Attributes("onfocus") = "this.select();"
            N_43.Attributes("onfocus") = "this.select();"
            N_44.Attributes("onfocus") = "this.select();"
            N_45.Attributes("onfocus") = "this.select();"

            N_61A.Attributes("onfocus") = "this.select();"
            N_62A.Attributes("onfocus") = "this.select();"
            N_63A.Attributes("onfocus") = "this.select();"
            N_64A.Attributes("onfocus") = "this.select();"

            N_102.Attributes("onfocus") = "this.select();"
            N_103.Attributes("onfocus") = "this.select();"
            N_104.Attributes("onfocus") = "this.select();"
            N_105.Attributes("onfocus") = "this.select();"

            N_52.Attributes("onfocus") = "this.select();"
            N_53.Attributes("onfocus") = "this.select();"
            N_54.Attributes("onfocus") = "this.select();"
            N_55.Attributes("onfocus") = "this.select();"

            N_62.Attributes("onfocus") = "this.select();"
            N_63.Attributes("onfocus") = "this.select();"
            N_64.Attributes("onfocus") = "this.select();"
            N_65.Attributes("onfocus") = "this.select();"

            N_41A.Attributes("onfocus") = "this.select();"
            N_42A.Attributes("onfocus") = "this.select();"
            N_43A.Attributes("onfocus") = "this.select();"
            N_44A.Attributes("onfocus") = "this.select();"
            N_45A.Attributes("onfocus") = "this.select();"
            N_46A.Attributes("onfocus") = "this.select();"
            N_47A.Attributes("onfocus") = "this.select();"
            N_48A.Attributes("onfocus") = "this.select();"

            N_109A.Attributes("onfocus") = "this.select();"
            N_110A.Attributes("onfocus") = "this.select();"
            N_111A.Attributes("onfocus") = "this.select();"
            N_112A.Attributes("onfocus") = "this.select();"
            N_113A.Attributes("onfocus") = "this.select();"
            N_114A.Attributes("onfocus") = "this.select();"
            N_115A.Attributes("onfocus") = "this.select();"
            N_116A.Attributes("onfocus") = "this.select();"

            N_82.Attributes("onfocus") = "this.select();"
            N_83.Attributes("onfocus") = "this.select();"
            N_84.Attributes("onfocus") = "this.select();"
            N_85.Attributes("onfocus") = "this.select();"

            N_91A.Attributes("onfocus") = "this.select();"
            N_92A.Attributes("onfocus") = "this.select();"
            N_93A.Attributes("onfocus") = "this.select();"
            N_94A.Attributes("onfocus") = "this.select();"

            N_111.Attributes("onfocus") = "this.select();"
            N_112.Attributes("onfocus") = "this.select();"
            N_113.Attributes("onfocus") = "this.select();"
            N_114.Attributes("onfocus") = "this.select();"
            N_115.Attributes("onfocus") = "this.select();"

            N_101A.Attributes("onfocus") = "this.select();"
            N_102A.Attributes("onfocus") = "this.select();"
            N_103A.Attributes("onfocus") = "this.select();"
            N_104A.Attributes("onfocus") = "this.select();"
            N_105A.Attributes("onfocus") = "this.select();"
            N_106A.Attributes("onfocus") = "this.select();"
            N_107A.Attributes("onfocus") = "this.select();"

            N_901.Attributes("onfocus") = "this.select();"
            N_902.Attributes("onfocus") = "this.select();"
            N_903.Attributes("onfocus") = "this.select();"
            WK17.Attributes("onfocus") = "this.select();"

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' The code is zero-padded to two digits for display, for example 5 shows as "05", and
            ' that padded text is also used in the master lookup condition "TCD = 05".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup filters on both the prefecture code and the insurer code, so
            ' the same insurer code under another prefecture does not match.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            Call Data_Set() '画面表示

            ' Looks two levels deep for a visible, editable TextBox. Exit For only leaves the
            ' inner loop, so each top-level container can call Focus again, and ASP.NET keeps the
            ' last control given focus. The non-short-circuit And is only reached after the type
            ' check has passed.
            For Each ctl As Object In Page.Controls
                For Each txt As Object In ctl.Controls
                    If txt.GetType.ToString = "System.Web.UI.WebControls.TextBox" AndAlso (txt.Visible = True And txt.ReadOnly = False) Then
                        txt.Focus()
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Opens its own "kokuho" connection and reads at most the first row. It returns True when the
    ''' query runs even if no row matches, which leaves the form empty. On any error it shows the
    ''' message with JMsgBox and returns False, and the Finally block disconnects and disposes the
    ''' reader in both cases.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim db As New OdbcDbIf
        Data_Set = False

        strsql = Sql_Select_Set() 'Sql文獲得
        Try
            db.Connect("kokuho") '接続

            dr = db.ExecuteSql2(strsql, -1) 'SQL実行
            If dr.HasRows = True Then 'データある
                dr.Read()
                Gamen_Set(dr) '画面表示
            End If

            Data_Set = True
        Catch ex As Exception
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            db.Disconnect()
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses a connection opened by the caller and does not close it. Errors are logged with the
    ''' client address, browser and user and then thrown again, so the caller decides how to end the
    ''' work.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strsql As String = ""
        Data_Set = False

        Dim Prog_id As String 'プログラム名
        ' GetCurrentMethod().Name gives "Data_Set", which names the method in the error log line.
        Prog_id = System.Reflection.MethodBase.GetCurrentMethod().Name

        strsql = Sql_Select_Set() 'Sql文獲得
        Try
            dr = db.ExecuteSql2(strsql, -1) 'SQL実行
            If dr.HasRows = True Then 'データある
                dr.Read()
                Gamen_Set(dr) '画面表示
            End If

            ' The reader is disposed here on success, and in the Catch block on failure, so it is
            ' not left open on the caller's connection.
            dr.Dispose()

            Data_Set = True
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Dispose()
            Dim IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IP, Browser, guserid, "別N画面31", Prog_id, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Needs a connection opened by the caller and a gupdchk array with at least two elements.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strsql As String = ""
        Data_Update = False

        Dim Prog_id As String 'プログラム名
        Prog_id = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim dtnow As Date = Date.Now
        ' The timestamp "yyyy/MM/dd HH:mm:ss" is 19 characters, and the millisecond count is added
        ' without padding. Cutting to 20 characters keeps only its first digit: 345 ms keeps "3"
        ' and 7 ms keeps "7". The added digit means the length is at least 20, so Substring does
        ' not fail.
        gupdchk(0) = dtnow.ToString("yyyy/MM/dd HH:mm:ss") & dtnow.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strsql = Sql_Update_Set_01() 'Sql文獲得
            ' A result of 0 means no row was changed, and this is reported to the user as another
            ' user having already processed the data.
            If db.ExecuteSql5(strsql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' Element 1 and Session are updated only after the update has changed a row; a failed
            ' update leaves element 1 as it was.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True
        Catch ex As Exception
            Dim IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IP, Browser, guserid, "別N画面31", Prog_id, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the SELECT text for one record of 別表N. Each column is renamed with a "tb1_" prefix,
    ''' and the row's UPDCHK value is included.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        ' SQL対象取得
        Sql_Select_Set = ""
        Dim strsql As String = ""

        strsql = "select "

        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.区分 as tb1_区分"
        strsql += ",tb1.TCD as tb1_TCD"

        strsql += ",tb1.HCD as tb1_HCD"

        strsql += ",tb1.N_3 as tb1_N_3"
        strsql += ",tb1.N_4 as tb1_N_4"

        strsql += ",tb1.N_12 as tb1_N_12"
        strsql += ",tb1.N_14 as tb1_N_14"
        strsql += ",tb1.N_15 as tb1_N_15"

        strsql += ",tb1.N_22 as tb1_N_22"
        strsql += ",tb1.N_23 as tb1_N_23"
        strsql += ",tb1.N_25 as tb1_N_25"

        strsql += ",tb1.N_32 as tb1_N_32"
        strsql += ",tb1.N_33 as tb1_N_33"
        strsql += ",tb1.N_34 as tb1_N_34"

        strsql += ",tb1.N_42 as tb1_N_42"
        strsql += ",tb1.N_43 as tb1_N_43"
        strsql += ",tb1.N_44 as tb1_N_44"
        strsql += ",tb1.N_45 as tb1_N_45"

        strsql += ",tb1.N_52 as tb1_N_52"
        strsql += ",tb1.N_53 as tb1_N_53"
        strsql += ",tb1.N_54 as tb1_N_54"
        strsql += ",tb1.N_55 as tb1_N_55"

        strsql += ",tb1.N_63 as tb1_N_63"
        strsql += ",tb1.N_64 as tb1_N_64"
        strsql += ",tb1.N_65 as tb1_N_65"

        strsql += ",tb1.N_41A as tb1_N_41A"
        strsql += ",tb1.N_43A as tb1_N_43A"
        strsql += ",tb1.N_44A as tb1_N_44A"

        strsql += ",tb1.N_82 as tb1_N_82"
        strsql += ",tb1.N_83 as tb1_N_83"
        strsql += ",tb1.N_85 as tb1_N_85"

        strsql += ",tb1.N_13 as tb1_N_13"
        strsql += ",tb1.N_24 as tb1_N_24"
        strsql += ",tb1.N_35 as tb1_N_35"

        strsql += ",tb1.N_62 as tb1_N_62"
        strsql += ",tb1.N_42A as tb1_N_42A"
        strsql += ",tb1.N_84 as tb1_N_84"

        strsql += ",tb1.N_2 as tb1_N_2"
        strsql += ",tb1.N_102 as tb1_N_102"
        strsql += ",tb1.N_103 as tb1_N_103"
        strsql += ",tb1.N_104 as tb1_N_104"
        strsql += ",tb1.N_105 as tb1_N_105"

        strsql += ",tb1.N_111 as tb1_N_111"
        strsql += ",tb1.N_112 as tb1_N_112"
        strsql += ",tb1.N_113 as tb1_N_113"
        strsql += ",tb1.N_114 as tb1_N_114"
        strsql += ",tb1.N_115 as tb1_N_115"

        strsql += ",tb1.N_901 as tb1_N_901"
        strsql += ",tb1.N_902 as tb1_N_902"
        strsql += ",tb1.N_903 as tb1_N_903"

        strsql += ",tb1.N_45A as tb1_N_45A"
        strsql += ",tb1.N_46A as tb1_N_46A"
        strsql += ",tb1.N_47A as tb1_N_47A"
        strsql += ",tb1.N_48A as tb1_N_48A"

        strsql += ",tb1.N_103A as tb1_N_103A"
        strsql += ",tb1.N_104A as tb1_N_104A"
        strsql += ",tb1.N_105A as tb1_N_105A"
        strsql += ",tb1.N_106A as tb1_N_106A"
        strsql += ",tb1.N_107A as tb1_N_107A"

        strsql += ",tb1.N_102A as tb1_N_102A"
        strsql += ",tb1.N_101A as tb1_N_101A"

        strsql += ",tb1.N_61A as tb1_N_61A"
        strsql += ",tb1.N_62A as tb1_N_62A"
        strsql += ",tb1.N_63A as tb1_N_63A"
        strsql += ",tb1.N_64A as tb1_N_64A"

        strsql += ",tb1.N_900 as tb1_N_900"
        strsql += ",tb1.N_5 as tb1_N_5"
        strsql += ",tb1.N_91A as tb1_N_91A"
        strsql += ",tb1.N_92A as tb1_N_92A"
        strsql += ",tb1.N_93A as tb1_N_93A"
        strsql += ",tb1.N_94A as tb1_N_94A"

        strsql += ",tb1.N_109A as tb1_N_109A"
        strsql += ",tb1.N_110A as tb1_N_110A"
        strsql += ",tb1.N_111A as tb1_N_111A"
        strsql += ",tb1.N_112A as tb1_N_112A"
        strsql += ",tb1.N_113A as tb1_N_113A"
        strsql += ",tb1.N_114A as tb1_N_114A"
        strsql += ",tb1.N_115A as tb1_N_115A"
        strsql += ",tb1.N_116A as tb1_N_116A"

        strsql += ",tb1.UPDCHK as tb1_UPDCHK"

        strsql += " from 別表N as tb1"

        ' The prefecture code, insurer code, category and DIV are inserted as unpadded numbers, so
        ' code 5 gives "5 = tb1.TCD", unlike the "05" used on screen. Only the month value is put
        ' in quotes and compared as text with TUKI.
        strsql += "  where " _
               & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD" _
               & " and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD" _
               & " and   " & "'" & gﾈﾝｹﾞﾂ & "'" & " = tb1.TUKI " _
               & " and  tb1.区分 =  " & gikbn1 _
               & " And tb1.DIV = " & gdiv

        strsql += ";"

        Sql_Select_Set = strsql
    End Function

End Class
End Namespace
