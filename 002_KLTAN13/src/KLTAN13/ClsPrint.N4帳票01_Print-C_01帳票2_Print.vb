' Builds the SELECT statement for each of two reports and passes it, with a report name, to
' PrintExec, returning whether PrintExec succeeded. Both functions read the same shared values
' (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gikbn1), so these must be set before either is
' called. N4帳票01_Print joins N04_01 to N04_05, while C_01帳票2_Print reads CC_01 alone and keeps
' only DIV 1 through 4. Each query also carries values computed in VB, such as the Wareki texts
' and stuki, as quoted literals repeated on every row. Each query also joins 保険者マスタ, 都道府県ﾏｽﾀ and
' three GENGO rows chosen by date range.
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports Microsoft.Reporting.WebForms




Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    'Commonクラス

    '---------------------------------------------------------------------------
    ' 機能         : N4帳票01_Printモジュール
    ' 返り値       : NN4_01_Print関数の成否(Boolean)
    '---------------------------------------------------------------------------
    Public Function N4帳票01_Print() As Boolean
        ' Stays False unless PrintExec returns True; an exception from PrintExec is rethrown, not
        ' turned into False.
        Dim blnRet As Boolean = False

        Dim strSQL As String = ""  'SQL用

        ' Every column gets an alias prefixed with its source alias (tb1_, tb2_, hm1_ and so on),
        ' which keeps same-named columns such as hm1.TNM and tm1.TNM apart in the result.
        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.区分 as tb1_区分"
        strSQL &= ",tb1.NN4_101 as tb1_NN4_101"
        strSQL &= ",tb1.NN4_102 as tb1_NN4_102"
        strSQL &= ",tb1.NN4_103 as tb1_NN4_103"
        strSQL &= ",tb1.NN4_104 as tb1_NN4_104"
        strSQL &= ",tb1.NN4_105 as tb1_NN4_105"
        strSQL &= ",tb1.NN4_110 as tb1_NN4_110"
        strSQL &= ",tb1.NN4_111 as tb1_NN4_111"
        strSQL &= ",tb1.NN4_112 as tb1_NN4_112"
        strSQL &= ",tb1.NN4_113 as tb1_NN4_113"
        strSQL &= ",tb1.NN4_114 as tb1_NN4_114"
        strSQL &= ",tb1.NN4_115 as tb1_NN4_115"
        strSQL &= ",tb1.NN4_120 as tb1_NN4_120"
        strSQL &= ",tb1.NN4_121 as tb1_NN4_121"
        strSQL &= ",tb1.NN4_122 as tb1_NN4_122"
        strSQL &= ",tb1.NN4_123 as tb1_NN4_123"
        strSQL &= ",tb1.NN4_124 as tb1_NN4_124"
        strSQL &= ",tb1.NN4_125 as tb1_NN4_125"
        strSQL &= ",tb1.NN4_130 as tb1_NN4_130"
        strSQL &= ",tb1.NN4_131 as tb1_NN4_131"
        strSQL &= ",tb1.NN4_132 as tb1_NN4_132"
        strSQL &= ",tb1.NN4_133 as tb1_NN4_133"
        strSQL &= ",tb1.NN4_134 as tb1_NN4_134"
        strSQL &= ",tb1.NN4_135 as tb1_NN4_135"
        strSQL &= ",tb1.NN4_140 as tb1_NN4_140"
        strSQL &= ",tb1.NN4_141 as tb1_NN4_141"
        strSQL &= ",tb1.NN4_142 as tb1_NN4_142"
        strSQL &= ",tb1.NN4_143 as tb1_NN4_143"
        strSQL &= ",tb1.NN4_144 as tb1_NN4_144"
        strSQL &= ",tb1.NN4_145 as tb1_NN4_145"
        strSQL &= ",tb1.NN4_150 as tb1_NN4_150"
        strSQL &= ",tb1.NN4_151 as tb1_NN4_151"
        strSQL &= ",tb1.NN4_152 as tb1_NN4_152"
        strSQL &= ",tb1.NN4_153 as tb1_NN4_153"
        strSQL &= ",tb1.NN4_154 as tb1_NN4_154"
        strSQL &= ",tb1.NN4_155 as tb1_NN4_155"
        strSQL &= ",tb1.NN4_160 as tb1_NN4_160"
        strSQL &= ",tb1.NN4_161 as tb1_NN4_161"
        strSQL &= ",tb1.NN4_162 as tb1_NN4_162"
        strSQL &= ",tb1.NN4_163 as tb1_NN4_163"
        strSQL &= ",tb1.NN4_164 as tb1_NN4_164"
        strSQL &= ",tb1.NN4_165 as tb1_NN4_165"
        strSQL &= ",tb1.NN4_170 as tb1_NN4_170"
        strSQL &= ",tb1.NN4_171 as tb1_NN4_171"
        strSQL &= ",tb1.NN4_172 as tb1_NN4_172"
        strSQL &= ",tb1.NN4_173 as tb1_NN4_173"
        strSQL &= ",tb1.NN4_174 as tb1_NN4_174"
        strSQL &= ",tb1.NN4_175 as tb1_NN4_175"
        strSQL &= ",tb1.NN4_180 as tb1_NN4_180"
        strSQL &= ",tb1.NN4_181 as tb1_NN4_181"
        strSQL &= ",tb1.NN4_182 as tb1_NN4_182"
        strSQL &= ",tb1.NN4_183 as tb1_NN4_183"
        strSQL &= ",tb1.NN4_184 as tb1_NN4_184"
        strSQL &= ",tb1.NN4_185 as tb1_NN4_185"
        strSQL &= ",tb1.NN4_191 as tb1_NN4_191"
        strSQL &= ",tb1.NN4_192 as tb1_NN4_192"
        strSQL &= ",tb1.NN4_193 as tb1_NN4_193"
        strSQL &= ",tb1.NN4_194 as tb1_NN4_194"
        strSQL &= ",tb1.NN4_195 as tb1_NN4_195"
        ' The N04_05 columns arrive through the inner join below, so a N04_01 row without a
        ' matching N04_05 row is left out of the report entirely.
        strSQL &= ",tb2.NN4_501 as tb2_NN4_501"
        strSQL &= ",tb2.NN4_502 as tb2_NN4_502"
        strSQL &= ",tb2.NN4_503 as tb2_NN4_503"
        strSQL &= ",tb2.NN4_504 as tb2_NN4_504"
        strSQL &= ",tb2.NN4_505 as tb2_NN4_505"
        strSQL &= ",tb2.NN4_601 as tb2_NN4_601"
        strSQL &= ",tb2.NN4_602 as tb2_NN4_602"
        strSQL &= ",tb2.NN4_603 as tb2_NN4_603"
        strSQL &= ",tb2.NN4_604 as tb2_NN4_604"
        strSQL &= ",tb2.NN4_605 as tb2_NN4_605"
        ' The Wareki columns are computed in VB, not in SQL: gﾈﾝﾄﾞ is shifted by whole years (+1
        ' to +5 into Wareki1 to Wareki5, -1 to -5 into Wareki01 to Wareki05), spaces are stripped,
        ' and the text is spliced in as a quoted literal, so every row holds the same values.
        strSQL &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is positive, otherwise hcd, as three digits with leading zeros; FM
        ' suppresses the leading sign space. For example, oldhcd 0 and hcd 7 give 007. A null
        ' oldhcd fails the test and also falls through to hcd.
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"
        ' Another VB-side literal, identical on every row, built from gikbn1 and gﾈﾝｹﾞﾂ.
        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' VB And binds tighter than Or, so the test reads (1 to 299) or 0 or 999. Those values
        ' step gﾈﾝｹﾞﾂ back three months, and any other value steps it back two. For example, 150
        ' moves month 6 to month 3, and 300 moves it to month 4. IIf evaluates both DateAdd calls
        ' whichever branch is taken.
        Dim dts As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Inserted using VB's default Date-to-String conversion, whereas the gm3 join below uses
        ' the same date as yyyyMMdd text.
        strSQL &= ",'" & dts & "' as stuki"
        strSQL &= " from N04_01 as tb1"
        ' Rows pair on all four keys TCD, HCD, TUKI and 区分, so one N04_01 row yields as many
        ' result rows as there are matching N04_05 rows.
        strSQL &= " inner join N04_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' Left joins keep the tb1 row when no master row exists; the hm1 or tm1 columns are then
        ' null, and hm1_hcd becomes null too.
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO alias takes the row whose SDATE to EDATE span contains one date: gm1 for
        ' gﾈﾝﾄﾞ, gm2 for gﾈﾝｹﾞﾂ, and gm3 for dts, each written as a yyyyMMdd literal. No match
        ' leaves that alias null. If two spans overlapped, each tb1 row would be repeated.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & dts.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dts.ToString("yyyyMMdd") & "'"
        ' TCD, HCD and 区分 are compared as unquoted numbers. TUKI is compared against gﾈﾝｹﾞﾂ quoted
        ' in its default string form.
        strSQL &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1.ToString()
        ' DIV is the only sort key; the WHERE clause already fixes the other keys to single
        ' values.
        strSQL &= " ORDER BY  tb1.DIV ASC"
        strSQL &= ";"

        Try

            ' The report name selects what PrintExec produces from this SQL, and its Boolean
            ' result becomes the return value.
            If PrintExec("N4帳票01", strSQL) = True Then
                blnRet = True
            End If

        Catch ex As Exception
            ' Prefixes the report name to the message with no separator and keeps the original as
            ' InnerException, so the caller can tell which report failed.
            Throw New Exception("N4帳票01" & ex.Message, ex)
        End Try
        Return blnRet
    End Function

    '------------------------------------------------------------------------------------------------------------
    '機能      : C_01帳票2_Print
    '返り値    : True or False  
    ' 機能      : C1帳票のデータを出力する
    ' 返り値    : C_01帳票_Printの成否(Boolean)
    Public Function C_01帳票2_Print() As Boolean
        ' Same contract as N4帳票01_Print: False unless PrintExec returns True, and exceptions are
        ' rethrown with the report name.
        Dim blnRet As Boolean = False

        Dim strSQL As String = ""  'SQL用

        ' The column list uses the same tb1_ alias scheme as N4帳票01_Print, but every data column
        ' comes from CC_01.
        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.区分 as tb1_区分"
        strSQL &= ",tb1.CC_011 as tb1_CC_011"
        strSQL &= ",tb1.CC_012 as tb1_CC_012"
        strSQL &= ",tb1.CC_013 as tb1_CC_013"
        strSQL &= ",tb1.CC_014 as tb1_CC_014"
        strSQL &= ",tb1.CC_015 as tb1_CC_015"
        strSQL &= ",tb1.CC_016 as tb1_CC_016"
        strSQL &= ",tb1.CC_018 as tb1_CC_018"
        strSQL &= ",tb1.CC_020 as tb1_CC_020"
        strSQL &= ",tb1.CC_021 as tb1_CC_021"
        strSQL &= ",tb1.CC_022 as tb1_CC_022"
        strSQL &= ",tb1.CC_023 as tb1_CC_023"
        strSQL &= ",tb1.CC_024 as tb1_CC_024"
        strSQL &= ",tb1.CC_025 as tb1_CC_025"
        strSQL &= ",tb1.CC_026 as tb1_CC_026"
        strSQL &= ",tb1.CC_028 as tb1_CC_028"
        strSQL &= ",tb1.CC_030 as tb1_CC_030"
        strSQL &= ",tb1.CC_031 as tb1_CC_031"
        strSQL &= ",tb1.CC_032 as tb1_CC_032"
        strSQL &= ",tb1.CC_033 as tb1_CC_033"
        strSQL &= ",tb1.CC_034 as tb1_CC_034"
        strSQL &= ",tb1.CC_035 as tb1_CC_035"
        strSQL &= ",tb1.CC_036 as tb1_CC_036"
        strSQL &= ",tb1.CC_038 as tb1_CC_038"
        strSQL &= ",tb1.CC_040 as tb1_CC_040"
        strSQL &= ",tb1.CC_041 as tb1_CC_041"
        strSQL &= ",tb1.CC_042 as tb1_CC_042"
        strSQL &= ",tb1.CC_043 as tb1_CC_043"
        strSQL &= ",tb1.CC_044 as tb1_CC_044"
        strSQL &= ",tb1.CC_045 as tb1_CC_045"
        strSQL &= ",tb1.CC_046 as tb1_CC_046"
        strSQL &= ",tb1.CC_048 as tb1_CC_048"
        strSQL &= ",tb1.CC_050 as tb1_CC_050"
        strSQL &= ",tb1.CC_051 as tb1_CC_051"
        strSQL &= ",tb1.CC_052 as tb1_CC_052"
        strSQL &= ",tb1.CC_053 as tb1_CC_053"
        strSQL &= ",tb1.CC_054 as tb1_CC_054"
        strSQL &= ",tb1.CC_055 as tb1_CC_055"
        strSQL &= ",tb1.CC_056 as tb1_CC_056"
        strSQL &= ",tb1.CC_058 as tb1_CC_058"
        strSQL &= ",tb1.CC_060 as tb1_CC_060"
        strSQL &= ",tb1.CC_061 as tb1_CC_061"
        strSQL &= ",tb1.CC_062 as tb1_CC_062"
        strSQL &= ",tb1.CC_063 as tb1_CC_063"
        strSQL &= ",tb1.CC_064 as tb1_CC_064"
        strSQL &= ",tb1.CC_065 as tb1_CC_065"
        strSQL &= ",tb1.CC_066 as tb1_CC_066"
        strSQL &= ",tb1.CC_068 as tb1_CC_068"
        strSQL &= ",tb1.CC_070 as tb1_CC_070"
        strSQL &= ",tb1.CC_071 as tb1_CC_071"
        strSQL &= ",tb1.CC_072 as tb1_CC_072"
        strSQL &= ",tb1.CC_073 as tb1_CC_073"
        strSQL &= ",tb1.CC_074 as tb1_CC_074"
        strSQL &= ",tb1.CC_075 as tb1_CC_075"
        strSQL &= ",tb1.CC_076 as tb1_CC_076"
        strSQL &= ",tb1.CC_078 as tb1_CC_078"
        strSQL &= ",tb1.CC_080 as tb1_CC_080"
        strSQL &= ",tb1.CC_081 as tb1_CC_081"
        strSQL &= ",tb1.CC_082 as tb1_CC_082"
        strSQL &= ",tb1.CC_083 as tb1_CC_083"
        strSQL &= ",tb1.CC_084 as tb1_CC_084"
        strSQL &= ",tb1.CC_085 as tb1_CC_085"
        strSQL &= ",tb1.CC_086 as tb1_CC_086"
        strSQL &= ",tb1.CC_088 as tb1_CC_088"
        strSQL &= ",tb1.CC_090 as tb1_CC_090"
        strSQL &= ",tb1.CC_091 as tb1_CC_091"
        strSQL &= ",tb1.CC_092 as tb1_CC_092"
        strSQL &= ",tb1.CC_093 as tb1_CC_093"
        strSQL &= ",tb1.CC_094 as tb1_CC_094"
        strSQL &= ",tb1.CC_095 as tb1_CC_095"
        strSQL &= ",tb1.CC_096 as tb1_CC_096"
        strSQL &= ",tb1.CC_098 as tb1_CC_098"
        strSQL &= ",tb1.CC_101 as tb1_CC_101"
        strSQL &= ",tb1.CC_102 as tb1_CC_102"
        strSQL &= ",tb1.CC_103 as tb1_CC_103"
        strSQL &= ",tb1.CC_104 as tb1_CC_104"
        strSQL &= ",tb1.CC_105 as tb1_CC_105"
        strSQL &= ",tb1.CC_106 as tb1_CC_106"
        strSQL &= ",tb1.CC_108 as tb1_CC_108"
        ' DIV and the CC_x9 columns are appended after the ascending block, with CC_109 down to
        ' CC_019 listed in descending order.
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CC_109 as tb1_CC_109"
        strSQL &= ",tb1.CC_099 as tb1_CC_099"
        strSQL &= ",tb1.CC_089 as tb1_CC_089"
        strSQL &= ",tb1.CC_069 as tb1_CC_069"
        strSQL &= ",tb1.CC_079 as tb1_CC_079"
        strSQL &= ",tb1.CC_059 as tb1_CC_059"
        strSQL &= ",tb1.CC_049 as tb1_CC_049"
        strSQL &= ",tb1.CC_039 as tb1_CC_039"
        strSQL &= ",tb1.CC_029 as tb1_CC_029"
        strSQL &= ",tb1.CC_019 as tb1_CC_019"
        ' Unlike every other Wareki column here and in N4帳票01_Print, the base year goes through
        ' GetWareki rather than GetWarekiR, so its text can be formatted differently.
        strSQL &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The offset years use the same +1 to +5 and -1 to -5 pattern as N4帳票01_Print.
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        ' Same three-digit code rule as in N4帳票01_Print: oldhcd when positive, otherwise hcd.
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"
        ' 計算 steps gﾈﾝｹﾞﾂ back two months when it falls before the fixed cutoff date in the code,
        ' and three months on or after it, so the cutoff date itself takes three. If() evaluates
        ' only the chosen branch. The result is inserted using the default Date-to-String
        ' conversion.
        strSQL &= ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        ' A VB-side literal, identical on every row.
        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same rule as dts in N4帳票01_Print, but computed apart from 計算, so the two columns can
        ' differ. For example, HCD 300 with gﾈﾝｹﾞﾂ after the cutoff gives stuki two months back
        ' and 計算 three.
        Dim dt As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Inserted using VB's default Date-to-String conversion; the gm3 join below uses dt as
        ' yyyyMMdd text instead.
        strSQL &= ",'" & dt & "' as stuki"
        ' CC_01 has no inner join, so every row passing the WHERE clause reaches the report, even
        ' without master or GENGO matches.
        strSQL &= " from CC_01 as tb1"
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' gm1, gm2 and gm3 cover gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and dt respectively. As in N4帳票01_Print, a missing
        ' span leaves its columns null.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & dt.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt.ToString("yyyyMMdd") & "'"
        ' The same four key filters as N4帳票01_Print, plus DIV between 1 and 4, which includes both
        ' 1 and 4.
        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 1 and 4"
        ' 区分 is fixed by the WHERE clause, so the rows are in effect ordered by DIV alone.
        strSQL &= " ORDER BY  tb1.区分 ASC,tb1.DIV ASC"
        strSQL &= ";"

        Try
            ' Passes the finished SQL under the report name C_01帳票2; only a True result sets
            ' blnRet.
            If PrintExec("C_01帳票2", strSQL) = True Then
                blnRet = True
            End If

        Catch ex As Exception
            ' Wrapped the same way as in N4帳票01_Print, with the report name prefixed directly to
            ' the message.
            Throw New Exception("C_01帳票2" & ex.Message, ex)
        End Try
        ' False here means PrintExec returned False without throwing.
        Return blnRet
    End Function

End Class
End Namespace
