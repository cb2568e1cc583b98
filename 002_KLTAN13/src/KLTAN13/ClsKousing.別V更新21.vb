' Reloads the 別表V rows selected by the shared values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and
' gﾈﾝﾄﾞ plus the 区分 passed in, and writes each row back with an UPDATE keyed on PKSEQ. For every
' row, the month and year taken from TUKI and the year from NENDO decide which amount columns keep
' their stored value and which are reset to 0, and the 区分 value clears further blocks. The
' cross-block totals V_91A to V_96A are then recomputed from the kept values, several "A" columns
' are forced to 0, and V_97A and V_98A are kept or cleared by their own rule. Reading and updating
' interleave in one loop over the open reader through the class's shared db object, and any
' failure is rethrown with the method name prefixed.
Option Explicit On

Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Math

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' 別V更新2-1
    ''' </summary>
    ''' <param name="gikbn1">議決区分</param>
    ''' <remarks></remarks>
    Public Function 別V更新21(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' disposing it.
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim SQL As String

        ' Holds the UPDATE for the current row and is rebuilt from "UPDATE 別表V SET " on every pass
        ' of the read loop.
        Dim sql1 As String

        '別表Ⅴ前期繰越額＆当期増加額＆当期減少額
        SQL = "select "

        ' Key and period columns come first: PKSEQ identifies the row for the later UPDATE, and
        ' TUKI and NENDO drive the per-row flags. Every column is aliased with a tb1_ prefix and
        ' the loop reads values only by those aliases, so renaming an alias here means renaming it
        ' there too.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"          '属性コード(PK)
        SQL += ",tb1.NENDO as tb1_NENDO"          '年度
        SQL += ",tb1.TUKI as tb1_TUKI"            '月
        SQL += ",tb1.TCD as tb1_TCD"              '事業実施地域コード
        SQL += ",tb1.HCD as tb1_HCD"              '市区町村コード
        SQL += ",tb1.DIV as tb1_DIV"              '区分
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"        'ミラーチェック用キー

        ' Amount columns follow; which ones are kept, cleared or summed is decided row by row in
        ' the loop, not in this query.
        SQL += ",tb1.V_1 as tb1_V_1"
        SQL += ",tb1.V_3 as tb1_V_3"
        SQL += ",tb1.V_4 as tb1_V_4"
        SQL += ",tb1.V_5 as tb1_V_5"
        SQL += ",tb1.V_111 as tb1_V_111"
        SQL += ",tb1.V_6 as tb1_V_6"
        SQL += ",tb1.V_12 as tb1_V_12"
        SQL += ",tb1.V_14 as tb1_V_14"
        SQL += ",tb1.V_15 as tb1_V_15"
        SQL += ",tb1.V_16 as tb1_V_16"
        SQL += ",tb1.V_113 as tb1_V_113"

        SQL += ",tb1.V_17 as tb1_V_17"
        ' The fetched value of V_111A plays no part in the update, which writes a fixed 0 to it;
        ' V_112A to V_115A below are handled the same way.
        SQL += ",tb1.V_111A as tb1_V_111A"

        SQL += ",tb1.V_23 as tb1_V_23"
        SQL += ",tb1.V_25 as tb1_V_25"
        SQL += ",tb1.V_26 as tb1_V_26"
        SQL += ",tb1.V_27 as tb1_V_27"
        SQL += ",tb1.V_115 as tb1_V_115"

        SQL += ",tb1.V_28 as tb1_V_28"
        SQL += ",tb1.V_112A as tb1_V_112A"

        SQL += ",tb1.V_34 as tb1_V_34"
        SQL += ",tb1.V_36 as tb1_V_36"
        SQL += ",tb1.V_37 as tb1_V_37"
        SQL += ",tb1.V_38 as tb1_V_38"
        SQL += ",tb1.V_117 as tb1_V_117"

        SQL += ",tb1.V_39 as tb1_V_39"
        SQL += ",tb1.V_113A as tb1_V_113A"

        SQL += ",tb1.V_45 as tb1_V_45"
        SQL += ",tb1.V_47 as tb1_V_47"
        SQL += ",tb1.V_48 as tb1_V_48"
        SQL += ",tb1.V_49 as tb1_V_49"
        SQL += ",tb1.V_119 as tb1_V_119"

        SQL += ",tb1.V_50 as tb1_V_50"
        SQL += ",tb1.V_114A as tb1_V_114A"

        SQL += ",tb1.V_61A as tb1_V_61A"
        SQL += ",tb1.V_62A as tb1_V_62A"
        SQL += ",tb1.V_63A as tb1_V_63A"
        SQL += ",tb1.V_64A as tb1_V_64A"
        SQL += ",tb1.V_118A as tb1_V_118A"

        SQL += ",tb1.V_65A as tb1_V_65A"
        ' V_300 to V_305 form one block: in the loop V_300 follows the first-column rule and V_301
        ' to V_305 the rule for the remaining columns.
        SQL += ",tb1.V_300 as tb1_V_300"
        SQL += ",tb1.V_301 as tb1_V_301"
        SQL += ",tb1.V_302 as tb1_V_302"
        SQL += ",tb1.V_303 as tb1_V_303"
        SQL += ",tb1.V_304 as tb1_V_304"
        SQL += ",tb1.V_305 as tb1_V_305"

        SQL += ",tb1.V_115A as tb1_V_115A"

        SQL += ",tb1.V_56 as tb1_V_56"
        SQL += ",tb1.V_58 as tb1_V_58"
        SQL += ",tb1.V_59 as tb1_V_59"
        SQL += ",tb1.V_60 as tb1_V_60"
        SQL += ",tb1.V_121 as tb1_V_121"

        SQL += ",tb1.V_61 as tb1_V_61"
        SQL += ",tb1.V_67 as tb1_V_67"
        SQL += ",tb1.V_69 as tb1_V_69"
        SQL += ",tb1.V_70 as tb1_V_70"
        SQL += ",tb1.V_71 as tb1_V_71"
        SQL += ",tb1.V_123 as tb1_V_123"

        SQL += ",tb1.V_72 as tb1_V_72"
        SQL += ",tb1.V_51A as tb1_V_51A"
        SQL += ",tb1.V_52A as tb1_V_52A"
        SQL += ",tb1.V_53A as tb1_V_53A"
        SQL += ",tb1.V_54A as tb1_V_54A"
        SQL += ",tb1.V_55A as tb1_V_55A"
        SQL += ",tb1.V_56A as tb1_V_56A"
        SQL += ",tb1.V_57A as tb1_V_57A"
        SQL += ",tb1.V_58A as tb1_V_58A"
        SQL += ",tb1.V_59A as tb1_V_59A"
        SQL += ",tb1.V_60A as tb1_V_60A"

        SQL += ",tb1.V_89 as tb1_V_89"
        SQL += ",tb1.V_91 as tb1_V_91"
        SQL += ",tb1.V_92 as tb1_V_92"
        SQL += ",tb1.V_93 as tb1_V_93"
        SQL += ",tb1.V_127 as tb1_V_127"
        SQL += ",tb1.V_94 as tb1_V_94"

        ' V_116A, V_117A and V_100A are written back as 0, V_91A to V_96A are recomputed from the
        ' masked amounts, and V_97A and V_98A follow their own period rule.
        SQL += ",tb1.V_116A as tb1_V_116A"
        SQL += ",tb1.V_91A as tb1_V_91A"
        SQL += ",tb1.V_92A as tb1_V_92A"
        SQL += ",tb1.V_93A as tb1_V_93A"
        SQL += ",tb1.V_94A as tb1_V_94A"
        SQL += ",tb1.V_95A as tb1_V_95A"
        SQL += ",tb1.V_96A as tb1_V_96A"
        SQL += ",tb1.V_117A as tb1_V_117A"
        SQL += ",tb1.V_97A as tb1_V_97A"
        SQL += ",tb1.V_98A as tb1_V_98A"
        SQL += ",tb1.V_100A as tb1_V_100A"
        SQL += ",tb1.V_900 as tb1_V_900"
        SQL += ",tb1.V_901 as tb1_V_901"
        SQL += ",tb1.V_902 as tb1_V_902"
        SQL += ",tb1.V_903 as tb1_V_903"
        SQL += " from 別表V as tb1"

        ' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and the 区分 argument go in as bare numbers, while gﾈﾝｹﾞﾂ and
        ' gﾈﾝﾄﾞ go inside single quotes with each quote doubled so a value cannot close the
        ' literal early. These shared values must already hold the wanted selection when the
        ' method is called; all five conditions must match, and if several rows qualify the loop
        ' below updates each.
        SQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & "  and  tb1.TUKI =  '" & Replace(CStr(gﾈﾝｹﾞﾂ), "'", "''") _
                & "'  and  tb1.NENDO =  '" & Replace(CStr(gﾈﾝﾄﾞ), "'", "''") _
                & "'  and  tb1.区分 =  " & gikbn1.ToString

        Try

            ' db.ExecuteSql2 returns the reader the loop walks; the same shared db object also
            ' runs the UPDATEs.
            dr = db.ExecuteSql2(SQL)
            ' With no matching rows nothing is written and the method still returns True.
            If dr.HasRows = True Then

                '--------------------------------------------------
                'あるデータを書き込む場合
                '--------------------------------------------------
                Do While dr.Read

                    '５月で年度より後 前期
                    Dim flg_zenki As Decimal = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "05" And dr("tb1_NENDO").ToString.Substring(0, 4) < dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    '４月で年度より後 前期
                    Dim zen As Decimal = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "04" And dr("tb1_NENDO").ToString.Substring(0, 4) < dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    '５月で年度と同じ 当期
                    Dim flg_toki As Decimal = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "05" And dr("tb1_NENDO").ToString.Substring(0, 4) = dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)
                    '４月で年度と同じ
                    Dim flg1 As Decimal = If(dr("tb1_TUKI").ToString.Substring(5, 2) = "04" And dr("tb1_NENDO").ToString.Substring(0, 4) = dr("tb1_TUKI").ToString.Substring(0, 4), 1, 0)

                    ' The flags above use fixed positions: zero-based characters 5 and 6 of TUKI
                    ' give the month, and characters 0 to 3 of TUKI and NENDO give the years,
                    ' compared as four-digit text, which orders them like numbers; a shorter value
                    ' makes Substring throw into the Catch. The first column of each block is
                    ' zeroed by flg1 or flg_zenki, the others by flg1 or flg_toki. E.g. TUKI month
                    ' 05 with NENDO an earlier year: v1 becomes 0 while v3 keeps its value; month
                    ' 04 in the same year zeroes both.
                    Dim v1 As Decimal = If(flg1 = 1 Or flg_zenki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_1"))
                    ' The rest of this block is cleared by flg1 or flg_toki, and the whole block,
                    ' like v1, for every gikbn1 other than 0, so only 区分 0 rows keep it. Months
                    ' other than 04 and 05, and April of a later TUKI year (zen), clear nothing
                    ' here.
                    Dim v3 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_3"))
                    Dim v4 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_4"))
                    Dim v5 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_5"))
                    Dim v111 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_111"))
                    Dim v6 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_6"))

                    ' From V_12 to V_50 the same two period rules apply with no dependence on
                    ' gikbn1; v12, v23, v34 and v45 take the first-column rule. A null in a column
                    ' that is not masked cannot convert to Decimal and ends in the Catch.
                    Dim v12 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_12"))
                    Dim v14 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_14"))
                    Dim v15 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_15"))
                    Dim v16 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_16"))
                    Dim v113 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_113"))
                    Dim v17 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_17"))

                    Dim v23 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_23"))
                    Dim v25 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_25"))
                    Dim v26 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_26"))
                    Dim v27 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_27"))
                    Dim v115 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_115"))
                    Dim v28 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_28"))

                    Dim v34 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_34"))
                    Dim v36 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_36"))
                    Dim v37 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_37"))
                    Dim v38 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_38"))
                    Dim v117 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_117"))
                    Dim v39 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_39"))

                    Dim v45 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_45"))
                    Dim v47 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_47"))
                    Dim v48 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_48"))
                    Dim v49 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_49"))
                    Dim v119 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_119"))
                    Dim v50 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_50"))

                    ' V_61A to V_65A and V_300 to V_305 are two more blocks under the same rules,
                    ' with v61A and v300 as their first columns.
                    Dim v61A As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_61A"))
                    Dim v62A As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_62A"))
                    Dim v63A As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_63A"))
                    Dim v64A As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_64A"))
                    Dim v118A As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_118A"))
                    Dim v65A As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_65A"))

                    Dim v300 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_300"))
                    Dim v301 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_301"))
                    Dim v302 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_302"))
                    Dim v303 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_303"))
                    Dim v304 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_304"))
                    Dim v305 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_305"))

                    ' V_56 to V_72 are also cleared when gikbn1 is 2, 3 or 5, so other 区分 values
                    ' keep them subject to the period rules; v56 and v67 are the first columns of
                    ' their blocks.
                    Dim v56 As Decimal = If(flg1 = 1 Or flg_zenki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_56"))
                    Dim v58 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_58"))
                    Dim v59 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_59"))
                    Dim v60 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_60"))
                    Dim v121 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_121"))
                    Dim v61 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_61"))

                    Dim v67 As Decimal = If(flg1 = 1 Or flg_zenki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_67"))
                    Dim v69 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_69"))
                    Dim v70 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_70"))
                    Dim v71 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_71"))
                    Dim v123 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_123"))
                    Dim v72 As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, dr("tb1_V_72"))

                    ' V_51A to V_60A keep nothing unless gikbn1 is 0; within them v51A and v56A
                    ' take the first-column rule and the rest the flg_toki rule.
                    Dim v51A As Decimal = If(flg1 = 1 Or flg_zenki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_51A"))
                    Dim v52A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_52A"))
                    Dim v53A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_53A"))
                    Dim v54A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_54A"))
                    Dim v55A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_55A"))
                    Dim v56A As Decimal = If(flg1 = 1 Or flg_zenki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_56A"))

                    Dim v57A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_57A"))
                    Dim v58A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_58A"))
                    Dim v59A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_59A"))
                    Dim v60A As Decimal = If(flg1 = 1 Or flg_toki = 1 Or gikbn1 <> 0, 0, dr("tb1_V_60A"))

                    ' V_89 to V_94 ignore gikbn1, with v89 as the first column.
                    Dim v89 As Decimal = If(flg1 = 1 Or flg_zenki = 1, 0, dr("tb1_V_89"))
                    Dim v91 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_91"))
                    Dim v92 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_92"))
                    Dim v93 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_93"))
                    Dim v127 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_127"))
                    Dim v94 As Decimal = If(flg1 = 1 Or flg_toki = 1, 0, dr("tb1_V_94"))

                    '前期繰越額
                    '----------
                    sql1 = "UPDATE 別表V SET "
                    '非課税所得等
                    '------------
                    sql1 &= " V_1 =  " & v1
                    '事業収入
                    '--------
                    sql1 &= ",V_3 =  " & v3
                    '受取利息及び配当金
                    '------------------
                    sql1 &= ",V_4 =  " & v4
                    'その他の収入等
                    '--------------
                    sql1 &= ",V_5 =  " & v5
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_111 =  " & v111
                    '計
                    sql1 &= ",V_6 =  " & v6
                    '株式譲渡益又は償還差益
                    '----------------------
                    sql1 &= ",V_12 =  " & v12
                    '積立事業準備額
                    '--------------
                    sql1 &= ",V_14 =  " & v14
                    '資産除去債務等準備額
                    '--------------------
                    sql1 &= ",V_15 =  " & v15
                    'その他繰入額
                    '------------
                    sql1 &= ",V_16 =  " & v16
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_113 =  " & v113
                    '計
                    sql1 &= ",V_17 =  " & v17
                    'うち非構成員合算への繰入額
                    '--------------------------
                    sql1 &= ",V_111A =  " & 0
                    '事業準備金
                    '----------
                    sql1 &= ",V_23 =  " & v23
                    '特別修繕準備金
                    '--------------
                    sql1 &= ",V_25 =  " & v25
                    '建物等建替準備金
                    '----------------
                    sql1 &= ",V_26 =  " & v26
                    'その他の準備金
                    '--------------
                    sql1 &= ",V_27 =  " & v27
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_115 =  " & v115
                    '計
                    sql1 &= ",V_28 =  " & v28
                    'うち非構成員合算への繰入額
                    '--------------------------
                    sql1 &= ",V_112A =  " & 0
                    '固定資産圧縮積立金
                    '------------------
                    sql1 &= ",V_34 =  " & v34
                    '譲渡損失積立金
                    '--------------
                    sql1 &= ",V_36 =  " & v36
                    '土地譲渡差益圧縮積立金
                    '----------------------
                    sql1 &= ",V_37 =  " & v37
                    'その他の積立金
                    '--------------
                    sql1 &= ",V_38 =  " & v38
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_117 =  " & v117
                    '計
                    sql1 &= ",V_39 =  " & v39
                    'うち非構成員合算への繰入額
                    '--------------------------
                    sql1 &= ",V_113A =  " & 0

                    '別表Ⅴ当期増加額
                    '----------------
                    sql1 &= ",V_45 =  " & v45
                    ' These columns are written from values already masked above, so which amounts
                    ' survive is decided only by the Dim lines in the loop.
                    sql1 &= ",V_47 =  " & v47
                    sql1 &= ",V_48 =  " & v48
                    sql1 &= ",V_49 =  " & v49
                    sql1 &= ",V_119 =  " & v119
                    sql1 &= ",V_50 =  " & v50

                    ' Reset to 0 on every pass, whatever the flags or gikbn1.
                    sql1 &= ",V_114A =  " & 0

                    '別表Ⅴ当期減少額
                    '----------------
                    sql1 &= ",V_61A =  " & v61A
                    ' The column order matches its masking block, so under flg_toki v61A is the
                    ' only one of these that can keep a value.
                    sql1 &= ",V_62A =  " & v62A
                    sql1 &= ",V_63A =  " & v63A
                    sql1 &= ",V_64A =  " & v64A
                    sql1 &= ",V_118A =  " & v118A
                    sql1 &= ",V_65A =  " & v65A

                    '別表Ⅴ当期減少額(直課税)
                    '----------------------
                    sql1 &= ",V_300 =  " & v300
                    ' Under flg_zenki only V_300 of this block is cleared; V_301 to V_305 keep
                    ' their stored values.
                    sql1 &= ",V_301 =  " & v301
                    sql1 &= ",V_302 =  " & v302
                    sql1 &= ",V_303 =  " & v303
                    sql1 &= ",V_304 =  " & v304
                    sql1 &= ",V_305 =  " & v305

                    ' Like V_114A, a literal 0 independent of the period flags.
                    sql1 &= ",V_115A =  " & 0

                    '別表Ⅴ当期末残高
                    '----------------
                    '非課税所得等
                    '------------
                    sql1 &= ",V_56 =  " & v56
                    '事業収入
                    '--------
                    sql1 &= ",V_58 =  " & v58
                    '受取利息及び配当金
                    '--------------------
                    sql1 &= ",V_59 =  " & v59
                    'その他の収入等
                    '--------------
                    sql1 &= ",V_60 =  " & v60
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_121 =  " & v121
                    '計
                    sql1 &= ",V_61 =  " & v61
                    '株式譲渡益又は償還差益
                    '----------------------
                    sql1 &= ",V_67 =  " & v67
                    '積立事業準備額
                    '--------------
                    sql1 &= ",V_69 =  " & v69
                    '資産除去債務等準備額
                    '--------------------
                    sql1 &= ",V_70 =  " & v70
                    'その他繰入額
                    '------------
                    sql1 &= ",V_71 =  " & v71
                    'うち非構成員合算からの繰入額
                    '----------------------------
                    sql1 &= ",V_123 =  " & v123
                    '計
                    sql1 &= ",V_72 =  " & v72
                    '事業税
                    '----------
                    sql1 &= ",V_51A =  " & v51A
                    '所得税
                    '----------
                    sql1 &= ",V_52A =  " & v52A
                    '都道府県民税及び市町村民税
                    '------------------------------
                    sql1 &= ",V_53A =  " & v53A
                    '合計
                    '----------
                    sql1 &= ",V_54A =  " & v54A
                    'うち非構成員合算への繰入額
                    '-------------------------------
                    sql1 &= ",V_55A =  " & v55A
                    '別表Ⅴ差引計
                    '------------------------------
                    sql1 &= ",V_56A =  " & v56A

                    ' These carry the flg_toki rule and the gikbn1 = 0 requirement applied in the
                    ' loop above.
                    sql1 &= ",V_57A =  " & v57A
                    sql1 &= ",V_58A =  " & v58A
                    sql1 &= ",V_59A =  " & v59A
                    sql1 &= ",V_60A =  " & v60A


                    '別表Ⅴ非計課税分配所得金額算出
                    '土地譲渡益
                    '----------------------------
                    sql1 &= ",V_89 =  " & v89
                    'その他金融商品・有価証券の譲渡損益
                    '----------------------------------
                    sql1 &= ",V_91 =  " & v91
                    '雑所得
                    '------
                    sql1 &= ",V_92 =  " & v92
                    'その他
                    '------
                    sql1 &= ",V_93 =  " & v93
                    'うち非構成員合算からの繰入額計
                    '------------------------------
                    sql1 &= ",V_127 =  " & v127
                    '計
                    sql1 &= ",V_94 =  " & v94

                    ' V_116A is another fixed 0. In the sums below + binds tighter than &, so each
                    ' total is added as Decimal before being appended. V_91A adds the first column
                    ' of every block, V_92A to V_94A the next positions, V_95A the ten
                    ' うち非構成員合算からの繰入額 values and V_96A the block totals, so flg_zenki leaves V_91A
                    ' at 0 and flg_toki leaves V_92A to V_96A at 0. E.g. May of the NENDO year,
                    ' gikbn1 = 0, v1 = 100, v12 = 50, other first columns 0: V_91A = 150.
                    sql1 &= ",V_116A =  " & 0
                    '土地譲渡差益
                    sql1 &= ",V_91A =  " & v1 + v12 + v23 + v34 + v45 + v61A + v300 + v56 + v67 + v51A + v56A + v89

                    'その他金融商品・有価証券の譲渡損益
                    sql1 &= ",V_92A =  " & v3 + v14 + v25 + v36 + v47 + v62A + v301 + v58 + v69 + v52A + v57A + v91

                    '雑所得
                    sql1 &= ",V_93A =  " & v4 + v15 + v26 + v37 + v48 + v63A + v302 + v59 + v70 + v53A + v58A + v92

                    'その他
                    sql1 &= ",V_94A =  " & v5 + v16 + v27 + v38 + v49 + v64A + v303 + v60 + v71 + v54A + v59A + v93

                    'うち非構成員合算からの繰入額(計)
                    sql1 &= ",V_95A =  " & v111 + v113 + v115 + v117 + v119 + v118A + v304 + v121 + v123 + v127

                    '合計
                    sql1 &= ",V_96A =  " & v6 + v17 + v28 + v39 + v50 + v65A + v305 + v61 + v72 + v55A + v60A + v94


                    'うち非構成員合算への繰入額（計）
                    sql1 &= ",V_117A =  " & 0
                    '土地譲渡差損
                    sql1 += ",V_97A =  " & If(zen = 1 Or flg_zenki = 1, 0, dr("tb1_V_97A"))
                    'その他金融商品・有価証券の譲渡損
                    sql1 += ",V_98A =  " & If(zen = 1 Or flg_zenki = 1, 0, dr("tb1_V_98A"))
                    '小計
                    sql1 &= ",V_100A =  " & 0

                    ' The WHERE uses the PKSEQ just read, so each UPDATE touches only the current
                    ' row. Just before it, V_97A and V_98A are kept from the row unless the TUKI
                    ' month is 04 or 05 with NENDO in an earlier year (zen or flg_zenki);
                    ' same-year April keeps them, unlike the blocks above.
                    sql1 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is updated inside the read loop while the reader stays open, one
                    ' UPDATE per row read.
                    db.ExecuteSql(sql1)

                Loop

            End If

            ' Reached both when rows were updated and when none matched; no path here returns
            ' False, so callers learn of failures only through the exception below.
            Return True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so the cause stays inspectable after the rethrow.
            Throw New Exception("別V更新21 " & ex.Message, ex)
        Finally

            ' Runs on success and on failure; the Nothing check covers an exception raised before
            ' ExecuteSql2 returned a reader.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

    End Function


End Class
End Namespace
