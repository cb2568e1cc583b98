' Builds the query text for two report pages and hands each to PrintExec under a report name; a
' method returns True only when PrintExec does, and any exception is rethrown with the report name
' prefixed. Both methods read shared page-level values (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gikbn1), which must be set before the call, and write them into the SQL as
' literals. N1 combines four data rows per key into one wide row, while N2 reads a single table.
' Both add era year labels from cm, master names, GENGO era rows and a shifted month column,
' stuki.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Reporting.WebForms
Imports System.Drawing.Printing
Imports System.IO.Compression

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

#Region "【N1-1】新型コロナウイルス感染症対応 市区町村国保（被保険者数等の状況）"
    ''' <summary>
    ''' 【N1-1】新型コロナウイルス感染症対応 市区町村国保（被保険者数等の状況）帳票01
    ''' </summary>
    Public Function N1帳票01_Print() As Boolean
        ' rtn stays False unless PrintExec returns True. If an exception occurs, the method never
        ' reaches its Return and throws instead.
        Dim rtn As Boolean = False
        Dim strSQL As String = ""

        ' Every column gets an alias prefixed with its table alias (tb1_, tb3_, tb4_). This keeps
        ' the result set's names unique even though tb1, tb3 and tb4 read identical columns from
        ' N01_01.
        strSQL = "select "

        strSQL += " tb1.TUKI as tb1_TUKI" '対象データ年月
        strSQL += ",tb1.TCD as tb1_TCD" '都道府県コード
        strSQL += ",tb1.HCD as tb1_HCD" '保険者コード
        strSQL += ",tb1.NENDO as tb1_NENDO" '年度
        strSQL += ",tb1.DIV as tb1_DIV" 'データ種
        strSQL += ",tb1.区分 as tb1_区分"
        ' The NN1 columns run in blocks: 101–105, then 110–115 through 180–185 in steps of ten,
        ' then 191–195. The same list is repeated for tb3 and tb4, so a column added here must
        ' also be added to those blocks if they need it.
        strSQL += ",tb1.NN1_101 as tb1_NN1_101"
        strSQL += ",tb1.NN1_102 as tb1_NN1_102"
        strSQL += ",tb1.NN1_103 as tb1_NN1_103"
        strSQL += ",tb1.NN1_104 as tb1_NN1_104"
        strSQL += ",tb1.NN1_105 as tb1_NN1_105"
        strSQL += ",tb1.NN1_110 as tb1_NN1_110"
        strSQL += ",tb1.NN1_111 as tb1_NN1_111"
        strSQL += ",tb1.NN1_112 as tb1_NN1_112"
        strSQL += ",tb1.NN1_113 as tb1_NN1_113"
        strSQL += ",tb1.NN1_114 as tb1_NN1_114"
        strSQL += ",tb1.NN1_115 as tb1_NN1_115"
        strSQL += ",tb1.NN1_120 as tb1_NN1_120"
        strSQL += ",tb1.NN1_121 as tb1_NN1_121"
        strSQL += ",tb1.NN1_122 as tb1_NN1_122"
        strSQL += ",tb1.NN1_123 as tb1_NN1_123"
        strSQL += ",tb1.NN1_124 as tb1_NN1_124"
        strSQL += ",tb1.NN1_125 as tb1_NN1_125"
        strSQL += ",tb1.NN1_130 as tb1_NN1_130"
        strSQL += ",tb1.NN1_131 as tb1_NN1_131"
        strSQL += ",tb1.NN1_132 as tb1_NN1_132"
        strSQL += ",tb1.NN1_133 as tb1_NN1_133"
        strSQL += ",tb1.NN1_134 as tb1_NN1_134"
        strSQL += ",tb1.NN1_135 as tb1_NN1_135"
        strSQL += ",tb1.NN1_140 as tb1_NN1_140"
        strSQL += ",tb1.NN1_141 as tb1_NN1_141"
        strSQL += ",tb1.NN1_142 as tb1_NN1_142"
        strSQL += ",tb1.NN1_143 as tb1_NN1_143"
        strSQL += ",tb1.NN1_144 as tb1_NN1_144"
        strSQL += ",tb1.NN1_145 as tb1_NN1_145"
        strSQL += ",tb1.NN1_150 as tb1_NN1_150"
        strSQL += ",tb1.NN1_151 as tb1_NN1_151"
        strSQL += ",tb1.NN1_152 as tb1_NN1_152"
        strSQL += ",tb1.NN1_153 as tb1_NN1_153"
        strSQL += ",tb1.NN1_154 as tb1_NN1_154"
        strSQL += ",tb1.NN1_155 as tb1_NN1_155"
        strSQL += ",tb1.NN1_160 as tb1_NN1_160"
        strSQL += ",tb1.NN1_161 as tb1_NN1_161"
        strSQL += ",tb1.NN1_162 as tb1_NN1_162"
        strSQL += ",tb1.NN1_163 as tb1_NN1_163"
        strSQL += ",tb1.NN1_164 as tb1_NN1_164"
        strSQL += ",tb1.NN1_165 as tb1_NN1_165"
        strSQL += ",tb1.NN1_170 as tb1_NN1_170"
        strSQL += ",tb1.NN1_171 as tb1_NN1_171"
        strSQL += ",tb1.NN1_172 as tb1_NN1_172"
        strSQL += ",tb1.NN1_173 as tb1_NN1_173"
        strSQL += ",tb1.NN1_174 as tb1_NN1_174"
        strSQL += ",tb1.NN1_175 as tb1_NN1_175"
        strSQL += ",tb1.NN1_180 as tb1_NN1_180"
        strSQL += ",tb1.NN1_181 as tb1_NN1_181"
        strSQL += ",tb1.NN1_182 as tb1_NN1_182"
        strSQL += ",tb1.NN1_183 as tb1_NN1_183"
        strSQL += ",tb1.NN1_184 as tb1_NN1_184"
        strSQL += ",tb1.NN1_185 as tb1_NN1_185"
        strSQL += ",tb1.NN1_191 as tb1_NN1_191"
        strSQL += ",tb1.NN1_192 as tb1_NN1_192"
        strSQL += ",tb1.NN1_193 as tb1_NN1_193"
        strSQL += ",tb1.NN1_194 as tb1_NN1_194"
        strSQL += ",tb1.NN1_195 as tb1_NN1_195"
        ' tb2 is the N01_05 row for the same key, and it contributes only NN1_501 to NN1_505.
        strSQL += ",tb2.NN1_501 as tb2_NN1_501"
        strSQL += ",tb2.NN1_502 as tb2_NN1_502"
        strSQL += ",tb2.NN1_503 as tb2_NN1_503"
        strSQL += ",tb2.NN1_504 as tb2_NN1_504"
        strSQL += ",tb2.NN1_505 as tb2_NN1_505"

        ' tb3 is the DIV 3 row of N01_01 for the same TCD/HCD/TUKI/区分. Its figures ride alongside
        ' each DIV 1 or DIV 2 row selected from tb1.
        strSQL += ",tb3.NN1_101 as tb3_NN1_101"
        strSQL += ",tb3.NN1_102 as tb3_NN1_102"
        strSQL += ",tb3.NN1_103 as tb3_NN1_103"
        strSQL += ",tb3.NN1_104 as tb3_NN1_104"
        strSQL += ",tb3.NN1_105 as tb3_NN1_105"
        strSQL += ",tb3.NN1_110 as tb3_NN1_110"
        strSQL += ",tb3.NN1_111 as tb3_NN1_111"
        strSQL += ",tb3.NN1_112 as tb3_NN1_112"
        strSQL += ",tb3.NN1_113 as tb3_NN1_113"
        strSQL += ",tb3.NN1_114 as tb3_NN1_114"
        strSQL += ",tb3.NN1_115 as tb3_NN1_115"
        strSQL += ",tb3.NN1_120 as tb3_NN1_120"
        strSQL += ",tb3.NN1_121 as tb3_NN1_121"
        strSQL += ",tb3.NN1_122 as tb3_NN1_122"
        strSQL += ",tb3.NN1_123 as tb3_NN1_123"
        strSQL += ",tb3.NN1_124 as tb3_NN1_124"
        strSQL += ",tb3.NN1_125 as tb3_NN1_125"
        strSQL += ",tb3.NN1_130 as tb3_NN1_130"
        strSQL += ",tb3.NN1_131 as tb3_NN1_131"
        strSQL += ",tb3.NN1_132 as tb3_NN1_132"
        strSQL += ",tb3.NN1_133 as tb3_NN1_133"
        strSQL += ",tb3.NN1_134 as tb3_NN1_134"
        strSQL += ",tb3.NN1_135 as tb3_NN1_135"
        strSQL += ",tb3.NN1_140 as tb3_NN1_140"
        strSQL += ",tb3.NN1_141 as tb3_NN1_141"
        strSQL += ",tb3.NN1_142 as tb3_NN1_142"
        strSQL += ",tb3.NN1_143 as tb3_NN1_143"
        strSQL += ",tb3.NN1_144 as tb3_NN1_144"
        strSQL += ",tb3.NN1_145 as tb3_NN1_145"
        strSQL += ",tb3.NN1_150 as tb3_NN1_150"
        strSQL += ",tb3.NN1_151 as tb3_NN1_151"
        strSQL += ",tb3.NN1_152 as tb3_NN1_152"
        strSQL += ",tb3.NN1_153 as tb3_NN1_153"
        strSQL += ",tb3.NN1_154 as tb3_NN1_154"
        strSQL += ",tb3.NN1_155 as tb3_NN1_155"
        strSQL += ",tb3.NN1_160 as tb3_NN1_160"
        strSQL += ",tb3.NN1_161 as tb3_NN1_161"
        strSQL += ",tb3.NN1_162 as tb3_NN1_162"
        strSQL += ",tb3.NN1_163 as tb3_NN1_163"
        strSQL += ",tb3.NN1_164 as tb3_NN1_164"
        strSQL += ",tb3.NN1_165 as tb3_NN1_165"
        strSQL += ",tb3.NN1_170 as tb3_NN1_170"
        strSQL += ",tb3.NN1_171 as tb3_NN1_171"
        strSQL += ",tb3.NN1_172 as tb3_NN1_172"
        strSQL += ",tb3.NN1_173 as tb3_NN1_173"
        strSQL += ",tb3.NN1_174 as tb3_NN1_174"
        strSQL += ",tb3.NN1_175 as tb3_NN1_175"
        strSQL += ",tb3.NN1_180 as tb3_NN1_180"
        strSQL += ",tb3.NN1_181 as tb3_NN1_181"
        strSQL += ",tb3.NN1_182 as tb3_NN1_182"
        strSQL += ",tb3.NN1_183 as tb3_NN1_183"
        strSQL += ",tb3.NN1_184 as tb3_NN1_184"
        strSQL += ",tb3.NN1_185 as tb3_NN1_185"
        strSQL += ",tb3.NN1_191 as tb3_NN1_191"
        strSQL += ",tb3.NN1_192 as tb3_NN1_192"
        strSQL += ",tb3.NN1_193 as tb3_NN1_193"
        strSQL += ",tb3.NN1_194 as tb3_NN1_194"
        strSQL += ",tb3.NN1_195 as tb3_NN1_195"

        ' tb4 is the DIV 4 row for the same key, selected with the same column list as tb1 and
        ' tb3.
        strSQL += ",tb4.NN1_101 as tb4_NN1_101"
        strSQL += ",tb4.NN1_102 as tb4_NN1_102"
        strSQL += ",tb4.NN1_103 as tb4_NN1_103"
        strSQL += ",tb4.NN1_104 as tb4_NN1_104"
        strSQL += ",tb4.NN1_105 as tb4_NN1_105"
        strSQL += ",tb4.NN1_110 as tb4_NN1_110"
        strSQL += ",tb4.NN1_111 as tb4_NN1_111"
        strSQL += ",tb4.NN1_112 as tb4_NN1_112"
        strSQL += ",tb4.NN1_113 as tb4_NN1_113"
        strSQL += ",tb4.NN1_114 as tb4_NN1_114"
        strSQL += ",tb4.NN1_115 as tb4_NN1_115"
        strSQL += ",tb4.NN1_120 as tb4_NN1_120"
        strSQL += ",tb4.NN1_121 as tb4_NN1_121"
        strSQL += ",tb4.NN1_122 as tb4_NN1_122"
        strSQL += ",tb4.NN1_123 as tb4_NN1_123"
        strSQL += ",tb4.NN1_124 as tb4_NN1_124"
        strSQL += ",tb4.NN1_125 as tb4_NN1_125"
        strSQL += ",tb4.NN1_130 as tb4_NN1_130"
        strSQL += ",tb4.NN1_131 as tb4_NN1_131"
        strSQL += ",tb4.NN1_132 as tb4_NN1_132"
        strSQL += ",tb4.NN1_133 as tb4_NN1_133"
        strSQL += ",tb4.NN1_134 as tb4_NN1_134"
        strSQL += ",tb4.NN1_135 as tb4_NN1_135"
        strSQL += ",tb4.NN1_140 as tb4_NN1_140"
        strSQL += ",tb4.NN1_141 as tb4_NN1_141"
        strSQL += ",tb4.NN1_142 as tb4_NN1_142"
        strSQL += ",tb4.NN1_143 as tb4_NN1_143"
        strSQL += ",tb4.NN1_144 as tb4_NN1_144"
        strSQL += ",tb4.NN1_145 as tb4_NN1_145"
        strSQL += ",tb4.NN1_150 as tb4_NN1_150"
        strSQL += ",tb4.NN1_151 as tb4_NN1_151"
        strSQL += ",tb4.NN1_152 as tb4_NN1_152"
        strSQL += ",tb4.NN1_153 as tb4_NN1_153"
        strSQL += ",tb4.NN1_154 as tb4_NN1_154"
        strSQL += ",tb4.NN1_155 as tb4_NN1_155"
        strSQL += ",tb4.NN1_160 as tb4_NN1_160"
        strSQL += ",tb4.NN1_161 as tb4_NN1_161"
        strSQL += ",tb4.NN1_162 as tb4_NN1_162"
        strSQL += ",tb4.NN1_163 as tb4_NN1_163"
        strSQL += ",tb4.NN1_164 as tb4_NN1_164"
        strSQL += ",tb4.NN1_165 as tb4_NN1_165"
        strSQL += ",tb4.NN1_170 as tb4_NN1_170"
        strSQL += ",tb4.NN1_171 as tb4_NN1_171"
        strSQL += ",tb4.NN1_172 as tb4_NN1_172"
        strSQL += ",tb4.NN1_173 as tb4_NN1_173"
        strSQL += ",tb4.NN1_174 as tb4_NN1_174"
        strSQL += ",tb4.NN1_175 as tb4_NN1_175"
        strSQL += ",tb4.NN1_180 as tb4_NN1_180"
        strSQL += ",tb4.NN1_181 as tb4_NN1_181"
        strSQL += ",tb4.NN1_182 as tb4_NN1_182"
        strSQL += ",tb4.NN1_183 as tb4_NN1_183"
        strSQL += ",tb4.NN1_184 as tb4_NN1_184"
        strSQL += ",tb4.NN1_185 as tb4_NN1_185"
        strSQL += ",tb4.NN1_191 as tb4_NN1_191"
        strSQL += ",tb4.NN1_192 as tb4_NN1_192"
        strSQL += ",tb4.NN1_193 as tb4_NN1_193"
        strSQL += ",tb4.NN1_194 as tb4_NN1_194"
        strSQL += ",tb4.NN1_195 as tb4_NN1_195"

        ' Eleven era-year labels are produced by passing gﾈﾝﾄﾞ shifted by −5 to +5 years through
        ' cm.GetWarekiR and removing spaces. The results are embedded as string literals, so every
        ' row carries the same values. A suffix n means +n years and 0n means −n years. For
        ' example, Wareki2 uses gﾈﾝﾄﾞ plus 2 years and Wareki02 uses gﾈﾝﾄﾞ minus 2 years.
        strSQL += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        strSQL += ", hm1.TNM as hm1_TNM" '都道府県名(漢字)
        strSQL += ", hm1.HNM as hm1_HNM" '保険者名(漢字)
        strSQL += ", tm1.TNM as tm1_TNM" 'TNM
        ' Shows oldhcd when it is greater than zero and hcd otherwise. to_char with 'FM000' pads
        ' to three digits without a leading blank, so 7 becomes "007". If no master row matches,
        ' the value is null.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose date range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and tmpDate
        ' respectively. Their era name and start date let each date be shown in era form.
        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"
        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"
        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"
        ' The 区分 label comes from cm.区分名表示2 using gikbn1 and gﾈﾝｹﾞﾂ, and is embedded as a constant
        ' literal for all rows.
        strSQL += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim tmpDate As DateTime
        ' In VB, And binds tighter than Or, so the first branch applies for insurer numbers 1–299,
        ' 0 or 999; these go back three months and all others go back two. For example, with
        ' gﾈﾝｹﾞﾂ of 2021-06-01, HCD 150 gives 2021-03-01 and HCD 300 gives 2021-04-01. IIf
        ' evaluates both DateAdd calls either way.
        tmpDate = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is written using DateTime's default string conversion, not the yyyyMMdd format
        ' used in the GENGO joins below.
        strSQL += ",'" & tmpDate & "' as stuki"
        ' These are inner joins, so a tb1 row appears only when an N01_05 row, a DIV 3 row and a
        ' DIV 4 row all exist for the same key; if any is absent, the query returns nothing. If a
        ' key has several matching rows in a joined copy, tb1 rows repeat once per combination.
        strSQL += " from N01_01 as tb1"
        strSQL += " inner join N01_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        strSQL += " inner join N01_01 as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI and tb1.区分 =  tb3.区分"
        strSQL += " inner join N01_01 as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI and tb1.区分 =  tb4.区分"

        ' Left joins keep the data rows even when no insurer or prefecture master row exists; the
        ' name columns are then null.
        strSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Picks the era whose SDATE–EDATE range contains the date, by comparing against the date
        ' formatted as yyyyMMdd. This relies on SDATE and EDATE comparing correctly against that
        ' text form.
        strSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & tmpDate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & tmpDate.ToString("yyyyMMdd") & "'"

        ' The key values are concatenated in directly. TUKI is compared with gﾈﾝｹﾞﾂ in its default
        ' string form, so changing how that date converts to text changes which rows match. DIV
        ' between 1 and 2 limits tb1 to those two kinds, and the tb3/tb4 conditions repeat the
        ' join keys while fixing their DIV to 3 and 4.
        strSQL += "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1.ToString & "  and   tb1.DIV between 1 and 2   and   tb1.TCD = tb3.TCD   and   tb1.HCD  =  tb3.HCD   and   tb1.TUKI  =  tb3.TUKI   and   tb1.区分  =  tb3.区分   and   tb3.DIV  =  3   and   tb1.TCD = tb4.TCD   and   tb1.HCD  =  tb4.HCD   and   tb1.TUKI  =  tb4.TUKI   and   tb1.区分  =  tb4.区分   and   tb4.DIV  =  4"

        ' Ordering by DIV puts the DIV 1 row ahead of the DIV 2 row for the same key.
        strSQL += " ORDER BY  tb1.DIV ASC"

        strSQL += ";"

        Try


            ' PrintExec receives the report name and the finished SQL, and its Boolean result
            ' becomes this method's result.
            If PrintExec("N1帳票01", strSQL) Then
                rtn = True
            End If


        Catch ex As Exception
            ' Rewraps the failure with "N1帳票01" placed directly before the original message, with
            ' no separator, and keeps the original as InnerException.
            Throw New Exception("N1帳票01" & ex.Message, ex)
        End Try

        Return rtn

    End Function

#End Region
#Region "【N2-1】新型コロナウイルス感染症対応 国民健康保険組合（条例・規約に基づく保険給付の制限等の状況）"
    ''' <summary>
    ''' 【N2-1】新型コロナウイルス感染症対応 国民健康保険組合（条例・規約に基づく保険給付の制限等の状況）帳票01
    ''' </summary>
    Public Function N2帳票01_Print() As Boolean
        ' Follows the same flow as N1帳票01_Print, but against N02_01 alone, with NN2 columns and no
        ' DIV restriction.
        Dim rtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = "select "

        strSQL += " tb1.TUKI as tb1_TUKI" '対象データ年月
        strSQL += ",tb1.TCD as tb1_TCD" '都道府県コード
        strSQL += ",tb1.HCD as tb1_HCD" '保険者コード
        strSQL += ",tb1.NENDO as tb1_NENDO" '年度
        strSQL += ",tb1.DIV as tb1_DIV" 'データ種
        strSQL += ",tb1.区分 as tb1_区分"
        ' The NN2 columns use the same block numbering as the NN1 columns in N1 (101–105, 110–115
        ' … 180–185, 191–195), taken from tb1 only.
        strSQL += ",tb1.NN2_101 as tb1_NN2_101"
        strSQL += ",tb1.NN2_102 as tb1_NN2_102"
        strSQL += ",tb1.NN2_103 as tb1_NN2_103"
        strSQL += ",tb1.NN2_104 as tb1_NN2_104"
        strSQL += ",tb1.NN2_105 as tb1_NN2_105"
        strSQL += ",tb1.NN2_110 as tb1_NN2_110"
        strSQL += ",tb1.NN2_111 as tb1_NN2_111"
        strSQL += ",tb1.NN2_112 as tb1_NN2_112"
        strSQL += ",tb1.NN2_113 as tb1_NN2_113"
        strSQL += ",tb1.NN2_114 as tb1_NN2_114"
        strSQL += ",tb1.NN2_115 as tb1_NN2_115"
        strSQL += ",tb1.NN2_120 as tb1_NN2_120"
        strSQL += ",tb1.NN2_121 as tb1_NN2_121"
        strSQL += ",tb1.NN2_122 as tb1_NN2_122"
        strSQL += ",tb1.NN2_123 as tb1_NN2_123"
        strSQL += ",tb1.NN2_124 as tb1_NN2_124"
        strSQL += ",tb1.NN2_125 as tb1_NN2_125"
        strSQL += ",tb1.NN2_130 as tb1_NN2_130"
        strSQL += ",tb1.NN2_131 as tb1_NN2_131"
        strSQL += ",tb1.NN2_132 as tb1_NN2_132"
        strSQL += ",tb1.NN2_133 as tb1_NN2_133"
        strSQL += ",tb1.NN2_134 as tb1_NN2_134"
        strSQL += ",tb1.NN2_135 as tb1_NN2_135"
        strSQL += ",tb1.NN2_140 as tb1_NN2_140"
        strSQL += ",tb1.NN2_141 as tb1_NN2_141"
        strSQL += ",tb1.NN2_142 as tb1_NN2_142"
        strSQL += ",tb1.NN2_143 as tb1_NN2_143"
        strSQL += ",tb1.NN2_144 as tb1_NN2_144"
        strSQL += ",tb1.NN2_145 as tb1_NN2_145"
        strSQL += ",tb1.NN2_150 as tb1_NN2_150"
        strSQL += ",tb1.NN2_151 as tb1_NN2_151"
        strSQL += ",tb1.NN2_152 as tb1_NN2_152"
        strSQL += ",tb1.NN2_153 as tb1_NN2_153"
        strSQL += ",tb1.NN2_154 as tb1_NN2_154"
        strSQL += ",tb1.NN2_155 as tb1_NN2_155"
        strSQL += ",tb1.NN2_160 as tb1_NN2_160"
        strSQL += ",tb1.NN2_161 as tb1_NN2_161"
        strSQL += ",tb1.NN2_162 as tb1_NN2_162"
        strSQL += ",tb1.NN2_163 as tb1_NN2_163"
        strSQL += ",tb1.NN2_164 as tb1_NN2_164"
        strSQL += ",tb1.NN2_165 as tb1_NN2_165"
        strSQL += ",tb1.NN2_170 as tb1_NN2_170"
        strSQL += ",tb1.NN2_171 as tb1_NN2_171"
        strSQL += ",tb1.NN2_172 as tb1_NN2_172"
        strSQL += ",tb1.NN2_173 as tb1_NN2_173"
        strSQL += ",tb1.NN2_174 as tb1_NN2_174"
        strSQL += ",tb1.NN2_175 as tb1_NN2_175"
        strSQL += ",tb1.NN2_180 as tb1_NN2_180"
        strSQL += ",tb1.NN2_181 as tb1_NN2_181"
        strSQL += ",tb1.NN2_182 as tb1_NN2_182"
        strSQL += ",tb1.NN2_183 as tb1_NN2_183"
        strSQL += ",tb1.NN2_184 as tb1_NN2_184"
        strSQL += ",tb1.NN2_185 as tb1_NN2_185"
        strSQL += ",tb1.NN2_191 as tb1_NN2_191"
        strSQL += ",tb1.NN2_192 as tb1_NN2_192"
        strSQL += ",tb1.NN2_193 as tb1_NN2_193"
        strSQL += ",tb1.NN2_194 as tb1_NN2_194"
        strSQL += ",tb1.NN2_195 as tb1_NN2_195"

        ' These are the same eleven era-year labels as in N1, with the same suffix meaning. Both
        ' methods compute them identically and should be changed together.
        strSQL += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        strSQL += ", hm1.TNM as hm1_TNM" '都道府県名(漢字)
        strSQL += ", hm1.HNM as hm1_HNM" '保険者名(漢字)
        strSQL += ", tm1.TNM as tm1_TNM" 'TNM
        ' Applies the same old-code rule as N1: oldhcd when it is positive, otherwise hcd, padded
        ' to three digits.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"
        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"
        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"
        strSQL += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim tmpDate As DateTime
        ' Applies the same month shift as N1, three months back for insurer numbers 0, 1–299 or
        ' 999 and two months back otherwise. It feeds both stuki and the gm3 era lookup.
        tmpDate = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSQL += ",'" & tmpDate & "' as stuki"

        ' There are no inner joins here, so every N02_01 row for the key is returned; if the key
        ' has none, the result is empty.
        strSQL += " from N02_01 as tb1"

        ' Left joins to the masters keep data rows whose insurer or prefecture is missing, with
        ' null names.
        strSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Uses the same GENGO range matching as N1, with dates formatted as yyyyMMdd.
        strSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & tmpDate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & tmpDate.ToString("yyyyMMdd") & "'"

        ' Unlike N1, DIV is not filtered, so all DIV values stored for the key appear. TUKI again
        ' compares against gﾈﾝｹﾞﾂ's default string form.
        strSQL += "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString

        ' Rows come out in ascending DIV order.
        strSQL += " ORDER BY  tb1.DIV ASC"

        strSQL += ";"

        Try


            ' The report name passed here tells PrintExec which report to produce; the SQL
            ' supplies its rows.
            If PrintExec("N2帳票01", strSQL) Then
                rtn = True
            End If


        Catch ex As Exception
            ' The rethrown message is "N2帳票01" followed directly by the original message, and the
            ' original exception is kept as the inner one.
            Throw New Exception("N2帳票01" & ex.Message, ex)
        End Try

        Return rtn

    End Function

#End Region

End Class
End Namespace
