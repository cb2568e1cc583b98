Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "■■■ 別表Ⅴ年 Upsert 2021/02/17 ■■■"
    ''' <summary>
    ''' Writes each filled row of 別表VS to table 別表V年. It first tries an UPDATE keyed on NENDO, TCD,
    ''' HCD and 区分. When ExecuteSql5 reports zero or less for that UPDATE, it runs an INSERT with
    ''' the same values. The function returns True once the loop ends, and any failure escapes as a
    ''' wrapped exception instead of a False result.
    ''' </summary>
    Public Function FDNVIS103() As Boolean

        ' A caller never receives this False, because the Catch rethrows: the function either
        ' reaches the True at the end or throws.
        FDNVIS103 = False

        ' Each row is sent as its own statement, and nothing here undoes rows written in earlier
        ' iterations when a later row fails.
        Try

            Dim sql As String = ""

            ' The first dimension of 別表VS counts rows. The second holds the cells, which are read
            ' by fixed column index from 0 up to 160.
            Dim ln As Integer = 別表VS.GetLength(0)

            ' With zero rows the body never runs, and the function returns True having written
            ' nothing.
            For ix As Integer = 0 To ln - 1

                ' The first row whose date cell is exactly empty ends the whole save, so rows
                ' after a blank one are never written even if they hold data. A cell made only of
                ' spaces does not match this test and is not treated as the end.
                If 別表VS(ix, 0) = "" Then
                    Exit For
                End If

                数値列確認(ix)

                ' CDate throws on text that is not a date, and the exception is wrapped below.
                ' Only the year of this value is used, for CHKKEY: for example, "2021/04/01" gives
                ' 2021.
                Dim 年度 As Date = CDate(別表VS(ix, 0))

                ' Parsing and then formatting pads the code for CHKKEY: "5" becomes "05" and "13"
                ' stays "13". The SQL itself still uses the raw text of the cell. Text that is not
                ' an integer, such as "1.5", makes Integer.Parse throw.
                Dim 表種コード = Integer.Parse(別表VS(ix, 2)).ToString("00")
                ' The HCD part of CHKKEY is padded the same way to three digits, so "7" becomes
                ' "007". A value of 1000 or more gives four digits and lengthens the key.
                Dim 方式コード = Integer.Parse(別表VS(ix, 3)).ToString("000")

                ' The same sql variable carries the UPDATE and, when needed, the INSERT. Clearing
                ' it for each row keeps text from the previous row out.
                sql = ""
                sql = sql + "UPDATE 別表V年"
                sql = sql + "   SET "

                ' After trimming, a cell of "" or "0" gives SQL null. Anything else is quoted,
                ' with single quotes doubled, so "2021/04/01" becomes '2021/04/01'. The trimming
                ' is used only for the test; the value written keeps its spaces.
                sql = sql + "NENDO = " + If(別表VS(ix, 0).Trim = "" Or 別表VS(ix, 0).Trim = "0", "null", "'" + 別表VS(ix, 0).Replace("'", "''") + "'")    '' 年度   "
                ' TUKI comes from cell 1 under the same null rule. Like NENDO, it is quoted and so
                ' is not passed to CheckNumber.
                sql = sql + ",TUKI = " + If(別表VS(ix, 1).Trim = "" Or 別表VS(ix, 1).Trim = "0", "null", "'" + 別表VS(ix, 1).Replace("'", "''") + "'")    '' 月     "
                ' TCD, HCD, DIV and 区分 go in unquoted, exactly as typed. 数値列確認 has already passed
                ' each of these cells to CheckNumber.
                sql = sql + ",TCD = " + 別表VS(ix, 2)       '' 表種コード  "
                sql = sql + ",HCD = " + 別表VS(ix, 3)       '' 帳票コード  "
                sql = sql + ",DIV = " + 別表VS(ix, 4)       '' 種類コード  "
                sql = sql + ",区分 = " + 別表VS(ix, 5)       '' 様式区分　　"
                ' CHKKEY is built here, and cell 6 is never read. Year 2021 with TCD "13" and HCD
                ' "7" gives '2021' + '000000' + '13' + '007' + '00' = '20210000001300700', which
                ' is 17 characters.
                sql = sql + ",CHKKEY =  '" + 年度.ToString("yyyy") + "000000" + 表種コード + 方式コード + "00'"
                ' Cells are read in blocks with gaps. Cells 13 to 17, 25 to 29, 37 to 41, 49 to
                ' 53, 61 to 65, 72 to 76, 83 to 87, 94 to 98, 106 to 121 and 156 are never read by
                ' this method.
                sql = sql + ",V_1 = " + 別表VS(ix, 7)    ''   １　科目  新規契約 "
                sql = sql + ",V_3 = " + 別表VS(ix, 8)    ''   　　 行数  前年度  "
                sql = sql + ",V_4 = " + 別表VS(ix, 9)    ''   　　 金額  前年度  "
                sql = sql + ",V_5 = " + 別表VS(ix, 10)    ''   　　 行数  当年度  "
                sql = sql + ",V_111 = " + 別表VS(ix, 11)    ''   　　 金額  当年度  "
                sql = sql + ",V_6 = " + 別表VS(ix, 12)    ''   ２　科目  既存契約 "

                ' Column names and cell indexes do not advance in step (V_6 comes from cell 12,
                ' then V_12 from cell 18). Each assignment must therefore be changed together with
                ' its partner in the INSERT below.
                sql = sql + ",V_12 = " + 別表VS(ix, 18)    ''   ２　科目  契約無し "
                sql = sql + ",V_14 = " + 別表VS(ix, 19)    ''   　　 行数  前年度  "
                sql = sql + ",V_15 = " + 別表VS(ix, 20)    ''   　　 金額  前年度  "
                sql = sql + ",V_16 = " + 別表VS(ix, 21)    ''   　　 行数  当年度  "
                sql = sql + ",V_113 = " + 別表VS(ix, 22)    ''   　　 金額  当年度  "
                sql = sql + ",V_17 = " + 別表VS(ix, 23)    ''   ３　科目  小計     "
                sql = sql + ",V_111A = " + 別表VS(ix, 24)    ''  うち本表の人員   "

                sql = sql + ",V_23 = " + 別表VS(ix, 30)    ''   　　 行数  前年度  "
                sql = sql + ",V_25 = " + 別表VS(ix, 31)    ''   　　 金額  前年度  "
                sql = sql + ",V_26 = " + 別表VS(ix, 32)    ''   　　 行数  当年度  "
                sql = sql + ",V_27 = " + 別表VS(ix, 33)    ''   　　 金額  当年度  "
                sql = sql + ",V_115 = " + 別表VS(ix, 34)    ''   １１科目  小計     "
                sql = sql + ",V_28 = " + 別表VS(ix, 35)    ''  うち本表の人員   "
                sql = sql + ",V_112A = " + 別表VS(ix, 36)

                sql = sql + ",V_34 = " + 別表VS(ix, 42)    ''   　　 行数  前年度  "
                sql = sql + ",V_36 = " + 別表VS(ix, 43)    ''   　　 金額  前年度  "
                sql = sql + ",V_37 = " + 別表VS(ix, 44)    ''   　　 行数  当年度  "
                sql = sql + ",V_38 = " + 別表VS(ix, 45)    ''   　　 金額  当年度  "
                sql = sql + ",V_117 = " + 別表VS(ix, 46)    ''   ２１科目  小計     "
                sql = sql + ",V_39 = " + 別表VS(ix, 47)    ''  うち本表の人員   "
                sql = sql + ",V_113A = " + 別表VS(ix, 48)

                sql = sql + ",V_45 = " + 別表VS(ix, 54)    ''   　　 行数  前年度  "
                sql = sql + ",V_47 = " + 別表VS(ix, 55)    ''   　　 金額  前年度  "
                sql = sql + ",V_48 = " + 別表VS(ix, 56)    ''   　　 行数  当年度  "
                sql = sql + ",V_49 = " + 別表VS(ix, 57)    ''   　　 金額  当年度  "
                sql = sql + ",V_119 = " + 別表VS(ix, 58)     ''   　　 金額  計     "
                sql = sql + ",V_50 = " + 別表VS(ix, 59)     ''   ３１科目  小計     "
                sql = sql + ",V_114A = " + 別表VS(ix, 60)   ''  うち本表の人員   "

                sql = sql + ",V_56 = " + 別表VS(ix, 66)    ''   　　 行数  前年度  "
                sql = sql + ",V_58 = " + 別表VS(ix, 67)    ''   　　 金額  前年度  "
                sql = sql + ",V_59 = " + 別表VS(ix, 68)    ''   　　 行数  当年度  "
                sql = sql + ",V_60 = " + 別表VS(ix, 69)    ''   　　 金額  当年度  "
                sql = sql + ",V_121 = " + 別表VS(ix, 70)    ''   　　 金額  計     "
                sql = sql + ",V_61 = " + 別表VS(ix, 71)    ''     ４１科目  小計     "

                sql = sql + ",V_67 = " + 別表VS(ix, 77)    ''   　　 行数  前年度  "
                sql = sql + ",V_69 = " + 別表VS(ix, 78)    ''   　　 金額  前年度  "
                sql = sql + ",V_70 = " + 別表VS(ix, 79)    ''   　　 行数  当年度  "
                sql = sql + ",V_71 = " + 別表VS(ix, 80)    ''   　　 金額  当年度  "
                sql = sql + ",V_123 = " + 別表VS(ix, 81)    ''   　　 金額  計     "
                sql = sql + ",V_72 = " + 別表VS(ix, 82)     ''   ４７科目  小計     "

                sql = sql + ",V_78 = " + 別表VS(ix, 88)     ''   　　 行数  前年度  "
                sql = sql + ",V_80 = " + 別表VS(ix, 89)     ''   　　 金額  前年度  "
                sql = sql + ",V_81 = " + 別表VS(ix, 90)     ''   　　 行数  当年度  "
                sql = sql + ",V_82 = " + 別表VS(ix, 91)     ''   　　 金額  当年度  "
                sql = sql + ",V_125 = " + 別表VS(ix, 92)    ''   　　 金額  計     "
                sql = sql + ",V_83 = " + 別表VS(ix, 93)     ''   ５３科目  小計     "

                sql = sql + ",V_89 = " + 別表VS(ix, 99)    ''   　　 行数  前年度  "
                sql = sql + ",V_91 = " + 別表VS(ix, 100)    ''   　　 金額  前年度  "
                sql = sql + ",V_92 = " + 別表VS(ix, 101)    ''   　　 行数  当年度  "
                sql = sql + ",V_93 = " + 別表VS(ix, 102)    ''   　　 金額  当年度  "
                sql = sql + ",V_127 = " + 別表VS(ix, 103)    ''   　　 金額  計     "
                sql = sql + ",V_94 = " + 別表VS(ix, 104)     ''   ５９科目  小計     "
                sql = sql + ",V_116A = " + 別表VS(ix, 105)    ''  うち本表の人員   "

                ' V_200 is the one text column inside the numeric block. Cell 147 is quoted, with
                ' single quotes doubled, and is not passed to CheckNumber.
                sql = sql + ",V_200 =  '" + 別表VS(ix, 147).Replace("'", "''") + "'"
                ' Cells 148 to 154 fill V_300 to V_305 and then V_115A, all unquoted.
                sql = sql + ",V_300 = " + 別表VS(ix, 148)   ''　再建支援対象分(退職給与引当金相当額)

                sql = sql + ",V_301 = " + 別表VS(ix, 149)
                sql = sql + ",V_302 = " + 別表VS(ix, 150)
                sql = sql + ",V_303 = " + 別表VS(ix, 151)
                sql = sql + ",V_304 = " + 別表VS(ix, 152)
                sql = sql + ",V_305 = " + 別表VS(ix, 153)
                sql = sql + ",V_115A = " + 別表VS(ix, 154)

                ' Cells 131 to 146 are written before cells 122 to 130, and V_118A sits between
                ' V_64A and V_65A. The INSERT lists follow this same order, which is what keeps
                ' names and values paired.
                sql = sql + ",V_51A = " + 別表VS(ix, 131)
                sql = sql + ",V_52A = " + 別表VS(ix, 132)
                sql = sql + ",V_53A = " + 別表VS(ix, 133)
                sql = sql + ",V_54A = " + 別表VS(ix, 134)
                sql = sql + ",V_55A = " + 別表VS(ix, 135)
                sql = sql + ",V_56A = " + 別表VS(ix, 136)
                sql = sql + ",V_57A = " + 別表VS(ix, 137)
                sql = sql + ",V_58A = " + 別表VS(ix, 138)
                sql = sql + ",V_59A = " + 別表VS(ix, 139)
                sql = sql + ",V_60A = " + 別表VS(ix, 140)
                sql = sql + ",V_61A = " + 別表VS(ix, 141)
                sql = sql + ",V_62A = " + 別表VS(ix, 142)
                sql = sql + ",V_63A = " + 別表VS(ix, 143)
                sql = sql + ",V_64A = " + 別表VS(ix, 144)
                sql = sql + ",V_118A = " + 別表VS(ix, 145)
                sql = sql + ",V_65A = " + 別表VS(ix, 146)

                ' V_117A sits between V_96A and V_97A, taking cell 128, and the INSERT keeps that
                ' position.
                sql = sql + ",V_91A = " + 別表VS(ix, 122)
                sql = sql + ",V_92A = " + 別表VS(ix, 123)
                sql = sql + ",V_93A = " + 別表VS(ix, 124)
                sql = sql + ",V_94A = " + 別表VS(ix, 125)
                sql = sql + ",V_95A = " + 別表VS(ix, 126)
                sql = sql + ",V_96A = " + 別表VS(ix, 127)
                sql = sql + ",V_117A = " + 別表VS(ix, 128)
                sql = sql + ",V_97A = " + 別表VS(ix, 129)
                sql = sql + ",V_98A = " + 別表VS(ix, 130)

                ' V_100A reads cell 155, the one numeric cell after the 148 to 154 block.
                sql = sql + ",V_100A = " + 別表VS(ix, 155)

                ' Cells 157 to 159 are text and are quoted like V_200. The extra space before the
                ' opening quote lies outside the literal and changes nothing.
                sql = sql + ",V_901 = " + " '" + 別表VS(ix, 157).Replace("'", "''") + "'"
                sql = sql + ",V_902 = " + " '" + 別表VS(ix, 158).Replace("'", "''") + "'"
                sql = sql + ",V_903 = " + " '" + 別表VS(ix, 159).Replace("'", "''") + "'"

                ' SEL comes from cell 160, the last cell read. It is unquoted and checked like the
                ' other numbers.
                sql = sql + ",SEL = " + 別表VS(ix, 160)

                ' From here through V_900, every column is forced to 0 on each save. The UPDATE
                ' overwrites any value already stored in them, and a new row starts them at 0
                ' through the matching zeros in the INSERT.
                sql += ",V_8   = 0"    ''  (被災)行数 前年度"
                sql += ",V_9   = 0"    ''  (被災)金額 前年度"
                sql += ",V_10  = 0"    ''  (被災)行数 当年度"
                sql += ",V_112 = 0"    ''  (被災)金額 当年度"
                sql += ",V_11  = 0"    ''　　１科目計"
                sql += ",V_19  = 0"    ''  (被災)行数 前年度"
                sql += ",V_20  = 0"    ''  (被災)金額 前年度"
                sql += ",V_21  = 0"    ''  (被災)行数 当年度"
                sql += ",V_114 = 0"    ''  (被災)金額 当年度"
                sql += ",V_22  = 0"    ''　　３科目計"
                sql += ",V_30  = 0"    ''  (被災)行数 前年度"
                sql += ",V_31  = 0"    ''  (被災)金額 前年度"
                sql += ",V_32  = 0"    ''  (被災)行数 当年度"
                sql += ",V_116 = 0"    ''  (被災)金額 当年度"
                sql += ",V_33  = 0"    ''　　１１科目計"
                sql += ",V_41  = 0"    ''  (被災)行数 前年度"
                sql += ",V_42  = 0"    ''  (被災)金額 前年度"
                sql += ",V_43  = 0"    ''  (被災)行数 当年度"
                sql += ",V_118 = 0"    ''  (被災)金額 当年度"
                sql += ",V_44  = 0"    ''　　２１科目計"
                sql += ",V_52  = 0"    ''  (被災)行数 前年度"
                sql += ",V_53  = 0"    ''  (被災)金額 前年度"
                sql += ",V_54  = 0"    ''  (被災)行数 当年度"
                sql += ",V_120 = 0"    ''  (被災)金額 当年度"
                sql += ",V_55  = 0"    ''　　３１科目計"
                sql += ",V_63  = 0"    ''  (被災)行数 前年度"
                sql += ",V_64  = 0"    ''  (被災)金額 前年度"
                sql += ",V_65  = 0"    ''  (被災)行数 当年度"
                sql += ",V_122 = 0"    ''  (被災)金額 当年度"
                sql += ",V_66  = 0"    ''　　４１科目計"
                sql += ",V_74  = 0"    ''  (被災)行数 前年度"
                sql += ",V_75  = 0"    ''  (被災)金額 前年度"
                sql += ",V_76  = 0"    ''  (被災)行数 当年度"
                sql += ",V_124 = 0"    ''  (被災)金額 当年度"
                sql += ",V_77  = 0"    ''　　４７科目計"
                sql += ",V_85  = 0"    ''  (被災)行数 前年度"
                sql += ",V_86  = 0"    ''  (被災)金額 前年度"
                sql += ",V_87  = 0"    ''  (被災)行数 当年度"
                sql += ",V_126 = 0"    ''  (被災)金額 当年度"
                sql += ",V_88  = 0"    ''　　５３科目計"
                sql += ",V_96  = 0"    ''  (被災)行数 前年度"
                sql += ",V_97  = 0"    ''  (被災)金額 前年度"
                sql += ",V_98  = 0"    ''  (被災)行数 当年度"
                sql += ",V_128 = 0"    ''  (被災)金額 当年度"
                sql += ",V_99  = 0"    ''　　５９科目計"
                sql += ",V_100 = 0"    ''（被災を含む）行数 前年度"
                sql += ",V_102 = 0"    ''（被災を含む）金額 前年度"
                sql += ",V_103 = 0"    ''（被災を含む）行数 当年度"
                sql += ",V_104 = 0"    ''（被災を含む）金額 当年度"
                sql += ",V_129 = 0"    ''（被災を含む）金額 計"
                sql += ",V_105 = 0"    ''　　６８科目計"
                sql += ",V_107 = 0"    ''  (被災)行数 前年度"
                sql += ",V_108 = 0"    ''  (被災)金額 前年度"
                sql += ",V_109 = 0"    ''  (被災)行数 当年度"
                sql += ",V_130 = 0"    ''  (被災)金額 当年度"
                sql += ",V_110 = 0"    ''　　８科目計"
                ' V_900 is the last of the zeroed columns and matches the last zero in the INSERT
                ' values.
                sql += ",V_900 = 0"    ''   V3 6+22 チェック

                ' The key is NENDO, TCD, HCD and 区分. NENDO is always quoted here, without the null
                ' rule used in SET. DIV and CHKKEY are not part of the match, so a row whose DIV
                ' changed is still updated in place.
                sql = sql + " WHERE NENDO = '" + 別表VS(ix, 0).Replace("'", "''") + "'"      ''  年度   
                sql = sql + "   AND TCD = " + 別表VS(ix, 2)       ''  表種コード 
                sql = sql + "   AND HCD = " + 別表VS(ix, 3)       ''  帳票コード 
                sql = sql + "   AND 区分 = " + 別表VS(ix, 5)       ''  様式区分　　

                ' A result of zero or less from ExecuteSql5 sends the row to the INSERT; a
                ' positive result skips the INSERT.
                If db.ExecuteSql5(sql, -1) <= 0 Then
                    '' INSERT
                    sql = ""
                    ' The column list must stay in the same order and count as the Values list
                    ' that follows. The SQL carries no names beside the values, so a missing or
                    ' swapped entry shifts every later value into the wrong column or makes the
                    ' statement fail on count.
                    sql += "Insert Into 別表V年"
                    sql += "  ("
                    sql += "NENDO"
                    sql += ",TUKI"
                    sql += ",TCD"
                    sql += ",HCD"
                    sql += ",DIV"
                    sql += ",区分"
                    sql += ",CHKKEY"
                    sql += ",V_1"
                    sql += ",V_3"
                    sql += ",V_4"
                    sql += ",V_5"
                    sql += ",V_111"
                    sql += ",V_6"
                    sql += ",V_12"
                    sql += ",V_14"
                    sql += ",V_15"
                    sql += ",V_16"
                    sql += ",V_113"
                    sql += ",V_17"
                    sql += ",V_111A"
                    sql += ",V_23"
                    sql += ",V_25"
                    sql += ",V_26"
                    sql += ",V_27"
                    sql += ",V_115"
                    sql += ",V_28"
                    sql += ",V_112A"
                    sql += ",V_34"
                    sql += ",V_36"
                    sql += ",V_37"
                    sql += ",V_38"
                    sql += ",V_117"
                    sql += ",V_39"
                    sql += ",V_113A"
                    sql += ",V_45"
                    sql += ",V_47"
                    sql += ",V_48"
                    sql += ",V_49"
                    sql += ",V_119"
                    sql += ",V_50"
                    sql += ",V_114A"
                    sql += ",V_56"
                    sql += ",V_58"
                    sql += ",V_59"
                    sql += ",V_60"
                    sql += ",V_121"
                    sql += ",V_61"
                    sql += ",V_67"
                    sql += ",V_69"
                    sql += ",V_70"
                    sql += ",V_71"
                    sql += ",V_123"
                    sql += ",V_72"
                    sql += ",V_78"
                    sql += ",V_80"
                    sql += ",V_81"
                    sql += ",V_82"
                    sql += ",V_125"
                    sql += ",V_83"
                    sql += ",V_89"
                    sql += ",V_91"
                    sql += ",V_92"
                    sql += ",V_93"
                    sql += ",V_127"
                    sql += ",V_94"
                    sql += ",V_116A"
                    sql += ",V_200"
                    sql += ",V_300"
                    sql += ",V_301"
                    sql += ",V_302"
                    sql += ",V_303"
                    sql += ",V_304"
                    sql += ",V_305"
                    sql += ",V_115A"
                    sql += ",V_51A"
                    sql += ",V_52A"
                    sql += ",V_53A"
                    sql += ",V_54A"
                    sql += ",V_55A"
                    sql += ",V_56A"
                    sql += ",V_57A"
                    sql += ",V_58A"
                    sql += ",V_59A"
                    sql += ",V_60A"
                    sql += ",V_61A"
                    sql += ",V_62A"
                    sql += ",V_63A"
                    sql += ",V_64A"
                    sql += ",V_118A"
                    sql += ",V_65A"
                    sql += ",V_91A"
                    sql += ",V_92A"
                    sql += ",V_93A"
                    sql += ",V_94A"
                    sql += ",V_95A"
                    sql += ",V_96A"
                    sql += ",V_117A"
                    sql += ",V_97A"
                    sql += ",V_98A"
                    sql += ",V_100A"
                    sql += ",V_901"
                    sql += ",V_902"
                    sql += ",V_903"
                    sql += ",SEL"
                    sql += ",V_8"
                    sql += ",V_9"
                    sql += ",V_10"
                    sql += ",V_112"
                    sql += ",V_11"
                    sql += ",V_19"
                    sql += ",V_20"
                    sql += ",V_21"
                    sql += ",V_114"
                    sql += ",V_22"
                    sql += ",V_30"
                    sql += ",V_31"
                    sql += ",V_32"
                    sql += ",V_116"
                    sql += ",V_33"
                    sql += ",V_41"
                    sql += ",V_42"
                    sql += ",V_43"
                    sql += ",V_118"
                    sql += ",V_44"
                    sql += ",V_52"
                    sql += ",V_53"
                    sql += ",V_54"
                    sql += ",V_120"
                    sql += ",V_55"
                    sql += ",V_63"
                    sql += ",V_64"
                    sql += ",V_65"
                    sql += ",V_122"
                    sql += ",V_66"
                    sql += ",V_74"
                    sql += ",V_75"
                    sql += ",V_76"
                    sql += ",V_124"
                    sql += ",V_77"
                    sql += ",V_85"
                    sql += ",V_86"
                    sql += ",V_87"
                    sql += ",V_126"
                    sql += ",V_88"
                    sql += ",V_96"
                    sql += ",V_97"
                    sql += ",V_98"
                    sql += ",V_128"
                    sql += ",V_99"
                    sql += ",V_100"
                    sql += ",V_102"
                    sql += ",V_103"
                    sql += ",V_104"
                    sql += ",V_129"
                    sql += ",V_105"
                    sql += ",V_107"
                    sql += ",V_108"
                    sql += ",V_109"
                    sql += ",V_130"
                    sql += ",V_110"
                    sql += ",V_900"
                    ' The values repeat the UPDATE assignments cell for cell, in the order of the
                    ' column list above.
                    sql += ") Values  ("
                    ' The same null rule as in the SET clause applies: "" or "0" after trimming
                    ' becomes null.
                    sql += If(別表VS(ix, 0).Trim = "" Or 別表VS(ix, 0).Trim = "0", "null", "'" + 別表VS(ix, 0).Replace("'", "''") + "'")    '' 年度   "
                    sql += "," + If(別表VS(ix, 1).Trim = "" Or 別表VS(ix, 1).Trim = "0", "null", "'" + 別表VS(ix, 1).Replace("'", "''") + "'")    '' 月     "
                    sql += "," + 別表VS(ix, 2)       '' 表種コード  "
                    sql += "," + 別表VS(ix, 3)       '' 帳票コード  "
                    sql += "," + 別表VS(ix, 4)       '' 種類コード  "
                    sql += "," + 別表VS(ix, 5)       '' 様式区分　　"
                    ' This is the same CHKKEY as in the UPDATE, so both paths store an identical
                    ' key for a given row.
                    sql += ", '" + 年度.ToString("yyyy") + "000000" + 表種コード + 方式コード + "00'"
                    sql += "," + 別表VS(ix, 7)    ''   １　科目  新規契約 "
                    sql += "," + 別表VS(ix, 8)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 9)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 10)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 11)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 12)    ''   ２　科目  既存契約 "
                    sql += "," + 別表VS(ix, 18)    ''   ２　科目  契約無し "
                    sql += "," + 別表VS(ix, 19)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 20)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 21)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 22)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 23)    ''   ３　科目  小計     "
                    sql += "," + 別表VS(ix, 24)    ''  うち本表の人員   "
                    sql += "," + 別表VS(ix, 30)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 31)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 32)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 33)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 34)    ''   １１科目  小計     "
                    sql += "," + 別表VS(ix, 35)    ''  うち本表の人員   "
                    sql += "," + 別表VS(ix, 36)
                    sql += "," + 別表VS(ix, 42)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 43)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 44)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 45)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 46)    ''   ２１科目  小計     "
                    sql += "," + 別表VS(ix, 47)    ''  うち本表の人員   "
                    sql += "," + 別表VS(ix, 48)
                    sql += "," + 別表VS(ix, 54)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 55)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 56)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 57)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 58)    ''   　　 金額  計     "
                    sql += "," + 別表VS(ix, 59)    ''   ３１科目  小計     "
                    sql += "," + 別表VS(ix, 60)    ''  うち本表の人員   "
                    sql += "," + 別表VS(ix, 66)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 67)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 68)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 69)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 70)    ''   　　 金額  計     "
                    sql += "," + 別表VS(ix, 71)    ''     ４１科目  小計     "
                    sql += "," + 別表VS(ix, 77)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 78)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 79)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 80)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 81)    ''   　　 金額  計     "
                    sql += "," + 別表VS(ix, 82)    ''   ４７科目  小計     "
                    sql += "," + 別表VS(ix, 88)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 89)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 90)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 91)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 92)    ''   　　 金額  計     "
                    sql += "," + 別表VS(ix, 93)    ''   ５３科目  小計     "
                    sql += "," + 別表VS(ix, 99)    ''   　　 行数  前年度  "
                    sql += "," + 別表VS(ix, 100)    ''   　　 金額  前年度  "
                    sql += "," + 別表VS(ix, 101)    ''   　　 行数  当年度  "
                    sql += "," + 別表VS(ix, 102)    ''   　　 金額  当年度  "
                    sql += "," + 別表VS(ix, 103)    ''   　　 金額  計     "
                    sql += "," + 別表VS(ix, 104)    ''   ５９科目  小計     "
                    sql += "," + 別表VS(ix, 105)    ''  うち本表の人員   "
                    ' V_200 is quoted with single quotes doubled, as in the UPDATE.
                    sql += ", '" + 別表VS(ix, 147).Replace("'", "''") + "'"
                    ' Appending "" adds nothing, so the cell text is inserted as is, unquoted.
                    sql += "," + 別表VS(ix, 148) + ""   ''　再建支援対象分(退職給与引当金相当額)
                    sql += "," + 別表VS(ix, 149) + ""
                    sql += "," + 別表VS(ix, 150) + ""
                    sql += "," + 別表VS(ix, 151) + ""
                    sql += "," + 別表VS(ix, 152) + ""
                    sql += "," + 別表VS(ix, 153) + ""
                    sql += "," + 別表VS(ix, 154) + ""

                    ' Cells 131 to 146 come here and cells 122 to 130 next, matching V_51A to
                    ' V_65A and then V_91A to V_98A in the column list.
                    sql += "," + 別表VS(ix, 131) + ""
                    sql += "," + 別表VS(ix, 132) + ""
                    sql += "," + 別表VS(ix, 133) + ""
                    sql += "," + 別表VS(ix, 134) + ""
                    sql += "," + 別表VS(ix, 135) + ""
                    sql += "," + 別表VS(ix, 136) + ""
                    sql += "," + 別表VS(ix, 137) + ""
                    sql += "," + 別表VS(ix, 138) + ""
                    sql += "," + 別表VS(ix, 139) + ""
                    sql += "," + 別表VS(ix, 140) + ""
                    sql += "," + 別表VS(ix, 141) + ""
                    sql += "," + 別表VS(ix, 142) + ""
                    sql += "," + 別表VS(ix, 143) + ""
                    sql += "," + 別表VS(ix, 144) + ""
                    sql += "," + 別表VS(ix, 145) + ""
                    sql += "," + 別表VS(ix, 146) + ""

                    sql += "," + 別表VS(ix, 122) + ""
                    sql += "," + 別表VS(ix, 123) + ""
                    sql += "," + 別表VS(ix, 124) + ""
                    sql += "," + 別表VS(ix, 125) + ""
                    sql += "," + 別表VS(ix, 126) + ""
                    sql += "," + 別表VS(ix, 127) + ""
                    sql += "," + 別表VS(ix, 128) + ""
                    sql += "," + 別表VS(ix, 129) + ""
                    sql += "," + 別表VS(ix, 130) + ""

                    ' Cell 155 goes to V_100A, the last numeric value before the three text
                    ' columns.
                    sql += "," + 別表VS(ix, 155) + ""

                    ' These are the three quoted text values for V_901 to V_903.
                    sql += ", '" + 別表VS(ix, 157).Replace("'", "''") + "'"
                    sql += ", '" + 別表VS(ix, 158).Replace("'", "''") + "'"
                    sql += ", '" + 別表VS(ix, 159).Replace("'", "''") + "'"


                    ' SEL is followed by 57 zeros, one for each name from V_8 through V_900 at the
                    ' end of the column list.
                    sql += "," + 別表VS(ix, 160) + ""
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　１科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　３科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　１１科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　２１科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　３１科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　４１科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　４７科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　５３科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　５９科目計"
                    sql += ",0"    ''（被災を含む）行数 前年度"
                    sql += ",0"    ''（被災を含む）金額 前年度"
                    sql += ",0"    ''（被災を含む）行数 当年度"
                    sql += ",0"    ''（被災を含む）金額 当年度"
                    sql += ",0"    ''（被災を含む）金額 計"
                    sql += ",0"    ''　　６８科目計"
                    sql += ",0"    ''  (被災)行数 前年度"
                    sql += ",0"    ''  (被災)金額 前年度"
                    sql += ",0"    ''  (被災)行数 当年度"
                    sql += ",0"    ''  (被災)金額 当年度"
                    sql += ",0"    ''　　８科目計"
                    sql += ",0"   ''   V3 6+22 チェック     "
                    sql += ")"
                    ' The result of the INSERT is not inspected, so only an exception stops the
                    ' loop here.
                    db.ExecuteSql5(sql, -1)
                End If


            Next

        Catch ex As Exception

            ' A problem in any row surfaces as one exception whose message starts with "FDNVIS103
            ' ", with the original kept as the inner exception. The loop does not go on to later
            ' rows.
            Throw New Exception("FDNVIS103 " + ex.Message, ex)

        End Try

        ' This line is reached after the last row or at the first blank date cell.
        FDNVIS103 = True

    End Function

    ''' <summary>
    ''' Runs CheckNumber over every cell of row ix that the UPDATE and INSERT place unquoted into
    ''' the SQL. FDNVIS103 calls it before building that row's SQL, so the checks come ahead of any
    ''' statement for the row.
    ''' </summary>
    Private Sub 数値列確認(ByVal ix As Integer)
        ' The list is exactly the set of unquoted cells. Cells 0, 1, 147 and 157 to 159 are left
        ' out because they are quoted, and unread cells are left out too. Any cell added to either
        ' statement without quotes needs adding here as well.
        Dim cols As Integer() = {2, 3, 4, 5, 7, 8, 9, 10, 11, 12, 18, 19, 20, 21, 22, 23, 24,
            30, 31, 32, 33, 34, 35, 36, 42, 43, 44, 45, 46, 47, 48, 54, 55, 56, 57, 58, 59, 60,
            66, 67, 68, 69, 70, 71, 77, 78, 79, 80, 81, 82, 88, 89, 90, 91, 92, 93,
            99, 100, 101, 102, 103, 104, 105,
            122, 123, 124, 125, 126, 127, 128, 129, 130, 131, 132, 133, 134, 135, 136, 137, 138,
            139, 140, 141, 142, 143, 144, 145, 146,
            148, 149, 150, 151, 152, 153, 154, 155, 160}
        ' Order does not matter, since each cell is checked on its own, and the array is rebuilt
        ' on every call.
        For Each c As Integer In cols
            CheckNumber(別表VS(ix, c))
        Next
    End Sub
#End Region

End Class
End Namespace
