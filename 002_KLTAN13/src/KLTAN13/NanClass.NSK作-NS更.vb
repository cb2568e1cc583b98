' Maintains status flags for one gNENDO and one TCD in two tables: 状況県F rows at HCD 0 (the NSK
' methods) and 状況F rows per HCD (the NS methods). Every method takes the same path: build a SELECT
' by concatenating strings, connect to "kokuho", read the rows with db.ExecuteSql2, issue one
' UPDATE or INSERT per row through db.ExecuteSql5, then disconnect and dispose db in Finally.
' Errors come back as exceptions whose message is prefixed with the method name; on success each
' method returns True, and NS画 can also return False. Flags pass from call to call: NS印1 copies
' 印刷F into ﾌﾛｯﾋﾟｨF and NS完 copies ﾌﾛｯﾋﾟｨF into 完了F, while NSK戻, NS画 and NS更 clear them back to 0.
Imports System.Data.Odbc
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

#Region "状況県F "
    ''' <summary>
    ''' 作成(状況県F)
    ''' </summary>
    Public Function NSK作(gTCD As Integer, gNENDO As Date) As Boolean
        ' NSK作 seeds one 状況県F row with DIV 'N', HCD 0 and every flag 0 for each 都道府県ﾏｽﾀ row
        ' matching gTCD; the NOT EXISTS filter skips the insert when a DIV 'N' row for that NENDO
        ' and TCD already exists, so repeated calls do not add duplicates.
        Dim SQLstr As String = ""
        ' dr stays open while the per-row INSERTs run, so the loop writes 状況県F while it is still
        ' reading the master table.
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try

            '対象SQL文の設定
            SQLstr = ""
            SQLstr &= " SELECT * FROM 都道府県ﾏｽﾀ as t1"

            '提供データ選択
            SQLstr &= "  WHERE TCD=" & gTCD

            ' gNENDO is a Date joined with &, so it enters the SQL as VB's default text for a
            ' Date; the INSERT below stores NENDO the same way, which keeps this filter and the
            ' stored value built from the same form.
            SQLstr &= "    AND NOT EXISTS(SELECT TCD FROM 状況県F WHERE NENDO='" & gNENDO & "' AND TCD=t1.TCD AND DIV='N')"
            ' The connection opens only once the SQL text is ready, and Finally closes it in every
            ' case, including when ExecuteSql2 throws before dr is assigned.
            db.Connect("kokuho")
            '対象データの獲得
            dr = db.ExecuteSql2(SQLstr, -1)
            ' With no matching master row, or when the 状況県F row already exists, nothing is
            ' inserted and the method still returns True.
            If dr.HasRows = True Then
                Do While dr.Read()
                    'SQL文の設定
                    SQLstr = ""
                    SQLstr &= "INSERT INTO 状況県F"
                    SQLstr &= "  ("
                    SQLstr &= "   NENDO"
                    SQLstr &= "  ,TUKI"
                    SQLstr &= "  ,TCD"
                    SQLstr &= "  ,HCD"
                    SQLstr &= "  ,DIV"
                    SQLstr &= "  ,保険者F"
                    SQLstr &= "  ,ﾁｪｯｸF"
                    SQLstr &= "  ,ﾁｪｯｸ未F"
                    SQLstr &= "  ,集計F"
                    SQLstr &= "  ,印刷F"

                    SQLstr &= "  ,ﾌﾛｯﾋﾟｨF"
                    SQLstr &= "  ,完了F"
                    SQLstr &= "  ,ﾁｪｯｸ日付"
                    SQLstr &= "  ,ﾁｪｯｸ時間"
                    SQLstr &= "  ,印刷日付"
                    SQLstr &= "  ,印刷時間"
                    SQLstr &= ") Values  ("
                    SQLstr &= "'" & gNENDO & "'"
                    ' TUKI stays Null and HCD is written as 0, so the seeded row is the HCD 0, DIV
                    ' 'N' row that NSK集 and NSK戻 look up later.
                    SQLstr &= ",Null"
                    SQLstr &= "," & dr("TCD")
                    SQLstr &= "," & 0
                    SQLstr &= ",'N'"
                    SQLstr &= "," & 0  '保険者F
                    SQLstr &= "," & 0  'ﾁｪｯｸF
                    SQLstr &= "," & 0  'ﾁｪｯｸ未F
                    SQLstr &= "," & 0  '集計F
                    SQLstr &= "," & 0  '印刷F

                    SQLstr &= "," & 0  'ﾌﾛｯﾋﾟｨF
                    SQLstr &= "," & 0  '完了F
                    SQLstr &= ",Null" 'ﾁｪｯｸ日付
                    SQLstr &= ",Null" 'ﾁｪｯｸ時間
                    SQLstr &= ",Null" '印刷日付
                    SQLstr &= ",Null" '印刷時間
                    SQLstr &= ")"
                    'INSERT実行
                    db.ExecuteSql5(SQLstr, -1)
                Loop
            End If
            ' dr is disposed only on the success path; the Finally block disconnects and disposes
            ' db either way.
            dr.Dispose()
        Catch ex As Exception
            ' The inner exception is kept and the method name is added to the message, so a caller
            ' can tell which step failed.
            Throw New Exception("NSK作 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        Return True
    End Function
    ''' <summary>
    ''' 集計(状況県F)   '集計時県F作成
    ''' </summary>
    Public Function NSK集(gTCD As Integer, gNENDO As Date) As Boolean
        ' NSK集 updates or inserts the HCD 0 row of 状況県F for gTCD: 保険者F and 集計F become 1, ﾁｪｯｸF is
        ' derived from a value in 月年有無表, and the print, ﾌﾛｯﾋﾟｨF and completion flags and all dates
        ' are cleared.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        Try

            '対象SQL文の設定
            SQLstr = ""
            ' The driving rows are 保険者マスタ rows with HCD 0, and each one supplies the TCD and HCD
            ' used in both the UPDATE and the fallback INSERT.
            SQLstr &= " SELECT * FROM 保険者マスタ"

            '提供データ選択
            SQLstr &= "  WHERE TCD=" & gTCD & " AND HCD=0"

            db.Connect("kokuho")
            '対象データの獲得
            dr = db.ExecuteSql2(SQLstr, -1)
            If dr.HasRows = True Then

                Do While dr.Read()
                    ' 月年 is the TOTAL of 月年有無表 for gNENDO, gTCD, HCD 0 and DIV 2; it uses gTCD
                    ' instead of the row's TCD, which is the same value because the SELECT filters
                    ' on TCD=gTCD, and the lookup runs again for every row read.
                    Dim 月年 As Integer
                    月年 = Convert.ToInt32(cm.Refer2("月年有無表", "TOTAL", "NENDO='" & gNENDO & "' AND TCD=" & gTCD & " AND HCD=0 AND DIV=2", ""))

                    'SQL文の設定
                    SQLstr = ""
                    ' The UPDATE also rewrites the key columns with the same values it filters on,
                    ' so only the flag and date columns actually change.
                    SQLstr &= "UPDATE 状況県F"
                    SQLstr &= "   SET NENDO = '" & gNENDO & "'"
                    SQLstr &= "      ,TUKI  = Null"
                    SQLstr &= "      ,TCD   = " & dr("TCD")
                    SQLstr &= "      ,HCD   = " & dr("HCD")
                    SQLstr &= "      ,DIV   = 'N'"
                    SQLstr &= "      ,保険者F = 1"
                    SQLstr &= "      ,ﾁｪｯｸF   = "
                    ' ﾁｪｯｸF is 1 when 月年 reaches the threshold for gNENDO's period: 7 before the
                    ' first cutoff, 13 from the first cutoff up to and including the second, and
                    ' 11 from the second cutoff on. The yyyyMMdd strings sort in date order. At
                    ' exactly the second cutoff both later clauses are tested, so 月年 = 12 fails
                    ' the 13 test but passes the 11 test and gives 1; 月年 = 6 before the first
                    ' cutoff gives 0.
                    If (gNENDO.ToString("yyyyMMdd") < "20020101" And 月年 >= 7) Or _
                        ("20020101" <= gNENDO.ToString("yyyyMMdd") And gNENDO.ToString("yyyyMMdd") <= "20080101" And 月年 >= 13) Or _
                        ("20080101" <= gNENDO.ToString("yyyyMMdd") And 月年 >= 11) Then
                        SQLstr &= "1"
                    Else
                        SQLstr &= "0"
                    End If
                    ' Resetting these flags and the check and print dates sends a re-aggregated
                    ' row back to the unprinted, unfinished state each time.
                    SQLstr &= "      ,ﾁｪｯｸ未F = 0"
                    SQLstr &= "      ,集計F   = 1"

                    SQLstr &= "      ,印刷F   = 0"

                    SQLstr &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SQLstr &= "      ,完了F   = 0"
                    SQLstr &= "      ,ﾁｪｯｸ日付 = Null"
                    SQLstr &= "      ,ﾁｪｯｸ時間 = Null"
                    SQLstr &= "      ,印刷日付 = Null"
                    SQLstr &= "      ,印刷時間 = Null"
                    '提供データ選択
                    SQLstr &= " WHERE NENDO = '" & gNENDO & "'"
                    SQLstr &= "   AND TCD  = " & dr("TCD")
                    SQLstr &= "   AND HCD  = " & dr("HCD")
                    SQLstr &= "   AND DIV  = 'N'"

                    'UPDATE実行
                    If db.ExecuteSql5(SQLstr, -1) = 0 Then
                        'INSERTSQL文の設定
                        SQLstr = ""
                        ' This INSERT runs only when the UPDATE's ExecuteSql5 call returned 0, and
                        ' its values mirror the UPDATE so either path leaves the same row content.
                        SQLstr &= "INSERT INTO 状況県F"
                        SQLstr &= "  ("
                        SQLstr &= "   NENDO"
                        SQLstr &= "  ,TUKI"
                        SQLstr &= "  ,TCD"
                        SQLstr &= "  ,HCD"
                        SQLstr &= "  ,DIV"
                        SQLstr &= "  ,保険者F"
                        SQLstr &= "  ,ﾁｪｯｸF"
                        SQLstr &= "  ,ﾁｪｯｸ未F"
                        SQLstr &= "  ,集計F"
                        SQLstr &= "  ,印刷F"

                        SQLstr &= "  ,ﾌﾛｯﾋﾟｨF"
                        SQLstr &= "  ,完了F"
                        SQLstr &= "  ,ﾁｪｯｸ日付"
                        SQLstr &= "  ,ﾁｪｯｸ時間"
                        SQLstr &= "  ,印刷日付"
                        SQLstr &= "  ,印刷時間"
                        SQLstr &= ") Values  ("
                        SQLstr &= "'" & gNENDO & "'"
                        SQLstr &= ",Null"
                        SQLstr &= "," & dr("TCD")
                        SQLstr &= "," & dr("HCD")
                        SQLstr &= ",'N'"
                        SQLstr &= "," & 1    '保険者F
                        SQLstr &= ","
                        ' This test must stay identical to the one in the UPDATE above; otherwise
                        ' an inserted row and an updated row would get a different ﾁｪｯｸF for the
                        ' same 月年.
                        If (gNENDO.ToString("yyyyMMdd") < "20020101" And 月年 >= 7) Or _
                        ("20020101" <= gNENDO.ToString("yyyyMMdd") And gNENDO.ToString("yyyyMMdd") <= "20080101" And 月年 >= 13) Or _
                        ("20080101" <= gNENDO.ToString("yyyyMMdd") And 月年 >= 11) Then
                            SQLstr &= "1"
                        Else
                            SQLstr &= "0"
                        End If
                        SQLstr &= "," & 0    'ﾁｪｯｸ未F
                        SQLstr &= "," & 1    '集計F
                        SQLstr &= "," & 0    '印刷F

                        SQLstr &= "," & 0    'ﾌﾛｯﾋﾟｨF
                        SQLstr &= "," & 0    '完了F
                        SQLstr &= ",Null" 'ﾁｪｯｸ日付
                        SQLstr &= ",Null" 'ﾁｪｯｸ時間
                        SQLstr &= ",Null" '印刷日付
                        SQLstr &= ",Null" '印刷時間
                        SQLstr &= ")"
                        'INSERT実行
                        db.ExecuteSql5(SQLstr, -1)
                    End If
                Loop
            End If
            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK集 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        Return True
    End Function
    ''' <summary>
    ''' 戻(状況県F)
    ''' </summary>
    Public Function NSK戻(gTCD As Integer, gNENDO As Date) As Boolean
        ' NSK戻 undoes the print stage of the HCD 0, DIV 'N' row of 状況県F: it clears 印刷F, ﾌﾛｯﾋﾟｨF,
        ' 完了F and the check and print dates, and leaves 保険者F, ﾁｪｯｸF, ﾁｪｯｸ未F and 集計F as NSK集 set
        ' them.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try

            '対象SQL文の設定
            SQLstr = ""
            SQLstr &= " SELECT * FROM 状況県F"

            '提供データ選択
            SQLstr &= "  WHERE NENDO = '" & gNENDO & "'"
            SQLstr &= "    AND TCD   = " & gTCD
            SQLstr &= "    AND HCD   = " & 0
            SQLstr &= "    AND DIV   = 'N'"

            db.Connect("kokuho")
            '対象データの獲得
            dr = db.ExecuteSql2(SQLstr, -1)
            If dr.HasRows = True Then

                Do While dr.Read()
                    'SQL文の設定
                    SQLstr = ""
                    SQLstr &= "UPDATE 状況県F"
                    SQLstr &= "   SET 印刷F   = 0"

                    SQLstr &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SQLstr &= "      ,完了F   = 0"
                    SQLstr &= "      ,ﾁｪｯｸ日付 = Null"
                    SQLstr &= "      ,ﾁｪｯｸ時間 = Null"
                    SQLstr &= "      ,印刷日付 = Null"
                    SQLstr &= "      ,印刷時間 = Null"
                    '提供データ選択
                    SQLstr &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr &= "   AND TCD   = " & dr("TCD")
                    SQLstr &= "   AND HCD   = " & dr("HCD")
                    SQLstr &= "   AND DIV   = '" & dr("DIV") & "'"

                    'UPDATE実行
                    db.ExecuteSql5(SQLstr, -1)

                Loop
            End If
            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("NSK戻 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        Return True
    End Function

#End Region
#Region "状況F "
    ''' <summary>
    ''' 印刷(印刷無し)
    ''' </summary>
    Public Function NS印1(gTCD As Integer, gHCD As Integer, gNENDO As Date, g選択 As Integer, gSTRHCD As Integer, gENDHCD As Integer) As Boolean
        ' NS印1 marks the selected 状況F rows as printed without printing: each row's 印刷F is copied
        ' into ﾌﾛｯﾋﾟｨF, and the current date and time go into 印刷日付 and 印刷時間.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try

            'WORK展開用SQL文の設定
            SQLstr = ""
            SQLstr &= " SELECT * FROM 状況F as t1"
            ' Rows are chosen by NENDO, TCD, DIV 'N' and HCD between gSTRHCD and gENDHCD, then by
            ' g選択. With 0, only HCD = gHCD matches; with 1, every row whose 保険者マスタ SEL is 1
            ' matches and gHCD is ignored; any other value matches nothing. Example: g選択 = 1,
            ' gSTRHCD = 1, gENDHCD = 50 picks each DIV 'N' row in that HCD range whose master row
            ' has SEL 1.
            SQLstr &= "  WHERE NENDO = '" & gNENDO & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0)" & " OR " & "((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))" & " AND t1.DIV='N' AND t1.HCD between " & gSTRHCD & " And " & gENDHCD
            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQLstr, -1)


            ' An empty selection leaves 状況F untouched and still returns True.
            If dr.HasRows = True Then
                '読込でき次第
                Do While dr.Read()

                    SQLstr = ""
                    SQLstr &= "UPDATE 状況F"
                    ' 印刷F is copied rather than 1 written, so a row whose 印刷F is 0 gets ﾌﾛｯﾋﾟｨF 0,
                    ' and NS完 later copies that 0 into 完了F.
                    SQLstr &= "   SET ﾌﾛｯﾋﾟｨF  = " & dr("印刷F")
                    ' Date.Today and Date.Now are read again for each row, so rows updated across
                    ' a second boundary can carry different 印刷時間 values.
                    SQLstr &= "      ,印刷日付 = '" & Date.Today & "'"
                    SQLstr &= "      ,印刷時間 = '" & Date.Now.ToLongTimeString & "'"
                    SQLstr &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr &= "   AND TCD   = " & dr("TCD")
                    SQLstr &= "   AND HCD   = " & dr("HCD")
                    SQLstr &= "   AND DIV   = '" & dr("DIV") & "'"

                    db.ExecuteSql5(SQLstr, -1)

                Loop
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("NS印1 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        Return True
    End Function
    ''' <summary>
    ''' 印刷(印刷無)
    ''' </summary>
    Public Function NS印2(gTCD As Integer, gHCD As Integer, gNENDO As Date, g選択 As Integer, gSTRHCD As Integer, gENDHCD As Integer) As Boolean
        ' NS印2 uses the same row selection as NS印1 but only stamps 印刷日付 and 印刷時間; ﾌﾛｯﾋﾟｨF is left
        ' as it was, so a later NS完 copies whatever ﾌﾛｯﾋﾟｨF the row already held.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try

            'WORK展開用SQL文の設定
            SQLstr = ""
            SQLstr &= " SELECT * FROM 状況F as t1"
            SQLstr &= "  WHERE NENDO = '" & gNENDO & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0)" & " OR " & "((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))" & " AND t1.DIV='N' AND t1.HCD between " & gSTRHCD & " And " & gENDHCD
            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQLstr, -1)

            If dr.HasRows = True Then
                '読込でき次第
                Do While dr.Read()

                    'Update文の設定
                    SQLstr = ""
                    SQLstr &= "UPDATE 状況F"
                    SQLstr &= "   Set 印刷日付 = '" & Date.Today & "'"
                    SQLstr &= "      ,印刷時間 = '" & Date.Now.ToLongTimeString & "'"
                    SQLstr &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr &= "   AND TCD   = " & dr("TCD")
                    SQLstr &= "   AND HCD   = " & dr("HCD")
                    SQLstr &= "   AND DIV   = '" & dr("DIV") & "'"

                    db.ExecuteSql5(SQLstr, -1)

                Loop
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("NS印2 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        Return True
    End Function
    '2016/03/16
    ''' <summary>
    ''' 状況F更新
    ''' </summary>
    ''' <remarks>売上一覧表専用の状況F登録処理</remarks>
    Public Function NS画(gTCD As Integer, gHCD As Integer, gNENDO As Date, g選択 As Integer, gSTRHCD As Integer, gENDHCD As Integer, gFLG As Integer) As Boolean
        ' NS画 resets the selected 状況F rows: 前処理F and 画面F become 1, 更新F and ﾁｪｯｸF are raised to
        ' gFLG unless they are already 1, the later-stage flags go to 0, and all check, print and
        ' report dates are cleared. It then deletes the 事業年報 success-report entries in log情報 for
        ' gNENDO.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Dim ret As Boolean = False

        '権限の確認

        'セッション取得
        Dim ssno As Object = Session("Param")      'セッション№ 

        ' Session comes from the Page base class. When Session("Param") is Nothing, a newly built
        ' Param_Struct is used; otherwise the stored object is converted to Param_Struct, and that
        ' conversion sits outside the Try block.
        Dim scl As Param_Struct           '構造体
        '共有変数へ登録
        If ssno Is Nothing Then
            'セッション未設定時は初期値の構造体を使用
            Dim tscl As New Param_Struct

            scl = tscl
        Else
            'セッション設定時はセッションより取得
            scl = ssno                  '構造体     
        End If

        ' NSKCL runs before the Try block and before db.Connect, so a False result returns early
        ' without this method touching the database, and an exception from it does not get the NS画
        ' prefix.
        If scl.gken = "1" Then
            If Not NSKCL(gTCD, gHCD, gNENDO) Then
                ret = False
                Return ret
            End If
        End If

        Try


            SQLstr &= " SELECT * FROM 状況F as t1"
            SQLstr &= "  WHERE NENDO = '" & gNENDO & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0)" & " OR " & "((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))" & " AND t1.DIV='N' AND t1.HCD between " & gSTRHCD & " And " & gENDHCD
            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQLstr, -1)

            If dr.HasRows = True Then
                Do While dr.Read()
                    SQLstr = ""
                    SQLstr &= "UPDATE 状況F"
                    '2016/03/16
                    SQLstr &= "   SET 更新F = "
                    ' 更新F and ﾁｪｯｸF are never lowered here: a 1 is written back, and anything else
                    ' is replaced by gFLG. Example: 更新F 0 with gFLG 1 becomes 1, and 更新F 1 with
                    ' gFLG 0 stays 1.
                    If (dr("更新F") = 1) Then
                        SQLstr = SQLstr & dr("更新F")
                    Else
                        SQLstr &= gFLG ' 追加 '2016/03/17
                    End If
                    SQLstr &= "   ,ﾁｪｯｸF = "
                    If (dr("ﾁｪｯｸF") = 1) Then
                        SQLstr = SQLstr & dr("ﾁｪｯｸF")
                    Else
                        SQLstr &= gFLG ' 追加 '2016/03/17
                    End If
                    ' The remaining flags take fixed values, so after NS画 the fields 印刷F, ﾌﾛｯﾋﾟｨF
                    ' and 完了F are 0 until later steps set them.
                    SQLstr &= "      ,前処理F = 1"
                    SQLstr &= "      ,画面F   = 1"
                    SQLstr &= "      ,印刷F   = 0"
                    SQLstr &= "      ,集計F   = 0"
                    SQLstr &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SQLstr &= "      ,完了F   = 0"
                    SQLstr &= "      ,ﾁｪｯｸ日付 = Null"
                    SQLstr &= "      ,ﾁｪｯｸ時間 = Null"
                    SQLstr &= "      ,印刷日付 = Null"
                    SQLstr &= "      ,印刷時間 = Null"
                    SQLstr &= "      ,報告日付 = Null"
                    SQLstr &= "      ,報告時間 = Null"

                    SQLstr &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr &= "   AND TCD   = " & dr("TCD")
                    SQLstr &= "   AND HCD   = " & dr("HCD")
                    SQLstr &= "   AND DIV   = '" & dr("DIV") & "'"

                    '2016/03/16
                    db.ExecuteSql5(SQLstr, -1)
                Loop
            End If
            ' The delete runs once per call, after the reader is disposed, however many rows
            ' matched. It filters only by NENDO, 業務 and 動作内容, so it removes those log entries for
            ' every TCD and HCD of gNENDO.
            dr.Dispose()

            'log情報の削除（県への報告（成功）情報の削除）066
            SQLstr = "Delete From log情報 Where NENDO ='" & gNENDO & "' And 業務 = '事業年報' And 動作内容 = '県への報告（成功）';"
            db.ExecuteSql5(SQLstr, -1)

        Catch ex As Exception
            Throw New Exception("NS画 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        '正常終了
        ret = True
        ' ret is False only on the NSKCL early return; database errors come back as exceptions
        ' instead.
        Return ret
    End Function
    ''' <summary>
    ''' 完了
    ''' </summary>
    Public Function NS完(gTCD As Integer, gHCD As Integer, gNENDO As Date) As Boolean
        ' NS完 works on the single row with exactly gHCD, with no g選択 or HCD range: 完了F takes the
        ' row's ﾌﾛｯﾋﾟｨF, and 報告日付 and 報告時間 get the current date and time.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try
            'WORK展開用SQL文の設定
            SQLstr = ""
            SQLstr = SQLstr & " SELECT * FROM 状況F as t1"
            SQLstr = SQLstr & "  WHERE t1.NENDO = '" & gNENDO & "'"
            SQLstr = SQLstr & "    AND t1.TCD  =" & gTCD
            SQLstr = SQLstr & "    AND t1.HCD=" & gHCD
            SQLstr = SQLstr & "    AND t1.DIV='N'"
            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQLstr, -1)
            If dr.HasRows = True Then
                Do While dr.Read()
                    'Update文の設定
                    SQLstr = ""
                    SQLstr &= "UPDATE 状況F"
                    ' 完了F follows ﾌﾛｯﾋﾟｨF, so it becomes 1 only if ﾌﾛｯﾋﾟｨF was set earlier, for
                    ' example by NS印1; NS画 and NS更 reset ﾌﾛｯﾋﾟｨF to 0, after which NS完 writes 0.
                    SQLstr &= "   SET 完了F = " & dr("ﾌﾛｯﾋﾟｨF")          '2013/07/05　「原F」→「ﾌﾛｯﾋﾟｨF」
                    SQLstr &= "      ,報告日付 = '" & Date.Today & "'"
                    SQLstr &= "      ,報告時間 = '" & Date.Now.ToLongTimeString & "'"
                    SQLstr &= " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr &= "   AND TCD  = " & dr("TCD")
                    SQLstr &= "   AND HCD  = " & dr("HCD")
                    SQLstr &= "   AND DIV  = '" & dr("DIV") & "'"

                    db.ExecuteSql5(SQLstr, -1)
                Loop
            End If
            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("NS完 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        '正常終了
        Return True
    End Function
    ''' <summary>
    ''' 更新(状況F)
    ''' </summary>
    Public Function NS更(gTCD As Integer, gHCD As Integer, gNENDO As Date, g選択 As Integer) As Boolean
        ' NS更 sets ﾁｪｯｸF on the selected 状況F rows from 更新F and clears every later flag and all
        ' check, print and report dates; 更新F itself is left unchanged.
        Dim SQLstr As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon

        Try
            'WORK展開用SQL文の設定
            SQLstr = ""
            SQLstr = SQLstr & " SELECT * FROM 状況F as t1"
            ' The g選択 logic is the same as in the printing methods, but the HCD range is fixed at
            ' 1 to 887 rather than passed in, so HCD 0 rows never match here.
            SQLstr = SQLstr & "  WHERE t1.NENDO = '" & gNENDO & "'" & " AND t1.TCD = " & gTCD & " AND ((HCD = " & gHCD & " AND " & g選択 & " = 0)" & " Or ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD And HCD=t1.HCD) = 1 AND " & g選択 & " = 1)) AND t1.DIV='N' AND t1.HCD between 1 AND 887"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQLstr, -1)
            If dr.HasRows = True Then
                Do While dr.Read()
                    'Update文の設定
                    SQLstr = ""
                    SQLstr = SQLstr & "UPDATE 状況F"
                    SQLstr = SQLstr & "   SET ﾁｪｯｸF ="
                    ' ﾁｪｯｸF mirrors 更新F: a row given 更新F 1 by NS画 keeps ﾁｪｯｸF 1, while a row with
                    ' 更新F 0 loses an earlier ﾁｪｯｸF of 1.
                    If dr("更新F") = 1 Then
                        SQLstr = SQLstr & "1" & ""
                    Else
                        SQLstr = SQLstr & "0" & ""
                    End If
                    SQLstr = SQLstr & "      ,ﾁｪｯｸ未F = 0"
                    SQLstr = SQLstr & "      ,印刷F   = 0"
                    SQLstr = SQLstr & "      ,集計F   = 0"
                    SQLstr = SQLstr & "      ,ﾌﾛｯﾋﾟｨF = 0"
                    SQLstr = SQLstr & "      ,完了F   = 0"
                    SQLstr = SQLstr & "      ,ﾁｪｯｸ日付= Null"
                    SQLstr = SQLstr & "      ,ﾁｪｯｸ時間= Null"
                    SQLstr = SQLstr & "      ,印刷日付= Null"
                    SQLstr = SQLstr & "      ,印刷時間= Null"

                    SQLstr = SQLstr & "      ,報告日付= Null"       '2013/10/06 追加
                    SQLstr = SQLstr & "      ,報告時間= Null"       '2013/10/06 追加

                    SQLstr = SQLstr & " WHERE NENDO = '" & dr("NENDO") & "'"
                    SQLstr = SQLstr & "   AND TCD  = " & dr("TCD")
                    SQLstr = SQLstr & "   AND HCD  = " & dr("HCD")
                    SQLstr = SQLstr & "   AND DIV  = '" & dr("DIV") & "'"

                    db.ExecuteSql5(SQLstr, -1)
                Loop
            End If
            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("NS更 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        '正常終了
        Return True
    End Function

#End Region


End Class
End Namespace
