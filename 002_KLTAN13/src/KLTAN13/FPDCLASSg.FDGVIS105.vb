Imports Microsoft.Reporting.WebForms

Imports System.Drawing.Imaging
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Namespace KLTAN13
    Partial Public Class FPDCLASSg


        ''2014/10/03 別表V設定更新 
        Public Function FDGVIS105() As Boolean
            ' The result is True only when every row is written. Any failure leaves through the
            ' rethrow at the end, so a caller never gets False back.
            FDGVIS105 = False
            Try
                Dim strSQL As String
                strSQL = ""
                Dim hDate As DateTime

                ' Rows are processed until the first one whose column 0 is empty. Each row gets
                ' one UPDATE, and an INSERT follows only when the UPDATE's returned value shows
                ' nothing was changed.
                For M As Integer = 0 To 別表VS.GetLength(0) - 1
                    If 別表VS(M, 0) = "" Then
                        Exit For
                    End If
                    'UPDATEの場合
                    hDate = 別表VS(M, 1)
                    ' hDate is taken just above from column 1 by implicit conversion. Text that is
                    ' not a date throws and stops the loop at this row. hDate drives every cutoff
                    ' test below.
                    strSQL = ""
                    strSQL = strSQL & "UPDATE 別表V"
                    strSQL = strSQL & "   SET "
                    ' NENDO and TUKI become SQL null when the trimmed cell is empty or "0"; for
                    ' example " 0 " gives null. Otherwise the untrimmed text is written inside
                    ' quotes.
                    strSQL = strSQL & "NENDO = " & If(別表VS(M, 0).Trim = "" Or 別表VS(M, 0).Trim = "0", "null", "'" & 別表VS(M, 0) & "'")
                    strSQL = strSQL & ",TUKI = " & If(別表VS(M, 1).Trim = "" Or 別表VS(M, 1).Trim = "0", "null", "'" & 別表VS(M, 1) & "'")
                    ' TCD, HCD, DIV and 区分 are written unquoted, so each cell must already hold a
                    ' numeric literal. An empty cell makes the statement invalid, and the error
                    ' surfaces from ExecuteSql5 wrapped by the Catch.
                    strSQL = strSQL & ",TCD = " & 別表VS(M, 2)
                    strSQL = strSQL & ",HCD = " & 別表VS(M, 3)
                    strSQL = strSQL & ",DIV = " & 別表VS(M, 4)
                    strSQL = strSQL & ",区分 = " & 別表VS(M, 5)
                    ' CHKKEY is the only key field written as quoted text, taken exactly as
                    ' stored.
                    strSQL = strSQL & ",CHKKEY =  '" & 別表VS(M, 6) & "'"

                    ' Cells 7–12 fill six fields. Then blocks start at cells 18, 30, 42 and 54,
                    ' twelve apart. Each block's first six cells go to six plain fields and its
                    ' seventh to an A field. Cells between blocks, such as 13–17 and 25–29, are
                    ' not read.
                    strSQL = strSQL & ",V_1 = " & 別表VS(M, 7)
                    strSQL = strSQL & ",V_3 = " & 別表VS(M, 8)
                    strSQL = strSQL & ",V_4 = " & 別表VS(M, 9)
                    strSQL = strSQL & ",V_5 = " & 別表VS(M, 10)
                    strSQL = strSQL & ",V_111 = " & 別表VS(M, 11)
                    strSQL = strSQL & ",V_6 = " & 別表VS(M, 12)
                    strSQL = strSQL & ",V_12 = " & 別表VS(M, 18)
                    strSQL = strSQL & ",V_14 = " & 別表VS(M, 19)
                    strSQL = strSQL & ",V_15 = " & 別表VS(M, 20)
                    strSQL = strSQL & ",V_16 = " & 別表VS(M, 21)
                    strSQL = strSQL & ",V_113 = " & 別表VS(M, 22)
                    strSQL = strSQL & ",V_17 = " & 別表VS(M, 23)
                    ' yyyyMMdd strings compare as text in date order. When hDate is on or after
                    ' the later cutoff literal, 0 is written and cell 24 is ignored; before it,
                    ' the cell's text is used. The same rule covers V_112A, V_113A, V_114A,
                    ' V_116A, V_115A and V_117A here and in the INSERT.
                    strSQL = strSQL & ",V_111A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 24))
                    strSQL = strSQL & ",V_23 = " & 別表VS(M, 30)
                    strSQL = strSQL & ",V_25 = " & 別表VS(M, 31)
                    strSQL = strSQL & ",V_26 = " & 別表VS(M, 32)
                    strSQL = strSQL & ",V_27 = " & 別表VS(M, 33)
                    strSQL = strSQL & ",V_115 = " & 別表VS(M, 34)
                    strSQL = strSQL & ",V_28 = " & 別表VS(M, 35)
                    strSQL = strSQL & ",V_112A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 36))
                    strSQL = strSQL & ",V_34 = " & 別表VS(M, 42)
                    strSQL = strSQL & ",V_36 = " & 別表VS(M, 43)
                    strSQL = strSQL & ",V_37 = " & 別表VS(M, 44)
                    strSQL = strSQL & ",V_38 = " & 別表VS(M, 45)
                    strSQL = strSQL & ",V_117 = " & 別表VS(M, 46)
                    strSQL = strSQL & ",V_39 = " & 別表VS(M, 47)
                    strSQL = strSQL & ",V_113A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 48))
                    strSQL = strSQL & ",V_45 = " & 別表VS(M, 54)
                    strSQL = strSQL & ",V_47 = " & 別表VS(M, 55)
                    strSQL = strSQL & ",V_48 = " & 別表VS(M, 56)
                    strSQL = strSQL & ",V_49 = " & 別表VS(M, 57)
                    strSQL = strSQL & ",V_119 = " & 別表VS(M, 58)
                    strSQL = strSQL & ",V_50 = " & 別表VS(M, 59)
                    strSQL = strSQL & ",V_114A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 60))
                    ' From cell 66 on, blocks are eleven apart (66, 77, 88) and carry no
                    ' cutoff-controlled A field.
                    strSQL = strSQL & ",V_56 = " & 別表VS(M, 66)
                    strSQL = strSQL & ",V_58 = " & 別表VS(M, 67)
                    strSQL = strSQL & ",V_59 = " & 別表VS(M, 68)
                    strSQL = strSQL & ",V_60 = " & 別表VS(M, 69)
                    strSQL = strSQL & ",V_121 = " & 別表VS(M, 70)
                    strSQL = strSQL & ",V_61 = " & 別表VS(M, 71)
                    strSQL = strSQL & ",V_67 = " & 別表VS(M, 77)
                    strSQL = strSQL & ",V_69 = " & 別表VS(M, 78)
                    strSQL = strSQL & ",V_70 = " & 別表VS(M, 79)
                    strSQL = strSQL & ",V_71 = " & 別表VS(M, 80)
                    strSQL = strSQL & ",V_123 = " & 別表VS(M, 81)
                    strSQL = strSQL & ",V_72 = " & 別表VS(M, 82)
                    strSQL = strSQL & ",V_78 = " & 別表VS(M, 88)
                    strSQL = strSQL & ",V_80 = " & 別表VS(M, 89)
                    strSQL = strSQL & ",V_81 = " & 別表VS(M, 90)
                    strSQL = strSQL & ",V_82 = " & 別表VS(M, 91)
                    ' Cell 92 is skipped, so V_83 takes cell 93. The next cells read are 99 to
                    ' 104.
                    strSQL = strSQL & ",V_83 = " & 別表VS(M, 93)
                    strSQL = strSQL & ",V_89 = " & 別表VS(M, 99)
                    ' V_127 takes cell 103 even though it is written between V_89 and V_91. The
                    ' INSERT lists it after V_93, so both statements map cells 100–104 to V_91,
                    ' V_92, V_93, V_127 and V_94.
                    strSQL = strSQL & ",V_127 = " & 別表VS(M, 103)
                    strSQL = strSQL & ",V_91 = " & 別表VS(M, 100)
                    strSQL = strSQL & ",V_92 = " & 別表VS(M, 101)
                    strSQL = strSQL & ",V_93 = " & 別表VS(M, 102)
                    strSQL = strSQL & ",V_94 = " & 別表VS(M, 104)
                    strSQL = strSQL & ",V_116A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 105))
                    ' V_200 is quoted text from cell 147. V_300–V_305 take cells 148–153 as
                    ' unquoted numbers.
                    strSQL = strSQL & ",V_200 =  '" & 別表VS(M, 147) & "'"
                    strSQL = strSQL & ",V_300 = " & 別表VS(M, 148)
                    strSQL = strSQL & ",V_301 = " & 別表VS(M, 149)
                    strSQL = strSQL & ",V_302 = " & 別表VS(M, 150)
                    strSQL = strSQL & ",V_303 = " & 別表VS(M, 151)
                    strSQL = strSQL & ",V_304 = " & 別表VS(M, 152)
                    strSQL = strSQL & ",V_305 = " & 別表VS(M, 153)
                    strSQL = strSQL & ",V_115A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 154))
                    ' V_51A–V_60A take cells 131–140 in order, with no cutoff rule.
                    strSQL = strSQL & ",V_51A = " & 別表VS(M, 131)
                    strSQL = strSQL & ",V_52A = " & 別表VS(M, 132)
                    strSQL = strSQL & ",V_53A = " & 別表VS(M, 133)
                    strSQL = strSQL & ",V_54A = " & 別表VS(M, 134)
                    strSQL = strSQL & ",V_55A = " & 別表VS(M, 135)
                    strSQL = strSQL & ",V_56A = " & 別表VS(M, 136)
                    strSQL = strSQL & ",V_57A = " & 別表VS(M, 137)
                    strSQL = strSQL & ",V_58A = " & 別表VS(M, 138)
                    strSQL = strSQL & ",V_59A = " & 別表VS(M, 139)
                    strSQL = strSQL & ",V_60A = " & 別表VS(M, 140)
                    ' V_121A–V_130A take cells 161–170. These are the cells FDGVIS104 sets to "0"
                    ' before calling this method.
                    strSQL = strSQL & ",V_121A = " & 別表VS(M, 161)
                    strSQL = strSQL & ",V_122A = " & 別表VS(M, 162)
                    strSQL = strSQL & ",V_123A = " & 別表VS(M, 163)
                    strSQL = strSQL & ",V_124A = " & 別表VS(M, 164)
                    strSQL = strSQL & ",V_125A = " & 別表VS(M, 165)
                    strSQL = strSQL & ",V_126A = " & 別表VS(M, 166)
                    strSQL = strSQL & ",V_127A = " & 別表VS(M, 167)
                    strSQL = strSQL & ",V_128A = " & 別表VS(M, 168)
                    strSQL = strSQL & ",V_129A = " & 別表VS(M, 169)
                    strSQL = strSQL & ",V_130A = " & 別表VS(M, 170)
                    ' Cells 141–146 go to V_61A–V_64A, V_118A and V_65A, so V_118A sits between
                    ' V_64A and V_65A by cell position.
                    strSQL = strSQL & ",V_61A = " & 別表VS(M, 141)
                    strSQL = strSQL & ",V_62A = " & 別表VS(M, 142)
                    strSQL = strSQL & ",V_63A = " & 別表VS(M, 143)
                    strSQL = strSQL & ",V_64A = " & 別表VS(M, 144)
                    strSQL = strSQL & ",V_118A = " & 別表VS(M, 145)
                    strSQL = strSQL & ",V_65A = " & 別表VS(M, 146)
                    ' Cells 122–130 go to V_91A–V_96A, then V_117A under the cutoff rule, then
                    ' V_97A and V_98A.
                    strSQL = strSQL & ",V_91A = " & 別表VS(M, 122)
                    strSQL = strSQL & ",V_92A = " & 別表VS(M, 123)
                    strSQL = strSQL & ",V_93A = " & 別表VS(M, 124)
                    strSQL = strSQL & ",V_94A = " & 別表VS(M, 125)
                    strSQL = strSQL & ",V_95A = " & 別表VS(M, 126)
                    strSQL = strSQL & ",V_96A = " & 別表VS(M, 127)
                    strSQL = strSQL & ",V_117A = " & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 128))
                    strSQL = strSQL & ",V_97A = " & 別表VS(M, 129)
                    strSQL = strSQL & ",V_98A = " & 別表VS(M, 130)
                    ' V_100A takes cell 155. Cell 156 is not read by this method.
                    strSQL = strSQL & ",V_100A = " & 別表VS(M, 155)
                    ' V_900 comes from hDate, not from a cell. Comparing hDate with the earlier
                    ' cutoff literal chooses offset -3 or -2 for HIdukeWA. The string HIdukeWA
                    ' returns must parse as a date, and only its two-digit month is written,
                    ' unquoted, such as 07.
                    strSQL = strSQL & ",V_900 = " & If(hDate.ToString("yyyyMMdd") >= "20020601",
                    DateTime.Parse(HIdukeWA(hDate, -3, "M")).ToString("MM"), DateTime.Parse(HIdukeWA(hDate, -2, "M")).ToString("MM"))
                    ' V_901–V_903 are quoted text from cells 157–159. SEL is an unquoted number
                    ' from cell 160.
                    strSQL = strSQL & ",V_901 =  '" & 別表VS(M, 157) & "'"
                    strSQL = strSQL & ",V_902 =  '" & 別表VS(M, 158) & "'"
                    strSQL = strSQL & ",V_903 =  '" & 別表VS(M, 159) & "'"
                    strSQL = strSQL & ",SEL = " & 別表VS(M, 160)

                    ' From here on, a fixed set of 57 fields is reset to 0 on every update,
                    ' whatever the cells hold. The INSERT below zeroes the same 57 fields, so an
                    ' updated row and an inserted row end up alike.
                    strSQL = strSQL & ",V_8 = 0"
                    strSQL = strSQL & ",V_9 = 0"
                    strSQL = strSQL & ",V_10 = 0"
                    strSQL = strSQL & ",V_11 = 0"
                    strSQL = strSQL & ",V_112 = 0"

                    strSQL = strSQL & ",V_19 = 0"
                    strSQL = strSQL & ",V_20 = 0"
                    strSQL = strSQL & ",V_21 = 0"
                    strSQL = strSQL & ",V_22 = 0"
                    strSQL = strSQL & ",V_114 = 0"

                    strSQL = strSQL & ",V_30 = 0"
                    strSQL = strSQL & ",V_31 = 0"
                    strSQL = strSQL & ",V_32 = 0"
                    strSQL = strSQL & ",V_33 = 0"
                    strSQL = strSQL & ",V_116 = 0"

                    strSQL = strSQL & ",V_41 = 0"
                    strSQL = strSQL & ",V_42 = 0"
                    strSQL = strSQL & ",V_43 = 0"
                    strSQL = strSQL & ",V_44 = 0"
                    strSQL = strSQL & ",V_118 = 0"

                    strSQL = strSQL & ",V_52 = 0"
                    strSQL = strSQL & ",V_53 = 0"
                    strSQL = strSQL & ",V_54 = 0"
                    strSQL = strSQL & ",V_55 = 0"
                    strSQL = strSQL & ",V_120 = 0"

                    strSQL = strSQL & ",V_63 = 0"
                    strSQL = strSQL & ",V_64 = 0"
                    strSQL = strSQL & ",V_65 = 0"
                    strSQL = strSQL & ",V_66 = 0"
                    strSQL = strSQL & ",V_122 = 0"

                    strSQL = strSQL & ",V_74 = 0"
                    strSQL = strSQL & ",V_75 = 0"
                    strSQL = strSQL & ",V_76 = 0"
                    strSQL = strSQL & ",V_77 = 0"
                    strSQL = strSQL & ",V_124 = 0"

                    strSQL = strSQL & ",V_85 = 0"
                    strSQL = strSQL & ",V_86 = 0"
                    strSQL = strSQL & ",V_87 = 0"
                    strSQL = strSQL & ",V_126 = 0"

                    strSQL = strSQL & ",V_88 = 0"
                    strSQL = strSQL & ",V_96 = 0"
                    strSQL = strSQL & ",V_97 = 0"
                    strSQL = strSQL & ",V_98 = 0"
                    strSQL = strSQL & ",V_99 = 0"
                    strSQL = strSQL & ",V_128 = 0"

                    strSQL = strSQL & ",V_100 = 0"
                    strSQL = strSQL & ",V_102 = 0"
                    strSQL = strSQL & ",V_103 = 0"
                    strSQL = strSQL & ",V_104 = 0"
                    strSQL = strSQL & ",V_129 = 0"

                    strSQL = strSQL & ",V_105 = 0"
                    strSQL = strSQL & ",V_107 = 0"
                    strSQL = strSQL & ",V_108 = 0"
                    strSQL = strSQL & ",V_109 = 0"
                    strSQL = strSQL & ",V_130 = 0"

                    strSQL = strSQL & ",V_110 = 0"
                    strSQL = strSQL & ",V_125 = 0"

                    ' The match uses NENDO, TUKI, TCD, HCD and 区分 only. DIV is not matched, so it
                    ' is overwritten from cell 4 on whichever row matches.
                    strSQL = strSQL & " WHERE NENDO = '" & 別表VS(M, 0) & "'"
                    strSQL = strSQL & "   AND TUKI = '" & 別表VS(M, 1) & "'"
                    strSQL = strSQL & "   AND TCD = " & 別表VS(M, 2)
                    strSQL = strSQL & "   AND HCD = " & 別表VS(M, 3)
                    strSQL = strSQL & "   AND 区分 = " & 別表VS(M, 5)




                    ' The value ExecuteSql5 returns for the UPDATE is converted with CInt. Zero or
                    ' less triggers the INSERT, and any positive value skips it.
                    If CInt(db.ExecuteSql5(strSQL)) <= 0 Then
                        strSQL = ""
                        ' Column names and values are paired purely by position. There are 114
                        ' names before the zero-clear group and 114 values before the zeros, so a
                        ' field added to one list must be added at the same place in the other.
                        strSQL = strSQL & "Insert Into 別表V"
                        strSQL = strSQL & "  ("
                        strSQL = strSQL & "NENDO"
                        strSQL = strSQL & ",TUKI"
                        strSQL = strSQL & ",TCD"
                        strSQL = strSQL & ",HCD"
                        strSQL = strSQL & ",DIV"
                        strSQL = strSQL & ",区分"
                        strSQL = strSQL & ",CHKKEY"
                        strSQL = strSQL & ",V_1"
                        strSQL = strSQL & ",V_3"
                        strSQL = strSQL & ",V_4"
                        strSQL = strSQL & ",V_5"
                        strSQL = strSQL & ",V_111"
                        strSQL = strSQL & ",V_6"
                        strSQL = strSQL & ",V_12"
                        strSQL = strSQL & ",V_14"
                        strSQL = strSQL & ",V_15"
                        strSQL = strSQL & ",V_16"
                        strSQL = strSQL & ",V_113"
                        strSQL = strSQL & ",V_17"
                        strSQL = strSQL & ",V_111A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_23"
                        strSQL = strSQL & ",V_25"
                        strSQL = strSQL & ",V_26"
                        strSQL = strSQL & ",V_27"
                        strSQL = strSQL & ",V_115"
                        strSQL = strSQL & ",V_28"
                        strSQL = strSQL & ",V_112A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_34"
                        strSQL = strSQL & ",V_36"
                        strSQL = strSQL & ",V_37"
                        strSQL = strSQL & ",V_38"
                        strSQL = strSQL & ",V_117"
                        strSQL = strSQL & ",V_39"
                        strSQL = strSQL & ",V_113A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_45"
                        strSQL = strSQL & ",V_47"
                        strSQL = strSQL & ",V_48"
                        strSQL = strSQL & ",V_49"
                        strSQL = strSQL & ",V_119"
                        strSQL = strSQL & ",V_50"
                        strSQL = strSQL & ",V_114A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_56"
                        strSQL = strSQL & ",V_58"
                        strSQL = strSQL & ",V_59"
                        strSQL = strSQL & ",V_60"
                        strSQL = strSQL & ",V_121"
                        strSQL = strSQL & ",V_61"
                        strSQL = strSQL & ",V_67"
                        strSQL = strSQL & ",V_69"
                        strSQL = strSQL & ",V_70"
                        strSQL = strSQL & ",V_71"
                        strSQL = strSQL & ",V_123"
                        strSQL = strSQL & ",V_72"
                        strSQL = strSQL & ",V_78"
                        strSQL = strSQL & ",V_80"
                        strSQL = strSQL & ",V_81"
                        strSQL = strSQL & ",V_82"
                        strSQL = strSQL & ",V_83"
                        strSQL = strSQL & ",V_89"
                        strSQL = strSQL & ",V_91"
                        strSQL = strSQL & ",V_92"
                        strSQL = strSQL & ",V_93"
                        strSQL = strSQL & ",V_127"
                        strSQL = strSQL & ",V_94"
                        strSQL = strSQL & ",V_116A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_200"
                        strSQL = strSQL & ",V_300"
                        strSQL = strSQL & ",V_301"
                        strSQL = strSQL & ",V_302"
                        strSQL = strSQL & ",V_303"
                        strSQL = strSQL & ",V_304"
                        strSQL = strSQL & ",V_305"
                        strSQL = strSQL & ",V_115A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_51A"
                        strSQL = strSQL & ",V_52A"
                        strSQL = strSQL & ",V_53A"
                        strSQL = strSQL & ",V_54A"
                        strSQL = strSQL & ",V_55A"
                        strSQL = strSQL & ",V_56A"
                        strSQL = strSQL & ",V_57A"
                        strSQL = strSQL & ",V_58A"
                        strSQL = strSQL & ",V_59A"
                        strSQL = strSQL & ",V_60A"
                        strSQL = strSQL & ",V_121A"
                        strSQL = strSQL & ",V_122A"
                        strSQL = strSQL & ",V_123A"
                        strSQL = strSQL & ",V_124A"
                        strSQL = strSQL & ",V_125A"
                        strSQL = strSQL & ",V_126A"
                        strSQL = strSQL & ",V_127A"
                        strSQL = strSQL & ",V_128A"
                        strSQL = strSQL & ",V_129A"
                        strSQL = strSQL & ",V_130A"
                        strSQL = strSQL & ",V_61A"
                        strSQL = strSQL & ",V_62A"
                        strSQL = strSQL & ",V_63A"
                        strSQL = strSQL & ",V_64A"
                        strSQL = strSQL & ",V_118A"
                        strSQL = strSQL & ",V_65A"
                        strSQL = strSQL & ",V_91A"
                        strSQL = strSQL & ",V_92A"
                        strSQL = strSQL & ",V_93A"
                        strSQL = strSQL & ",V_94A"
                        strSQL = strSQL & ",V_95A"
                        strSQL = strSQL & ",V_96A"
                        strSQL = strSQL & ",V_117A" ' 2012/03/02   2012/6/1からはない
                        strSQL = strSQL & ",V_97A"
                        strSQL = strSQL & ",V_98A"
                        strSQL = strSQL & ",V_100A"
                        strSQL = strSQL & ",V_900"
                        strSQL = strSQL & ",V_901"
                        strSQL = strSQL & ",V_902"
                        strSQL = strSQL & ",V_903"
                        strSQL = strSQL & ",SEL"

                        '０クリア用
                        strSQL = strSQL & ",V_8"
                        ' The zero-clear group has 57 names counting V_8 above. It holds the same
                        ' set as the UPDATE's zero block, but some are in a different order, such
                        ' as V_112 before V_11. Order does not matter because every value is 0,
                        ' but the count must equal the zeros after Values.
                        strSQL = strSQL & ",V_9"
                        strSQL = strSQL & ",V_10"
                        strSQL = strSQL & ",V_112"
                        strSQL = strSQL & ",V_11"
                        strSQL = strSQL & ",V_19"
                        strSQL = strSQL & ",V_20"
                        strSQL = strSQL & ",V_21"
                        strSQL = strSQL & ",V_114"
                        strSQL = strSQL & ",V_22"
                        strSQL = strSQL & ",V_30"
                        strSQL = strSQL & ",V_31"
                        strSQL = strSQL & ",V_32"
                        strSQL = strSQL & ",V_116"
                        strSQL = strSQL & ",V_33"
                        strSQL = strSQL & ",V_41"
                        strSQL = strSQL & ",V_42"
                        strSQL = strSQL & ",V_43"
                        strSQL = strSQL & ",V_118"
                        strSQL = strSQL & ",V_44"
                        strSQL = strSQL & ",V_52"
                        strSQL = strSQL & ",V_53"
                        strSQL = strSQL & ",V_54"
                        strSQL = strSQL & ",V_120"
                        strSQL = strSQL & ",V_55"
                        strSQL = strSQL & ",V_63"
                        strSQL = strSQL & ",V_64"
                        strSQL = strSQL & ",V_65"
                        strSQL = strSQL & ",V_122"
                        strSQL = strSQL & ",V_66"
                        strSQL = strSQL & ",V_74"
                        strSQL = strSQL & ",V_75"
                        strSQL = strSQL & ",V_76"
                        strSQL = strSQL & ",V_124"
                        strSQL = strSQL & ",V_77"
                        strSQL = strSQL & ",V_85"
                        strSQL = strSQL & ",V_86"
                        strSQL = strSQL & ",V_87"
                        strSQL = strSQL & ",V_126"
                        strSQL = strSQL & ",V_88"
                        strSQL = strSQL & ",V_96"
                        strSQL = strSQL & ",V_97"
                        strSQL = strSQL & ",V_98"
                        strSQL = strSQL & ",V_128"
                        strSQL = strSQL & ",V_99"
                        strSQL = strSQL & ",V_100"
                        strSQL = strSQL & ",V_102"
                        strSQL = strSQL & ",V_103"
                        strSQL = strSQL & ",V_104"
                        strSQL = strSQL & ",V_129"
                        strSQL = strSQL & ",V_105"
                        strSQL = strSQL & ",V_107"
                        strSQL = strSQL & ",V_108"
                        strSQL = strSQL & ",V_109"
                        strSQL = strSQL & ",V_130"
                        strSQL = strSQL & ",V_110"
                        strSQL = strSQL & ",V_125"


                        ' Values follow the column list exactly, starting with NENDO.
                        strSQL = strSQL & ") Values  ("
                        ' Same rule as the SET: a trimmed cell that is empty or "0" becomes null,
                        ' otherwise the untrimmed text is quoted.
                        strSQL = strSQL & If(別表VS(M, 0).Trim = "" Or 別表VS(M, 0).Trim = "0", "null", "'" & 別表VS(M, 0) & "'")
                        strSQL = strSQL & "," & If(別表VS(M, 1).Trim = "" Or 別表VS(M, 1).Trim = "0", "null", "'" & 別表VS(M, 1) & "'")
                        strSQL = strSQL & "," & 別表VS(M, 2)
                        strSQL = strSQL & "," & 別表VS(M, 3)
                        strSQL = strSQL & "," & 別表VS(M, 4)
                        strSQL = strSQL & "," & 別表VS(M, 5)
                        strSQL = strSQL & ", '" & 別表VS(M, 6) & "'"
                        strSQL = strSQL & "," & 別表VS(M, 7)
                        strSQL = strSQL & "," & 別表VS(M, 8)
                        strSQL = strSQL & "," & 別表VS(M, 9)
                        strSQL = strSQL & "," & 別表VS(M, 10)
                        strSQL = strSQL & "," & 別表VS(M, 11)
                        strSQL = strSQL & "," & 別表VS(M, 12)
                        strSQL = strSQL & "," & 別表VS(M, 18)
                        strSQL = strSQL & "," & 別表VS(M, 19)
                        strSQL = strSQL & "," & 別表VS(M, 20)
                        strSQL = strSQL & "," & 別表VS(M, 21)
                        strSQL = strSQL & "," & 別表VS(M, 22)
                        strSQL = strSQL & "," & 別表VS(M, 23)
                        ' Same cutoff test as the UPDATE: on or after the later cutoff literal, 0
                        ' replaces cell 24.
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 24))
                        strSQL = strSQL & "," & 別表VS(M, 30)
                        strSQL = strSQL & "," & 別表VS(M, 31)
                        strSQL = strSQL & "," & 別表VS(M, 32)
                        strSQL = strSQL & "," & 別表VS(M, 33)
                        strSQL = strSQL & "," & 別表VS(M, 34)
                        strSQL = strSQL & "," & 別表VS(M, 35)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 36))
                        strSQL = strSQL & "," & 別表VS(M, 42)
                        strSQL = strSQL & "," & 別表VS(M, 43)
                        strSQL = strSQL & "," & 別表VS(M, 44)
                        strSQL = strSQL & "," & 別表VS(M, 45)
                        strSQL = strSQL & "," & 別表VS(M, 46)
                        strSQL = strSQL & "," & 別表VS(M, 47)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 48))
                        strSQL = strSQL & "," & 別表VS(M, 54)
                        strSQL = strSQL & "," & 別表VS(M, 55)
                        strSQL = strSQL & "," & 別表VS(M, 56)
                        strSQL = strSQL & "," & 別表VS(M, 57)
                        strSQL = strSQL & "," & 別表VS(M, 58)
                        strSQL = strSQL & "," & 別表VS(M, 59)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 60))
                        strSQL = strSQL & "," & 別表VS(M, 66)
                        strSQL = strSQL & "," & 別表VS(M, 67)
                        strSQL = strSQL & "," & 別表VS(M, 68)
                        strSQL = strSQL & "," & 別表VS(M, 69)
                        strSQL = strSQL & "," & 別表VS(M, 70)
                        strSQL = strSQL & "," & 別表VS(M, 71)
                        strSQL = strSQL & "," & 別表VS(M, 77)
                        strSQL = strSQL & "," & 別表VS(M, 78)
                        strSQL = strSQL & "," & 別表VS(M, 79)
                        strSQL = strSQL & "," & 別表VS(M, 80)
                        strSQL = strSQL & "," & 別表VS(M, 81)
                        strSQL = strSQL & "," & 別表VS(M, 82)
                        strSQL = strSQL & "," & 別表VS(M, 88)
                        strSQL = strSQL & "," & 別表VS(M, 89)
                        strSQL = strSQL & "," & 別表VS(M, 90)
                        strSQL = strSQL & "," & 別表VS(M, 91)
                        strSQL = strSQL & "," & 別表VS(M, 93)
                        strSQL = strSQL & "," & 別表VS(M, 99)
                        strSQL = strSQL & "," & 別表VS(M, 100)
                        strSQL = strSQL & "," & 別表VS(M, 101)
                        strSQL = strSQL & "," & 別表VS(M, 102)
                        ' Cell 103 is in position for V_127, which the column list places after
                        ' V_93. This keeps cells 99–104 in their natural order here.
                        strSQL = strSQL & "," & 別表VS(M, 103)
                        strSQL = strSQL & "," & 別表VS(M, 104)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 105))
                        strSQL = strSQL & ", '" & 別表VS(M, 147) & "'"
                        strSQL = strSQL & "," & 別表VS(M, 148)
                        strSQL = strSQL & "," & 別表VS(M, 149)
                        strSQL = strSQL & "," & 別表VS(M, 150)
                        strSQL = strSQL & "," & 別表VS(M, 151)
                        strSQL = strSQL & "," & 別表VS(M, 152)
                        strSQL = strSQL & "," & 別表VS(M, 153)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 154))
                        strSQL = strSQL & "," & 別表VS(M, 131)
                        strSQL = strSQL & "," & 別表VS(M, 132)
                        strSQL = strSQL & "," & 別表VS(M, 133)
                        strSQL = strSQL & "," & 別表VS(M, 134)
                        strSQL = strSQL & "," & 別表VS(M, 135)
                        strSQL = strSQL & "," & 別表VS(M, 136)
                        strSQL = strSQL & "," & 別表VS(M, 137)
                        strSQL = strSQL & "," & 別表VS(M, 138)
                        strSQL = strSQL & "," & 別表VS(M, 139)
                        strSQL = strSQL & "," & 別表VS(M, 140)
                        strSQL = strSQL & "," & 別表VS(M, 161)
                        strSQL = strSQL & "," & 別表VS(M, 162)
                        strSQL = strSQL & "," & 別表VS(M, 163)
                        strSQL = strSQL & "," & 別表VS(M, 164)
                        strSQL = strSQL & "," & 別表VS(M, 165)
                        strSQL = strSQL & "," & 別表VS(M, 166)
                        strSQL = strSQL & "," & 別表VS(M, 167)
                        strSQL = strSQL & "," & 別表VS(M, 168)
                        strSQL = strSQL & "," & 別表VS(M, 169)
                        strSQL = strSQL & "," & 別表VS(M, 170)
                        strSQL = strSQL & "," & 別表VS(M, 141)
                        strSQL = strSQL & "," & 別表VS(M, 142)
                        strSQL = strSQL & "," & 別表VS(M, 143)
                        strSQL = strSQL & "," & 別表VS(M, 144)
                        strSQL = strSQL & "," & 別表VS(M, 145)
                        strSQL = strSQL & "," & 別表VS(M, 146)
                        strSQL = strSQL & "," & 別表VS(M, 122)
                        strSQL = strSQL & "," & 別表VS(M, 123)
                        strSQL = strSQL & "," & 別表VS(M, 124)
                        strSQL = strSQL & "," & 別表VS(M, 125)
                        strSQL = strSQL & "," & 別表VS(M, 126)
                        strSQL = strSQL & "," & 別表VS(M, 127)
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20120601", 0, 別表VS(M, 128))
                        strSQL = strSQL & "," & 別表VS(M, 129)
                        strSQL = strSQL & "," & 別表VS(M, 130)
                        strSQL = strSQL & "," & 別表VS(M, 155)
                        ' V_900 is derived from hDate through HIdukeWA exactly as in the UPDATE.
                        strSQL = strSQL & "," & If(hDate.ToString("yyyyMMdd") >= "20020601",
                        DateTime.Parse(HIdukeWA(hDate, -3, "M")).ToString("MM"), DateTime.Parse(HIdukeWA(hDate, -2, "M")).ToString("MM"))
                        strSQL = strSQL & ", '" & 別表VS(M, 157) & "'"
                        strSQL = strSQL & ", '" & 別表VS(M, 158) & "'"
                        strSQL = strSQL & ", '" & 別表VS(M, 159) & "'"
                        strSQL = strSQL & "," & 別表VS(M, 160)

                        '０クリア用
                        strSQL = strSQL & ",0"
                        ' Counting the ",0" just above, 57 zeros are appended, one for each name
                        ' in the zero-clear group.
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        strSQL = strSQL & ",0"
                        ' This closes the Values list. Any difference between the name and value
                        ' counts shows up only when the statement runs.
                        strSQL = strSQL & ")"
                        ' The INSERT's returned value is not examined. A failure surfaces only as
                        ' an exception.
                        db.ExecuteSql5(strSQL)
                    End If
                Next M
            Catch ex As Exception
                ' The exception names this method and keeps the original as its inner exception.
                ' The loop stops at the failing row, so later rows are not processed.
                Throw New Exception(" FDGVIS105 " & ex.Message, ex)

            End Try
            ' Reached only after every row up to the first empty key has been written.
            FDGVIS105 = True
        End Function


    End Class

End Namespace
