Option Explicit On

Namespace KLTAN13
Partial Public Class ClsKousing

    Public gdiv As Integer

#Region "ＦＣ１表　集計１"

    ''' <summary>
    ''' ＦＣ１表　集計１
    ''' </summary>
    Public Function F_01集1(ByVal gdiv As Integer) As Boolean
        ' Clears FC_01W, then inserts one row for the selected month, prefecture, insurer and
        ' office type, with every count column zeroed. It returns True after the insert, and any
        ' failure inside the Try is rethrown rather than returned as False.
        F_01集1 = False

        Dim sql As String
        ' The delete runs before the Try, so a failure here propagates without the "F_01集1" prefix
        ' added below.
        sql = "delete from FC_01W;"
        db.ExecuteSql(sql)

        Try

            Dim w_年度 As Date
            ' Months 6 to 12 keep the calendar year as the fiscal year, and months 1 to 5 take the
            ' previous year. For example, 2023/06 gives 2023/01/01 and 2023/05 gives 2022/01/01.
            ' This reads the month from the default ToString, so it relies on the current culture
            ' putting the year in characters 0-3 and the month in characters 5-6.
            If (CDbl(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2)) > 5) Then
                ' Assigning a String to a Date relies on implicit conversion, which parses
                ' "yyyy/01/01" with the current culture.
                w_年度 = CStr(gﾈﾝｹﾞﾂ.ToString.Substring(0, 4)) + "/01/01"
            Else
                w_年度 = CStr(DateAdd("yyyy", -1, gﾈﾝｹﾞﾂ).ToString.Substring(0, 4)) + "/01/01"
            End If

            sql = "insert into FC_01W("
            sql = sql & "  NENDO"	'年度
            sql = sql & " ,TUKI"	'月
            sql = sql & " ,TCD"	'都道府県コード
            sql = sql & " ,HCD"	'保険者番号
            sql = sql & " ,DIV"	'事業所区分
            sql = sql & " ,区分"	'集計行区分
            sql = sql & " ,CHKKEY"	'チェックキー
            sql = sql & " ,帳票区分"	'帳票区分
            sql = sql & " ,FC1_011"	'内容
            sql = sql & " ,FC1_012"	'内容
            sql = sql & " ,FC1_013"	'内容
            sql = sql & " ,FC1_014"	'内容
            sql = sql & " ,FC1_015"	'内容
            sql = sql & " ,FC1_016"	'内容
            sql = sql & " ,FC1_017"	'内容
            sql = sql & " ,FC1_018"	'内容
            sql = sql & " ,FC1_019"	'内容
            sql = sql & " ,FC1_020"	'内容
            sql = sql & " ,FC1_021"	'内容
            sql = sql & " ,FC1_022"	'内容
            sql = sql & " ,FC1_023"	'内容
            sql = sql & " ,FC1_024"	'内容
            sql = sql & " ,FC1_025"	'内容
            sql = sql & " ,FC1_026"	'内容
            sql = sql & " ,FC1_027"	'内容
            sql = sql & " ,FC1_028"	'内容
            sql = sql & " ,FC1_029"	'内容
            sql = sql & " ,FC1_030"	'内容
            sql = sql & " ,FC1_031"	'内容
            sql = sql & " ,FC1_032"	'内容
            sql = sql & " ,FC1_033"	'内容
            sql = sql & " ,FC1_034"	'内容
            sql = sql & " ,FC1_035"	'内容
            sql = sql & " ,FC1_036"	'内容
            sql = sql & " ,FC1_037"	'内容
            sql = sql & " ,FC1_038"	'内容
            sql = sql & " ,FC1_039"	'内容
            sql = sql & " ,FC1_040"	'内容
            sql = sql & " ,FC1_041"	'内容
            sql = sql & " ,FC1_042"	'内容
            sql = sql & " ,FC1_043"	'内容
            sql = sql & " ,FC1_044"	'内容
            sql = sql & " ,FC1_045"	'内容
            sql = sql & " ,FC1_046"	'内容
            sql = sql & " ,FC1_047"	'内容
            sql = sql & " ,FC1_048"	'内容
            sql = sql & " ,FC1_049"	'内容
            sql = sql & " ,FC1_050"	'内容
            sql = sql & " ,FC1_051"	'内容
            sql = sql & " ,FC1_052"	'内容
            sql = sql & " ,FC1_053"	'内容
            sql = sql & " ,FC1_054"	'内容
            sql = sql & " ,FC1_055"	'内容
            sql = sql & " ,FC1_056"	'内容
            sql = sql & " ,FC1_057"	'内容
            sql = sql & " ,FC1_058"	'内容
            sql = sql & " ,FC1_059"	'内容
            sql = sql & " ,FC1_060"	'内容
            sql = sql & " ,FC1_061"	'内容
            sql = sql & " ,FC1_062"	'内容
            sql = sql & " ,FC1_063"	'内容
            sql = sql & " ,FC1_064"	'内容
            sql = sql & " ,FC1_065"	'内容
            sql = sql & " ,FC1_066"	'内容
            sql = sql & " ,FC1_067"	'内容
            sql = sql & " ,FC1_068"	'内容
            sql = sql & " ,FC1_069"	'内容
            sql = sql & " ,FC1_070"	'内容
            sql = sql & " ,FC1_071"	'内容
            sql = sql & " ,FC1_072"	'内容
            sql = sql & " ,FC1_073"	'内容
            sql = sql & " ,FC1_074"	'内容
            sql = sql & " ,FC1_075"	'内容
            sql = sql & " ,FC1_076"	'内容
            sql = sql & " ,FC1_077"	'内容
            sql = sql & " ,FC1_078"	'内容
            sql = sql & " ,FC1_079"	'内容
            sql = sql & " ,FC1_080"	'内容
            sql = sql & " ,FC1_081"	'内容
            sql = sql & " ,FC1_082"	'内容
            sql = sql & " ,FC1_083"	'内容
            sql = sql & " ,FC1_084"	'内容
            sql = sql & " ,FC1_085"	'内容
            sql = sql & " ,FC1_086"	'内容
            sql = sql & " ,FC1_087"	'内容
            sql = sql & " ,FC1_088"	'内容
            sql = sql & " ,FC1_089"	'内容
            sql = sql & " ,FC1_090"	'内容
            sql = sql & " ,FC1_091"	'内容
            sql = sql & " ,FC1_092"	'内容
            sql = sql & " ,FC1_093"	'内容
            sql = sql & " ,FC1_094"	'内容
            sql = sql & " ,FC1_095"	'内容
            sql = sql & " ,FC1_096"	'内容
            sql = sql & " ,FC1_097"	'内容
            sql = sql & " ,FC1_098"	'内容
            sql = sql & " ,FC1_099"	'内容
            sql = sql & " ,FC1_101"	'内容
            sql = sql & " ,FC1_102"	'内容
            sql = sql & " ,FC1_103"	'内容
            sql = sql & " ,FC1_104"	'内容
            sql = sql & " ,FC1_105"	'内容
            sql = sql & " ,FC1_106"	'内容
            sql = sql & " ,FC1_107"	'内容
            sql = sql & " ,FC1_108"	'内容
            sql = sql & " ,FC1_109"	'内容
            sql = sql & " ,SEL"	'選択
            sql = sql & " ,CDATE"	'作成日
            sql = sql & ")"

            ' Values must follow the column list above in exactly the same order. Both lists go
            ' from FC1_099 straight to FC1_101 and have no FC1_100.
            sql = sql & " values("

            ' This repeats the month-over-5 rule above but takes the month from "yyyyMMdd", which
            ' does not depend on culture. Keep both calculations in step, or NENDO and the year in
            ' CHKKEY will disagree.
            sql = sql & " '" & If(CDbl(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2)) > 5, gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), DateAdd("yyyy", -1, gﾈﾝｹﾞﾂ).ToString.Substring(0, 4)) & "/01/01'" 'NENDO		                                               '年度
            ' TUKI is written in the date's default string form, so the database has to accept the
            ' current culture's date format.
            sql = sql & ",'" & gﾈﾝｹﾞﾂ & "'"                                                  'TUKI		                                                '月
            sql = sql & "," & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ 'TCD		                                               '都道府県コード
            sql = sql & "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ     'HCD		                                               '保険者番号
            ' The parameter gdiv shadows the field of the same name, so the argument is written
            ' here, not the field.
            sql = sql & "," & gdiv 'DIV		                                                   '事業所区分
            sql = sql & "," & 0                                                               '区分
            ' CHKKEY is the 4-digit fiscal year, then yyyyMM, then the prefecture padded to 2
            ' digits, the insurer padded to 3 digits, and a literal "00". For example, fiscal
            ' 2022, month 2023/05, prefecture 13 and insurer 5 give "20222023051300500". The "00"
            ' and "000" formats pad but never truncate, so a prefecture over 99 or an insurer over
            ' 999 makes the key longer.
            sql = sql & ",'" & w_年度.ToString.Substring(0, 4) & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000") & "00'" 'CHKKEY	    'チェックキー
            sql = sql & "," & 1  '--帳票区分
            sql = sql & "," & 0  'FC1_011	--@①該当者数
            sql = sql & "," & 0  'FC1_012	--@①要支援1
            sql = sql & "," & 0  'FC1_013	--@①要支援2
            sql = sql & "," & 0  'FC1_014	--@①要介護1
            sql = sql & "," & 0  'FC1_015	--@①要介護2
            sql = sql & "," & 0  'FC1_016	--@①要介護3
            sql = sql & "," & 0  'FC1_017	--@①要介護4
            sql = sql & "," & 0  'FC1_018	--@①要介護5
            sql = sql & "," & 0  'FC1_019	--@①事業対象者
            ' The 備考 columns (FC1_020, 030 … 090) get an empty string, not 0. There is no 備考 value
            ' between FC1_099 and FC1_101.
            sql = sql & ",''"    'FC1_020	--@②備考
            sql = sql & "," & 0  'FC1_021	--@③介4
            sql = sql & "," & 0  'FC1_022	--@③介9
            sql = sql & "," & 0  'FC1_023	--@③介10
            sql = sql & "," & 0  'FC1_024	--@③介11
            sql = sql & "," & 0  'FC1_025	--@③介13
            sql = sql & "," & 0  'FC1_026	--@③介521
            sql = sql & "," & 0  'FC1_027	--@③介522
            sql = sql & "," & 0  'FC1_028	--@③総合事業
            sql = sql & "," & 0  'FC1_029	--@③一般介護予防
            sql = sql & ",''"    'FC1_030	--@④備考
            sql = sql & "," & 0  'FC1_031	--@⑤介4
            sql = sql & "," & 0  'FC1_032	--@⑤介9
            sql = sql & "," & 0  'FC1_033	--@⑤介10
            sql = sql & "," & 0  'FC1_034	--@⑤介11
            sql = sql & "," & 0  'FC1_035	--@⑤介13
            sql = sql & "," & 0  'FC1_036	--@⑤介521
            sql = sql & "," & 0  'FC1_037	--@⑤介522
            sql = sql & "," & 0  'FC1_038	--@⑤総合事業
            sql = sql & "," & 0  'FC1_039	--@⑤一般介護予防
            sql = sql & ",''"    'FC1_040	--@⑥備考
            sql = sql & "," & 0  'FC1_041	--@⑦介4
            sql = sql & "," & 0  'FC1_042	--@⑦介9
            sql = sql & "," & 0  'FC1_043	--@⑦介10
            sql = sql & "," & 0  'FC1_044	--@⑦介11
            sql = sql & "," & 0  'FC1_045	--@⑦介13
            sql = sql & "," & 0  'FC1_046	--@⑦介521
            sql = sql & "," & 0  'FC1_047	--@⑦介522
            sql = sql & "," & 0  'FC1_048	--@⑦総合事業
            sql = sql & "," & 0  'FC1_049	--@⑦一般介護予防
            sql = sql & ",''"    'FC1_050	--@⑧備考
            sql = sql & "," & 0  'FC1_051	--@⑨介4
            sql = sql & "," & 0  'FC1_052	--@⑨介9
            sql = sql & "," & 0  'FC1_053	--@⑨介10
            sql = sql & "," & 0  'FC1_054	--@⑨介11
            sql = sql & "," & 0  'FC1_055	--@⑨介13
            sql = sql & "," & 0  'FC1_056	--@⑨介521
            sql = sql & "," & 0  'FC1_057	--@⑨介522
            sql = sql & "," & 0  'FC1_058	--@⑨総合事業
            sql = sql & "," & 0  'FC1_059	--@⑨一般介護予防
            sql = sql & ",''"    'FC1_060	--@⑩備考
            sql = sql & "," & 0  'FC1_061	--@⑪介4
            sql = sql & "," & 0  'FC1_062	--@⑪介9
            sql = sql & "," & 0  'FC1_063	--@⑪介10
            sql = sql & "," & 0  'FC1_064	--@⑪介11
            sql = sql & "," & 0  'FC1_065	--@⑪介13
            sql = sql & "," & 0  'FC1_066	--@⑪介521
            sql = sql & "," & 0  'FC1_067	--@⑪介522
            sql = sql & "," & 0  'FC1_068	--@⑪総合事業
            sql = sql & "," & 0  'FC1_069	--@⑪一般介護予防
            sql = sql & ",''"    'FC1_070	--@⑫備考
            sql = sql & "," & 0  'FC1_071	--@⑬介4
            sql = sql & "," & 0  'FC1_072	--@⑬介9
            sql = sql & "," & 0  'FC1_073	--@⑬介10
            sql = sql & "," & 0  'FC1_074	--@⑬介11
            sql = sql & "," & 0  'FC1_075	--@⑬介13
            sql = sql & "," & 0  'FC1_076	--@⑬介521
            sql = sql & "," & 0  'FC1_077	--@⑬介522
            sql = sql & "," & 0  'FC1_078	--@⑬総合事業
            sql = sql & "," & 0  'FC1_079	--@⑬一般介護予防
            sql = sql & ",''"    'FC1_080	--@⑭備考
            sql = sql & "," & 0  'FC1_081	--@⑮介4
            sql = sql & "," & 0  'FC1_082	--@⑮介9
            sql = sql & "," & 0  'FC1_083	--@⑮介10
            sql = sql & "," & 0  'FC1_084	--@⑮介11
            sql = sql & "," & 0  'FC1_085	--@⑮介13
            sql = sql & "," & 0  'FC1_086	--@⑮介521
            sql = sql & "," & 0  'FC1_087	--@⑮介522
            sql = sql & "," & 0  'FC1_088	--@⑮総合事業
            sql = sql & "," & 0  'FC1_089	--@⑮一般介護予防
            sql = sql & ",''"    'FC1_090	--@⑯備考
            sql = sql & "," & 0  'FC1_091	--@⑰介4
            sql = sql & "," & 0  'FC1_092	--@⑰介9
            sql = sql & "," & 0  'FC1_093	--@⑰介10
            sql = sql & "," & 0  'FC1_094	--@⑰介11
            sql = sql & "," & 0  'FC1_095	--@⑰介13
            sql = sql & "," & 0  'FC1_096	--@⑰介521
            sql = sql & "," & 0  'FC1_097	--@⑰介522
            sql = sql & "," & 0  'FC1_098	--@⑰総合事業
            sql = sql & "," & 0  'FC1_099	--@⑰一般介護予防
            sql = sql & "," & 0  'FC1_101	--@⑲介4
            sql = sql & "," & 0  'FC1_102	--@⑲介9
            sql = sql & "," & 0  'FC1_103	--@⑲介10
            sql = sql & "," & 0  'FC1_104	--@⑲介11
            sql = sql & "," & 0  'FC1_105	--@⑲介13
            sql = sql & "," & 0  'FC1_106	--@⑲介521
            sql = sql & "," & 0  'FC1_107	--@⑲介522
            sql = sql & "," & 0  'FC1_108	--@⑲総合事業
            sql = sql & "," & 0  'FC1_109	--@⑲一般介護予防
            sql = sql & "," & 0  'SEL		                                                           '選択
            ' CDATE stores only the current date, with no time part.
            sql = sql & ",'" & Now.ToString("yyyy/MM/dd") & "'" 'CDATE		                           '作成日

            sql = sql & ");"

            db.ExecuteSql(sql)

            Return True

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("F_01集1 " & ex.Message, ex)
        Finally

        End Try

    End Function
#End Region
End Class
End Namespace
