' Recomputes five total columns, U_91 to U_95, on the rows of table 別表U that match the current
' month and the prefecture and insurer numbers held in class fields. The single function builds a
' SELECT, reads each matching row, sums fixed groups of U columns in memory and writes the five
' totals back with an UPDATE per row, keyed by PKSEQ. The reader stays open while those updates
' run, and it is disposed whatever the outcome.
Option Explicit On
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' Returns True once every matching row has been rewritten; on any failure it throws rather
    ''' than returning False, so callers see either True or an exception.
    ''' </summary>
    Public Function 別U更新02() As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a reader
        ' to dispose.
        Dim dbReader As OdbcDataReader = Nothing
        Dim Kret As Boolean = False
        ' Every column is aliased with a tb1_ prefix, and the reads below look values up by those
        ' alias names, so renaming an alias here means changing the matching read too.
        Dim kSql As String = "select "
        kSql = kSql & " tb1.PKSEQ as tb1_PKSEQ"
        kSql = kSql & ",tb1.NENDO as tb1_NENDO"
        kSql = kSql & ",tb1.TUKI as tb1_TUKI"
        kSql = kSql & ",tb1.TCD as tb1_TCD"
        kSql = kSql & ",tb1.HCD as tb1_HCD"
        kSql = kSql & ",tb1.DIV as tb1_DIV"
        kSql = kSql & ",tb1.区分 as tb1_区分"
        kSql = kSql & ",tb1.CHKKEY as tb1_CHKKEY"
        kSql = kSql & ",tb1.U_1 as tb1_U_1"
        kSql = kSql & ",tb1.U_2 as tb1_U_2"
        kSql = kSql & ",tb1.U_3 as tb1_U_3"
        kSql = kSql & ",tb1.U_4 as tb1_U_4"
        kSql = kSql & ",tb1.U_5 as tb1_U_5"
        kSql = kSql & ",tb1.U_21 as tb1_U_21"
        kSql = kSql & ",tb1.U_26 as tb1_U_26"
        kSql = kSql & ",tb1.U_27 as tb1_U_27"
        kSql = kSql & ",tb1.U_28 as tb1_U_28"
        kSql = kSql & ",tb1.U_29 as tb1_U_29"
        kSql = kSql & ",tb1.U_30 as tb1_U_30"
        kSql = kSql & ",tb1.U_31 as tb1_U_31"
        kSql = kSql & ",tb1.U_32 as tb1_U_32"
        kSql = kSql & ",tb1.U_33 as tb1_U_33"
        kSql = kSql & ",tb1.U_34 as tb1_U_34"
        kSql = kSql & ",tb1.U_35 as tb1_U_35"
        kSql = kSql & ",tb1.U_36 as tb1_U_36"
        kSql = kSql & ",tb1.U_37 as tb1_U_37"
        kSql = kSql & ",tb1.U_38 as tb1_U_38"
        kSql = kSql & ",tb1.U_39 as tb1_U_39"
        kSql = kSql & ",tb1.U_40 as tb1_U_40"
        kSql = kSql & ",tb1.U_41 as tb1_U_41"
        kSql = kSql & ",tb1.U_42 as tb1_U_42"
        kSql = kSql & ",tb1.U_43 as tb1_U_43"
        kSql = kSql & ",tb1.U_44 as tb1_U_44"
        kSql = kSql & ",tb1.U_45 as tb1_U_45"
        kSql = kSql & ",tb1.U_81 as tb1_U_81"
        kSql = kSql & ",tb1.U_82 as tb1_U_82"
        kSql = kSql & ",tb1.U_83 as tb1_U_83"
        kSql = kSql & ",tb1.U_84 as tb1_U_84"
        kSql = kSql & ",tb1.U_85 as tb1_U_85"
        kSql = kSql & ",tb1.U_46 as tb1_U_46"
        kSql = kSql & ",tb1.U_47 as tb1_U_47"
        kSql = kSql & ",tb1.U_48 as tb1_U_48"
        kSql = kSql & ",tb1.U_49 as tb1_U_49"
        kSql = kSql & ",tb1.U_50 as tb1_U_50"
        kSql = kSql & ",tb1.U_51 as tb1_U_51"
        kSql = kSql & ",tb1.U_55 as tb1_U_55"
        kSql = kSql & ",tb1.U_56 as tb1_U_56"
        kSql = kSql & ",tb1.U_60 as tb1_U_60"
        kSql = kSql & ",tb1.U_61 as tb1_U_61"
        kSql = kSql & ",tb1.U_66 as tb1_U_66"
        kSql = kSql & ",tb1.U_96 as tb1_U_96"
        kSql = kSql & ",tb1.U_111 as tb1_U_111"
        kSql = kSql & ",tb1.U_71 as tb1_U_71"
        kSql = kSql & ",tb1.U_72 as tb1_U_72"
        kSql = kSql & ",tb1.U_73 as tb1_U_73"
        kSql = kSql & ",tb1.U_74 as tb1_U_74"
        kSql = kSql & ",tb1.U_75 as tb1_U_75"
        kSql = kSql & ",tb1.U_91 as tb1_U_91"
        kSql = kSql & ",tb1.U_92 as tb1_U_92"
        kSql = kSql & ",tb1.U_93 as tb1_U_93"
        kSql = kSql & ",tb1.U_94 as tb1_U_94"
        kSql = kSql & ",tb1.U_95 as tb1_U_95"
        kSql = kSql & ",tb1.U_900 as tb1_U_900"
        kSql = kSql & ",tb1.U_901 as tb1_U_901"
        kSql = kSql & ",tb1.U_902 as tb1_U_902"
        kSql = kSql & ",tb1.U_903 as tb1_U_903"
        kSql = kSql & ",tb1.SEL as tb1_SEL"
        kSql = kSql & " from 別表U as tb1"
        ' TUKI is compared as a quoted string, while TCD and HCD are inserted unquoted, so the
        ' numbers are compared as numerics; the filter can match zero, one or many rows.
        kSql = kSql & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and " & " tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and " & " tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        Try
            dbReader = db.ExecuteSql2(kSql)
            ' With no matching rows the loop is skipped, and the function still returns True
            ' without updating anything.
            If dbReader.HasRows Then
                While dbReader.Read()

                    ' Each value is converted straight to Decimal, so a NULL column (DBNull) fails
                    ' the conversion and surfaces through the Catch below as a wrapped exception.
                    Dim uU_2 As Decimal = dbReader("tb1_U_2")
                    Dim uU_3 As Decimal = dbReader("tb1_U_3")
                    Dim uU_4 As Decimal = dbReader("tb1_U_4")
                    Dim uU_5 As Decimal = dbReader("tb1_U_5")

                    Dim uU_21 As Decimal = dbReader("tb1_U_21")
                    Dim uU_26 As Decimal = dbReader("tb1_U_26")
                    Dim uU_27 As Decimal = dbReader("tb1_U_27")
                    Dim uU_28 As Decimal = dbReader("tb1_U_28")
                    Dim uU_29 As Decimal = dbReader("tb1_U_29")
                    Dim uU_30 As Decimal = dbReader("tb1_U_30")
                    Dim uU_31 As Decimal = dbReader("tb1_U_31")
                    Dim uU_32 As Decimal = dbReader("tb1_U_32")
                    Dim uU_33 As Decimal = dbReader("tb1_U_33")
                    Dim uU_34 As Decimal = dbReader("tb1_U_34")
                    Dim uU_35 As Decimal = dbReader("tb1_U_35")
                    Dim uU_36 As Decimal = dbReader("tb1_U_36")
                    Dim uU_37 As Decimal = dbReader("tb1_U_37")
                    Dim uU_38 As Decimal = dbReader("tb1_U_38")
                    Dim uU_39 As Decimal = dbReader("tb1_U_39")
                    Dim uU_40 As Decimal = dbReader("tb1_U_40")
                    Dim uU_41 As Decimal = dbReader("tb1_U_41")
                    Dim uU_42 As Decimal = dbReader("tb1_U_42")
                    Dim uU_43 As Decimal = dbReader("tb1_U_43")
                    Dim uU_44 As Decimal = dbReader("tb1_U_44")
                    Dim uU_45 As Decimal = dbReader("tb1_U_45")
                    Dim uU_81 As Decimal = dbReader("tb1_U_81")
                    Dim uU_82 As Decimal = dbReader("tb1_U_82")
                    Dim uU_83 As Decimal = dbReader("tb1_U_83")
                    Dim uU_84 As Decimal = dbReader("tb1_U_84")
                    Dim uU_85 As Decimal = dbReader("tb1_U_85")
                    Dim uU_46 As Decimal = dbReader("tb1_U_46")
                    Dim uU_47 As Decimal = dbReader("tb1_U_47")
                    Dim uU_48 As Decimal = dbReader("tb1_U_48")
                    Dim uU_49 As Decimal = dbReader("tb1_U_49")
                    Dim uU_50 As Decimal = dbReader("tb1_U_50")
                    Dim uU_51 As Decimal = dbReader("tb1_U_51")
                    Dim uU_55 As Decimal = dbReader("tb1_U_55")
                    Dim uU_56 As Decimal = dbReader("tb1_U_56")
                    Dim uU_60 As Decimal = dbReader("tb1_U_60")
                    Dim uU_61 As Decimal = dbReader("tb1_U_61")
                    Dim uU_66 As Decimal = dbReader("tb1_U_66")
                    Dim uU_96 As Decimal = dbReader("tb1_U_96")
                    Dim uU_111 As Decimal = dbReader("tb1_U_111")

                    Dim uU_71 As Decimal = dbReader("tb1_U_71")
                    Dim uU_72 As Decimal = dbReader("tb1_U_72")
                    Dim uU_73 As Decimal = dbReader("tb1_U_73")
                    Dim uU_74 As Decimal = dbReader("tb1_U_74")
                    Dim uU_75 As Decimal = dbReader("tb1_U_75")

                    ' Columns 26 to 45, 81 to 85, 46 to 50 and 71 to 75 come in blocks of five,
                    ' and the n-th column of each block feeds the n-th total. U_91 takes the first
                    ' of each block plus U_51, U_56, U_61, U_66, U_96 and U_111, for 14 terms in
                    ' all.
                    Dim kU_91 As Decimal = uU_21 + uU_26 + uU_31 + uU_36 +
                                          uU_41 + uU_81 + uU_46 + uU_51 + uU_56 +
                                          uU_61 + uU_66 + uU_96 + uU_111 + uU_71
                    ' U_92 to U_94 each sum seven columns, the second, third and fourth of each
                    ' block. For example, U_27 = 100, U_32 = 50 and the rest 0 gives kU_92 = 150.
                    Dim kU_92 As Decimal = uU_27 + uU_32 + uU_37 + uU_42 +
                                          uU_82 + uU_47 + uU_72
                    Dim kU_93 As Decimal = uU_28 + uU_33 + uU_38 + uU_43 +
                                          uU_83 + uU_48 + uU_73
                    Dim kU_94 As Decimal = uU_29 + uU_34 + uU_39 + uU_44 +
                                          uU_84 + uU_49 + uU_74
                    ' U_95 takes the fifth column of each block plus U_55 and U_60, for nine
                    ' terms.
                    Dim kU_95 As Decimal = uU_30 + uU_35 + uU_40 + uU_45 +
                                          uU_85 + uU_50 + uU_55 +
                                          uU_60 + uU_75
                    ' The totals are concatenated into the statement as the Decimal's string form,
                    ' so "U_92 =  150" is what reaches the database for the example above.
                    Dim kSet As String = "UPDATE 別表U SET "
                    kSet = kSet & " U_91 =  " & kU_91
                    kSet = kSet & ",U_92 =  " & kU_92
                    kSet = kSet & ",U_93 =  " & kU_93
                    kSet = kSet & ",U_94 =  " & kU_94
                    kSet = kSet & ",U_95 =  " & kU_95

                    ' PKSEQ ties each UPDATE to the row just read, so every row receives only its
                    ' own totals, even when several rows share the same month, prefecture and
                    ' insurer.
                    kSet += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"
                    db.ExecuteSql(kSet)
                End While
            End If

            ' Reached only after every row's update has run without an exception.
            Kret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so the failing query or conversion can still be traced.
            Throw New Exception("別U更新02 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the exception paths, so the reader is released even
            ' when an update or a conversion fails partway through the rows.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try
        Return Kret
    End Function


End Class
End Namespace
