Imports Microsoft.VisualBasic

Imports System
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing
    ''' <summary>
    ''' Sums the FC_01 figures of categories 1 to 3 for one division and writes them into the FC_01W
    ''' rows that share the same NENDO, TUKI, TCD, HCD and DIV. Either returns True or throws; it
    ''' never returns False.
    ''' </summary>
    Public Function F_01集2(ByVal gdiv As Integer) As Boolean
        ' Starting at Nothing lets the Finally block tell whether the SELECT ever opened a reader.
        ' If ExecuteSql2 throws before returning, there is nothing to dispose, and the IsNot
        ' Nothing check skips the call.
        Dim dr_01 As Odbc.OdbcDataReader = Nothing
        ' One variable holds first the SELECT text and later each UPDATE text. Reassigning it
        ' inside the loop does not affect the open reader, because ExecuteSql2 was given the
        ' SELECT string before the loop starts.
        Dim sql As String
        Dim ret As Boolean = False

        ''***********************************************************
        ''データ取得（FC_01W)
        ''***********************************************************
        sql = "select "
        ' Only the five key columns of tb1 are used later, to build the WHERE of each UPDATE, so
        ' they must stay in the select list under these aliases.
        sql = sql & " tb1.NENDO as tb1_NENDO"
        ' tb1_TUKI, like tb1_NENDO, is read back as an Object and pasted between quotes in each
        ' UPDATE. The target row is found only when that text compares equal to the value stored
        ' in FC_01W. Both values also feed the snapshot call on the first row.
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        ' The join on DIV and the tb2.DIV filter together make tb1_DIV equal gdiv in every
        ' returned row. So the DIV condition of every UPDATE names gdiv, and the snapshot call is
        ' given gdiv directly rather than this column.
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb2.PKSEQ as tb2_PKSEQ"

        sql = sql & ",tb1.FC1_011 as tb1_FC1_011"
        sql = sql & ",tb1.FC1_012 as tb1_FC1_012"
        sql = sql & ",tb1.FC1_013 as tb1_FC1_013"
        sql = sql & ",tb1.FC1_014 as tb1_FC1_014"
        sql = sql & ",tb1.FC1_015 as tb1_FC1_015"
        sql = sql & ",tb1.FC1_016 as tb1_FC1_016"
        sql = sql & ",tb1.FC1_017 as tb1_FC1_017"
        sql = sql & ",tb1.FC1_018 as tb1_FC1_018"
        sql = sql & ",tb1.FC1_019 as tb1_FC1_019"
        sql = sql & ",tb1.FC1_020 as tb1_FC1_020"
        sql = sql & ",tb1.FC1_021 as tb1_FC1_021"
        sql = sql & ",tb1.FC1_022 as tb1_FC1_022"
        sql = sql & ",tb1.FC1_023 as tb1_FC1_023"
        sql = sql & ",tb1.FC1_024 as tb1_FC1_024"
        sql = sql & ",tb1.FC1_025 as tb1_FC1_025"
        sql = sql & ",tb1.FC1_026 as tb1_FC1_026"
        sql = sql & ",tb1.FC1_027 as tb1_FC1_027"
        sql = sql & ",tb1.FC1_028 as tb1_FC1_028"
        sql = sql & ",tb1.FC1_029 as tb1_FC1_029"
        sql = sql & ",tb1.FC1_030 as tb1_FC1_030"
        sql = sql & ",tb1.FC1_031 as tb1_FC1_031"
        sql = sql & ",tb1.FC1_032 as tb1_FC1_032"
        sql = sql & ",tb1.FC1_033 as tb1_FC1_033"
        sql = sql & ",tb1.FC1_034 as tb1_FC1_034"
        sql = sql & ",tb1.FC1_035 as tb1_FC1_035"
        sql = sql & ",tb1.FC1_036 as tb1_FC1_036"
        sql = sql & ",tb1.FC1_037 as tb1_FC1_037"
        sql = sql & ",tb1.FC1_038 as tb1_FC1_038"
        sql = sql & ",tb1.FC1_039 as tb1_FC1_039"
        sql = sql & ",tb1.FC1_040 as tb1_FC1_040"
        sql = sql & ",tb1.FC1_041 as tb1_FC1_041"
        sql = sql & ",tb1.FC1_042 as tb1_FC1_042"
        sql = sql & ",tb1.FC1_043 as tb1_FC1_043"
        sql = sql & ",tb1.FC1_044 as tb1_FC1_044"
        sql = sql & ",tb1.FC1_045 as tb1_FC1_045"
        sql = sql & ",tb1.FC1_046 as tb1_FC1_046"
        sql = sql & ",tb1.FC1_047 as tb1_FC1_047"
        sql = sql & ",tb1.FC1_048 as tb1_FC1_048"
        sql = sql & ",tb1.FC1_049 as tb1_FC1_049"
        sql = sql & ",tb1.FC1_050 as tb1_FC1_050"
        sql = sql & ",tb1.FC1_051 as tb1_FC1_051"
        sql = sql & ",tb1.FC1_052 as tb1_FC1_052"
        sql = sql & ",tb1.FC1_053 as tb1_FC1_053"
        sql = sql & ",tb1.FC1_054 as tb1_FC1_054"
        sql = sql & ",tb1.FC1_055 as tb1_FC1_055"
        sql = sql & ",tb1.FC1_056 as tb1_FC1_056"
        sql = sql & ",tb1.FC1_057 as tb1_FC1_057"
        sql = sql & ",tb1.FC1_058 as tb1_FC1_058"
        sql = sql & ",tb1.FC1_059 as tb1_FC1_059"
        sql = sql & ",tb1.FC1_060 as tb1_FC1_060"
        sql = sql & ",tb1.FC1_061 as tb1_FC1_061"
        sql = sql & ",tb1.FC1_062 as tb1_FC1_062"
        sql = sql & ",tb1.FC1_063 as tb1_FC1_063"
        sql = sql & ",tb1.FC1_064 as tb1_FC1_064"
        sql = sql & ",tb1.FC1_065 as tb1_FC1_065"
        sql = sql & ",tb1.FC1_066 as tb1_FC1_066"
        sql = sql & ",tb1.FC1_067 as tb1_FC1_067"
        sql = sql & ",tb1.FC1_068 as tb1_FC1_068"
        sql = sql & ",tb1.FC1_069 as tb1_FC1_069"
        sql = sql & ",tb1.FC1_070 as tb1_FC1_070"
        sql = sql & ",tb1.FC1_071 as tb1_FC1_071"
        sql = sql & ",tb1.FC1_072 as tb1_FC1_072"
        sql = sql & ",tb1.FC1_073 as tb1_FC1_073"
        sql = sql & ",tb1.FC1_074 as tb1_FC1_074"
        sql = sql & ",tb1.FC1_075 as tb1_FC1_075"
        sql = sql & ",tb1.FC1_076 as tb1_FC1_076"
        sql = sql & ",tb1.FC1_077 as tb1_FC1_077"
        sql = sql & ",tb1.FC1_078 as tb1_FC1_078"
        sql = sql & ",tb1.FC1_079 as tb1_FC1_079"
        sql = sql & ",tb1.FC1_080 as tb1_FC1_080"
        sql = sql & ",tb1.FC1_081 as tb1_FC1_081"
        sql = sql & ",tb1.FC1_082 as tb1_FC1_082"
        sql = sql & ",tb1.FC1_083 as tb1_FC1_083"
        sql = sql & ",tb1.FC1_084 as tb1_FC1_084"
        sql = sql & ",tb1.FC1_085 as tb1_FC1_085"
        sql = sql & ",tb1.FC1_086 as tb1_FC1_086"
        sql = sql & ",tb1.FC1_087 as tb1_FC1_087"
        sql = sql & ",tb1.FC1_088 as tb1_FC1_088"
        sql = sql & ",tb1.FC1_089 as tb1_FC1_089"
        sql = sql & ",tb1.FC1_090 as tb1_FC1_090"
        sql = sql & ",tb1.FC1_091 as tb1_FC1_091"
        sql = sql & ",tb1.FC1_092 as tb1_FC1_092"
        sql = sql & ",tb1.FC1_093 as tb1_FC1_093"
        sql = sql & ",tb1.FC1_094 as tb1_FC1_094"
        sql = sql & ",tb1.FC1_095 as tb1_FC1_095"
        sql = sql & ",tb1.FC1_096 as tb1_FC1_096"
        sql = sql & ",tb1.FC1_097 as tb1_FC1_097"
        sql = sql & ",tb1.FC1_098 as tb1_FC1_098"
        sql = sql & ",tb1.FC1_099 as tb1_FC1_099"
        sql = sql & ",tb1.FC1_101 as tb1_FC1_101"
        sql = sql & ",tb1.FC1_102 as tb1_FC1_102"
        sql = sql & ",tb1.FC1_103 as tb1_FC1_103"
        sql = sql & ",tb1.FC1_104 as tb1_FC1_104"
        sql = sql & ",tb1.FC1_105 as tb1_FC1_105"
        sql = sql & ",tb1.FC1_106 as tb1_FC1_106"
        sql = sql & ",tb1.FC1_107 as tb1_FC1_107"
        sql = sql & ",tb1.FC1_108 as tb1_FC1_108"
        sql = sql & ",tb1.FC1_109 as tb1_FC1_109"

        ' The summed values come from FC_01 (tb2), not from FC_01W. Writing to FC_01W inside the
        ' loop therefore never feeds back into later sums. The x0 columns (020, 030 and so on) are
        ' not taken from tb2 because they are not summed.
        sql = sql & ",tb2.FC1_011 as tb2_FC1_011"
        ' FC_01 and FC_01W share their FC1_ column names. The tb2_ prefix is what lets the loop
        ' fetch FC_01's figure by name, while the tb1_ aliases above keep FC_01W's same-named
        ' columns apart from these.
        sql = sql & ",tb2.FC1_012 as tb2_FC1_012"
        sql = sql & ",tb2.FC1_013 as tb2_FC1_013"
        sql = sql & ",tb2.FC1_014 as tb2_FC1_014"
        sql = sql & ",tb2.FC1_015 as tb2_FC1_015"
        sql = sql & ",tb2.FC1_016 as tb2_FC1_016"
        sql = sql & ",tb2.FC1_017 as tb2_FC1_017"
        sql = sql & ",tb2.FC1_018 as tb2_FC1_018"
        sql = sql & ",tb2.FC1_019 as tb2_FC1_019"
        sql = sql & ",tb2.FC1_021 as tb2_FC1_021"
        sql = sql & ",tb2.FC1_022 as tb2_FC1_022"
        sql = sql & ",tb2.FC1_023 as tb2_FC1_023"
        sql = sql & ",tb2.FC1_024 as tb2_FC1_024"
        sql = sql & ",tb2.FC1_025 as tb2_FC1_025"
        sql = sql & ",tb2.FC1_026 as tb2_FC1_026"
        sql = sql & ",tb2.FC1_027 as tb2_FC1_027"
        sql = sql & ",tb2.FC1_028 as tb2_FC1_028"
        sql = sql & ",tb2.FC1_029 as tb2_FC1_029"
        sql = sql & ",tb2.FC1_031 as tb2_FC1_031"
        sql = sql & ",tb2.FC1_032 as tb2_FC1_032"
        sql = sql & ",tb2.FC1_033 as tb2_FC1_033"
        sql = sql & ",tb2.FC1_034 as tb2_FC1_034"
        sql = sql & ",tb2.FC1_035 as tb2_FC1_035"
        sql = sql & ",tb2.FC1_036 as tb2_FC1_036"
        sql = sql & ",tb2.FC1_037 as tb2_FC1_037"
        sql = sql & ",tb2.FC1_038 as tb2_FC1_038"
        sql = sql & ",tb2.FC1_039 as tb2_FC1_039"
        sql = sql & ",tb2.FC1_041 as tb2_FC1_041"
        sql = sql & ",tb2.FC1_042 as tb2_FC1_042"
        sql = sql & ",tb2.FC1_043 as tb2_FC1_043"
        sql = sql & ",tb2.FC1_044 as tb2_FC1_044"
        sql = sql & ",tb2.FC1_045 as tb2_FC1_045"
        sql = sql & ",tb2.FC1_046 as tb2_FC1_046"
        sql = sql & ",tb2.FC1_047 as tb2_FC1_047"
        sql = sql & ",tb2.FC1_048 as tb2_FC1_048"
        sql = sql & ",tb2.FC1_049 as tb2_FC1_049"
        sql = sql & ",tb2.FC1_051 as tb2_FC1_051"
        sql = sql & ",tb2.FC1_052 as tb2_FC1_052"
        sql = sql & ",tb2.FC1_053 as tb2_FC1_053"
        sql = sql & ",tb2.FC1_054 as tb2_FC1_054"
        sql = sql & ",tb2.FC1_055 as tb2_FC1_055"
        sql = sql & ",tb2.FC1_056 as tb2_FC1_056"
        sql = sql & ",tb2.FC1_057 as tb2_FC1_057"
        sql = sql & ",tb2.FC1_058 as tb2_FC1_058"
        sql = sql & ",tb2.FC1_059 as tb2_FC1_059"
        sql = sql & ",tb2.FC1_061 as tb2_FC1_061"
        sql = sql & ",tb2.FC1_062 as tb2_FC1_062"
        sql = sql & ",tb2.FC1_063 as tb2_FC1_063"
        sql = sql & ",tb2.FC1_064 as tb2_FC1_064"
        sql = sql & ",tb2.FC1_065 as tb2_FC1_065"
        sql = sql & ",tb2.FC1_066 as tb2_FC1_066"
        sql = sql & ",tb2.FC1_067 as tb2_FC1_067"
        sql = sql & ",tb2.FC1_068 as tb2_FC1_068"
        sql = sql & ",tb2.FC1_069 as tb2_FC1_069"
        sql = sql & ",tb2.FC1_071 as tb2_FC1_071"
        sql = sql & ",tb2.FC1_072 as tb2_FC1_072"
        sql = sql & ",tb2.FC1_073 as tb2_FC1_073"
        sql = sql & ",tb2.FC1_074 as tb2_FC1_074"
        sql = sql & ",tb2.FC1_075 as tb2_FC1_075"
        sql = sql & ",tb2.FC1_076 as tb2_FC1_076"
        sql = sql & ",tb2.FC1_077 as tb2_FC1_077"
        sql = sql & ",tb2.FC1_078 as tb2_FC1_078"
        sql = sql & ",tb2.FC1_079 as tb2_FC1_079"
        sql = sql & ",tb2.FC1_081 as tb2_FC1_081"
        sql = sql & ",tb2.FC1_082 as tb2_FC1_082"
        sql = sql & ",tb2.FC1_083 as tb2_FC1_083"
        sql = sql & ",tb2.FC1_084 as tb2_FC1_084"
        sql = sql & ",tb2.FC1_085 as tb2_FC1_085"
        sql = sql & ",tb2.FC1_086 as tb2_FC1_086"
        sql = sql & ",tb2.FC1_087 as tb2_FC1_087"
        sql = sql & ",tb2.FC1_088 as tb2_FC1_088"
        sql = sql & ",tb2.FC1_089 as tb2_FC1_089"
        sql = sql & ",tb2.FC1_091 as tb2_FC1_091"
        sql = sql & ",tb2.FC1_092 as tb2_FC1_092"
        sql = sql & ",tb2.FC1_093 as tb2_FC1_093"
        sql = sql & ",tb2.FC1_094 as tb2_FC1_094"
        sql = sql & ",tb2.FC1_095 as tb2_FC1_095"
        sql = sql & ",tb2.FC1_096 as tb2_FC1_096"
        sql = sql & ",tb2.FC1_097 as tb2_FC1_097"
        sql = sql & ",tb2.FC1_098 as tb2_FC1_098"
        sql = sql & ",tb2.FC1_099 as tb2_FC1_099"
        ' Every tb2_ alias the loop reads must be listed in this select list. Asking the reader
        ' for a name the result lacks throws. That surfaces as the F_01集2 exception before the
        ' UPDATE for that row is sent.
        sql = sql & ",tb2.FC1_101 as tb2_FC1_101"
        sql = sql & ",tb2.FC1_102 as tb2_FC1_102"
        sql = sql & ",tb2.FC1_103 as tb2_FC1_103"
        sql = sql & ",tb2.FC1_104 as tb2_FC1_104"
        sql = sql & ",tb2.FC1_105 as tb2_FC1_105"
        sql = sql & ",tb2.FC1_106 as tb2_FC1_106"
        sql = sql & ",tb2.FC1_107 as tb2_FC1_107"
        sql = sql & ",tb2.FC1_108 as tb2_FC1_108"
        sql = sql & ",tb2.FC1_109 as tb2_FC1_109"

        ' The join uses all five keys. If several FC_01 rows match one FC_01W row, that FC_01W row
        ' comes back once per match. It is then updated once per match, and the last UPDATE wins.
        sql = sql & " from FC_01W as tb1"
        ' Because this is an inner join, it drops FC_01 rows that have no FC_01W row with the same
        ' five keys. Their figures are never read, so they add nothing to any running total and no
        ' UPDATE is built for them.
        sql = sql & " inner join FC_01 as tb2 on tb1.NENDO =  tb2.NENDO"
        sql = sql & " and tb1.TUKI =  tb2.TUKI"
        sql = sql & " and tb1.TCD =  tb2.TCD"
        sql = sql & " and tb1.HCD =  tb2.HCD"
        ' Together with the gdiv filter below, this condition keeps FC_01W rows of every other
        ' division out of the result. For example, with gdiv = 2, an FC_01W row with DIV 3 is
        ' neither read nor written. Each call starts with fresh kata_ locals, so a later call for
        ' another gdiv does not carry totals over from this one.
        sql = sql & " and tb1.DIV =  tb2.DIV"
        ' The category filter is on FC_01's column, so FC_01W rows with no category 1 to 3 partner
        ' are neither read nor updated.
        sql = sql & " where (tb2.区分 = 1 or tb2.区分 = 2 or tb2.区分 = 3)"
        ' gdiv is an Integer, so only a number can enter the statement text here.
        sql = sql & " and tb2.DIV = " & gdiv

        ' Only the database work sits inside Try. The SELECT text above is built from literals and
        ' the Integer gdiv, so nothing before this point has contacted the database.
        Try
            ''***********************************************************
            ''データ取得（TB）
            ''***********************************************************
            dr_01 = db.ExecuteSql2(sql)

            ' With no matching rows, no snapshot is taken and nothing is updated, yet the function
            ' still returns True. The snapshot call is made once, on the first row read and before
            ' its UPDATE, so it records values from before any UPDATE below changes them.
            If dr_01.HasRows Then
                ' Unlike the kata_ locals, this flag has an initializer and is declared before the
                ' loop. It is therefore True for the first row only and stays False for every
                ' later row of this call.
                Dim first As Boolean = True
                ' Rows arrive in whatever order the database returns them, because the query has
                ' no ORDER BY. Each row's written totals depend on the rows read before it.
                While dr_01.Read
                    ' The snapshot receives the keys of the first row only. If the first row has
                    ' HCD 10 and a later row has HCD 20, only HCD 10 is passed to TAN前_調, yet both
                    ' rows are still updated below. The same holds for differing NENDO, TUKI or
                    ' TCD values.
                    If first Then
                        'TANA保存（前）
                        Call TAN前_調("FC_01", dr_01("tb1_NENDO"), dr_01("tb1_TUKI"), dr_01("tb1_TCD"), dr_01("tb1_HCD"), gdiv, 0, 0, 1, 299)
                        ' The flag is cleared right after the snapshot call. If that call throws,
                        ' the exception leaves through the Catch before any UPDATE has been sent,
                        ' because the first row's UPDATE is built later in the same pass.
                        first = False
                    End If
                    ' VB keeps the value of a local declared inside a loop without an initializer
                    ' from one pass to the next. The kata_ values are therefore running totals
                    ' over all rows read so far, not per-row values. Adding "= 0" to these
                    ' declarations would make each UPDATE write only its own row's figures.
                    Dim kata_11 As Decimal
                    ' The totals are not reset when the five keys change from one row to the next,
                    ' and on the first pass each one starts from Decimal's default of 0. For
                    ' example, if the first row is for HCD 10 with FC1_011 = 4 and the next row is
                    ' for HCD 20 with FC1_011 = 6, the HCD 20 row is written 10.
                    Dim kata_12 As Decimal
                    Dim kata_13 As Decimal
                    Dim kata_14 As Decimal
                    Dim kata_15 As Decimal
                    Dim kata_16 As Decimal
                    Dim kata_17 As Decimal
                    Dim kata_18 As Decimal
                    Dim kata_19 As Decimal

                    ' Each group of nine locals maps onto one tb2 column group. The local's suffix
                    ' is the column number without its leading zero, so kata_21 to kata_29 hold
                    ' the running totals of FC1_021 to FC1_029.
                    Dim kata_21 As Decimal
                    Dim kata_22 As Decimal
                    Dim kata_23 As Decimal
                    Dim kata_24 As Decimal
                    Dim kata_25 As Decimal
                    Dim kata_26 As Decimal
                    Dim kata_27 As Decimal
                    Dim kata_28 As Decimal
                    Dim kata_29 As Decimal

                    Dim kata_31 As Decimal
                    Dim kata_32 As Decimal
                    Dim kata_33 As Decimal
                    Dim kata_34 As Decimal
                    Dim kata_35 As Decimal
                    Dim kata_36 As Decimal
                    Dim kata_37 As Decimal
                    Dim kata_38 As Decimal
                    Dim kata_39 As Decimal

                    Dim kata_41 As Decimal
                    Dim kata_42 As Decimal
                    Dim kata_43 As Decimal
                    Dim kata_44 As Decimal
                    Dim kata_45 As Decimal
                    Dim kata_46 As Decimal
                    Dim kata_47 As Decimal
                    Dim kata_48 As Decimal
                    Dim kata_49 As Decimal

                    Dim kata_51 As Decimal
                    Dim kata_52 As Decimal
                    Dim kata_53 As Decimal
                    Dim kata_54 As Decimal
                    Dim kata_55 As Decimal
                    Dim kata_56 As Decimal
                    Dim kata_57 As Decimal
                    Dim kata_58 As Decimal
                    Dim kata_59 As Decimal

                    Dim kata_61 As Decimal
                    Dim kata_62 As Decimal
                    Dim kata_63 As Decimal
                    Dim kata_64 As Decimal
                    Dim kata_65 As Decimal
                    Dim kata_66 As Decimal
                    Dim kata_67 As Decimal
                    Dim kata_68 As Decimal
                    Dim kata_69 As Decimal

                    Dim kata_71 As Decimal
                    Dim kata_72 As Decimal
                    Dim kata_73 As Decimal
                    Dim kata_74 As Decimal
                    Dim kata_75 As Decimal
                    Dim kata_76 As Decimal
                    Dim kata_77 As Decimal
                    Dim kata_78 As Decimal
                    Dim kata_79 As Decimal

                    Dim kata_81 As Decimal
                    Dim kata_82 As Decimal
                    Dim kata_83 As Decimal
                    Dim kata_84 As Decimal
                    Dim kata_85 As Decimal
                    Dim kata_86 As Decimal
                    Dim kata_87 As Decimal
                    Dim kata_88 As Decimal
                    Dim kata_89 As Decimal

                    Dim kata_91 As Decimal
                    Dim kata_92 As Decimal
                    Dim kata_93 As Decimal
                    Dim kata_94 As Decimal
                    Dim kata_95 As Decimal
                    Dim kata_96 As Decimal
                    Dim kata_97 As Decimal
                    Dim kata_98 As Decimal
                    Dim kata_99 As Decimal

                    ' Group 10 keeps a three-digit suffix because its columns are FC1_101 to
                    ' FC1_109. No FC1_100 is selected or written, so there is no kata_100 either.
                    Dim kata_101 As Decimal
                    Dim kata_102 As Decimal
                    Dim kata_103 As Decimal
                    Dim kata_104 As Decimal
                    Dim kata_105 As Decimal
                    Dim kata_106 As Decimal
                    Dim kata_107 As Decimal
                    Dim kata_108 As Decimal
                    Dim kata_109 As Decimal

                    ' In every group, the first two columns (x1, x2) are added as they are.
                    ' Columns x3 to x9 go through cm.Round(…, 0, 1) after each addition. Because
                    ' of this, rounding is applied to the running total at every row, and the
                    ' result can differ from rounding the plain sum once at the end. Example for
                    ' FC1_011: if three rows hold 5, 3 and 2, those rows receive 5, 8 and 10.
                    kata_11 += dr_01("tb2_FC1_011")
                    ' The reader returns Object, so this addition and the ones below rely on late
                    ' binding to reach a Decimal. A NULL in any of these tb2 columns cannot be
                    ' added to a Decimal and throws, which ends the loop. This method does nothing
                    ' to undo UPDATEs already sent for earlier rows.
                    kata_12 += dr_01("tb2_FC1_012")
                    ' The previous total and this row's figure are added first, and only that sum
                    ' is passed to cm.Round. So the call sees an accumulated total on every pass
                    ' after the first. On the first pass it sees the row's own figure plus 0.
                    kata_13 = cm.Round(kata_13 + dr_01("tb2_FC1_013"), 0, 1)
                    kata_14 = cm.Round(kata_14 + dr_01("tb2_FC1_014"), 0, 1)
                    kata_15 = cm.Round(kata_15 + dr_01("tb2_FC1_015"), 0, 1)
                    kata_16 = cm.Round(kata_16 + dr_01("tb2_FC1_016"), 0, 1)
                    kata_17 = cm.Round(kata_17 + dr_01("tb2_FC1_017"), 0, 1)
                    kata_18 = cm.Round(kata_18 + dr_01("tb2_FC1_018"), 0, 1)
                    kata_19 = cm.Round(kata_19 + dr_01("tb2_FC1_019"), 0, 1)

                    kata_21 += dr_01("tb2_FC1_021")
                    kata_22 += dr_01("tb2_FC1_022")
                    kata_23 = cm.Round(kata_23 + dr_01("tb2_FC1_023"), 0, 1)
                    kata_24 = cm.Round(kata_24 + dr_01("tb2_FC1_024"), 0, 1)
                    kata_25 = cm.Round(kata_25 + dr_01("tb2_FC1_025"), 0, 1)
                    kata_26 = cm.Round(kata_26 + dr_01("tb2_FC1_026"), 0, 1)
                    kata_27 = cm.Round(kata_27 + dr_01("tb2_FC1_027"), 0, 1)
                    kata_28 = cm.Round(kata_28 + dr_01("tb2_FC1_028"), 0, 1)
                    kata_29 = cm.Round(kata_29 + dr_01("tb2_FC1_029"), 0, 1)

                    ' No total ever reads another. Each kata_ value depends only on its own tb2
                    ' column across the rows read so far, so a group's columns can be changed
                    ' without affecting the others.
                    kata_31 += dr_01("tb2_FC1_031")
                    kata_32 += dr_01("tb2_FC1_032")
                    kata_33 = cm.Round(kata_33 + dr_01("tb2_FC1_033"), 0, 1)
                    kata_34 = cm.Round(kata_34 + dr_01("tb2_FC1_034"), 0, 1)
                    kata_35 = cm.Round(kata_35 + dr_01("tb2_FC1_035"), 0, 1)
                    kata_36 = cm.Round(kata_36 + dr_01("tb2_FC1_036"), 0, 1)
                    kata_37 = cm.Round(kata_37 + dr_01("tb2_FC1_037"), 0, 1)
                    kata_38 = cm.Round(kata_38 + dr_01("tb2_FC1_038"), 0, 1)
                    kata_39 = cm.Round(kata_39 + dr_01("tb2_FC1_039"), 0, 1)

                    kata_41 += dr_01("tb2_FC1_041")
                    kata_42 += dr_01("tb2_FC1_042")
                    kata_43 = cm.Round(kata_43 + dr_01("tb2_FC1_043"), 0, 1)
                    kata_44 = cm.Round(kata_44 + dr_01("tb2_FC1_044"), 0, 1)
                    kata_45 = cm.Round(kata_45 + dr_01("tb2_FC1_045"), 0, 1)
                    kata_46 = cm.Round(kata_46 + dr_01("tb2_FC1_046"), 0, 1)
                    kata_47 = cm.Round(kata_47 + dr_01("tb2_FC1_047"), 0, 1)
                    kata_48 = cm.Round(kata_48 + dr_01("tb2_FC1_048"), 0, 1)
                    kata_49 = cm.Round(kata_49 + dr_01("tb2_FC1_049"), 0, 1)

                    kata_51 += dr_01("tb2_FC1_051")
                    kata_52 += dr_01("tb2_FC1_052")
                    kata_53 = cm.Round(kata_53 + dr_01("tb2_FC1_053"), 0, 1)
                    kata_54 = cm.Round(kata_54 + dr_01("tb2_FC1_054"), 0, 1)
                    kata_55 = cm.Round(kata_55 + dr_01("tb2_FC1_055"), 0, 1)
                    kata_56 = cm.Round(kata_56 + dr_01("tb2_FC1_056"), 0, 1)
                    kata_57 = cm.Round(kata_57 + dr_01("tb2_FC1_057"), 0, 1)
                    kata_58 = cm.Round(kata_58 + dr_01("tb2_FC1_058"), 0, 1)
                    kata_59 = cm.Round(kata_59 + dr_01("tb2_FC1_059"), 0, 1)

                    kata_61 += dr_01("tb2_FC1_061")
                    kata_62 += dr_01("tb2_FC1_062")
                    kata_63 = cm.Round(kata_63 + dr_01("tb2_FC1_063"), 0, 1)
                    kata_64 = cm.Round(kata_64 + dr_01("tb2_FC1_064"), 0, 1)
                    kata_65 = cm.Round(kata_65 + dr_01("tb2_FC1_065"), 0, 1)
                    kata_66 = cm.Round(kata_66 + dr_01("tb2_FC1_066"), 0, 1)
                    kata_67 = cm.Round(kata_67 + dr_01("tb2_FC1_067"), 0, 1)
                    kata_68 = cm.Round(kata_68 + dr_01("tb2_FC1_068"), 0, 1)
                    kata_69 = cm.Round(kata_69 + dr_01("tb2_FC1_069"), 0, 1)

                    kata_71 += dr_01("tb2_FC1_071")
                    kata_72 += dr_01("tb2_FC1_072")
                    kata_73 = cm.Round(kata_73 + dr_01("tb2_FC1_073"), 0, 1)
                    kata_74 = cm.Round(kata_74 + dr_01("tb2_FC1_074"), 0, 1)
                    kata_75 = cm.Round(kata_75 + dr_01("tb2_FC1_075"), 0, 1)
                    kata_76 = cm.Round(kata_76 + dr_01("tb2_FC1_076"), 0, 1)
                    kata_77 = cm.Round(kata_77 + dr_01("tb2_FC1_077"), 0, 1)
                    kata_78 = cm.Round(kata_78 + dr_01("tb2_FC1_078"), 0, 1)
                    kata_79 = cm.Round(kata_79 + dr_01("tb2_FC1_079"), 0, 1)

                    kata_81 += dr_01("tb2_FC1_081")
                    kata_82 += dr_01("tb2_FC1_082")
                    kata_83 = cm.Round(kata_83 + dr_01("tb2_FC1_083"), 0, 1)
                    kata_84 = cm.Round(kata_84 + dr_01("tb2_FC1_084"), 0, 1)
                    kata_85 = cm.Round(kata_85 + dr_01("tb2_FC1_085"), 0, 1)
                    kata_86 = cm.Round(kata_86 + dr_01("tb2_FC1_086"), 0, 1)
                    kata_87 = cm.Round(kata_87 + dr_01("tb2_FC1_087"), 0, 1)
                    kata_88 = cm.Round(kata_88 + dr_01("tb2_FC1_088"), 0, 1)
                    kata_89 = cm.Round(kata_89 + dr_01("tb2_FC1_089"), 0, 1)

                    kata_91 += dr_01("tb2_FC1_091")
                    kata_92 += dr_01("tb2_FC1_092")
                    kata_93 = cm.Round(kata_93 + dr_01("tb2_FC1_093"), 0, 1)
                    kata_94 = cm.Round(kata_94 + dr_01("tb2_FC1_094"), 0, 1)
                    kata_95 = cm.Round(kata_95 + dr_01("tb2_FC1_095"), 0, 1)
                    kata_96 = cm.Round(kata_96 + dr_01("tb2_FC1_096"), 0, 1)
                    kata_97 = cm.Round(kata_97 + dr_01("tb2_FC1_097"), 0, 1)
                    kata_98 = cm.Round(kata_98 + dr_01("tb2_FC1_098"), 0, 1)
                    kata_99 = cm.Round(kata_99 + dr_01("tb2_FC1_099"), 0, 1)

                    ' Group 10 (101 to 109) follows the same split: 101 and 102 are summed
                    ' unrounded, and 103 to 109 are rounded at each step.
                    kata_101 += dr_01("tb2_FC1_101")
                    kata_102 += dr_01("tb2_FC1_102")
                    kata_103 = cm.Round(kata_103 + dr_01("tb2_FC1_103"), 0, 1)
                    kata_104 = cm.Round(kata_104 + dr_01("tb2_FC1_104"), 0, 1)
                    kata_105 = cm.Round(kata_105 + dr_01("tb2_FC1_105"), 0, 1)
                    kata_106 = cm.Round(kata_106 + dr_01("tb2_FC1_106"), 0, 1)
                    kata_107 = cm.Round(kata_107 + dr_01("tb2_FC1_107"), 0, 1)
                    kata_108 = cm.Round(kata_108 + dr_01("tb2_FC1_108"), 0, 1)
                    ' All 90 running totals, this row's figures included, are settled before the
                    ' UPDATE text below is built. Every SET value for this row therefore reflects
                    ' the same set of rows read.
                    kata_109 = cm.Round(kata_109 + dr_01("tb2_FC1_109"), 0, 1)

                    ''***********************************************************
                    ''更新処理（FC_01W)
                    ''***********************************************************

                    sql = "UPDATE FC_01W SET "
                    ' Decimals are turned into text by the current culture. The statement parses
                    ' only where that culture writes the decimal separator as a dot and uses no
                    ' grouping characters.
                    sql = sql & " FC1_011 =  " & kata_11
                    ' Each UPDATE sets 98 columns: the 90 running totals and the eight literal
                    ' columns FC1_020 to FC1_090. The unrounded x1 and x2 totals are written with
                    ' the full scale the Decimal carries, so 1.25 plus 1.25 is written as 2.50.
                    sql = sql & ",FC1_012 =  " & kata_12
                    sql = sql & ",FC1_013 =  " & kata_13
                    sql = sql & ",FC1_014 =  " & kata_14
                    sql = sql & ",FC1_015 =  " & kata_15
                    sql = sql & ",FC1_016 =  " & kata_16
                    sql = sql & ",FC1_017 =  " & kata_17
                    sql = sql & ",FC1_018 =  " & kata_18
                    sql = sql & ",FC1_019 =  " & kata_19
                    ' Each x0 column is not summed. It is overwritten with the literal in every
                    ' updated row, so any earlier value in FC_01W is lost.
                    sql = sql & ",FC1_020 =  ''"
                    sql = sql & ",FC1_021 =  " & kata_21
                    sql = sql & ",FC1_022 =  " & kata_22
                    sql = sql & ",FC1_023 =  " & kata_23
                    sql = sql & ",FC1_024 =  " & kata_24
                    sql = sql & ",FC1_025 =  " & kata_25
                    sql = sql & ",FC1_026 =  " & kata_26
                    sql = sql & ",FC1_027 =  " & kata_27
                    sql = sql & ",FC1_028 =  " & kata_28
                    sql = sql & ",FC1_029 =  " & kata_29
                    sql = sql & ",FC1_030 =  ''"
                    sql = sql & ",FC1_031 =  " & kata_31
                    sql = sql & ",FC1_032 =  " & kata_32
                    sql = sql & ",FC1_033 =  " & kata_33
                    sql = sql & ",FC1_034 =  " & kata_34
                    sql = sql & ",FC1_035 =  " & kata_35
                    sql = sql & ",FC1_036 =  " & kata_36
                    sql = sql & ",FC1_037 =  " & kata_37
                    sql = sql & ",FC1_038 =  " & kata_38
                    sql = sql & ",FC1_039 =  " & kata_39
                    sql = sql & ",FC1_040 =  ''"
                    sql = sql & ",FC1_041 =  " & kata_41
                    sql = sql & ",FC1_042 =  " & kata_42
                    sql = sql & ",FC1_043 =  " & kata_43
                    sql = sql & ",FC1_044 =  " & kata_44
                    sql = sql & ",FC1_045 =  " & kata_45
                    sql = sql & ",FC1_046 =  " & kata_46
                    sql = sql & ",FC1_047 =  " & kata_47
                    sql = sql & ",FC1_048 =  " & kata_48
                    sql = sql & ",FC1_049 =  " & kata_49
                    sql = sql & ",FC1_050 =  ''"
                    sql = sql & ",FC1_051 =  " & kata_51
                    sql = sql & ",FC1_052 =  " & kata_52
                    sql = sql & ",FC1_053 =  " & kata_53
                    sql = sql & ",FC1_054 =  " & kata_54
                    sql = sql & ",FC1_055 =  " & kata_55
                    sql = sql & ",FC1_056 =  " & kata_56
                    sql = sql & ",FC1_057 =  " & kata_57
                    sql = sql & ",FC1_058 =  " & kata_58
                    sql = sql & ",FC1_059 =  " & kata_59
                    sql = sql & ",FC1_060 =  ''"
                    sql = sql & ",FC1_061 =  " & kata_61
                    sql = sql & ",FC1_062 =  " & kata_62
                    sql = sql & ",FC1_063 =  " & kata_63
                    sql = sql & ",FC1_064 =  " & kata_64
                    sql = sql & ",FC1_065 =  " & kata_65
                    sql = sql & ",FC1_066 =  " & kata_66
                    sql = sql & ",FC1_067 =  " & kata_67
                    sql = sql & ",FC1_068 =  " & kata_68
                    sql = sql & ",FC1_069 =  " & kata_69
                    sql = sql & ",FC1_070 =  ''"
                    sql = sql & ",FC1_071 =  " & kata_71
                    sql = sql & ",FC1_072 =  " & kata_72
                    sql = sql & ",FC1_073 =  " & kata_73
                    sql = sql & ",FC1_074 =  " & kata_74
                    sql = sql & ",FC1_075 =  " & kata_75
                    sql = sql & ",FC1_076 =  " & kata_76
                    sql = sql & ",FC1_077 =  " & kata_77
                    sql = sql & ",FC1_078 =  " & kata_78
                    sql = sql & ",FC1_079 =  " & kata_79
                    sql = sql & ",FC1_080 =  ''"
                    sql = sql & ",FC1_081 =  " & kata_81
                    sql = sql & ",FC1_082 =  " & kata_82
                    sql = sql & ",FC1_083 =  " & kata_83
                    sql = sql & ",FC1_084 =  " & kata_84
                    sql = sql & ",FC1_085 =  " & kata_85
                    sql = sql & ",FC1_086 =  " & kata_86
                    sql = sql & ",FC1_087 =  " & kata_87
                    sql = sql & ",FC1_088 =  " & kata_88
                    sql = sql & ",FC1_089 =  " & kata_89
                    sql = sql & ",FC1_090 =  ''"
                    sql = sql & ",FC1_091 =  " & kata_91
                    sql = sql & ",FC1_092 =  " & kata_92
                    sql = sql & ",FC1_093 =  " & kata_93
                    sql = sql & ",FC1_094 =  " & kata_94
                    sql = sql & ",FC1_095 =  " & kata_95
                    sql = sql & ",FC1_096 =  " & kata_96
                    sql = sql & ",FC1_097 =  " & kata_97
                    sql = sql & ",FC1_098 =  " & kata_98
                    sql = sql & ",FC1_099 =  " & kata_99
                    ' No FC1_100 is written. Group 10 follows 099 directly, and unlike groups 1 to
                    ' 9 it has no x0 column set after it.
                    sql = sql & ",FC1_101 =  " & kata_101
                    sql = sql & ",FC1_102 =  " & kata_102
                    sql = sql & ",FC1_103 =  " & kata_103
                    sql = sql & ",FC1_104 =  " & kata_104
                    sql = sql & ",FC1_105 =  " & kata_105
                    sql = sql & ",FC1_106 =  " & kata_106
                    sql = sql & ",FC1_107 =  " & kata_107
                    sql = sql & ",FC1_108 =  " & kata_108
                    ' This is the last SET item and has no trailing comma. The WHERE clause is
                    ' appended next with its own leading space. Any new SET item needs a leading
                    ' comma like the others and must be added before the WHERE clause is appended.
                    sql = sql & ",FC1_109 =  " & kata_109

                    ' The target row is picked by the same five keys as the join, taken from tb1.
                    ' NENDO and TUKI are quoted, while TCD, HCD and DIV are inserted bare, so
                    ' those three must hold numbers for the statement to parse and to match.
                    sql += " where NENDO = '" & dr_01("tb1_NENDO") & "' and TUKI = '" & dr_01("tb1_TUKI") & "' and TCD = " & dr_01("tb1_TCD") & " and HCD = " & dr_01("tb1_HCD") & " And DIV = " & dr_01("tb1_DIV")

                    ' One UPDATE is issued per joined row, so an FC_01W row is written once for
                    ' each matching FC_01 row.
                    db.ExecuteSql(sql)
                End While

            End If

            ' Reached only when the query, the snapshot and every UPDATE ran without an exception.
            ret = True

        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' InnerException. Callers see failure only as this exception.
            Throw New Exception("F_01集2 " & ex.Message, ex)
        Finally
            ' The reader, once opened, is disposed on both the normal path and the error path.
            If dr_01 IsNot Nothing Then dr_01.Dispose()
        End Try

        ' The reader has already been disposed in Finally by the time this Return runs, so callers
        ' never hold it and do not need to close it.
        Return ret

    End Function

End Class
End Namespace
