' Recomputes derived amount columns of N04_01 rows and rolls their totals into the matching N04_05
' rows. One joined query selects N04_01 (tb1) and N04_05 (tb2) rows that share TCD, HCD, TUKI and
' 区分 for the current global key and the given 区分. For each joined row it derives the *3 columns as
' differences and the 191–195 columns as sums across nine column groups, then writes them back to
' N04_01. It then writes N04_05 columns 501–505 from the N4更新3_V50x helpers plus running totals,
' and 601–605 from those plus the N4更新3_V60x helpers. The reader is disposed in Finally, and
' errors are rethrown with the method name prefixed.
Imports System.Data.SqlClient
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class ClsKousin

    ''' <summary>
    ''' gikbn1 filters both tables on 区分. The function returns True when it returns at all, because
    ''' every failure leaves through the rethrow in Catch; a query with no rows also returns True.
    ''' </summary>
    Public Function N4更新3(gikbn1 As Integer) As Boolean

        Dim sql As String
        ' Per-row values read from tb1; each is overwritten on every loop pass, so nothing carries
        ' over from the previous row.
        Dim sNN4_101 As Decimal
        Dim sNN4_102 As Decimal
        Dim sNN4_104 As Decimal
        Dim sNN4_105 As Decimal
        Dim sNN4_111 As Decimal
        Dim sNN4_112 As Decimal
        Dim sNN4_114 As Decimal
        Dim sNN4_115 As Decimal
        Dim sNN4_121 As Decimal
        Dim sNN4_122 As Decimal
        Dim sNN4_124 As Decimal
        Dim sNN4_125 As Decimal
        Dim sNN4_131 As Decimal
        Dim sNN4_132 As Decimal
        Dim sNN4_134 As Decimal
        Dim sNN4_135 As Decimal
        Dim sNN4_141 As Decimal
        Dim sNN4_142 As Decimal
        Dim sNN4_144 As Decimal
        Dim sNN4_145 As Decimal
        Dim sNN4_151 As Decimal
        Dim sNN4_152 As Decimal
        Dim sNN4_154 As Decimal
        Dim sNN4_155 As Decimal
        Dim sNN4_161 As Decimal
        Dim sNN4_162 As Decimal
        Dim sNN4_164 As Decimal
        Dim sNN4_165 As Decimal
        Dim sNN4_171 As Decimal
        Dim sNN4_172 As Decimal
        Dim sNN4_174 As Decimal
        Dim sNN4_175 As Decimal
        Dim sNN4_181 As Decimal
        Dim sNN4_182 As Decimal
        Dim sNN4_184 As Decimal
        Dim sNN4_185 As Decimal

        ' These are computed in the loop rather than read, even though the query also selects the
        ' stored columns of the same names.
        Dim sNN4_103 As Decimal
        Dim sNN4_113 As Decimal
        Dim sNN4_123 As Decimal
        Dim sNN4_133 As Decimal
        Dim sNN4_143 As Decimal
        Dim sNN4_153 As Decimal
        Dim sNN4_163 As Decimal
        Dim sNN4_173 As Decimal
        Dim sNN4_183 As Decimal
        Dim sNN4_191 As Decimal
        Dim sNN4_192 As Decimal
        Dim sNN4_193 As Decimal
        Dim sNN4_194 As Decimal
        Dim sNN4_195 As Decimal

        ' Filled per row from the N4更新3_V501 to N4更新3_V505 helpers.
        Dim sNN4_501 As Decimal
        Dim sNN4_502 As Decimal
        Dim sNN4_503 As Decimal
        Dim sNN4_504 As Decimal
        Dim sNN4_505 As Decimal

        ' Running totals over all rows read so far in this call. They start at the Decimal default
        ' of 0 and are never reset, so the N04_05 update for the nth row includes the 19x sums of
        ' rows 1 through n.
        Dim 累計191 As Decimal
        Dim 累計192 As Decimal
        Dim 累計193 As Decimal
        Dim 累計194 As Decimal
        Dim 累計195 As Decimal

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim tReturn As Boolean = False

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb2.PKSEQ as tb2_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.NN4_101 as tb1_NN4_101"
        sql = sql & ",tb1.NN4_102 as tb1_NN4_102"
        sql = sql & ",tb1.NN4_103 as tb1_NN4_103"
        sql = sql & ",tb1.NN4_104 as tb1_NN4_104"
        sql = sql & ",tb1.NN4_105 as tb1_NN4_105"
        sql = sql & ",tb1.NN4_110 as tb1_NN4_110"
        sql = sql & ",tb1.NN4_111 as tb1_NN4_111"
        sql = sql & ",tb1.NN4_112 as tb1_NN4_112"
        sql = sql & ",tb1.NN4_113 as tb1_NN4_113"
        sql = sql & ",tb1.NN4_114 as tb1_NN4_114"
        sql = sql & ",tb1.NN4_115 as tb1_NN4_115"
        sql = sql & ",tb1.NN4_120 as tb1_NN4_120"
        sql = sql & ",tb1.NN4_121 as tb1_NN4_121"
        sql = sql & ",tb1.NN4_122 as tb1_NN4_122"
        sql = sql & ",tb1.NN4_123 as tb1_NN4_123"
        sql = sql & ",tb1.NN4_124 as tb1_NN4_124"
        sql = sql & ",tb1.NN4_125 as tb1_NN4_125"
        sql = sql & ",tb1.NN4_130 as tb1_NN4_130"
        sql = sql & ",tb1.NN4_131 as tb1_NN4_131"
        sql = sql & ",tb1.NN4_132 as tb1_NN4_132"
        sql = sql & ",tb1.NN4_133 as tb1_NN4_133"
        sql = sql & ",tb1.NN4_134 as tb1_NN4_134"
        sql = sql & ",tb1.NN4_135 as tb1_NN4_135"
        sql = sql & ",tb1.NN4_140 as tb1_NN4_140"
        sql = sql & ",tb1.NN4_141 as tb1_NN4_141"
        sql = sql & ",tb1.NN4_142 as tb1_NN4_142"
        sql = sql & ",tb1.NN4_143 as tb1_NN4_143"
        sql = sql & ",tb1.NN4_144 as tb1_NN4_144"
        sql = sql & ",tb1.NN4_145 as tb1_NN4_145"
        sql = sql & ",tb1.NN4_150 as tb1_NN4_150"
        sql = sql & ",tb1.NN4_151 as tb1_NN4_151"
        sql = sql & ",tb1.NN4_152 as tb1_NN4_152"
        sql = sql & ",tb1.NN4_153 as tb1_NN4_153"
        sql = sql & ",tb1.NN4_154 as tb1_NN4_154"
        sql = sql & ",tb1.NN4_155 as tb1_NN4_155"
        sql = sql & ",tb1.NN4_160 as tb1_NN4_160"
        sql = sql & ",tb1.NN4_161 as tb1_NN4_161"
        sql = sql & ",tb1.NN4_162 as tb1_NN4_162"
        sql = sql & ",tb1.NN4_163 as tb1_NN4_163"
        sql = sql & ",tb1.NN4_164 as tb1_NN4_164"
        sql = sql & ",tb1.NN4_165 as tb1_NN4_165"
        sql = sql & ",tb1.NN4_170 as tb1_NN4_170"
        sql = sql & ",tb1.NN4_171 as tb1_NN4_171"
        sql = sql & ",tb1.NN4_172 as tb1_NN4_172"
        sql = sql & ",tb1.NN4_173 as tb1_NN4_173"
        sql = sql & ",tb1.NN4_174 as tb1_NN4_174"
        sql = sql & ",tb1.NN4_175 as tb1_NN4_175"
        sql = sql & ",tb1.NN4_180 as tb1_NN4_180"
        sql = sql & ",tb1.NN4_181 as tb1_NN4_181"
        sql = sql & ",tb1.NN4_182 as tb1_NN4_182"
        sql = sql & ",tb1.NN4_183 as tb1_NN4_183"
        sql = sql & ",tb1.NN4_184 as tb1_NN4_184"
        sql = sql & ",tb1.NN4_185 as tb1_NN4_185"
        sql = sql & ",tb1.NN4_191 as tb1_NN4_191"
        sql = sql & ",tb1.NN4_192 as tb1_NN4_192"
        sql = sql & ",tb1.NN4_193 as tb1_NN4_193"
        sql = sql & ",tb1.NN4_194 as tb1_NN4_194"
        sql = sql & ",tb1.NN4_195 as tb1_NN4_195"
        sql = sql & ",tb2.NN4_501 as tb2_NN4_501"
        sql = sql & ",tb2.NN4_502 as tb2_NN4_502"
        sql = sql & ",tb2.NN4_503 as tb2_NN4_503"
        sql = sql & ",tb2.NN4_504 as tb2_NN4_504"
        sql = sql & ",tb2.NN4_505 as tb2_NN4_505"
        sql = sql & ",tb2.NN4_601 as tb2_NN4_601"
        sql = sql & ",tb2.NN4_602 as tb2_NN4_602"
        sql = sql & ",tb2.NN4_603 as tb2_NN4_603"
        sql = sql & ",tb2.NN4_604 as tb2_NN4_604"
        sql = sql & ",tb2.NN4_605 as tb2_NN4_605"
        sql = sql & " from N04_01 as tb1"
        sql = sql & " inner join N04_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' TCD and HCD are concatenated as bare numbers, while TUKI is quoted as a string literal
        ' from gﾈﾝｹﾞﾂ.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' and  tb1.区分 =  " & gikbn1.ToString & " and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb1.TUKI = tb2.TUKI  and  tb1.区分 = tb2.区分"

        Try

            dr = db.ExecuteSql2(sql)

            ' With no matching rows, nothing is updated and the method still succeeds.
            If dr.HasRows = True Then

                Do While dr.Read()

                    '読んできたものは全部セットする
                    sNN4_101 = dr("tb1_NN4_101")
                    ' Each column is implicitly converted to Decimal. A DBNull value fails that
                    ' conversion, and the error ends up in the Catch below.
                    sNN4_102 = dr("tb1_NN4_102")
                    sNN4_104 = dr("tb1_NN4_104")
                    sNN4_105 = dr("tb1_NN4_105")
                    sNN4_111 = dr("tb1_NN4_111")
                    sNN4_112 = dr("tb1_NN4_112")
                    sNN4_114 = dr("tb1_NN4_114")
                    sNN4_115 = dr("tb1_NN4_115")
                    sNN4_121 = dr("tb1_NN4_121")
                    sNN4_122 = dr("tb1_NN4_122")
                    sNN4_124 = dr("tb1_NN4_124")
                    sNN4_125 = dr("tb1_NN4_125")
                    sNN4_131 = dr("tb1_NN4_131")
                    sNN4_132 = dr("tb1_NN4_132")
                    sNN4_134 = dr("tb1_NN4_134")
                    sNN4_135 = dr("tb1_NN4_135")
                    sNN4_141 = dr("tb1_NN4_141")
                    sNN4_142 = dr("tb1_NN4_142")
                    sNN4_144 = dr("tb1_NN4_144")
                    sNN4_145 = dr("tb1_NN4_145")
                    sNN4_151 = dr("tb1_NN4_151")
                    sNN4_152 = dr("tb1_NN4_152")
                    sNN4_154 = dr("tb1_NN4_154")
                    sNN4_155 = dr("tb1_NN4_155")
                    sNN4_161 = dr("tb1_NN4_161")
                    sNN4_162 = dr("tb1_NN4_162")
                    sNN4_164 = dr("tb1_NN4_164")
                    sNN4_165 = dr("tb1_NN4_165")
                    sNN4_171 = dr("tb1_NN4_171")
                    sNN4_172 = dr("tb1_NN4_172")
                    sNN4_174 = dr("tb1_NN4_174")
                    sNN4_175 = dr("tb1_NN4_175")
                    sNN4_181 = dr("tb1_NN4_181")
                    sNN4_182 = dr("tb1_NN4_182")
                    sNN4_184 = dr("tb1_NN4_184")
                    sNN4_185 = dr("tb1_NN4_185")

                    ' Each x3 value is x2 minus x4 minus x5. For example, 102 = 100, 104 = 30 and
                    ' 105 = 20 give 103 = 50.
                    sNN4_103 = sNN4_102 - sNN4_104 - sNN4_105
                    sNN4_113 = sNN4_112 - sNN4_114 - sNN4_115
                    sNN4_123 = sNN4_122 - sNN4_124 - sNN4_125
                    sNN4_133 = sNN4_132 - sNN4_134 - sNN4_135
                    sNN4_143 = sNN4_142 - sNN4_144 - sNN4_145
                    sNN4_153 = sNN4_152 - sNN4_154 - sNN4_155
                    sNN4_163 = sNN4_162 - sNN4_164 - sNN4_165
                    sNN4_173 = sNN4_172 - sNN4_174 - sNN4_175
                    sNN4_183 = sNN4_182 - sNN4_184 - sNN4_185

                    ' Column 191 sums the first column of each of the nine groups 10x to 18x, and
                    ' 192–195 do the same for columns 2–5.
                    sNN4_191 = sNN4_101 + sNN4_111 + sNN4_121 + sNN4_131 + sNN4_141 + sNN4_151 + sNN4_161 + sNN4_171 + sNN4_181
                    sNN4_192 = sNN4_102 + sNN4_112 + sNN4_122 + sNN4_132 + sNN4_142 + sNN4_152 + sNN4_162 + sNN4_172 + sNN4_182
                    ' This sum uses the x3 values derived just above, so the subtraction block
                    ' must run before it.
                    sNN4_193 = sNN4_103 + sNN4_113 + sNN4_123 + sNN4_133 + sNN4_143 + sNN4_153 + sNN4_163 + sNN4_173 + sNN4_183
                    sNN4_194 = sNN4_104 + sNN4_114 + sNN4_124 + sNN4_134 + sNN4_144 + sNN4_154 + sNN4_164 + sNN4_174 + sNN4_184
                    sNN4_195 = sNN4_105 + sNN4_115 + sNN4_125 + sNN4_135 + sNN4_145 + sNN4_155 + sNN4_165 + sNN4_175 + sNN4_185

                    ' The helpers are called once per joined row, before that row's N04_05 update
                    ' is built.
                    sNN4_501 = N4更新3_V501()
                    sNN4_502 = N4更新3_V502()
                    sNN4_503 = N4更新3_V503()
                    sNN4_504 = N4更新3_V504()
                    sNN4_505 = N4更新3_V505()

                    累計191 = 累計191 + sNN4_191
                    累計192 = 累計192 + sNN4_192
                    累計193 = 累計193 + sNN4_193
                    累計194 = 累計194 + sNN4_194
                    累計195 = 累計195 + sNN4_195

                    ' Decimal values are concatenated straight into the statement text, and only
                    ' the single tb1 row identified by its PKSEQ is updated.
                    sql = "UPDATE N04_01 SET "
                    sql = sql & " NN4_103 =  " & sNN4_103
                    sql = sql & ",NN4_113 =  " & sNN4_113
                    sql = sql & ",NN4_123 =  " & sNN4_123
                    sql = sql & ",NN4_133 =  " & sNN4_133
                    sql = sql & ",NN4_143 =  " & sNN4_143
                    sql = sql & ",NN4_153 =  " & sNN4_153
                    sql = sql & ",NN4_163 =  " & sNN4_163
                    sql = sql & ",NN4_173 =  " & sNN4_173
                    sql = sql & ",NN4_183 =  " & sNN4_183
                    sql = sql & ",NN4_191 =  " & sNN4_191
                    sql = sql & ",NN4_192 =  " & sNN4_192
                    sql = sql & ",NN4_193 =  " & sNN4_193
                    sql = sql & ",NN4_194 =  " & sNN4_194
                    sql = sql & ",NN4_195 =  " & sNN4_195
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    db.ExecuteSql(sql)

                    sql = "UPDATE N04_05 SET "
                    ' In VB, & binds more loosely than +, so the helper value and the running
                    ' total are added first and then appended. For example, if rows with 191 = 10
                    ' and then 5 each get 100 from N4更新3_V501, the first N04_05 row gets 110 and
                    ' the second gets 115.
                    sql = sql & " NN4_501 =  " & sNN4_501 + 累計191
                    sql = sql & ",NN4_502 =  " & sNN4_502 + 累計192
                    sql = sql & ",NN4_503 =  " & sNN4_503 + 累計193
                    sql = sql & ",NN4_504 =  " & sNN4_504 + 累計194
                    sql = sql & ",NN4_505 =  " & sNN4_505 + 累計195
                    ' Column 601 repeats the 501 value and adds N4更新3_V601; the same pattern holds
                    ' for 602–605.
                    sql = sql & ",NN4_601 =  " & sNN4_501 + 累計191 + N4更新3_V601()
                    sql = sql & ",NN4_602 =  " & sNN4_502 + 累計192 + N4更新3_V602()
                    sql = sql & ",NN4_603 =  " & sNN4_503 + 累計193 + N4更新3_V603()
                    sql = sql & ",NN4_604 =  " & sNN4_504 + 累計194 + N4更新3_V604()
                    sql = sql & ",NN4_605 =  " & sNN4_505 + 累計195 + N4更新3_V605()
                    ' Targets the tb2 row that was joined to this tb1 row.
                    sql += " where PKSEQ = " & dr("tb2_PKSEQ") & ";"

                    db.ExecuteSql(sql)

                Loop

            End If

            ' Reached only after the reader is exhausted without an exception.
            tReturn = True

        Catch oExcept As Exception
            ' Keeps the original exception as InnerException. Updates already executed for earlier
            ' rows are not reverted by this method.
            Throw New Exception("N4更新3 " & oExcept.Message, oExcept)
        Finally
            ' dr is still Nothing here if ExecuteSql2 threw before returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return tReturn

    End Function

End Class
End Namespace
