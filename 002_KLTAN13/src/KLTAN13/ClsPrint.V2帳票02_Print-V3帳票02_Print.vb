' Builds and runs the SQL behind two printed reports, V2帳票02 and V3帳票02. The two methods of the
' partial ClsPrint page differ only in their source view (V02_01 or V03_01), their VN2_/VN3_
' column prefix and the report name they pass on. Each method reads the shared values gﾈﾝﾄﾞ,
' gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1, so these must be set before the call. It
' concatenates them into one SELECT string and hands that string to PrintExec together with the
' report name. Values computed in VB, such as the Wareki labels, 区分名 and stuki, are embedded as
' quoted constant columns, so every returned row carries the same copy of them.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports Microsoft.Reporting.WebForms
Imports System.Web

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Returns True only when PrintExec reports success for the V2帳票02 query. A False from
    ''' PrintExec leaves sts at False, and any exception leaves the method wrapped as shown at the
    ''' end.
    ''' </summary>
    Public Function V2帳票02_Print() As Boolean
        Dim sts As Boolean = False
        Dim sql As String = ""

        ' Every view column is aliased with a tb1_ prefix, which keeps the result-set names apart
        ' from the joined hm1_, tm1_ and gm columns (TNM exists in both hm1 and tm1). The VN2_
        ' numbers skip some values and put VN2_111 last, so a new column needs its own line here
        ' and in the matching V3 list.
        sql = "select "
        sql &= " tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.VN2_101 as tb1_VN2_101"
        sql &= ",tb1.VN2_102 as tb1_VN2_102"
        sql &= ",tb1.VN2_104 as tb1_VN2_104"
        sql &= ",tb1.VN2_105 as tb1_VN2_105"
        sql &= ",tb1.VN2_106 as tb1_VN2_106"
        sql &= ",tb1.VN2_107 as tb1_VN2_107"
        sql &= ",tb1.VN2_108 as tb1_VN2_108"
        sql &= ",tb1.VN2_115 as tb1_VN2_115"
        sql &= ",tb1.VN2_116 as tb1_VN2_116"
        sql &= ",tb1.VN2_118 as tb1_VN2_118"
        sql &= ",tb1.VN2_121 as tb1_VN2_121"
        sql &= ",tb1.VN2_122 as tb1_VN2_122"
        sql &= ",tb1.VN2_123 as tb1_VN2_123"
        sql &= ",tb1.VN2_124 as tb1_VN2_124"
        sql &= ",tb1.VN2_125 as tb1_VN2_125"
        sql &= ",tb1.VN2_126 as tb1_VN2_126"
        sql &= ",tb1.VN2_127 as tb1_VN2_127"
        sql &= ",tb1.VN2_128 as tb1_VN2_128"
        sql &= ",tb1.VN2_130 as tb1_VN2_130"
        sql &= ",tb1.VN2_131 as tb1_VN2_131"
        sql &= ",tb1.VN2_132 as tb1_VN2_132"
        sql &= ",tb1.VN2_133 as tb1_VN2_133"
        sql &= ",tb1.VN2_134 as tb1_VN2_134"
        sql &= ",tb1.VN2_135 as tb1_VN2_135"
        sql &= ",tb1.VN2_136 as tb1_VN2_136"
        sql &= ",tb1.VN2_137 as tb1_VN2_137"
        sql &= ",tb1.VN2_138 as tb1_VN2_138"
        sql &= ",tb1.VN2_140 as tb1_VN2_140"
        sql &= ",tb1.VN2_141 as tb1_VN2_141"
        sql &= ",tb1.VN2_142 as tb1_VN2_142"
        sql &= ",tb1.VN2_143 as tb1_VN2_143"
        sql &= ",tb1.VN2_144 as tb1_VN2_144"
        sql &= ",tb1.VN2_145 as tb1_VN2_145"
        sql &= ",tb1.VN2_146 as tb1_VN2_146"
        sql &= ",tb1.VN2_147 as tb1_VN2_147"
        sql &= ",tb1.VN2_148 as tb1_VN2_148"
        sql &= ",tb1.VN2_150 as tb1_VN2_150"
        sql &= ",tb1.VN2_151 as tb1_VN2_151"
        sql &= ",tb1.VN2_152 as tb1_VN2_152"
        sql &= ",tb1.VN2_153 as tb1_VN2_153"
        sql &= ",tb1.VN2_154 as tb1_VN2_154"
        sql &= ",tb1.VN2_155 as tb1_VN2_155"
        sql &= ",tb1.VN2_156 as tb1_VN2_156"
        sql &= ",tb1.VN2_157 as tb1_VN2_157"
        sql &= ",tb1.VN2_158 as tb1_VN2_158"
        sql &= ",tb1.VN2_160 as tb1_VN2_160"
        sql &= ",tb1.VN2_161 as tb1_VN2_161"
        sql &= ",tb1.VN2_162 as tb1_VN2_162"
        sql &= ",tb1.VN2_163 as tb1_VN2_163"
        sql &= ",tb1.VN2_164 as tb1_VN2_164"
        sql &= ",tb1.VN2_165 as tb1_VN2_165"
        sql &= ",tb1.VN2_166 as tb1_VN2_166"
        sql &= ",tb1.VN2_167 as tb1_VN2_167"
        sql &= ",tb1.VN2_168 as tb1_VN2_168"
        sql &= ",tb1.VN2_170 as tb1_VN2_170"
        sql &= ",tb1.VN2_171 as tb1_VN2_171"
        sql &= ",tb1.VN2_172 as tb1_VN2_172"
        sql &= ",tb1.VN2_173 as tb1_VN2_173"
        sql &= ",tb1.VN2_174 as tb1_VN2_174"
        sql &= ",tb1.VN2_175 as tb1_VN2_175"
        sql &= ",tb1.VN2_176 as tb1_VN2_176"
        sql &= ",tb1.VN2_177 as tb1_VN2_177"
        sql &= ",tb1.VN2_178 as tb1_VN2_178"
        sql &= ",tb1.VN2_180 as tb1_VN2_180"
        sql &= ",tb1.VN2_181 as tb1_VN2_181"
        sql &= ",tb1.VN2_182 as tb1_VN2_182"
        sql &= ",tb1.VN2_183 as tb1_VN2_183"
        sql &= ",tb1.VN2_184 as tb1_VN2_184"
        sql &= ",tb1.VN2_185 as tb1_VN2_185"
        sql &= ",tb1.VN2_186 as tb1_VN2_186"
        sql &= ",tb1.VN2_187 as tb1_VN2_187"
        sql &= ",tb1.VN2_188 as tb1_VN2_188"
        sql &= ",tb1.VN2_190 as tb1_VN2_190"
        sql &= ",tb1.VN2_191 as tb1_VN2_191"
        sql &= ",tb1.VN2_192 as tb1_VN2_192"
        sql &= ",tb1.VN2_193 as tb1_VN2_193"
        sql &= ",tb1.VN2_194 as tb1_VN2_194"
        sql &= ",tb1.VN2_195 as tb1_VN2_195"
        sql &= ",tb1.VN2_196 as tb1_VN2_196"
        sql &= ",tb1.VN2_197 as tb1_VN2_197"
        sql &= ",tb1.VN2_198 as tb1_VN2_198"
        sql &= ",tb1.VN2_200 as tb1_VN2_200"
        sql &= ",tb1.VN2_201 as tb1_VN2_201"
        sql &= ",tb1.VN2_202 as tb1_VN2_202"
        sql &= ",tb1.VN2_203 as tb1_VN2_203"
        sql &= ",tb1.VN2_204 as tb1_VN2_204"
        sql &= ",tb1.VN2_205 as tb1_VN2_205"
        sql &= ",tb1.VN2_206 as tb1_VN2_206"
        sql &= ",tb1.VN2_207 as tb1_VN2_207"
        sql &= ",tb1.VN2_208 as tb1_VN2_208"
        sql &= ",tb1.VN2_210 as tb1_VN2_210"
        sql &= ",tb1.VN2_211 as tb1_VN2_211"
        sql &= ",tb1.VN2_212 as tb1_VN2_212"
        sql &= ",tb1.VN2_213 as tb1_VN2_213"
        sql &= ",tb1.VN2_214 as tb1_VN2_214"
        sql &= ",tb1.VN2_215 as tb1_VN2_215"
        sql &= ",tb1.VN2_216 as tb1_VN2_216"
        sql &= ",tb1.VN2_217 as tb1_VN2_217"
        sql &= ",tb1.VN2_218 as tb1_VN2_218"
        sql &= ",tb1.VN2_221 as tb1_VN2_221"
        sql &= ",tb1.VN2_222 as tb1_VN2_222"
        sql &= ",tb1.VN2_223 as tb1_VN2_223"
        sql &= ",tb1.VN2_224 as tb1_VN2_224"
        sql &= ",tb1.VN2_225 as tb1_VN2_225"
        sql &= ",tb1.VN2_226 as tb1_VN2_226"
        sql &= ",tb1.VN2_227 as tb1_VN2_227"
        sql &= ",tb1.VN2_228 as tb1_VN2_228"
        sql &= ",tb1.VN2_111 as tb1_VN2_111"
        ' Wareki to Wareki05 are eleven constant text columns, one for each year from five before
        ' gﾈﾝﾄﾞ to five after. DateAdd with "yyyy" shifts by whole years, so Wareki3 uses gﾈﾝﾄﾞ
        ' plus three years and Wareki03 uses gﾈﾝﾄﾞ minus three. Replace removes every space from
        ' the returned text before it is wrapped in quotes.
        sql &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        ' hm1 and tm1 come from left joins, so these names are NULL for a tb1 row that has no
        ' matching master row, and the row itself is still returned.
        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"

        ' Chooses oldhcd when it is above zero and hcd otherwise, then pads it to three digits,
        ' with FM suppressing the leading blank. For example, hcd 7 gives 007 and oldhcd 45 gives
        ' 045. A NULL oldhcd fails the > 0 test and so falls back to hcd.
        sql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        ' Each GENGO join supplies the row whose range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ or stuki
        ' respectively, and exposes its GENGO and SDATE under the gm1, gm2 and gm3 aliases.
        sql &= ", gm1.GENGO as gm1_GENGO"
        sql &= ", gm1.SDATE as gm1_SDATE"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"
        sql &= ", gm3.GENGO as gm3_GENGO"
        sql &= ", gm3.SDATE as gm3_SDATE"

        ' 区分名 is computed once in VB from gikbn1 and gﾈﾝｹﾞﾂ and repeated on every row as a
        ' constant.
        sql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim stuki As Date
        ' In VB, And binds tighter than Or, so the test reads (1 <= number <= 299) Or number = 0
        ' Or number = 999. For gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ 150, 0 or 999, a June gﾈﾝｹﾞﾂ moves back three months
        ' to March; for 300 it moves back two months to April. IIf evaluates both DateAdd calls
        ' and returns an Object, which is converted to Date on assignment.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Unlike the join conditions, stuki is concatenated through the default Date-to-string
        ' conversion, so the text of this column follows the current culture rather than the
        ' yyyyMMdd form.
        sql &= ",'" & stuki & "' as stuki"

        sql &= " from V02_01 as tb1"

        ' Matching on both TCD and HCD ties each view row to the master entry for that pair. If
        ' more than one master row matched, the tb1 row would be repeated once per match.
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Dates are written as yyyyMMdd text so that the string comparison with SDATE and EDATE
        ' follows calendar order; this holds only when those columns use the same eight-digit
        ' form. When no range contains the date, the gm columns come back NULL.
        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' TCD, HCD and 区分 are compared as unquoted numbers, and TUKI as quoted text built from
        ' gﾈﾝｹﾞﾂ's default string form. Only rows matching all four current values are read.
        sql &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString()

        ' Sorting by DIV fixes the order in which rows reach PrintExec; without it, the database
        ' may return them in any order.
        sql &= " ORDER BY  tb1.DIV ASC"
        sql &= ";"
        Try
            ' PrintExec receives the report name and the finished SQL, and its Boolean result is
            ' the only thing that can set sts to True.
            If PrintExec("V2帳票02", sql) = True Then
                sts = True
            Else
            End If
        Catch ex As Exception
            ' The report name is joined to the message with no separator, and the original
            ' exception is kept as InnerException so its stack trace survives.
            Throw New Exception("V2帳票02" & ex.Message, ex)
        End Try
        Return sts
    End Function

    ''' <summary>
    ''' Same query shape and control flow as V2帳票02_Print, but it reads V03_01 and its VN3_ columns
    ''' and prints as V3帳票02. Any change to one query has to be repeated in the other to keep them
    ''' aligned.
    ''' </summary>
    Public Function V3帳票02_Print() As Boolean
        Dim sts As Boolean = False
        Dim sql As String = ""

        sql = "select "
        sql &= " tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.区分 as tb1_区分"
        ' The VN3_ list mirrors the VN2_ list number for number, including the gaps and VN3_111
        ' placed last.
        sql &= ",tb1.VN3_101 as tb1_VN3_101"
        sql &= ",tb1.VN3_102 as tb1_VN3_102"
        sql &= ",tb1.VN3_104 as tb1_VN3_104"
        sql &= ",tb1.VN3_105 as tb1_VN3_105"
        sql &= ",tb1.VN3_106 as tb1_VN3_106"
        sql &= ",tb1.VN3_107 as tb1_VN3_107"
        sql &= ",tb1.VN3_108 as tb1_VN3_108"
        sql &= ",tb1.VN3_115 as tb1_VN3_115"
        sql &= ",tb1.VN3_116 as tb1_VN3_116"
        sql &= ",tb1.VN3_118 as tb1_VN3_118"
        sql &= ",tb1.VN3_121 as tb1_VN3_121"
        sql &= ",tb1.VN3_122 as tb1_VN3_122"
        sql &= ",tb1.VN3_123 as tb1_VN3_123"
        sql &= ",tb1.VN3_124 as tb1_VN3_124"
        sql &= ",tb1.VN3_125 as tb1_VN3_125"
        sql &= ",tb1.VN3_126 as tb1_VN3_126"
        sql &= ",tb1.VN3_127 as tb1_VN3_127"
        sql &= ",tb1.VN3_128 as tb1_VN3_128"
        sql &= ",tb1.VN3_130 as tb1_VN3_130"
        sql &= ",tb1.VN3_131 as tb1_VN3_131"
        sql &= ",tb1.VN3_132 as tb1_VN3_132"
        sql &= ",tb1.VN3_133 as tb1_VN3_133"
        sql &= ",tb1.VN3_134 as tb1_VN3_134"
        sql &= ",tb1.VN3_135 as tb1_VN3_135"
        sql &= ",tb1.VN3_136 as tb1_VN3_136"
        sql &= ",tb1.VN3_137 as tb1_VN3_137"
        sql &= ",tb1.VN3_138 as tb1_VN3_138"
        sql &= ",tb1.VN3_140 as tb1_VN3_140"
        sql &= ",tb1.VN3_141 as tb1_VN3_141"
        sql &= ",tb1.VN3_142 as tb1_VN3_142"
        sql &= ",tb1.VN3_143 as tb1_VN3_143"
        sql &= ",tb1.VN3_144 as tb1_VN3_144"
        sql &= ",tb1.VN3_145 as tb1_VN3_145"
        sql &= ",tb1.VN3_146 as tb1_VN3_146"
        sql &= ",tb1.VN3_147 as tb1_VN3_147"
        sql &= ",tb1.VN3_148 as tb1_VN3_148"
        sql &= ",tb1.VN3_150 as tb1_VN3_150"
        sql &= ",tb1.VN3_151 as tb1_VN3_151"
        sql &= ",tb1.VN3_152 as tb1_VN3_152"
        sql &= ",tb1.VN3_153 as tb1_VN3_153"
        sql &= ",tb1.VN3_154 as tb1_VN3_154"
        sql &= ",tb1.VN3_155 as tb1_VN3_155"
        sql &= ",tb1.VN3_156 as tb1_VN3_156"
        sql &= ",tb1.VN3_157 as tb1_VN3_157"
        sql &= ",tb1.VN3_158 as tb1_VN3_158"
        sql &= ",tb1.VN3_160 as tb1_VN3_160"
        sql &= ",tb1.VN3_161 as tb1_VN3_161"
        sql &= ",tb1.VN3_162 as tb1_VN3_162"
        sql &= ",tb1.VN3_163 as tb1_VN3_163"
        sql &= ",tb1.VN3_164 as tb1_VN3_164"
        sql &= ",tb1.VN3_165 as tb1_VN3_165"
        sql &= ",tb1.VN3_166 as tb1_VN3_166"
        sql &= ",tb1.VN3_167 as tb1_VN3_167"
        sql &= ",tb1.VN3_168 as tb1_VN3_168"
        sql &= ",tb1.VN3_170 as tb1_VN3_170"
        sql &= ",tb1.VN3_171 as tb1_VN3_171"
        sql &= ",tb1.VN3_172 as tb1_VN3_172"
        sql &= ",tb1.VN3_173 as tb1_VN3_173"
        sql &= ",tb1.VN3_174 as tb1_VN3_174"
        sql &= ",tb1.VN3_175 as tb1_VN3_175"
        sql &= ",tb1.VN3_176 as tb1_VN3_176"
        sql &= ",tb1.VN3_177 as tb1_VN3_177"
        sql &= ",tb1.VN3_178 as tb1_VN3_178"
        sql &= ",tb1.VN3_180 as tb1_VN3_180"
        sql &= ",tb1.VN3_181 as tb1_VN3_181"
        sql &= ",tb1.VN3_182 as tb1_VN3_182"
        sql &= ",tb1.VN3_183 as tb1_VN3_183"
        sql &= ",tb1.VN3_184 as tb1_VN3_184"
        sql &= ",tb1.VN3_185 as tb1_VN3_185"
        sql &= ",tb1.VN3_186 as tb1_VN3_186"
        sql &= ",tb1.VN3_187 as tb1_VN3_187"
        sql &= ",tb1.VN3_188 as tb1_VN3_188"
        sql &= ",tb1.VN3_190 as tb1_VN3_190"
        sql &= ",tb1.VN3_191 as tb1_VN3_191"
        sql &= ",tb1.VN3_192 as tb1_VN3_192"
        sql &= ",tb1.VN3_193 as tb1_VN3_193"
        sql &= ",tb1.VN3_194 as tb1_VN3_194"
        sql &= ",tb1.VN3_195 as tb1_VN3_195"
        sql &= ",tb1.VN3_196 as tb1_VN3_196"
        sql &= ",tb1.VN3_197 as tb1_VN3_197"
        sql &= ",tb1.VN3_198 as tb1_VN3_198"
        sql &= ",tb1.VN3_200 as tb1_VN3_200"
        sql &= ",tb1.VN3_201 as tb1_VN3_201"
        sql &= ",tb1.VN3_202 as tb1_VN3_202"
        sql &= ",tb1.VN3_203 as tb1_VN3_203"
        sql &= ",tb1.VN3_204 as tb1_VN3_204"
        sql &= ",tb1.VN3_205 as tb1_VN3_205"
        sql &= ",tb1.VN3_206 as tb1_VN3_206"
        sql &= ",tb1.VN3_207 as tb1_VN3_207"
        sql &= ",tb1.VN3_208 as tb1_VN3_208"
        sql &= ",tb1.VN3_210 as tb1_VN3_210"
        sql &= ",tb1.VN3_211 as tb1_VN3_211"
        sql &= ",tb1.VN3_212 as tb1_VN3_212"
        sql &= ",tb1.VN3_213 as tb1_VN3_213"
        sql &= ",tb1.VN3_214 as tb1_VN3_214"
        sql &= ",tb1.VN3_215 as tb1_VN3_215"
        sql &= ",tb1.VN3_216 as tb1_VN3_216"
        sql &= ",tb1.VN3_217 as tb1_VN3_217"
        sql &= ",tb1.VN3_218 as tb1_VN3_218"
        sql &= ",tb1.VN3_221 as tb1_VN3_221"
        sql &= ",tb1.VN3_222 as tb1_VN3_222"
        sql &= ",tb1.VN3_223 as tb1_VN3_223"
        sql &= ",tb1.VN3_224 as tb1_VN3_224"
        sql &= ",tb1.VN3_225 as tb1_VN3_225"
        sql &= ",tb1.VN3_226 as tb1_VN3_226"
        sql &= ",tb1.VN3_227 as tb1_VN3_227"
        sql &= ",tb1.VN3_228 as tb1_VN3_228"
        sql &= ",tb1.VN3_111 as tb1_VN3_111"
        ' The same eleven year labels, from gﾈﾝﾄﾞ minus five years to plus five, are built exactly
        ' as in the V2 query.
        sql &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"

        ' Same oldhcd-over-hcd choice and three-digit zero padding as in the V2 query; a NULL or
        ' zero oldhcd falls back to hcd.
        sql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        sql &= ", gm1.GENGO as gm1_GENGO"
        sql &= ", gm1.SDATE as gm1_SDATE"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"
        sql &= ", gm3.GENGO as gm3_GENGO"
        sql &= ", gm3.SDATE as gm3_SDATE"

        sql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim stuki As Date
        ' Same month shift as in V2: an HCD of 1 to 299, 0 or 999 steps back three months, and any
        ' other value steps back two.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql &= ",'" & stuki & "' as stuki"

        ' Only the view differs from the V2 query from here on; the joins, filter and ordering are
        ' identical.
        sql &= " from V03_01 as tb1"

        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' The gm3 join uses the yyyyMMdd form of stuki, while the stuki column above carries its
        ' default string form.
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The filter uses the same four shared values as V2, so both reports select the same TCD,
        ' HCD, TUKI and 区分 combination from their own views.
        sql &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString()

        sql &= " ORDER BY  tb1.DIV ASC"
        sql &= ";"
        Try
            ' The report name passed here also prefixes any rethrown message below.
            If PrintExec("V3帳票02", sql) = True Then
                sts = True
            Else
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, with the report name placed
            ' directly before its message.
            Throw New Exception("V3帳票02" & ex.Message, ex)
        End Try
        Return sts
    End Function

End Class
End Namespace
