' Sums the numeric columns of 別表N for each (TCD, HCD, 区分) group whose TUKI lies in a month range,
' then writes those sums into the matching 別表集N row with one UPDATE per group. Most sums are
' copied across as they are. N_62–N_65 instead receive their own sum plus the N_72–N_75 sum, and
' N_91A–N_94A receive cross-column totals. The function returns True once every group is written
' and rethrows any failure with its name prefixed. A group with no existing 別表集N row changes
' nothing.
Option Strict Off
Option Explicit On

Imports KLTAN13.Const_Renamed

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' The two month strings bound TUKI inclusively and are compared as TUKI values, not parsed. An
    ''' empty range still returns True.
    ''' </summary>
    Public Function 集N集計14(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String
        Dim sz As String

        集N集計14 = False

        ' The grouping keys and every sum are aliased with a tb1_ prefix, so the reader below
        ' looks each value up by that alias.
        sql = "select "
        sql = sql & " TCD   as tb1_TCD"
        sql = sql & ",HCD   as tb1_HCD"
        sql = sql & ",区分  as tb1_区分"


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

        sql = sql & ", sum(N_62) as tb1_N_62"
        sql = sql & ", sum(N_63) as tb1_N_63"
        sql = sql & ", sum(N_64) as tb1_N_64"
        sql = sql & ", sum(N_65) as tb1_N_65"

        ' N_72–N_75 are read here, but no column of their own is written. They are only folded
        ' into N_62–N_65 and into the totals.
        sql = sql & ", sum(N_72) as tb1_N_72"
        sql = sql & ", sum(N_73) as tb1_N_73"
        sql = sql & ", sum(N_74) as tb1_N_74"
        sql = sql & ", sum(N_75) as tb1_N_75"

        ' This block has eight columns. 41A–44A and 45A–48A each feed one of the N_9xA totals.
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

        ' N_111–N_115 are copied straight through and take no part in any total.
        sql = sql & ", sum(N_111) as tb1_N_111"
        sql = sql & ", sum(N_112) as tb1_N_112"
        sql = sql & ", sum(N_113) as tb1_N_113"
        sql = sql & ", sum(N_114) as tb1_N_114"
        sql = sql & ", sum(N_115) as tb1_N_115"

        sql = sql & " from 別表N as tb1 "

        ' Single quotes in either month are doubled so the value stays inside its SQL literal.
        ' Rows with 区分 0 are excluded, so 別表集N rows with 区分 0 are never touched here.
        sql = sql & "  where " & " tb1.TUKI between  " & "'" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "' and tb1.区分 <> 0 "

        ' These grouping keys are the same three columns the UPDATE matches on, so each result row
        ' addresses one target key.
        sql = sql + " group by tcd, hcd, 区分;"

        Try
            rs = db.ExecuteSql2(sql, -1)

            ' With no matching rows the loop is skipped and the function still reports success.
            If rs.HasRows Then
                While rs.Read
                    sz = "UPDATE 別表集N SET "

                    sz = sz & " N_2 =  " & rs("tb1_N_2")
                    sz = sz & ",N_3 =  " & rs("tb1_N_3")
                    sz = sz & ",N_4 =  " & rs("tb1_N_4")

                    sz = sz & ",N_12 =  " & rs("tb1_N_12")
                    sz = sz & ",N_13 =  " & rs("tb1_N_13")
                    sz = sz & ",N_14 =  " & rs("tb1_N_14")
                    sz = sz & ",N_15 =  " & rs("tb1_N_15")

                    sz = sz & ",N_22 =  " & rs("tb1_N_22")
                    sz = sz & ",N_23 =  " & rs("tb1_N_23")
                    sz = sz & ",N_24 =  " & rs("tb1_N_24")
                    sz = sz & ",N_25 =  " & rs("tb1_N_25")

                    sz = sz & ",N_32 =  " & rs("tb1_N_32")
                    sz = sz & ",N_33 =  " & rs("tb1_N_33")
                    sz = sz & ",N_34 =  " & rs("tb1_N_34")
                    sz = sz & ",N_35 =  " & rs("tb1_N_35")

                    sz = sz & ",N_42 =  " & rs("tb1_N_42")
                    sz = sz & ",N_43 =  " & rs("tb1_N_43")
                    sz = sz & ",N_44 =  " & rs("tb1_N_44")
                    sz = sz & ",N_45 =  " & rs("tb1_N_45")

                    sz = sz & ",N_61A =  " & rs("tb1_N_61A")
                    sz = sz & ",N_62A =  " & rs("tb1_N_62A")
                    sz = sz & ",N_63A =  " & rs("tb1_N_63A")
                    sz = sz & ",N_64A =  " & rs("tb1_N_64A")

                    sz = sz & ",N_102 =  " & rs("tb1_N_102")
                    sz = sz & ",N_103 =  " & rs("tb1_N_103")
                    sz = sz & ",N_104 =  " & rs("tb1_N_104")
                    sz = sz & ",N_105 =  " & rs("tb1_N_105")

                    sz = sz & ",N_52 =  " & rs("tb1_N_52")
                    sz = sz & ",N_53 =  " & rs("tb1_N_53")
                    sz = sz & ",N_54 =  " & rs("tb1_N_54")
                    sz = sz & ",N_55 =  " & rs("tb1_N_55")

                    ' The + binds tighter than &, so the two sums are added before being appended.
                    ' Under Option Strict Off that addition is late-bound on the reader's Object
                    ' values. For example, N_62 sum 10 and N_72 sum 5 write "N_62 = 15", not
                    ' "105".
                    sz = sz & ",N_62 =  " & rs("tb1_N_62") + rs("tb1_N_72")
                    sz = sz & ",N_63 =  " & rs("tb1_N_63") + rs("tb1_N_73")
                    sz = sz & ",N_64 =  " & rs("tb1_N_64") + rs("tb1_N_74")
                    sz = sz & ",N_65 =  " & rs("tb1_N_65") + rs("tb1_N_75")

                    sz = sz & ",N_41A =  " & rs("tb1_N_41A")
                    sz = sz & ",N_42A =  " & rs("tb1_N_42A")
                    sz = sz & ",N_43A =  " & rs("tb1_N_43A")
                    sz = sz & ",N_44A =  " & rs("tb1_N_44A")
                    sz = sz & ",N_45A =  " & rs("tb1_N_45A")
                    sz = sz & ",N_46A =  " & rs("tb1_N_46A")
                    sz = sz & ",N_47A =  " & rs("tb1_N_47A")
                    sz = sz & ",N_48A =  " & rs("tb1_N_48A")

                    sz = sz & ",N_82 =  " & rs("tb1_N_82")
                    sz = sz & ",N_83 =  " & rs("tb1_N_83")
                    sz = sz & ",N_84 =  " & rs("tb1_N_84")
                    sz = sz & ",N_85 =  " & rs("tb1_N_85")

                    ' Each N_9xA total takes one column position from every block. Here that is
                    ' N_2, N_12, N_22, N_32, N_42, N_61A, N_102, N_52, N_62+N_72, N_41A, N_45A and
                    ' N_82. N_92A and N_93A shift each term by one position.
                    sz = sz & ",N_91A =  " & rs("tb1_N_2") + rs("tb1_N_12") + rs("tb1_N_22") + rs("tb1_N_32") + rs("tb1_N_42") + rs("tb1_N_61A") + rs("tb1_N_102") + rs("tb1_N_52") + (rs("tb1_N_62") + rs("tb1_N_72")) + rs("tb1_N_41A") + rs("tb1_N_45A") + rs("tb1_N_82")
                    sz = sz & ",N_92A =  " & rs("tb1_N_3") + rs("tb1_N_13") + rs("tb1_N_23") + rs("tb1_N_33") + rs("tb1_N_43") + rs("tb1_N_62A") + rs("tb1_N_103") + rs("tb1_N_53") + (rs("tb1_N_63") + rs("tb1_N_73")) + rs("tb1_N_42A") + rs("tb1_N_46A") + rs("tb1_N_83")
                    sz = sz & ",N_93A =  " & rs("tb1_N_4") + rs("tb1_N_14") + rs("tb1_N_24") + rs("tb1_N_34") + rs("tb1_N_44") + rs("tb1_N_63A") + rs("tb1_N_104") + rs("tb1_N_54") + (rs("tb1_N_64") + rs("tb1_N_74")) + rs("tb1_N_43A") + rs("tb1_N_47A") + rs("tb1_N_84")
                    ' The N_2–N_4 block has no fourth column, so this total starts from CInt(0)
                    ' and has one term fewer than the other three.
                    sz = sz & ",N_94A =  " & CInt(0) + rs("tb1_N_15") + rs("tb1_N_25") + rs("tb1_N_35") + rs("tb1_N_45") + rs("tb1_N_64A") + rs("tb1_N_105") + rs("tb1_N_55") + (rs("tb1_N_65") + rs("tb1_N_75")) + rs("tb1_N_44A") + rs("tb1_N_48A") + rs("tb1_N_85")

                    sz = sz & ",N_111 =  " & rs("tb1_N_111")
                    sz = sz & ",N_112 =  " & rs("tb1_N_112")
                    sz = sz & ",N_113 =  " & rs("tb1_N_113")
                    sz = sz & ",N_114 =  " & rs("tb1_N_114")
                    sz = sz & ",N_115 =  " & rs("tb1_N_115")

                    ' The key values are appended without quotes, exactly as the reader formats
                    ' them.
                    sz = sz & " where TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And 区分 = " & rs("tb1_区分") & ";"

                    ' Each group's UPDATE runs as soon as it is built, while the reader is still
                    ' open on the query above.
                    db.ExecuteSql(sz, -1)
                End While
            End If

            集N集計14 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException. The caller sees this throw rather
            ' than a False result.
            Throw New Exception("集N集計14 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function


End Class
End Namespace
