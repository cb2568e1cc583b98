' Recomputes summary columns on GETUC04 rows for one TCD, HCD and TUKI, using detail rows in CC_01
' whose 区分 is 4. It selects the matching GETUC04 rows. For each one it builds an UPDATE whose
' values come from Refer2 lookups on CC_01, filtered by that row's TUKI, TCD, HCD and a DIV value
' or range. It then runs the UPDATE against the row's PKSEQ. The class fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ, and the db helper, must be set before the call.
Imports System.IO.Path
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web
Imports System.Web.HttpContext
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsGTenki
    ''' <summary>
    ''' 概況更新 ((TCD,HCD)単位でTUKI)
    ''' </summary>
    Public Function GC_42更新6() As Boolean
        ' Declared outside the Try and started as Nothing so the Finally block can tell whether a
        ' reader was ever opened.
        Dim RS As OdbcDataReader = Nothing
        ' The result stays False until every selected row has been processed.
        GC_42更新6 = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.G0C295 as tb1_G0C295"
        SQL = SQL & ",tb1.G0C296 as tb1_G0C296"
        SQL = SQL & ",tb1.G0C297 as tb1_G0C297"
        SQL = SQL & ",tb1.G0C301 as tb1_G0C301"
        SQL = SQL & ",tb1.G0C302 as tb1_G0C302"
        SQL = SQL & ",tb1.G0C303 as tb1_G0C303"
        SQL = SQL & ",tb1.G0C486 as tb1_G0C486"
        SQL = SQL & ",tb1.G0C487 as tb1_G0C487"
        SQL = SQL & ",tb1.G0C488 as tb1_G0C488"
        SQL = SQL & ",tb1.G0C489 as tb1_G0C489"
        SQL = SQL & ",tb1.G0C490 as tb1_G0C490"
        SQL = SQL & ",tb1.G0C491 as tb1_G0C491"
        SQL = SQL & ",tb1.G0C492 as tb1_G0C492"
        SQL = SQL & ",tb1.G0C493 as tb1_G0C493"
        SQL = SQL & ",tb1.G0C494 as tb1_G0C494"
        SQL = SQL & ",tb1.G0C498 as tb1_G0C498"
        SQL = SQL & ",tb1.G0C499 as tb1_G0C499"
        SQL = SQL & ",tb1.G0C500 as tb1_G0C500"
        SQL = SQL & ",tb1.G0C501 as tb1_G0C501"
        SQL = SQL & ",tb1.G0C502 as tb1_G0C502"
        SQL = SQL & ",tb1.G0C503 as tb1_G0C503"
        SQL = SQL & ",tb1.G0C504 as tb1_G0C504"
        SQL = SQL & ",tb1.G0C505 as tb1_G0C505"
        SQL = SQL & ",tb1.G0C506 as tb1_G0C506"
        SQL = SQL & " from GETUC04 as tb1"
        ' TCD and HCD are appended unquoted as numbers, while TUKI is wrapped in quotes, so gﾈﾝｹﾞﾂ
        ' must already be text in a form the database accepts for that column.
        SQL = SQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        Try
            RS = db.ExecuteSql2(SQL)
            ' With no matching rows nothing is updated, and the method still reaches the True
            ' result below.
            If RS.HasRows Then
                Dim tb1_NENDO As Date
                ' When this Date is joined into the Refer2 criteria with &, VB's default
                ' Date-to-String conversion turns it back into text, so the filter depends on that
                ' format.
                Dim tb1_TUKI As Date
                Dim tb1_TCD As Decimal
                Dim tb1_HCD As Decimal
                While RS.Read
                    tb1_NENDO = RS("tb1_NENDO")
                    tb1_TUKI = RS("tb1_TUKI")
                    tb1_TCD = RS("tb1_TCD")
                    tb1_HCD = RS("tb1_HCD")

                    ' The SQL variable is reused for each row's UPDATE, because the select text is
                    ' no longer needed once the reader is open.
                    SQL = "UPDATE GETUC04 SET "
                    ' The range filters overlap. For example, a CC_01 row with DIV 7 counts toward
                    ' G0C296 (DIV 1 to 8) and G0C302 (DIV 7 to 8), but not toward G0C295 (DIV 1 to
                    ' 6). Each Refer2 result is pasted straight into the SET clause, so it must
                    ' come back as valid SQL value text.
                    SQL = SQL & " G0C295 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 1 And DIV <= 6 And 区分 = 4", "")
                    SQL = SQL & ",G0C296 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 1 And DIV <= 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C297 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 1 And DIV <= 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C301 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C302 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C303 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 4", "")
                    ' From here, each DIV gets three columns taken from CC_101, CC_102 and CC_103
                    ' without sum. G0C486 to G0C488 use DIV 1, and G0C489 to G0C491 use DIV 2.
                    SQL = SQL & ",G0C486 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 1 And 区分 = 4", "")
                    SQL = SQL & ",G0C487 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 1 And 区分 = 4", "")
                    SQL = SQL & ",G0C488 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 1 And 区分 = 4", "")
                    SQL = SQL & ",G0C489 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 2 And 区分 = 4", "")
                    SQL = SQL & ",G0C490 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 2 And 区分 = 4", "")
                    SQL = SQL & ",G0C491 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 2 And 区分 = 4", "")
                    ' Because + binds tighter than & in VB, the DIV 3 and DIV 4 results are
                    ' combined with each other before being appended. Whether they add or join as
                    ' text depends on the type Refer2 returns.
                    SQL = SQL & ",G0C492 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 3 And 区分 = 4", "") + Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 4 And 区分 = 4", "")
                    SQL = SQL & ",G0C493 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 3 And 区分 = 4", "") + Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 4 And 区分 = 4", "")
                    SQL = SQL & ",G0C494 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 3 And 区分 = 4", "") + Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 4 And 区分 = 4", "")
                    ' G0C498 to G0C500 take the three values for DIV 5 alone.
                    SQL = SQL & ",G0C498 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 5 And 区分 = 4", "")
                    SQL = SQL & ",G0C499 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 5 And 区分 = 4", "")
                    SQL = SQL & ",G0C500 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 5 And 区分 = 4", "")
                    ' G0C501 to G0C503 combine DIV 7 and DIV 8 in the same way as the DIV 3 and
                    ' DIV 4 pair above.
                    SQL = SQL & ",G0C501 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 7 And 区分 = 4", "") + Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C502 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 7 And 区分 = 4", "") + Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 8 And 区分 = 4", "")
                    SQL = SQL & ",G0C503 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 7 And 区分 = 4", "") + Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 8 And 区分 = 4", "")
                    ' G0C504 to G0C506 take DIV 6 alone. DIV 6 is also counted in G0C295's 1 to 6
                    ' range.
                    SQL = SQL & ",G0C504 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 6 And 区分 = 4", "")
                    SQL = SQL & ",G0C505 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 6 And 区分 = 4", "")
                    SQL = SQL & ",G0C506 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & tb1_TUKI & "' And TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And DIV = 6 And 区分 = 4", "")
                    ' PKSEQ from the current reader row limits the UPDATE to exactly the row being
                    ' read.
                    SQL += " where PKSEQ = " & RS("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as its statement is built, so one UPDATE runs
                    ' per selected row.
                    db.ExecuteSql(SQL)
                End While
            End If
            ' Reached only after the loop has finished over every selected row.
            GC_42更新6 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("GC_42更新6 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, releasing the reader whenever the query returned
            ' one.
            If RS IsNot Nothing Then RS.Dispose()
        End Try
    End Function


End Class
End Namespace
