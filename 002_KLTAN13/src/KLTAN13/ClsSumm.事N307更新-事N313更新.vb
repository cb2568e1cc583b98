' Copies figures from 別表N into the summary tables N一覧表 and X3一覧表 for rows whose 大区分 is 1 and whose
' 中区分 equals the caller's value. Each function follows the same path. It builds a SELECT that
' inner-joins the summary table to 別表N, opens a reader through db.ExecuteSql2, and issues one
' UPDATE per joined row through db.ExecuteSql. The functions differ only in which 別表N columns they
' read and which summary columns they overwrite. 事N313更新 is the only one that targets X3一覧表. Each
' returns True once its loop ends, rethrows any error with its own name prefixed, and disposes the
' reader in Finally.
Namespace KLTAN13
Partial Public Class ClsSumm


    '340.　事業別表N（307の1）
    Public Function 事N307更新(ByVal g中区分 As Integer) As Boolean
        ' The reader is set to Nothing before the Try so the Finally check is valid even when
        ' ExecuteSql2 throws before assigning it.
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N307更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N307更新 = False
        'データ取得
        StrSql = "select "
        ' The summary table's key columns get a tb1_ alias prefix so the update loop can read them
        ' by name without clashing with the 別表N columns, which get a tb2_ prefix.
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.N2313 as tb1_N2313"
        StrSql = StrSql + ",tb1.N2314 as tb1_N2314"
        StrSql = StrSql + ",tb1.N2315 as tb1_N2315"
        StrSql = StrSql + ",tb1.N2316 as tb1_N2316"
        ' These four 別表N columns are copied in order: N_52 to N2313, N_53 to N2314, N_54 to N2315
        ' and N_55 to N2316.
        StrSql = StrSql + ",tb2.N_52 as tb2_N_52"
        StrSql = StrSql + ",tb2.N_53 as tb2_N_53"
        StrSql = StrSql + ",tb2.N_54 as tb2_N_54"
        StrSql = StrSql + ",tb2.N_55 as tb2_N_55"
        StrSql = StrSql + " from N一覧表 as tb1"
        ' The join matches TCD, HCD and 区分 directly, and 年月 against 別表N's TUKI. Summary rows with
        ' no matching 別表N row are not selected and keep their current values. If several 別表N rows
        ' match one summary row, that row is updated once per match and the last one read wins.
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        ' g中区分 is an Integer, so it is appended as plain digits. For example, 3 yields "and
        ' tb1.中区分 = 3".
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            ' When the join returns nothing, no update runs and the function still returns True.
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE N一覧表 SET "
                    ' Each 別表N value is concatenated into the statement as text rather than passed
                    ' as a parameter, so the value's string form goes straight into the SQL.
                    StrUp += " N2313 =  " & objRd("tb2_N_52")
                    StrUp += ",N2314 =  " & objRd("tb2_N_53")
                    StrUp += ",N2315 =  " & objRd("tb2_N_54")
                    StrUp += ",N2316 =  " & objRd("tb2_N_55")
                    ' The WHERE clause repeats all six key columns of the selected row, so each
                    ' UPDATE targets only rows sharing that exact key. The five numeric keys are
                    ' unquoted, while 年月 is wrapped in single quotes as a string literal.
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' Each row's update is executed on its own while the reader is still open. If
                    ' one fails partway through, the rows already updated stay changed and the
                    ' exception leaves the loop.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N307更新 = True
            ' Exit Function leaves with True, and the Finally block still runs to dispose the
            ' reader.
            Exit Function
        Catch ex As Exception
            ' Every failure surfaces as an exception whose message starts with the function name,
            ' with the original error kept as InnerException, so callers get an exception, never a
            ' False return.
            Throw New Exception("事N307更新 " & ex.Message, ex)
        Finally
            ' Disposing the reader releases it whether the loop finished or threw.
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Runs the same flow as 事N307更新 but copies 別表N columns N_62 to N_65 into the same N2313 to
    ''' N2316 columns. Calling both with the same g中区分 leaves the values of whichever runs later.
    ''' </summary>
    Public Function 事N308更新(ByVal g中区分 As Integer) As Boolean
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N308更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N308更新 = False
        'データ取得
        StrSql = "select "
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.N2313 as tb1_N2313"
        StrSql = StrSql + ",tb1.N2314 as tb1_N2314"
        StrSql = StrSql + ",tb1.N2315 as tb1_N2315"
        StrSql = StrSql + ",tb1.N2316 as tb1_N2316"
        ' Source columns for this variant, mapped in order: N_62 to N2313, N_63 to N2314, N_64 to
        ' N2315 and N_65 to N2316.
        StrSql = StrSql + ",tb2.N_62 as tb2_N_62"
        StrSql = StrSql + ",tb2.N_63 as tb2_N_63"
        StrSql = StrSql + ",tb2.N_64 as tb2_N_64"
        StrSql = StrSql + ",tb2.N_65 as tb2_N_65"
        StrSql = StrSql + " from N一覧表 as tb1"
        ' The join keys match 事N307更新, so the same summary rows are selected for a given g中区分.
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE N一覧表 SET "
                    StrUp += " N2313 =  " & objRd("tb2_N_62")
                    StrUp += ",N2314 =  " & objRd("tb2_N_63")
                    StrUp += ",N2315 =  " & objRd("tb2_N_64")
                    StrUp += ",N2316 =  " & objRd("tb2_N_65")
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' One UPDATE per joined row, executed immediately, as in the other functions
                    ' here.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N308更新 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("事N308更新 " & ex.Message, ex)
        Finally
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Runs the same flow again, this time sourcing from the A-suffixed columns N_41A to N_44A of
    ''' 別表N and writing them to N2313 to N2316.
    ''' </summary>
    Public Function 事N309更新(ByVal g中区分 As Integer) As Boolean
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N309更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N309更新 = False
        'データ取得
        StrSql = "select "
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.N2313 as tb1_N2313"
        StrSql = StrSql + ",tb1.N2314 as tb1_N2314"
        StrSql = StrSql + ",tb1.N2315 as tb1_N2315"
        StrSql = StrSql + ",tb1.N2316 as tb1_N2316"
        ' The A suffix is part of the 別表N column names, and the aliases keep it, so the reads
        ' below must use tb2_N_41A and so on.
        StrSql = StrSql + ",tb2.N_41A as tb2_N_41A"
        StrSql = StrSql + ",tb2.N_42A as tb2_N_42A"
        StrSql = StrSql + ",tb2.N_43A as tb2_N_43A"
        StrSql = StrSql + ",tb2.N_44A as tb2_N_44A"
        StrSql = StrSql + " from N一覧表 as tb1"
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE N一覧表 SET "
                    ' N_41A to N_44A map in order onto N2313 to N2316.
                    StrUp += " N2313 =  " & objRd("tb2_N_41A")
                    StrUp += ",N2314 =  " & objRd("tb2_N_42A")
                    StrUp += ",N2315 =  " & objRd("tb2_N_43A")
                    StrUp += ",N2316 =  " & objRd("tb2_N_44A")
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' Each row's update is executed separately, so a failure partway through keeps
                    ' the earlier rows' changes.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N309更新 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("事N309更新 " & ex.Message, ex)
        Finally
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same flow, copying 別表N columns N_45A to N_48A into N2313 to N2316 of N一覧表 for the requested
    ''' 中区分.
    ''' </summary>
    Public Function 事N310更新(ByVal g中区分 As Integer) As Boolean
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N310更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N310更新 = False
        'データ取得
        StrSql = "select "
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.N2313 as tb1_N2313"
        StrSql = StrSql + ",tb1.N2314 as tb1_N2314"
        StrSql = StrSql + ",tb1.N2315 as tb1_N2315"
        StrSql = StrSql + ",tb1.N2316 as tb1_N2316"
        ' The four source columns are read by their tb2_ aliases in the loop below, in the same
        ' order they map onto N2313 to N2316.
        StrSql = StrSql + ",tb2.N_45A as tb2_N_45A"
        StrSql = StrSql + ",tb2.N_46A as tb2_N_46A"
        StrSql = StrSql + ",tb2.N_47A as tb2_N_47A"
        StrSql = StrSql + ",tb2.N_48A as tb2_N_48A"
        StrSql = StrSql + " from N一覧表 as tb1"
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE N一覧表 SET "
                    StrUp += " N2313 =  " & objRd("tb2_N_45A")
                    StrUp += ",N2314 =  " & objRd("tb2_N_46A")
                    StrUp += ",N2315 =  " & objRd("tb2_N_47A")
                    StrUp += ",N2316 =  " & objRd("tb2_N_48A")
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' One UPDATE per joined row.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N310更新 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("事N310更新 " & ex.Message, ex)
        Finally
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same flow, copying 別表N columns N_82 to N_85 into N2313 to N2316 of N一覧表.
    ''' </summary>
    Public Function 事N311更新(ByVal g中区分 As Integer) As Boolean
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N311更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N311更新 = False
        'データ取得
        StrSql = "select "
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.N2313 as tb1_N2313"
        StrSql = StrSql + ",tb1.N2314 as tb1_N2314"
        StrSql = StrSql + ",tb1.N2315 as tb1_N2315"
        StrSql = StrSql + ",tb1.N2316 as tb1_N2316"
        ' Mapped in order: N_82 to N2313, N_83 to N2314, N_84 to N2315 and N_85 to N2316.
        StrSql = StrSql + ",tb2.N_82 as tb2_N_82"
        StrSql = StrSql + ",tb2.N_83 as tb2_N_83"
        StrSql = StrSql + ",tb2.N_84 as tb2_N_84"
        StrSql = StrSql + ",tb2.N_85 as tb2_N_85"
        StrSql = StrSql + " from N一覧表 as tb1"
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE N一覧表 SET "
                    StrUp += " N2313 =  " & objRd("tb2_N_82")
                    StrUp += ",N2314 =  " & objRd("tb2_N_83")
                    StrUp += ",N2315 =  " & objRd("tb2_N_84")
                    StrUp += ",N2316 =  " & objRd("tb2_N_85")
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' One UPDATE per joined row, keyed on the same six columns as the other
                    ' functions.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N311更新 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("事N311更新 " & ex.Message, ex)
        Finally
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow but reads X3一覧表 instead of N一覧表 and overwrites six columns there,
    ''' X3812 to X3817, from 別表N columns N_111 to N_116. The filter is still 大区分 = 1 plus the
    ''' caller's 中区分.
    ''' </summary>
    Public Function 事N313更新(ByVal g中区分 As Integer) As Boolean
        Dim objRd As System.Data.Odbc.OdbcDataReader
        objRd = Nothing
        事N313更新 = Nothing
        Dim StrSql As String
        Dim StrUp As String
        事N313更新 = False
        'データ取得
        StrSql = "select "
        StrSql = StrSql + " tb1.TCD as tb1_TCD"
        StrSql = StrSql + ",tb1.HCD as tb1_HCD"
        StrSql = StrSql + ",tb1.大区分 as tb1_大区分"
        StrSql = StrSql + ",tb1.中区分 as tb1_中区分"
        StrSql = StrSql + ",tb1.区分 as tb1_区分"
        StrSql = StrSql + ",tb1.年月 as tb1_年月"
        StrSql = StrSql + ",tb1.X3812 as tb1_X3812"
        StrSql = StrSql + ",tb1.X3813 as tb1_X3813"
        StrSql = StrSql + ",tb1.X3814 as tb1_X3814"
        StrSql = StrSql + ",tb1.X3815 as tb1_X3815"
        ' X3817 is listed before X3816 here, matching the crossed mapping used in the UPDATE
        ' below.
        StrSql = StrSql + ",tb1.X3817 as tb1_X3817"
        StrSql = StrSql + ",tb1.X3816 as tb1_X3816"
        StrSql = StrSql + ",tb2.N_111 as tb2_N_111"
        StrSql = StrSql + ",tb2.N_112 as tb2_N_112"
        StrSql = StrSql + ",tb2.N_113 as tb2_N_113"
        StrSql = StrSql + ",tb2.N_114 as tb2_N_114"
        StrSql = StrSql + ",tb2.N_115 as tb2_N_115"
        StrSql = StrSql + ",tb2.N_116 as tb2_N_116"
        ' The join keys are the same as for N一覧表. Only the target table differs, so X3一覧表 must
        ' carry the same TCD, HCD, 大区分, 中区分, 区分 and 年月 columns.
        StrSql = StrSql + " from X3一覧表 as tb1"
        StrSql = StrSql + " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        StrSql = StrSql + "  where  tb1.大区分 = 1 "
        StrSql = StrSql + "  and   tb1.中区分 =  " & g中区分
        Try
            objRd = db.ExecuteSql2(StrSql, -1)
            If objRd.HasRows = True Then
                While objRd.Read()
                    StrUp = "UPDATE X3一覧表 SET "
                    ' N_111 to N_114 map straight across to X3812 to X3815.
                    StrUp += " X3812 =  " & objRd("tb2_N_111")
                    StrUp += ",X3813 =  " & objRd("tb2_N_112")
                    StrUp += ",X3814 =  " & objRd("tb2_N_113")
                    StrUp += ",X3815 =  " & objRd("tb2_N_114")
                    ' The last pair is crossed: N_115 goes to X3817 and N_116 goes to X3816. Keep
                    ' that pairing when editing these lines.
                    StrUp += ",X3817 =  " & objRd("tb2_N_115")
                    StrUp += ",X3816 =  " & objRd("tb2_N_116")
                    ' The WHERE clause keys on all six columns read from X3一覧表, with 年月 quoted as
                    ' in the other functions.
                    StrUp += " where TCD  = " & objRd("tb1_TCD")
                    StrUp += " and HCD = " & objRd("tb1_HCD")
                    StrUp += " and 大区分 = " & objRd("tb1_大区分")
                    StrUp += " and 中区分 = " & objRd("tb1_中区分")
                    StrUp += " and 区分  = " & objRd("tb1_区分")
                    StrUp += " and 年月 = '" & objRd("tb1_年月") & "';"
                    ' Each X3一覧表 row is updated on its own, as the join rows are read.
                    db.ExecuteSql(StrUp, -1)
                End While
            End If
            事N313更新 = True
            Exit Function
        Catch ex As Exception
            ' Errors from either the select or any update are rethrown with this function's name
            ' as the message prefix.
            Throw New Exception("事N313更新 " & ex.Message, ex)
        Finally
            If objRd IsNot Nothing Then
                objRd.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
