' Sums the N columns of 別表N over a month range for one 区分 and writes the totals into the matching
' rows of 別表集N. One SELECT totals every column per TCD, HCD and 区分 group. Each result row then
' drives one UPDATE keyed on the same three values, so only rows already in 別表集N change. Along the
' way the 62–65 columns absorb the 72–75 totals, and four derived totals, N_91A to N_94A, are
' computed in code. The function returns True once all updates have run and reports any failure by
' throwing.
Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class ClsSumm

#Region "当年度合算処理"

#Region "N集計4"
    ''' <summary>
    ''' N集計4
    ''' </summary>
    ''' <param name="g開始月"></param>
    ''' <param name="g終了月"></param>
    ''' <returns></returns>
    ''' <remarks>経理原課別表Nから別表集Nにデータをコピーする</remarks>
    Public Function 集N集計4(g開始月 As String, g終了月 As String, g区分 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a
        ' reader.
        Dim rd As OdbcDataReader = Nothing
        集N集計4 = False
        Dim sql As String
        '別表Nから集計データを取得する
        sql = "select "
        sql = sql & " TCD   as tb1_TCD"
        sql = sql & ",HCD   as tb1_HCD"
        sql = sql & ",区分  as tb1_区分"
        ' The tb1_ aliases are the names the update loop reads back from the reader, so renaming
        ' one here means renaming it there as well.
        sql = sql & ", sum(N_2) as tb1_N_2"
        sql = sql & ", sum(N_3) as tb1_N_3"
        sql = sql & ", sum(N_4) as tb1_N_4"
        sql = sql & ", sum(N_12) as tb1_N_12"
        sql = sql & ", sum(N_13) as tb1_N_13"
        sql = sql & ", sum(N_14) as tb1_N_14"
        sql = sql & ", sum(N_15) as tb1_N_15"
        sql = sql & ", sum(N_22) as tb1_N_22"
        sql = sql & ", sum(N_23) as tb1_N_23"
        sql = sql & ", sum(N_24) as tb1_N_24"
        sql = sql & ", sum(N_25) as tb1_N_25"
        sql = sql & ", sum(N_32) as tb1_N_32"
        sql = sql & ", sum(N_33) as tb1_N_33"
        sql = sql & ", sum(N_34) as tb1_N_34"
        sql = sql & ", sum(N_35) as tb1_N_35"
        sql = sql & ", sum(N_42) as tb1_N_42"
        sql = sql & ", sum(N_43) as tb1_N_43"
        sql = sql & ", sum(N_44) as tb1_N_44"
        sql = sql & ", sum(N_45) as tb1_N_45"
        sql = sql & ", sum(N_61A) as tb1_N_61A"
        sql = sql & ", sum(N_62A) as tb1_N_62A"
        sql = sql & ", sum(N_63A) as tb1_N_63A"
        sql = sql & ", sum(N_64A) as tb1_N_64A"
        sql = sql & ", sum(N_102) as tb1_N_102"
        sql = sql & ", sum(N_103) as tb1_N_103"
        sql = sql & ", sum(N_104) as tb1_N_104"
        sql = sql & ", sum(N_105) as tb1_N_105"
        sql = sql & ", sum(N_52) as tb1_N_52"
        sql = sql & ", sum(N_53) as tb1_N_53"
        sql = sql & ", sum(N_54) as tb1_N_54"
        sql = sql & ", sum(N_55) as tb1_N_55"
        ' N_62 to N_65 and N_72 to N_75 are fetched separately, but the update writes their
        ' pairwise sums into N_62 to N_65 and sets no N_72 to N_75 columns.
        sql = sql & ", sum(N_62) as tb1_N_62"
        sql = sql & ", sum(N_63) as tb1_N_63"
        sql = sql & ", sum(N_64) as tb1_N_64"
        sql = sql & ", sum(N_65) as tb1_N_65"
        sql = sql & ", sum(N_72) as tb1_N_72"
        sql = sql & ", sum(N_73) as tb1_N_73"
        sql = sql & ", sum(N_74) as tb1_N_74"
        sql = sql & ", sum(N_75) as tb1_N_75"
        sql = sql & ", sum(N_41A) as tb1_N_41A"
        sql = sql & ", sum(N_42A) as tb1_N_42A"
        sql = sql & ", sum(N_43A) as tb1_N_43A"
        sql = sql & ", sum(N_44A) as tb1_N_44A"
        sql = sql & ", sum(N_45A) as tb1_N_45A"
        sql = sql & ", sum(N_46A) as tb1_N_46A"
        sql = sql & ", sum(N_47A) as tb1_N_47A"
        sql = sql & ", sum(N_48A) as tb1_N_48A"
        sql = sql & ", sum(N_82) as tb1_N_82"
        sql = sql & ", sum(N_83) as tb1_N_83"
        sql = sql & ", sum(N_84) as tb1_N_84"
        sql = sql & ", sum(N_85) as tb1_N_85"
        sql = sql & ", sum(N_111) as tb1_N_111"
        sql = sql & ", sum(N_112) as tb1_N_112"
        sql = sql & ", sum(N_113) as tb1_N_113"
        sql = sql & ", sum(N_114) as tb1_N_114"
        sql = sql & ", sum(N_115) as tb1_N_115"
        sql = sql & ", sum(N_116) as tb1_N_116"
        sql = sql & " from 別表N as tb1 "
        ' TUKI is compared as text and is inclusive at both ends, so both month strings must use
        ' the same format as the stored values for the range to hold. Single quotes are doubled so
        ' a quote in the input stays inside the literal. g区分 is an Integer and is appended as it
        ' is.
        sql = sql & "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' And '" & Replace(g終了月, "'", "''") & "' and  tb1.区分 =  " & g区分
        ' Grouping by all three keys gives at most one row per 別表集N target, so each target row is
        ' written at most once per call.
        sql = sql & " group by tcd, hcd, 区分;"
        Try
            rd = db.ExecuteSql2(sql, -1)
            ' An empty result sends no updates, and the function still returns True.
            If rd.HasRows = True Then
                Do While rd.Read()
                    '集計データの取得に成功した場合、別表集Nに更新をかける。
                    Dim sql2 As String
                    ' Each source group gets its own UPDATE. A group with no matching 別表集N row
                    ' changes nothing and is not inserted.
                    sql2 = "UPDATE 別表集N SET "
                    sql2 += " N_2 =  " & rd("tb1_N_2")
                    sql2 += ",N_3 =  " & rd("tb1_N_3")
                    sql2 += ",N_4 =  " & rd("tb1_N_4")
                    sql2 += ",N_12 =  " & rd("tb1_N_12")
                    sql2 += ",N_13 =  " & rd("tb1_N_13")
                    sql2 += ",N_14 =  " & rd("tb1_N_14")
                    sql2 += ",N_15 =  " & rd("tb1_N_15")
                    sql2 += ",N_22 =  " & rd("tb1_N_22")
                    sql2 += ",N_23 =  " & rd("tb1_N_23")
                    sql2 += ",N_24 =  " & rd("tb1_N_24")
                    sql2 += ",N_25 =  " & rd("tb1_N_25")
                    sql2 += ",N_32 =  " & rd("tb1_N_32")
                    sql2 += ",N_33 =  " & rd("tb1_N_33")
                    sql2 += ",N_34 =  " & rd("tb1_N_34")
                    sql2 += ",N_35 =  " & rd("tb1_N_35")
                    sql2 += ",N_42 =  " & rd("tb1_N_42")
                    sql2 += ",N_43 =  " & rd("tb1_N_43")
                    sql2 += ",N_44 =  " & rd("tb1_N_44")
                    sql2 += ",N_45 =  " & rd("tb1_N_45")
                    sql2 += ",N_61A =  " & rd("tb1_N_61A")
                    sql2 += ",N_62A =  " & rd("tb1_N_62A")
                    sql2 += ",N_63A =  " & rd("tb1_N_63A")
                    sql2 += ",N_64A =  " & rd("tb1_N_64A")
                    sql2 += ",N_102 =  " & rd("tb1_N_102")
                    sql2 += ",N_103 =  " & rd("tb1_N_103")
                    sql2 += ",N_104 =  " & rd("tb1_N_104")
                    sql2 += ",N_105 =  " & rd("tb1_N_105")
                    sql2 += ",N_52 =  " & rd("tb1_N_52")
                    sql2 += ",N_53 =  " & rd("tb1_N_53")
                    sql2 += ",N_54 =  " & rd("tb1_N_54")
                    sql2 += ",N_55 =  " & rd("tb1_N_55")
                    ' Because + binds tighter than &, the two values are added before being
                    ' appended. For example, N_62 of 3 and N_72 of 4 write N_62 = 7.
                    sql2 += ",N_62 =  " & rd("tb1_N_62") + rd("tb1_N_72")
                    sql2 += ",N_63 =  " & rd("tb1_N_63") + rd("tb1_N_73")
                    sql2 += ",N_64 =  " & rd("tb1_N_64") + rd("tb1_N_74")
                    sql2 += ",N_65 =  " & rd("tb1_N_65") + rd("tb1_N_75")
                    sql2 += ",N_41A =  " & rd("tb1_N_41A")
                    sql2 += ",N_42A =  " & rd("tb1_N_42A")
                    sql2 += ",N_43A =  " & rd("tb1_N_43A")
                    sql2 += ",N_44A =  " & rd("tb1_N_44A")
                    sql2 += ",N_45A =  " & rd("tb1_N_45A")
                    sql2 += ",N_46A =  " & rd("tb1_N_46A")
                    sql2 += ",N_47A =  " & rd("tb1_N_47A")
                    sql2 += ",N_48A =  " & rd("tb1_N_48A")
                    sql2 += ",N_82 =  " & rd("tb1_N_82")
                    sql2 += ",N_83 =  " & rd("tb1_N_83")
                    sql2 += ",N_84 =  " & rd("tb1_N_84")
                    sql2 += ",N_85 =  " & rd("tb1_N_85")
                    ' N_91A adds the first column of each source block (N_2, N_12, N_22, N_32,
                    ' N_42, N_61A, N_102, N_52, the merged 62/72 pair, N_41A, N_45A, N_82). N_92A
                    ' to N_94A do the same for the second, third and fourth columns. For example,
                    ' N_2 = 10 and N_12 = 5 with every other term 0 give N_91A = 15.
                    sql2 += ",N_91A =  " & rd("tb1_N_2") + rd("tb1_N_12") + rd("tb1_N_22") + rd("tb1_N_32") + rd("tb1_N_42") + rd("tb1_N_61A") + rd("tb1_N_102") + rd("tb1_N_52") + (rd("tb1_N_62") + rd("tb1_N_72")) + rd("tb1_N_41A") + rd("tb1_N_45A") + rd("tb1_N_82")
                    sql2 += ",N_92A =  " & rd("tb1_N_3") + rd("tb1_N_13") + rd("tb1_N_23") + rd("tb1_N_33") + rd("tb1_N_43") + rd("tb1_N_62A") + rd("tb1_N_103") + rd("tb1_N_53") + (rd("tb1_N_63") + rd("tb1_N_73")) + rd("tb1_N_42A") + rd("tb1_N_46A") + rd("tb1_N_83")
                    sql2 += ",N_93A =  " & rd("tb1_N_4") + rd("tb1_N_14") + rd("tb1_N_24") + rd("tb1_N_34") + rd("tb1_N_44") + rd("tb1_N_63A") + rd("tb1_N_104") + rd("tb1_N_54") + (rd("tb1_N_64") + rd("tb1_N_74")) + rd("tb1_N_43A") + rd("tb1_N_47A") + rd("tb1_N_84")
                    ' The leading 0 fills the slot the other three totals fill with N_2 to N_4,
                    ' since no N_5 column is selected. It also keeps the whole right-hand side an
                    ' addition that is evaluated before the & append.
                    sql2 += ",N_94A =  " & 0 + rd("tb1_N_15") + rd("tb1_N_25") + rd("tb1_N_35") + rd("tb1_N_45") + rd("tb1_N_64A") + rd("tb1_N_105") + rd("tb1_N_55") + (rd("tb1_N_65") + rd("tb1_N_75")) + rd("tb1_N_44A") + rd("tb1_N_48A") + rd("tb1_N_85")

                    ' N_111 to N_116 are copied straight across and are not part of any derived
                    ' total.
                    sql2 += ",N_111 =  " & rd("tb1_N_111")
                    sql2 += ",N_112 =  " & rd("tb1_N_112")
                    sql2 += ",N_113 =  " & rd("tb1_N_113")
                    sql2 += ",N_114 =  " & rd("tb1_N_114")
                    sql2 += ",N_115 =  " & rd("tb1_N_115")
                    sql2 += ",N_116 =  " & rd("tb1_N_116")

                    ' The WHERE uses the same three grouping keys the SELECT produced, so the
                    ' update targets the row belonging to this group.
                    sql2 += " where TCD = " & rd("tb1_TCD") & " and HCD = " & rd("tb1_HCD") & " and 区分 = " & rd("tb1_区分") & ";"
                    '別表集Nを更新する
                    db.ExecuteSql(sql2, -1)
                Loop
            End If
            集N集計4 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception. Failures therefore surface as exceptions, never as a False result.
            ' Updates already executed before the failure are not undone here.
            Throw New Exception("集N集計4 " & ex.Message, ex)
        Finally
            ' Runs on both the success and failure paths. The Nothing check covers a failure
            ' before ExecuteSql2 returned a reader.
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function
#End Region

#End Region

End Class
End Namespace
