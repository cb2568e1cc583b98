' Recomputes totals stored in GETUC02 rows from figures in CC_01. The caller sets the three public
' fields, and db must be ready, before calling GC_22更新6. The method selects the GETUC02 rows that
' match those fields, then reads them one at a time. For each row it builds a single UPDATE in
' which every target column comes from a Refer2 lookup on CC_01, filtered by that row's TUKI, TCD
' and HCD, a DIV value or range, and 区分 = 2. Each UPDATE is run while the reader is still open.
Namespace KLTAN13
Partial Public Class ClsGTenki
    ''' <summary>
    ''' These three fields are the selection keys for the query. They are pasted into the WHERE
    ''' clause as literal text, so they must hold their values before GC_22更新6 runs.
    ''' </summary>
    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Public gﾈﾝｹﾞﾂ As Date

    ''' <summary>
    ''' Because db is declared As Object, ExecuteSql2 and ExecuteSql are bound late. They are
    ''' resolved only at run time, so a wrong name or signature fails only when the line executes.
    ''' </summary>
    Private db As Object

    Public Function GC_22更新6() As Boolean
        Dim rsData As System.Data.Odbc.OdbcDataReader = Nothing
        ' The result stays False unless the whole loop finishes without throwing.
        GC_22更新6 = False

        Dim SQLSTR As String = "select "
        SQLSTR += " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR += ",tb1.NENDO as tb1_NENDO"
        SQLSTR += ",tb1.TUKI as tb1_TUKI"
        SQLSTR += ",tb1.TCD as tb1_TCD"
        SQLSTR += ",tb1.HCD as tb1_HCD"
        SQLSTR += ",tb1.DIV as tb1_DIV"
        SQLSTR += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTR += ",tb1.G0C187 as tb1_G0C187"
        SQLSTR += ",tb1.G0C188 as tb1_G0C188"
        SQLSTR += ",tb1.G0C189 as tb1_G0C189"
        SQLSTR += ",tb1.G0C193 as tb1_G0C193"
        SQLSTR += ",tb1.G0C194 as tb1_G0C194"
        SQLSTR += ",tb1.G0C195 as tb1_G0C195"
        SQLSTR += ",tb1.G0C438 as tb1_G0C438"
        SQLSTR += ",tb1.G0C439 as tb1_G0C439"
        SQLSTR += ",tb1.G0C440 as tb1_G0C440"
        SQLSTR += ",tb1.G0C441 as tb1_G0C441"
        SQLSTR += ",tb1.G0C442 as tb1_G0C442"
        SQLSTR += ",tb1.G0C443 as tb1_G0C443"
        SQLSTR += ",tb1.G0C444 as tb1_G0C444"
        SQLSTR += ",tb1.G0C445 as tb1_G0C445"
        SQLSTR += ",tb1.G0C446 as tb1_G0C446"
        SQLSTR += ",tb1.G0C450 as tb1_G0C450"
        SQLSTR += ",tb1.G0C451 as tb1_G0C451"
        SQLSTR += ",tb1.G0C452 as tb1_G0C452"
        SQLSTR += ",tb1.G0C453 as tb1_G0C453"
        SQLSTR += ",tb1.G0C454 as tb1_G0C454"
        SQLSTR += ",tb1.G0C455 as tb1_G0C455"
        SQLSTR += ",tb1.G0C456 as tb1_G0C456"
        SQLSTR += ",tb1.G0C457 as tb1_G0C457"
        SQLSTR += ",tb1.G0C458 as tb1_G0C458"

        SQLSTR += " from GETUC02 as tb1"
        ' TCD and HCD are compared as unquoted numbers. TUKI is quoted, and the Date is turned
        ' into text by VB's string conversion, which uses the current culture's date format.
        SQLSTR += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        SQLSTR += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        SQLSTR += "   and   tb1.TUKI =  " & "'" & gﾈﾝｹﾞﾂ & "'"

        Try
            ' The reader returned here is cast implicitly to OdbcDataReader. It is released only
            ' in the Finally block.
            rsData = db.ExecuteSql2(SQLSTR)
            ' If no rows match, nothing is updated, yet the method still reports True.
            If rsData.HasRows Then
                'レコードがある場合

                Dim _SQLSTR As String = ""
                Dim pkseq_ As Decimal
                Dim nendo_ As Date
                Dim tuki_ As Date
                Dim tcd_ As Decimal
                Dim hcd_ As Decimal
                Dim div_ As Decimal
                ' Each GETUC02 row gets its own UPDATE, keyed by its PKSEQ, and that UPDATE uses
                ' the row's own TUKI, TCD and HCD rather than the public fields.
                While rsData.Read
                    nendo_ = rsData("tb1_NENDO")
                    tuki_ = rsData("tb1_TUKI")
                    tcd_ = rsData("tb1_TCD")
                    hcd_ = rsData("tb1_HCD")
                    div_ = 0
                    ' The statement is rebuilt from scratch for each row, so values from one row
                    ' never carry over into the next.
                    _SQLSTR = "UPDATE GETUC02 SET "
                    ' G0C187 to G0C189 take sums over DIV ranges. For example, if the row has TCD
                    ' 13 and HCD 5, the filter reads "TUKI = '…' And TCD = 13 And HCD = 5 And DIV
                    ' >= 1 And DIV <= 6 And 区分 = 2". G0C188 and G0C189 widen the range to DIV 1 to
                    ' 8.
                    _SQLSTR += " G0C187 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 1 And DIV <= 6 And 区分 = 2", "")
                    _SQLSTR += ",G0C188 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 1 And DIV <= 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C189 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 1 And DIV <= 8 And 区分 = 2", "")
                    ' G0C193 to G0C195 repeat the same three sums over DIV 7 to 8 only.
                    _SQLSTR += ",G0C193 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 7 And DIV <= 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C194 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 7 And DIV <= 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C195 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV >= 7 And DIV <= 8 And 区分 = 2", "")
                    ' From here on, the values are single-column lookups with no sum, each for one
                    ' DIV value. The columns go in groups of three, taken from CC_101, CC_102 and
                    ' CC_103.
                    _SQLSTR += ",G0C438 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 1 And 区分 = 2", "")
                    _SQLSTR += ",G0C439 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 1 And 区分 = 2", "")
                    _SQLSTR += ",G0C440 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 1 And 区分 = 2", "")
                    _SQLSTR += ",G0C441 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 2 And 区分 = 2", "")
                    _SQLSTR += ",G0C442 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 2 And 区分 = 2", "")
                    _SQLSTR += ",G0C443 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 2 And 区分 = 2", "")
                    ' G0C444 to G0C446 join the DIV 3 and DIV 4 lookups with +. What comes out
                    ' depends on the type Refer2 returns.
                    _SQLSTR += ",G0C444 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 3 And 区分 = 2", "") + Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 4 And 区分 = 2", "")
                    _SQLSTR += ",G0C445 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 3 And 区分 = 2", "") + Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 4 And 区分 = 2", "")
                    _SQLSTR += ",G0C446 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 3 And 区分 = 2", "") + Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 4 And 区分 = 2", "")
                    ' The DIV 5 group goes straight to G0C450. The remaining groups cover DIV 7
                    ' plus DIV 8, and then DIV 6.
                    _SQLSTR += ",G0C450 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 5 And 区分 = 2", "")
                    _SQLSTR += ",G0C451 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 5 And 区分 = 2", "")
                    _SQLSTR += ",G0C452 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 5 And 区分 = 2", "")
                    _SQLSTR += ",G0C453 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 7 And 区分 = 2", "") + Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C454 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 7 And 区分 = 2", "") + Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C455 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 7 And 区分 = 2", "") + Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 8 And 区分 = 2", "")
                    _SQLSTR += ",G0C456 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 6 And 区分 = 2", "")
                    _SQLSTR += ",G0C457 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 6 And 区分 = 2", "")
                    _SQLSTR += ",G0C458 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tuki_ & "' And TCD = " & tcd_ & " And HCD = " & hcd_ & " And DIV = 6 And 区分 = 2", "")
                    ' The semicolon ends the statement, and the PKSEQ filter limits the change to
                    ' the row just read.
                    _SQLSTR += " where PKSEQ = " & rsData("tb1_PKSEQ") & ";"
                    ' Each update is sent at once, one row at a time. No transaction is opened
                    ' here, so if a later row fails, the rows already updated stay changed.
                    db.ExecuteSql(_SQLSTR)
                End While
            End If
            GC_22更新6 = True
        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' the inner exception, so callers can see where the failure came from.
            Throw New Exception("GC_22更新6 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the method succeeds or fails. It can still be Nothing
            ' if ExecuteSql2 threw before returning.
            If rsData IsNot Nothing Then
                rsData.Dispose()
            End If
        End Try
    End Function

End Class

End Namespace
