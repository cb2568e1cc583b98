' Recalculates the N_91A to N_94A totals on 別表N rows and keeps, clears or zeroes selected column
' groups, for the rows matching the globals gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ and the given
' 区分 value. 別N更新31 reads the matching rows through db.ExecuteSql2, decides per column group from
' gikbn1 whether the stored value is kept or replaced by 0, and sends one UPDATE per row through
' db.ExecuteSql keyed on PKSEQ. The three globals must be set before the call, since they are
' written straight into the WHERE clause. Any failure is rethrown with the method name prefixed,
' and the reader is disposed either way.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' gikbn1 both filters rows by 区分 and chooses which column groups survive: 0 keeps every group,
    ''' 4 keeps only the N_52 to N_65 group among the conditional ones, and any other value zeroes
    ''' all conditional groups. The method returns True once every matching row is updated; because
    ''' the Catch always rethrows, False is never returned.
    ''' </summary>
    Public Function 別N更新31(gikbn1 As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        ' Each column is aliased with a tb1_ prefix, and the reader lookups in the loop use these
        ' aliases, so renaming one here means renaming its lookup as well.
        Dim StrSql As String = "select "
        StrSql &= " tb1.PKSEQ as tb1_PKSEQ"
        StrSql &= ",tb1.NENDO as tb1_NENDO"
        StrSql &= ",tb1.TUKI as tb1_TUKI"
        StrSql &= ",tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= ",tb1.DIV as tb1_DIV"
        StrSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        StrSql &= ",tb1.N_2 as tb1_N_2"
        StrSql &= ",tb1.N_3 as tb1_N_3"
        StrSql &= ",tb1.N_4 as tb1_N_4"
        StrSql &= ",tb1.N_5 as tb1_N_5"
        StrSql &= ",tb1.N_12 as tb1_N_12"
        StrSql &= ",tb1.N_13 as tb1_N_13"
        StrSql &= ",tb1.N_14 as tb1_N_14"
        StrSql &= ",tb1.N_15 as tb1_N_15"
        StrSql &= ",tb1.N_22 as tb1_N_22"
        StrSql &= ",tb1.N_23 as tb1_N_23"
        StrSql &= ",tb1.N_24 as tb1_N_24"
        StrSql &= ",tb1.N_25 as tb1_N_25"
        StrSql &= ",tb1.N_32 as tb1_N_32"
        StrSql &= ",tb1.N_33 as tb1_N_33"
        StrSql &= ",tb1.N_34 as tb1_N_34"
        StrSql &= ",tb1.N_35 as tb1_N_35"
        StrSql &= ",tb1.N_42 as tb1_N_42"
        StrSql &= ",tb1.N_43 as tb1_N_43"
        StrSql &= ",tb1.N_44 as tb1_N_44"
        StrSql &= ",tb1.N_45 as tb1_N_45"
        StrSql &= ",tb1.N_61A as tb1_N_61A"
        StrSql &= ",tb1.N_62A as tb1_N_62A"
        StrSql &= ",tb1.N_63A as tb1_N_63A"
        StrSql &= ",tb1.N_64A as tb1_N_64A"
        StrSql &= ",tb1.N_102 as tb1_N_102"
        StrSql &= ",tb1.N_103 as tb1_N_103"
        StrSql &= ",tb1.N_104 as tb1_N_104"
        StrSql &= ",tb1.N_105 as tb1_N_105"
        StrSql &= ",tb1.N_52 as tb1_N_52"
        StrSql &= ",tb1.N_53 as tb1_N_53"
        StrSql &= ",tb1.N_54 as tb1_N_54"
        StrSql &= ",tb1.N_55 as tb1_N_55"
        StrSql &= ",tb1.N_62 as tb1_N_62"
        StrSql &= ",tb1.N_63 as tb1_N_63"
        StrSql &= ",tb1.N_64 as tb1_N_64"
        StrSql &= ",tb1.N_65 as tb1_N_65"
        StrSql &= ",tb1.N_72 as tb1_N_72"
        StrSql &= ",tb1.N_73 as tb1_N_73"
        StrSql &= ",tb1.N_74 as tb1_N_74"
        StrSql &= ",tb1.N_75 as tb1_N_75"
        StrSql &= ",tb1.N_41A as tb1_N_41A"
        StrSql &= ",tb1.N_42A as tb1_N_42A"
        StrSql &= ",tb1.N_43A as tb1_N_43A"
        StrSql &= ",tb1.N_44A as tb1_N_44A"
        StrSql &= ",tb1.N_45A as tb1_N_45A"
        StrSql &= ",tb1.N_46A as tb1_N_46A"
        StrSql &= ",tb1.N_47A as tb1_N_47A"
        StrSql &= ",tb1.N_48A as tb1_N_48A"
        StrSql &= ",tb1.N_109A as tb1_N_109A"
        StrSql &= ",tb1.N_110A as tb1_N_110A"
        StrSql &= ",tb1.N_111A as tb1_N_111A"
        StrSql &= ",tb1.N_112A as tb1_N_112A"
        StrSql &= ",tb1.N_113A as tb1_N_113A"
        StrSql &= ",tb1.N_114A as tb1_N_114A"
        StrSql &= ",tb1.N_115A as tb1_N_115A"
        StrSql &= ",tb1.N_116A as tb1_N_116A"
        StrSql &= ",tb1.N_82 as tb1_N_82"
        StrSql &= ",tb1.N_83 as tb1_N_83"
        StrSql &= ",tb1.N_84 as tb1_N_84"
        StrSql &= ",tb1.N_85 as tb1_N_85"
        StrSql &= ",tb1.N_91A as tb1_N_91A"
        StrSql &= ",tb1.N_92A as tb1_N_92A"
        StrSql &= ",tb1.N_93A as tb1_N_93A"
        StrSql &= ",tb1.N_94A as tb1_N_94A"
        StrSql &= ",tb1.N_111 as tb1_N_111"
        StrSql &= ",tb1.N_112 as tb1_N_112"
        StrSql &= ",tb1.N_113 as tb1_N_113"
        StrSql &= ",tb1.N_114 as tb1_N_114"
        StrSql &= ",tb1.N_115 as tb1_N_115"
        StrSql &= ",tb1.N_116 as tb1_N_116"
        StrSql &= ",tb1.N_101A as tb1_N_101A"
        StrSql &= ",tb1.N_102A as tb1_N_102A"
        StrSql &= ",tb1.N_103A as tb1_N_103A"
        StrSql &= ",tb1.N_104A as tb1_N_104A"
        StrSql &= ",tb1.N_105A as tb1_N_105A"
        StrSql &= ",tb1.N_106A as tb1_N_106A"
        StrSql &= ",tb1.N_107A as tb1_N_107A"
        StrSql &= ",tb1.N_900 as tb1_N_900"
        StrSql &= ",tb1.N_901 as tb1_N_901"
        StrSql &= ",tb1.N_902 as tb1_N_902"
        StrSql &= ",tb1.N_903 as tb1_N_903"
        StrSql &= " from 別表N as tb1"
        ' Values are concatenated into the SQL text: TUKI is compared as a quoted string, while
        ' TCD, HCD and 区分 are compared as bare numbers.
        StrSql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                  "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                  "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ &
                  "'  and  tb1.区分 =  " & gikbn1.ToString
        Try
            ' The reader stays open for the whole loop while each UPDATE is sent separately
            ' through db.ExecuteSql.
            myReader = db.ExecuteSql2(StrSql)
            ' With no matching rows, no UPDATE is issued and the method still returns True.
            If (myReader.HasRows) Then
                'データがあるなら
                Do While (myReader.Read())
                    ' N_2 to N_4 keep their stored value only when gikbn1 is 0. Otherwise they
                    ' become 0, which both clears them in the UPDATE and drops them from the N_91A
                    ' to N_93A sums. CDec on a NULL column throws, which ends in the Catch.
                    Dim wN_2 As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_2"), 0))
                    Dim wN_3 As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_3"), 0))
                    Dim wN_4 As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_4"), 0))
                    ' These groups (N_12 to N_45, N_61A to N_64A, N_102 to N_105, and later N_82
                    ' to N_85) are read whatever gikbn1 is. They only feed the totals and are not
                    ' written back.
                    Dim wN_12 As Decimal = CDec(myReader("tb1_N_12"))
                    Dim wN_13 As Decimal = CDec(myReader("tb1_N_13"))
                    Dim wN_14 As Decimal = CDec(myReader("tb1_N_14"))
                    Dim wN_15 As Decimal = CDec(myReader("tb1_N_15"))
                    Dim wN_22 As Decimal = CDec(myReader("tb1_N_22"))
                    Dim wN_23 As Decimal = CDec(myReader("tb1_N_23"))
                    Dim wN_24 As Decimal = CDec(myReader("tb1_N_24"))
                    Dim wN_25 As Decimal = CDec(myReader("tb1_N_25"))
                    Dim wN_32 As Decimal = CDec(myReader("tb1_N_32"))
                    Dim wN_33 As Decimal = CDec(myReader("tb1_N_33"))
                    Dim wN_34 As Decimal = CDec(myReader("tb1_N_34"))
                    Dim wN_35 As Decimal = CDec(myReader("tb1_N_35"))
                    Dim wN_42 As Decimal = CDec(myReader("tb1_N_42"))
                    Dim wN_43 As Decimal = CDec(myReader("tb1_N_43"))
                    Dim wN_44 As Decimal = CDec(myReader("tb1_N_44"))
                    Dim wN_45 As Decimal = CDec(myReader("tb1_N_45"))
                    Dim wN_61A As Decimal = CDec(myReader("tb1_N_61A"))
                    Dim wN_62A As Decimal = CDec(myReader("tb1_N_62A"))
                    Dim wN_63A As Decimal = CDec(myReader("tb1_N_63A"))
                    Dim wN_64A As Decimal = CDec(myReader("tb1_N_64A"))
                    Dim wN_102 As Decimal = CDec(myReader("tb1_N_102"))
                    Dim wN_103 As Decimal = CDec(myReader("tb1_N_103"))
                    Dim wN_104 As Decimal = CDec(myReader("tb1_N_104"))
                    Dim wN_105 As Decimal = CDec(myReader("tb1_N_105"))
                    ' The N_52 to N_65 group survives for gikbn1 0 or 4 and is zeroed for any
                    ' other value, so 4 is the one nonzero value that keeps it.
                    Dim wN_52 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_52"), 0))
                    Dim wN_53 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_53"), 0))
                    Dim wN_54 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_54"), 0))
                    Dim wN_55 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_55"), 0))
                    Dim wN_62 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_62"), 0))
                    Dim wN_63 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_63"), 0))
                    Dim wN_64 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_64"), 0))
                    Dim wN_65 As Decimal = CDec(If(gikbn1 = 0 Or gikbn1 = 4, myReader("tb1_N_65"), 0))
                    ' N_41A to N_48A and N_109A to N_116A survive only for gikbn1 0, like N_2 to
                    ' N_4.
                    Dim wN_41A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_41A"), 0))
                    Dim wN_42A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_42A"), 0))
                    Dim wN_43A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_43A"), 0))
                    Dim wN_44A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_44A"), 0))
                    Dim wN_45A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_45A"), 0))
                    Dim wN_46A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_46A"), 0))
                    Dim wN_47A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_47A"), 0))
                    Dim wN_48A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_48A"), 0))
                    Dim wN_109A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_109A"), 0))
                    Dim wN_110A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_110A"), 0))
                    Dim wN_111A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_111A"), 0))
                    Dim wN_112A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_112A"), 0))
                    Dim wN_113A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_113A"), 0))
                    Dim wN_114A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_114A"), 0))
                    Dim wN_115A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_115A"), 0))
                    Dim wN_116A As Decimal = CDec(If(gikbn1 = 0, myReader("tb1_N_116A"), 0))
                    Dim wN_82 As Decimal = CDec(myReader("tb1_N_82"))
                    Dim wN_83 As Decimal = CDec(myReader("tb1_N_83"))
                    Dim wN_84 As Decimal = CDec(myReader("tb1_N_84"))
                    Dim wN_85 As Decimal = CDec(myReader("tb1_N_85"))
                    ' N_5 is not taken from the row. It is always written as 0 and adds 0 to
                    ' N_94A.
                    Dim wN_5 As Decimal = 0

                    ' The UPDATE writes back every conditional group, so a group zeroed above is
                    ' stored as 0, not left unchanged.
                    StrSql = "UPDATE 別表N SET "
                    StrSql &= " N_2 =  " & CStr(wN_2)
                    StrSql &= ",N_3 =  " & CStr(wN_3)
                    StrSql &= ",N_4 =  " & CStr(wN_4)
                    StrSql &= ",N_5 =  " & CStr(wN_5)
                    StrSql &= ",N_52 =  " & CStr(wN_52)
                    StrSql &= ",N_53 =  " & CStr(wN_53)
                    StrSql &= ",N_54 =  " & CStr(wN_54)
                    StrSql &= ",N_55 =  " & CStr(wN_55)
                    StrSql &= ",N_62 =  " & CStr(wN_62)
                    StrSql &= ",N_63 =  " & CStr(wN_63)
                    StrSql &= ",N_64 =  " & CStr(wN_64)
                    StrSql &= ",N_65 =  " & CStr(wN_65)
                    ' N_72 to N_75 are cleared on every row whatever gikbn1 is, and they are not
                    ' part of any total.
                    StrSql &= ",N_72 =  " & CStr(0)
                    StrSql &= ",N_73 =  " & CStr(0)
                    StrSql &= ",N_74 =  " & CStr(0)
                    StrSql &= ",N_75 =  " & CStr(0)
                    StrSql &= ",N_41A =  " & CStr(wN_41A)
                    StrSql &= ",N_42A =  " & CStr(wN_42A)
                    StrSql &= ",N_43A =  " & CStr(wN_43A)
                    StrSql &= ",N_44A =  " & CStr(wN_44A)
                    StrSql &= ",N_45A =  " & CStr(wN_45A)
                    StrSql &= ",N_46A =  " & CStr(wN_46A)
                    StrSql &= ",N_47A =  " & CStr(wN_47A)
                    StrSql &= ",N_48A =  " & CStr(wN_48A)
                    StrSql &= ",N_109A =  " & CStr(wN_109A)
                    StrSql &= ",N_110A =  " & CStr(wN_110A)
                    StrSql &= ",N_111A =  " & CStr(wN_111A)
                    StrSql &= ",N_112A =  " & CStr(wN_112A)
                    StrSql &= ",N_113A =  " & CStr(wN_113A)
                    StrSql &= ",N_114A =  " & CStr(wN_114A)
                    StrSql &= ",N_115A =  " & CStr(wN_115A)
                    StrSql &= ",N_116A =  " & CStr(wN_116A)
                    ' Each of N_91A to N_94A sums the same 14 column slots, with each suffix
                    ' shifted by one per total (2, 3, 4, 5, with the A columns following the same
                    ' step). For example, with gikbn1 = 4, the values N_2, N_41A, N_45A, N_109A
                    ' and N_113A are 0, so N_91A = N_12 + N_22 + N_32 + N_42 + N_61A + N_102 +
                    ' N_52 + N_62 + N_82. With gikbn1 = 1, N_52 and N_62 also drop out, which
                    ' leaves seven terms.
                    StrSql &= ",N_91A =  " & CStr(wN_2 + wN_12 + wN_22 + wN_32 + wN_42 + wN_61A + wN_102 + wN_52 + wN_62 + wN_41A + wN_45A + wN_109A + wN_113A + wN_82)
                    StrSql &= ",N_92A =  " & CStr(wN_3 + wN_13 + wN_23 + wN_33 + wN_43 + wN_62A + wN_103 + wN_53 + wN_63 + wN_42A + wN_46A + wN_110A + wN_114A + wN_83)
                    StrSql &= ",N_93A =  " & CStr(wN_4 + wN_14 + wN_24 + wN_34 + wN_44 + wN_63A + wN_104 + wN_54 + wN_64 + wN_43A + wN_47A + wN_111A + wN_115A + wN_84)
                    StrSql &= ",N_94A =  " & CStr(wN_5 + wN_15 + wN_25 + wN_35 + wN_45 + wN_64A + wN_105 + wN_55 + wN_65 + wN_44A + wN_48A + wN_112A + wN_116A + wN_85)
                    ' N_116, which has no A suffix, is cleared on every row.
                    StrSql &= ",N_116 =  " & CStr(0)
                    ' PKSEQ ties the UPDATE to the row just read, so each row gets its own
                    ' statement.
                    StrSql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    db.ExecuteSql(StrSql)
                Loop
            End If
            ' Reached only when every row's UPDATE ran without throwing.
            rtn = True
        Catch ex As Exception
            ' Wraps any failure, whether in the query, in CDec on a NULL value or in an UPDATE, by
            ' prefixing the method name and keeping the original exception as InnerException.
            Throw New Exception("別N更新31 " & ex.Message, ex)
        Finally
            ' Runs after both success and failure, so the reader is released even when an UPDATE
            ' throws partway through the loop.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return rtn
    End Function
End Class
End Namespace
