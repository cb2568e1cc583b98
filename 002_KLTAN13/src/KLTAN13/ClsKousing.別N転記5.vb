' Rewrites the figure columns of matching 別表N rows, selected by the shared fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ plus the caller's 区分. For each row, Refer2 pulls values from N01_01,
' N01_05, N02_01, N03_01 and N04_01, matched on the row's TCD, HCD and TUKI, a DIV number and the
' same 区分. One UPDATE per row, keyed by PKSEQ, then writes them back. Four total columns hold sums
' of those values, and three text columns are carried over from the previous month's row. The
' shared fields are read, not passed, so they must hold the intended values before the call.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' gikbn1 picks which source groups are fetched. With 0 every group is read. With 4 the DIV 4
    ''' group of N03_01 and the N04_01 group are added to the base set. With any other value only
    ''' N02_01 DIV 2 to 4, N03_01 DIV 1 to 3 and N01_05 are read, and every other target column is
    ''' written as 0.
    ''' </summary>
    Public Function 別N転記5(gikbn1 As Integer) As Boolean
        ' Kept outside the Try so that Finally can dispose it even when the query itself fails.
        Dim dr As OdbcDataReader = Nothing   'Odbc用
        ' Becomes True only after every selected row has been updated.
        Dim FC_F As Boolean = False
        'SQL文の発行
        Dim SQL As String = "select "
        ' Every column written by the UPDATE below is also selected here, but the loop reads back
        ' only PKSEQ, TUKI, TCD and HCD.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N_2 as tb1_N_2"
        SQL += ",tb1.N_3 as tb1_N_3"
        SQL += ",tb1.N_4 as tb1_N_4"
        SQL += ",tb1.N_5 as tb1_N_5"
        SQL += ",tb1.N_12 as tb1_N_12"
        SQL += ",tb1.N_13 as tb1_N_13"
        SQL += ",tb1.N_14 as tb1_N_14"
        SQL += ",tb1.N_15 as tb1_N_15"
        SQL += ",tb1.N_22 as tb1_N_22"
        SQL += ",tb1.N_23 as tb1_N_23"
        SQL += ",tb1.N_24 as tb1_N_24"
        SQL += ",tb1.N_25 as tb1_N_25"
        SQL += ",tb1.N_32 as tb1_N_32"
        SQL += ",tb1.N_33 as tb1_N_33"
        SQL += ",tb1.N_34 as tb1_N_34"
        SQL += ",tb1.N_35 as tb1_N_35"
        SQL += ",tb1.N_42 as tb1_N_42"
        SQL += ",tb1.N_43 as tb1_N_43"
        SQL += ",tb1.N_44 as tb1_N_44"
        SQL += ",tb1.N_45 as tb1_N_45"
        SQL += ",tb1.N_61A as tb1_N_61A"
        SQL += ",tb1.N_62A as tb1_N_62A"
        SQL += ",tb1.N_63A as tb1_N_63A"
        SQL += ",tb1.N_64A as tb1_N_64A"
        SQL += ",tb1.N_102 as tb1_N_102"
        SQL += ",tb1.N_103 as tb1_N_103"
        SQL += ",tb1.N_104 as tb1_N_104"
        SQL += ",tb1.N_105 as tb1_N_105"
        SQL += ",tb1.N_52 as tb1_N_52"
        SQL += ",tb1.N_53 as tb1_N_53"
        SQL += ",tb1.N_54 as tb1_N_54"
        SQL += ",tb1.N_55 as tb1_N_55"
        SQL += ",tb1.N_62 as tb1_N_62"
        SQL += ",tb1.N_63 as tb1_N_63"
        SQL += ",tb1.N_64 as tb1_N_64"
        SQL += ",tb1.N_65 as tb1_N_65"
        SQL += ",tb1.N_41A as tb1_N_41A"
        SQL += ",tb1.N_42A as tb1_N_42A"
        SQL += ",tb1.N_43A as tb1_N_43A"
        SQL += ",tb1.N_44A as tb1_N_44A"
        SQL += ",tb1.N_45A as tb1_N_45A"
        SQL += ",tb1.N_46A as tb1_N_46A"
        SQL += ",tb1.N_47A as tb1_N_47A"
        SQL += ",tb1.N_48A as tb1_N_48A"
        SQL += ",tb1.N_82 as tb1_N_82"
        SQL += ",tb1.N_83 as tb1_N_83"
        SQL += ",tb1.N_84 as tb1_N_84"
        SQL += ",tb1.N_85 as tb1_N_85"
        SQL += ",tb1.N_91A as tb1_N_91A"
        SQL += ",tb1.N_92A as tb1_N_92A"
        SQL += ",tb1.N_93A as tb1_N_93A"
        SQL += ",tb1.N_94A as tb1_N_94A"
        SQL += ",tb1.N_901 as tb1_N_901"
        SQL += ",tb1.N_902 as tb1_N_902"
        SQL += ",tb1.N_903 as tb1_N_903"
        SQL += " from 別表N as tb1"
        ' The code values come from shared fields rather than parameters, so every row in the
        ' result shares the same TCD and HCD.
        SQL += "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        SQL += "   and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' TUKI is compared as quoted text made from the month value, while TCD, HCD and 区分 are
        ' compared as bare numbers.
        SQL += "   and   tb1.TUKI =  '" & CStr(gﾈﾝｹﾞﾂ) & "'"
        SQL += "   and   tb1.区分 =  " & gikbn1.ToString

        Try
            ' The reader stays open for the whole loop, while each UPDATE is sent through
            ' db.ExecuteSql on the same db object.
            dr = db.ExecuteSql2(SQL)

            ' With no matching rows nothing is updated, yet FC_F still becomes True.
            If dr.HasRows Then
                While (dr.Read)

                    ' These three keys are reused in every Refer2 condition below, so each row
                    ' draws its own source values.
                    Dim W_TUKI As Date = dr("tb1_TUKI")  '月
                    Dim W_TCD As Decimal = dr("tb1_TCD")
                    Dim W_HCD As Decimal = dr("tb1_HCD")

                    ' If evaluates only the chosen branch, so when gikbn1 is not 0 Refer2 is not
                    ' called and the value is simply 0. The DIV 1 group of N02_01 supplies only
                    ' three columns (192 to 194).
                    Dim set10 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0)  'N02_01
                    Dim set11 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0)  'N02_01
                    Dim set12 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0)  'N02_01

                    ' Holds the fourth slot of the DIV 1 group of N02_01, which is never fetched,
                    ' so N_5 is always written as 0 and adds nothing to N_94A.
                    Dim set14 As Decimal = 0

                    ' The DIV 2 to 4 groups of N02_01 are read for every gikbn1. In each group the
                    ' 192, 193, 194 and 195 columns feed the N_91A, N_92A, N_93A and N_94A totals
                    ' in that order.
                    Dim set20 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set21 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set22 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set23 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01

                    Dim set30 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set31 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set32 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set33 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01

                    Dim set40 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set41 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set42 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01
                    Dim set43 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", "") 'N02_01

                    ' N03_01 DIV 1 to 3 is also unconditional, and the same pattern repeats with
                    ' the NN3_ columns.
                    Dim set60 As Decimal = Refer2("N03_01", "NN3_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set61 As Decimal = Refer2("N03_01", "NN3_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set62 As Decimal = Refer2("N03_01", "NN3_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set63 As Decimal = Refer2("N03_01", "NN3_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01

                    Dim set70 As Decimal = Refer2("N03_01", "NN3_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set71 As Decimal = Refer2("N03_01", "NN3_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set72 As Decimal = Refer2("N03_01", "NN3_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set73 As Decimal = Refer2("N03_01", "NN3_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 2 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01

                    Dim set80 As Decimal = Refer2("N03_01", "NN3_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set81 As Decimal = Refer2("N03_01", "NN3_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set82 As Decimal = Refer2("N03_01", "NN3_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01
                    Dim set83 As Decimal = Refer2("N03_01", "NN3_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", "") 'N03_01

                    ' Fetched only for 区分 0 or 4. Each gikbn1 comparison is a plain Integer test,
                    ' so Or evaluating both sides changes nothing.
                    Dim set90 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N03_01
                    Dim set91 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N03_01
                    Dim set92 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N03_01
                    Dim set93 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N03_01

                    ' The N04_01 group uses DIV 1 and, like the block above, is fetched only for
                    ' 区分 0 or 4.
                    Dim set110 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N04_01
                    Dim set111 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N04_01
                    Dim set112 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N04_01
                    Dim set113 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 1 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N04_01
                    ' N01_01 is read only for 区分 0. Its DIV 3 values land in N_41A to N_44A.
                    Dim set10_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set11_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set12_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set13_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 3 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    ' Same N01_01 columns with DIV 4, landing in N_45A to N_48A.
                    Dim set14_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_192", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set15_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_193", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set16_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_194", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    Dim set17_12 As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_195", "TCD = " & W_TCD & " And " & "HCD = " & W_HCD & " And " & "TUKI = '" & W_TUKI & "' And " & "DIV = 4 And " & "区分 = '" & gikbn1 & "'", ""), 0) 'N01_01
                    ' The N01_05 condition has no DIV term and uses the 50x columns. These four
                    ' values are always fetched and also feed the totals.
                    Dim set117 As Decimal = Refer2("N01_05", "NN1_502", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & "" & " And " & "TUKI = '" & W_TUKI & "'" & " And " & "区分 = '" & gikbn1 & "'", "") 'N01_05
                    Dim set118 As Decimal = Refer2("N01_05", "NN1_503", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & "" & " And " & "TUKI = '" & W_TUKI & "'" & " And " & "区分 = '" & gikbn1 & "'", "") 'N01_05
                    Dim set119 As Decimal = Refer2("N01_05", "NN1_504", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & "" & " And " & "TUKI = '" & W_TUKI & "'" & " And " & "区分 = '" & gikbn1 & "'", "") 'N01_05
                    Dim set120 As Decimal = Refer2("N01_05", "NN1_505", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & "" & " And " & "TUKI = '" & W_TUKI & "'" & " And " & "区分 = '" & gikbn1 & "'", "") 'N01_05

                    '　UPDATE文の作成
                    SQL = "UPDATE 別表N SET "
                    ' The SET list maps each fetched value to one column. Values are concatenated
                    ' as text, so the numbers are formatted by the string conversion of Decimal.
                    SQL += " N_2 =  " & set10
                    SQL += ",N_3 =  " & set11
                    SQL += ",N_4 =  " & set12
                    SQL += ",N_5 =  " & set14
                    SQL += ",N_12 =  " & set20
                    SQL += ",N_13 =  " & set21
                    SQL += ",N_14 =  " & set22
                    SQL += ",N_15 =  " & set23
                    SQL += ",N_22 =  " & set30
                    SQL += ",N_23 =  " & set31
                    SQL += ",N_24 =  " & set32
                    SQL += ",N_25 =  " & set33
                    SQL += ",N_32 =  " & set40
                    SQL += ",N_33 =  " & set41
                    SQL += ",N_34 =  " & set42
                    SQL += ",N_35 =  " & set43
                    SQL += ",N_42 =  " & set60
                    SQL += ",N_43 =  " & set61
                    SQL += ",N_44 =  " & set62
                    SQL += ",N_45 =  " & set63
                    SQL += ",N_61A =  " & set70
                    SQL += ",N_62A =  " & set71
                    SQL += ",N_63A =  " & set72
                    SQL += ",N_64A =  " & set73
                    SQL += ",N_102 =  " & set80
                    SQL += ",N_103 =  " & set81
                    SQL += ",N_104 =  " & set82
                    SQL += ",N_105 =  " & set83
                    SQL += ",N_52 =  " & set90
                    SQL += ",N_53 =  " & set91
                    SQL += ",N_54 =  " & set92
                    SQL += ",N_55 =  " & set93
                    SQL += ",N_62 =  " & set110
                    SQL += ",N_63 =  " & set111
                    SQL += ",N_64 =  " & set112
                    SQL += ",N_65 =  " & set113
                    SQL += ",N_41A =  " & set10_12
                    SQL += ",N_42A =  " & set11_12
                    SQL += ",N_43A =  " & set12_12
                    SQL += ",N_44A =  " & set13_12
                    SQL += ",N_45A =  " & set14_12
                    SQL += ",N_46A =  " & set15_12
                    SQL += ",N_47A =  " & set16_12
                    SQL += ",N_48A =  " & set17_12
                    SQL += ",N_82 =  " & set117
                    SQL += ",N_83 =  " & set118
                    SQL += ",N_84 =  " & set119
                    SQL += ",N_85 =  " & set120
                    ' Each total adds one value from every group. For example, with gikbn1 = 2
                    ' every conditional term is 0, so N_91A = set20 + set30 + set40 + set60 +
                    ' set70 + set80 + set117. If those are 1, 2, 3, 4, 5, 6 and 7, it is written
                    ' as 28.
                    SQL += ",N_91A =  " & (set10 + set20 + set30 + set40 + set60 + set70 + set80 + set90 + set110 + set10_12 + set14_12 + set117)
                    SQL += ",N_92A =  " & (set11 + set21 + set31 + set41 + set61 + set71 + set81 + set91 + set111 + set11_12 + set15_12 + set118)
                    SQL += ",N_93A =  " & (set12 + set22 + set32 + set42 + set62 + set72 + set82 + set92 + set112 + set12_12 + set16_12 + set119)
                    ' The fourth total takes set14 (always 0) for the N02_01 DIV 1 group and
                    ' set13_12 and set17_12 for the N01_01 groups, keeping the column order
                    ' consistent with the other totals.
                    SQL += ",N_94A =  " & (set14 + set23 + set33 + set43 + set63 + set73 + set83 + set93 + set113 + set13_12 + set17_12 + set120)
                    ' Characters 5 and 6 of the yyyyMMdd text are the month. In June the note is
                    ' written as empty and last month's row is not read. In any other month it is
                    ' copied from the row one month earlier for the same TCD, HCD and 区分. DateAdd goes
                    ' back across a year boundary, so January reads December.
                    SQL += ",N_901 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_901", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & " And 区分 = " & gikbn1 & " And " & "TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' Same month rule and lookup as N_901, applied to N_902. The row read has TUKI
                    ' one month before the rows selected above, so updates made by this loop do
                    ' not alter it.
                    SQL += ",N_902 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_902", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & " And 区分 = " & gikbn1 & " And " & "TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' Same rule for N_903. SqlLiteral wraps each carried-over text before it is
                    ' placed between the quotes.
                    SQL += ",N_903 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_903", "TCD = " & W_TCD & "" & " And " & "HCD = " & W_HCD & " And 区分 = " & gikbn1 & " And " & "TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' PKSEQ limits each UPDATE to the row currently read. Without it every 別表N row
                    ' would receive this row's values.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Runs inside the read loop, so the rows already processed stay updated if a
                    ' later row throws.
                    db.ExecuteSql(SQL)

                End While
            End If
            ' Reached only when the query and every UPDATE completed without an exception.
            FC_F = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the caller sees which step failed.
            Throw New Exception("別N転記5" & " " & ex.Message, ex)
        Finally
            ' dr is still Nothing when ExecuteSql2 threw before returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try
        ' Every failure is rethrown above, so a value returned from here is always True.
        Return FC_F
    End Function

End Class
End Namespace
