' Rolls up the monthly rows of 別表N into the yearly table 別表N年 for one prefecture number, insurer
' number and year, taken from the public fields. 別N更新年6 sums every N_ column over a month range,
' grouped by year, both codes and 区分. It then runs one UPDATE per group against 別表N年, working out
' the N_91A to N_94A totals in code. The three fields and db must be set before the call.
Namespace KLTAN13
Partial Public Class ClsSummn
    ''' <summary>
    ''' Concatenated unquoted into the WHERE clause, so it is compared as a number against TCD.
    ''' </summary>
    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Concatenated inside quotes, so the date text follows VB's Date-to-String conversion under
    ''' the current culture and must match how NENDO is stored.
    ''' </summary>
    Public gﾈﾝﾄﾞ As Date

#Region "別表N更新"

    ''' <summary>
    ''' Late-bound, so ExecuteSql2 must return an OdbcDataReader and ExecuteSql must run a
    ''' statement; the reader stays open while the updates run.
    ''' </summary>
    Private db As Object

#Region "別N 年計算"

    ''' <summary>
    ''' gSYM and gEYM feed an inclusive string BETWEEN on TUKI, so they need the same zero-padded
    ''' format as TUKI. A failure is rethrown instead of returning False, so any return is True,
    ''' including when no rows match.
    ''' </summary>
    Public Function 別N更新年6(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim ODR As Odbc.OdbcDataReader = Nothing
        Dim result As Boolean = False

        Dim SQL As String = "select "
        SQL &= " NENDO as tb1_NENDO"
        SQL &= ",TCD   as tb1_TCD"
        SQL &= ",HCD   as tb1_HCD"
        SQL &= ",区分  as tb1_区分"
        SQL &= ", sum(N_2) as tb1_N_2"
        SQL &= ", sum(N_3) as tb1_N_3"
        SQL &= ", sum(N_4) as tb1_N_4"
        SQL &= ", sum(N_12) as tb1_N_12"
        SQL &= ", sum(N_13) as tb1_N_13"
        SQL &= ", sum(N_14) as tb1_N_14"
        SQL &= ", sum(N_15) as tb1_N_15"
        SQL &= ", sum(N_22) as tb1_N_22"
        SQL &= ", sum(N_23) as tb1_N_23"
        SQL &= ", sum(N_24) as tb1_N_24"
        SQL &= ", sum(N_25) as tb1_N_25"
        SQL &= ", sum(N_32) as tb1_N_32"
        SQL &= ", sum(N_33) as tb1_N_33"
        SQL &= ", sum(N_34) as tb1_N_34"
        SQL &= ", sum(N_35) as tb1_N_35"
        SQL &= ", sum(N_42) as tb1_N_42"
        SQL &= ", sum(N_43) as tb1_N_43"
        SQL &= ", sum(N_44) as tb1_N_44"
        SQL &= ", sum(N_45) as tb1_N_45"
        SQL &= ", sum(N_102) as tb1_N_102"
        SQL &= ", sum(N_103) as tb1_N_103"
        SQL &= ", sum(N_104) as tb1_N_104"
        SQL &= ", sum(N_105) as tb1_N_105"
        SQL &= ", sum(N_52) as tb1_N_52"
        SQL &= ", sum(N_53) as tb1_N_53"
        SQL &= ", sum(N_54) as tb1_N_54"
        SQL &= ", sum(N_55) as tb1_N_55"
        SQL &= ", sum(N_62) as tb1_N_62"
        SQL &= ", sum(N_63) as tb1_N_63"
        SQL &= ", sum(N_64) as tb1_N_64"
        SQL &= ", sum(N_65) as tb1_N_65"
        SQL &= ", sum(N_41A) as tb1_N_41A"
        SQL &= ", sum(N_42A) as tb1_N_42A"
        SQL &= ", sum(N_43A) as tb1_N_43A"
        SQL &= ", sum(N_44A) as tb1_N_44A"
        SQL &= ", sum(N_45A) as tb1_N_45A"
        SQL &= ", sum(N_46A) as tb1_N_46A"
        SQL &= ", sum(N_47A) as tb1_N_47A"
        SQL &= ", sum(N_48A) as tb1_N_48A"
        SQL &= ", sum(N_82) as tb1_N_82"
        SQL &= ", sum(N_83) as tb1_N_83"
        SQL &= ", sum(N_84) as tb1_N_84"
        SQL &= ", sum(N_85) as tb1_N_85"
        SQL &= ", sum(N_111) as tb1_N_111"
        SQL &= ", sum(N_112) as tb1_N_112"
        SQL &= ", sum(N_113) as tb1_N_113"
        SQL &= ", sum(N_114) as tb1_N_114"
        SQL &= ", sum(N_115) as tb1_N_115"


        SQL &= ", sum(N_101A) as tb1_N_101A"
        SQL &= ", sum(N_102A) as tb1_N_102A"
        SQL &= ", sum(N_103A) as tb1_N_103A"
        SQL &= ", sum(N_104A) as tb1_N_104A"
        SQL &= ", sum(N_105A) as tb1_N_105A"
        SQL &= ", sum(N_106A) as tb1_N_106A"
        SQL &= ", sum(N_107A) as tb1_N_107A"
        SQL &= " from 別表N as tb1 "
        ' The literal 001 is the number 1. Because HCD also equals the insurer field, an insurer
        ' number outside 1 to 887 (say 900) selects nothing, and the method returns True with no
        ' updates.
        SQL &= "  where tb1.TCD =  " & CType(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, String) & "   and   tb1.HCD =  " & CType(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, String) & " and tb1.NENDO = '" & gﾈﾝﾄﾞ & "' and tb1.TUKI between '" & SqlLiteral(gSYM) & "' and '" & SqlLiteral(gEYM) & "' and tb1.HCD between 001 and 887 "
        ' TCD, HCD and NENDO are fixed by the filter, so in effect there is one summed row per 区分.
        SQL &= " group by nendo, tcd, hcd, 区分;"

        Try

            ODR = db.ExecuteSql2(SQL)

            If ODR.HasRows Then

                While (ODR.Read)

                    ' Only existing 別表N年 rows are changed; a group with no matching yearly row is
                    ' written nowhere.
                    SQL = "UPDATE 別表N年 SET "
                    SQL &= " N_2 =  " & ODR("tb1_N_2")
                    SQL &= ",N_3 =  " & ODR("tb1_N_3")
                    SQL &= ",N_4 =  " & ODR("tb1_N_4")
                    ' N_5 and N_116 are reset to zero on every run, not carried from the monthly
                    ' data.
                    SQL &= ",N_5 = 0"
                    SQL &= ",N_12 =  " & ODR("tb1_N_12")
                    SQL &= ",N_13 =  " & ODR("tb1_N_13")
                    SQL &= ",N_14 =  " & ODR("tb1_N_14")
                    SQL &= ",N_15 =  " & ODR("tb1_N_15")
                    SQL &= ",N_22 =  " & ODR("tb1_N_22")
                    SQL &= ",N_23 =  " & ODR("tb1_N_23")
                    SQL &= ",N_24 =  " & ODR("tb1_N_24")
                    SQL &= ",N_25 =  " & ODR("tb1_N_25")
                    SQL &= ",N_32 =  " & ODR("tb1_N_32")
                    SQL &= ",N_33 =  " & ODR("tb1_N_33")
                    SQL &= ",N_34 =  " & ODR("tb1_N_34")
                    SQL &= ",N_35 =  " & ODR("tb1_N_35")
                    SQL &= ",N_42 =  " & ODR("tb1_N_42")
                    SQL &= ",N_43 =  " & ODR("tb1_N_43")
                    SQL &= ",N_44 =  " & ODR("tb1_N_44")
                    SQL &= ",N_45 =  " & ODR("tb1_N_45")
                    SQL &= ",N_102 =  " & ODR("tb1_N_102")
                    SQL &= ",N_103 =  " & ODR("tb1_N_103")
                    SQL &= ",N_104 =  " & ODR("tb1_N_104")
                    SQL &= ",N_105 =  " & ODR("tb1_N_105")
                    SQL &= ",N_52 =  " & ODR("tb1_N_52")
                    SQL &= ",N_53 =  " & ODR("tb1_N_53")
                    SQL &= ",N_54 =  " & ODR("tb1_N_54")
                    SQL &= ",N_55 =  " & ODR("tb1_N_55")
                    SQL &= ",N_62 =  " & ODR("tb1_N_62")
                    SQL &= ",N_63 =  " & ODR("tb1_N_63")
                    SQL &= ",N_64 =  " & ODR("tb1_N_64")
                    SQL &= ",N_65 =  " & ODR("tb1_N_65")
                    SQL &= ",N_41A =  " & ODR("tb1_N_41A")
                    SQL &= ",N_42A =  " & ODR("tb1_N_42A")
                    SQL &= ",N_43A =  " & ODR("tb1_N_43A")
                    SQL &= ",N_44A =  " & ODR("tb1_N_44A")
                    SQL &= ",N_45A =  " & ODR("tb1_N_45A")
                    SQL &= ",N_46A =  " & ODR("tb1_N_46A")
                    SQL &= ",N_47A =  " & ODR("tb1_N_47A")
                    SQL &= ",N_48A =  " & ODR("tb1_N_48A")
                    SQL &= ",N_82 =  " & ODR("tb1_N_82")
                    SQL &= ",N_83 =  " & ODR("tb1_N_83")
                    SQL &= ",N_84 =  " & ODR("tb1_N_84")
                    SQL &= ",N_85 =  " & ODR("tb1_N_85")
                    ' In VB, + binds tighter than &, so the sum is computed before it is appended.
                    ' For example, tb1_N_2 = 10, tb1_N_12 = 5 and the other terms 0 give N_91A =
                    ' 15.
                    SQL &= ",N_91A =  " & ODR("tb1_N_2") + ODR("tb1_N_12") + ODR("tb1_N_22") + ODR("tb1_N_32") + ODR("tb1_N_42") + ODR("tb1_N_102") + ODR("tb1_N_52") + ODR("tb1_N_62") + ODR("tb1_N_41A") + ODR("tb1_N_45A") + ODR("tb1_N_82")
                    SQL &= ",N_92A =  " & ODR("tb1_N_3") + ODR("tb1_N_13") + ODR("tb1_N_23") + ODR("tb1_N_33") + ODR("tb1_N_43") + ODR("tb1_N_103") + ODR("tb1_N_53") + ODR("tb1_N_63") + ODR("tb1_N_42A") + ODR("tb1_N_46A") + ODR("tb1_N_83")
                    SQL &= ",N_93A =  " & ODR("tb1_N_4") + ODR("tb1_N_14") + ODR("tb1_N_24") + ODR("tb1_N_34") + ODR("tb1_N_44") + ODR("tb1_N_104") + ODR("tb1_N_54") + ODR("tb1_N_64") + ODR("tb1_N_43A") + ODR("tb1_N_47A") + ODR("tb1_N_84")
                    ' Unlike the three rows above, there are ten terms here, because no base
                    ' column N_5 is selected.
                    SQL &= ",N_94A =  " & ODR("tb1_N_15") + ODR("tb1_N_25") + ODR("tb1_N_35") + ODR("tb1_N_45") + ODR("tb1_N_105") + ODR("tb1_N_55") + ODR("tb1_N_65") + ODR("tb1_N_44A") + ODR("tb1_N_48A") + ODR("tb1_N_85")
                    SQL &= ",N_111 =  " & ODR("tb1_N_111")
                    SQL &= ",N_112 =  " & ODR("tb1_N_112")
                    SQL &= ",N_113 =  " & ODR("tb1_N_113")
                    SQL &= ",N_114 =  " & ODR("tb1_N_114")
                    SQL &= ",N_115 =  " & ODR("tb1_N_115")
                    SQL &= ",N_116 = 0"

                    ' N_101A to N_107A keep their sums only for 区分 0. A 区分 1 group with tb1_N_101A
                    ' = 30 writes 0.
                    SQL &= ",N_101A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_101A"), 0)
                    SQL &= ",N_102A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_102A"), 0)
                    SQL &= ",N_103A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_103A"), 0)
                    SQL &= ",N_104A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_104A"), 0)
                    SQL &= ",N_105A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_105A"), 0)
                    SQL &= ",N_106A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_106A"), 0)
                    SQL &= ",N_107A =  " & If(ODR("tb1_区分") = 0, ODR("tb1_N_107A"), 0)
                    ' The key comes from the grouped row itself, so each UPDATE targets exactly
                    ' the group that was summed.
                    SQL &= " where NENDO = '" & ODR("tb1_NENDO") & "'"
                    SQL &= " and TCD = " & ODR("tb1_TCD")
                    SQL &= " and HCD = " & ODR("tb1_HCD")
                    SQL &= " and 区分 = " & ODR("tb1_区分")
                    SQL &= ";"

                    db.ExecuteSql(SQL)

                End While


            End If

            result = True

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("別N更新年6 " & ex.Message, ex)

        Finally

            ' Runs on success and on failure, so the reader is released even when an update
            ' throws.
            If ODR IsNot Nothing Then
                ODR.Dispose()
            End If

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Doubling single quotes keeps a quote in the month text from ending the SQL string literal.
    ''' Nothing becomes an empty string, which gives a BETWEEN '' bound.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function
#End Region

#End Region

End Class
End Namespace
