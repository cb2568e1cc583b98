' Copies groups of four values from 別表N into the N2313 to N2316 columns of N一覧表, one group per
' update method. Open connects db with the name "kokuho", and the update methods send their SQL
' through that same db field, so Open comes first and Close comes last. Each 事N30x更新 method
' selects the N一覧表 rows with 大区分 1 and the given 中区分 that have a matching 別表N row on TCD, HCD, 区分
' and 年月 = TUKI. It then issues one UPDATE per selected row. The six methods build the same query
' shape and differ only in which four 別表N columns they read.
Imports System.Web
Imports KLTAN13.C_Kyoutuu

Namespace KLTAN13
    Partial Public Class ClsSumm
        Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
        Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
        Public gﾈﾝｹﾞﾂ As Date
        Public gﾈﾝﾄﾞ As Date
        Public gdiv As Integer
        Private gchkkey As String
        Private cm As New ClsCommon
        Private db As New OdbcDbIf
        ''' <summary>
        ''' Set to True only after db.Connect returns without throwing, and back to False only after
        ''' both Disconnect and Dispose succeed, so a failed Open or Close leaves the previous value
        ''' in place.
        ''' </summary>
        Private ConFlg As Boolean = False

        ''' <summary>
        ''' データベースOPEN
        ''' </summary>
        ''' <remarks>
        ''' Module	: Open()
        ''' 
        ''' <para>解説:</para>
        ''' データベースをオープンします
        ''' </remarks>
        Public Function Open() As Boolean
            ' The result starts as False, but the Catch always rethrows, so a caller sees either
            ' True or an exception and never a returned False.
            Open = False
            Try
                ' The connection name is passed as the literal "kokuho"; any exception from this
                ' call skips the two assignments below.
                db.Connect("kokuho")
                ConFlg = True
                Open = True
            Catch ex As Exception
                ' Wraps the failure with the prefix "Open " and keeps the original as
                ' InnerException; for example, a failure message "timeout" reaches the caller as
                ' "Open timeout".
                Throw New Exception("Open " & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' 閉じる
        ''' </summary>
        ''' <remarks>
        ''' Module	: Close()
        ''' 
        ''' <para>解説:</para>
        ''' データベースを閉じます
        ''' </remarks>
        Public Function Close() As Boolean
            ' As in Open, a False result is never returned: the method either finishes with True
            ' or throws.
            Close = False
            Try
                ' Disconnect runs before Dispose, and if Disconnect throws, Dispose is skipped and
                ' ConFlg stays True.
                db.Disconnect()
                db.Dispose()
                ConFlg = False
                Close = True
            Catch ex As Exception
                ' The prefix "Close " tells a caller which step failed while the inner exception
                ' keeps the original detail.
                Throw New Exception("Close " & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　2)納品書区分別合計表（当月・累計）（N301）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N301更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN301を更新します
        ''' </remarks>
        Public Function 事N301更新(g中区分 As Integer) As Boolean
            ' Declared outside the Try and set to Nothing so that the Finally block can check it
            ' even when ExecuteSql2 throws before any reader exists.
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N301更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            strSQL &= ",tb2.N_2 as tb2_N_2"
            strSQL &= ",tb2.N_3 as tb2_N_3"
            strSQL &= ",tb2.N_4 as tb2_N_4"
            strSQL &= ",tb2.N_5 as tb2_N_5"
            strSQL &= " from N一覧表 as tb1"
            ' The inner join keeps only N一覧表 rows that have a 別表N partner with the same TCD, HCD
            ' and 区分 and with TUKI equal to 年月; N一覧表 rows without a partner are left unchanged.
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            ' g中区分 is an Integer and is appended as a bare number; with g中区分 = 3 the filter reads
            ' "tb1.大区分 = 1 and tb1.中区分 = 3".
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                ' The reader stays open for the whole loop, so each UPDATE below is sent while
                ' rows are still being read.
                dr = db.ExecuteSql2(strSQL, -1)
                ' When no row matches, the loop is skipped and the method still reports True, so
                ' True means "finished without error", not "something was updated".
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' The 別表N columns N_2, N_3, N_4 and N_5 go in order into N2313, N2314,
                        ' N2315 and N2316; the values are concatenated as they come from the
                        ' reader, without quotes.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_2")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_3")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_4")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_5")
                        ' The WHERE clause repeats all six key values of the selected row, so each
                        ' statement targets exactly the rows that share that key; for example TCD
                        ' 10 and HCD 20 give "where TCD = 10 and HCD = 20 and 大区分 = 1 ...".
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        ' 年月 is the only key value enclosed in single quotes; the other keys are
                        ' written as bare literals.
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        ' Each UPDATE is executed on its own, so if a later row fails, the rows
                        ' already written stay updated and the exception is rethrown below.
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N301更新 = True

            Catch ex As Exception
                ' The message prefix is the method name, which distinguishes this failure from
                ' those of the five parallel methods that share the same SQL shape.
                Throw New Exception("事N301更新 " & ex.Message, ex)
            Finally
                ' Runs on both success and failure and disposes the reader, so an exception in the
                ' loop does not leave it open.
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　3)納品書区分別合計表（当月・累計）（N302）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N302更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN302を更新します
        ''' </remarks>
        Public Function 事N302更新(g中区分 As Integer) As Boolean
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N302更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            ' Same query as 事N301更新 but reads N_12 to N_15, which are offset by ten from that
            ' method's source columns.
            strSQL &= ",tb2.N_12 as tb2_N_12"
            strSQL &= ",tb2.N_13 as tb2_N_13"
            strSQL &= ",tb2.N_14 as tb2_N_14"
            strSQL &= ",tb2.N_15 as tb2_N_15"
            strSQL &= " from N一覧表 as tb1"
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            ' Uses the same filter as every other update method, so for one 中区分 all six methods
            ' select the same N一覧表 rows.
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                dr = db.ExecuteSql2(strSQL, -1)
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' Writes to the same four target columns as 事N301更新, so running both for
                        ' one 中区分 leaves whichever method ran last in N2313 to N2316.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_12")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_13")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_14")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_15")
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N302更新 = True

            Catch ex As Exception
                Throw New Exception("事N302更新 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　4)納品書区分別合計表（当月・累計）（N303）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N303更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN303を更新します
        ''' </remarks>
        Public Function 事N303更新(g中区分 As Integer) As Boolean
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N303更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            ' Reads the group N_22 to N_25; only this column group and the exception prefix
            ' distinguish this method.
            strSQL &= ",tb2.N_22 as tb2_N_22"
            strSQL &= ",tb2.N_23 as tb2_N_23"
            strSQL &= ",tb2.N_24 as tb2_N_24"
            strSQL &= ",tb2.N_25 as tb2_N_25"
            strSQL &= " from N一覧表 as tb1"
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                dr = db.ExecuteSql2(strSQL, -1)
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' N_22 to N_25 are written in order into N2313 to N2316, replacing
                        ' whatever an earlier update method stored there.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_22")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_23")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_24")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_25")
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        ' One UPDATE per joined row; rows handled before a failure keep their new
                        ' values.
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N303更新 = True

            Catch ex As Exception
                Throw New Exception("事N303更新 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　5)納品書区分別合計表（当月・累計）（N304）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N304更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN304を更新します
        ''' </remarks>
        Public Function 事N304更新(g中区分 As Integer) As Boolean
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N304更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            ' Reads the group N_32 to N_35, continuing the step of ten between the first four
            ' methods.
            strSQL &= ",tb2.N_32 as tb2_N_32"
            strSQL &= ",tb2.N_33 as tb2_N_33"
            strSQL &= ",tb2.N_34 as tb2_N_34"
            strSQL &= ",tb2.N_35 as tb2_N_35"
            strSQL &= " from N一覧表 as tb1"
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                dr = db.ExecuteSql2(strSQL, -1)
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' The mapping keeps its order: the lowest source column goes to N2313 and
                        ' the highest goes to N2316.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_32")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_33")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_34")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_35")
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N304更新 = True

            Catch ex As Exception
                Throw New Exception("事N304更新 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　6)納品書区分別合計表（当月・累計）（N305）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N305更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN305を更新します
        ''' </remarks>
        Public Function 事N305更新(g中区分 As Integer) As Boolean
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N305更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            ' Reads the group N_42 to N_45; the join and filter are identical to the methods
            ' above.
            strSQL &= ",tb2.N_42 as tb2_N_42"
            strSQL &= ",tb2.N_43 as tb2_N_43"
            strSQL &= ",tb2.N_44 as tb2_N_44"
            strSQL &= ",tb2.N_45 as tb2_N_45"
            strSQL &= " from N一覧表 as tb1"
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                dr = db.ExecuteSql2(strSQL, -1)
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' N_42 to N_45 replace the current N2313 to N2316 for each matched row
                        ' with 大区分 1 and the given 中区分.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_42")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_43")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_44")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_45")
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N305更新 = True

            Catch ex As Exception
                ' Keeps the original exception as InnerException under the prefix "事N305更新 ".
                Throw New Exception("事N305更新 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' 事業所別数量集計表　7)納品書区分別合計表（当月・累計）（N306）の更新処理
        ''' </summary>
        ''' <remarks>
        ''' Module	: 事N306更新()
        ''' 
        ''' <para>解説:</para>
        ''' 指定された中区分のN306を更新します
        ''' </remarks>
        Public Function 事N306更新(g中区分 As Integer) As Boolean
            Dim dr As Odbc.OdbcDataReader = Nothing
            事N306更新 = False
            Dim strSQL As String
            '-------------------------------------------------------------
            'SQL文作成（N一覧表内のデータ抽出）
            '-------------------------------------------------------------
            strSQL = "select "
            strSQL &= " tb1.TCD as tb1_TCD"
            strSQL &= ",tb1.HCD as tb1_HCD"
            strSQL &= ",tb1.大区分 as tb1_大区分"
            strSQL &= ",tb1.中区分 as tb1_中区分"
            strSQL &= ",tb1.区分 as tb1_区分"
            strSQL &= ",tb1.年月 as tb1_年月"
            strSQL &= ",tb1.N2313 as tb1_N2313"
            strSQL &= ",tb1.N2314 as tb1_N2314"
            strSQL &= ",tb1.N2315 as tb1_N2315"
            strSQL &= ",tb1.N2316 as tb1_N2316"
            ' Reads N_102 to N_105, which breaks the step of ten used by the other methods; the
            ' query and target columns are the same.
            strSQL &= ",tb2.N_102 as tb2_N_102"
            strSQL &= ",tb2.N_103 as tb2_N_103"
            strSQL &= ",tb2.N_104 as tb2_N_104"
            strSQL &= ",tb2.N_105 as tb2_N_105"
            strSQL &= " from N一覧表 as tb1"
            strSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
            strSQL &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

            Try
                dr = db.ExecuteSql2(strSQL, -1)
                If dr.HasRows Then
                    While dr.Read()
                        Dim sqlstr As String

                        'UPDATE文作成
                        sqlstr = "UPDATE N一覧表 SET "
                        ' N_102 to N_105 are written into the same four columns as every other
                        ' update method.
                        sqlstr += " N2313 =  " & dr.Item("tb2_N_102")
                        sqlstr += ",N2314 =  " & dr.Item("tb2_N_103")
                        sqlstr += ",N2315 =  " & dr.Item("tb2_N_104")
                        sqlstr += ",N2316 =  " & dr.Item("tb2_N_105")
                        sqlstr += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                        sqlstr += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "';"
                        ' Executed once per row while the reader is still positioned on that row.
                        db.ExecuteSql(sqlstr, -1)

                    End While
                End If
                事N306更新 = True

            Catch ex As Exception
                Throw New Exception("事N306更新 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    ' The reader is released here whether the loop finished or an exception was
                    ' rethrown.
                    dr.Dispose()
                End If
            End Try
        End Function

    End Class
End Namespace
