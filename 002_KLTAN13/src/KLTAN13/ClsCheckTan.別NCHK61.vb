' Runs a fixed set of consistency checks on 別表N rows with 区分 0 for one month, prefecture code and
' insurer code. A single SQL statement returns each row's own columns, sums of the same columns
' over sibling rows that share its NENDO, TUKI, TCD and HCD, and two columns from a left-joined
' GETUC0 row. For each row read, the method increments the class counter OUTCNT and widens the
' class array ERRCHK by one column. It then fills that column with header values and, for each
' check, a check code, the value shown, the expected value and a ○ or × verdict. OUTCNT is never
' reset here, so results pile up after any columns already in ERRCHK.
Imports System.Data.Odbc
Imports System.Math

Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class ClsCheckTan


    ' ******************************************************************************
    ' * 機能：別表N：(1層) 内容空白以外の整合性をチェックする
    ' * 
    ' * 作成：2015.06.09
    ' *     ：2015.07.23　Ｎ付表3データ追加
    ' * 更新：2016.07.25　読込調整
    ' ******************************************************************************
    Public Function 別NCHK61( _
            ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        '戻り値
        ' = False:異常終了     
        ' = True :正常終了

        Dim SQLSTR As String
        ' The reader is declared outside the Try so that the Finally block can still dispose it
        ' when an exception leaves it open partway through the loop.
        Dim dbREADER As OdbcDataReader
        dbREADER = Nothing                      'DataReader
        SQLSTR = ""
        ' The statement is built by string concatenation. Every alias prefixed tb1_, tb2_, tb3_,
        ' tb4_ or tb5_ is read back by name in the loop, so renaming an alias here means changing
        ' the matching dbREADER lookup as well.
        SQLSTR = "SELECT "
        ' NENDO, TUKI, TCD and HCD identify the row. The same four columns are the key for every
        ' correlated subquery and for the GETUC0 join below.
        SQLSTR += " tb1.NENDO   As tb1_NENDO"              '00.ネンド
        SQLSTR += ", tb1.TUKI   As tb1_TUKI"                '01.ネンゲツ
        SQLSTR += ", tb1.TCD    As tb1_TCD"                '02.トウドウフケンバンゴウ
        SQLSTR += ", tb1.HCD    As tb1_HCD"                '03.ホケンシャバンゴウ
        ' The columns come in groups: a total such as N_2, followed by the columns whose sum the
        ' checks below compare with that total (N_3 and N_4 for N_2; three columns for each later
        ' total).
        SQLSTR += ", tb1.N_2    As tb1_N_2"                '10.計(1)+(6)
        SQLSTR += ", tb1.N_3    As tb1_N_3"                '11.厚生年金
        SQLSTR += ", tb1.N_4    As tb1_N_4"                '12.船員保険
        SQLSTR += ", tb1.N_12   As tb1_N_12"               '13.計(2)+(7)
        SQLSTR += ", tb1.N_13   As tb1_N_13"               '14.傷病手当金
        SQLSTR += ", tb1.N_14   As tb1_N_14"               '15.出産手当金
        SQLSTR += ", tb1.N_15   As tb1_N_15"               '16.計(3)+(8)
        ' N_22 to N_25 and N_32 to N_35 are further total-and-components groups. N_25 and N_35 are
        ' also checked on their own for being zero.
        SQLSTR += ", tb1.N_22   As tb1_N_22"               '17.計(1)+(6)
        SQLSTR += ", tb1.N_23   As tb1_N_23"               '18.国民年金
        SQLSTR += ", tb1.N_24   As tb1_N_24"               '19.国民健康保険
        SQLSTR += ", tb1.N_25   As tb1_N_25"               '20.計(2)+(7)
        SQLSTR += ", tb1.N_32   As tb1_N_32"                '21.その他の年金
        SQLSTR += ", tb1.N_33   As tb1_N_33"                '22.その他の健康保険
        SQLSTR += ", tb1.N_34   As tb1_N_34"                '23.出産手当金
        SQLSTR += ", tb1.N_35   As tb1_N_35"                '24.計(3)+(8)
        SQLSTR += ", tb1.N_42   As tb1_N_42"                '26.介護保険
        SQLSTR += ", tb1.N_43   As tb1_N_43"                '27.傷病手当金(1号)
        SQLSTR += ", tb1.N_44   As tb1_N_44"                '28.出産手当金(1号)
        SQLSTR += ", tb1.N_45   As tb1_N_45"               '30.計(1)+(6)
        ' The 100-series group N_102 to N_105 follows the same total-and-components layout as N_42
        ' to N_45.
        SQLSTR += ", tb1.N_102  As tb1_N_102"               '32.介護保険
        SQLSTR += ", tb1.N_103  As tb1_N_103"               '33.傷病手当金(1号)
        SQLSTR += ", tb1.N_104  As tb1_N_104"               '34.出産手当金(1号)
        SQLSTR += ", tb1.N_105  As tb1_N_105"               '36.計(2)+(7)
        SQLSTR += ", tb1.N_52   As tb1_N_52"                '37.介護保険
        SQLSTR += ", tb1.N_53   As tb1_N_53"               '38.傷病手当金(2号)
        SQLSTR += ", tb1.N_54   As tb1_N_54"               '39.出産手当金(2号)
        SQLSTR += ", tb1.N_55   As tb1_N_55"               '41.計(3)+(8)
        SQLSTR += ", tb1.N_62   As tb1_N_62"                '42.介護保険
        SQLSTR += ", tb1.N_63   As tb1_N_63"                '43.傷病手当金(2号)
        SQLSTR += ", tb1.N_64   As tb1_N_64"                '44.出産手当金(2号)
        SQLSTR += ", tb1.N_65   As tb1_N_65"                '46.計(3)+(8)
        ' N_82 to N_85 and N_112 to N_115 are two more groups. N_84 is also required to be zero,
        ' and N_112 is also compared with GETUC0.G0C112.
        SQLSTR += ", tb1.N_82   As tb1_N_82"                '48.介護保険(1)計
        SQLSTR += ", tb1.N_83   As tb1_N_83"                '49.厚生年金(1)+(1)
        SQLSTR += ", tb1.N_84   As tb1_N_84"                '50.計(1)+(6)
        SQLSTR += ", tb1.N_85   As tb1_N_85"               '51.介護保険
        SQLSTR += ", tb1.N_112  As tb1_N_112"               '53.介護保険
        SQLSTR += ", tb1.N_113  As tb1_N_113"               '54.傷病手当金(1号)
        SQLSTR += ", tb1.N_114  As tb1_N_114"               '55.出産手当金(1号)
        SQLSTR += ", tb1.N_115  As tb1_N_115"               '57.計(2)+(7)
        ' The A-suffixed columns form more groups of the same kind: 41A..44A, 45A..48A, 61A..64A,
        ' 109A..112A and 113A..116A, each led by its total.
        SQLSTR += ", tb1.N_41A  As tb1_N_41A"               '58.傷病手当金
        SQLSTR += ", tb1.N_42A  As tb1_N_42A"               '59.出産手当金
        SQLSTR += ", tb1.N_43A  As tb1_N_43A"               '60.休業手当金(1号)
        SQLSTR += ", tb1.N_44A  As tb1_N_44A"               '61.計
        SQLSTR += ", tb1.N_45A  As tb1_N_45A"                '62.傷病手当金
        SQLSTR += ", tb1.N_46A  As tb1_N_46A"                '63.出産手当金
        SQLSTR += ", tb1.N_47A  As tb1_N_47A"               '64.休業手当金(2号)
        SQLSTR += ", tb1.N_48A  As tb1_N_48A"               '65.計
        SQLSTR += ", tb1.N_62A  As tb1_N_62A"               '85.子（１）＋（４）　(1)計
        SQLSTR += ", tb1.N_61A  As tb1_N_61A"               '91.傷病手当金
        ' N_5 and N_111 belong to no sum group. N_5 is checked against zero, and N_111 against
        ' GETUC0.G0C110.
        SQLSTR += ", tb1.N_5    As tb1_N_5"                '122.差引（35）－（4）
        SQLSTR += ", tb1.N_111  As tb1_N_111"               '109.差引（84）－（4）
        SQLSTR += ", tb1.N_63A  As tb1_N_63A"               '92.出産手当金
        SQLSTR += ", tb1.N_64A  As tb1_N_64A"               '93.計
        SQLSTR += ", tb1.N_109A  As tb1_N_109A"             '106.1人当たり平均標準報酬額
        SQLSTR += ", tb1.N_110A  As tb1_N_110A"             '107.傷病手当金
        SQLSTR += ", tb1.N_111A  As tb1_N_111A"             '108.出産手当金
        SQLSTR += ", tb1.N_112A  As tb1_N_112A"             '109.休業手当金
        SQLSTR += ", tb1.N_113A  As tb1_N_113A"             '110.１人当たり平均標準報酬額(1号)
        SQLSTR += ", tb1.N_114A  As tb1_N_114A"             '111.α１　傷病手当金
        SQLSTR += ", tb1.N_115A  As tb1_N_115A"             '111.α２　出産手当金
        SQLSTR += ", tb1.N_116A  As tb1_N_116A"             '112.α２　休業手当金

        '７月２３日　追加
        SQLSTR += ", (SELECT SUM(N_12)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_12"      '仮空分：50.介護保険(1)計
        ' Each of these correlated subqueries sums one column over all rows of 別表N with the
        ' current row's key and 区分 4 or 5. SUM over no rows yields NULL, which the loop leaves as
        ' the preset "0".
        SQLSTR += ", (SELECT SUM(N_22)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_22"      '仮空分：51.介護保険(2)計
        SQLSTR += ", (SELECT SUM(N_32)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_32"      '仮空分：44.被保険者計
        SQLSTR += ", (SELECT SUM(N_42)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_42"      '仮空分：草加
        SQLSTR += ", (SELECT SUM(N_102) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_102"      '仮空分：草加
        SQLSTR += ", (SELECT SUM(N_82)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_82"      '仮空分：被保険者
        SQLSTR += ", (SELECT SUM(N_112) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_112"     '仮空分：草加
        ' The tb3 sums use 区分 4 only. They can therefore be smaller than the 4-or-5 sums of the
        ' same column, which makes the bound they impose weaker.
        SQLSTR += ", (SELECT SUM(N_62)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb3_N_62"      'Ｎ表３：仮空分：42.介護保険
        SQLSTR += ", (SELECT SUM(N_52)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb3_N_52"     'Ｎ表３：仮空分：37.介護保険
        ' G0C110 and G0C112 come from the joined GETUC0 row, not from a subquery. They are
        ' compared for exact equality with N_111 and N_112.
        SQLSTR += ", tb4.G0C110 As tb4_G0C110"       'tb4 111A 介護対象1人当たり 33条を付表3に追加
        SQLSTR += ", tb4.G0C112 As tb4_G0C112"       'tb4 112A 介護対象1人当たり 33条を付表3に追加
        ' This sum covers 区分 5 only. It becomes kaigomitariti, the lower bound that N_61A must
        ' reach in check EN01047.
        SQLSTR += ", (SELECT SUM(N_61A) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb5_N_61A"         '2018追加　（仮空含む）Ｎ表３付表未仮空1人当たり平均標準報酬月額
        SQLSTR += " FROM 別表N As tb1 "
        ' A LEFT JOIN keeps the 別表N row even when GETUC0 has no row for the same year, month,
        ' prefecture and insurer. Both tb4 columns are then NULL and count as 0 in the loop.
        SQLSTR += "      LEFT JOIN GETUC0 As tb4"       'tb4 111A 介護対象1人当たり 33条を付表3に追加
        SQLSTR += "        ON(tb4.NENDO=tb1.NENDO AND tb4.TUKI=tb1.TUKI AND tb4.TCD=tb1.TCD AND tb4.HCD=tb1.HCD)"       'tb4 112A 介護対象1人当たり 33条を付表3に追加
        ' Single quotes in the month string are doubled so the value stays inside its SQL literal,
        ' and Nothing becomes an empty string through If(..., ""). The two integer codes are
        ' appended unquoted as numbers. Only rows with 区分 0 are checked; the 区分 4 and 5 rows
        ' appear only through the subqueries.
        SQLSTR = SQLSTR & " WHERE tb1.TUKI='" & If(gﾈﾝｹﾞﾂ, "").Replace("'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=0 "

        別NCHK61 = False

        ' The return value is preset to False above and set to True only after this block
        ' completes. Any failure, from the query or from converting a column value, leaves through
        ' the Catch as an exception instead.
        Try

            'SQL文の実行
            dbREADER = dbj.ExecuteSql2(SQLSTR)

            'レコードの取得
            If dbREADER.HasRows = True Then
                ' Each 区分 0 row adds exactly one ERRCHK column. When no row matches, the loop
                ' never runs, nothing is appended, and the method still returns True.
                Do Until dbREADER.Read() = False
                    '00.ネンド()
                    Dim WK_NENDO As DateTime = dbREADER("tb1_NENDO")

                    ' Holds the twelve aggregate and join values as strings in slots 0 to 11. Each
                    ' slot starts as "0", so a NULL sum or a missing GETUC0 value counts as zero
                    ' through the Val calls below.
                    Dim 合算支給額(12) As String
                    Dim ii As Integer
                    'レコードの取得
                    For ii = 0 To 12
                        合算支給額(ii) = "0"
                    Next

                    ' Each lookup below copies the value only when it is not DBNull; otherwise the
                    ' slot keeps "0". The slot numbers are fixed and are read back by index when
                    ' the Decimal locals are filled.
                    If dbREADER.HasRows = True Then                 '仮空分レコードの取得
                        If (IsDBNull(dbREADER("tb2_N_12")) = False) Then
                            合算支給額(0) = dbREADER("tb2_N_12")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_22")) = False) Then
                            合算支給額(1) = dbREADER("tb2_N_22")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_32")) = False) Then
                            合算支給額(2) = dbREADER("tb2_N_32")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_42")) = False) Then
                            合算支給額(3) = dbREADER("tb2_N_42")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_102")) = False) Then
                            合算支給額(4) = dbREADER("tb2_N_102")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_82")) = False) Then
                            合算支給額(5) = dbREADER("tb2_N_82")
                        End If
                        If (IsDBNull(dbREADER("tb2_N_112")) = False) Then
                            合算支給額(6) = dbREADER("tb2_N_112")
                        End If
                        If (IsDBNull(dbREADER("tb3_N_62")) = False) Then            'Ｎ表３：42.介護保険
                            合算支給額(7) = dbREADER("tb3_N_62")
                        End If
                        If (IsDBNull(dbREADER("tb3_N_52")) = False) Then            'Ｎ表３：37.介護保険
                            合算支給額(8) = dbREADER("tb3_N_52")
                        End If
                        ' When GETUC0 has no matching row, these two slots stay "0". EN01044 and
                        ' EN01045 then demand that N_111 and N_112 be exactly zero.
                        If (IsDBNull(dbREADER("tb4_G0C110")) = False) Then          'tb4 111A 介護対象1人当たり 33条を付表3に追加
                            合算支給額(9) = dbREADER("tb4_G0C110")
                        End If
                        If (IsDBNull(dbREADER("tb4_G0C112")) = False) Then          'tb4 112A 介護対象1人当たり 33条を付表3に追加
                            合算支給額(10) = dbREADER("tb4_G0C112")
                        End If
                        If (IsDBNull(dbREADER("tb5_N_61A")) = False) Then
                            合算支給額(11) = dbREADER("tb5_N_61A")
                        End If
                    End If

                    ' Val turns each string into a number: a sum of "4200" becomes 4200, and the
                    ' preset "0" becomes 0. These locals are the right-hand sides of the
                    ' sibling-sum checks from EN01013 onward and of the GETUC0 equality checks.
                    Dim 介護合算１     As Decimal = Val(合算支給額(0))         '１行目 小計
                    Dim 介護合算２     As Decimal = Val(合算支給額(1))         '２行目 小計
                    Dim 被保険者計     As Decimal = Val(合算支給額(2))
                    Dim 草加料         As Decimal = Val(合算支給額(3))
                    Dim 一人料         As Decimal = Val(合算支給額(4))
                    Dim 介護合算４     As Decimal = Val(合算支給額(7))         '42.介護保険
                    Dim 介護合算５     As Decimal = Val(合算支給額(8))         '37.介護保険
                    Dim 被保険計       As Decimal = Val(合算支給額(5))
                    Dim 草加料３       As Decimal = Val(合算支給額(6))
                    Dim kaigo1human1   As Decimal = Val(合算支給額(9))         'tb4 111A 介護対象1人当たり 33条を付表3に追加
                    Dim kaigo2human1   As Decimal = Val(合算支給額(10))        'tb4 112A 介護対象1人当たり 33条を付表3に追加
                    Dim kaigomitariti     As Decimal = Val(合算支給額(11))
                    ' OUTCNT is a class member that is only ever incremented here. If it starts at
                    ' 0, the first row lands in column 1 and column 0 is never written by this
                    ' method.
                    OUTCNT += 1
                    ' ReDim Preserve can change only the last dimension, which is why rows are
                    ' indexed by the second subscript. The first dimension stays 0..400, and
                    ' columns from earlier rows or calls keep their values.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' The year value goes through DateTime.Parse and is written back in yyyy/MM/dd
                    ' form, so every column shows the same date layout whatever the database
                    ' returns.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(dbREADER("tb1_NENDO")).ToString("yyyy/MM/dd")       '00.年度
                    If Not (IsDBNull(dbREADER("tb1_TUKI"))) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(dbREADER("tb1_TUKI")).ToString("yyyy/MM/dd")     '01.月
                    Else
                        ' A NULL month is written as an empty string, which also keeps
                        ' DateTime.Parse from being called on DBNull.
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ' The prefecture and insurer codes are copied exactly as read, without number
                    ' formatting.
                    ERRCHK(2, OUTCNT) = dbREADER("tb1_TCD")        '02.都道府県番号
                    ERRCHK(3, OUTCNT) = dbREADER("tb1_HCD")        '03.保険者番号

                    ' Slots 4 and 5 label the sheet and carry its number. They are the same for
                    ' every column this method writes.
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（１）"      '04.チェック表
                    ERRCHK(5, OUTCNT) = CStr(11)       '05.チェック表
                    ' Each check uses four slots: the code in slot k (6..63), the tb1 value shown
                    ' in k+64, the expected value in k+128 and the verdict in k+192. EN01001
                    ' therefore uses slots 6, 70, 134 and 198.
                    ERRCHK(6, OUTCNT) = "EN01001"
                    ' "#,0" prints the number with digit grouping and no decimals; for example,
                    ' 1234567 becomes 1,234,567.
                    ERRCHK(70, OUTCNT) = Val(dbREADER("tb1_N_2")).ToString("#,0")     ':計(1)+(6)
                    ' The expected value is the sum of the raw component columns, added before Val
                    ' and formatting. It is the same sum that the verdict on the next line
                    ' compares with the total.
                    ERRCHK(134, OUTCNT) = Val(dbREADER("tb1_N_3") + dbREADER("tb1_N_4")).ToString("#,0")     ':計(1)+(6)
                    ' Worked example: with N_2 = 1500, N_3 = 1000 and N_4 = 500, the sum is 1500
                    ' and the verdict is ○. If N_4 were 400, the sum 1400 would differ from N_2
                    ' and the verdict would be ×.
                    ERRCHK(198, OUTCNT) = If(dbREADER("tb1_N_2") = dbREADER("tb1_N_3") + dbREADER("tb1_N_4"), "○", "×")     ':計(1)+(6)

                    ' EN01002 to EN01012 apply the same total-equals-components rule to the next
                    ' groups. Each total is paired with the three columns that follow it in the
                    ' query.
                    ERRCHK(7, OUTCNT) = "EN01002"
                    ERRCHK(71, OUTCNT) = Val(dbREADER("tb1_N_12")).ToString("#,0")     ':計(2)+(7)
                    ERRCHK(135, OUTCNT) = Val(dbREADER("tb1_N_13") + dbREADER("tb1_N_14") + dbREADER("tb1_N_15")).ToString("#,0")     ':計(2)+(7)
                    ERRCHK(199, OUTCNT) = If(dbREADER("tb1_N_12") = dbREADER("tb1_N_13") + dbREADER("tb1_N_14") + dbREADER("tb1_N_15"), "○", "×")     ':計(2)+(7)

                    ERRCHK(8, OUTCNT) = "EN01003"
                    ERRCHK(72, OUTCNT) = Val(dbREADER("tb1_N_22")).ToString("#,0")     ':計(1)+(6)
                    ' The total N_22 is compared with N_23 + N_24 + N_25. N_25 must also be zero
                    ' under EN01034, so a passing row has N_22 = N_23 + N_24.
                    ERRCHK(136, OUTCNT) = Val(dbREADER("tb1_N_23") + dbREADER("tb1_N_24") + dbREADER("tb1_N_25")).ToString("#,0")     ':計(1)+(6)
                    ERRCHK(200, OUTCNT) = If(dbREADER("tb1_N_22") = dbREADER("tb1_N_23") + dbREADER("tb1_N_24") + dbREADER("tb1_N_25"), "○", "×")     ':計(1)+(6)

                    ERRCHK(9, OUTCNT) = "EN01004"
                    ERRCHK(73, OUTCNT) = Val(dbREADER("tb1_N_32")).ToString("#,0")     ':計(3)+(8)
                    ERRCHK(137, OUTCNT) = Val(dbREADER("tb1_N_33") + dbREADER("tb1_N_34") + dbREADER("tb1_N_35")).ToString("#,0")     ':計(3)+(8)
                    ERRCHK(201, OUTCNT) = If(dbREADER("tb1_N_32") = dbREADER("tb1_N_33") + dbREADER("tb1_N_34") + dbREADER("tb1_N_35"), "○", "×")     ':計(3)+(8)

                    ERRCHK(10, OUTCNT) = "EN01005"
                    ERRCHK(74, OUTCNT) = Val(dbREADER("tb1_N_42")).ToString("#,0")     ':計(1)+(8)
                    ERRCHK(138, OUTCNT) = Val(dbREADER("tb1_N_43") + dbREADER("tb1_N_44") + dbREADER("tb1_N_45")).ToString("#,0")     ':計(1)+(8)
                    ' N_45 is one of the components here and must also be zero under EN01036, so a
                    ' passing row has N_42 equal to N_43 + N_44.
                    ERRCHK(202, OUTCNT) = If(dbREADER("tb1_N_42") = dbREADER("tb1_N_43") + dbREADER("tb1_N_44") + dbREADER("tb1_N_45"), "○", "×")     ':計(1)+(8)

                    ERRCHK(11, OUTCNT) = "EN01006"
                    ERRCHK(75, OUTCNT) = Val(dbREADER("tb1_N_102")).ToString("#,0")     ':計(1)+(8)
                    ERRCHK(139, OUTCNT) = Val(dbREADER("tb1_N_103") + dbREADER("tb1_N_104") + dbREADER("tb1_N_105")).ToString("#,0")     ':計(1)+(8)
                    ERRCHK(203, OUTCNT) = If(dbREADER("tb1_N_102") = dbREADER("tb1_N_103") + dbREADER("tb1_N_104") + dbREADER("tb1_N_105"), "○", "×")     ':計(1)+(8)

                    ERRCHK(12, OUTCNT) = "EN01007"
                    ERRCHK(76, OUTCNT) = Val(dbREADER("tb1_N_52")).ToString("#,0")     ':計(1)+(8)
                    ERRCHK(140, OUTCNT) = Val(dbREADER("tb1_N_53") + dbREADER("tb1_N_54") + dbREADER("tb1_N_55")).ToString("#,0")     ':計(1)+(8)
                    ERRCHK(204, OUTCNT) = If(dbREADER("tb1_N_52") = dbREADER("tb1_N_53") + dbREADER("tb1_N_54") + dbREADER("tb1_N_55"), "○", "×")     ':計(1)+(8)

                    ERRCHK(13, OUTCNT) = "EN01008"
                    ERRCHK(77, OUTCNT) = Val(dbREADER("tb1_N_62")).ToString("#,0")     ':計(3)+(8)
                    ERRCHK(141, OUTCNT) = Val(dbREADER("tb1_N_63") + dbREADER("tb1_N_64") + dbREADER("tb1_N_65")).ToString("#,0")     ':計(3)+(8)
                    ' As with the other groups, an off-by-one difference such as 100 against 99
                    ' already gives ×; no tolerance is applied.
                    ERRCHK(205, OUTCNT) = If(dbREADER("tb1_N_62") = dbREADER("tb1_N_63") + dbREADER("tb1_N_64") + dbREADER("tb1_N_65"), "○", "×")     ':計(3)+(8)

                    ERRCHK(14, OUTCNT) = "EN01009"
                    ERRCHK(78, OUTCNT) = Val(dbREADER("tb1_N_82")).ToString("#,0")     ':任意給付計(1)
                    ERRCHK(142, OUTCNT) = Val(dbREADER("tb1_N_83") + dbREADER("tb1_N_84") + dbREADER("tb1_N_85")).ToString("#,0")     ':任意給付計(1)
                    ERRCHK(206, OUTCNT) = If(dbREADER("tb1_N_82") = dbREADER("tb1_N_83") + dbREADER("tb1_N_84") + dbREADER("tb1_N_85"), "○", "×")     ':任意給付計(1)

                    ERRCHK(15, OUTCNT) = "EN01010"
                    ERRCHK(79, OUTCNT) = Val(dbREADER("tb1_N_112")).ToString("#,0")    ':	子（３）＋（７）　(1)計
                    ERRCHK(143, OUTCNT) = Val(dbREADER("tb1_N_113") + dbREADER("tb1_N_114") + dbREADER("tb1_N_115")).ToString("#,0")     ':	子（３）＋（７）　(1)計
                    ERRCHK(207, OUTCNT) = If(dbREADER("tb1_N_112") = dbREADER("tb1_N_113") + dbREADER("tb1_N_114") + dbREADER("tb1_N_115"), "○", "×")     ':	子（３）＋（７）　(1)計

                    ' Here the total is N_41A and the components are N_42A..N_44A. It is the same
                    ' rule applied to the first A-suffixed group.
                    ERRCHK(16, OUTCNT) = "EN01011"
                    ERRCHK(80, OUTCNT) = Val(dbREADER("tb1_N_41A")).ToString("#,0")    '　子（４）＋（８）　(1)計
                    ERRCHK(144, OUTCNT) = Val(dbREADER("tb1_N_42A") + dbREADER("tb1_N_43A") + dbREADER("tb1_N_44A")).ToString("#,0")     '　子（４）＋（８）　(1)計
                    ERRCHK(208, OUTCNT) = If(dbREADER("tb1_N_41A") = dbREADER("tb1_N_42A") + dbREADER("tb1_N_43A") + dbREADER("tb1_N_44A"), "○", "×")     '　子（４）＋（８）　(1)計

                    ERRCHK(17, OUTCNT) = "EN01012"
                    ERRCHK(81, OUTCNT) = Val(dbREADER("tb1_N_45A")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Val(dbREADER("tb1_N_46A") + dbREADER("tb1_N_47A") + dbREADER("tb1_N_48A")).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(dbREADER("tb1_N_45A") = dbREADER("tb1_N_46A") + dbREADER("tb1_N_47A") + dbREADER("tb1_N_48A"), "○", "×")

                    ' EN01013 to EN01020 and EN01032 switch from equality to a lower bound: the
                    ' row's value must be at least the sum of the same column over its sibling
                    ' rows. For example, with tb1_N_12 = 5000 and a sibling sum of 4200 the
                    ' verdict is ○, and with 5200 it is ×. With no siblings the bound is 0, so any
                    ' non-negative value passes.
                    ERRCHK(18, OUTCNT) = "EN01013"
                    ' N_12 appears in two checks: here it is bounded by its siblings' sum, and in
                    ' EN01002 it is the total that must equal its components.
                    ERRCHK(82, OUTCNT) = Val(dbREADER("tb1_N_12")).ToString("#,0")         '10.介護保険
                    ERRCHK(146, OUTCNT) = 介護合算１.ToString("#,0")                             '10.介護保険（トリッキー方式：tb2_N_12)
                    ERRCHK(210, OUTCNT) = If(dbREADER("tb1_N_12") >= 介護合算１, "○", "×")       '10.介護保険

                    ERRCHK(19, OUTCNT) = "EN01014"
                    ERRCHK(83, OUTCNT) = Val(dbREADER("tb1_N_22")).ToString("#,0")         '11.介護保険
                    ERRCHK(147, OUTCNT) = 介護合算２.ToString("#,0")                             '11.介護保険（トリッキー方式：tb2_N_22)
                    ERRCHK(211, OUTCNT) = If(dbREADER("tb1_N_22") >= 介護合算２, "○", "×")       '11.介護保険

                    ERRCHK(20, OUTCNT) = "EN01015"
                    ERRCHK(84, OUTCNT) = Val(dbREADER("tb1_N_32")).ToString("#,0")         '12.介護保険
                    ERRCHK(148, OUTCNT) = 被保険者計.ToString("#,0")                             '12.介護保険（トリッキー方式：tb2_N_32)
                    ERRCHK(212, OUTCNT) = If(dbREADER("tb1_N_32") >= 被保険者計, "○", "×")       '12.介護保険

                    ERRCHK(21, OUTCNT) = "EN01016"
                    ERRCHK(85, OUTCNT) = Val(dbREADER("tb1_N_42")).ToString("#,0")         '12.介護保険
                    ERRCHK(149, OUTCNT) = 草加料.ToString("#,0")                             '12.介護保険（トリッキー方式：tb2_N_42)
                    ERRCHK(213, OUTCNT) = If(dbREADER("tb1_N_42") >= 草加料, "○", "×")       '12.介護保険

                    ERRCHK(22, OUTCNT) = "EN01017"
                    ERRCHK(86, OUTCNT) = Val(dbREADER("tb1_N_102")).ToString("#,0")
                    ' 一人料 is the 4-or-5 sibling sum of N_102, taken from slot 4 of the string
                    ' array.
                    ERRCHK(150, OUTCNT) = 一人料.ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(dbREADER("tb1_N_102") >= 一人料, "○", "×")

                    'Ｎ表2付表Ｎ表3
                    ERRCHK(23, OUTCNT) = "EN01018"
                    ' EN01018 and EN01032 use the 区分 4-only sums, so their bound covers fewer
                    ' sibling rows than the 4-or-5 sums used just above.
                    ERRCHK(87, OUTCNT) = Val(dbREADER("tb1_N_62")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = 介護合算４.ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(dbREADER("tb1_N_62") >= 介護合算４, "○", "×")

                    ERRCHK(24, OUTCNT) = "EN01032"
                    ERRCHK(88, OUTCNT) = Val(dbREADER("tb1_N_52")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = 介護合算５.ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(dbREADER("tb1_N_52") >= 介護合算５, "○", "×")

                    ERRCHK(25, OUTCNT) = "EN01019"
                    ' 被保険計 comes from slot 5, the sibling sum of N_82, and 草加料３ comes from slot 6,
                    ' the sibling sum of N_112. The slot numbers do not follow the order of these
                    ' checks.
                    ERRCHK(89, OUTCNT) = Val(dbREADER("tb1_N_82")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = 被保険計.ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(dbREADER("tb1_N_82") >= 被保険計, "○", "×")

                    ERRCHK(26, OUTCNT) = "EN01020"
                    ERRCHK(90, OUTCNT) = Val(dbREADER("tb1_N_112")).ToString("#,0")
                    ERRCHK(154, OUTCNT) = 草加料３.ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(dbREADER("tb1_N_112") >= 草加料３, "○", "×")

                    ' EN01141 to EN01152 require a component to be at least 0.28 times its total,
                    ' truncated to a whole number. With N_2 = 1003, the product 280.84 truncates
                    ' to 280, so N_3 = 280 passes and N_3 = 279 gives ×.
                    ERRCHK(27, OUTCNT) = "EN01141"
                    ERRCHK(91, OUTCNT) = Val(dbREADER("tb1_N_3")).ToString("#,0")
                    ' Math.Truncate drops the fraction toward zero. A negative total such as -1003
                    ' therefore gives -280, not -281.
                    ERRCHK(155, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_2") * 0.28)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dbREADER("tb1_N_3") >= Truncate(Decimal.Parse(dbREADER("tb1_N_2") * 0.28)), "○", "×")

                    ERRCHK(28, OUTCNT) = "EN01142"
                    ERRCHK(92, OUTCNT) = Val(dbREADER("tb1_N_13")).ToString("#,0")
                    ' The same rule for the second group: with N_12 = 2500 the bound is exactly
                    ' 700, so N_13 must be 700 or more.
                    ERRCHK(156, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_12") * 0.28)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dbREADER("tb1_N_13") >= Truncate(Decimal.Parse(dbREADER("tb1_N_12") * 0.28)), "○", "×")

                    ERRCHK(29, OUTCNT) = "EN01143"
                    ERRCHK(93, OUTCNT) = Val(dbREADER("tb1_N_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_22") * 0.28)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dbREADER("tb1_N_23") >= Truncate(Decimal.Parse(dbREADER("tb1_N_22") * 0.28)), "○", "×")

                    ERRCHK(30, OUTCNT) = "EN01144"
                    ERRCHK(94, OUTCNT) = Val(dbREADER("tb1_N_33")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_32") * 0.28)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dbREADER("tb1_N_33") >= Truncate(Decimal.Parse(dbREADER("tb1_N_32") * 0.28)), "○", "×")

                    ERRCHK(31, OUTCNT) = "EN01145"
                    ERRCHK(95, OUTCNT) = Val(dbREADER("tb1_N_43")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_42") * 0.28)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dbREADER("tb1_N_43") >= Truncate(Decimal.Parse(dbREADER("tb1_N_42") * 0.28)), "○", "×")

                    ERRCHK(32, OUTCNT) = "EN01146"
                    ERRCHK(96, OUTCNT) = Val(dbREADER("tb1_N_103")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_102") * 0.28)).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(dbREADER("tb1_N_103") >= Truncate(Decimal.Parse(dbREADER("tb1_N_102") * 0.28)).ToString("#,0"), "○", "×")

                    ERRCHK(33, OUTCNT) = "EN01147"
                    ERRCHK(97, OUTCNT) = Val(dbREADER("tb1_N_53")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_52") * 0.28)).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(dbREADER("tb1_N_53") >= Truncate(Decimal.Parse(dbREADER("tb1_N_52") * 0.28)), "○", "×")

                    ERRCHK(34, OUTCNT) = "EN01148"
                    ERRCHK(98, OUTCNT) = Val(dbREADER("tb1_N_63")).ToString("#,0")
                    ' Each bound is computed twice, once for display and once for the verdict,
                    ' from the same expression. A change to the factor or the rounding has to be
                    ' made in both places.
                    ERRCHK(162, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_62") * 0.28)).ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(dbREADER("tb1_N_63") >= Truncate(Decimal.Parse(dbREADER("tb1_N_62") * 0.28)), "○", "×")

                    ERRCHK(35, OUTCNT) = "EN01149"
                    ERRCHK(99, OUTCNT) = Val(dbREADER("tb1_N_42A")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_41A") * 0.28)).ToString("#,0")
                    ' For the A groups, the first component is bounded by its total; for example,
                    ' N_42A is bounded by 0.28 × N_41A.
                    ERRCHK(227, OUTCNT) = If(dbREADER("tb1_N_42A") >= Truncate(Decimal.Parse(dbREADER("tb1_N_41A") * 0.28)), "○", "×")

                    ERRCHK(36, OUTCNT) = "EN01150"
                    ERRCHK(100, OUTCNT) = Val(dbREADER("tb1_N_46A")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_45A") * 0.28)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dbREADER("tb1_N_46A") >= Truncate(Decimal.Parse(dbREADER("tb1_N_45A") * 0.28)), "○", "×")

                    ERRCHK(37, OUTCNT) = "EN01151"
                    ERRCHK(101, OUTCNT) = Val(dbREADER("tb1_N_83")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_82") * 0.28)).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(dbREADER("tb1_N_83") >= Truncate(Decimal.Parse(dbREADER("tb1_N_82") * 0.28)), "○", "×")

                    ' EN01152 goes into slot 57 even though it is computed here. Its place in
                    ' ERRCHK is fixed by the slot, not by the order of these statements.
                    ERRCHK(57, OUTCNT) = "EN01152"
                    ERRCHK(121, OUTCNT) = Val(dbREADER("tb1_N_62A")).ToString("#,0")
                    ERRCHK(185, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_61A") * 0.28)).ToString("#,0")
                    ERRCHK(249, OUTCNT) = If(dbREADER("tb1_N_62A") >= Truncate(Decimal.Parse(dbREADER("tb1_N_61A") * 0.28)), "○", "×")

                    ' EN01033 to EN01041, EN01043 and EN01048 require a single column to be
                    ' exactly zero. The expected slot always shows "0", and any nonzero value,
                    ' positive or negative, gives ×.
                    ERRCHK(38, OUTCNT) = "EN01033"      '18.子（２）
                    ERRCHK(102, OUTCNT) = Val(dbREADER("tb1_N_5")).ToString("#,0")          '18.子（２）      差引(35)-(4)
                    ERRCHK(166, OUTCNT) = 0.ToString("#,0")             '18.子（２）
                    ERRCHK(230, OUTCNT) = If(dbREADER("tb1_N_5") = 0, "○", "×")        '18.子（２）

                    ERRCHK(39, OUTCNT) = "EN01034"      '19.子（４）
                    ERRCHK(103, OUTCNT) = Val(dbREADER("tb1_N_25")).ToString("#,0")          '19.子（４）      子（２）（３）に対応
                    ERRCHK(167, OUTCNT) = 0.ToString("#,0")             '19.子（４）
                    ERRCHK(231, OUTCNT) = If(dbREADER("tb1_N_25") = 0, "○", "×")        '19.子（４）

                    ERRCHK(40, OUTCNT) = "EN01035"      '20.子（５）
                    ERRCHK(104, OUTCNT) = Val(dbREADER("tb1_N_35")).ToString("#,0")          '20.子（５）      子（２）（４）に対応
                    ERRCHK(168, OUTCNT) = 0.ToString("#,0")             '20.子（５）
                    ERRCHK(232, OUTCNT) = If(dbREADER("tb1_N_35") = 0, "○", "×")        '20.子（５）

                    ERRCHK(41, OUTCNT) = "EN01036"      '26.子（５）
                    ERRCHK(105, OUTCNT) = Val(dbREADER("tb1_N_45")).ToString("#,0")          '26.子（５）      子（２）（６）に対応
                    ERRCHK(169, OUTCNT) = 0.ToString("#,0")             '26.子（５）
                    ERRCHK(233, OUTCNT) = If(dbREADER("tb1_N_45") = 0, "○", "×")        '26.子（５）

                    ERRCHK(42, OUTCNT) = "EN01037"      '28.子（２）
                    ERRCHK(106, OUTCNT) = Val(dbREADER("tb1_N_105")).ToString("#,0")          '28.子（２）      子（７）に対応
                    ERRCHK(170, OUTCNT) = 0.ToString("#,0")             '28.子（２）
                    ERRCHK(234, OUTCNT) = If(dbREADER("tb1_N_105") = 0, "○", "×")        '28.子（２）

                    ERRCHK(43, OUTCNT) = "EN01038"      '32.子（２）
                    ERRCHK(107, OUTCNT) = Val(dbREADER("tb1_N_55")).ToString("#,0")          '32.子（２）      子（２）（３）に対応
                    ERRCHK(171, OUTCNT) = 0.ToString("#,0")             '32.子（２）
                    ERRCHK(235, OUTCNT) = If(dbREADER("tb1_N_55") = 0, "○", "×")        '32.子（２）

                    ERRCHK(44, OUTCNT) = "EN01039"      '33.子（５）
                    ERRCHK(108, OUTCNT) = Val(dbREADER("tb1_N_65")).ToString("#,0")          '33.子（５）      子（２）（４）に対応
                    ERRCHK(172, OUTCNT) = 0.ToString("#,0")             '33.子（５）
                    ERRCHK(236, OUTCNT) = If(dbREADER("tb1_N_65") = 0, "○", "×")        '33.子（５）

                    ERRCHK(45, OUTCNT) = "EN01040"      '35.子（２）
                    ' N_44A is a component in EN01011 and must also be zero here, so a passing row
                    ' has N_41A equal to N_42A + N_43A.
                    ERRCHK(109, OUTCNT) = Val(dbREADER("tb1_N_44A")).ToString("#,0")            '35.子（２）      子（２）（３）に対応
                    ERRCHK(173, OUTCNT) = 0.ToString("#,0")             '35.子（２）
                    ERRCHK(237, OUTCNT) = If(dbREADER("tb1_N_44A") = 0, "○", "×")        '35.子（２）

                    ERRCHK(46, OUTCNT) = "EN01041"      '36.子（５）
                    ERRCHK(110, OUTCNT) = Val(dbREADER("tb1_N_48A")).ToString("#,0")          '36.子（５）      子（２）（４）に対応
                    ERRCHK(174, OUTCNT) = 0.ToString("#,0")             '36.子（５）
                    ERRCHK(238, OUTCNT) = If(dbREADER("tb1_N_48A") = 0, "○", "×")        '36.子（５）

                    ' Slot 47 and its partner slots 111, 175 and 239 are not written by this
                    ' method. For a newly added column they keep the array's default value.
                    ERRCHK(48, OUTCNT) = "EN01043"      '52.子（５）
                    ERRCHK(112, OUTCNT) = Val(dbREADER("tb1_N_84")).ToString("#,0")          '52.子（５）      子（２）（６）に対応
                    ERRCHK(176, OUTCNT) = 0.ToString("#,0")             '52.子（５）
                    ERRCHK(240, OUTCNT) = If(dbREADER("tb1_N_84") = 0, "○", "×")        '52.子（５）

                    ' EN01044 and EN01045 require exact equality with the GETUC0 columns. For
                    ' example, N_111 = 350 against G0C110 = 350 gives ○, and with no GETUC0 row
                    ' N_111 must be 0.
                    ERRCHK(49, OUTCNT) = "EN01044"      '56.子（２）
                    ERRCHK(113, OUTCNT) = Val(dbREADER("tb1_N_111")).ToString("#,0")          '56.子（２）
                    ERRCHK(177, OUTCNT) = kaigo1human1.ToString("#,0")             'tb4 111A 介護対象1人当たり
                    ERRCHK(241, OUTCNT) = If(dbREADER("tb1_N_111") = kaigo1human1, "○", "×")        '56.子（２）

                    ERRCHK(50, OUTCNT) = "EN01045"      '57.子（２）
                    ERRCHK(114, OUTCNT) = Val(dbREADER("tb1_N_112")).ToString("#,0")          '57.子（２）
                    ERRCHK(178, OUTCNT) = kaigo2human1.ToString("#,0")             'tb4 112A 介護対象1人当たり
                    ERRCHK(242, OUTCNT) = If(dbREADER("tb1_N_112") = kaigo2human1, "○", "×")        '57.子（２）

                    ' EN01046 reuses the total-and-components rule: N_61A must equal N_62A + N_63A
                    ' + N_64A.
                    ERRCHK(51, OUTCNT) = "EN01046"      '92.介護（１）計
                    ERRCHK(115, OUTCNT) = Val(dbREADER("tb1_N_61A")).ToString("#,0")          '92.介護（１）計
                    ERRCHK(179, OUTCNT) = Val(dbREADER("tb1_N_62A") + dbREADER("tb1_N_63A") + dbREADER("tb1_N_64A")).ToString("#,0")          '92.介護（１）計
                    ERRCHK(243, OUTCNT) = If(dbREADER("tb1_N_61A") = dbREADER("tb1_N_62A") + dbREADER("tb1_N_63A") + dbREADER("tb1_N_64A"), "○", "×")          '92.介護（１）計

                    ' EN01047 shows N_61A again, this time held against the 区分 5 sibling sum. For
                    ' example, N_61A = 900 with a sum of 950 gives ×.
                    ERRCHK(52, OUTCNT) = "EN01047"          '93.厚生（２）計
                    ERRCHK(116, OUTCNT) = Val(dbREADER("tb1_N_61A")).ToString("#,0")          '93.厚生（２）計
                    ERRCHK(180, OUTCNT) = kaigomitariti.ToString("#,0")         '93.厚生（２）計
                    ERRCHK(244, OUTCNT) = If(dbREADER("tb1_N_61A") >= kaigomitariti, "○", "×")          '93.厚生（２）計

                    ERRCHK(53, OUTCNT) = "EN01048"      '108.子（３）
                    ERRCHK(117, OUTCNT) = Val(dbREADER("tb1_N_64A")).ToString("#,0")          '108.子（３）
                    ERRCHK(181, OUTCNT) = 0.ToString("#,0")         '108.子（３）
                    ' N_64A is a component in EN01046 and must also be zero here, so a passing row
                    ' has N_61A equal to N_62A + N_63A.
                    ERRCHK(245, OUTCNT) = If(dbREADER("tb1_N_64A") = 0, "○", "×")          '108.子（３）

                    ' Slots 54 to 56 and their partner slots are set to empty strings for every
                    ' row, so those positions always appear blank.
                    ERRCHK(54, OUTCNT) = ""
                    ERRCHK(118, OUTCNT) = ""
                    ERRCHK(182, OUTCNT) = ""
                    ERRCHK(246, OUTCNT) = ""
                    ERRCHK(55, OUTCNT) = ""
                    ERRCHK(119, OUTCNT) = ""
                    ERRCHK(183, OUTCNT) = ""
                    ERRCHK(247, OUTCNT) = ""
                    ERRCHK(56, OUTCNT) = ""
                    ERRCHK(120, OUTCNT) = ""
                    ERRCHK(184, OUTCNT) = ""
                    ERRCHK(248, OUTCNT) = ""

                    ' EN01053 and EN01054 apply the total-and-components rule to the 109A..112A
                    ' and 113A..116A groups.
                    ERRCHK(58, OUTCNT) = "EN01053"
                    ERRCHK(122, OUTCNT) = Val(dbREADER("tb1_N_109A")).ToString("#,0")
                    ERRCHK(186, OUTCNT) = Val(dbREADER("tb1_N_110A") + dbREADER("tb1_N_111A") + dbREADER("tb1_N_112A")).ToString("#,0")
                    ERRCHK(250, OUTCNT) = If(dbREADER("tb1_N_109A") = dbREADER("tb1_N_110A") + dbREADER("tb1_N_111A") + dbREADER("tb1_N_112A"), "○", "×")

                    ERRCHK(59, OUTCNT) = "EN01054"
                    ERRCHK(123, OUTCNT) = Val(dbREADER("tb1_N_113A")).ToString("#,0")
                    ERRCHK(187, OUTCNT) = Val(dbREADER("tb1_N_114A") + dbREADER("tb1_N_115A") + dbREADER("tb1_N_116A")).ToString("#,0")
                    ERRCHK(251, OUTCNT) = If(dbREADER("tb1_N_113A") = dbREADER("tb1_N_114A") + dbREADER("tb1_N_115A") + dbREADER("tb1_N_116A"), "○", "×")

                    ' EN01055 and EN01056 require the last component of each of those two groups
                    ' to be zero. Together with the sum checks, this means the total equals its
                    ' first two components.
                    ERRCHK(60, OUTCNT) = "EN01055"
                    ERRCHK(124, OUTCNT) = Val(dbREADER("tb1_N_112A")).ToString("#,0")
                    ERRCHK(188, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(252, OUTCNT) = If(dbREADER("tb1_N_112A") = 0, "○", "×")

                    ERRCHK(61, OUTCNT) = "EN01056"
                    ERRCHK(125, OUTCNT) = Val(dbREADER("tb1_N_116A")).ToString("#,0")
                    ERRCHK(189, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(253, OUTCNT) = If(dbREADER("tb1_N_116A") = 0, "○", "×")

                    ' EN01157 and EN01158 apply the 0.28 lower bound to the first component of
                    ' those two groups. For example, with N_109A = 2500, N_110A must be at least
                    ' 700.
                    ERRCHK(62, OUTCNT) = "EN01157"
                    ERRCHK(126, OUTCNT) = Val(dbREADER("tb1_N_110A")).ToString("#,0")
                    ERRCHK(190, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_109A") * 0.28)).ToString("#,0")
                    ERRCHK(254, OUTCNT) = If(dbREADER("tb1_N_110A") >= Truncate(Decimal.Parse(dbREADER("tb1_N_109A") * 0.28)), "○", "×")

                    ERRCHK(63, OUTCNT) = "EN01158"
                    ERRCHK(127, OUTCNT) = Val(dbREADER("tb1_N_114A")).ToString("#,0")
                    ERRCHK(191, OUTCNT) = Truncate(Decimal.Parse(dbREADER("tb1_N_113A") * 0.28)).ToString("#,0")
                    ERRCHK(255, OUTCNT) = If(dbREADER("tb1_N_114A") >= Truncate(Decimal.Parse(dbREADER("tb1_N_113A") * 0.28)), "○", "×")

                Loop
            End If

            ' Disposing and clearing the reader here on success means the Finally block finds
            ' Nothing and does not dispose it a second time.
            dbREADER.Dispose()
            dbREADER = Nothing

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' the method name, so a caller's log shows which check method failed. No value is
            ' returned on this path.
            Throw New Exception("別NCHK61 " & ex.Message, ex)
        Finally
            ' This block runs on both paths. After an exception it closes the reader that the
            ' failed query or loop left open.
            If Not dbREADER Is Nothing Then
                dbREADER.Dispose()
                dbREADER = Nothing
            End If
        End Try

        別NCHK61 = True

    End Function

End Class
End Namespace
