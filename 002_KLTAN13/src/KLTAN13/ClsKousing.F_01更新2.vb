' Recalculates and rewrites the FC_01 rows whose TCD, HCD and TUKI match gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ and whose 区分 matches the argument. Each row holds nine blocks of
' figures, FC1_011 to FC1_019 up to FC1_091 to FC1_099, and a totals block, FC1_101 to FC1_109,
' that uses the same positions. F_01更新2 reads every matching row and passes most figures through
' cm.Round. It recomputes FC1_014 from the row's DIV value, then issues one UPDATE per row, keyed
' by PKSEQ. That UPDATE writes back the figures, zeroes the seventh column of every block and
' rebuilds the totals block as sums across the nine blocks.
Imports System.Data.Odbc

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' gikbn1 is compared with the 区分 column, so it picks which category of rows is rewritten. The
    ''' function returns True when the loop completes, including when no row matches. Any failure is
    ''' rethrown rather than returned, so a caller never receives False.
    ''' </summary>
    Public Function F_01更新2(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it. It stays Nothing if
        ' the query call throws before a reader is assigned.
        Dim e As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        ' Every selected column is given a tb1_ alias, and the reader lookups below fetch fields
        ' by those aliases. Renaming an alias here therefore means changing the matching
        ' e("tb1_...") lookup as well.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.帳票区分 as tb1_帳票区分"
        sql &= ",tb1.FC1_011 as tb1_FC1_011"
        sql &= ",tb1.FC1_012 as tb1_FC1_012"
        sql &= ",tb1.FC1_013 as tb1_FC1_013"
        sql &= ",tb1.FC1_014 as tb1_FC1_014"
        sql &= ",tb1.FC1_015 as tb1_FC1_015"
        sql &= ",tb1.FC1_016 as tb1_FC1_016"
        sql &= ",tb1.FC1_018 as tb1_FC1_018"
        sql &= ",tb1.FC1_019 as tb1_FC1_019"
        sql &= ",tb1.FC1_020 as tb1_FC1_020"
        sql &= ",tb1.FC1_021 as tb1_FC1_021"
        sql &= ",tb1.FC1_022 as tb1_FC1_022"
        sql &= ",tb1.FC1_023 as tb1_FC1_023"
        sql &= ",tb1.FC1_024 as tb1_FC1_024"
        sql &= ",tb1.FC1_025 as tb1_FC1_025"
        sql &= ",tb1.FC1_026 as tb1_FC1_026"
        sql &= ",tb1.FC1_028 as tb1_FC1_028"
        sql &= ",tb1.FC1_029 as tb1_FC1_029"
        sql &= ",tb1.FC1_030 as tb1_FC1_030"
        sql &= ",tb1.FC1_031 as tb1_FC1_031"
        sql &= ",tb1.FC1_032 as tb1_FC1_032"
        sql &= ",tb1.FC1_033 as tb1_FC1_033"
        sql &= ",tb1.FC1_034 as tb1_FC1_034"
        sql &= ",tb1.FC1_035 as tb1_FC1_035"
        sql &= ",tb1.FC1_036 as tb1_FC1_036"
        sql &= ",tb1.FC1_038 as tb1_FC1_038"
        sql &= ",tb1.FC1_039 as tb1_FC1_039"
        sql &= ",tb1.FC1_040 as tb1_FC1_040"
        sql &= ",tb1.FC1_041 as tb1_FC1_041"
        sql &= ",tb1.FC1_042 as tb1_FC1_042"
        sql &= ",tb1.FC1_043 as tb1_FC1_043"
        sql &= ",tb1.FC1_044 as tb1_FC1_044"
        sql &= ",tb1.FC1_045 as tb1_FC1_045"
        sql &= ",tb1.FC1_046 as tb1_FC1_046"
        sql &= ",tb1.FC1_048 as tb1_FC1_048"
        sql &= ",tb1.FC1_049 as tb1_FC1_049"
        sql &= ",tb1.FC1_050 as tb1_FC1_050"
        sql &= ",tb1.FC1_051 as tb1_FC1_051"
        sql &= ",tb1.FC1_052 as tb1_FC1_052"
        sql &= ",tb1.FC1_053 as tb1_FC1_053"
        sql &= ",tb1.FC1_054 as tb1_FC1_054"
        sql &= ",tb1.FC1_055 as tb1_FC1_055"
        sql &= ",tb1.FC1_056 as tb1_FC1_056"
        sql &= ",tb1.FC1_058 as tb1_FC1_058"
        sql &= ",tb1.FC1_059 as tb1_FC1_059"
        sql &= ",tb1.FC1_060 as tb1_FC1_060"
        sql &= ",tb1.FC1_061 as tb1_FC1_061"
        sql &= ",tb1.FC1_062 as tb1_FC1_062"
        sql &= ",tb1.FC1_063 as tb1_FC1_063"
        sql &= ",tb1.FC1_064 as tb1_FC1_064"
        sql &= ",tb1.FC1_065 as tb1_FC1_065"
        sql &= ",tb1.FC1_066 as tb1_FC1_066"
        sql &= ",tb1.FC1_068 as tb1_FC1_068"
        sql &= ",tb1.FC1_069 as tb1_FC1_069"
        sql &= ",tb1.FC1_070 as tb1_FC1_070"
        sql &= ",tb1.FC1_071 as tb1_FC1_071"
        sql &= ",tb1.FC1_072 as tb1_FC1_072"
        sql &= ",tb1.FC1_073 as tb1_FC1_073"
        sql &= ",tb1.FC1_074 as tb1_FC1_074"
        sql &= ",tb1.FC1_075 as tb1_FC1_075"
        sql &= ",tb1.FC1_076 as tb1_FC1_076"
        sql &= ",tb1.FC1_078 as tb1_FC1_078"
        sql &= ",tb1.FC1_079 as tb1_FC1_079"
        sql &= ",tb1.FC1_080 as tb1_FC1_080"
        sql &= ",tb1.FC1_081 as tb1_FC1_081"
        sql &= ",tb1.FC1_082 as tb1_FC1_082"
        sql &= ",tb1.FC1_083 as tb1_FC1_083"
        sql &= ",tb1.FC1_084 as tb1_FC1_084"
        sql &= ",tb1.FC1_085 as tb1_FC1_085"
        sql &= ",tb1.FC1_086 as tb1_FC1_086"
        sql &= ",tb1.FC1_088 as tb1_FC1_088"
        sql &= ",tb1.FC1_089 as tb1_FC1_089"
        sql &= ",tb1.FC1_090 as tb1_FC1_090"
        sql &= ",tb1.FC1_091 as tb1_FC1_091"
        sql &= ",tb1.FC1_092 as tb1_FC1_092"
        sql &= ",tb1.FC1_093 as tb1_FC1_093"
        sql &= ",tb1.FC1_094 as tb1_FC1_094"
        sql &= ",tb1.FC1_095 as tb1_FC1_095"
        sql &= ",tb1.FC1_096 as tb1_FC1_096"
        sql &= ",tb1.FC1_098 as tb1_FC1_098"
        sql &= ",tb1.FC1_099 as tb1_FC1_099"
        sql &= ",tb1.FC1_101 as tb1_FC1_101"
        sql &= ",tb1.FC1_102 as tb1_FC1_102"
        sql &= ",tb1.FC1_103 as tb1_FC1_103"
        sql &= ",tb1.FC1_104 as tb1_FC1_104"
        sql &= ",tb1.FC1_105 as tb1_FC1_105"
        sql &= ",tb1.FC1_106 as tb1_FC1_106"
        sql &= ",tb1.FC1_108 as tb1_FC1_108"
        sql &= ",tb1.FC1_109 as tb1_FC1_109"
        sql &= ",tb1.SEL as tb1_SEL"
        sql &= ",tb1.CDATE as tb1_CDATE"
        ' The table alias tb1 is what the column list above refers to, so both must change
        ' together.
        sql &= " from FC_01 as tb1"
        ' TCD, HCD and 区分 are compared unquoted, as numbers, while TUKI is wrapped in single
        ' quotes and compared as text. The values are concatenated straight into the statement.
        ' For example, gikbn1 = 2 ends the clause with "tb1.区分 = 2".
        sql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
               "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
               "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & _
               "  and  tb1.区分 =  " & gikbn1.ToString

        Try
            ' The returned object is held as an OdbcDataReader over the SELECT above, and the loop
            ' below reads it one row at a time.
            e = db.ExecuteSql2(sql)

            ' With no matching rows nothing is updated, the loop body never runs and the method
            ' still returns True.
            If e.HasRows Then
                While e.Read

                    ' Each field is converted implicitly to Decimal. A NULL column value cannot
                    ' convert, so it raises an exception that the Catch below wraps. DIV decides
                    ' which formula is used for FC1_014 further down.
                    Dim div As Decimal = e("tb1_DIV")
                    ' In every block, the first two columns (positions 1 and 2, such as FC1_011
                    ' and FC1_012) are kept exactly as read. Positions 3, 5, 6, 8 and 9 pass
                    ' through cm.Round with arguments 0 and 1. The same pattern repeats for all
                    ' nine blocks down to FC1_099.
                    Dim fc1_011 As Decimal = e("tb1_FC1_011")
                    Dim fc1_012 As Decimal = e("tb1_FC1_012")
                    Dim fc1_013 As Decimal = cm.Round(e("tb1_FC1_013"), 0, 1)
                    Dim fc1_015 As Decimal = cm.Round(e("tb1_FC1_015"), 0, 1)
                    Dim fc1_016 As Decimal = cm.Round(e("tb1_FC1_016"), 0, 1)
                    Dim fc1_018 As Decimal = cm.Round(e("tb1_FC1_018"), 0, 1)
                    Dim fc1_019 As Decimal = cm.Round(e("tb1_FC1_019"), 0, 1)
                    ' Second block, FC1_021 to FC1_029, read with the same unrounded and rounded
                    ' split as the first block. Unlike FC1_014, its position-4 value FC1_024 is
                    ' only rounded and is never recomputed.
                    Dim fc1_021 As Decimal = e("tb1_FC1_021")
                    Dim fc1_022 As Decimal = e("tb1_FC1_022")
                    Dim fc1_023 As Decimal = cm.Round(e("tb1_FC1_023"), 0, 1)
                    Dim fc1_024 As Decimal = cm.Round(e("tb1_FC1_024"), 0, 1)
                    Dim fc1_025 As Decimal = cm.Round(e("tb1_FC1_025"), 0, 1)
                    Dim fc1_026 As Decimal = cm.Round(e("tb1_FC1_026"), 0, 1)
                    Dim fc1_028 As Decimal = cm.Round(e("tb1_FC1_028"), 0, 1)
                    Dim fc1_029 As Decimal = cm.Round(e("tb1_FC1_029"), 0, 1)
                    Dim fc1_031 As Decimal = e("tb1_FC1_031")
                    Dim fc1_032 As Decimal = e("tb1_FC1_032")
                    Dim fc1_033 As Decimal = cm.Round(e("tb1_FC1_033"), 0, 1)
                    Dim fc1_034 As Decimal = cm.Round(e("tb1_FC1_034"), 0, 1)
                    Dim fc1_035 As Decimal = cm.Round(e("tb1_FC1_035"), 0, 1)
                    Dim fc1_036 As Decimal = cm.Round(e("tb1_FC1_036"), 0, 1)
                    Dim fc1_038 As Decimal = cm.Round(e("tb1_FC1_038"), 0, 1)
                    Dim fc1_039 As Decimal = cm.Round(e("tb1_FC1_039"), 0, 1)
                    Dim fc1_041 As Decimal = e("tb1_FC1_041")
                    Dim fc1_042 As Decimal = e("tb1_FC1_042")
                    Dim fc1_043 As Decimal = cm.Round(e("tb1_FC1_043"), 0, 1)
                    Dim fc1_044 As Decimal = cm.Round(e("tb1_FC1_044"), 0, 1)
                    Dim fc1_045 As Decimal = cm.Round(e("tb1_FC1_045"), 0, 1)
                    Dim fc1_046 As Decimal = cm.Round(e("tb1_FC1_046"), 0, 1)
                    Dim fc1_048 As Decimal = cm.Round(e("tb1_FC1_048"), 0, 1)
                    Dim fc1_049 As Decimal = cm.Round(e("tb1_FC1_049"), 0, 1)
                    Dim fc1_051 As Decimal = e("tb1_FC1_051")
                    Dim fc1_052 As Decimal = e("tb1_FC1_052")
                    Dim fc1_053 As Decimal = cm.Round(e("tb1_FC1_053"), 0, 1)
                    Dim fc1_054 As Decimal = cm.Round(e("tb1_FC1_054"), 0, 1)
                    Dim fc1_055 As Decimal = cm.Round(e("tb1_FC1_055"), 0, 1)
                    Dim fc1_056 As Decimal = cm.Round(e("tb1_FC1_056"), 0, 1)
                    Dim fc1_058 As Decimal = cm.Round(e("tb1_FC1_058"), 0, 1)
                    Dim fc1_059 As Decimal = cm.Round(e("tb1_FC1_059"), 0, 1)
                    Dim fc1_061 As Decimal = e("tb1_FC1_061")
                    Dim fc1_062 As Decimal = e("tb1_FC1_062")
                    Dim fc1_063 As Decimal = cm.Round(e("tb1_FC1_063"), 0, 1)
                    Dim fc1_064 As Decimal = cm.Round(e("tb1_FC1_064"), 0, 1)
                    Dim fc1_065 As Decimal = cm.Round(e("tb1_FC1_065"), 0, 1)
                    Dim fc1_066 As Decimal = cm.Round(e("tb1_FC1_066"), 0, 1)
                    Dim fc1_068 As Decimal = cm.Round(e("tb1_FC1_068"), 0, 1)
                    Dim fc1_069 As Decimal = cm.Round(e("tb1_FC1_069"), 0, 1)
                    Dim fc1_071 As Decimal = e("tb1_FC1_071")
                    Dim fc1_072 As Decimal = e("tb1_FC1_072")
                    Dim fc1_073 As Decimal = cm.Round(e("tb1_FC1_073"), 0, 1)
                    Dim fc1_074 As Decimal = cm.Round(e("tb1_FC1_074"), 0, 1)
                    Dim fc1_075 As Decimal = cm.Round(e("tb1_FC1_075"), 0, 1)
                    Dim fc1_076 As Decimal = cm.Round(e("tb1_FC1_076"), 0, 1)
                    Dim fc1_078 As Decimal = cm.Round(e("tb1_FC1_078"), 0, 1)
                    Dim fc1_079 As Decimal = cm.Round(e("tb1_FC1_079"), 0, 1)
                    Dim fc1_081 As Decimal = e("tb1_FC1_081")
                    Dim fc1_082 As Decimal = e("tb1_FC1_082")
                    Dim fc1_083 As Decimal = cm.Round(e("tb1_FC1_083"), 0, 1)
                    Dim fc1_084 As Decimal = cm.Round(e("tb1_FC1_084"), 0, 1)
                    Dim fc1_085 As Decimal = cm.Round(e("tb1_FC1_085"), 0, 1)
                    Dim fc1_086 As Decimal = cm.Round(e("tb1_FC1_086"), 0, 1)
                    Dim fc1_088 As Decimal = cm.Round(e("tb1_FC1_088"), 0, 1)
                    Dim fc1_089 As Decimal = cm.Round(e("tb1_FC1_089"), 0, 1)
                    Dim fc1_091 As Decimal = e("tb1_FC1_091")
                    Dim fc1_092 As Decimal = e("tb1_FC1_092")
                    Dim fc1_093 As Decimal = cm.Round(e("tb1_FC1_093"), 0, 1)
                    Dim fc1_094 As Decimal = cm.Round(e("tb1_FC1_094"), 0, 1)
                    Dim fc1_095 As Decimal = cm.Round(e("tb1_FC1_095"), 0, 1)
                    Dim fc1_096 As Decimal = cm.Round(e("tb1_FC1_096"), 0, 1)
                    Dim fc1_098 As Decimal = cm.Round(e("tb1_FC1_098"), 0, 1)
                    Dim fc1_099 As Decimal = cm.Round(e("tb1_FC1_099"), 0, 1)

                    ' FC1_014 is the only figure derived from a formula instead of its own stored
                    ' value. For example, with DIV = 3, FC1_018 = 100 and FC1_019 = 20, the result
                    ' is 100 + 20 = 120. With DIV = 7, FC1_013 = 500 and FC1_018 = 100, the result
                    ' is 500 - 100 = 400. The result is then passed through cm.Round again.
                    Dim fc1_014 As Decimal = cm.Round(If(div <= 6, fc1_018 + fc1_019, fc1_013 - fc1_018), 0, 1)

                    ' For each block the statement writes positions 3 to 9, with position 7 forced
                    ' to 0. Positions 1 and 2 are never written, so their stored values stay as
                    ' they were. Decimal values are appended through implicit string conversion.
                    Dim sql2 As String
                    sql2 = "UPDATE FC_01 SET "
                    sql2 &= " FC1_013 =  " & fc1_013
                    ' The recomputed value replaces whatever FC1_014 held before, and the later
                    ' FC1_104 total uses this same value.
                    sql2 &= ",FC1_014 =  " & fc1_014
                    sql2 &= ",FC1_015 =  " & fc1_015
                    sql2 &= ",FC1_016 =  " & fc1_016
                    ' The seventh position of every block is reset to 0 on each run, and so is the
                    ' matching total, FC1_107.
                    sql2 &= ",FC1_017 =  " & 0
                    sql2 &= ",FC1_018 =  " & fc1_018
                    sql2 &= ",FC1_019 =  " & fc1_019
                    sql2 &= ",FC1_023 =  " & fc1_023
                    sql2 &= ",FC1_024 =  " & fc1_024
                    sql2 &= ",FC1_025 =  " & fc1_025
                    sql2 &= ",FC1_026 =  " & fc1_026
                    sql2 &= ",FC1_027 =  " & 0
                    sql2 &= ",FC1_028 =  " & fc1_028
                    sql2 &= ",FC1_029 =  " & fc1_029
                    sql2 &= ",FC1_033 =  " & fc1_033
                    sql2 &= ",FC1_034 =  " & fc1_034
                    sql2 &= ",FC1_035 =  " & fc1_035
                    sql2 &= ",FC1_036 =  " & fc1_036
                    sql2 &= ",FC1_037 =  " & 0
                    sql2 &= ",FC1_038 =  " & fc1_038
                    sql2 &= ",FC1_039 =  " & fc1_039
                    sql2 &= ",FC1_043 =  " & fc1_043
                    sql2 &= ",FC1_044 =  " & fc1_044
                    sql2 &= ",FC1_045 =  " & fc1_045
                    sql2 &= ",FC1_046 =  " & fc1_046
                    sql2 &= ",FC1_047 =  " & 0
                    sql2 &= ",FC1_048 =  " & fc1_048
                    sql2 &= ",FC1_049 =  " & fc1_049
                    sql2 &= ",FC1_053 =  " & fc1_053
                    sql2 &= ",FC1_054 =  " & fc1_054
                    sql2 &= ",FC1_055 =  " & fc1_055
                    sql2 &= ",FC1_056 =  " & fc1_056
                    sql2 &= ",FC1_057 =  " & 0
                    sql2 &= ",FC1_058 =  " & fc1_058
                    sql2 &= ",FC1_059 =  " & fc1_059
                    sql2 &= ",FC1_063 =  " & fc1_063
                    sql2 &= ",FC1_064 =  " & fc1_064
                    sql2 &= ",FC1_065 =  " & fc1_065
                    sql2 &= ",FC1_066 =  " & fc1_066
                    sql2 &= ",FC1_067 =  " & 0
                    sql2 &= ",FC1_068 =  " & fc1_068
                    sql2 &= ",FC1_069 =  " & fc1_069
                    sql2 &= ",FC1_073 =  " & fc1_073
                    sql2 &= ",FC1_074 =  " & fc1_074
                    sql2 &= ",FC1_075 =  " & fc1_075
                    sql2 &= ",FC1_076 =  " & fc1_076
                    sql2 &= ",FC1_077 =  " & 0
                    sql2 &= ",FC1_078 =  " & fc1_078
                    sql2 &= ",FC1_079 =  " & fc1_079
                    sql2 &= ",FC1_083 =  " & fc1_083
                    sql2 &= ",FC1_084 =  " & fc1_084
                    sql2 &= ",FC1_085 =  " & fc1_085
                    sql2 &= ",FC1_086 =  " & fc1_086
                    sql2 &= ",FC1_087 =  " & 0
                    sql2 &= ",FC1_088 =  " & fc1_088
                    sql2 &= ",FC1_089 =  " & fc1_089
                    sql2 &= ",FC1_093 =  " & fc1_093
                    sql2 &= ",FC1_094 =  " & fc1_094
                    sql2 &= ",FC1_095 =  " & fc1_095
                    sql2 &= ",FC1_096 =  " & fc1_096
                    sql2 &= ",FC1_097 =  " & 0
                    sql2 &= ",FC1_098 =  " & fc1_098
                    sql2 &= ",FC1_099 =  " & fc1_099
                    ' In Visual Basic, + binds tighter than &, so the nine block values are added
                    ' first and the total is appended as a single number. The position-1 and
                    ' position-2 totals (FC1_101, FC1_102) are not rounded. For example, if
                    ' FC1_011 to FC1_091 are all 2, FC1_101 becomes 18.
                    sql2 &= ",FC1_101 =  " & fc1_011 + fc1_021 + fc1_031 + fc1_041 + fc1_051 + fc1_061 + fc1_071 + fc1_081 + fc1_091
                    sql2 &= ",FC1_102 =  " & fc1_012 + fc1_022 + fc1_032 + fc1_042 + fc1_052 + fc1_062 + fc1_072 + fc1_082 + fc1_092
                    ' Totals FC1_103 to FC1_109 add the same position from each of the nine
                    ' blocks. They use values that were already rounded, then pass the sum through
                    ' cm.Round once more.
                    sql2 &= ",FC1_103 =  " & cm.Round(fc1_013 + fc1_023 + fc1_033 + fc1_043 + fc1_053 + fc1_063 + fc1_073 + fc1_083 + fc1_093, 0, 1)
                    ' This sum includes the recomputed fc1_014, not the stored FC1_014, so the
                    ' total follows the DIV rule above.
                    sql2 &= ",FC1_104 =  " & cm.Round(fc1_014 + fc1_024 + fc1_034 + fc1_044 + fc1_054 + fc1_064 + fc1_074 + fc1_084 + fc1_094, 0, 1)
                    sql2 &= ",FC1_105 =  " & cm.Round(fc1_015 + fc1_025 + fc1_035 + fc1_045 + fc1_055 + fc1_065 + fc1_075 + fc1_085 + fc1_095, 0, 1)
                    sql2 &= ",FC1_106 =  " & cm.Round(fc1_016 + fc1_026 + fc1_036 + fc1_046 + fc1_056 + fc1_066 + fc1_076 + fc1_086 + fc1_096, 0, 1)
                    ' Matches the zeroed seventh position in every block, so this total stays
                    ' consistent with them.
                    sql2 &= ",FC1_107 =  " & 0
                    sql2 &= ",FC1_108 =  " & cm.Round(fc1_018 + fc1_028 + fc1_038 + fc1_048 + fc1_058 + fc1_068 + fc1_078 + fc1_088 + fc1_098, 0, 1)
                    sql2 &= ",FC1_109 =  " & cm.Round(fc1_019 + fc1_029 + fc1_039 + fc1_049 + fc1_059 + fc1_069 + fc1_079 + fc1_089 + fc1_099, 0, 1)
                    ' PKSEQ from the current reader row limits the update to exactly the row just
                    ' read, so the filter values of the SELECT do not need to be repeated here.
                    sql2 += " where PKSEQ = " & e("tb1_PKSEQ") & ";"

                    ' The update is issued inside the read loop, once per row, while the reader is
                    ' still open on the remaining rows.
                    db.ExecuteSql(sql2)
                End While
            End If
            ' Reached only after every matching row has been read and its update issued without an
            ' exception.
            ret = True
        Catch ex As Exception
            ' The new message starts with the method name, and the original exception is kept as
            ' InnerException, so the caller can see both which routine failed and the underlying
            ' cause.
            Throw New Exception("F_01更新2 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. e is Nothing only when the query call itself
            ' threw, and the check avoids disposing a reader that was never assigned.
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
        Return ret
    End Function
End Class
End Namespace
