' Recomputes derived figures in the N02_01 and N03_01 rows picked out by the public key fields and
' writes them back one row at a time. Each method builds a select filtered on TCD, HCD, TUKI and
' 区分, using the fields and its own argument. It reads every matching row, derives nine difference
' values and five group totals in Decimal, and issues one UPDATE per row keyed on PKSEQ. Both
' methods follow the same steps and differ only in table and column prefix. Callers must set the
' key fields before calling either method, and neither method reads the other's table.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousin
    ''' <summary>
    ''' Matched against TCD in both selects. It is appended without quotes, so the column is
    ''' compared as a number, and a field left unset filters on 0.
    ''' </summary>
    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Matched against HCD in the same unquoted numeric way, so it must hold the intended value
    ''' before either update method runs.
    ''' </summary>
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Matched against TUKI as a quoted literal. VB's string conversion of the Date produces the
    ''' text, so it follows the current culture's short date form and leaves out a midnight time.
    ''' </summary>
    Public gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Both update methods take a parameter with this same name, which hides this field inside
    ''' them, so their 区分 filter always comes from the argument passed in.
    ''' </summary>
    Public gikbn1 As Integer

    ''' <summary>
    ''' Recalculates the x03 differences and the 19x totals for every N02_01 row matching the key
    ''' fields and the given 区分. It returns True when all rows are written and throws a wrapped
    ''' exception otherwise.
    ''' </summary>
    Public Function N2更新2(gikbn1 As Integer) As Boolean
        Dim cdr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        ' The select lists every NN2 column with a tb1_ alias, but only PKSEQ and the x01, x02,
        ' x04 and x05 columns of groups 10 to 18 are read below.
        Dim strSQL = "select "

        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.帳票区分 as tb1_帳票区分"
        strSQL += ",tb1.区分 as tb1_区分"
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

        strSQL += ",tb1.SEL as tb1_SEL"
        strSQL += ",tb1.CDATE as tb1_CDATE"
        strSQL += " from N02_01 as tb1"

        '条件
        strSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        ' The key values are joined straight into the statement text, so each field's string form
        ' decides what the database compares.
        strSQL += "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' The Date turns into text here through VB's & conversion, and the single quotes make the
        ' database read it as a literal.
        strSQL += "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strSQL += " and  tb1.区分 =  " & gikbn1.ToString
        Try
            ' The select runs first and returns all matching rows. With no rows, the loop is
            ' skipped and the method still returns True.
            cdr = db.ExecuteSql2(strSQL)
            If cdr.HasRows Then
                While cdr.Read
                    ' Each column value arrives as Object and is converted to Decimal on
                    ' assignment. A NULL column yields DBNull, which cannot convert, so the
                    ' resulting exception stops the loop. Updates already issued for earlier rows
                    ' are not undone here.
                    Dim nn101 As Decimal = cdr("tb1_NN2_101")
                    Dim nn102 As Decimal = cdr("tb1_NN2_102")
                    Dim nn104 As Decimal = cdr("tb1_NN2_104")
                    Dim nn105 As Decimal = cdr("tb1_NN2_105")
                    Dim nn111 As Decimal = cdr("tb1_NN2_111")
                    Dim nn112 As Decimal = cdr("tb1_NN2_112")
                    Dim nn114 As Decimal = cdr("tb1_NN2_114")
                    Dim nn115 As Decimal = cdr("tb1_NN2_115")
                    Dim nn121 As Decimal = cdr("tb1_NN2_121")
                    Dim nn122 As Decimal = cdr("tb1_NN2_122")
                    Dim nn124 As Decimal = cdr("tb1_NN2_124")
                    Dim nn125 As Decimal = cdr("tb1_NN2_125")
                    Dim nn131 As Decimal = cdr("tb1_NN2_131")
                    Dim nn132 As Decimal = cdr("tb1_NN2_132")
                    Dim nn134 As Decimal = cdr("tb1_NN2_134")
                    Dim nn135 As Decimal = cdr("tb1_NN2_135")
                    Dim nn141 As Decimal = cdr("tb1_NN2_141")
                    Dim nn142 As Decimal = cdr("tb1_NN2_142")
                    Dim nn144 As Decimal = cdr("tb1_NN2_144")
                    Dim nn145 As Decimal = cdr("tb1_NN2_145")
                    Dim nn151 As Decimal = cdr("tb1_NN2_151")
                    Dim nn152 As Decimal = cdr("tb1_NN2_152")
                    Dim nn154 As Decimal = cdr("tb1_NN2_154")
                    Dim nn155 As Decimal = cdr("tb1_NN2_155")
                    Dim nn161 As Decimal = cdr("tb1_NN2_161")
                    Dim nn162 As Decimal = cdr("tb1_NN2_162")
                    Dim nn164 As Decimal = cdr("tb1_NN2_164")
                    Dim nn165 As Decimal = cdr("tb1_NN2_165")
                    Dim nn171 As Decimal = cdr("tb1_NN2_171")
                    Dim nn172 As Decimal = cdr("tb1_NN2_172")
                    Dim nn174 As Decimal = cdr("tb1_NN2_174")
                    Dim nn175 As Decimal = cdr("tb1_NN2_175")
                    Dim nn181 As Decimal = cdr("tb1_NN2_181")
                    Dim nn182 As Decimal = cdr("tb1_NN2_182")
                    Dim nn184 As Decimal = cdr("tb1_NN2_184")
                    Dim nn185 As Decimal = cdr("tb1_NN2_185")
                    ' Each x03 value is the group's x02 minus its x04 and x05. For example,
                    ' NN2_102 = 1000, NN2_104 = 300 and NN2_105 = 200 give NN2_103 = 500. Whatever
                    ' x03 value was stored before is ignored and overwritten.
                    Dim n2_103 As Decimal = nn102 - nn104 - nn105
                    Dim n2_113 As Decimal = nn112 - nn114 - nn115
                    Dim n2_123 As Decimal = nn122 - nn124 - nn125
                    Dim n2_133 As Decimal = nn132 - nn134 - nn135
                    Dim n2_143 As Decimal = nn142 - nn144 - nn145
                    Dim n2_153 As Decimal = nn152 - nn154 - nn155
                    Dim n2_163 As Decimal = nn162 - nn164 - nn165
                    Dim n2_173 As Decimal = nn172 - nn174 - nn175
                    Dim n2_183 As Decimal = nn182 - nn184 - nn185
                    ' strSQL is reused for the update, so the select text is discarded once the
                    ' first row is reached. Each row gets its own statement that touches only the
                    ' recomputed columns.
                    strSQL = "UPDATE N02_01 SET "
                    strSQL += " NN2_103 =  " & n2_103
                    strSQL += ",NN2_113 =  " & n2_113
                    strSQL += ",NN2_123 =  " & n2_123
                    strSQL += ",NN2_133 =  " & n2_133
                    strSQL += ",NN2_143 =  " & n2_143
                    strSQL += ",NN2_153 =  " & n2_153
                    strSQL += ",NN2_163 =  " & n2_163
                    strSQL += ",NN2_173 =  " & n2_173
                    strSQL += ",NN2_183 =  " & n2_183
                    ' The 19x columns total the nine groups 10 to 18: 191 sums the x01 values, 192
                    ' the x02, 193 the derived x03, 194 the x04 and 195 the x05. Because + binds
                    ' tighter than &, each sum is finished in Decimal before it is turned into
                    ' text.
                    strSQL += ",NN2_191 =  " & nn101 + nn111 + nn121 + nn131 + nn141 + nn151 + nn161 + nn171 + nn181

                    strSQL += ",NN2_192 =  " & nn102 + nn112 + nn122 + nn132 + nn142 + nn152 + nn162 + nn172 + nn182

                    ' Since every x03 is x02 - x04 - x05, this total always equals NN2_192 -
                    ' NN2_194 - NN2_195. With one group at 1000, 300 and 200 and the others zero,
                    ' 192 through 195 become 1000, 500, 300 and 200.
                    strSQL += ",NN2_193 =  " & n2_103 + n2_113 + n2_123 + n2_133 + n2_143 + n2_153 + n2_163 + n2_173 + n2_183

                    strSQL += ",NN2_194 =  " & nn104 + nn114 + nn124 + nn134 + nn144 + nn154 + nn164 + nn174 + nn184

                    strSQL += ",NN2_195 =  " & nn105 + nn115 + nn125 + nn135 + nn145 + nn155 + nn165 + nn175 + nn185

                    ' PKSEQ comes from the current reader row and limits the update to that one
                    ' record. The semicolon ends the statement.
                    strSQL += " where PKSEQ = " & cdr("tb1_PKSEQ") & ";"
                    ' The update runs while the reader is still open on the select's results. The
                    ' loop then moves to the next matching row.
                    db.ExecuteSql(strSQL)

                End While
            End If
            ' Reached only when nothing threw, so the method returns True on every normal
            ' completion, including when no rows matched.
            rtn = True
        Catch ex As Exception
            ' A failure in the select, a conversion or an update is rethrown with the method name
            ' prefixed and the original kept as the inner exception. The initial False is
            ' therefore never returned.
            Throw New Exception("N2更新2 " + ex.Message, ex)
        Finally
            ' The reader is disposed after success or failure. It is still Nothing only when the
            ' select itself threw before assignment.
            If cdr IsNot Nothing Then
                cdr.Dispose()
            End If
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' Does for N03_01 and its NN3 columns exactly what N2更新2 does for N02_01, with the same key
    ''' fields, formulas and error wrapping.
    ''' </summary>
    Public Function N3更新2(gikbn1 As Integer) As Boolean
        Dim cdr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim strSQL = "select "

        ' This list stops at NN3_195 and, unlike the N02_01 select, leaves out SEL and CDATE.
        ' Nothing below reads either one.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.帳票区分 as tb1_帳票区分"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += ",tb1.NN3_101 as tb1_NN3_101"
        strSQL += ",tb1.NN3_102 as tb1_NN3_102"
        strSQL += ",tb1.NN3_103 as tb1_NN3_103"
        strSQL += ",tb1.NN3_104 as tb1_NN3_104"
        strSQL += ",tb1.NN3_105 as tb1_NN3_105"
        strSQL += ",tb1.NN3_110 as tb1_NN3_110"
        strSQL += ",tb1.NN3_111 as tb1_NN3_111"
        strSQL += ",tb1.NN3_112 as tb1_NN3_112"
        strSQL += ",tb1.NN3_113 as tb1_NN3_113"
        strSQL += ",tb1.NN3_114 as tb1_NN3_114"
        strSQL += ",tb1.NN3_115 as tb1_NN3_115"
        strSQL += ",tb1.NN3_120 as tb1_NN3_120"
        strSQL += ",tb1.NN3_121 as tb1_NN3_121"
        strSQL += ",tb1.NN3_122 as tb1_NN3_122"
        strSQL += ",tb1.NN3_123 as tb1_NN3_123"
        strSQL += ",tb1.NN3_124 as tb1_NN3_124"
        strSQL += ",tb1.NN3_125 as tb1_NN3_125"
        strSQL += ",tb1.NN3_130 as tb1_NN3_130"
        strSQL += ",tb1.NN3_131 as tb1_NN3_131"
        strSQL += ",tb1.NN3_132 as tb1_NN3_132"
        strSQL += ",tb1.NN3_133 as tb1_NN3_133"
        strSQL += ",tb1.NN3_134 as tb1_NN3_134"
        strSQL += ",tb1.NN3_135 as tb1_NN3_135"
        strSQL += ",tb1.NN3_140 as tb1_NN3_140"
        strSQL += ",tb1.NN3_141 as tb1_NN3_141"
        strSQL += ",tb1.NN3_142 as tb1_NN3_142"
        strSQL += ",tb1.NN3_143 as tb1_NN3_143"
        strSQL += ",tb1.NN3_144 as tb1_NN3_144"
        strSQL += ",tb1.NN3_145 as tb1_NN3_145"
        strSQL += ",tb1.NN3_150 as tb1_NN3_150"
        strSQL += ",tb1.NN3_151 as tb1_NN3_151"
        strSQL += ",tb1.NN3_152 as tb1_NN3_152"
        strSQL += ",tb1.NN3_153 as tb1_NN3_153"
        strSQL += ",tb1.NN3_154 as tb1_NN3_154"
        strSQL += ",tb1.NN3_155 as tb1_NN3_155"
        strSQL += ",tb1.NN3_160 as tb1_NN3_160"
        strSQL += ",tb1.NN3_161 as tb1_NN3_161"
        strSQL += ",tb1.NN3_162 as tb1_NN3_162"
        strSQL += ",tb1.NN3_163 as tb1_NN3_163"
        strSQL += ",tb1.NN3_164 as tb1_NN3_164"
        strSQL += ",tb1.NN3_165 as tb1_NN3_165"
        strSQL += ",tb1.NN3_170 as tb1_NN3_170"
        strSQL += ",tb1.NN3_171 as tb1_NN3_171"
        strSQL += ",tb1.NN3_172 as tb1_NN3_172"
        strSQL += ",tb1.NN3_173 as tb1_NN3_173"
        strSQL += ",tb1.NN3_174 as tb1_NN3_174"
        strSQL += ",tb1.NN3_175 as tb1_NN3_175"
        strSQL += ",tb1.NN3_180 as tb1_NN3_180"
        strSQL += ",tb1.NN3_181 as tb1_NN3_181"
        strSQL += ",tb1.NN3_182 as tb1_NN3_182"
        strSQL += ",tb1.NN3_183 as tb1_NN3_183"
        strSQL += ",tb1.NN3_184 as tb1_NN3_184"
        strSQL += ",tb1.NN3_185 as tb1_NN3_185"
        strSQL += ",tb1.NN3_191 as tb1_NN3_191"
        strSQL += ",tb1.NN3_192 as tb1_NN3_192"
        strSQL += ",tb1.NN3_193 as tb1_NN3_193"
        strSQL += ",tb1.NN3_194 as tb1_NN3_194"
        strSQL += ",tb1.NN3_195 as tb1_NN3_195"

        strSQL += " from N03_01 as tb1"

        '条件
        strSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL += "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' As in N2更新2, the Date field becomes the TUKI literal through VB's string conversion, so
        ' its text depends on the current culture.
        strSQL += "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' The parameter hides the field of the same name, so the caller's argument picks the 区分
        ' rows.
        strSQL += " and  tb1.区分 =  " & gikbn1.ToString
        Try
            ' Every row matching all four conditions is visited in turn. An empty result skips the
            ' loop and still counts as success.
            cdr = db.ExecuteSql2(strSQL)
            If cdr.HasRows Then
                While cdr.Read
                    ' Conversion from the reader's Object to Decimal happens here. A NULL in any
                    ' of these columns throws and ends the whole run at this row.
                    Dim nn101 As Decimal = cdr("tb1_NN3_101")
                    Dim nn102 As Decimal = cdr("tb1_NN3_102")
                    Dim nn104 As Decimal = cdr("tb1_NN3_104")
                    Dim nn105 As Decimal = cdr("tb1_NN3_105")
                    Dim nn111 As Decimal = cdr("tb1_NN3_111")
                    Dim nn112 As Decimal = cdr("tb1_NN3_112")
                    Dim nn114 As Decimal = cdr("tb1_NN3_114")
                    Dim nn115 As Decimal = cdr("tb1_NN3_115")
                    Dim nn121 As Decimal = cdr("tb1_NN3_121")
                    Dim nn122 As Decimal = cdr("tb1_NN3_122")
                    Dim nn124 As Decimal = cdr("tb1_NN3_124")
                    Dim nn125 As Decimal = cdr("tb1_NN3_125")
                    Dim nn131 As Decimal = cdr("tb1_NN3_131")
                    Dim nn132 As Decimal = cdr("tb1_NN3_132")
                    Dim nn134 As Decimal = cdr("tb1_NN3_134")
                    Dim nn135 As Decimal = cdr("tb1_NN3_135")
                    Dim nn141 As Decimal = cdr("tb1_NN3_141")
                    Dim nn142 As Decimal = cdr("tb1_NN3_142")
                    Dim nn144 As Decimal = cdr("tb1_NN3_144")
                    Dim nn145 As Decimal = cdr("tb1_NN3_145")
                    Dim nn151 As Decimal = cdr("tb1_NN3_151")
                    Dim nn152 As Decimal = cdr("tb1_NN3_152")
                    Dim nn154 As Decimal = cdr("tb1_NN3_154")
                    Dim nn155 As Decimal = cdr("tb1_NN3_155")
                    Dim nn161 As Decimal = cdr("tb1_NN3_161")
                    Dim nn162 As Decimal = cdr("tb1_NN3_162")
                    Dim nn164 As Decimal = cdr("tb1_NN3_164")
                    Dim nn165 As Decimal = cdr("tb1_NN3_165")
                    Dim nn171 As Decimal = cdr("tb1_NN3_171")
                    Dim nn172 As Decimal = cdr("tb1_NN3_172")
                    Dim nn174 As Decimal = cdr("tb1_NN3_174")
                    Dim nn175 As Decimal = cdr("tb1_NN3_175")
                    Dim nn181 As Decimal = cdr("tb1_NN3_181")
                    Dim nn182 As Decimal = cdr("tb1_NN3_182")
                    Dim nn184 As Decimal = cdr("tb1_NN3_184")
                    Dim nn185 As Decimal = cdr("tb1_NN3_185")
                    ' Same difference rule as the N02 version: x03 = x02 - x04 - x05 for each of
                    ' the nine groups, so 1000, 300 and 200 give 500.
                    Dim n3_103 As Decimal = nn102 - nn104 - nn105
                    Dim n3_113 As Decimal = nn112 - nn114 - nn115
                    Dim n3_123 As Decimal = nn122 - nn124 - nn125
                    Dim n3_133 As Decimal = nn132 - nn134 - nn135
                    Dim n3_143 As Decimal = nn142 - nn144 - nn145
                    Dim n3_153 As Decimal = nn152 - nn154 - nn155
                    Dim n3_163 As Decimal = nn162 - nn164 - nn165
                    Dim n3_173 As Decimal = nn172 - nn174 - nn175
                    Dim n3_183 As Decimal = nn182 - nn184 - nn185
                    ' A new statement is built for each row, replacing the earlier text in strSQL.
                    strSQL = "UPDATE N03_01 SET "
                    strSQL += " NN3_103 =  " & n3_103
                    strSQL += ",NN3_113 =  " & n3_113
                    strSQL += ",NN3_123 =  " & n3_123
                    strSQL += ",NN3_133 =  " & n3_133
                    strSQL += ",NN3_143 =  " & n3_143
                    strSQL += ",NN3_153 =  " & n3_153
                    strSQL += ",NN3_163 =  " & n3_163
                    strSQL += ",NN3_173 =  " & n3_173
                    strSQL += ",NN3_183 =  " & n3_183
                    ' NN3_191 sums the nine x01 values. For example, 100 in each group gives 900.
                    ' The other totals below follow the same grouping for x02, x03, x04 and x05.
                    strSQL += ",NN3_191 =  " & nn101 + nn111 + nn121 + nn131 + nn141 + nn151 + nn161 + nn171 + nn181

                    strSQL += ",NN3_192 =  " & nn102 + nn112 + nn122 + nn132 + nn142 + nn152 + nn162 + nn172 + nn182

                    ' This total is always NN3_192 minus NN3_194 minus NN3_195, since it is built
                    ' from the derived x03 values.
                    strSQL += ",NN3_193 =  " & n3_103 + n3_113 + n3_123 + n3_133 + n3_143 + n3_153 + n3_163 + n3_173 + n3_183

                    strSQL += ",NN3_194 =  " & nn104 + nn114 + nn124 + nn134 + nn144 + nn154 + nn164 + nn174 + nn184

                    strSQL += ",NN3_195 =  " & nn105 + nn115 + nn125 + nn135 + nn145 + nn155 + nn165 + nn175 + nn185

                    ' The current row's PKSEQ makes this update change only the record just read.
                    strSQL += " where PKSEQ = " & cdr("tb1_PKSEQ") & ";"
                    db.ExecuteSql(strSQL)

                End While
            End If
            ' Set only after every matching row has been updated without error.
            rtn = True
        Catch ex As Exception
            ' The method name prefix tells which table's recalculation failed, since both methods
            ' otherwise raise the same kinds of errors.
            Throw New Exception("N3更新2 " + ex.Message, ex)
        Finally
            ' Releases the reader whether the loop finished or threw. A failed select leaves cdr
            ' as Nothing, and this check skips it.
            If cdr IsNot Nothing Then
                cdr.Dispose()
            End If
        End Try

        Return rtn
    End Function
End Class
End Namespace
