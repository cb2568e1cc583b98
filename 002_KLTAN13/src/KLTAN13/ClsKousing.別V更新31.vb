' Recalculates rows of 別表V for one combination of TCD, HCD, TUKI, NENDO and 区分. The function
' selects the matching rows and, for each row, decides which amount columns to clear from the
' month and year in TUKI and NENDO and from the gikbn1 argument. It then writes the kept or
' cleared values back with one UPDATE per row keyed by PKSEQ. Every filter value except 区分 comes
' from the class fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ, so those must be set
' before the call. The same UPDATE rebuilds the totals V_91A to V_96A from the values just decided
' and resets a fixed set of A-suffixed columns to 0.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' gikbn1 is matched against 区分 in the WHERE clause and also drives extra clearing. Any nonzero
    ''' value zeroes the V_1…V_6 group and the V_51A…V_130A groups, and the values 2, 3 or 5 also
    ''' zero the V_56…V_72 groups. The function returns True on completion, including when no row
    ''' matches.
    ''' </summary>
    Public Function 別V更新31( gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 produced a reader
        ' before anything failed.
        Dim dr As OdbcDataReader = Nothing
        ' Only set to True after every row is processed; since the Catch always rethrows, the
        ' function either returns True or throws.
        Dim _myret As Boolean = False
        Dim strSQL As String
        Dim strSQLU As String

        ' Every selected column is aliased with a tb1_ prefix, and the row loop reads values only
        ' by these aliases, so renaming or removing one here needs the same change in the dr(...)
        ' lookups below.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.V_1 as tb1_V_1"
        strSQL = strSQL & ",tb1.V_3 as tb1_V_3"
        strSQL = strSQL & ",tb1.V_4 as tb1_V_4"
        strSQL = strSQL & ",tb1.V_5 as tb1_V_5"
        strSQL = strSQL & ",tb1.V_111 as tb1_V_111"
        strSQL = strSQL & ",tb1.V_6 as tb1_V_6"
        strSQL = strSQL & ",tb1.V_12 as tb1_V_12"
        strSQL = strSQL & ",tb1.V_14 as tb1_V_14"
        strSQL = strSQL & ",tb1.V_15 as tb1_V_15"
        strSQL = strSQL & ",tb1.V_16 as tb1_V_16"
        strSQL = strSQL & ",tb1.V_113 as tb1_V_113"
        strSQL = strSQL & ",tb1.V_17 as tb1_V_17"
        strSQL = strSQL & ",tb1.V_111A as tb1_V_111A"
        strSQL = strSQL & ",tb1.V_23 as tb1_V_23"
        strSQL = strSQL & ",tb1.V_25 as tb1_V_25"
        strSQL = strSQL & ",tb1.V_26 as tb1_V_26"
        strSQL = strSQL & ",tb1.V_27 as tb1_V_27"
        strSQL = strSQL & ",tb1.V_115 as tb1_V_115"
        strSQL = strSQL & ",tb1.V_28 as tb1_V_28"
        strSQL = strSQL & ",tb1.V_112A as tb1_V_112A"
        strSQL = strSQL & ",tb1.V_34 as tb1_V_34"
        strSQL = strSQL & ",tb1.V_36 as tb1_V_36"
        strSQL = strSQL & ",tb1.V_37 as tb1_V_37"
        strSQL = strSQL & ",tb1.V_38 as tb1_V_38"
        strSQL = strSQL & ",tb1.V_117 as tb1_V_117"
        strSQL = strSQL & ",tb1.V_39 as tb1_V_39"
        strSQL = strSQL & ",tb1.V_113A as tb1_V_113A"
        strSQL = strSQL & ",tb1.V_45 as tb1_V_45"
        strSQL = strSQL & ",tb1.V_47 as tb1_V_47"
        strSQL = strSQL & ",tb1.V_48 as tb1_V_48"
        strSQL = strSQL & ",tb1.V_49 as tb1_V_49"
        strSQL = strSQL & ",tb1.V_119 as tb1_V_119"
        strSQL = strSQL & ",tb1.V_50 as tb1_V_50"
        strSQL = strSQL & ",tb1.V_114A as tb1_V_114A"
        strSQL = strSQL & ",tb1.V_61A as tb1_V_61A"
        strSQL = strSQL & ",tb1.V_62A as tb1_V_62A"
        strSQL = strSQL & ",tb1.V_63A as tb1_V_63A"
        strSQL = strSQL & ",tb1.V_64A as tb1_V_64A"
        strSQL = strSQL & ",tb1.V_118A as tb1_V_118A"
        strSQL = strSQL & ",tb1.V_65A as tb1_V_65A"
        strSQL = strSQL & ",tb1.V_300 as tb1_V_300"
        strSQL = strSQL & ",tb1.V_301 as tb1_V_301"
        strSQL = strSQL & ",tb1.V_302 as tb1_V_302"
        strSQL = strSQL & ",tb1.V_303 as tb1_V_303"
        strSQL = strSQL & ",tb1.V_304 as tb1_V_304"
        strSQL = strSQL & ",tb1.V_305 as tb1_V_305"
        strSQL = strSQL & ",tb1.V_115A as tb1_V_115A"
        strSQL = strSQL & ",tb1.V_56 as tb1_V_56"
        strSQL = strSQL & ",tb1.V_58 as tb1_V_58"
        strSQL = strSQL & ",tb1.V_59 as tb1_V_59"
        strSQL = strSQL & ",tb1.V_60 as tb1_V_60"
        strSQL = strSQL & ",tb1.V_121 as tb1_V_121"
        strSQL = strSQL & ",tb1.V_61 as tb1_V_61"
        strSQL = strSQL & ",tb1.V_67 as tb1_V_67"
        strSQL = strSQL & ",tb1.V_69 as tb1_V_69"
        strSQL = strSQL & ",tb1.V_70 as tb1_V_70"
        strSQL = strSQL & ",tb1.V_71 as tb1_V_71"
        strSQL = strSQL & ",tb1.V_123 as tb1_V_123"
        strSQL = strSQL & ",tb1.V_72 as tb1_V_72"
        strSQL = strSQL & ",tb1.V_51A as tb1_V_51A"
        strSQL = strSQL & ",tb1.V_52A as tb1_V_52A"
        strSQL = strSQL & ",tb1.V_53A as tb1_V_53A"
        strSQL = strSQL & ",tb1.V_54A as tb1_V_54A"
        strSQL = strSQL & ",tb1.V_55A as tb1_V_55A"
        strSQL = strSQL & ",tb1.V_56A as tb1_V_56A"
        strSQL = strSQL & ",tb1.V_57A as tb1_V_57A"
        strSQL = strSQL & ",tb1.V_58A as tb1_V_58A"
        strSQL = strSQL & ",tb1.V_59A as tb1_V_59A"
        strSQL = strSQL & ",tb1.V_60A as tb1_V_60A"
        strSQL = strSQL & ",tb1.V_121A as tb1_V_121A"
        strSQL = strSQL & ",tb1.V_122A as tb1_V_122A"
        strSQL = strSQL & ",tb1.V_123A as tb1_V_123A"
        strSQL = strSQL & ",tb1.V_124A as tb1_V_124A"
        strSQL = strSQL & ",tb1.V_125A as tb1_V_125A"
        strSQL = strSQL & ",tb1.V_126A as tb1_V_126A"
        strSQL = strSQL & ",tb1.V_127A as tb1_V_127A"
        strSQL = strSQL & ",tb1.V_128A as tb1_V_128A"
        strSQL = strSQL & ",tb1.V_129A as tb1_V_129A"
        strSQL = strSQL & ",tb1.V_130A as tb1_V_130A"
        strSQL = strSQL & ",tb1.V_89 as tb1_V_89"
        strSQL = strSQL & ",tb1.V_91 as tb1_V_91"
        strSQL = strSQL & ",tb1.V_92 as tb1_V_92"
        strSQL = strSQL & ",tb1.V_93 as tb1_V_93"
        strSQL = strSQL & ",tb1.V_127 as tb1_V_127"
        strSQL = strSQL & ",tb1.V_94 as tb1_V_94"
        strSQL = strSQL & ",tb1.V_116A as tb1_V_116A"
        strSQL = strSQL & ",tb1.V_91A as tb1_V_91A"
        strSQL = strSQL & ",tb1.V_92A as tb1_V_92A"
        strSQL = strSQL & ",tb1.V_93A as tb1_V_93A"
        strSQL = strSQL & ",tb1.V_94A as tb1_V_94A"
        strSQL = strSQL & ",tb1.V_95A as tb1_V_95A"
        strSQL = strSQL & ",tb1.V_96A as tb1_V_96A"
        strSQL = strSQL & ",tb1.V_117A as tb1_V_117A"
        strSQL = strSQL & ",tb1.V_97A as tb1_V_97A"
        strSQL = strSQL & ",tb1.V_98A as tb1_V_98A"
        strSQL = strSQL & ",tb1.V_100A as tb1_V_100A"
        strSQL = strSQL & ",tb1.V_900 as tb1_V_900"
        strSQL = strSQL & ",tb1.V_901 as tb1_V_901"
        strSQL = strSQL & ",tb1.V_902 as tb1_V_902"
        strSQL = strSQL & ",tb1.V_903 as tb1_V_903"
        strSQL = strSQL & " from 別表V as tb1"
        ' TCD, HCD and 区分 are appended unquoted through ToString, so they are compared as numbers,
        ' while TUKI and NENDO below are compared as quoted text.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        strSQL = strSQL & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ are converted with CStr and wrapped in single quotes, with any embedded
        ' single quote doubled so the literal stays well formed.
        strSQL = strSQL & "  and  tb1.TUKI =  '" & Replace(CStr(gﾈﾝｹﾞﾂ), "'", "''") & "'"
        strSQL = strSQL & "  and  tb1.NENDO =  '" & Replace(CStr(gﾈﾝﾄﾞ), "'", "''") & "'"
        ' Because rows are filtered on 区分 = gikbn1, every row read below has the same 区分 that the
        ' gikbn1 tests inside the loop check.
        strSQL = strSQL & "  and  tb1.区分 =  " & gikbn1.ToString()
        Try
            ' The result is read forward only through the OdbcDataReader, one row per pass of the
            ' loop below.
            dr = db.ExecuteSql2(strSQL)
            ' With no matching row the loop is skipped, nothing is updated and the function still
            ' returns True.
            If dr.HasRows Then

                ' v_110, v_111, v_113 and v_114 are 0/1 flags describing the row's period. v_121
                ' through v_200 each hold the value to write back for one amount column, either
                ' its stored value or 0.
                Dim v_110 As Decimal
                Dim v_111 As Decimal
                Dim v_113 As Decimal
                Dim v_114 As Decimal
                Dim v_121 As Decimal
                Dim v_122 As Decimal
                Dim v_123 As Decimal
                Dim v_124 As Decimal
                Dim v_125 As Decimal
                Dim v_126 As Decimal
                Dim v_127 As Decimal
                Dim v_128 As Decimal
                Dim v_129 As Decimal
                Dim v_130 As Decimal
                Dim v_131 As Decimal
                Dim v_132 As Decimal
                Dim v_133 As Decimal
                Dim v_134 As Decimal
                Dim v_135 As Decimal
                Dim v_136 As Decimal
                Dim v_137 As Decimal
                Dim v_138 As Decimal
                Dim v_139 As Decimal
                Dim v_140 As Decimal
                Dim v_141 As Decimal
                Dim v_142 As Decimal
                Dim v_143 As Decimal
                Dim v_144 As Decimal
                Dim v_145 As Decimal
                Dim v_146 As Decimal
                Dim v_147 As Decimal
                Dim v_148 As Decimal
                Dim v_149 As Decimal
                Dim v_150 As Decimal
                Dim v_151 As Decimal
                Dim v_152 As Decimal
                Dim v_153 As Decimal
                Dim v_154 As Decimal
                Dim v_155 As Decimal
                Dim v_156 As Decimal
                Dim v_157 As Decimal
                Dim v_158 As Decimal
                Dim v_159 As Decimal
                Dim v_160 As Decimal
                Dim v_161 As Decimal
                Dim v_162 As Decimal
                Dim v_163 As Decimal
                Dim v_164 As Decimal
                Dim v_165 As Decimal
                Dim v_166 As Decimal
                Dim v_167 As Decimal
                Dim v_168 As Decimal
                Dim v_169 As Decimal
                Dim v_170 As Decimal
                Dim v_171 As Decimal
                Dim v_172 As Decimal
                Dim v_173 As Decimal
                Dim v_174 As Decimal
                Dim v_175 As Decimal
                Dim v_176 As Decimal
                Dim v_177 As Decimal
                Dim v_178 As Decimal
                Dim v_179 As Decimal
                Dim v_180 As Decimal
                Dim v_181 As Decimal
                Dim v_182 As Decimal
                Dim v_183 As Decimal
                Dim v_184 As Decimal
                Dim v_185 As Decimal
                Dim v_186 As Decimal
                Dim v_187 As Decimal
                Dim v_188 As Decimal
                Dim v_189 As Decimal
                Dim v_190 As Decimal
                Dim v_191 As Decimal
                Dim v_192 As Decimal
                Dim v_193 As Decimal
                Dim v_194 As Decimal
                Dim v_195 As Decimal
                Dim v_196 As Decimal
                Dim v_197 As Decimal
                Dim v_198 As Decimal
                Dim v_199 As Decimal
                Dim v_200 As Decimal


                ' Each pass recomputes every flag and value from the current row, so nothing
                ' carries over between rows.
                While dr.Read

                    ' The month is the two characters at index 5 of TUKI, and the year is the
                    ' first four characters of each field. TUKI therefore needs at least 7
                    ' characters and NENDO at least 4, or Substring throws. The years are compared
                    ' as strings, which orders four-digit years numerically. Example: TUKI
                    ' beginning 2024 with 05 at index 5, and NENDO beginning 2023, gives v_110 = 1
                    ' and the other three flags 0.
                    v_110 = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "05" And dr("tb1_NENDO").ToString.Substring(0, 4) < dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    ' v_111 means month 04 in a year later than NENDO's. It only affects V_97A and
                    ' V_98A at the end of the UPDATE.
                    v_111 = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "04" And dr("tb1_NENDO").ToString.Substring(0, 4) < dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    ' v_113 and v_114 test the same months for the case where TUKI's year equals
                    ' NENDO's. The four flags are mutually exclusive: the month cannot be both 04
                    ' and 05, and the two year tests cannot both hold, so at most one flag is 1
                    ' per row.
                    v_113 = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "05" And dr("tb1_NENDO").ToString.Substring(0, 4) = dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    v_114 = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "04" And dr("tb1_NENDO").ToString.Substring(0, 4) = dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    ' Columns come in groups, here V_1, V_3, V_4, V_5, V_111 and V_6. v_114 clears
                    ' every column. The first column of each group is cleared by v_110 and the
                    ' others by v_113, so month 05 with an earlier NENDO year zeroes only first
                    ' columns, and month 05 in the same year zeroes only the rest. This group is
                    ' also cleared whenever gikbn1 is not 0.
                    v_121 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_1"))
                    v_122 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_3"))
                    v_123 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_4"))
                    v_124 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_5"))
                    v_125 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_111"))
                    v_126 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_6"))
                    ' The groups from V_12 through V_305, including V_61A…V_65A, have no gikbn1
                    ' condition and depend only on the period flags.
                    v_127 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_12"))
                    v_128 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_14"))
                    v_129 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_15"))
                    v_130 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_16"))
                    v_131 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_113"))
                    v_132 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_17"))
                    v_133 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_23"))
                    v_134 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_25"))
                    v_135 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_26"))

                    v_136 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_27"))
                    v_137 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_115"))
                    v_138 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_28"))
                    v_139 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_34"))
                    v_140 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_36"))
                    v_141 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_37"))
                    v_142 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_38"))
                    v_143 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_117"))
                    v_144 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_39"))
                    v_145 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_45"))
                    v_146 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_47"))
                    v_147 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_48"))
                    v_148 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_49"))
                    v_149 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_119"))
                    v_150 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_50"))
                    v_151 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_61A"))
                    v_152 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_62A"))
                    v_153 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_63A"))
                    v_154 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_64A"))

                    v_155 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_118A"))
                    v_156 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_65A"))
                    ' V_300 is the first column of its group, so it follows v_110 while
                    ' V_301…V_305 follow v_113.
                    v_157 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_300"))
                    v_158 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_301"))
                    v_159 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_302"))
                    v_160 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_303"))
                    v_161 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_304"))
                    v_162 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_305"))

                    ' The V_56…V_61 and V_67…V_72 groups are also cleared when gikbn1 is 2, 3 or
                    ' 5. Any other nonzero gikbn1 keeps them.
                    v_163 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_56"))
                    v_164 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_58"))
                    v_165 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_59"))
                    v_166 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_60"))
                    v_167 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_121"))
                    v_168 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_61"))
                    v_169 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_67"))
                    v_170 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_69"))
                    v_171 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_70"))
                    v_172 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_71"))
                    v_173 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_123"))
                    v_174 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_72"))
                    ' From here the groups V_51A…V_55A, V_56A…V_60A, V_121A…V_125A and
                    ' V_126A…V_130A have five columns each and are also cleared whenever gikbn1 is
                    ' not 0. Their fifth column is summed into V_96A, not V_95A.
                    v_175 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_51A"))
                    v_176 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_52A"))
                    v_177 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_53A"))
                    v_178 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_54A"))
                    v_179 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_55A"))
                    v_180 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_56A"))
                    v_181 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_57A"))
                    v_182 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_58A"))
                    v_183 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_59A"))
                    v_184 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_60A"))
                    v_185 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_121A"))
                    v_186 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_122A"))
                    v_187 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_123A"))
                    v_188 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_124A"))
                    v_189 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_125A"))
                    v_190 = If(v_114 = 1 Or v_110 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_126A"))
                    v_191 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_127A"))
                    v_192 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_128A"))
                    v_193 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_129A"))
                    v_194 = If(v_114 = 1 Or v_113 = 1 Or gikbn1 <> 0, 0, dr("tb1_V_130A"))
                    ' The last group, V_89…V_94, has six columns and, like the middle groups, no
                    ' gikbn1 condition.
                    v_195 = If(v_114 = 1 Or v_110 = 1, 0, dr("tb1_V_89"))
                    v_196 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_91"))
                    v_197 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_92"))
                    v_198 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_93"))
                    v_199 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_127"))
                    v_200 = If(v_114 = 1 Or v_113 = 1, 0, dr("tb1_V_94"))


                    ' Values are concatenated into the statement as literals, and each row gets
                    ' its own UPDATE built only from the values decided for that row.
                    strSQLU = "UPDATE 別表V SET "
                    strSQLU = strSQLU & " V_1 =  " & v_121
                    strSQLU = strSQLU & ",V_3 =  " & v_122
                    strSQLU = strSQLU & ",V_4 =  " & v_123
                    strSQLU = strSQLU & ",V_5 =  " & v_124
                    strSQLU = strSQLU & ",V_111 =  " & v_125
                    strSQLU = strSQLU & ",V_6 =  " & v_126
                    strSQLU = strSQLU & ",V_12 =  " & v_127
                    strSQLU = strSQLU & ",V_14 =  " & v_128
                    strSQLU = strSQLU & ",V_15 =  " & v_129
                    strSQLU = strSQLU & ",V_16 =  " & v_130
                    strSQLU = strSQLU & ",V_113 =  " & v_131
                    strSQLU = strSQLU & ",V_17 =  " & v_132
                    ' V_111A, V_112A, V_113A, V_114A, V_115A, V_116A, V_117A and V_100A are set to
                    ' 0 on every row, regardless of the flags or gikbn1.
                    strSQLU = strSQLU & ",V_111A =  " & 0
                    strSQLU = strSQLU & ",V_23 =  " & v_133
                    strSQLU = strSQLU & ",V_25 =  " & v_134
                    strSQLU = strSQLU & ",V_26 =  " & v_135
                    strSQLU = strSQLU & ",V_27 =  " & v_136
                    strSQLU = strSQLU & ",V_115 =  " & v_137
                    strSQLU = strSQLU & ",V_28 =  " & v_138
                    strSQLU = strSQLU & ",V_112A =  " & 0
                    strSQLU = strSQLU & ",V_34 =  " & v_139
                    strSQLU = strSQLU & ",V_36 =  " & v_140
                    strSQLU = strSQLU & ",V_37 =  " & v_141
                    strSQLU = strSQLU & ",V_38 =  " & v_142
                    strSQLU = strSQLU & ",V_117 =  " & v_143
                    strSQLU = strSQLU & ",V_39 =  " & v_144
                    strSQLU = strSQLU & ",V_113A =  " & 0
                    strSQLU = strSQLU & ",V_45 =  " & v_145
                    strSQLU = strSQLU & ",V_47 =  " & v_146
                    strSQLU = strSQLU & ",V_48 =  " & v_147
                    strSQLU = strSQLU & ",V_49 =  " & v_148
                    strSQLU = strSQLU & ",V_119 =  " & v_149
                    strSQLU = strSQLU & ",V_50 =  " & v_150
                    strSQLU = strSQLU & ",V_114A =  " & 0
                    strSQLU = strSQLU & ",V_61A =  " & v_151
                    strSQLU = strSQLU & ",V_62A =  " & v_152
                    strSQLU = strSQLU & ",V_63A =  " & v_153
                    strSQLU = strSQLU & ",V_64A =  " & v_154
                    ' Unlike V_111A…V_117A, V_118A belongs to the V_61A group, so it is kept or
                    ' cleared by the period flags rather than always reset.
                    strSQLU = strSQLU & ",V_118A =  " & v_155
                    strSQLU = strSQLU & ",V_65A =  " & v_156
                    strSQLU = strSQLU & ",V_300 =  " & v_157
                    strSQLU = strSQLU & ",V_301 =  " & v_158
                    strSQLU = strSQLU & ",V_302 =  " & v_159
                    strSQLU = strSQLU & ",V_303 =  " & v_160
                    strSQLU = strSQLU & ",V_304 =  " & v_161
                    strSQLU = strSQLU & ",V_305 =  " & v_162
                    strSQLU = strSQLU & ",V_115A =  " & 0
                    strSQLU = strSQLU & ",V_56 =  " & v_163
                    strSQLU = strSQLU & ",V_58 =  " & v_164
                    strSQLU = strSQLU & ",V_59 =  " & v_165
                    strSQLU = strSQLU & ",V_60 =  " & v_166
                    strSQLU = strSQLU & ",V_121 =  " & v_167
                    strSQLU = strSQLU & ",V_61 =  " & v_168
                    strSQLU = strSQLU & ",V_67 =  " & v_169
                    strSQLU = strSQLU & ",V_69 =  " & v_170
                    strSQLU = strSQLU & ",V_70 =  " & v_171
                    strSQLU = strSQLU & ",V_71 =  " & v_172
                    strSQLU = strSQLU & ",V_123 =  " & v_173
                    strSQLU = strSQLU & ",V_72 =  " & v_174
                    strSQLU = strSQLU & ",V_51A =  " & v_175
                    strSQLU = strSQLU & ",V_52A =  " & v_176
                    strSQLU = strSQLU & ",V_53A =  " & v_177
                    strSQLU = strSQLU & ",V_54A =  " & v_178
                    strSQLU = strSQLU & ",V_55A =  " & v_179
                    strSQLU = strSQLU & ",V_56A =  " & v_180
                    strSQLU = strSQLU & ",V_57A =  " & v_181
                    strSQLU = strSQLU & ",V_58A =  " & v_182
                    strSQLU = strSQLU & ",V_59A =  " & v_183
                    strSQLU = strSQLU & ",V_60A =  " & v_184
                    strSQLU = strSQLU & ",V_121A =  " & v_185
                    strSQLU = strSQLU & ",V_122A =  " & v_186
                    strSQLU = strSQLU & ",V_123A =  " & v_187
                    strSQLU = strSQLU & ",V_124A =  " & v_188
                    strSQLU = strSQLU & ",V_125A =  " & v_189
                    strSQLU = strSQLU & ",V_126A =  " & v_190
                    strSQLU = strSQLU & ",V_127A =  " & v_191
                    strSQLU = strSQLU & ",V_128A =  " & v_192
                    strSQLU = strSQLU & ",V_129A =  " & v_193
                    strSQLU = strSQLU & ",V_130A =  " & v_194
                    strSQLU = strSQLU & ",V_89 =  " & v_195
                    strSQLU = strSQLU & ",V_91 =  " & v_196
                    strSQLU = strSQLU & ",V_92 =  " & v_197
                    strSQLU = strSQLU & ",V_93 =  " & v_198
                    strSQLU = strSQLU & ",V_127 =  " & v_199
                    strSQLU = strSQLU & ",V_94 =  " & v_200
                    strSQLU = strSQLU & ",V_116A =  " & 0
                    ' V_91A to V_96A are totals by position within each group, computed from the
                    ' values after clearing. V_91A adds the first column of all fourteen groups,
                    ' V_92A the second, and so on. Example: with v_113 = 1 and gikbn1 = 0, only
                    ' first columns survive, so V_92A through V_96A become 0 and V_91A keeps the
                    ' sum of the first columns.
                    strSQLU = strSQLU & ",V_91A =  " & (v_121 + v_127 + v_133 + v_139 + v_145 + v_151 + v_157 + v_163 + v_169 + v_175 + v_180 + v_185 + v_190 + v_195)
                    strSQLU = strSQLU & ",V_92A =  " & (v_122 + v_128 + v_134 + v_140 + v_146 + v_152 + v_158 + v_164 + v_170 + v_176 + v_181 + v_186 + v_191 + v_196)
                    strSQLU = strSQLU & ",V_93A =  " & (v_123 + v_129 + v_135 + v_141 + v_147 + v_153 + v_159 + v_165 + v_171 + v_177 + v_182 + v_187 + v_192 + v_197)
                    strSQLU = strSQLU & ",V_94A =  " & (v_124 + v_130 + v_136 + v_142 + v_148 + v_154 + v_160 + v_166 + v_172 + v_178 + v_183 + v_188 + v_193 + v_198)
                    ' V_95A has only ten terms because the four five-column groups contribute
                    ' nothing to the fifth position.
                    strSQLU = strSQLU & ",V_95A =  " & (v_125 + v_131 + v_137 + v_143 + v_149 + v_155 + v_161 + v_167 + v_173 + v_199)
                    ' V_96A takes the sixth column of each six-column group and the fifth column
                    ' of each five-column group, which gives fourteen terms.
                    strSQLU = strSQLU & ",V_96A =  " & (v_126 + v_132 + v_138 + v_144 + v_150 + v_156 + v_162 + v_168 + v_174 + v_179 + v_184 + v_189 + v_194 + v_200)
                    strSQLU = strSQLU & ",V_117A =  " & 0
                    ' V_97A and V_98A follow their own rule. They are cleared when TUKI's month is
                    ' 04 or 05 in a year later than NENDO's, and kept otherwise, including in the
                    ' v_113 and v_114 cases.
                    strSQLU = strSQLU & ",V_97A =  " & If(v_111 = 1 Or v_110 = 1, 0, dr("tb1_V_97A"))
                    strSQLU = strSQLU & ",V_98A =  " & If(v_111 = 1 Or v_110 = 1, 0, dr("tb1_V_98A"))
                    strSQLU = strSQLU & ",V_100A =  " & 0
                    ' PKSEQ is read from the current row and appended unquoted, so each UPDATE
                    ' targets only the row just read.
                    strSQLU = strSQLU & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The update runs inside the loop while the reader is still open, so a failure
                    ' here stops processing and later rows are not reached.
                    db.ExecuteSql(strSQLU)

                End While
            End If
            _myret = True

        Catch Excep As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the function name. This covers Substring range errors, Decimal conversion failures
            ' on non-numeric or DBNull column values, and errors from either SQL call.
            Throw New Exception("別V更新31 " & Excep.Message, Excep)
        Finally
            ' Disposing the reader also closes it; this step is skipped when ExecuteSql2 failed
            ' before dr was assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only on success, so the value returned here is True.
        Return _myret
    End Function

End Class
End Namespace
