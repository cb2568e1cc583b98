' Cross-checks 区分=0 rows of table 別表V for one TUKI, TCD and HCD against related rows of the same
' table, and writes one result record per row into the ERRCHK array. 別VCHK51 builds a single
' SELECT that joins each base row to its 区分=4 and 区分=5 rows and to the row one NENDO later, and
' adds correlated sums over 区分 4 and 5. It then reads each row, turns NULL aggregates into zeros,
' derives two period flags from NENDO and TUKI, and fills ERRCHK with a check code, a left value,
' an expected value and a ○/× mark for each check. OUTCNT must already hold the last used record
' index, because each row increments it before writing. Option Strict Off lets the reader's Object
' values be added, compared and converted through late binding.
Option Strict Off


Imports KLTAN13.KlCS
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Returns False if anything throws before the end of the Try block, and True after every
    ''' matching row has been appended to ERRCHK; with no matching rows nothing is appended and the
    ''' result is still True. gﾈﾝｹﾞﾂ is matched against TUKI as a quoted literal, while
    ''' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ are matched against TCD and HCD as bare integers.
    ''' </summary>
    Function 別VCHK51(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        '------------------------------------------------------------------------------
        ' '54.08.31 ADD
        '------------------------------------------------------------------------------

        Dim myReader As OdbcDataReader = Nothing
        ' The whole query is assembled as one string by repeated concatenation; the order of the
        ' appended pieces is the order of the SQL clauses, so new select items must go before the
        ' FROM piece.
        Dim mySqlString As String = ""

        ' Each result row corresponds to one tb1 row; the other aliases only add columns to it,
        ' either from LEFT JOINs or from scalar subqueries that return one value per tb1 row.
        mySqlString = "SELECT "
        ' The four key columns NENDO, TUKI, TCD and HCD identify a group of 別表V rows; every join
        ' and subquery below repeats this key, and only the 区分 value differs between the rows
        ' being compared.
        mySqlString = mySqlString & " tb1.NENDO   As tb1_NENDO"          'n①  '事業年度
        mySqlString = mySqlString & ", tb1.TUKI   As tb1_TUKI"           'n②  '提出月
        mySqlString = mySqlString & ", tb1.TCD    As tb1_TCD"            'n③  '都道府県番号
        mySqlString = mySqlString & ", tb1.HCD    As tb1_HCD"            'n④  '保険者番号
        ' These tb1 columns feed the sum checks, in which one column must equal the total of the
        ' three that follow it, for example V_3 against V_4 + V_5 + V_6.
        mySqlString = mySqlString & ", tb1.V_3    As tb1_V_3"            'n㉜  'V_3
        mySqlString = mySqlString & ", tb1.V_4    As tb1_V_4"            'n㉝  'V_4
        mySqlString = mySqlString & ", tb1.V_5    As tb1_V_5"            'n㉞  'V_5
        mySqlString = mySqlString & ", tb1.V_6    As tb1_V_6"            'n㉟  'V_6
        mySqlString = mySqlString & ", tb1.V_14   As tb1_V_14"           'n㊱  'V_14
        mySqlString = mySqlString & ", tb1.V_15   As tb1_V_15"           'n㊲  'V_15
        mySqlString = mySqlString & ", tb1.V_16   As tb1_V_16"           'n㊳  'V_16
        mySqlString = mySqlString & ", tb1.V_17   As tb1_V_17"           'n㊴  'V_17
        mySqlString = mySqlString & ", tb1.V_25   As tb1_V_25"           'n⑤-2  'V_25
        mySqlString = mySqlString & ", tb1.V_26   As tb1_V_26"           'n⑤-3  'V_26
        mySqlString = mySqlString & ", tb1.V_27   As tb1_V_27"           'n⑤-4  'V_27
        mySqlString = mySqlString & ", tb1.V_28   As tb1_V_28"           'n⑤-5  'V_28
        mySqlString = mySqlString & ", tb1.V_36   As tb1_V_36"           'n⑥-1  'V_36
        mySqlString = mySqlString & ", tb1.V_37   As tb1_V_37"           'n⑥-2  'V_37
        mySqlString = mySqlString & ", tb1.V_38   As tb1_V_38"           'n⑥-3  'V_38
        mySqlString = mySqlString & ", tb1.V_39   As tb1_V_39"           'n⑥-4  'V_39
        mySqlString = mySqlString & ", tb1.V_47   As tb1_V_47"           'n⑦-2  'V_47
        mySqlString = mySqlString & ", tb1.V_48   As tb1_V_48"           'n⑦-3  'V_48
        mySqlString = mySqlString & ", tb1.V_49   As tb1_V_49"           'n⑦-4  'V_49
        mySqlString = mySqlString & ", tb1.V_50   As tb1_V_50"           'n⑦-5  'V_50
        mySqlString = mySqlString & ", tb1.V_301  As tb1_V_301"          'n⑦-9  'V_301
        mySqlString = mySqlString & ", tb1.V_302  As tb1_V_302"          'n⑦-10  'V_302
        mySqlString = mySqlString & ", tb1.V_303  As tb1_V_303"          'n⑦-11  'V_303
        mySqlString = mySqlString & ", tb1.V_305  As tb1_V_305"          'n⑦-13  'V_305
        mySqlString = mySqlString & ", tb1.V_58   As tb1_V_58"           'n⑧-2  'V_58
        mySqlString = mySqlString & ", tb1.V_59   As tb1_V_59"           'n⑧-3  'V_59
        mySqlString = mySqlString & ", tb1.V_60   As tb1_V_60"           'n⑧-4  'V_60
        mySqlString = mySqlString & ", tb1.V_61   As tb1_V_61"           'n⑧-5  'V_61
        mySqlString = mySqlString & ", tb1.V_69   As tb1_V_69"           'n⑨-2  'V_69
        mySqlString = mySqlString & ", tb1.V_70   As tb1_V_70"           'n⑨-3  'V_70
        mySqlString = mySqlString & ", tb1.V_71   As tb1_V_71"           'n⑨-4  'V_71
        mySqlString = mySqlString & ", tb1.V_72   As tb1_V_72"           'n⑨-5  'V_72
        mySqlString = mySqlString & ", tb1.V_91   As tb1_V_91"           'n⑫-5  'V_91
        mySqlString = mySqlString & ", tb1.V_92   As tb1_V_92"           'n⑫-8  'V_92
        mySqlString = mySqlString & ", tb1.V_93   As tb1_V_93"           'n⑫-9  'V_93
        mySqlString = mySqlString & ", tb1.V_94   As tb1_V_94"           'n⑫-10  'V_94
        mySqlString = mySqlString & ", tb1.V_52A  As tb1_V_52A"          'n53-2  'V_52A
        mySqlString = mySqlString & ", tb1.V_53A  As tb1_V_53A"          'n53-3  'V_53A
        mySqlString = mySqlString & ", tb1.V_54A  As tb1_V_54A"          'n53-4  'V_54A
        mySqlString = mySqlString & ", tb1.V_55A  As tb1_V_55A"          'n53-5  'V_55A
        mySqlString = mySqlString & ", tb1.V_57A  As tb1_V_57A"          'n⑬-7-3  'V_57A
        mySqlString = mySqlString & ", tb1.V_58A  As tb1_V_58A"          'n⑬-7-4  'V_58A
        mySqlString = mySqlString & ", tb1.V_59A  As tb1_V_59A"          'n⑬-7-5  'V_59A
        mySqlString = mySqlString & ", tb1.V_60A  As tb1_V_60A"          'n⑬-7-6  'V_60A
        ' V_111 through V_127, V_304 and V_118A are subtracted in the 70% checks; each one pairs
        ' with the total column it is listed next to in the trailing comment.
        mySqlString = mySqlString & ", tb1.V_111  As tb1_V_111"          'n㉝-㉜  'V_111
        mySqlString = mySqlString & ", tb1.V_113  As tb1_V_113"          'n㊲-㊱  'V_113
        mySqlString = mySqlString & ", tb1.V_115  As tb1_V_115"          'n⑤-3-②  'V_115
        mySqlString = mySqlString & ", tb1.V_117  As tb1_V_117"          'n⑥-2-②  'V_117
        mySqlString = mySqlString & ", tb1.V_119  As tb1_V_119"          'n⑦-2-②  'V_119
        mySqlString = mySqlString & ", tb1.V_304  As tb1_V_304"          'n⑦-10-②  'V_304
        mySqlString = mySqlString & ", tb1.V_121  As tb1_V_121"          'n⑧-3-②  'V_121
        mySqlString = mySqlString & ", tb1.V_123  As tb1_V_123"          'n⑨-3-②  'V_123
        mySqlString = mySqlString & ", tb1.V_127  As tb1_V_127"          'n⑫-8-②  'V_127
        mySqlString = mySqlString & ", tb1.V_12   As tb1_V_12"           'n⑫  'V_12
        mySqlString = mySqlString & ", tb1.V_23   As tb1_V_23"           'n㉓  'V_23
        mySqlString = mySqlString & ", tb1.V_34   As tb1_V_34"           'n㉔  'V_34
        mySqlString = mySqlString & ", tb1.V_45   As tb1_V_45"           'n㊻  'V_45
        mySqlString = mySqlString & ", tb1.V_300  As tb1_V_300"          'n㉚  'V_300
        mySqlString = mySqlString & ", tb1.V_67   As tb1_V_67"           'n㊼  'V_67
        mySqlString = mySqlString & ", tb1.V_89   As tb1_V_89"           'n㉝  'V_89
        ' 区分 is selected but not read in the loop; the WHERE clause fixes it to 0 for tb1, and the
        ' tb5 join relies on it.
        mySqlString = mySqlString & ", tb1.区分   As tb1_区分"
        mySqlString = mySqlString & ", tb1.V_1    As tb1_V_1"            'n①  'V_1
        mySqlString = mySqlString & ", tb1.V_56   As tb1_V_56"           'n⑬  'V_56
        mySqlString = mySqlString & ", tb1.V_51A  As tb1_V_51A"          ' n㉞－１－１  'V_51A
        mySqlString = mySqlString & ", tb1.V_56A  As tb1_V_56A"          ' n㉞－２－1  'V_56A
        mySqlString = mySqlString & ", tb1.V_62A  As tb1_V_62A"          ' n㉞－2－3  'V_62A
        mySqlString = mySqlString & ", tb1.V_63A  As tb1_V_63A"          ' n㉞－2－4  'V_63A
        mySqlString = mySqlString & ", tb1.V_64A  As tb1_V_64A"          ' n㉞－2－5  'V_64A
        mySqlString = mySqlString & ", tb1.V_65A  As tb1_V_65A"          ' n㉞－2－6  'V_65A
        mySqlString = mySqlString & ", tb1.V_61A  As tb1_V_61A"          ' n㉞－2－2  'V_61A
        mySqlString = mySqlString & ", tb1.V_118A As tb1_V_118A"         'n㉞－２－③  'V_118A

        ' A correlated subquery: for the current tb1 key it sums V_14 over every row with 区分 4 or
        ' 5. SUM over no matching rows yields NULL, which the loop later treats as "0", so a
        ' missing group contributes nothing instead of failing.
        mySqlString = mySqlString & ", (SELECT SUM(V_14) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_14"
        mySqlString = mySqlString & ", (SELECT SUM(V_15) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_15"
        mySqlString = mySqlString & ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        mySqlString = mySqlString & ", (SELECT SUM(V_26) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_26"
        mySqlString = mySqlString & ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        mySqlString = mySqlString & ", (SELECT SUM(V_37) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_37"
        mySqlString = mySqlString & ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        mySqlString = mySqlString & ", (SELECT SUM(V_48) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_48"
        mySqlString = mySqlString & ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        mySqlString = mySqlString & ", (SELECT SUM(V_302) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_302"
        mySqlString = mySqlString & ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"
        mySqlString = mySqlString & ", (SELECT SUM(V_92) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_92"
        mySqlString = mySqlString & ", (SELECT SUM(V_12) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_12"
        mySqlString = mySqlString & ", (SELECT SUM(V_23) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_23"
        mySqlString = mySqlString & ", (SELECT SUM(V_34) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_34"
        mySqlString = mySqlString & ", (SELECT SUM(V_45) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_45"
        mySqlString = mySqlString & ", (SELECT SUM(V_300) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_300"
        mySqlString = mySqlString & ", (SELECT SUM(V_89) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_89"
        ' These aliases repeat ones already selected above; when the reader looks a column up by
        ' name it returns the first column with that name.
        mySqlString = mySqlString & ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        mySqlString = mySqlString & ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        mySqlString = mySqlString & ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        mySqlString = mySqlString & ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        mySqlString = mySqlString & ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"
        ' tb3 columns come from a single joined 区分=4 row rather than a sum, so they are NULL when
        ' no such row exists.
        mySqlString = mySqlString & ", tb3.V_58 As tb3_V_58"
        mySqlString = mySqlString & ", tb3.V_59 As tb3_V_59"
        mySqlString = mySqlString & ", tb3.V_69 As tb3_V_69"
        mySqlString = mySqlString & ", tb3.V_70 As tb3_V_70"
        ' The tb4 sums cover 区分=4 only, unlike the tb2 sums, which also include 区分=5; the ≥ checks
        ' on V_56, V_58 and V_69 use these narrower totals.
        mySqlString = mySqlString & ", (SELECT SUM(V_67) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_67"
        mySqlString = mySqlString & ", (SELECT SUM(V_69) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_69"
        mySqlString = mySqlString & ", (SELECT SUM(V_56) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_56"
        mySqlString = mySqlString & ", (SELECT SUM(V_58) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_58"
        ' tb5 is the row with the same TUKI, TCD and HCD whose NENDO is one year later; its values
        ' replace tb1's in the ≤ checks when w年度クロスK is 2 and the TUKI month is 05.
        mySqlString = mySqlString & ", tb5.V_1    As tb5_V_1"
        mySqlString = mySqlString & ", tb5.V_12   As tb5_V_12"
        mySqlString = mySqlString & ", tb5.V_23   As tb5_V_23"
        mySqlString = mySqlString & ", tb5.V_34   As tb5_V_34"
        mySqlString = mySqlString & ", tb5.V_45   As tb5_V_45"
        mySqlString = mySqlString & ", tb5.V_300  As tb5_V_300"
        mySqlString = mySqlString & ", tb5.V_56   As tb5_V_56"
        mySqlString = mySqlString & ", tb5.V_67   As tb5_V_67"
        mySqlString = mySqlString & ", tb5.V_89   As tb5_V_89"
        mySqlString = mySqlString & ", tb5.V_51A  As tb5_V_51A"
        mySqlString = mySqlString & ", tb5.V_56A  As tb5_V_56A"
        mySqlString = mySqlString & ", tb5.V_61A  As tb5_V_61A"
        ' The tb6 sums cover 区分=5 rows only and are the lower bounds for the V_61A and V_62A ≥
        ' checks.
        mySqlString = mySqlString & ", (SELECT SUM(V_61A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb6_V_61A"
        mySqlString = mySqlString & ", (SELECT SUM(V_62A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb6_V_62A"
        ' tb7 is a single joined 区分=5 row; V_62A and V_63A from it stand in for the subtracted and
        ' added amounts in the last 70% check.
        mySqlString = mySqlString & ", tb7.V_62A  As tb7_V_62A"
        mySqlString = mySqlString & ", tb7.V_63A  As tb7_V_63A"
        ' All aliases read the same table 別表V; they differ only in their join conditions on 区分 and
        ' NENDO.
        mySqlString = mySqlString & " FROM 別表V As tb1 "
        ' LEFT JOIN keeps the tb1 row even when no 区分=4 row exists; the tb3 columns are then NULL
        ' and end up as 0 in sV.
        mySqlString = mySqlString & "      LEFT JOIN 別表V As tb3"
        mySqlString = mySqlString & "             ON(tb3.NENDO=tb1.NENDO AND tb3.TUKI=tb1.TUKI AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.区分=4)"
        mySqlString = mySqlString & "      LEFT JOIN 別表V As tb5"
        ' NENDO is matched through date-plus-interval arithmetic, so NENDO must be a date-typed
        ' column. Because tb1.区分 is 0 by the WHERE clause, this join only finds 区分=0 rows of the
        ' following year.
        mySqlString = mySqlString & "             ON(tb5.TUKI=tb1.TUKI AND tb5.TCD=tb1.TCD AND tb5.HCD=tb1.HCD AND tb5.NENDO=(tb1.NENDO + interval '1 years') AND tb5.区分=tb1.区分)"
        mySqlString = mySqlString & "      LEFT JOIN 別表V As tb7"
        ' Same key as tb3 but with 区分=5, giving the single 区分=5 row used by the final check.
        mySqlString = mySqlString & "             ON(tb7.NENDO=tb1.NENDO AND tb7.TUKI=tb1.TUKI AND tb7.TCD=tb1.TCD AND tb7.HCD=tb1.HCD AND tb7.区分=5)"
        ' Only base rows whose NENDO is on or before this fixed literal are checked; later NENDO
        ' values are never selected by this method.
        mySqlString = mySqlString & " where tb1.NENDO<='2022/01/01'"
        ' Single quotes in gﾈﾝｹﾞﾂ are doubled so that the value stays inside the SQL string
        ' literal; for example, a value O'X becomes 'O''X'.
        mySqlString = mySqlString & " AND tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "'"
        ' The Integer parameters are appended through implicit conversion to their decimal text,
        ' so no quoting is needed.
        mySqlString = mySqlString & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        mySqlString = mySqlString & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Restricting tb1 to 区分=0 means each result row is a base row, and the 区分 4 and 5 rows
        ' appear only through the joins and subqueries.
        mySqlString = mySqlString & " AND tb1.区分=0 "

        別VCHK51 = False

        ' The function result is False until the statement after End Try sets it to True, so any
        ' exception leaves it False; the Catch then rethrows, so a caller sees the wrapped
        ' exception rather than a False return.
        Try

            ' The SQL text goes to dbj.ExecuteSql2, whose returned OdbcDataReader is read forward
            ' only, once.
            myReader = dbj.ExecuteSql2(mySqlString)

            ' Read returns False after the last row, so every result row is processed exactly
            ' once; zero rows skip the loop body entirely.
            Do Until myReader.Read = False

                Dim w事業年度 As Date = myReader("tb1_NENDO")

                ' sV(47) declares indexes 0 to 47, 48 slots in all. Each slot holds one optional
                ' aggregate or joined value as text, so that a NULL can be replaced by a default
                ' before numeric conversion.
                Dim sV(47) As String

                'Ｖの初期化
                For i As Integer = 0 To 47
                    ' Defaulting each slot to "0" makes Val return 0 for any value that was NULL
                    ' in the result, for example a SUM over no 区分 4 or 5 rows.
                    sV(i) = "0"
                Next

                ' A row has just been read when this runs, so the block executes for every row and
                ' copies each non-NULL value into its fixed sV slot.
                If myReader.HasRows Then
                    ' Slots 0 to 22 hold the tb2 sums over 区分 4 and 5, in the order of the
                    ' subqueries in the SELECT.
                    If Not IsDBNull(myReader.Item("tb2_V_14")) Then
                        sV(0) = myReader.Item("tb2_V_14")                     'n㊱  'V_14
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_15")) Then
                        sV(1) = myReader.Item("tb2_V_15")                     'n㊲  'V_15
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_25")) Then
                        sV(2) = myReader.Item("tb2_V_25")                     'n⑤-2  'V_25
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_26")) Then
                        sV(3) = myReader.Item("tb2_V_26")                     'n⑤-3  'V_26
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_36")) Then
                        sV(4) = myReader.Item("tb2_V_36")                     'n⑥-1  'V_36
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_37")) Then
                        sV(5) = myReader.Item("tb2_V_37")                     'n⑥-2  'V_37
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_47")) Then
                        sV(6) = myReader.Item("tb2_V_47")                     'n⑦-2 'V_47
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_48")) Then
                        sV(7) = myReader.Item("tb2_V_48")                     'n⑦-3 'V_48
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_301")) Then
                        sV(8) = myReader.Item("tb2_V_301")                    'n⑦-9 'V_301
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_302")) Then
                        sV(9) = myReader.Item("tb2_V_302")                    'n⑦-10 'V_302
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_91")) Then
                        sV(10) = myReader.Item("tb2_V_91")                    'n⑫-5  'V_91
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_92")) Then
                        sV(11) = myReader.Item("tb2_V_92")                    'n⑫-8  'V_92
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_12")) Then
                        sV(12) = myReader.Item("tb2_V_12")                    'n⑫  'V_12
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_23")) Then
                        sV(13) = myReader.Item("tb2_V_23")                    'n㉓  'V_23
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_34")) Then
                        sV(14) = myReader.Item("tb2_V_34")                    'n㉔  'V_34
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_45")) Then
                        sV(15) = myReader.Item("tb2_V_45")                    'n㊻  'V_45
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_300")) Then
                        sV(16) = myReader.Item("tb2_V_300")                   'n㉚  'V_300
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_89")) Then
                        sV(17) = myReader.Item("tb2_V_89")                    'n㉝  'V_89
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_25")) Then
                        sV(18) = myReader.Item("tb2_V_25")                    'n⑤-2  'V_25
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_36")) Then
                        sV(19) = myReader.Item("tb2_V_36")                    'n⑥-1  'V_36
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_47")) Then
                        sV(20) = myReader.Item("tb2_V_47")                    'n⑦-2 'V_47
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_301")) Then
                        sV(21) = myReader.Item("tb2_V_301")                   'n⑦-9  'V_301
                    End If
                    If Not IsDBNull(myReader.Item("tb2_V_91")) Then
                        sV(22) = myReader.Item("tb2_V_91")                    'n⑫-5  'V_91
                    End If
                    ' Slots 23 to 26 hold values from the single joined 区分=4 row, not sums.
                    If Not IsDBNull(myReader.Item("tb3_V_58")) Then
                        sV(23) = myReader.Item("tb3_V_58")                    'n⑧-2  'V_58
                    End If
                    If Not IsDBNull(myReader.Item("tb3_V_59")) Then
                        sV(24) = myReader.Item("tb3_V_59")                    'n⑧-3  'V_59
                    End If
                    If Not IsDBNull(myReader.Item("tb3_V_69")) Then
                        sV(25) = myReader.Item("tb3_V_69")                    'n⑨-2  'V_69
                    End If
                    If Not IsDBNull(myReader.Item("tb3_V_70")) Then
                        sV(26) = myReader.Item("tb3_V_70")                    'n⑨-3  'V_70
                    End If
                    ' Slots 27 to 30 hold the 区分=4-only sums.
                    If Not IsDBNull(myReader.Item("tb4_V_67")) Then
                        sV(27) = myReader.Item("tb4_V_67")                    'n㊼  'V_67
                    End If
                    If Not IsDBNull(myReader.Item("tb4_V_69")) Then
                        sV(28) = myReader.Item("tb4_V_69")                    'n⑯  'V_69
                    End If
                    If Not IsDBNull(myReader.Item("tb4_V_56")) Then
                        sV(29) = myReader.Item("tb4_V_56")                    'n⑬  'V_56
                    End If
                    If Not IsDBNull(myReader.Item("tb4_V_58")) Then
                        sV(30) = myReader.Item("tb4_V_58")                    'n⑮  'V_58
                    End If
                    ' Slots 31 to 42 hold the following year's 区分=0 values, used only in the a1_
                    ' selections below.
                    If Not IsDBNull(myReader.Item("tb5_V_1")) Then
                        sV(31) = myReader.Item("tb5_V_1")                    'n①  'V_1
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_12")) Then
                        sV(32) = myReader.Item("tb5_V_12")                    'n⑫  'V_12
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_23")) Then
                        sV(33) = myReader.Item("tb5_V_23")                    'n㉓  'V_23
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_34")) Then
                        sV(34) = myReader.Item("tb5_V_34")                    'n㉔  'V_34
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_45")) Then
                        sV(35) = myReader.Item("tb5_V_45")                    'n㊻  'V_45
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_300")) Then
                        sV(36) = myReader.Item("tb5_V_300")                   'n㉚  'V_300
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_56")) Then
                        sV(37) = myReader.Item("tb5_V_56")                   'n⑬  'V_56
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_67")) Then
                        sV(38) = myReader.Item("tb5_V_67")                   'n㊼  'V_67
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_89")) Then
                        sV(39) = myReader.Item("tb5_V_89")                   'n㉝  'V_89
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_51A")) Then
                        sV(40) = myReader.Item("tb5_V_51A")                   'n⑭－１－１ 'V_51A
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_56A")) Then
                        sV(41) = myReader.Item("tb5_V_56A")                   'n⑭－２－１  'V_56A
                    End If
                    If Not IsDBNull(myReader.Item("tb5_V_61A")) Then
                        sV(42) = myReader.Item("tb5_V_61A")                   'n⑭－２－２  'V_61A
                    End If
                    ' Slots 43 and 44 hold the 区分=5-only sums of V_61A and V_62A.
                    If Not IsDBNull(myReader.Item("tb6_V_61A")) Then
                        sV(43) = myReader.Item("tb6_V_61A")                   'n⑭－２－２  'V_61A
                    End If
                    If Not IsDBNull(myReader.Item("tb6_V_62A")) Then
                        sV(44) = myReader.Item("tb6_V_62A")                   'n⑭－2－3  'V_62A
                    End If
                    ' Slots 45 and 46 hold the joined 区分=5 row's V_62A and V_63A.
                    If Not IsDBNull(myReader.Item("tb7_V_62A")) Then
                        sV(45) = myReader.Item("tb7_V_62A")                   'n⑭－2－3  'V_62A
                    End If
                    If Not IsDBNull(myReader.Item("tb7_V_63A")) Then
                        sV(46) = myReader.Item("tb7_V_63A")                   'n⑭－2－4  'V_63A
                    End If
                End If

                ' Parsing, formatting as yyyy/MM/dd and parsing again keeps only the calendar date
                ' at midnight; both flags below compare only the year and month text of these
                ' values.
                Dim w事業年度K As Date = Date.Parse(Date.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd"))  '_4 4
                Dim w提出月K As Date = Date.Parse(Date.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd"))    '_6 4
                ' w過年度K and w年度クロスK are small flags: w過年度K is 0 or 1, and w年度クロスK is 0, 1 or 2.
                Dim w過年度K As Decimal  '_8 1
                Dim w年度クロスK As Decimal  '_9 1
                Dim w前年度KEY As String

                ' The flag is 1 only when the TUKI month is 04 and NENDO and TUKI fall in the same
                ' year; for example, NENDO in year Y with TUKI in month 04 of year Y gives 1,
                ' while TUKI in month 04 of year Y+1 gives 0. When it is 1, the checks keyed on it
                ' get an empty code.
                w過年度K = If(w提出月K.ToString("MM") = "04" And w事業年度K.ToString("yyyy") = w提出月K.ToString("yyyy"), 1, 0)
                ' For TUKI months 04 and 05 the flag is 1 when the years of NENDO and TUKI match
                ' and 2 when they differ; every other month gives 0. For example, NENDO in year Y
                ' with TUKI in month 05 of year Y+1 gives 2.
                w年度クロスK = If(w提出月K.ToString("MM") = "04" Or w提出月K.ToString("MM") = "05", If(w事業年度K.ToString("yyyy") = w提出月K.ToString("yyyy"), 1, 2), 0)
                ' The TUKI month as two-digit text; only "05" matters, in the a1_ selections.
                w前年度KEY = w提出月K.ToString("MM")

                ' Val turns each text slot into a number, and a "0" default gives 0. wV01 to wV30
                ' are the lower bounds or offsets used by the 70% and ≥ checks.
                Dim wV01 As Decimal = Val(sV(0))              'V_14
                Dim wV02 As Decimal = Val(sV(1))              'V_15
                Dim wV03 As Decimal = Val(sV(2))              'V_25
                Dim wV04 As Decimal = Val(sV(3))              'V_26
                Dim wV05 As Decimal = Val(sV(4))              'V_36
                Dim wV06 As Decimal = Val(sV(5))              'V_37
                Dim wV07 As Decimal = Val(sV(6))              'V_47'
                Dim wV08 As Decimal = Val(sV(7))              'V_48'
                Dim wV09 As Decimal = Val(sV(8))             'V_301'
                Dim wV10 As Decimal = Val(sV(9))             'V_302'
                ' wV11 to wV14 come from the joined 区分=4 row, so the V_58 and V_69 70% checks
                ' subtract that one row's values rather than a 区分 4 and 5 sum.
                Dim wV11 As Decimal = Val(sV(23))             'V_58
                Dim wV12 As Decimal = Val(sV(24))             'V_59
                Dim wV13 As Decimal = Val(sV(25))             'V_69
                Dim wV14 As Decimal = Val(sV(26))             'V_70
                Dim wV15 As Decimal = Val(sV(10))             'V_91
                Dim wV16 As Decimal = Val(sV(11))             'V_92
                Dim wV17 As Decimal = Val(sV(12))             'V_12
                Dim wV18 As Decimal = Val(sV(13))             'V_23
                Dim wV19 As Decimal = Val(sV(14))             'V_34
                Dim wV20 As Decimal = Val(sV(15))             'V_45
                Dim wV21 As Decimal = Val(sV(16))             'V_300
                Dim wV22 As Decimal = Val(sV(27))             'V_67
                Dim wV23 As Decimal = Val(sV(17))             'V_89
                Dim wV24 As Decimal = Val(sV(0))              'V_14
                Dim wV25 As Decimal = Val(sV(2))              'V_25
                Dim wV26 As Decimal = Val(sV(4))              'V_36
                Dim wV27 As Decimal = Val(sV(6))              'V_47
                Dim wV28 As Decimal = Val(sV(8))             'V_301
                ' wV29 comes from the 区分=4-only sum of V_69, not from the 区分 4 and 5 sum.
                Dim wV29 As Decimal = Val(sV(28))             'V_69
                Dim wV30 As Decimal = Val(sV(10))             'V_91

                ' When w年度クロスK is 2 and the TUKI month is 05, the following NENDO's value (0 if
                ' that row is absent) replaces tb1's own; otherwise tb1's value is converted
                ' directly, and a NULL there would fail the conversion and land in the Catch.
                Dim a1_V_1 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(31)), myReader("tb1_V_1"))
                Dim a1_V_12 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(32)), myReader("tb1_V_12"))
                Dim a1_V_23 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(33)), myReader("tb1_V_23"))
                Dim a1_V_34 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(34)), myReader("tb1_V_34"))
                Dim a1_V_45 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(35)), myReader("tb1_V_45"))
                Dim a1_V_300 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(36)), myReader("tb1_V_300"))
                Dim a1_V_56 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(37)), myReader("tb1_V_56"))
                Dim a1_V_67 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(38)), myReader("tb1_V_67"))
                Dim a1_V_89 As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(39)), myReader("tb1_V_89"))
                Dim a1_V_51A As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(40)), myReader("tb1_V_51A"))
                Dim a1_V_56A As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(41)), myReader("tb1_V_56A"))
                ' wV31 and wV32 are the 区分=4-only sums of V_56 and V_58.
                Dim wV31 As Decimal = Val(sV(29))            'V_56
                Dim wV32 As Decimal = Val(sV(30))            'V_58
                Dim a1_V_61A As Decimal = If(w年度クロスK = 2 And w前年度KEY = "05", Val(sV(42)), myReader("tb1_V_61A"))
                ' wV34 and wV35 are the 区分=5-only sums of V_61A and V_62A, used as lower bounds
                ' for the same tb1 columns.
                Dim wV34 As Decimal = Val(sV(43))            'V_61A
                Dim wV35 As Decimal = Val(sV(44))            'V_62A
                ' wV36 and wV37 are the joined 区分=5 row's V_62A and V_63A, the offsets in the last
                ' 70% check.
                Dim wV36 As Decimal = Val(sV(45))            'V_62A
                Dim wV37 As Decimal = Val(sV(46))            'V_63A

                ' OUTCNT is declared outside this method, and each checked row takes the next
                ' index; because it is incremented before the array is resized, the new index
                ' always exists when the writes start.
                OUTCNT += 1
                ' ReDim Preserve can only grow the last dimension, so the slot range 0 to 400
                ' stays fixed and only the record count grows; existing records keep their
                ' contents.
                ReDim Preserve ERRCHK(400, OUTCNT)

                ' Slot 0 holds NENDO as yyyy/MM/dd text.
                ERRCHK(0, OUTCNT) = Date.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd")

                ' A NULL TUKI leaves slot 1 as an empty string instead of a formatted date.
                If Not IsDBNull(myReader.Item("tb1_TUKI")) Then
                    ERRCHK(1, OUTCNT) = Date.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd")
                Else
                    ERRCHK(1, OUTCNT) = ""
                End If

                ' Slots 2 and 3 hold the TCD and HCD values of the base row as returned by the
                ' reader.
                ERRCHK(2, OUTCNT) = myReader("tb1_TCD")
                ERRCHK(3, OUTCNT) = myReader("tb1_HCD")
                ' Slot 4 carries one of two labels, chosen by w年度クロスK: flag 0 or 1 gives the first
                ' label, and flag 2 gives the label with ［前年度］.
                ERRCHK(4, OUTCNT) = If(w年度クロスK = 0 Or w年度クロスK = 1, "給付別表Ｖ表（１）", "給付別表Ｖ表（１）［前年度］")
                ' Slot 5 mirrors slot 4 numerically: 1 for flag 0 or 1, and 2 for flag 2.
                ERRCHK(5, OUTCNT) = If(w年度クロスK = 0 Or w年度クロスK = 1, 1, 2)

                'V解消
                '21-01-12
                ERRCHK(6, OUTCNT) = If(w過年度K = 1, "", "EV01001")

                ' Each check n, counting from 0 for EV01001, writes its code to slot 6+n, the
                ' checked value to 70+n, the expected value to 134+n and the mark to 198+n;
                ' EV01001 therefore uses slots 6, 70, 134 and 198, and the last check uses 59,
                ' 123, 187 and 251.
                ERRCHK(70, OUTCNT) = Val(myReader.Item("tb1_V_3")).ToString("#,0")
                ' "#,0" formats the number with thousands separators and no decimals, so a total
                ' of 1234567 is shown as 1,234,567.
                ERRCHK(134, OUTCNT) = Val(myReader.Item("tb1_V_4") + myReader.Item("tb1_V_5") + myReader.Item("tb1_V_6")).ToString("#,0")
                ' The mark is ○ when V_3 equals V_4 + V_5 + V_6 and × otherwise; the values are
                ' compared as returned by the reader, not in their formatted form.
                ERRCHK(198, OUTCNT) = If(myReader.Item("tb1_V_3") = (myReader.Item("tb1_V_4") + myReader.Item("tb1_V_5") + myReader.Item("tb1_V_6")), "○", "×")

                ' The sum checks that follow repeat the same pattern for other column groups: the
                ' first column must equal the total of the next three.
                ERRCHK(7, OUTCNT) = If(w過年度K = 1, "", "EV01002")

                ERRCHK(71, OUTCNT) = Val(myReader.Item("tb1_V_14")).ToString("#,0")
                ERRCHK(135, OUTCNT) = Val(myReader.Item("tb1_V_15") + myReader.Item("tb1_V_16") + myReader.Item("tb1_V_17")).ToString("#,0")
                ERRCHK(199, OUTCNT) = If(myReader.Item("tb1_V_14") = (myReader.Item("tb1_V_15") + myReader.Item("tb1_V_16") + myReader.Item("tb1_V_17")), "○", "×")

                ERRCHK(8, OUTCNT) = If(w過年度K = 1, "", "EV01003")

                ERRCHK(72, OUTCNT) = Val(myReader.Item("tb1_V_25")).ToString("#,0")
                ERRCHK(136, OUTCNT) = Val(myReader.Item("tb1_V_26") + myReader.Item("tb1_V_27") + myReader.Item("tb1_V_28")).ToString("#,0")
                ERRCHK(200, OUTCNT) = If(myReader.Item("tb1_V_25") = (myReader.Item("tb1_V_26") + myReader.Item("tb1_V_27") + myReader.Item("tb1_V_28")), "○", "×")

                ERRCHK(9, OUTCNT) = If(w過年度K = 1, "", "EV01004")

                ERRCHK(73, OUTCNT) = Val(myReader.Item("tb1_V_36")).ToString("#,0")
                ERRCHK(137, OUTCNT) = Val(myReader.Item("tb1_V_37") + myReader.Item("tb1_V_38") + myReader.Item("tb1_V_39")).ToString("#,0")
                ERRCHK(201, OUTCNT) = If(myReader.Item("tb1_V_36") = (myReader.Item("tb1_V_37") + myReader.Item("tb1_V_38") + myReader.Item("tb1_V_39")), "○", "×")

                ERRCHK(10, OUTCNT) = If(w過年度K = 1, "", "EV01005")

                ERRCHK(74, OUTCNT) = Val(myReader.Item("tb1_V_47")).ToString("#,0")
                ERRCHK(138, OUTCNT) = Val(myReader.Item("tb1_V_48") + myReader.Item("tb1_V_49") + myReader.Item("tb1_V_50")).ToString("#,0")
                ERRCHK(202, OUTCNT) = If(myReader.Item("tb1_V_47") = (myReader.Item("tb1_V_48") + myReader.Item("tb1_V_49") + myReader.Item("tb1_V_50")), "○", "×")

                ERRCHK(11, OUTCNT) = If(w過年度K = 1, "", "EV01006")

                ERRCHK(75, OUTCNT) = Val(myReader.Item("tb1_V_301")).ToString("#,0")
                ERRCHK(139, OUTCNT) = Val(myReader.Item("tb1_V_302") + myReader.Item("tb1_V_303") + myReader.Item("tb1_V_305")).ToString("#,0")
                ERRCHK(203, OUTCNT) = If(myReader.Item("tb1_V_301") = (myReader.Item("tb1_V_302") + myReader.Item("tb1_V_303") + myReader.Item("tb1_V_305")), "○", "×")


                ' The same sum rule is applied to V_58 against V_59 + V_60 + V_61.
                ERRCHK(12, OUTCNT) = If(w過年度K = 1, "", "EV01007")

                ERRCHK(76, OUTCNT) = Val(myReader.Item("tb1_V_58")).ToString("#,0")
                ERRCHK(140, OUTCNT) = Val(myReader.Item("tb1_V_59") + myReader.Item("tb1_V_60") + myReader.Item("tb1_V_61")).ToString("#,0")
                ERRCHK(204, OUTCNT) = If(myReader.Item("tb1_V_58") = (myReader.Item("tb1_V_59") + myReader.Item("tb1_V_60") + myReader.Item("tb1_V_61")), "○", "×")

                ERRCHK(13, OUTCNT) = If(w過年度K = 1, "", "EV01008")

                ERRCHK(77, OUTCNT) = Val(myReader.Item("tb1_V_69")).ToString("#,0")
                ERRCHK(141, OUTCNT) = Val(myReader.Item("tb1_V_70") + myReader.Item("tb1_V_71") + myReader.Item("tb1_V_72")).ToString("#,0")
                ERRCHK(205, OUTCNT) = If(myReader.Item("tb1_V_69") = (myReader.Item("tb1_V_70") + myReader.Item("tb1_V_71") + myReader.Item("tb1_V_72")), "○", "×")

                ERRCHK(14, OUTCNT) = If(w過年度K = 1, "", "EV01009")

                ERRCHK(78, OUTCNT) = Val(myReader.Item("tb1_V_91")).ToString("#,0")
                ERRCHK(142, OUTCNT) = Val(myReader.Item("tb1_V_92") + myReader.Item("tb1_V_93") + myReader.Item("tb1_V_94")).ToString("#,0")
                ERRCHK(206, OUTCNT) = If(myReader.Item("tb1_V_91") = (myReader.Item("tb1_V_92") + myReader.Item("tb1_V_93") + myReader.Item("tb1_V_94")), "○", "×")

                ERRCHK(15, OUTCNT) = If(w過年度K = 1, "", "EV01010")

                ' The A-suffixed columns follow the same sum rule as the plain columns above.
                ERRCHK(79, OUTCNT) = Val(myReader.Item("tb1_V_52A")).ToString("#,0")
                ERRCHK(143, OUTCNT) = Val(myReader.Item("tb1_V_53A") + myReader.Item("tb1_V_54A") + myReader.Item("tb1_V_55A")).ToString("#,0")
                ERRCHK(207, OUTCNT) = If(myReader.Item("tb1_V_52A") = (myReader.Item("tb1_V_53A") + myReader.Item("tb1_V_54A") + myReader.Item("tb1_V_55A")), "○", "×")

                ERRCHK(16, OUTCNT) = If(w過年度K = 1, "", "EV01011")

                ERRCHK(80, OUTCNT) = Val(myReader.Item("tb1_V_57A")).ToString("#,0")
                ERRCHK(144, OUTCNT) = Val(myReader.Item("tb1_V_58A") + myReader.Item("tb1_V_59A") + myReader.Item("tb1_V_60A")).ToString("#,0")
                ERRCHK(208, OUTCNT) = If(myReader.Item("tb1_V_57A") = (myReader.Item("tb1_V_58A") + myReader.Item("tb1_V_59A") + myReader.Item("tb1_V_60A")), "○", "×")

                ' From here the checks compare a column with 70% of a total, truncated toward
                ' zero, less a deduction.
                ERRCHK(17, OUTCNT) = If(w過年度K = 1, "", "EV01012")

                ERRCHK(81, OUTCNT) = Val(myReader.Item("tb1_V_4")).ToString("#,0")
                ' Worked example: V_3 = 1001 and V_111 = 5 give 1001 × 0.7 − 5 = 695.7, which
                ' truncates to 695; the mark in the next line is ○ only if V_4 is 695.
                ERRCHK(145, OUTCNT) = System.Math.Truncate(Decimal.Parse(myReader.Item("tb1_V_3") * 0.7 - myReader.Item("tb1_V_111"))).ToString("#,0")
                ERRCHK(209, OUTCNT) = If(myReader.Item("tb1_V_4") = System.Math.Truncate(Decimal.Parse(myReader.Item("tb1_V_3") * 0.7 - myReader.Item("tb1_V_111"))), "○", "×")

                ' In the following checks the total is first reduced by the matching 区分 4 and 5
                ' sum, and after the 70% step the deduction is subtracted and the matching offset
                ' is added back.
                ERRCHK(18, OUTCNT) = If(w過年度K = 1, "", "EV01013")

                ERRCHK(82, OUTCNT) = Val(myReader.Item("tb1_V_15")).ToString("#,0")
                ' Worked example: V_14 = 1000, wV01 = 200, V_113 = 10 and wV02 = 50 give (1000 −
                ' 200) × 0.7 = 560, then 560 − 10 + 50 = 600.
                ERRCHK(146, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_14") - wV01) * 0.7 - myReader.Item("tb1_V_113") + wV02)).ToString("#,0")
                ' Here only the 70% product is truncated; the deduction and offset are applied
                ' after truncation.
                ERRCHK(210, OUTCNT) = If(myReader.Item("tb1_V_15") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_14") - wV01) * 0.7)) - myReader.Item("tb1_V_113") + wV02), "○", "×")

                ERRCHK(19, OUTCNT) = If(w過年度K = 1, "", "EV01014")

                ERRCHK(83, OUTCNT) = Val(myReader.Item("tb1_V_26")).ToString("#,0")
                ERRCHK(147, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_25") - wV03) * 0.7 - myReader.Item("tb1_V_115") + wV04)).ToString("#,0")
                ERRCHK(211, OUTCNT) = If(myReader.Item("tb1_V_26") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_25") - wV03) * 0.7)) - myReader.Item("tb1_V_115") + wV04), "○", "×")

                ERRCHK(20, OUTCNT) = If(w過年度K = 1, "", "EV01015")

                ERRCHK(84, OUTCNT) = Val(myReader.Item("tb1_V_37")).ToString("#,0")
                ERRCHK(148, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_36") - wV05) * 0.7 - myReader.Item("tb1_V_117") + wV06)).ToString("#,0")
                ERRCHK(212, OUTCNT) = If(myReader.Item("tb1_V_37") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_36") - wV05) * 0.7)) - myReader.Item("tb1_V_117") + wV06), "○", "×")

                ERRCHK(21, OUTCNT) = If(w過年度K = 1, "", "EV01016")

                ERRCHK(85, OUTCNT) = Val(myReader.Item("tb1_V_48")).ToString("#,0")
                ERRCHK(149, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_47") - wV07) * 0.7 - myReader.Item("tb1_V_119") + wV08)).ToString("#,0")
                ERRCHK(213, OUTCNT) = If(myReader.Item("tb1_V_48") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_47") - wV07) * 0.7)) - myReader.Item("tb1_V_119") + wV08), "○", "×")

                ERRCHK(22, OUTCNT) = If(w過年度K = 1, "", "EV01017")

                ERRCHK(86, OUTCNT) = Val(myReader.Item("tb1_V_302")).ToString("#,0")
                ERRCHK(150, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_301") - wV09) * 0.7 - myReader.Item("tb1_V_304") + wV10)).ToString("#,0")
                ERRCHK(214, OUTCNT) = If(myReader.Item("tb1_V_302") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_301") - wV09) * 0.7)) - myReader.Item("tb1_V_304") + wV10), "○", "×")

                ' For V_58 and V_69 the amount subtracted from the total is the joined 区分=4 row's
                ' value (wV11, wV13) and the offset is that row's next column (wV12, wV14).
                ERRCHK(23, OUTCNT) = If(w過年度K = 1, "", "EV01018")

                ERRCHK(87, OUTCNT) = Val(myReader.Item("tb1_V_59")).ToString("#,0")
                ERRCHK(151, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_58") - wV11) * 0.7 - myReader.Item("tb1_V_121") + wV12)).ToString("#,0")
                ERRCHK(215, OUTCNT) = If(myReader.Item("tb1_V_59") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_58") - wV11) * 0.7)) - myReader.Item("tb1_V_121") + wV12), "○", "×")

                ERRCHK(24, OUTCNT) = If(w過年度K = 1, "", "EV01019")

                ERRCHK(88, OUTCNT) = Val(myReader.Item("tb1_V_70")).ToString("#,0")
                ERRCHK(152, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_69") - wV13) * 0.7 - myReader.Item("tb1_V_123") + wV14)).ToString("#,0")
                ERRCHK(216, OUTCNT) = If(myReader.Item("tb1_V_70") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_69") - wV13) * 0.7)) - myReader.Item("tb1_V_123") + wV14), "○", "×")

                ERRCHK(25, OUTCNT) = If(w過年度K = 1, "", "EV01020")

                ERRCHK(89, OUTCNT) = Val(myReader.Item("tb1_V_92")).ToString("#,0")
                ERRCHK(153, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_91") - wV15) * 0.7 - myReader.Item("tb1_V_127") + wV16)).ToString("#,0")
                ERRCHK(217, OUTCNT) = If(myReader.Item("tb1_V_92") = (System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_91") - wV15) * 0.7)) - myReader.Item("tb1_V_127") + wV16), "○", "×")

                ' For V_52A and V_57A there is no deduction and no offset, only truncation of 70%
                ' of the value.
                ERRCHK(26, OUTCNT) = If(w過年度K = 1, "", "EV01021")

                ERRCHK(90, OUTCNT) = Val(myReader.Item("tb1_V_53A")).ToString("#,0")
                ' Worked example: V_52A = 155 gives 155 × 0.7 = 108.5, which truncates to 108.
                ERRCHK(154, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_52A") * 0.7))).ToString("#,0")

                ERRCHK(218, OUTCNT) = If(myReader.Item("tb1_V_53A") = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_52A") * 0.7))), "○", "×")

                ERRCHK(27, OUTCNT) = If(w過年度K = 1, "", "EV01022")

                ERRCHK(91, OUTCNT) = Val(myReader.Item("tb1_V_58A")).ToString("#,0")
                ERRCHK(155, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_57A") * 0.7))).ToString("#,0")


                ERRCHK(219, OUTCNT) = If(myReader.Item("tb1_V_58A") = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_57A") * 0.7))).ToString("#,0"), "○", "×")


                ' From here the checks require a tb1 value to be at least the sum of the same
                ' column over the 区分 4 and 5 rows.
                ERRCHK(28, OUTCNT) = If(w過年度K = 1, "", "EV01023")

                ERRCHK(92, OUTCNT) = Val(myReader.Item("tb1_V_12")).ToString("#,0")
                ERRCHK(156, OUTCNT) = wV17.ToString("#,0")
                ' Worked example: wV17 = 250; V_12 = 300 gives ○, and V_12 = 200 gives ×. With no
                ' 区分 4 or 5 rows, wV17 is 0 and any non-negative V_12 passes.
                ERRCHK(220, OUTCNT) = If(myReader.Item("tb1_V_12") >= wV17, "○", "×")

                ERRCHK(29, OUTCNT) = If(w過年度K = 1, "", "EV01024")

                ERRCHK(93, OUTCNT) = Val(myReader.Item("tb1_V_23")).ToString("#,0")
                ERRCHK(157, OUTCNT) = wV18.ToString("#,0")
                ERRCHK(221, OUTCNT) = If(myReader.Item("tb1_V_23") >= wV18, "○", "×")

                ERRCHK(30, OUTCNT) = If(w過年度K = 1, "", "EV01025")

                ERRCHK(94, OUTCNT) = Val(myReader.Item("tb1_V_34")).ToString("#,0")
                ERRCHK(158, OUTCNT) = wV19.ToString("#,0")
                ERRCHK(222, OUTCNT) = If(myReader.Item("tb1_V_34") >= wV19, "○", "×")

                ERRCHK(31, OUTCNT) = If(w過年度K = 1, "", "EV01026")

                ERRCHK(95, OUTCNT) = Val(myReader.Item("tb1_V_45")).ToString("#,0")
                ERRCHK(159, OUTCNT) = wV20.ToString("#,0")
                ERRCHK(223, OUTCNT) = If(myReader.Item("tb1_V_45") >= wV20, "○", "×")

                ERRCHK(32, OUTCNT) = If(w過年度K = 1, "", "EV01027")

                ERRCHK(96, OUTCNT) = Val(myReader.Item("tb1_V_300")).ToString("#,0")
                ERRCHK(160, OUTCNT) = wV21.ToString("#,0")
                ERRCHK(224, OUTCNT) = If(myReader.Item("tb1_V_300") >= wV21, "○", "×")

                ERRCHK(33, OUTCNT) = If(w過年度K = 1, "", "EV01028")

                ERRCHK(97, OUTCNT) = Val(myReader.Item("tb1_V_67")).ToString("#,0")
                ERRCHK(161, OUTCNT) = wV22.ToString("#,0")
                ERRCHK(225, OUTCNT) = If(myReader.Item("tb1_V_67") >= wV22, "○", "×")

                ERRCHK(34, OUTCNT) = If(w過年度K = 1, "", "EV01029")

                ERRCHK(98, OUTCNT) = Val(myReader.Item("tb1_V_89")).ToString("#,0")
                ERRCHK(162, OUTCNT) = wV23.ToString("#,0")
                ERRCHK(226, OUTCNT) = If(myReader.Item("tb1_V_89") >= wV23, "○", "×")

                ' wV24 to wV28 reuse the same sV slots as wV01, wV03, wV05, wV07 and wV09, so
                ' these ≥ checks use the same 区分 4 and 5 sums as the 70% checks.
                ERRCHK(35, OUTCNT) = If(w過年度K = 1, "", "EV01030")

                ERRCHK(99, OUTCNT) = Val(myReader.Item("tb1_V_14")).ToString("#,0")
                ERRCHK(163, OUTCNT) = wV24.ToString("#,0")
                ERRCHK(227, OUTCNT) = If(myReader.Item("tb1_V_14") >= wV24, "○", "×")

                ERRCHK(36, OUTCNT) = If(w過年度K = 1, "", "EV01031")

                ERRCHK(100, OUTCNT) = Val(myReader.Item("tb1_V_25")).ToString("#,0")
                ERRCHK(164, OUTCNT) = wV25.ToString("#,0")
                ERRCHK(228, OUTCNT) = If(myReader.Item("tb1_V_25") >= wV25, "○", "×")

                ERRCHK(37, OUTCNT) = If(w過年度K = 1, "", "EV01032")

                ERRCHK(101, OUTCNT) = Val(myReader.Item("tb1_V_36")).ToString("#,0")
                ERRCHK(165, OUTCNT) = wV26.ToString("#,0")
                ERRCHK(229, OUTCNT) = If(myReader.Item("tb1_V_36") >= wV26, "○", "×")

                ERRCHK(38, OUTCNT) = If(w過年度K = 1, "", "EV01033")

                ERRCHK(102, OUTCNT) = Val(myReader.Item("tb1_V_47")).ToString("#,0")
                ERRCHK(166, OUTCNT) = wV27.ToString("#,0")
                ERRCHK(230, OUTCNT) = If(myReader.Item("tb1_V_47") >= wV27, "○", "×")

                ERRCHK(39, OUTCNT) = If(w過年度K = 1, "", "EV01034")

                ERRCHK(103, OUTCNT) = Val(myReader.Item("tb1_V_301")).ToString("#,0")
                ERRCHK(167, OUTCNT) = wV28.ToString("#,0")
                ERRCHK(231, OUTCNT) = If(myReader.Item("tb1_V_301") >= wV28, "○", "×")

                ' wV29 is the 区分=4-only sum, so 区分=5 rows do not raise this lower bound.
                ERRCHK(40, OUTCNT) = If(w過年度K = 1, "", "EV01035")

                ERRCHK(104, OUTCNT) = Val(myReader.Item("tb1_V_69")).ToString("#,0")
                ERRCHK(168, OUTCNT) = wV29.ToString("#,0")
                ERRCHK(232, OUTCNT) = If(myReader.Item("tb1_V_69") >= wV29, "○", "×")

                ERRCHK(41, OUTCNT) = If(w過年度K = 1, "", "EV01036")

                ERRCHK(105, OUTCNT) = Val(myReader.Item("tb1_V_91")).ToString("#,0")
                ERRCHK(169, OUTCNT) = wV30.ToString("#,0")
                ERRCHK(233, OUTCNT) = If(myReader.Item("tb1_V_91") >= wV30, "○", "×")

                ' These checks leave the code empty when w年度クロスK is 1, rather than keying on w過年度K
                ' as the checks above do.
                ERRCHK(42, OUTCNT) = If(w年度クロスK = 1, "", "EV01037")
                ERRCHK(106, OUTCNT) = a1_V_1.ToString("#,0")
                ERRCHK(170, OUTCNT) = Val(myReader.Item("tb1_V_5")).ToString("#,0")
                ' Worked example: a1_V_1 = 40 and V_5 = 50 give ○; if a1_V_1 were 60, the mark
                ' would be ×.
                ERRCHK(234, OUTCNT) = If(a1_V_1 <= myReader.Item("tb1_V_5"), "○", "×")

                ERRCHK(43, OUTCNT) = If(w年度クロスK = 1, "", "EV01038")

                ERRCHK(107, OUTCNT) = a1_V_12.ToString("#,0")
                ERRCHK(171, OUTCNT) = Val(myReader.Item("tb1_V_16")).ToString("#,0")
                ERRCHK(235, OUTCNT) = If(a1_V_12 <= myReader.Item("tb1_V_16"), "○", "×")

                ERRCHK(44, OUTCNT) = If(w年度クロスK = 1, "", "EV01039")

                ERRCHK(108, OUTCNT) = a1_V_23.ToString("#,0")
                ERRCHK(172, OUTCNT) = Val(myReader.Item("tb1_V_27")).ToString("#,0")
                ERRCHK(236, OUTCNT) = If(a1_V_23 <= myReader.Item("tb1_V_27"), "○", "×")

                ERRCHK(45, OUTCNT) = If(w年度クロスK = 1, "", "EV01040")

                ERRCHK(109, OUTCNT) = a1_V_34.ToString("#,0")
                ERRCHK(173, OUTCNT) = Val(myReader.Item("tb1_V_38")).ToString("#,0")
                ERRCHK(237, OUTCNT) = If(a1_V_34 <= myReader.Item("tb1_V_38"), "○", "×")

                ' This check carries code EV01055, not the next number in sequence.
                ERRCHK(46, OUTCNT) = If(w年度クロスK = 1, "", "EV01055")

                ERRCHK(110, OUTCNT) = a1_V_45.ToString("#,0")
                ERRCHK(174, OUTCNT) = Val(myReader.Item("tb1_V_49")).ToString("#,0")
                ' Unlike the neighbouring ≤ checks, this one passes only when a1_V_45 equals V_49
                ' exactly.
                ERRCHK(238, OUTCNT) = If(a1_V_45 = myReader.Item("tb1_V_49"), "○", "×")

                ERRCHK(47, OUTCNT) = If(w年度クロスK = 1, "", "EV01042")

                ERRCHK(111, OUTCNT) = a1_V_300.ToString("#,0")
                ERRCHK(175, OUTCNT) = Val(myReader.Item("tb1_V_303")).ToString("#,0")
                ERRCHK(239, OUTCNT) = If(a1_V_300 <= myReader.Item("tb1_V_303"), "○", "×")

                ERRCHK(48, OUTCNT) = If(w年度クロスK = 1, "", "EV01043")

                ERRCHK(112, OUTCNT) = a1_V_56.ToString("#,0")
                ERRCHK(176, OUTCNT) = Val(myReader.Item("tb1_V_60")).ToString("#,0")
                ERRCHK(240, OUTCNT) = If(a1_V_56 <= myReader.Item("tb1_V_60"), "○", "×")

                ERRCHK(49, OUTCNT) = If(w年度クロスK = 1, "", "EV01044")

                ERRCHK(113, OUTCNT) = a1_V_67.ToString("#,0")
                ERRCHK(177, OUTCNT) = Val(myReader.Item("tb1_V_71")).ToString("#,0")
                ERRCHK(241, OUTCNT) = If(a1_V_67 <= myReader.Item("tb1_V_71"), "○", "×")

                ERRCHK(50, OUTCNT) = If(w年度クロスK = 1, "", "EV01045")

                ERRCHK(114, OUTCNT) = a1_V_89.ToString("#,0")
                ERRCHK(178, OUTCNT) = Val(myReader.Item("tb1_V_93")).ToString("#,0")
                ERRCHK(242, OUTCNT) = If(a1_V_89 <= myReader.Item("tb1_V_93"), "○", "×")

                ERRCHK(51, OUTCNT) = If(w年度クロスK = 1, "", "EV01046")

                ERRCHK(115, OUTCNT) = a1_V_51A.ToString("#,0")
                ERRCHK(179, OUTCNT) = Val(myReader.Item("tb1_V_54A")).ToString("#,0")
                ERRCHK(243, OUTCNT) = If(a1_V_51A <= myReader.Item("tb1_V_54A"), "○", "×")

                ERRCHK(52, OUTCNT) = If(w年度クロスK = 1, "", "EV01047")

                ERRCHK(116, OUTCNT) = a1_V_56A.ToString("#,0")
                ERRCHK(180, OUTCNT) = Val(myReader.Item("tb1_V_59A")).ToString("#,0")
                ERRCHK(244, OUTCNT) = If(a1_V_56A <= myReader.Item("tb1_V_59A"), "○", "×")

                ' The code for this check depends on w過年度K again, and the lower bound wV31 is the
                ' 区分=4-only sum of V_56.
                ERRCHK(53, OUTCNT) = If(w過年度K = 1, "", "EV01048")

                ERRCHK(117, OUTCNT) = Val(myReader.Item("tb1_V_56")).ToString("#,0")
                ERRCHK(181, OUTCNT) = wV31.ToString("#,0")
                ERRCHK(245, OUTCNT) = If(myReader.Item("tb1_V_56") >= wV31, "○", "×")

                ERRCHK(54, OUTCNT) = If(w過年度K = 1, "", "EV01049")

                ERRCHK(118, OUTCNT) = Val(myReader.Item("tb1_V_58")).ToString("#,0")
                ERRCHK(182, OUTCNT) = wV32.ToString("#,0")
                ERRCHK(246, OUTCNT) = If(myReader.Item("tb1_V_58") >= wV32, "○", "×")

                ' This is a sum check on the A-suffixed columns, of the same kind as the first
                ' group: V_62A against V_63A + V_64A + V_65A.
                ERRCHK(55, OUTCNT) = If(w過年度K = 1, "", "EV01050")

                ERRCHK(119, OUTCNT) = Val(myReader.Item("tb1_V_62A")).ToString("#,0")
                ERRCHK(183, OUTCNT) = Val(myReader.Item("tb1_V_63A") + myReader.Item("tb1_V_64A") + myReader.Item("tb1_V_65A")).ToString("#,0")
                ERRCHK(247, OUTCNT) = If(myReader.Item("tb1_V_62A") = (myReader.Item("tb1_V_63A") + myReader.Item("tb1_V_64A") + myReader.Item("tb1_V_65A")), "○", "×")

                ' As with the other a1_ checks, V_61A from the following NENDO replaces tb1's
                ' value when w年度クロスK is 2 and the TUKI month is 05.
                ERRCHK(56, OUTCNT) = If(w年度クロスK = 1, "", "EV01051")

                ERRCHK(120, OUTCNT) = a1_V_61A.ToString("#,0")
                ERRCHK(184, OUTCNT) = Val(myReader.Item("tb1_V_64A")).ToString("#,0")
                ERRCHK(248, OUTCNT) = If(a1_V_61A <= myReader.Item("tb1_V_64A"), "○", "×")

                ERRCHK(57, OUTCNT) = If(w過年度K = 1, "", "EV01052")

                ERRCHK(121, OUTCNT) = Val(myReader.Item("tb1_V_61A")).ToString("#,0")
                ERRCHK(185, OUTCNT) = wV34.ToString("#,0")
                ' The bound wV34 is the 区分=5-only sum of V_61A, not a 区分 4 and 5 sum.
                ERRCHK(249, OUTCNT) = If(myReader.Item("tb1_V_61A") >= wV34, "○", "×")

                ERRCHK(58, OUTCNT) = If(w過年度K = 1, "", "EV01053")

                ERRCHK(122, OUTCNT) = Val(myReader.Item("tb1_V_62A")).ToString("#,0")
                ERRCHK(186, OUTCNT) = wV35.ToString("#,0")
                ' The bound wV35 is the 区分=5-only sum of V_62A.
                ERRCHK(250, OUTCNT) = If(myReader.Item("tb1_V_62A") >= wV35, "○", "×")

                ERRCHK(59, OUTCNT) = If(w過年度K = 1, "", "EV01054")

                ERRCHK(123, OUTCNT) = Val(myReader.Item("tb1_V_63A")).ToString("#,0")
                ' The last 70% check subtracts the joined 区分=5 row's V_62A, applies 70%, subtracts
                ' V_118A and adds that row's V_63A; for example, V_62A = 1000, wV36 = 200, V_118A
                ' = 10 and wV37 = 50 give 560 − 10 + 50 = 600.
                ERRCHK(187, OUTCNT) = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_62A") - wV36) * 0.7 - myReader.Item("tb1_V_118A") + wV37)).ToString("#,0")


                ERRCHK(251, OUTCNT) = If(myReader.Item("tb1_V_63A") = System.Math.Truncate(Decimal.Parse((myReader.Item("tb1_V_62A") - wV36) * 0.7 - myReader.Item("tb1_V_118A") + wV37)), "○", "×")

            Loop

            ' Disposing here and then setting the variable to Nothing lets the Finally block skip
            ' a second Dispose after normal completion.
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so the caller can see where the failure came from and what caused
            ' it.
            Throw New Exception("別VCHK51 " & ex.Message, ex)
        Finally
            ' On an exception the reader is still assigned, so it is disposed here; after normal
            ' completion it is already Nothing.
            If Not IsNothing(myReader) Then
                myReader.Dispose()
            End If
        End Try

        別VCHK51 = True

    End Function

End Class
End Namespace
