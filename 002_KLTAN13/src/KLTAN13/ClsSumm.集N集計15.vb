' Rolls up monthly figures from 別表N into the summary table 別表集N for a range of months. One grouped
' SELECT sums each N_ column per TCD, HCD and 区分. It covers rows whose TUKI lies between the two
' bounds and whose 区分 is 0. Each result row then drives one UPDATE of the matching 別表集N row. Most
' columns are copied straight across, N_62 to N_65 also absorb the N_72 to N_75 totals, and N_91A
' to N_94A receive totals computed across columns here.
Imports System
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Namespace KLTAN13
Partial Public Class ClsSumm


    ''' <summary>
    ''' Both month arguments are the bounds of an inclusive BETWEEN on TUKI and are compared as SQL
    ''' string literals, so they must be in the column's format. The function returns True after the
    ''' last update or throws; no path hands False back to a caller.
    ''' </summary>
    Public Function 集N集計15(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean
        Dim dbdr As OdbcDataReader = Nothing
        Dim m As String
        Dim items As String

        集N集計15 = False

        ' The tb1_ aliases are how the update loop reads each sum back by name, so a column added
        ' here needs the same alias in the loop.
        m = "select "
        m = m & " TCD   as tb1_TCD"
        m = m & ",HCD   as tb1_HCD"
        m = m & ",区分  as tb1_区分"
        m = m & ", sum(N_2) as tb1_N_2"
        m = m & ", sum(N_3) as tb1_N_3"
        m = m & ", sum(N_4) as tb1_N_4"
        m = m & ", sum(N_12) as tb1_N_12"
        m = m & ", sum(N_13) as tb1_N_13"
        m = m & ", sum(N_14) as tb1_N_14"
        m = m & ", sum(N_15) as tb1_N_15"
        m = m & ", sum(N_22) as tb1_N_22"
        m = m & ", sum(N_23) as tb1_N_23"
        m = m & ", sum(N_24) as tb1_N_24"
        m = m & ", sum(N_25) as tb1_N_25"
        m = m & ", sum(N_32) as tb1_N_32"
        m = m & ", sum(N_33) as tb1_N_33"
        m = m & ", sum(N_34) as tb1_N_34"
        m = m & ", sum(N_35) as tb1_N_35"
        m = m & ", sum(N_42) as tb1_N_42"
        m = m & ", sum(N_43) as tb1_N_43"
        m = m & ", sum(N_44) as tb1_N_44"
        m = m & ", sum(N_45) as tb1_N_45"
        m = m & ", sum(N_61A) as tb1_N_61A"
        m = m & ", sum(N_62A) as tb1_N_62A"
        m = m & ", sum(N_63A) as tb1_N_63A"
        m = m & ", sum(N_64A) as tb1_N_64A"
        m = m & ", sum(N_102) as tb1_N_102"
        m = m & ", sum(N_103) as tb1_N_103"
        m = m & ", sum(N_104) as tb1_N_104"
        m = m & ", sum(N_105) as tb1_N_105"
        m = m & ", sum(N_52) as tb1_N_52"
        m = m & ", sum(N_53) as tb1_N_53"
        m = m & ", sum(N_54) as tb1_N_54"
        m = m & ", sum(N_55) as tb1_N_55"
        m = m & ", sum(N_62) as tb1_N_62"
        m = m & ", sum(N_63) as tb1_N_63"
        m = m & ", sum(N_64) as tb1_N_64"
        m = m & ", sum(N_65) as tb1_N_65"
        m = m & ", sum(N_72) as tb1_N_72"
        m = m & ", sum(N_73) as tb1_N_73"
        m = m & ", sum(N_74) as tb1_N_74"
        m = m & ", sum(N_75) as tb1_N_75"
        m = m & ", sum(N_41A) as tb1_N_41A"
        m = m & ", sum(N_42A) as tb1_N_42A"
        m = m & ", sum(N_43A) as tb1_N_43A"
        m = m & ", sum(N_44A) as tb1_N_44A"
        m = m & ", sum(N_45A) as tb1_N_45A"
        m = m & ", sum(N_46A) as tb1_N_46A"
        m = m & ", sum(N_47A) as tb1_N_47A"
        m = m & ", sum(N_48A) as tb1_N_48A"
        m = m & ", sum(N_101A) as tb1_N_101A"
        m = m & ", sum(N_102A) as tb1_N_102A"
        m = m & ", sum(N_103A) as tb1_N_103A"
        m = m & ", sum(N_104A) as tb1_N_104A"
        m = m & ", sum(N_105A) as tb1_N_105A"
        m = m & ", sum(N_106A) as tb1_N_106A"
        m = m & ", sum(N_107A) as tb1_N_107A"
        m = m & ", sum(N_82) as tb1_N_82"
        m = m & ", sum(N_83) as tb1_N_83"
        m = m & ", sum(N_84) as tb1_N_84"
        m = m & ", sum(N_85) as tb1_N_85"
        m = m & ", sum(N_111) as tb1_N_111"
        m = m & ", sum(N_112) as tb1_N_112"
        m = m & ", sum(N_113) as tb1_N_113"
        m = m & ", sum(N_114) as tb1_N_114"
        m = m & ", sum(N_115) as tb1_N_115"
        m = m & " from 別表N as tb1 "
        ' Doubling single quotes keeps a value such as ab'c inside its literal as 'ab''c'. Only 区分
        ' = 0 rows are summed, so every grouped row, and every UPDATE built from it, carries 区分 0.
        m = m & "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' And '" & Replace(g終了月, "'", "''") & "'  and   tb1.区分 = 0 "
        ' Grouping by all three keys gives one result row per TCD and HCD pair, which lines up
        ' with the WHERE clause of a single UPDATE.
        m = m & " group by tcd, hcd, 区分;"

        Try
            dbdr = db.ExecuteSql2(m, -1)
            ' With no rows in the month range, nothing in 別表集N is touched and the function still
            ' returns True.
            If dbdr.HasRows Then
                While dbdr.Read
                    'N集計
                    items = "UPDATE 別表集N SET "
                    ' Reader values are concatenated into the SQL text as they come back, so each
                    ' one must render as a valid SQL numeric literal.
                    items = items & " N_2 =  " & dbdr.Item("tb1_N_2")
                    items = items & ",N_3 =  " & dbdr.Item("tb1_N_3")
                    items = items & ",N_4 =  " & dbdr.Item("tb1_N_4")
                    items = items & ",N_12 =  " & dbdr.Item("tb1_N_12")
                    items = items & ",N_13 =  " & dbdr.Item("tb1_N_13")
                    items = items & ",N_14 =  " & dbdr.Item("tb1_N_14")
                    items = items & ",N_15 =  " & dbdr.Item("tb1_N_15")
                    items = items & ",N_22 =  " & dbdr.Item("tb1_N_22")
                    items = items & ",N_23 =  " & dbdr.Item("tb1_N_23")
                    items = items & ",N_24 =  " & dbdr.Item("tb1_N_24")
                    items = items & ",N_25 =  " & dbdr.Item("tb1_N_25")
                    items = items & ",N_32 =  " & dbdr.Item("tb1_N_32")
                    items = items & ",N_33 =  " & dbdr.Item("tb1_N_33")
                    items = items & ",N_34 =  " & dbdr.Item("tb1_N_34")
                    items = items & ",N_35 =  " & dbdr.Item("tb1_N_35")
                    items = items & ",N_42 =  " & dbdr.Item("tb1_N_42")
                    items = items & ",N_43 =  " & dbdr.Item("tb1_N_43")
                    items = items & ",N_44 =  " & dbdr.Item("tb1_N_44")
                    items = items & ",N_45 =  " & dbdr.Item("tb1_N_45")
                    items = items & ",N_61A =  " & dbdr.Item("tb1_N_61A")
                    items = items & ",N_62A =  " & dbdr.Item("tb1_N_62A")
                    items = items & ",N_63A =  " & dbdr.Item("tb1_N_63A")
                    items = items & ",N_64A =  " & dbdr.Item("tb1_N_64A")
                    items = items & ",N_102 =  " & dbdr.Item("tb1_N_102")
                    items = items & ",N_103 =  " & dbdr.Item("tb1_N_103")
                    items = items & ",N_104 =  " & dbdr.Item("tb1_N_104")
                    items = items & ",N_105 =  " & dbdr.Item("tb1_N_105")
                    items = items & ",N_52 =  " & dbdr.Item("tb1_N_52")
                    items = items & ",N_53 =  " & dbdr.Item("tb1_N_53")
                    items = items & ",N_54 =  " & dbdr.Item("tb1_N_54")
                    items = items & ",N_55 =  " & dbdr.Item("tb1_N_55")
                    ' Because & binds more loosely than +, the two totals are added before the
                    ' text is appended: a tb1_N_62 of 3 and a tb1_N_72 of 4 write N_62 = 7. N_72
                    ' to N_75 are never written to 別表集N themselves; they appear only in these
                    ' combined values and in the grand totals.
                    items = items & ",N_62 =  " & dbdr.Item("tb1_N_62") + dbdr.Item("tb1_N_72")
                    items = items & ",N_63 =  " & dbdr.Item("tb1_N_63") + dbdr.Item("tb1_N_73")
                    items = items & ",N_64 =  " & dbdr.Item("tb1_N_64") + dbdr.Item("tb1_N_74")
                    items = items & ",N_65 =  " & dbdr.Item("tb1_N_65") + dbdr.Item("tb1_N_75")
                    items = items & ",N_41A =  " & dbdr.Item("tb1_N_41A")
                    items = items & ",N_42A =  " & dbdr.Item("tb1_N_42A")
                    items = items & ",N_43A =  " & dbdr.Item("tb1_N_43A")
                    items = items & ",N_44A =  " & dbdr.Item("tb1_N_44A")
                    items = items & ",N_45A =  " & dbdr.Item("tb1_N_45A")
                    items = items & ",N_46A =  " & dbdr.Item("tb1_N_46A")
                    items = items & ",N_47A =  " & dbdr.Item("tb1_N_47A")
                    items = items & ",N_48A =  " & dbdr.Item("tb1_N_48A")
                    items = items & ",N_101A =  " & dbdr.Item("tb1_N_101A")
                    items = items & ",N_102A =  " & dbdr.Item("tb1_N_102A")
                    items = items & ",N_103A =  " & dbdr.Item("tb1_N_103A")
                    items = items & ",N_104A =  " & dbdr.Item("tb1_N_104A")
                    items = items & ",N_105A =  " & dbdr.Item("tb1_N_105A")
                    items = items & ",N_106A =  " & dbdr.Item("tb1_N_106A")
                    items = items & ",N_107A =  " & dbdr.Item("tb1_N_107A")
                    items = items & ",N_82 =  " & dbdr.Item("tb1_N_82")
                    items = items & ",N_83 =  " & dbdr.Item("tb1_N_83")
                    items = items & ",N_84 =  " & dbdr.Item("tb1_N_84")
                    items = items & ",N_85 =  " & dbdr.Item("tb1_N_85")

                    ' N_91A adds the first column of each group. That is eight single totals, the
                    ' N_62 plus N_72 pair, then N_41A, N_45A and N_82, thirteen values in all, so
                    ' if each is 1 the column gets 13. N_92A and N_93A follow the same pattern one
                    ' column along.
                    items = items & ",N_91A =  " & dbdr.Item("tb1_N_2") + dbdr.Item("tb1_N_12") + dbdr.Item("tb1_N_22") + dbdr.Item("tb1_N_32") + dbdr.Item("tb1_N_42") + dbdr.Item("tb1_N_61A") + dbdr.Item("tb1_N_102") + dbdr.Item("tb1_N_52") + (dbdr.Item("tb1_N_62") + dbdr.Item("tb1_N_72")) + dbdr.Item("tb1_N_41A") + dbdr.Item("tb1_N_45A") + dbdr.Item("tb1_N_82")
                    items = items & ",N_92A =  " & dbdr.Item("tb1_N_3") + dbdr.Item("tb1_N_13") + dbdr.Item("tb1_N_23") + dbdr.Item("tb1_N_33") + dbdr.Item("tb1_N_43") + dbdr.Item("tb1_N_62A") + dbdr.Item("tb1_N_103") + dbdr.Item("tb1_N_53") + (dbdr.Item("tb1_N_63") + dbdr.Item("tb1_N_73")) + dbdr.Item("tb1_N_42A") + dbdr.Item("tb1_N_46A") + dbdr.Item("tb1_N_83")
                    items = items & ",N_93A =  " & dbdr.Item("tb1_N_4") + dbdr.Item("tb1_N_14") + dbdr.Item("tb1_N_24") + dbdr.Item("tb1_N_34") + dbdr.Item("tb1_N_44") + dbdr.Item("tb1_N_63A") + dbdr.Item("tb1_N_104") + dbdr.Item("tb1_N_54") + (dbdr.Item("tb1_N_64") + dbdr.Item("tb1_N_74")) + dbdr.Item("tb1_N_43A") + dbdr.Item("tb1_N_47A") + dbdr.Item("tb1_N_84")
                    ' This total starts from a literal 0 and has no term matching N_2, N_3 or N_4,
                    ' so it adds twelve values rather than thirteen.
                    items = items & ",N_94A =  " & 0 + dbdr.Item("tb1_N_15") + dbdr.Item("tb1_N_25") + dbdr.Item("tb1_N_35") + dbdr.Item("tb1_N_45") + dbdr.Item("tb1_N_64A") + dbdr.Item("tb1_N_105") + dbdr.Item("tb1_N_55") + (dbdr.Item("tb1_N_65") + dbdr.Item("tb1_N_75")) + dbdr.Item("tb1_N_44A") + dbdr.Item("tb1_N_48A") + dbdr.Item("tb1_N_85")
                    items = items & ",N_111 =  " & dbdr.Item("tb1_N_111")
                    items = items & ",N_112 =  " & dbdr.Item("tb1_N_112")
                    items = items & ",N_113 =  " & dbdr.Item("tb1_N_113")
                    items = items & ",N_114 =  " & dbdr.Item("tb1_N_114")
                    items = items & ",N_115 =  " & dbdr.Item("tb1_N_115")
                    ' TCD, HCD and 区分 are written without quotes, so they are compared as numbers.
                    ' An UPDATE that matches no row in 別表集N changes nothing, so the figures only
                    ' land in summary rows that already exist.
                    items = items & " where TCD = " & dbdr.Item("tb1_TCD") & " and HCD = " & dbdr.Item("tb1_HCD") & " and 区分 = " & dbdr.Item("tb1_区分") & ";"

                    ' Each group is written with its own statement while the reader is still open,
                    ' so there is one UPDATE per result row.
                    db.ExecuteSql(items, -1)

                End While
            End If

            集N集計15 = True

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception, so callers can tell which aggregation step failed and still see
            ' the cause.
            Throw New Exception("集N集計15 " & ex.Message, ex)

        Finally
            ' The reader is disposed on success and on failure. The Nothing check covers an
            ' exception raised before the query returned a reader.
            If dbdr IsNot Nothing Then
                dbdr.Dispose()
            End If

        End Try

    End Function
End Class
End Namespace
