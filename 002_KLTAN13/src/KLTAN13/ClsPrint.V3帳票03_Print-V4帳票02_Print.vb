' Builds SQL for two report layouts and hands each query to PrintExec under its report name. Both
' methods follow the same path. They select one view's rows for a single TCD, HCD, TUKI and 区分,
' then add names from the master tables, era rows from GENGO and constant columns computed in VB,
' and return True only when PrintExec succeeds. The selection values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
' gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ and gikbn1 are read rather than passed, so they must be set before either call.
' The V4 query differs by also requiring a matching V04_02 row.
Imports KLTAN13.ClsMain
Imports KLTAN13.ClsCommon2
Imports KLTAN13.ClsDB44
Imports KLTAN13.ClsUtil1

Imports Microsoft.Reporting.WebForms
Imports System.Web.HttpContext

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns True only when PrintExec("V3帳票03", query) returns True, and False when it returns
    ''' False. Any exception escapes wrapped with the report name. The rows come from V03_01.
    ''' </summary>
    Public Function V3帳票03_Print() As Boolean
        ' This default stays in place unless PrintExec succeeds, so a False result from it makes
        ' this function return False.
        V3帳票03_Print = False
        Dim s As String = ""

        ' The query is built by plain string concatenation. Each column gets an alias that starts
        ' with its source (tb1_, hm1_, tm1_, gm1_ and so on), so same-named columns from different
        ' tables stay distinct in the result, such as TNM from both hm1 and tm1.
        s = "select "
        s &= " tb1.TUKI as tb1_TUKI"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"
        s &= ",tb1.NENDO as tb1_NENDO"
        s &= ",tb1.DIV as tb1_DIV"
        s &= ",tb1.区分 as tb1_区分"
        s &= ",tb1.VN3_101 as tb1_VN3_101"
        s &= ",tb1.VN3_102 as tb1_VN3_102"
        s &= ",tb1.VN3_104 as tb1_VN3_104"
        s &= ",tb1.VN3_105 as tb1_VN3_105"
        s &= ",tb1.VN3_106 as tb1_VN3_106"
        s &= ",tb1.VN3_107 as tb1_VN3_107"
        s &= ",tb1.VN3_108 as tb1_VN3_108"
        s &= ",tb1.VN3_115 as tb1_VN3_115"
        s &= ",tb1.VN3_116 as tb1_VN3_116"
        s &= ",tb1.VN3_118 as tb1_VN3_118"
        s &= ",tb1.VN3_121 as tb1_VN3_121"
        s &= ",tb1.VN3_122 as tb1_VN3_122"
        s &= ",tb1.VN3_123 as tb1_VN3_123"
        s &= ",tb1.VN3_124 as tb1_VN3_124"
        s &= ",tb1.VN3_125 as tb1_VN3_125"
        s &= ",tb1.VN3_126 as tb1_VN3_126"
        s &= ",tb1.VN3_127 as tb1_VN3_127"
        s &= ",tb1.VN3_128 as tb1_VN3_128"
        s &= ",tb1.VN3_130 as tb1_VN3_130"
        s &= ",tb1.VN3_131 as tb1_VN3_131"
        s &= ",tb1.VN3_132 as tb1_VN3_132"
        s &= ",tb1.VN3_133 as tb1_VN3_133"
        s &= ",tb1.VN3_134 as tb1_VN3_134"
        s &= ",tb1.VN3_135 as tb1_VN3_135"
        s &= ",tb1.VN3_136 as tb1_VN3_136"
        s &= ",tb1.VN3_137 as tb1_VN3_137"
        s &= ",tb1.VN3_138 as tb1_VN3_138"
        s &= ",tb1.VN3_140 as tb1_VN3_140"
        s &= ",tb1.VN3_141 as tb1_VN3_141"
        s &= ",tb1.VN3_142 as tb1_VN3_142"
        s &= ",tb1.VN3_143 as tb1_VN3_143"
        s &= ",tb1.VN3_144 as tb1_VN3_144"
        s &= ",tb1.VN3_145 as tb1_VN3_145"
        s &= ",tb1.VN3_146 as tb1_VN3_146"
        s &= ",tb1.VN3_147 as tb1_VN3_147"
        s &= ",tb1.VN3_148 as tb1_VN3_148"
        s &= ",tb1.VN3_150 as tb1_VN3_150"
        s &= ",tb1.VN3_151 as tb1_VN3_151"
        s &= ",tb1.VN3_152 as tb1_VN3_152"
        s &= ",tb1.VN3_153 as tb1_VN3_153"
        s &= ",tb1.VN3_154 as tb1_VN3_154"
        s &= ",tb1.VN3_155 as tb1_VN3_155"
        s &= ",tb1.VN3_156 as tb1_VN3_156"
        s &= ",tb1.VN3_157 as tb1_VN3_157"
        s &= ",tb1.VN3_158 as tb1_VN3_158"
        s &= ",tb1.VN3_160 as tb1_VN3_160"
        s &= ",tb1.VN3_161 as tb1_VN3_161"
        s &= ",tb1.VN3_162 as tb1_VN3_162"
        s &= ",tb1.VN3_163 as tb1_VN3_163"
        s &= ",tb1.VN3_164 as tb1_VN3_164"
        s &= ",tb1.VN3_165 as tb1_VN3_165"
        s &= ",tb1.VN3_166 as tb1_VN3_166"
        s &= ",tb1.VN3_167 as tb1_VN3_167"
        s &= ",tb1.VN3_168 as tb1_VN3_168"
        s &= ",tb1.VN3_170 as tb1_VN3_170"
        s &= ",tb1.VN3_171 as tb1_VN3_171"
        s &= ",tb1.VN3_172 as tb1_VN3_172"
        s &= ",tb1.VN3_173 as tb1_VN3_173"
        s &= ",tb1.VN3_174 as tb1_VN3_174"
        s &= ",tb1.VN3_175 as tb1_VN3_175"
        s &= ",tb1.VN3_176 as tb1_VN3_176"
        s &= ",tb1.VN3_177 as tb1_VN3_177"
        s &= ",tb1.VN3_178 as tb1_VN3_178"
        s &= ",tb1.VN3_180 as tb1_VN3_180"
        s &= ",tb1.VN3_181 as tb1_VN3_181"
        s &= ",tb1.VN3_182 as tb1_VN3_182"
        s &= ",tb1.VN3_183 as tb1_VN3_183"
        s &= ",tb1.VN3_184 as tb1_VN3_184"
        s &= ",tb1.VN3_185 as tb1_VN3_185"
        s &= ",tb1.VN3_186 as tb1_VN3_186"
        s &= ",tb1.VN3_187 as tb1_VN3_187"
        s &= ",tb1.VN3_188 as tb1_VN3_188"
        s &= ",tb1.VN3_190 as tb1_VN3_190"
        s &= ",tb1.VN3_191 as tb1_VN3_191"
        s &= ",tb1.VN3_192 as tb1_VN3_192"
        s &= ",tb1.VN3_193 as tb1_VN3_193"
        s &= ",tb1.VN3_194 as tb1_VN3_194"
        s &= ",tb1.VN3_195 as tb1_VN3_195"
        s &= ",tb1.VN3_196 as tb1_VN3_196"
        s &= ",tb1.VN3_197 as tb1_VN3_197"
        s &= ",tb1.VN3_198 as tb1_VN3_198"
        s &= ",tb1.VN3_200 as tb1_VN3_200"
        s &= ",tb1.VN3_201 as tb1_VN3_201"
        s &= ",tb1.VN3_202 as tb1_VN3_202"
        s &= ",tb1.VN3_203 as tb1_VN3_203"
        s &= ",tb1.VN3_204 as tb1_VN3_204"
        s &= ",tb1.VN3_205 as tb1_VN3_205"
        s &= ",tb1.VN3_206 as tb1_VN3_206"
        s &= ",tb1.VN3_207 as tb1_VN3_207"
        s &= ",tb1.VN3_208 as tb1_VN3_208"
        s &= ",tb1.VN3_210 as tb1_VN3_210"
        s &= ",tb1.VN3_211 as tb1_VN3_211"
        s &= ",tb1.VN3_212 as tb1_VN3_212"
        s &= ",tb1.VN3_213 as tb1_VN3_213"
        s &= ",tb1.VN3_214 as tb1_VN3_214"
        s &= ",tb1.VN3_215 as tb1_VN3_215"
        s &= ",tb1.VN3_216 as tb1_VN3_216"
        s &= ",tb1.VN3_217 as tb1_VN3_217"
        s &= ",tb1.VN3_218 as tb1_VN3_218"
        s &= ",tb1.VN3_221 as tb1_VN3_221"
        s &= ",tb1.VN3_222 as tb1_VN3_222"
        s &= ",tb1.VN3_223 as tb1_VN3_223"
        s &= ",tb1.VN3_224 as tb1_VN3_224"
        s &= ",tb1.VN3_225 as tb1_VN3_225"
        s &= ",tb1.VN3_226 as tb1_VN3_226"
        s &= ",tb1.VN3_227 as tb1_VN3_227"
        s &= ",tb1.VN3_228 as tb1_VN3_228"
        ' VN3_111 is selected after VN3_228, out of numeric order. This only changes its position
        ' in the column list, not its alias.
        s &= ",tb1.VN3_111 as tb1_VN3_111"
        ' Each Wareki column is a constant string literal, identical on every row: cm.GetWarekiR
        ' of gﾈﾝﾄﾞ with all spaces removed. Wareki1 to Wareki5 shift gﾈﾝﾄﾞ forward by 1 to 5
        ' years, and Wareki01 to Wareki05 shift it back by 1 to 5 years, giving eleven labels
        ' centred on gﾈﾝﾄﾞ.
        s &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        ' A negative DateAdd count moves backward, so for example Wareki03 is built from the date
        ' three years before gﾈﾝﾄﾞ.
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        s &= ", hm1.TNM as hm1_TNM"
        s &= ", hm1.HNM as hm1_HNM"
        s &= ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is greater than zero and hcd otherwise, zero-padded to three
        ' digits; FM drops the leading sign space that to_char would add. For example, hcd 7 with
        ' oldhcd 0 gives '007', and oldhcd 12 gives '012'. A null oldhcd fails the > 0 test and
        ' falls back to hcd.
        s &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE..EDATE range holds gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' syukei_date, in that order; the matching happens in the joins below.
        s &= ", gm1.GENGO as gm1_GENGO"
        s &= ", gm1.SDATE as gm1_SDATE"
        s &= ", gm2.GENGO as gm2_GENGO"
        s &= ", gm2.SDATE as gm2_SDATE"
        s &= ", gm3.GENGO as gm3_GENGO"
        s &= ", gm3.SDATE as gm3_SDATE"
        ' 区分名 is another literal computed in VB, from gikbn1 and gﾈﾝｹﾞﾂ, and repeated on every
        ' row.
        s &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' In VB, And binds tighter than Or, so the test reads as (HCD from 1 to 299) or HCD = 0 or
        ' HCD = 999. Those codes take gﾈﾝｹﾞﾂ minus three months, and all other codes take minus
        ' two. With gﾈﾝｹﾞﾂ in June, HCD 150 or 999 gives March, while HCD 300 gives April. IIf
        ' evaluates both DateAdd calls and returns an Object, which is converted to Date on
        ' assignment.
        Dim syukei_date As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' syukei_date is turned into text by VB's default Date-to-String conversion for the
        ' current culture, not the yyyyMMdd form the GENGO join uses, so the text of stuki depends
        ' on that culture.
        s &= ",'" & syukei_date & "' as stuki"

        ' The WHERE clause filters only tb1. Every other source is left-joined, so a missing
        ' master or era row leaves its columns null instead of dropping the tb1 row.
        s &= " from V03_01 as tb1"

        ' The match uses both TCD and HCD; hm1 supplies TNM, HNM and the formatted code.
        s &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era is found by range, comparing both sides as yyyyMMdd text, which sorts the same
        ' way as the dates while SDATE and EDATE share that eight-digit form. If more than one
        ' GENGO row's range covers the date, each tb1 row is repeated once per match.
        s &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        s &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' gm3 uses the month computed into syukei_date, so its era can differ from gm2's when the
        ' step back of two or three months crosses an era start.
        s &= " left join GENGO as gm3 on gm3.SDATE <= '" & syukei_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & syukei_date.ToString("yyyyMMdd") & "'"

        ' TCD, HCD and 区分 are inserted as bare numbers. TUKI is quoted and receives gﾈﾝｹﾞﾂ in its
        ' default string form, so it must match the text stored in TUKI.
        s &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString
        ' Rows reach PrintExec sorted by DIV in ascending order.
        s &= " ORDER BY  tb1.DIV ASC"
        s &= ";"

        ' PrintExec receives the report name and the finished SQL, and its Boolean result alone
        ' decides this function's return value.
        Try
            If PrintExec("V3帳票03", s) Then
                V3帳票03_Print = True
            End If
        Catch ex As Exception
            ' The report name is joined directly to the message with no separator. The original
            ' exception is kept as the InnerException, which preserves its stack trace.
            Throw New Exception("V3帳票03" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as V3帳票03_Print under the name V4帳票02. It reads V04_01 joined to
    ''' V04_02 and adds sixteen tb2 columns.
    ''' </summary>
    Public Function V4帳票02_Print() As Boolean
        V4帳票02_Print = False
        Dim s As String = ""

        s = "select "
        s &= " tb1.TUKI as tb1_TUKI"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"
        s &= ",tb1.NENDO as tb1_NENDO"
        s &= ",tb1.DIV as tb1_DIV"
        s &= ",tb1.区分 as tb1_区分"
        s &= ",tb1.VN4_101 as tb1_VN4_101"
        s &= ",tb1.VN4_102 as tb1_VN4_102"
        s &= ",tb1.VN4_104 as tb1_VN4_104"
        s &= ",tb1.VN4_105 as tb1_VN4_105"
        s &= ",tb1.VN4_106 as tb1_VN4_106"
        s &= ",tb1.VN4_107 as tb1_VN4_107"
        s &= ",tb1.VN4_108 as tb1_VN4_108"
        s &= ",tb1.VN4_115 as tb1_VN4_115"
        s &= ",tb1.VN4_116 as tb1_VN4_116"
        s &= ",tb1.VN4_118 as tb1_VN4_118"
        s &= ",tb1.VN4_121 as tb1_VN4_121"
        s &= ",tb1.VN4_122 as tb1_VN4_122"
        s &= ",tb1.VN4_123 as tb1_VN4_123"
        s &= ",tb1.VN4_124 as tb1_VN4_124"
        s &= ",tb1.VN4_125 as tb1_VN4_125"
        s &= ",tb1.VN4_126 as tb1_VN4_126"
        s &= ",tb1.VN4_127 as tb1_VN4_127"
        s &= ",tb1.VN4_128 as tb1_VN4_128"
        s &= ",tb1.VN4_130 as tb1_VN4_130"
        s &= ",tb1.VN4_131 as tb1_VN4_131"
        s &= ",tb1.VN4_132 as tb1_VN4_132"
        s &= ",tb1.VN4_133 as tb1_VN4_133"
        s &= ",tb1.VN4_134 as tb1_VN4_134"
        s &= ",tb1.VN4_135 as tb1_VN4_135"
        s &= ",tb1.VN4_136 as tb1_VN4_136"
        s &= ",tb1.VN4_137 as tb1_VN4_137"
        s &= ",tb1.VN4_138 as tb1_VN4_138"
        s &= ",tb1.VN4_140 as tb1_VN4_140"
        s &= ",tb1.VN4_141 as tb1_VN4_141"
        s &= ",tb1.VN4_142 as tb1_VN4_142"
        s &= ",tb1.VN4_143 as tb1_VN4_143"
        s &= ",tb1.VN4_144 as tb1_VN4_144"
        s &= ",tb1.VN4_145 as tb1_VN4_145"
        s &= ",tb1.VN4_146 as tb1_VN4_146"
        s &= ",tb1.VN4_147 as tb1_VN4_147"
        s &= ",tb1.VN4_148 as tb1_VN4_148"
        s &= ",tb1.VN4_150 as tb1_VN4_150"
        s &= ",tb1.VN4_151 as tb1_VN4_151"
        s &= ",tb1.VN4_152 as tb1_VN4_152"
        s &= ",tb1.VN4_153 as tb1_VN4_153"
        s &= ",tb1.VN4_154 as tb1_VN4_154"
        s &= ",tb1.VN4_155 as tb1_VN4_155"
        s &= ",tb1.VN4_156 as tb1_VN4_156"
        s &= ",tb1.VN4_157 as tb1_VN4_157"
        s &= ",tb1.VN4_158 as tb1_VN4_158"
        s &= ",tb1.VN4_160 as tb1_VN4_160"
        s &= ",tb1.VN4_161 as tb1_VN4_161"
        s &= ",tb1.VN4_162 as tb1_VN4_162"
        s &= ",tb1.VN4_163 as tb1_VN4_163"
        s &= ",tb1.VN4_164 as tb1_VN4_164"
        s &= ",tb1.VN4_165 as tb1_VN4_165"
        s &= ",tb1.VN4_166 as tb1_VN4_166"
        s &= ",tb1.VN4_167 as tb1_VN4_167"
        s &= ",tb1.VN4_168 as tb1_VN4_168"
        s &= ",tb1.VN4_170 as tb1_VN4_170"
        s &= ",tb1.VN4_171 as tb1_VN4_171"
        s &= ",tb1.VN4_172 as tb1_VN4_172"
        s &= ",tb1.VN4_173 as tb1_VN4_173"
        s &= ",tb1.VN4_174 as tb1_VN4_174"
        s &= ",tb1.VN4_175 as tb1_VN4_175"
        s &= ",tb1.VN4_176 as tb1_VN4_176"
        s &= ",tb1.VN4_177 as tb1_VN4_177"
        s &= ",tb1.VN4_178 as tb1_VN4_178"
        s &= ",tb1.VN4_180 as tb1_VN4_180"
        s &= ",tb1.VN4_181 as tb1_VN4_181"
        s &= ",tb1.VN4_182 as tb1_VN4_182"
        s &= ",tb1.VN4_183 as tb1_VN4_183"
        s &= ",tb1.VN4_184 as tb1_VN4_184"
        s &= ",tb1.VN4_185 as tb1_VN4_185"
        s &= ",tb1.VN4_186 as tb1_VN4_186"
        s &= ",tb1.VN4_187 as tb1_VN4_187"
        s &= ",tb1.VN4_188 as tb1_VN4_188"
        s &= ",tb1.VN4_190 as tb1_VN4_190"
        s &= ",tb1.VN4_191 as tb1_VN4_191"
        s &= ",tb1.VN4_192 as tb1_VN4_192"
        s &= ",tb1.VN4_193 as tb1_VN4_193"
        s &= ",tb1.VN4_194 as tb1_VN4_194"
        s &= ",tb1.VN4_195 as tb1_VN4_195"
        s &= ",tb1.VN4_196 as tb1_VN4_196"
        s &= ",tb1.VN4_197 as tb1_VN4_197"
        s &= ",tb1.VN4_198 as tb1_VN4_198"
        s &= ",tb1.VN4_200 as tb1_VN4_200"
        s &= ",tb1.VN4_201 as tb1_VN4_201"
        s &= ",tb1.VN4_202 as tb1_VN4_202"
        s &= ",tb1.VN4_203 as tb1_VN4_203"
        s &= ",tb1.VN4_204 as tb1_VN4_204"
        s &= ",tb1.VN4_205 as tb1_VN4_205"
        s &= ",tb1.VN4_206 as tb1_VN4_206"
        s &= ",tb1.VN4_207 as tb1_VN4_207"
        s &= ",tb1.VN4_208 as tb1_VN4_208"
        s &= ",tb1.VN4_210 as tb1_VN4_210"
        s &= ",tb1.VN4_211 as tb1_VN4_211"
        s &= ",tb1.VN4_212 as tb1_VN4_212"
        s &= ",tb1.VN4_213 as tb1_VN4_213"
        s &= ",tb1.VN4_214 as tb1_VN4_214"
        s &= ",tb1.VN4_215 as tb1_VN4_215"
        s &= ",tb1.VN4_216 as tb1_VN4_216"
        s &= ",tb1.VN4_217 as tb1_VN4_217"
        s &= ",tb1.VN4_218 as tb1_VN4_218"
        s &= ",tb1.VN4_221 as tb1_VN4_221"
        s &= ",tb1.VN4_222 as tb1_VN4_222"
        s &= ",tb1.VN4_223 as tb1_VN4_223"
        s &= ",tb1.VN4_224 as tb1_VN4_224"
        s &= ",tb1.VN4_225 as tb1_VN4_225"
        s &= ",tb1.VN4_226 as tb1_VN4_226"
        s &= ",tb1.VN4_227 as tb1_VN4_227"
        s &= ",tb1.VN4_228 as tb1_VN4_228"
        s &= ",tb1.VN4_111 as tb1_VN4_111"
        ' The tb2 columns are 632 to 638, then 631, then 641 to 648. Their values come from the
        ' inner-joined V04_02 row that shares TCD, HCD, TUKI and 区分 with tb1.
        s &= ",tb2.VN4_632 as tb2_VN4_632"
        s &= ",tb2.VN4_633 as tb2_VN4_633"
        s &= ",tb2.VN4_634 as tb2_VN4_634"
        s &= ",tb2.VN4_635 as tb2_VN4_635"
        s &= ",tb2.VN4_636 as tb2_VN4_636"
        s &= ",tb2.VN4_637 as tb2_VN4_637"
        s &= ",tb2.VN4_638 as tb2_VN4_638"
        s &= ",tb2.VN4_631 as tb2_VN4_631"
        s &= ",tb2.VN4_641 as tb2_VN4_641"
        s &= ",tb2.VN4_642 as tb2_VN4_642"
        s &= ",tb2.VN4_643 as tb2_VN4_643"
        s &= ",tb2.VN4_644 as tb2_VN4_644"
        s &= ",tb2.VN4_645 as tb2_VN4_645"
        s &= ",tb2.VN4_646 as tb2_VN4_646"
        s &= ",tb2.VN4_647 as tb2_VN4_647"
        s &= ",tb2.VN4_648 as tb2_VN4_648"
        ' The eleven Wareki literals and 区分名 are built exactly as in V3帳票03_Print, so both reports
        ' carry the same labels for the same selection.
        s &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        s &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        s &= ", hm1.TNM as hm1_TNM"
        s &= ", hm1.HNM as hm1_HNM"
        s &= ", tm1.TNM as tm1_TNM"
        s &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s &= ", gm1.GENGO as gm1_GENGO"
        s &= ", gm1.SDATE as gm1_SDATE"
        s &= ", gm2.GENGO as gm2_GENGO"
        s &= ", gm2.SDATE as gm2_SDATE"
        s &= ", gm3.GENGO as gm3_GENGO"
        s &= ", gm3.SDATE as gm3_SDATE"
        s &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Uses the same month rule as V3帳票03_Print: HCD 0, 1 to 299 or 999 steps back three
        ' months, and every other code steps back two.
        Dim syukei_date As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        s &= ",'" & syukei_date & "' as stuki"


        ' Apart from the tb2 join below, the joins, filter and ordering match V3帳票03_Print,
        ' reading V04_01 in place of V03_01.
        s &= " from V04_01 as tb1"
        ' This is an inner join, unlike the left joins that follow. A V04_01 row with no V04_02
        ' row matching all four keys is left out of the report, and a row with several matching
        ' V04_02 rows appears once per match.
        s &= " inner join V04_02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        s &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        s &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        s &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        s &= " left join GENGO as gm3 on gm3.SDATE <= '" & syukei_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & syukei_date.ToString("yyyyMMdd") & "'"

        ' Only tb1 is filtered; tb2 already agrees on these four values through the join, so its
        ' rows follow the same selection.
        s &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1.ToString
        s &= " ORDER BY  tb1.DIV ASC"
        s &= ";"

        Try
            ' Returns True only when PrintExec reports success for V4帳票02. Exceptions are wrapped
            ' at the catch below, just as in V3帳票03_Print.
            If PrintExec("V4帳票02", s) Then
                V4帳票02_Print = True
            End If
        Catch ex As Exception
            ' The prefix here is V4帳票02, so the message shows which of the two reports failed.
            Throw New Exception("V4帳票02" & ex.Message, ex)
        End Try

    End Function

End Class
End Namespace
