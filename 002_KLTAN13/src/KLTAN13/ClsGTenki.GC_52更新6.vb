' Recomputes a set of monthly aggregate columns in GETUC05 from detail rows in CC_01. GC_52更新6
' selects the GETUC05 rows that match the object's current TCD, HCD and TUKI settings. For each
' row it builds one UPDATE whose values come from Refer2 lookups, and it runs that UPDATE through
' db before reading the next row. Every lookup uses the same TUKI, TCD and HCD, filters on 区分 = 5,
' and differs only in the summed CC_ column and the DIV range.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsGTenki

#Region "Get 県"
    ''' <summary>
    ''' Returns True whenever it returns normally, because any failure is rethrown in the Catch.
    ''' Callers therefore learn of errors through exceptions, not through a False result.
    ''' </summary>
    Public Function GC_52更新6() As Boolean
        ' Declared outside the Try so that the Finally block can dispose the reader even when the
        ' query itself throws.
        Dim rd As OdbcDataReader = Nothing
        Dim strSQLw As String
        Dim nendo, tuki As Date
        Dim tcd, hcd As Decimal
        ' Set to True only after every row has been updated.
        Dim ans As Boolean = False
        '更新パラメタ
        '検索
        strSQLw = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop reads the values back under
        ' those aliases. Only PKSEQ, NENDO, TUKI, TCD and HCD are read later.
        strSQLw = strSQLw & " tb1.PKSEQ as tb1_PKSEQ"
        strSQLw = strSQLw & ",tb1.NENDO as tb1_NENDO"
        strSQLw = strSQLw & ",tb1.TUKI as tb1_TUKI"
        strSQLw = strSQLw & ",tb1.TCD as tb1_TCD"
        strSQLw = strSQLw & ",tb1.HCD as tb1_HCD"
        strSQLw = strSQLw & ",tb1.DIV as tb1_DIV"
        strSQLw = strSQLw & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQLw = strSQLw & ",tb1.G0C530 as tb1_G0C530"
        strSQLw = strSQLw & ",tb1.G0C531 as tb1_G0C531"
        strSQLw = strSQLw & ",tb1.G0C532 as tb1_G0C532"
        strSQLw = strSQLw & ",tb1.G0C535 as tb1_G0C535"
        strSQLw = strSQLw & ",tb1.G0C536 as tb1_G0C536"
        strSQLw = strSQLw & ",tb1.G0C537 as tb1_G0C537"
        strSQLw = strSQLw & ",tb1.G0C603 as tb1_G0C603"
        strSQLw = strSQLw & ",tb1.G0C604 as tb1_G0C604"
        strSQLw = strSQLw & ",tb1.G0C605 as tb1_G0C605"
        strSQLw = strSQLw & ",tb1.G0C606 as tb1_G0C606"
        strSQLw = strSQLw & ",tb1.G0C607 as tb1_G0C607"
        strSQLw = strSQLw & ",tb1.G0C608 as tb1_G0C608"
        strSQLw = strSQLw & ",tb1.G0C609 as tb1_G0C609"
        strSQLw = strSQLw & ",tb1.G0C610 as tb1_G0C610"
        strSQLw = strSQLw & ",tb1.G0C611 as tb1_G0C611"
        strSQLw = strSQLw & ",tb1.G0C615 as tb1_G0C615"
        strSQLw = strSQLw & ",tb1.G0C616 as tb1_G0C616"
        strSQLw = strSQLw & ",tb1.G0C617 as tb1_G0C617"
        strSQLw = strSQLw & ",tb1.G0C618 as tb1_G0C618"
        strSQLw = strSQLw & ",tb1.G0C619 as tb1_G0C619"
        strSQLw = strSQLw & ",tb1.G0C620 as tb1_G0C620"
        strSQLw = strSQLw & ",tb1.G0C621 as tb1_G0C621"
        strSQLw = strSQLw & ",tb1.G0C622 as tb1_G0C622"
        strSQLw = strSQLw & ",tb1.G0C623 as tb1_G0C623"

        strSQLw = strSQLw & " from GETUC05 as tb1"
        ' The filter values are concatenated straight into the SQL text. TCD and HCD go in
        ' unquoted, while the month value gﾈﾝｹﾞﾂ is wrapped in single quotes.
        strSQLw = strSQLw & "  where tb1.TCD =  " & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQLw = strSQLw & "   and   tb1.HCD =  " & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQLw = strSQLw & "   and   tb1.TUKI =  " & "'" & gﾈﾝｹﾞﾂ & "'"

        Try
            ' If no GETUC05 row matches, the loop never runs, no UPDATE is issued, and the method
            ' still returns True.
            rd = db.ExecuteSql2(strSQLw)
            If rd.HasRows Then
                While rd.Read()
                    ' These values come from the current row and feed every Refer2 condition
                    ' below. The Date tuki is turned back into text by & when it is placed inside
                    ' the quoted TUKI comparison.
                    nendo = rd("tb1_NENDO")
                    tuki = rd("tb1_TUKI")
                    tcd = rd("tb1_TCD")
                    hcd = rd("tb1_HCD")

                    ' strSQLw is reused for the UPDATE because the select text was already sent to
                    ' the database. It is rebuilt from scratch for each row.
                    strSQLw = "UPDATE GETUC05 SET "

                    ' Refer2 receives the table, an aggregate expression, a condition and an empty
                    ' fourth argument, and its result is placed in the SET clause as is. For
                    ' example, with tcd 13 and hcd 2, the condition reads "TUKI = '…' And TCD = 13
                    ' And HCD = 2 And DIV >= 1 And DIV <= 6 And 区分 = 5".
                    strSQLw = strSQLw & " G0C530 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 1 And DIV <= 6 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C531 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C532 =  " & _
                        Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 5", "")
                    ' G0C535 to G0C537 repeat the CC_101, CC_103 and CC_104 sums from the previous
                    ' three columns, but limited to DIV 7 through 8.
                    strSQLw = strSQLw & ",G0C535 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C536 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C537 =  " & _
                        Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 5", "")
                    ' From here on, each group of three columns takes the CC_101, CC_102 and
                    ' CC_103 sums for a single DIV value or a pair of values. Group by group:
                    ' 603–605 use DIV 1, 606–608 use DIV 2, 609–611 use DIV 3 and 4, 615–617 use
                    ' DIV 5, 618–620 use DIV 7 and 8, and 621–623 use DIV 6.
                    strSQLw = strSQLw & ",G0C603 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 1 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C604 =  " & _
                        Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 1 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C605 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 1 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C606 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 2 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C607 =  " & _
                        Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 2 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C608 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 2 And 区分 = 5", "")
                    ' This value is built from two separate Refer2 lookups, for DIV 3 and DIV 4,
                    ' joined with +, instead of from a single range condition.
                    strSQLw = strSQLw & ",G0C609 =  " & _
                        (Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 3 And 区分 = 5", "") +
                         Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 4 And 区分 = 5", ""))
                    strSQLw = strSQLw & ",G0C610 =  " & _
                        (Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 3 And 区分 = 5", "") +
                         Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 4 And 区分 = 5", ""))
                    strSQLw = strSQLw & ",G0C611 =  " & _
                        (Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 3 And 区分 = 5", "") +
                         Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 4 And 区分 = 5", ""))
                    ' DIV 5 is handled on its own, between the DIV 3–4 group and the DIV 7–8
                    ' group.
                    strSQLw = strSQLw & ",G0C615 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 5 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C616 =  " & _
                        Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 5 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C617 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 5 And 区分 = 5", "")
                    ' Like G0C609 to G0C611, these three columns join the DIV 7 and DIV 8 lookups
                    ' with +.
                    strSQLw = strSQLw & ",G0C618 =  " & _
                        (Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 7 And 区分 = 5", "") +
                         Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 8 And 区分 = 5", ""))
                    strSQLw = strSQLw & ",G0C619 =  " & _
                        (Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 7 And 区分 = 5", "") +
                        Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 8 And 区分 = 5", ""))
                    strSQLw = strSQLw & ",G0C620 =  " & _
                        (Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 7 And 区分 = 5", "") +
                         Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 8 And 区分 = 5", ""))
                    ' The DIV 6 group comes last in the SET list, even though DIV 7 and 8 come
                    ' before it.
                    strSQLw = strSQLw & ",G0C621 =  " & _
                        Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 6 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C622 =  " & _
                        Refer2("CC_01", "sum(CC_102)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 6 And 区分 = 5", "")
                    strSQLw = strSQLw & ",G0C623 =  " & _
                        Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tuki & "' And TCD = " & tcd & " And HCD = " & hcd & " And DIV = 6 And 区分 = 5", "")

                    ' PKSEQ restricts each UPDATE to the row the reader is on. Without this
                    ' clause, every GETUC05 row would receive the values computed for this one.
                    strSQLw += " where PKSEQ = " & rd("tb1_PKSEQ") & ";"

                    ' The update runs while the reader is still open on the same table, giving one
                    ' statement per row read.
                    db.ExecuteSql(strSQLw)

                End While
            End If
            ans = True
        Catch ex As Exception
            ' Wraps the error with the method name in front of its message and keeps the original
            ' exception as the inner exception.
            Throw New Exception("GC_52更新6 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader from ExecuteSql2 is always released
            ' before the method exits.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try
        Return ans
    End Function

#End Region
End Class
End Namespace
