' Rolls figures from CC_01 up into the working table CC_01W for one DIV value. It reads every row
' where the two tables share a key and CC_01.区分 is 1 to 4. For each row it adds the CC_01 figures
' to running totals, then writes those totals back to the matching CC_01W row. TAN前_調 is called
' once, with the first row's key, before any totals are written. The reader is the only state held
' across the loop. The accumulators only grow and are never reset, so each UPDATE carries the sum
' of every row read so far.
Imports System.Data.Odbc
Imports C1.C1Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.SqlClient
Imports C1.C1Zip
Imports System.Web

Namespace KLTAN13
Partial Public Class ClsKousing


    ' 年集計(事業所内訳)
    Public Function C_01集2(ByVal gdiv As Integer) As Boolean
        ' Running totals, one for each CC_01 figure column that is rolled up. Column CC_0n0 in
        ' each group of ten and CC_100 have no total. VB starts each Decimal at 0, so the first +=
        ' or Round on the first row gives that row's own value. The totals live for the whole
        ' reader loop and are never reset between keys.
        Dim CC_011 As Decimal
        Dim CC_012 As Decimal
        Dim CC_013 As Decimal
        Dim CC_014 As Decimal
        Dim CC_015 As Decimal
        Dim CC_016 As Decimal
        Dim CC_017 As Decimal
        Dim CC_018 As Decimal
        Dim CC_019 As Decimal
        Dim CC_021 As Decimal
        Dim CC_022 As Decimal
        Dim CC_023 As Decimal
        Dim CC_024 As Decimal
        Dim CC_025 As Decimal
        Dim CC_026 As Decimal
        Dim CC_027 As Decimal
        Dim CC_028 As Decimal
        Dim CC_029 As Decimal
        Dim CC_031 As Decimal
        Dim CC_032 As Decimal
        Dim CC_033 As Decimal
        Dim CC_034 As Decimal
        Dim CC_035 As Decimal
        Dim CC_036 As Decimal
        Dim CC_037 As Decimal
        Dim CC_038 As Decimal
        Dim CC_039 As Decimal
        Dim CC_041 As Decimal
        Dim CC_042 As Decimal
        Dim CC_043 As Decimal
        Dim CC_044 As Decimal
        Dim CC_045 As Decimal
        Dim CC_046 As Decimal
        Dim CC_047 As Decimal
        Dim CC_048 As Decimal
        Dim CC_049 As Decimal
        Dim CC_051 As Decimal
        Dim CC_052 As Decimal
        Dim CC_053 As Decimal
        Dim CC_054 As Decimal
        Dim CC_055 As Decimal
        Dim CC_056 As Decimal
        Dim CC_057 As Decimal
        Dim CC_058 As Decimal
        Dim CC_059 As Decimal
        Dim CC_061 As Decimal
        Dim CC_062 As Decimal
        Dim CC_063 As Decimal
        Dim CC_064 As Decimal
        Dim CC_065 As Decimal
        Dim CC_066 As Decimal
        Dim CC_067 As Decimal
        Dim CC_068 As Decimal
        Dim CC_069 As Decimal
        Dim CC_071 As Decimal
        Dim CC_072 As Decimal
        Dim CC_073 As Decimal
        Dim CC_074 As Decimal
        Dim CC_075 As Decimal
        Dim CC_076 As Decimal
        Dim CC_077 As Decimal
        Dim CC_078 As Decimal
        Dim CC_079 As Decimal
        Dim CC_081 As Decimal
        Dim CC_082 As Decimal
        Dim CC_083 As Decimal
        Dim CC_084 As Decimal
        Dim CC_085 As Decimal
        Dim CC_086 As Decimal
        Dim CC_087 As Decimal
        Dim CC_088 As Decimal
        Dim CC_089 As Decimal
        Dim CC_091 As Decimal
        Dim CC_092 As Decimal
        Dim CC_093 As Decimal
        Dim CC_094 As Decimal
        Dim CC_095 As Decimal
        Dim CC_096 As Decimal
        Dim CC_097 As Decimal
        Dim CC_098 As Decimal
        Dim CC_099 As Decimal
        Dim CC_101 As Decimal
        Dim CC_102 As Decimal
        Dim CC_103 As Decimal
        Dim CC_104 As Decimal
        Dim CC_105 As Decimal
        Dim CC_106 As Decimal
        Dim CC_107 As Decimal
        Dim CC_108 As Decimal
        Dim CC_109 As Decimal

        ' Forward-only reader over the joined rows. It is declared outside the Try so that the
        ' Finally block can dispose it whether the query, the loop or an UPDATE fails.
        Dim W As Odbc.OdbcDataReader = Nothing
        ' Stays False unless the whole loop finishes. The Catch block rethrows, so the method
        ' either returns True or raises an exception.
        Dim rtn As Boolean = False
        Dim sql As String
        Dim Wsql As String
        ' The SELECT aliases every column with a tb1_ or tb2_ prefix. The loop then reads values
        ' by these aliases, because both tables have the same column names.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb2.PKSEQ as tb2_PKSEQ"
        sql += ",tb1.CC_011 as tb1_CC_011"
        sql += ",tb1.CC_012 as tb1_CC_012"
        sql += ",tb1.CC_013 as tb1_CC_013"
        sql += ",tb1.CC_014 as tb1_CC_014"
        sql += ",tb1.CC_015 as tb1_CC_015"
        sql += ",tb1.CC_016 as tb1_CC_016"
        sql += ",tb1.CC_017 as tb1_CC_017"
        sql += ",tb1.CC_018 as tb1_CC_018"
        sql += ",tb1.CC_019 as tb1_CC_019"
        sql += ",tb1.CC_020 as tb1_CC_020"
        sql += ",tb1.CC_021 as tb1_CC_021"
        sql += ",tb1.CC_022 as tb1_CC_022"
        sql += ",tb1.CC_023 as tb1_CC_023"
        sql += ",tb1.CC_024 as tb1_CC_024"
        sql += ",tb1.CC_025 as tb1_CC_025"
        sql += ",tb1.CC_026 as tb1_CC_026"
        sql += ",tb1.CC_027 as tb1_CC_027"
        sql += ",tb1.CC_028 as tb1_CC_028"
        sql += ",tb1.CC_029 as tb1_CC_029"
        sql += ",tb1.CC_030 as tb1_CC_030"
        sql += ",tb1.CC_031 as tb1_CC_031"
        sql += ",tb1.CC_032 as tb1_CC_032"
        sql += ",tb1.CC_033 as tb1_CC_033"
        sql += ",tb1.CC_034 as tb1_CC_034"
        sql += ",tb1.CC_035 as tb1_CC_035"
        sql += ",tb1.CC_036 as tb1_CC_036"
        sql += ",tb1.CC_037 as tb1_CC_037"
        sql += ",tb1.CC_038 as tb1_CC_038"
        sql += ",tb1.CC_039 as tb1_CC_039"
        sql += ",tb1.CC_040 as tb1_CC_040"
        sql += ",tb1.CC_041 as tb1_CC_041"
        sql += ",tb1.CC_042 as tb1_CC_042"
        sql += ",tb1.CC_043 as tb1_CC_043"
        sql += ",tb1.CC_044 as tb1_CC_044"
        sql += ",tb1.CC_045 as tb1_CC_045"
        sql += ",tb1.CC_046 as tb1_CC_046"
        sql += ",tb1.CC_047 as tb1_CC_047"
        sql += ",tb1.CC_048 as tb1_CC_048"
        sql += ",tb1.CC_049 as tb1_CC_049"
        sql += ",tb1.CC_050 as tb1_CC_050"
        sql += ",tb1.CC_051 as tb1_CC_051"
        sql += ",tb1.CC_052 as tb1_CC_052"
        sql += ",tb1.CC_053 as tb1_CC_053"
        sql += ",tb1.CC_054 as tb1_CC_054"
        sql += ",tb1.CC_055 as tb1_CC_055"
        sql += ",tb1.CC_056 as tb1_CC_056"
        sql += ",tb1.CC_057 as tb1_CC_057"
        sql += ",tb1.CC_058 as tb1_CC_058"
        sql += ",tb1.CC_059 as tb1_CC_059"
        sql += ",tb1.CC_060 as tb1_CC_060"
        sql += ",tb1.CC_061 as tb1_CC_061"
        sql += ",tb1.CC_062 as tb1_CC_062"
        sql += ",tb1.CC_063 as tb1_CC_063"
        sql += ",tb1.CC_064 as tb1_CC_064"
        sql += ",tb1.CC_065 as tb1_CC_065"
        sql += ",tb1.CC_066 as tb1_CC_066"
        sql += ",tb1.CC_067 as tb1_CC_067"
        sql += ",tb1.CC_068 as tb1_CC_068"
        sql += ",tb1.CC_069 as tb1_CC_069"
        sql += ",tb1.CC_070 as tb1_CC_070"
        sql += ",tb1.CC_071 as tb1_CC_071"
        sql += ",tb1.CC_072 as tb1_CC_072"
        sql += ",tb1.CC_073 as tb1_CC_073"
        sql += ",tb1.CC_074 as tb1_CC_074"
        sql += ",tb1.CC_075 as tb1_CC_075"
        sql += ",tb1.CC_076 as tb1_CC_076"
        sql += ",tb1.CC_077 as tb1_CC_077"
        sql += ",tb1.CC_078 as tb1_CC_078"
        sql += ",tb1.CC_079 as tb1_CC_079"
        sql += ",tb1.CC_080 as tb1_CC_080"
        sql += ",tb1.CC_081 as tb1_CC_081"
        sql += ",tb1.CC_082 as tb1_CC_082"
        sql += ",tb1.CC_083 as tb1_CC_083"
        sql += ",tb1.CC_084 as tb1_CC_084"
        sql += ",tb1.CC_085 as tb1_CC_085"
        sql += ",tb1.CC_086 as tb1_CC_086"
        sql += ",tb1.CC_087 as tb1_CC_087"
        sql += ",tb1.CC_088 as tb1_CC_088"
        sql += ",tb1.CC_089 as tb1_CC_089"
        sql += ",tb1.CC_090 as tb1_CC_090"
        sql += ",tb1.CC_091 as tb1_CC_091"
        sql += ",tb1.CC_092 as tb1_CC_092"
        sql += ",tb1.CC_093 as tb1_CC_093"
        sql += ",tb1.CC_094 as tb1_CC_094"
        sql += ",tb1.CC_095 as tb1_CC_095"
        sql += ",tb1.CC_096 as tb1_CC_096"
        sql += ",tb1.CC_097 as tb1_CC_097"
        sql += ",tb1.CC_098 as tb1_CC_098"
        sql += ",tb1.CC_099 as tb1_CC_099"
        sql += ",tb1.CC_101 as tb1_CC_101"
        sql += ",tb1.CC_102 as tb1_CC_102"
        sql += ",tb1.CC_103 as tb1_CC_103"
        sql += ",tb1.CC_104 as tb1_CC_104"
        sql += ",tb1.CC_105 as tb1_CC_105"
        sql += ",tb1.CC_106 as tb1_CC_106"
        sql += ",tb1.CC_107 as tb1_CC_107"
        sql += ",tb1.CC_108 as tb1_CC_108"
        sql += ",tb1.CC_109 as tb1_CC_109"
        ' The CC_01 side lists only the columns that have an accumulator: 011–019, 021–029, …
        ' 101–109. No column ending in 0 is read from tb2.
        sql += ",tb2.CC_011 as tb2_CC_011"
        sql += ",tb2.CC_012 as tb2_CC_012"
        sql += ",tb2.CC_013 as tb2_CC_013"
        sql += ",tb2.CC_014 as tb2_CC_014"
        sql += ",tb2.CC_015 as tb2_CC_015"
        sql += ",tb2.CC_016 as tb2_CC_016"
        sql += ",tb2.CC_017 as tb2_CC_017"
        sql += ",tb2.CC_018 as tb2_CC_018"
        sql += ",tb2.CC_019 as tb2_CC_019"
        sql += ",tb2.CC_021 as tb2_CC_021"
        sql += ",tb2.CC_022 as tb2_CC_022"
        sql += ",tb2.CC_023 as tb2_CC_023"
        sql += ",tb2.CC_024 as tb2_CC_024"
        sql += ",tb2.CC_025 as tb2_CC_025"
        sql += ",tb2.CC_026 as tb2_CC_026"
        sql += ",tb2.CC_027 as tb2_CC_027"
        sql += ",tb2.CC_028 as tb2_CC_028"
        sql += ",tb2.CC_029 as tb2_CC_029"
        sql += ",tb2.CC_031 as tb2_CC_031"
        sql += ",tb2.CC_032 as tb2_CC_032"
        sql += ",tb2.CC_033 as tb2_CC_033"
        sql += ",tb2.CC_034 as tb2_CC_034"
        sql += ",tb2.CC_035 as tb2_CC_035"
        sql += ",tb2.CC_036 as tb2_CC_036"
        sql += ",tb2.CC_037 as tb2_CC_037"
        sql += ",tb2.CC_038 as tb2_CC_038"
        sql += ",tb2.CC_039 as tb2_CC_039"
        sql += ",tb2.CC_041 as tb2_CC_041"
        sql += ",tb2.CC_042 as tb2_CC_042"
        sql += ",tb2.CC_043 as tb2_CC_043"
        sql += ",tb2.CC_044 as tb2_CC_044"
        sql += ",tb2.CC_045 as tb2_CC_045"
        sql += ",tb2.CC_046 as tb2_CC_046"
        sql += ",tb2.CC_047 as tb2_CC_047"
        sql += ",tb2.CC_048 as tb2_CC_048"
        sql += ",tb2.CC_049 as tb2_CC_049"
        sql += ",tb2.CC_051 as tb2_CC_051"
        sql += ",tb2.CC_052 as tb2_CC_052"
        sql += ",tb2.CC_053 as tb2_CC_053"
        sql += ",tb2.CC_054 as tb2_CC_054"
        sql += ",tb2.CC_055 as tb2_CC_055"
        sql += ",tb2.CC_056 as tb2_CC_056"
        sql += ",tb2.CC_057 as tb2_CC_057"
        sql += ",tb2.CC_058 as tb2_CC_058"
        sql += ",tb2.CC_059 as tb2_CC_059"
        sql += ",tb2.CC_061 as tb2_CC_061"
        sql += ",tb2.CC_062 as tb2_CC_062"
        sql += ",tb2.CC_063 as tb2_CC_063"
        sql += ",tb2.CC_064 as tb2_CC_064"
        sql += ",tb2.CC_065 as tb2_CC_065"
        sql += ",tb2.CC_066 as tb2_CC_066"
        sql += ",tb2.CC_067 as tb2_CC_067"
        sql += ",tb2.CC_068 as tb2_CC_068"
        sql += ",tb2.CC_069 as tb2_CC_069"
        sql += ",tb2.CC_071 as tb2_CC_071"
        sql += ",tb2.CC_072 as tb2_CC_072"
        sql += ",tb2.CC_073 as tb2_CC_073"
        sql += ",tb2.CC_074 as tb2_CC_074"
        sql += ",tb2.CC_075 as tb2_CC_075"
        sql += ",tb2.CC_076 as tb2_CC_076"
        sql += ",tb2.CC_077 as tb2_CC_077"
        sql += ",tb2.CC_078 as tb2_CC_078"
        sql += ",tb2.CC_079 as tb2_CC_079"
        sql += ",tb2.CC_081 as tb2_CC_081"
        sql += ",tb2.CC_082 as tb2_CC_082"
        sql += ",tb2.CC_083 as tb2_CC_083"
        sql += ",tb2.CC_084 as tb2_CC_084"
        sql += ",tb2.CC_085 as tb2_CC_085"
        sql += ",tb2.CC_086 as tb2_CC_086"
        sql += ",tb2.CC_087 as tb2_CC_087"
        sql += ",tb2.CC_088 as tb2_CC_088"
        sql += ",tb2.CC_089 as tb2_CC_089"
        sql += ",tb2.CC_091 as tb2_CC_091"
        sql += ",tb2.CC_092 as tb2_CC_092"
        sql += ",tb2.CC_093 as tb2_CC_093"
        sql += ",tb2.CC_094 as tb2_CC_094"
        sql += ",tb2.CC_095 as tb2_CC_095"
        sql += ",tb2.CC_096 as tb2_CC_096"
        sql += ",tb2.CC_097 as tb2_CC_097"
        sql += ",tb2.CC_098 as tb2_CC_098"
        sql += ",tb2.CC_099 as tb2_CC_099"
        sql += ",tb2.CC_101 as tb2_CC_101"
        sql += ",tb2.CC_102 as tb2_CC_102"
        sql += ",tb2.CC_103 as tb2_CC_103"
        sql += ",tb2.CC_104 as tb2_CC_104"
        sql += ",tb2.CC_105 as tb2_CC_105"
        sql += ",tb2.CC_106 as tb2_CC_106"
        sql += ",tb2.CC_107 as tb2_CC_107"
        sql += ",tb2.CC_108 as tb2_CC_108"
        sql += ",tb2.CC_109 as tb2_CC_109"
        sql += " from CC_01W as tb1"
        ' The inner join matches on all five key columns: NENDO, TUKI, TCD, HCD and DIV. A CC_01W
        ' row with no CC_01 row on the same key gets no updated totals here, and neither does a
        ' CC_01 row with no CC_01W row.
        sql += " inner join CC_01 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.DIV =  tb2.DIV"

        ' Only 区分 values 1, 2, 3 and 4 take part. gdiv is an Integer, so it is concatenated
        ' directly as a number. The join makes tb1.DIV equal tb2.DIV, so every row returned has
        ' DIV = gdiv. The query has no ORDER BY, so rows arrive in whatever order the database
        ' returns them. That order decides which row is first and what total each row receives.
        sql += " where (tb2.区分 = 1 or tb2.区分 = 2 or tb2.区分 = 3 or tb2.区分 = 4) and tb2.DIV = " & gdiv

        Try
            ' db.ExecuteSql2 returns an open reader. Each row's UPDATE is sent through
            ' db.ExecuteSql while this reader is still being read.
            W = db.ExecuteSql2(sql)
            ' With an empty result, nothing runs: no TAN前_調, no UPDATE. rtn still becomes True
            ' below.
            If W.HasRows Then
                ' Makes the TAN前_調 call run exactly once per call of this method, on the first row
                ' read.
                Dim first As Boolean = True
                Do While W.Read
                    If first Then
                        ' This runs before the first row's figures are added or written. It
                        ' receives the first row's NENDO, TUKI, TCD and HCD, with gdiv in place of
                        ' tb1_DIV; the join and the filter make these two equal. The remaining
                        ' arguments are fixed values. Later rows with other keys do not trigger it
                        ' again.
                        TAN前_調("CC_01", W.Item("tb1_NENDO"), W.Item("tb1_TUKI"), W.Item("tb1_TCD"), W.Item("tb1_HCD"), gdiv, 0, 0, 1, 887)
                        first = False
                    End If
                    ' The first two columns of each group of ten are added as they are. W.Item
                    ' returns Object, so the addition relies on late-bound conversion to Decimal.
                    CC_011 += W.Item("tb2_CC_011")
                    CC_012 += W.Item("tb2_CC_012")
                    ' The other seven columns of each group pass the running sum through
                    ' cm.Round(…, 0, 1) after every addition. The rounding therefore applies to
                    ' each partial sum, not once to the final total. A change here changes every
                    ' value written after this row, not only this row's value.
                    CC_013 = cm.Round(CC_013 + W.Item("tb2_CC_013"), 0, 1)
                    CC_014 = cm.Round(CC_014 + W.Item("tb2_CC_014"), 0, 1)
                    CC_015 = cm.Round(CC_015 + W.Item("tb2_CC_015"), 0, 1)
                    CC_016 = cm.Round(CC_016 + W.Item("tb2_CC_016"), 0, 1)
                    CC_017 = cm.Round(CC_017 + W.Item("tb2_CC_017"), 0, 1)
                    CC_018 = cm.Round(CC_018 + W.Item("tb2_CC_018"), 0, 1)
                    CC_019 = cm.Round(CC_019 + W.Item("tb2_CC_019"), 0, 1)

                    ' This block repeats the same pattern as the 01x group for columns 021–029:
                    ' 021 and 022 are summed plainly, and 023–029 are rounded on each step.
                    CC_021 += W.Item("tb2_CC_021")
                    CC_022 += W.Item("tb2_CC_022")
                    CC_023 = cm.Round(CC_023 + W.Item("tb2_CC_023"), 0, 1)
                    CC_024 = cm.Round(CC_024 + W.Item("tb2_CC_024"), 0, 1)
                    CC_025 = cm.Round(CC_025 + W.Item("tb2_CC_025"), 0, 1)
                    CC_026 = cm.Round(CC_026 + W.Item("tb2_CC_026"), 0, 1)
                    CC_027 = cm.Round(CC_027 + W.Item("tb2_CC_027"), 0, 1)
                    CC_028 = cm.Round(CC_028 + W.Item("tb2_CC_028"), 0, 1)
                    CC_029 = cm.Round(CC_029 + W.Item("tb2_CC_029"), 0, 1)

                    ' Columns 031–039 follow the same rule: two plain sums, then seven rounded
                    ' running sums.
                    CC_031 += W.Item("tb2_CC_031")
                    CC_032 += W.Item("tb2_CC_032")
                    CC_033 = cm.Round(CC_033 + W.Item("tb2_CC_033"), 0, 1)
                    CC_034 = cm.Round(CC_034 + W.Item("tb2_CC_034"), 0, 1)
                    CC_035 = cm.Round(CC_035 + W.Item("tb2_CC_035"), 0, 1)
                    CC_036 = cm.Round(CC_036 + W.Item("tb2_CC_036"), 0, 1)
                    CC_037 = cm.Round(CC_037 + W.Item("tb2_CC_037"), 0, 1)
                    CC_038 = cm.Round(CC_038 + W.Item("tb2_CC_038"), 0, 1)
                    CC_039 = cm.Round(CC_039 + W.Item("tb2_CC_039"), 0, 1)

                    ' Columns 041–049 use the same split between plain sums and rounded sums.
                    CC_041 += W.Item("tb2_CC_041")
                    CC_042 += W.Item("tb2_CC_042")
                    CC_043 = cm.Round(CC_043 + W.Item("tb2_CC_043"), 0, 1)
                    CC_044 = cm.Round(CC_044 + W.Item("tb2_CC_044"), 0, 1)
                    CC_045 = cm.Round(CC_045 + W.Item("tb2_CC_045"), 0, 1)
                    CC_046 = cm.Round(CC_046 + W.Item("tb2_CC_046"), 0, 1)
                    CC_047 = cm.Round(CC_047 + W.Item("tb2_CC_047"), 0, 1)
                    CC_048 = cm.Round(CC_048 + W.Item("tb2_CC_048"), 0, 1)
                    CC_049 = cm.Round(CC_049 + W.Item("tb2_CC_049"), 0, 1)

                    ' Columns 051–059 use the same split between plain sums and rounded sums.
                    CC_051 += W.Item("tb2_CC_051")
                    CC_052 += W.Item("tb2_CC_052")
                    CC_053 = cm.Round(CC_053 + W.Item("tb2_CC_053"), 0, 1)
                    CC_054 = cm.Round(CC_054 + W.Item("tb2_CC_054"), 0, 1)
                    CC_055 = cm.Round(CC_055 + W.Item("tb2_CC_055"), 0, 1)
                    CC_056 = cm.Round(CC_056 + W.Item("tb2_CC_056"), 0, 1)
                    CC_057 = cm.Round(CC_057 + W.Item("tb2_CC_057"), 0, 1)
                    CC_058 = cm.Round(CC_058 + W.Item("tb2_CC_058"), 0, 1)
                    CC_059 = cm.Round(CC_059 + W.Item("tb2_CC_059"), 0, 1)

                    ' Columns 061–069 use the same split between plain sums and rounded sums.
                    CC_061 += W.Item("tb2_CC_061")
                    CC_062 += W.Item("tb2_CC_062")
                    CC_063 = cm.Round(CC_063 + W.Item("tb2_CC_063"), 0, 1)
                    CC_064 = cm.Round(CC_064 + W.Item("tb2_CC_064"), 0, 1)
                    CC_065 = cm.Round(CC_065 + W.Item("tb2_CC_065"), 0, 1)
                    CC_066 = cm.Round(CC_066 + W.Item("tb2_CC_066"), 0, 1)
                    CC_067 = cm.Round(CC_067 + W.Item("tb2_CC_067"), 0, 1)
                    CC_068 = cm.Round(CC_068 + W.Item("tb2_CC_068"), 0, 1)
                    CC_069 = cm.Round(CC_069 + W.Item("tb2_CC_069"), 0, 1)

                    ' Columns 071–079 use the same split between plain sums and rounded sums.
                    CC_071 += W.Item("tb2_CC_071")
                    CC_072 += W.Item("tb2_CC_072")
                    CC_073 = cm.Round(CC_073 + W.Item("tb2_CC_073"), 0, 1)
                    CC_074 = cm.Round(CC_074 + W.Item("tb2_CC_074"), 0, 1)
                    CC_075 = cm.Round(CC_075 + W.Item("tb2_CC_075"), 0, 1)
                    CC_076 = cm.Round(CC_076 + W.Item("tb2_CC_076"), 0, 1)
                    CC_077 = cm.Round(CC_077 + W.Item("tb2_CC_077"), 0, 1)
                    CC_078 = cm.Round(CC_078 + W.Item("tb2_CC_078"), 0, 1)
                    CC_079 = cm.Round(CC_079 + W.Item("tb2_CC_079"), 0, 1)

                    ' Columns 081–089 use the same split between plain sums and rounded sums.
                    CC_081 += W.Item("tb2_CC_081")
                    CC_082 += W.Item("tb2_CC_082")
                    CC_083 = cm.Round(CC_083 + W.Item("tb2_CC_083"), 0, 1)
                    CC_084 = cm.Round(CC_084 + W.Item("tb2_CC_084"), 0, 1)
                    CC_085 = cm.Round(CC_085 + W.Item("tb2_CC_085"), 0, 1)
                    CC_086 = cm.Round(CC_086 + W.Item("tb2_CC_086"), 0, 1)
                    CC_087 = cm.Round(CC_087 + W.Item("tb2_CC_087"), 0, 1)
                    CC_088 = cm.Round(CC_088 + W.Item("tb2_CC_088"), 0, 1)
                    CC_089 = cm.Round(CC_089 + W.Item("tb2_CC_089"), 0, 1)

                    ' Columns 091–099 use the same split between plain sums and rounded sums.
                    CC_091 += W.Item("tb2_CC_091")
                    CC_092 += W.Item("tb2_CC_092")
                    CC_093 = cm.Round(CC_093 + W.Item("tb2_CC_093"), 0, 1)
                    CC_094 = cm.Round(CC_094 + W.Item("tb2_CC_094"), 0, 1)
                    CC_095 = cm.Round(CC_095 + W.Item("tb2_CC_095"), 0, 1)
                    CC_096 = cm.Round(CC_096 + W.Item("tb2_CC_096"), 0, 1)
                    CC_097 = cm.Round(CC_097 + W.Item("tb2_CC_097"), 0, 1)
                    CC_098 = cm.Round(CC_098 + W.Item("tb2_CC_098"), 0, 1)
                    CC_099 = cm.Round(CC_099 + W.Item("tb2_CC_099"), 0, 1)

                    ' The last group skips from 099 to 101, with no CC_100. It otherwise follows
                    ' the same split: 101 and 102 are plain sums, and 103–109 are rounded.
                    CC_101 += W.Item("tb2_CC_101")
                    CC_102 += W.Item("tb2_CC_102")
                    CC_103 = cm.Round(CC_103 + W.Item("tb2_CC_103"), 0, 1)
                    CC_104 = cm.Round(CC_104 + W.Item("tb2_CC_104"), 0, 1)
                    CC_105 = cm.Round(CC_105 + W.Item("tb2_CC_105"), 0, 1)
                    CC_106 = cm.Round(CC_106 + W.Item("tb2_CC_106"), 0, 1)
                    CC_107 = cm.Round(CC_107 + W.Item("tb2_CC_107"), 0, 1)
                    CC_108 = cm.Round(CC_108 + W.Item("tb2_CC_108"), 0, 1)
                    CC_109 = cm.Round(CC_109 + W.Item("tb2_CC_109"), 0, 1)


                    ' A new UPDATE is built for every row read, not once per key. It carries the
                    ' totals as they stand after this row's figures were added.
                    Wsql = "UPDATE CC_01W SET "
                    ' The values are cumulative across rows. For example, if the first row has
                    ' CC_011 = 5 and the second has CC_011 = 3, the first CC_01W row is set to 5
                    ' and the second to 8. This holds even when the two rows have different keys.
                    Wsql &= " CC_011 =  " & CC_011
                    Wsql &= ",CC_012 =  " & CC_012
                    Wsql &= ",CC_013 =  " & CC_013
                    Wsql &= ",CC_014 =  " & CC_014
                    Wsql &= ",CC_015 =  " & CC_015
                    Wsql &= ",CC_016 =  " & CC_016
                    Wsql &= ",CC_017 =  " & CC_017
                    Wsql &= ",CC_018 =  " & CC_018
                    Wsql &= ",CC_019 =  " & CC_019
                    Wsql &= ",CC_020 =  ''"
                    Wsql &= ",CC_021 =  " & CC_021
                    Wsql &= ",CC_022 =  " & CC_022
                    Wsql &= ",CC_023 =  " & CC_023
                    Wsql &= ",CC_024 =  " & CC_024
                    Wsql &= ",CC_025 =  " & CC_025
                    Wsql &= ",CC_026 =  " & CC_026
                    Wsql &= ",CC_027 =  " & CC_027
                    Wsql &= ",CC_028 =  " & CC_028
                    Wsql &= ",CC_029 =  " & CC_029
                    Wsql &= ",CC_030 =  ''"
                    Wsql &= ",CC_031 =  " & CC_031
                    Wsql &= ",CC_032 =  " & CC_032
                    Wsql &= ",CC_033 =  " & CC_033
                    Wsql &= ",CC_034 =  " & CC_034
                    Wsql &= ",CC_035 =  " & CC_035
                    Wsql &= ",CC_036 =  " & CC_036
                    Wsql &= ",CC_037 =  " & CC_037
                    Wsql &= ",CC_038 =  " & CC_038
                    Wsql &= ",CC_039 =  " & CC_039
                    Wsql &= ",CC_040 =  ''"
                    Wsql &= ",CC_041 =  " & CC_041
                    Wsql &= ",CC_042 =  " & CC_042
                    Wsql &= ",CC_043 =  " & CC_043
                    Wsql &= ",CC_044 =  " & CC_044
                    Wsql &= ",CC_045 =  " & CC_045
                    Wsql &= ",CC_046 =  " & CC_046
                    Wsql &= ",CC_047 =  " & CC_047
                    Wsql &= ",CC_048 =  " & CC_048
                    Wsql &= ",CC_049 =  " & CC_049
                    Wsql &= ",CC_050 =  ''"
                    Wsql &= ",CC_051 =  " & CC_051
                    Wsql &= ",CC_052 =  " & CC_052
                    Wsql &= ",CC_053 =  " & CC_053
                    Wsql &= ",CC_054 =  " & CC_054
                    Wsql &= ",CC_055 =  " & CC_055
                    Wsql &= ",CC_056 =  " & CC_056
                    Wsql &= ",CC_057 =  " & CC_057
                    Wsql &= ",CC_058 =  " & CC_058
                    Wsql &= ",CC_059 =  " & CC_059
                    Wsql &= ",CC_060 =  ''"
                    Wsql &= ",CC_061 =  " & CC_061
                    Wsql &= ",CC_062 =  " & CC_062
                    Wsql &= ",CC_063 =  " & CC_063
                    Wsql &= ",CC_064 =  " & CC_064
                    Wsql &= ",CC_065 =  " & CC_065
                    Wsql &= ",CC_066 =  " & CC_066
                    Wsql &= ",CC_067 =  " & CC_067
                    Wsql &= ",CC_068 =  " & CC_068
                    Wsql &= ",CC_069 =  " & CC_069
                    Wsql &= ",CC_070 =  ''"
                    Wsql &= ",CC_071 =  " & CC_071
                    Wsql &= ",CC_072 =  " & CC_072
                    Wsql &= ",CC_073 =  " & CC_073
                    Wsql &= ",CC_074 =  " & CC_074
                    Wsql &= ",CC_075 =  " & CC_075
                    Wsql &= ",CC_076 =  " & CC_076
                    Wsql &= ",CC_077 =  " & CC_077
                    Wsql &= ",CC_078 =  " & CC_078
                    Wsql &= ",CC_079 =  " & CC_079
                    Wsql &= ",CC_080 =  ''"
                    Wsql &= ",CC_081 =  " & CC_081
                    Wsql &= ",CC_082 =  " & CC_082
                    Wsql &= ",CC_083 =  " & CC_083
                    Wsql &= ",CC_084 =  " & CC_084
                    Wsql &= ",CC_085 =  " & CC_085
                    Wsql &= ",CC_086 =  " & CC_086
                    Wsql &= ",CC_087 =  " & CC_087
                    Wsql &= ",CC_088 =  " & CC_088
                    Wsql &= ",CC_089 =  " & CC_089
                    Wsql &= ",CC_090 =  ''"
                    Wsql &= ",CC_091 =  " & CC_091
                    Wsql &= ",CC_092 =  " & CC_092
                    Wsql &= ",CC_093 =  " & CC_093
                    Wsql &= ",CC_094 =  " & CC_094
                    Wsql &= ",CC_095 =  " & CC_095
                    Wsql &= ",CC_096 =  " & CC_096
                    Wsql &= ",CC_097 =  " & CC_097
                    Wsql &= ",CC_098 =  " & CC_098
                    Wsql &= ",CC_099 =  " & CC_099
                    ' After CC_099 the SET list goes straight to CC_101. CC_100 is neither
                    ' selected nor set, so its existing value in CC_01W is left as it was.
                    Wsql &= ",CC_101 =  " & CC_101
                    Wsql &= ",CC_102 =  " & CC_102
                    Wsql &= ",CC_103 =  " & CC_103
                    Wsql &= ",CC_104 =  " & CC_104
                    Wsql &= ",CC_105 =  " & CC_105
                    Wsql &= ",CC_106 =  " & CC_106
                    Wsql &= ",CC_107 =  " & CC_107
                    Wsql &= ",CC_108 =  " & CC_108
                    Wsql &= ",CC_109 =  " & CC_109
                    ' The target row is the current reader row's own key from CC_01W. NENDO and
                    ' TUKI are quoted as text. TCD, HCD and DIV are concatenated unquoted as
                    ' numbers, so their stored values must produce valid numeric literals.
                    Wsql += " where NENDO = '" & W.Item("tb1_NENDO") & _
                             "' and TUKI = '" & W.Item("tb1_TUKI") & _
                             "' and TCD = " & W.Item("tb1_TCD") & _
                             " and HCD = " & W.Item("tb1_HCD") & _
                             " And DIV = " & W.Item("tb1_DIV")
                    ' The write happens inside the loop. If a later row fails, the rows already
                    ' updated stay changed unless db applies its own transaction. The Catch block
                    ' does not roll them back.
                    db.ExecuteSql(Wsql)
                Loop
            End If
            ' Reached only when the query and every UPDATE succeeded, or when there were no rows
            ' at all.
            rtn = True
        Catch ex As Exception
            ' Any failure is rethrown with the method name added to the front of the message. The
            ' original exception is kept as the inner exception, so callers see an exception
            ' rather than a False result.
            Throw New Exception("C_01集2 " & ex.Message, ex)
        Finally
            ' The Finally block closes the reader on both success and failure. The null check
            ' covers the case where ExecuteSql2 threw before W was assigned.
            If W IsNot Nothing Then
                W.Dispose()
            End If
        End Try
        ' Only a True value can reach this Return, because every error path leaves by the rethrow
        ' above.
        Return rtn
    End Function

End Class
End Namespace
