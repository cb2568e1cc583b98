' Recomputes derived and total columns for the CC_01 rows that match one key combination, and
' writes them back one row at a time. Callers set the public fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
' and gﾈﾝｹﾞﾂ, then call C_01更新2. That method adds its argument to those fields to form the WHERE
' clause, reads the matching rows through the late-bound db object and issues one UPDATE per row,
' keyed by PKSEQ. Within a row, nine column groups (CC_011–019, CC_021–029 and so on up to
' CC_091–099) are normalised through cm.Round and then summed position by position into
' CC_101–CC_109. Both cm and db must refer to objects when the method runs, or its first call on
' them throws.
Imports System.Web
Imports System.Data.Odbc
Imports System.io

Namespace KLTAN13
Partial Public Class ClsKousing
    ''' <summary>
    ''' Helper whose Round method is applied as Round(value, 0, 1) to nearly every figure written
    ''' back, so a change to its behaviour changes every stored value this method rewrites.
    ''' </summary>
    Dim cm As ClsCommon
    ''' <summary>
    ''' Typed as Object, so ExecuteSql2 and ExecuteSql are bound at run time. A missing method or an
    ''' unexpected return type surfaces only as a run-time exception, which C_01更新2 wraps and
    ''' rethrows.
    ''' </summary>
    Dim db As Object

#Region "共通変数"
    ''' <summary>
    ''' Matched against TCD in the row filter and inserted into the SQL as an unquoted number.
    ''' </summary>
    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Matched against HCD, also inserted as an unquoted number.
    ''' </summary>
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Matched against TUKI. The Date is concatenated inside single quotes using VB's implicit
    ''' Date-to-String conversion, so its text form follows the current culture setting.
    ''' </summary>
    Public gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' C_01更新2 does not read this field. Its parameter of the same name hides the field inside the
    ''' method, so only the argument passed there decides the 区分 filter.
    ''' </summary>
    Public gikbn1 As Integer 'ADD 2020/10/20 ｷﾞｬｯﾌﾟ対応。
#End Region

#Region "設備資金 情報画面_更新メソッド"
    ''-------------------------------------------------------------------------------
    ''　メンテナンス用　各項目の合計を自動計算する
    ''　　　　　　   2020/11/10  Ver.2  ADD
    ''-------------------------------------------------------------------------------
    Public Function C_01更新2(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim cdr01 As OdbcDataReader = Nothing
        ' This False is never what a caller sees. Every failure leaves through the Throw in the
        ' Catch block, so a call ends with True or an exception. An empty selection still returns
        ' True with nothing updated.
        C_01更新2 = False

        Dim SelectSq As String
        ' Fetches the key columns, DIV and every CC_ column from 011 to 109 except CC_100. Only
        ' some of them are read back in the loop.
        SelectSq = "select "
        SelectSq = SelectSq & " tb1.PKSEQ as tb1_PKSEQ"
        SelectSq = SelectSq & ",tb1.NENDO as tb1_NENDO"
        SelectSq = SelectSq & ",tb1.TUKI as tb1_TUKI"
        SelectSq = SelectSq & ",tb1.TCD as tb1_TCD"
        SelectSq = SelectSq & ",tb1.HCD as tb1_HCD"
        SelectSq = SelectSq & ",tb1.DIV as tb1_DIV"
        SelectSq = SelectSq & ",tb1.CHKKEY as tb1_CHKKEY"
        SelectSq = SelectSq & ",tb1.帳票区分 as tb1_帳票区分"
        SelectSq = SelectSq & ",tb1.CC_011 as tb1_CC_011"
        SelectSq = SelectSq & ",tb1.CC_012 as tb1_CC_012"
        SelectSq = SelectSq & ",tb1.CC_013 as tb1_CC_013"
        SelectSq = SelectSq & ",tb1.CC_014 as tb1_CC_014"
        SelectSq = SelectSq & ",tb1.CC_015 as tb1_CC_015"
        SelectSq = SelectSq & ",tb1.CC_016 as tb1_CC_016"
        SelectSq = SelectSq & ",tb1.CC_017 as tb1_CC_017"
        SelectSq = SelectSq & ",tb1.CC_018 as tb1_CC_018"
        SelectSq = SelectSq & ",tb1.CC_019 as tb1_CC_019"
        SelectSq = SelectSq & ",tb1.CC_020 as tb1_CC_020"
        SelectSq = SelectSq & ",tb1.CC_021 as tb1_CC_021"
        SelectSq = SelectSq & ",tb1.CC_022 as tb1_CC_022"
        SelectSq = SelectSq & ",tb1.CC_023 as tb1_CC_023"
        SelectSq = SelectSq & ",tb1.CC_024 as tb1_CC_024"
        SelectSq = SelectSq & ",tb1.CC_025 as tb1_CC_025"
        SelectSq = SelectSq & ",tb1.CC_026 as tb1_CC_026"
        SelectSq = SelectSq & ",tb1.CC_027 as tb1_CC_027"
        SelectSq = SelectSq & ",tb1.CC_028 as tb1_CC_028"
        SelectSq = SelectSq & ",tb1.CC_029 as tb1_CC_029"
        SelectSq = SelectSq & ",tb1.CC_030 as tb1_CC_030"
        SelectSq = SelectSq & ",tb1.CC_031 as tb1_CC_031"
        SelectSq = SelectSq & ",tb1.CC_032 as tb1_CC_032"
        SelectSq = SelectSq & ",tb1.CC_033 as tb1_CC_033"
        SelectSq = SelectSq & ",tb1.CC_034 as tb1_CC_034"
        SelectSq = SelectSq & ",tb1.CC_035 as tb1_CC_035"
        SelectSq = SelectSq & ",tb1.CC_036 as tb1_CC_036"
        SelectSq = SelectSq & ",tb1.CC_037 as tb1_CC_037"
        SelectSq = SelectSq & ",tb1.CC_038 as tb1_CC_038"
        SelectSq = SelectSq & ",tb1.CC_039 as tb1_CC_039"
        SelectSq = SelectSq & ",tb1.CC_040 as tb1_CC_040"
        SelectSq = SelectSq & ",tb1.CC_041 as tb1_CC_041"
        SelectSq = SelectSq & ",tb1.CC_042 as tb1_CC_042"
        SelectSq = SelectSq & ",tb1.CC_043 as tb1_CC_043"
        SelectSq = SelectSq & ",tb1.CC_044 as tb1_CC_044"
        SelectSq = SelectSq & ",tb1.CC_045 as tb1_CC_045"
        SelectSq = SelectSq & ",tb1.CC_046 as tb1_CC_046"
        SelectSq = SelectSq & ",tb1.CC_047 as tb1_CC_047"
        SelectSq = SelectSq & ",tb1.CC_048 as tb1_CC_048"
        SelectSq = SelectSq & ",tb1.CC_049 as tb1_CC_049"
        SelectSq = SelectSq & ",tb1.CC_050 as tb1_CC_050"
        SelectSq = SelectSq & ",tb1.CC_051 as tb1_CC_051"
        SelectSq = SelectSq & ",tb1.CC_052 as tb1_CC_052"
        SelectSq = SelectSq & ",tb1.CC_053 as tb1_CC_053"
        SelectSq = SelectSq & ",tb1.CC_054 as tb1_CC_054"
        SelectSq = SelectSq & ",tb1.CC_055 as tb1_CC_055"
        SelectSq = SelectSq & ",tb1.CC_056 as tb1_CC_056"
        SelectSq = SelectSq & ",tb1.CC_057 as tb1_CC_057"
        SelectSq = SelectSq & ",tb1.CC_058 as tb1_CC_058"
        SelectSq = SelectSq & ",tb1.CC_059 as tb1_CC_059"
        SelectSq = SelectSq & ",tb1.CC_060 as tb1_CC_060"
        SelectSq = SelectSq & ",tb1.CC_061 as tb1_CC_061"
        SelectSq = SelectSq & ",tb1.CC_062 as tb1_CC_062"
        SelectSq = SelectSq & ",tb1.CC_063 as tb1_CC_063"
        SelectSq = SelectSq & ",tb1.CC_064 as tb1_CC_064"
        SelectSq = SelectSq & ",tb1.CC_065 as tb1_CC_065"
        SelectSq = SelectSq & ",tb1.CC_066 as tb1_CC_066"
        SelectSq = SelectSq & ",tb1.CC_067 as tb1_CC_067"
        SelectSq = SelectSq & ",tb1.CC_068 as tb1_CC_068"
        SelectSq = SelectSq & ",tb1.CC_069 as tb1_CC_069"
        SelectSq = SelectSq & ",tb1.CC_070 as tb1_CC_070"
        SelectSq = SelectSq & ",tb1.CC_071 as tb1_CC_071"
        SelectSq = SelectSq & ",tb1.CC_072 as tb1_CC_072"
        SelectSq = SelectSq & ",tb1.CC_073 as tb1_CC_073"
        SelectSq = SelectSq & ",tb1.CC_074 as tb1_CC_074"
        SelectSq = SelectSq & ",tb1.CC_075 as tb1_CC_075"
        SelectSq = SelectSq & ",tb1.CC_076 as tb1_CC_076"
        SelectSq = SelectSq & ",tb1.CC_077 as tb1_CC_077"
        SelectSq = SelectSq & ",tb1.CC_078 as tb1_CC_078"
        SelectSq = SelectSq & ",tb1.CC_079 as tb1_CC_079"
        SelectSq = SelectSq & ",tb1.CC_080 as tb1_CC_080"
        SelectSq = SelectSq & ",tb1.CC_081 as tb1_CC_081"
        SelectSq = SelectSq & ",tb1.CC_082 as tb1_CC_082"
        SelectSq = SelectSq & ",tb1.CC_083 as tb1_CC_083"
        SelectSq = SelectSq & ",tb1.CC_084 as tb1_CC_084"
        SelectSq = SelectSq & ",tb1.CC_085 as tb1_CC_085"
        SelectSq = SelectSq & ",tb1.CC_086 as tb1_CC_086"
        SelectSq = SelectSq & ",tb1.CC_087 as tb1_CC_087"
        SelectSq = SelectSq & ",tb1.CC_088 as tb1_CC_088"
        SelectSq = SelectSq & ",tb1.CC_089 as tb1_CC_089"
        SelectSq = SelectSq & ",tb1.CC_090 as tb1_CC_090"
        SelectSq = SelectSq & ",tb1.CC_091 as tb1_CC_091"
        SelectSq = SelectSq & ",tb1.CC_092 as tb1_CC_092"
        SelectSq = SelectSq & ",tb1.CC_093 as tb1_CC_093"
        SelectSq = SelectSq & ",tb1.CC_094 as tb1_CC_094"
        SelectSq = SelectSq & ",tb1.CC_095 as tb1_CC_095"
        SelectSq = SelectSq & ",tb1.CC_096 as tb1_CC_096"
        SelectSq = SelectSq & ",tb1.CC_097 as tb1_CC_097"
        SelectSq = SelectSq & ",tb1.CC_098 as tb1_CC_098"
        SelectSq = SelectSq & ",tb1.CC_099 as tb1_CC_099"
        SelectSq = SelectSq & ",tb1.CC_101 as tb1_CC_101"
        SelectSq = SelectSq & ",tb1.CC_102 as tb1_CC_102"
        SelectSq = SelectSq & ",tb1.CC_103 as tb1_CC_103"
        SelectSq = SelectSq & ",tb1.CC_104 as tb1_CC_104"
        SelectSq = SelectSq & ",tb1.CC_105 as tb1_CC_105"
        SelectSq = SelectSq & ",tb1.CC_106 as tb1_CC_106"
        SelectSq = SelectSq & ",tb1.CC_107 as tb1_CC_107"
        SelectSq = SelectSq & ",tb1.CC_108 as tb1_CC_108"
        SelectSq = SelectSq & ",tb1.CC_109 as tb1_CC_109"
        SelectSq = SelectSq & ",tb1.SEL as tb1_SEL"
        SelectSq = SelectSq & ",tb1.CDATE as tb1_CDATE"
        SelectSq = SelectSq & " from CC_01 as tb1"
        ' All three public fields and the argument narrow the selection. Rows of other 区分 values
        ' with the same TCD, HCD and TUKI are left as they are.
        SelectSq = SelectSq & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        SelectSq = SelectSq & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        SelectSq = SelectSq & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        'UPD 2020/10/20 ｷﾞｬｯﾌﾟ対応。入力された区分の行のみを更新する。2020/10/20
        SelectSq = SelectSq & "  and  tb1.区分 =  " & gikbn1.ToString

        Try
            ' The late-bound result is assigned to an OdbcDataReader. If ExecuteSql2 returns any
            ' other type, the assignment fails at run time and lands in the Catch.
            cdr01 = db.ExecuteSql2(SelectSq)
            ' With no matching row the loop is skipped and the method still reports success.
            If cdr01.HasRows Then
                ' Each row's UPDATE is built only from that row's values and is sent before the
                ' next Read. If row n throws, rows 1 to n-1 stay updated, because this method
                ' opens no transaction.
                While cdr01.Read
                    Dim UpdateSq As String

                    ' DIV picks the formula for CC_014 below. A DBNull in this column, or in any
                    ' column read into a Decimal, throws InvalidCastException and aborts the whole
                    ' call.
                    Dim d As Decimal = cdr01!tb1_DIV                '区分

                    ' Columns x1 and x2 of each group are read without rounding and are never
                    ' written back. They only feed the CC_101 and CC_102 totals.
                    Dim dcm11 As Decimal = cdr01!tb1_CC_011
                    Dim dcm12 As Decimal = cdr01!tb1_CC_012
                    ' Columns x3, x5, x6, x8 and x9 are rounded on read and written back rounded.
                    ' A run therefore rewrites stored values to the cm.Round result even when
                    ' nothing else changes.
                    Dim dcm13 As Decimal = cm.Round(cdr01!tb1_CC_013, 0, 1)
                    Dim dcm15 As Decimal = cm.Round(cdr01!tb1_CC_015, 0, 1)
                    Dim dcm16 As Decimal = cm.Round(cdr01!tb1_CC_016, 0, 1)
                    Dim dcm18 As Decimal = cm.Round(cdr01!tb1_CC_018, 0, 1)
                    Dim dcm19 As Decimal = cm.Round(cdr01!tb1_CC_019, 0, 1)

                    Dim dcm21 As Decimal = cdr01!tb1_CC_021
                    Dim dcm22 As Decimal = cdr01!tb1_CC_022
                    Dim dcm23 As Decimal = cm.Round(cdr01!tb1_CC_023, 0, 1)
                    ' Groups 2 to 9 follow the group 1 pattern, except that their x4 column is
                    ' read and rounded as stored rather than recalculated.
                    Dim dcm24 As Decimal = cm.Round(cdr01!tb1_CC_024, 0, 1)
                    Dim dcm25 As Decimal = cm.Round(cdr01!tb1_CC_025, 0, 1)
                    Dim dcm26 As Decimal = cm.Round(cdr01!tb1_CC_026, 0, 1)
                    Dim dcm28 As Decimal = cm.Round(cdr01!tb1_CC_028, 0, 1)
                    Dim dcm29 As Decimal = cm.Round(cdr01!tb1_CC_029, 0, 1)

                    Dim dcm31 As Decimal = cdr01!tb1_CC_031
                    Dim dcm32 As Decimal = cdr01!tb1_CC_032
                    Dim dcm33 As Decimal = cm.Round(cdr01!tb1_CC_033, 0, 1)
                    Dim dcm34 As Decimal = cm.Round(cdr01!tb1_CC_034, 0, 1)
                    Dim dcm35 As Decimal = cm.Round(cdr01!tb1_CC_035, 0, 1)
                    Dim dcm36 As Decimal = cm.Round(cdr01!tb1_CC_036, 0, 1)
                    Dim dcm38 As Decimal = cm.Round(cdr01!tb1_CC_038, 0, 1)
                    Dim dcm39 As Decimal = cm.Round(cdr01!tb1_CC_039, 0, 1)

                    Dim dcm41 As Decimal = cdr01!tb1_CC_041
                    Dim dcm42 As Decimal = cdr01!tb1_CC_042
                    Dim dcm43 As Decimal = cm.Round(cdr01!tb1_CC_043, 0, 1)
                    Dim dcm44 As Decimal = cm.Round(cdr01!tb1_CC_044, 0, 1)
                    Dim dcm45 As Decimal = cm.Round(cdr01!tb1_CC_045, 0, 1)
                    Dim dcm46 As Decimal = cm.Round(cdr01!tb1_CC_046, 0, 1)
                    Dim dcm48 As Decimal = cm.Round(cdr01!tb1_CC_048, 0, 1)
                    Dim dcm49 As Decimal = cm.Round(cdr01!tb1_CC_049, 0, 1)

                    Dim dcm51 As Decimal = cdr01!tb1_CC_051
                    Dim dcm52 As Decimal = cdr01!tb1_CC_052
                    Dim dcm53 As Decimal = cm.Round(cdr01!tb1_CC_053, 0, 1)
                    Dim dcm54 As Decimal = cm.Round(cdr01!tb1_CC_054, 0, 1)
                    Dim dcm55 As Decimal = cm.Round(cdr01!tb1_CC_055, 0, 1)
                    Dim dcm56 As Decimal = cm.Round(cdr01!tb1_CC_056, 0, 1)
                    Dim dcm58 As Decimal = cm.Round(cdr01!tb1_CC_058, 0, 1)
                    Dim dcm59 As Decimal = cm.Round(cdr01!tb1_CC_059, 0, 1)

                    Dim dcm61 As Decimal = cdr01!tb1_CC_061
                    Dim dcm62 As Decimal = cdr01!tb1_CC_062
                    Dim dcm63 As Decimal = cm.Round(cdr01!tb1_CC_063, 0, 1)
                    Dim dcm64 As Decimal = cm.Round(cdr01!tb1_CC_064, 0, 1)
                    Dim dcm65 As Decimal = cm.Round(cdr01!tb1_CC_065, 0, 1)
                    Dim dcm66 As Decimal = cm.Round(cdr01!tb1_CC_066, 0, 1)
                    Dim dcm68 As Decimal = cm.Round(cdr01!tb1_CC_068, 0, 1)
                    Dim dcm69 As Decimal = cm.Round(cdr01!tb1_CC_069, 0, 1)

                    Dim dcm71 As Decimal = cdr01!tb1_CC_071
                    Dim dcm72 As Decimal = cdr01!tb1_CC_072
                    Dim dcm73 As Decimal = cm.Round(cdr01!tb1_CC_073, 0, 1)
                    Dim dcm74 As Decimal = cm.Round(cdr01!tb1_CC_074, 0, 1)
                    Dim dcm75 As Decimal = cm.Round(cdr01!tb1_CC_075, 0, 1)
                    Dim dcm76 As Decimal = cm.Round(cdr01!tb1_CC_076, 0, 1)
                    Dim dcm78 As Decimal = cm.Round(cdr01!tb1_CC_078, 0, 1)
                    Dim dcm79 As Decimal = cm.Round(cdr01!tb1_CC_079, 0, 1)

                    Dim dcm81 As Decimal = cdr01!tb1_CC_081
                    Dim dcm82 As Decimal = cdr01!tb1_CC_082
                    Dim dcm83 As Decimal = cm.Round(cdr01!tb1_CC_083, 0, 1)
                    Dim dcm84 As Decimal = cm.Round(cdr01!tb1_CC_084, 0, 1)
                    Dim dcm85 As Decimal = cm.Round(cdr01!tb1_CC_085, 0, 1)
                    Dim dcm86 As Decimal = cm.Round(cdr01!tb1_CC_086, 0, 1)
                    Dim dcm88 As Decimal = cm.Round(cdr01!tb1_CC_088, 0, 1)
                    Dim dcm89 As Decimal = cm.Round(cdr01!tb1_CC_089, 0, 1)

                    Dim dcm91 As Decimal = cdr01!tb1_CC_091
                    Dim dcm92 As Decimal = cdr01!tb1_CC_092
                    Dim dcm93 As Decimal = cm.Round(cdr01!tb1_CC_093, 0, 1)
                    Dim dcm94 As Decimal = cm.Round(cdr01!tb1_CC_094, 0, 1)
                    Dim dcm95 As Decimal = cm.Round(cdr01!tb1_CC_095, 0, 1)
                    Dim dcm96 As Decimal = cm.Round(cdr01!tb1_CC_096, 0, 1)
                    Dim dcm98 As Decimal = cm.Round(cdr01!tb1_CC_098, 0, 1)
                    Dim dcm99 As Decimal = cm.Round(cdr01!tb1_CC_099, 0, 1)

                    ' Only group 1 has its x4 column derived. A DIV of 6 or less takes the sum
                    ' branch and anything larger takes the difference. For example, DIV 3 with
                    ' CC_018 100 and CC_019 20 gives 120, while DIV 7 with CC_013 500 and CC_018
                    ' 100 gives 400.
                    Dim dcm14 As Decimal = cm.Round(If(d <= 6, dcm18 + dcm19, dcm13 - dcm18), 0, 1)

                    '----[更新]----------------------------------------------------------
                    '---------------------------------------------------------------------
                    UpdateSq = "UPDATE CC_01 SET "
                    ' The SET list covers columns x3 through x9 of every group. Columns x1 and x2
                    ' keep their stored values in the table.
                    UpdateSq = UpdateSq & " CC_013 =  " & dcm13
                    ' Apart from rounding and the zeroed x7 columns, CC_014 is the only group
                    ' column whose written value can differ from what was read.
                    UpdateSq = UpdateSq & ",CC_014 =  " & dcm14
                    UpdateSq = UpdateSq & ",CC_015 =  " & dcm15
                    UpdateSq = UpdateSq & ",CC_016 =  " & dcm16

                    ' Each group's x7 column is overwritten with 0 on every run and its stored
                    ' value is discarded. CC_107 in the totals is treated the same way.
                    UpdateSq = UpdateSq & ",CC_017 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    ' x8 and x9 feed both the CC_014 sum branch for group 1 and the CC_108 and
                    ' CC_109 totals.
                    UpdateSq = UpdateSq & ",CC_018 =  " & dcm18 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_019 =  " & dcm19

                    UpdateSq = UpdateSq & ",CC_023 =  " & dcm23
                    UpdateSq = UpdateSq & ",CC_024 =  " & dcm24
                    UpdateSq = UpdateSq & ",CC_025 =  " & dcm25
                    UpdateSq = UpdateSq & ",CC_026 =  " & dcm26

                    UpdateSq = UpdateSq & ",CC_027 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_028 =  " & dcm28 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_029 =  " & dcm29

                    UpdateSq = UpdateSq & ",CC_033 =  " & dcm33
                    UpdateSq = UpdateSq & ",CC_034 =  " & dcm34
                    UpdateSq = UpdateSq & ",CC_035 =  " & dcm35
                    UpdateSq = UpdateSq & ",CC_036 =  " & dcm36

                    UpdateSq = UpdateSq & ",CC_037 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_038 =  " & dcm38 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_039 =  " & dcm39

                    UpdateSq = UpdateSq & ",CC_043 =  " & dcm43
                    UpdateSq = UpdateSq & ",CC_044 =  " & dcm44
                    UpdateSq = UpdateSq & ",CC_045 =  " & dcm45
                    UpdateSq = UpdateSq & ",CC_046 =  " & dcm46

                    UpdateSq = UpdateSq & ",CC_047 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_048 =  " & dcm48 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_049 =  " & dcm49

                    UpdateSq = UpdateSq & ",CC_053 =  " & dcm53
                    UpdateSq = UpdateSq & ",CC_054 =  " & dcm54
                    UpdateSq = UpdateSq & ",CC_055 =  " & dcm55
                    UpdateSq = UpdateSq & ",CC_056 =  " & dcm56

                    UpdateSq = UpdateSq & ",CC_057 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_058 =  " & dcm58 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_059 =  " & dcm59

                    UpdateSq = UpdateSq & ",CC_063 =  " & dcm63
                    UpdateSq = UpdateSq & ",CC_064 =  " & dcm64
                    UpdateSq = UpdateSq & ",CC_065 =  " & dcm65
                    UpdateSq = UpdateSq & ",CC_066 =  " & dcm66

                    UpdateSq = UpdateSq & ",CC_067 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_068 =  " & dcm68 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_069 =  " & dcm69

                    UpdateSq = UpdateSq & ",CC_073 =  " & dcm73
                    UpdateSq = UpdateSq & ",CC_074 =  " & dcm74
                    UpdateSq = UpdateSq & ",CC_075 =  " & dcm75
                    UpdateSq = UpdateSq & ",CC_076 =  " & dcm76

                    UpdateSq = UpdateSq & ",CC_077 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_078 =  " & dcm78 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_079 =  " & dcm79

                    UpdateSq = UpdateSq & ",CC_083 =  " & dcm83
                    UpdateSq = UpdateSq & ",CC_084 =  " & dcm84
                    UpdateSq = UpdateSq & ",CC_085 =  " & dcm85
                    UpdateSq = UpdateSq & ",CC_086 =  " & dcm86

                    UpdateSq = UpdateSq & ",CC_087 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_088 =  " & dcm88 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_089 =  " & dcm89

                    UpdateSq = UpdateSq & ",CC_093 =  " & dcm93
                    UpdateSq = UpdateSq & ",CC_094 =  " & dcm94
                    UpdateSq = UpdateSq & ",CC_095 =  " & dcm95
                    UpdateSq = UpdateSq & ",CC_096 =  " & dcm96

                    ' This is the last group. The totals follow, each adding the same column
                    ' position across all nine groups.
                    UpdateSq = UpdateSq & ",CC_097 =  " & 0  'UPD 2020/10/20  速報の計算は行なわない。
                    UpdateSq = UpdateSq & ",CC_098 =  " & dcm98 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_099 =  " & dcm99

                    '---合計-----------------------------------------
                    UpdateSq = UpdateSq & ",CC_101 =  " & (dcm11 + dcm21 + dcm31 + dcm41 + dcm51 + dcm61 + dcm71 + dcm81 + dcm91)
                    ' CC_101 (the line above) and CC_102 add raw x1 and x2 values and are not
                    ' passed through cm.Round, unlike CC_103 onward. If CC_011 through CC_091 are
                    ' each 10, CC_101 becomes 90.
                    UpdateSq = UpdateSq & ",CC_102 =  " & (dcm12 + dcm22 + dcm32 + dcm42 + dcm52 + dcm62 + dcm72 + dcm82 + dcm92)
                    ' Totals of values that were already rounded are rounded again with the same
                    ' cm.Round(…, 0, 1) call.
                    UpdateSq = UpdateSq & ",CC_103 =  " & cm.Round(
                           (dcm13 + dcm23 + dcm33 + dcm43 + dcm53 + dcm63 + dcm73 + dcm83 + dcm93), 0, 1)
                    ' Adds the freshly derived dcm14, not the stored CC_014, so group 1's share
                    ' follows the DIV rule above.
                    UpdateSq = UpdateSq & ",CC_104 =  " & cm.Round(
                           (dcm14 + dcm24 + dcm34 + dcm44 + dcm54 + dcm64 + dcm74 + dcm84 + dcm94), 0, 1)
                    UpdateSq = UpdateSq & ",CC_105 =  " & cm.Round(
                           (dcm15 + dcm25 + dcm35 + dcm45 + dcm55 + dcm65 + dcm75 + dcm85 + dcm95), 0, 1)
                    UpdateSq = UpdateSq & ",CC_106 =  " & cm.Round(
                           (dcm16 + dcm26 + dcm36 + dcm46 + dcm56 + dcm66 + dcm76 + dcm86 + dcm96), 0, 1)

                    ' Written as 0 regardless of the x7 values, which are themselves zeroed in
                    ' this same statement.
                    UpdateSq = UpdateSq & ",CC_107 =  " & 0    'UPD 2020/10/20  速報の計算は行なわない。

                    ' Totals the x8 and x9 columns, the same values that feed the group 1 sum
                    ' branch of CC_014.
                    UpdateSq = UpdateSq & ",CC_108 =  " & cm.Round(
                           (dcm18 + dcm28 + dcm38 + dcm48 + dcm58 + dcm68 + dcm78 + dcm88 + dcm98), 0, 1) 'UPD 2020/10/19 ｷﾞｬｯﾌﾟ対応。
                    UpdateSq = UpdateSq & ",CC_109 =  " & cm.Round(
                           (dcm19 + dcm29 + dcm39 + dcm49 + dcm59 + dcm69 + dcm79 + dcm89 + dcm99), 0, 1)

                    ' The current row's PKSEQ targets exactly one record, so each row changes only
                    ' its own values even when many rows match the filter.
                    UpdateSq += " where PKSEQ = " & cdr01!tb1_PKSEQ & ";"
                    ' Sent while cdr01 is still open on this row, before the next Read advances
                    ' it.
                    db.ExecuteSql(UpdateSq)
                End While
            End If
            ' Reached only after every matched row's UPDATE has been sent without an exception.
            C_01更新2 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException. Updates already sent are not rolled back here.
            Throw New Exception("C_01更新2 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure. The Nothing check covers the case
            ' where ExecuteSql2 threw before a reader was assigned.
            If cdr01 IsNot Nothing Then cdr01.Dispose()
        End Try
    End Function

#End Region

End Class
End Namespace
