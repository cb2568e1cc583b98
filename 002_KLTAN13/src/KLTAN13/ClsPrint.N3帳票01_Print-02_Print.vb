' Builds one SQL query over table N03_01 and hands it, with a report name, to PrintExec, which
' produces the report output. The two functions here use the same query text and differ only in
' the report name they pass and the prefix on a rethrown error. Each row carries the N03_01
' figures, constant columns computed in code, insurer and prefecture names from left-joined
' masters, and era rows found by date range. The fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ,
' gﾈﾝﾄﾞ and gikbn1 are only read here, so they must hold the wanted values before either function
' runs. A function returns True only when PrintExec returns True.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Selects the N03_01 rows for one prefecture, insurer, month and category, then prints them as
    ''' report N3帳票01 through PrintExec.
    ''' </summary>
    Public Function N3帳票01_Print() As Boolean

        ' Assigning Nothing to a Boolean gives False, so the function returns False unless
        ' PrintExec reports success.
        Dim rtn As Boolean = Nothing
        Dim sql As String = ""

        ' SQL文
        sql = ""
        ' Every column gets an alias prefixed with its table alias, which keeps same-named columns
        ' such as TNM from hm1 and tm1 apart in the result.
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.区分 as tb1_区分"
        ' The NN3_ columns are copied one to one; the numbering skips values such as 106 to 109
        ' and 190. A column added to N03_01 reaches PrintExec only if it is also added here and in
        ' N3帳票02_Print.
        sql += ",tb1.NN3_101 as tb1_NN3_101"
        sql += ",tb1.NN3_102 as tb1_NN3_102"
        sql += ",tb1.NN3_103 as tb1_NN3_103"
        sql += ",tb1.NN3_104 as tb1_NN3_104"
        sql += ",tb1.NN3_105 as tb1_NN3_105"
        sql += ",tb1.NN3_110 as tb1_NN3_110"
        sql += ",tb1.NN3_111 as tb1_NN3_111"
        sql += ",tb1.NN3_112 as tb1_NN3_112"
        sql += ",tb1.NN3_113 as tb1_NN3_113"
        sql += ",tb1.NN3_114 as tb1_NN3_114"
        sql += ",tb1.NN3_115 as tb1_NN3_115"
        sql += ",tb1.NN3_120 as tb1_NN3_120"
        sql += ",tb1.NN3_121 as tb1_NN3_121"
        sql += ",tb1.NN3_122 as tb1_NN3_122"
        sql += ",tb1.NN3_123 as tb1_NN3_123"
        sql += ",tb1.NN3_124 as tb1_NN3_124"
        sql += ",tb1.NN3_125 as tb1_NN3_125"
        sql += ",tb1.NN3_130 as tb1_NN3_130"
        sql += ",tb1.NN3_131 as tb1_NN3_131"
        sql += ",tb1.NN3_132 as tb1_NN3_132"
        sql += ",tb1.NN3_133 as tb1_NN3_133"
        sql += ",tb1.NN3_134 as tb1_NN3_134"
        sql += ",tb1.NN3_135 as tb1_NN3_135"
        sql += ",tb1.NN3_140 as tb1_NN3_140"
        sql += ",tb1.NN3_141 as tb1_NN3_141"
        sql += ",tb1.NN3_142 as tb1_NN3_142"
        sql += ",tb1.NN3_143 as tb1_NN3_143"
        sql += ",tb1.NN3_144 as tb1_NN3_144"
        sql += ",tb1.NN3_145 as tb1_NN3_145"
        sql += ",tb1.NN3_150 as tb1_NN3_150"
        sql += ",tb1.NN3_151 as tb1_NN3_151"
        sql += ",tb1.NN3_152 as tb1_NN3_152"
        sql += ",tb1.NN3_153 as tb1_NN3_153"
        sql += ",tb1.NN3_154 as tb1_NN3_154"
        sql += ",tb1.NN3_155 as tb1_NN3_155"
        sql += ",tb1.NN3_160 as tb1_NN3_160"
        sql += ",tb1.NN3_161 as tb1_NN3_161"
        sql += ",tb1.NN3_162 as tb1_NN3_162"
        sql += ",tb1.NN3_163 as tb1_NN3_163"
        sql += ",tb1.NN3_164 as tb1_NN3_164"
        sql += ",tb1.NN3_165 as tb1_NN3_165"
        sql += ",tb1.NN3_170 as tb1_NN3_170"
        sql += ",tb1.NN3_171 as tb1_NN3_171"
        sql += ",tb1.NN3_172 as tb1_NN3_172"
        sql += ",tb1.NN3_173 as tb1_NN3_173"
        sql += ",tb1.NN3_174 as tb1_NN3_174"
        sql += ",tb1.NN3_175 as tb1_NN3_175"
        sql += ",tb1.NN3_180 as tb1_NN3_180"
        sql += ",tb1.NN3_181 as tb1_NN3_181"
        sql += ",tb1.NN3_182 as tb1_NN3_182"
        sql += ",tb1.NN3_183 as tb1_NN3_183"
        sql += ",tb1.NN3_184 as tb1_NN3_184"
        sql += ",tb1.NN3_185 as tb1_NN3_185"
        sql += ",tb1.NN3_191 as tb1_NN3_191"
        sql += ",tb1.NN3_192 as tb1_NN3_192"
        sql += ",tb1.NN3_193 as tb1_NN3_193"
        sql += ",tb1.NN3_194 as tb1_NN3_194"
        sql += ",tb1.NN3_195 as tb1_NN3_195"

        ' Code computes these year labels once and embeds them as string literals, so every
        ' returned row carries the same values. Each is the text from cm.GetWarekiR with all
        ' spaces removed, for gﾈﾝﾄﾞ moved by whole years.
        sql += ",'" + cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        ' Columns with a 0 after Wareki hold the years before gﾈﾝﾄﾞ. For example, Wareki03 comes
        ' from gﾈﾝﾄﾞ minus three years, while Wareki3 comes from plus three.
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"

        'ヘッダー
        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' The code shows oldhcd when it is greater than zero and hcd otherwise, formatted with
        ' FM000 to three digits with leading zeros and no padding space. For example, oldhcd 0 and
        ' hcd 7 give 007. When no insurer master row matches, both are null and so is the result.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' There are three era lookups, one per date, which are gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki. Each gives
        ' the era name and its start date.
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"
        ' This category label comes from gikbn1 and gﾈﾝｹﾞﾂ and is embedded as a constant like the
        ' Wareki columns.
        sql += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"
        ' Insurer numbers 0, 1 to 299 and 999 take the month three months before gﾈﾝｹﾞﾂ; any other
        ' number, such as 300, takes two months before. With gﾈﾝｹﾞﾂ in June, this gives March or
        ' April. IIf evaluates both DateAdd calls and returns Object, which is converted back to
        ' Date.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) _
                                    Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 _
                                    Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 _
                            , DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Here stuki is joined into the text by VB's implicit Date-to-String conversion, not by
        ' the yyyyMMdd format used for the era join below.
        sql += ",'" + stuki + "' as stuki"
        ' テーブル
        sql += " from N03_01 as tb1"
        'ヘッド
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' The left joins keep each N03_01 row even when a master row is missing, and its master
        ' columns are then null.
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The era match is a range test on yyyyMMdd strings, which sort in date order. If no GENGO
        ' row covers the date, the era columns are null. If more than one row covers it, each
        ' N03_01 row appears once per match.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        ' This join uses the same stuki value as the stuki column, so the era shown fits the
        ' computed month.
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        ' Codes and category go in as unquoted numbers, while the month is quoted text converted
        ' from the gﾈﾝｹﾞﾂ date. No row is matched unless TUKI holds the same text that this
        ' conversion yields.
        sql += "  where tb1.TCD  =   " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.HCD  =   " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.TUKI  =   '" + gﾈﾝｹﾞﾂ + "'  and   tb1.区分 =  " + gikbn1.ToString
        ' DIV sets the order in which rows reach the report.
        sql += " ORDER BY  tb1.DIV ASC"

        '最後に　；　をつける
        sql += ";"

        ' Exceptions from PrintExec are not swallowed here; they leave the function wrapped by the
        ' Catch below.
        Try
            '帳票出力処理関数PrintExecで出力する
            If PrintExec("N3帳票01", sql) Then rtn = True
        Catch ex As Exception
            ' The report name is put directly before the original message with no separator, and
            ' the original exception is kept as the inner exception for its stack trace.
            Throw New Exception("N3帳票01" + ex.Message, ex)
        End Try

        ' A normal return is False only when PrintExec returned False; a failure surfaces as an
        ' exception, not as False.
        Return rtn

    End Function
    ''' <summary>
    ''' This is the same query and flow as N3帳票01_Print on table N03_01, but the report name passed
    ''' to PrintExec is N3帳票02. A change to the query in one function has to be repeated in the
    ''' other to keep the two reports in step.
    ''' </summary>
    Public Function N3帳票02_Print() As Boolean

        ' As above, Nothing here is False, which is kept unless PrintExec succeeds.
        Dim rtn As Boolean = Nothing
        Dim sql As String = ""

        ' SQL文
        sql = ""
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.NN3_101 as tb1_NN3_101"
        sql += ",tb1.NN3_102 as tb1_NN3_102"
        sql += ",tb1.NN3_103 as tb1_NN3_103"
        sql += ",tb1.NN3_104 as tb1_NN3_104"
        sql += ",tb1.NN3_105 as tb1_NN3_105"
        sql += ",tb1.NN3_110 as tb1_NN3_110"
        sql += ",tb1.NN3_111 as tb1_NN3_111"
        sql += ",tb1.NN3_112 as tb1_NN3_112"
        sql += ",tb1.NN3_113 as tb1_NN3_113"
        sql += ",tb1.NN3_114 as tb1_NN3_114"
        sql += ",tb1.NN3_115 as tb1_NN3_115"
        sql += ",tb1.NN3_120 as tb1_NN3_120"
        sql += ",tb1.NN3_121 as tb1_NN3_121"
        sql += ",tb1.NN3_122 as tb1_NN3_122"
        sql += ",tb1.NN3_123 as tb1_NN3_123"
        sql += ",tb1.NN3_124 as tb1_NN3_124"
        sql += ",tb1.NN3_125 as tb1_NN3_125"
        sql += ",tb1.NN3_130 as tb1_NN3_130"
        sql += ",tb1.NN3_131 as tb1_NN3_131"
        sql += ",tb1.NN3_132 as tb1_NN3_132"
        sql += ",tb1.NN3_133 as tb1_NN3_133"
        sql += ",tb1.NN3_134 as tb1_NN3_134"
        sql += ",tb1.NN3_135 as tb1_NN3_135"
        sql += ",tb1.NN3_140 as tb1_NN3_140"
        sql += ",tb1.NN3_141 as tb1_NN3_141"
        sql += ",tb1.NN3_142 as tb1_NN3_142"
        sql += ",tb1.NN3_143 as tb1_NN3_143"
        sql += ",tb1.NN3_144 as tb1_NN3_144"
        sql += ",tb1.NN3_145 as tb1_NN3_145"
        sql += ",tb1.NN3_150 as tb1_NN3_150"
        sql += ",tb1.NN3_151 as tb1_NN3_151"
        sql += ",tb1.NN3_152 as tb1_NN3_152"
        sql += ",tb1.NN3_153 as tb1_NN3_153"
        sql += ",tb1.NN3_154 as tb1_NN3_154"
        sql += ",tb1.NN3_155 as tb1_NN3_155"
        sql += ",tb1.NN3_160 as tb1_NN3_160"
        sql += ",tb1.NN3_161 as tb1_NN3_161"
        sql += ",tb1.NN3_162 as tb1_NN3_162"
        sql += ",tb1.NN3_163 as tb1_NN3_163"
        sql += ",tb1.NN3_164 as tb1_NN3_164"
        sql += ",tb1.NN3_165 as tb1_NN3_165"
        sql += ",tb1.NN3_170 as tb1_NN3_170"
        sql += ",tb1.NN3_171 as tb1_NN3_171"
        sql += ",tb1.NN3_172 as tb1_NN3_172"
        sql += ",tb1.NN3_173 as tb1_NN3_173"
        sql += ",tb1.NN3_174 as tb1_NN3_174"
        sql += ",tb1.NN3_175 as tb1_NN3_175"
        sql += ",tb1.NN3_180 as tb1_NN3_180"
        sql += ",tb1.NN3_181 as tb1_NN3_181"
        sql += ",tb1.NN3_182 as tb1_NN3_182"
        sql += ",tb1.NN3_183 as tb1_NN3_183"
        sql += ",tb1.NN3_184 as tb1_NN3_184"
        sql += ",tb1.NN3_185 as tb1_NN3_185"
        sql += ",tb1.NN3_191 as tb1_NN3_191"
        sql += ",tb1.NN3_192 as tb1_NN3_192"
        sql += ",tb1.NN3_193 as tb1_NN3_193"
        sql += ",tb1.NN3_194 as tb1_NN3_194"
        sql += ",tb1.NN3_195 as tb1_NN3_195"

        ' These are the same constant year labels as in N3帳票01_Print, built from gﾈﾝﾄﾞ with
        ' offsets of plus and minus one to five years.
        sql += ",'" + cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        sql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"

        'ヘッダー
        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' This uses the same three-digit insurer code rule, where oldhcd wins when greater than
        ' zero.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"
        sql += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"
        ' The month is three months back for insurer numbers 0, 1 to 299 and 999, and two months
        ' back otherwise, as in N3帳票01_Print.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) _
                                    Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 _
                                    Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 _
                            , DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' This also uses implicit Date-to-String conversion for stuki, like the first function.
        sql += ",'" + stuki + "' as stuki"
        ' テーブル
        sql += " from N03_01 as tb1"
        'ヘッド
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        sql += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        ' The era range lookup for stuki gives null era columns when no GENGO row covers that
        ' date.
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        ' The filter is the same one on prefecture, insurer, month text and category, so both
        ' reports see identical rows.
        sql += "  where tb1.TCD  =   " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.HCD  =   " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.TUKI  =   '" + gﾈﾝｹﾞﾂ + "'  and   tb1.区分 =  " + gikbn1.ToString
        sql += " ORDER BY  tb1.DIV ASC"

        '最後に　；　をつける
        sql += ";"

        Try
            '帳票出力処理関数PrintExecで出力する
            If PrintExec("N3帳票02", sql) Then rtn = True
        Catch ex As Exception
            ' The prefix N3帳票02 tells which report failed when the error reaches the caller.
            Throw New Exception("N3帳票02" + ex.Message, ex)
        End Try

        Return rtn

    End Function
End Class
End Namespace
