' Cross-checks the amounts of 別表U rows against each other and against one GETUC05 value, and
' writes one result column per row into the shared ERRCHK grid. 別UCHK2 builds a SELECT that
' left-joins 別表U to GETUC05 on NENDO, TUKI, TCD and HCD, filtered by month, TCD and HCD, and runs
' it through dbj.ExecuteSql2. For every returned row it raises OUTCNT and appends a column to
' ERRCHK. Each column holds the row's keys and labels in slots 0 to 5, then 29 checks, each spread
' over four slots 64 apart: code, left amount, right amount and a ○/× mark. ERRCHK and OUTCNT are
' never reset here, so each call appends after the columns already present.
Option Explicit On

Imports System
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports System.Math
Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Returns True once every matched row has been written. The False assigned before the Try
    ''' never reaches a caller, because any failure leaves through the rethrow in the Catch. Zero
    ''' matching rows add nothing and still return True.
    ''' </summary>
    Public Function 別UCHK2(ByVal gﾈﾝﾄﾞ As String,
                      ByVal gﾈﾝｹﾞﾂ As String,
                      ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer,
                      ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared outside the Try so the Finally can still dispose the reader when an exception
        ' breaks out of the loop.
        Dim MyRecordset As OdbcDataReader = Nothing
        Dim SQLpr1 As String = ""

        ' Each tb1 column is aliased with a tb1_ prefix and the joined one with tb2_. The loop
        ' reads values only by these aliases, so renaming an alias here means changing every
        ' matching MyRecordset lookup below.
        SQLpr1 = "SELECT "
        SQLpr1 += " tb1.NENDO As tb1_NENDO"
        SQLpr1 += ", tb1.TUKI As tb1_TUKI"
        SQLpr1 += ", tb1.TCD As tb1_TCD"
        SQLpr1 += ", tb1.HCD As tb1_HCD"

        ' These are the U_ amounts the checks compare. A column used in a check but dropped from
        ' this list makes that reader lookup throw at run time.
        SQLpr1 += ", tb1.U_1 As tb1_U_1"
        SQLpr1 += ", tb1.U_2 As tb1_U_2"
        SQLpr1 += ", tb1.U_5 As tb1_U_5"
        SQLpr1 += ", tb1.U_26 As tb1_U_26"
        SQLpr1 += ", tb1.U_27 As tb1_U_27"
        SQLpr1 += ", tb1.U_30 As tb1_U_30"
        SQLpr1 += ", tb1.U_31 As tb1_U_31"
        SQLpr1 += ", tb1.U_32 As tb1_U_32"
        SQLpr1 += ", tb1.U_35 As tb1_U_35"
        SQLpr1 += ", tb1.U_36 As tb1_U_36"
        SQLpr1 += ", tb1.U_37 As tb1_U_37"
        SQLpr1 += ", tb1.U_40 As tb1_U_40"
        SQLpr1 += ", tb1.U_41 As tb1_U_41"
        SQLpr1 += ", tb1.U_42 As tb1_U_42"
        SQLpr1 += ", tb1.U_45 As tb1_U_45"
        SQLpr1 += ", tb1.U_46 As tb1_U_46"
        SQLpr1 += ", tb1.U_47 As tb1_U_47"
        SQLpr1 += ", tb1.U_50 As tb1_U_50"
        SQLpr1 += ", tb1.U_51 As tb1_U_51"
        SQLpr1 += ", tb1.U_55 As tb1_U_55"
        SQLpr1 += ", tb1.U_56 As tb1_U_56"
        SQLpr1 += ", tb1.U_60 As tb1_U_60"
        SQLpr1 += ", tb1.U_71 As tb1_U_71"
        SQLpr1 += ", tb1.U_72 As tb1_U_72"
        SQLpr1 += ", tb1.U_75 As tb1_U_75"
        SQLpr1 += ", tb1.U_3 As tb1_U_3"
        SQLpr1 += ", tb1.U_4 As tb1_U_4"
        SQLpr1 += ", tb1.U_28 As tb1_U_28"
        SQLpr1 += ", tb1.U_29 As tb1_U_29"
        SQLpr1 += ", tb1.U_33 As tb1_U_33"
        SQLpr1 += ", tb1.U_34 As tb1_U_34"
        SQLpr1 += ", tb1.U_38 As tb1_U_38"
        SQLpr1 += ", tb1.U_39 As tb1_U_39"
        SQLpr1 += ", tb1.U_43 As tb1_U_43"
        SQLpr1 += ", tb1.U_44 As tb1_U_44"
        SQLpr1 += ", tb1.U_48 As tb1_U_48"
        SQLpr1 += ", tb1.U_49 As tb1_U_49"
        SQLpr1 += ", tb1.U_73 As tb1_U_73"
        SQLpr1 += ", tb1.U_74 As tb1_U_74"
        SQLpr1 += ", tb1.U_91 As tb1_U_91"
        SQLpr1 += ", tb1.U_21 As tb1_U_21"
        SQLpr1 += ", tb1.U_61 As tb1_U_61"
        SQLpr1 += ", tb1.U_66 As tb1_U_66"
        SQLpr1 += ", tb1.U_81 As tb1_U_81"
        SQLpr1 += ", tb1.U_92 As tb1_U_92"
        SQLpr1 += ", tb1.U_82 As tb1_U_82"
        SQLpr1 += ", tb1.U_93 As tb1_U_93"
        SQLpr1 += ", tb1.U_83 As tb1_U_83"
        SQLpr1 += ", tb1.U_94 As tb1_U_94"
        SQLpr1 += ", tb1.U_84 As tb1_U_84"
        SQLpr1 += ", tb1.U_95 As tb1_U_95"
        SQLpr1 += ", tb1.U_85 As tb1_U_85"

        ' G0C598 is the only GETUC05 value fetched, and it feeds only check EU00001.
        SQLpr1 += ", tb2.G0C598 As tb2_G0C598"


        SQLpr1 += " FROM 別表U As tb1 "
        ' The LEFT JOIN keeps every 別表U row even when no GETUC05 row matches on all four keys.
        ' tb2_G0C598 then comes back as DBNull, which the loop turns into 0.
        SQLpr1 += " LEFT JOIN GETUC05 As tb2"
        SQLpr1 += " ON(tb2.NENDO=tb1.NENDO AND tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"

        ' Only the month is quoted, with any single quote doubled, so a'b is sent as 'a''b'. TCD
        ' and HCD are Integers concatenated as plain numbers. NENDO is not filtered, so rows for
        ' several NENDO values in that month and pair can come back, and each becomes its own
        ' column.
        SQLpr1 += " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        別UCHK2 = False

        Try
            ' The reader is used forward-only: HasRows is checked first, then Read is called until
            ' it reports no more rows.
            MyRecordset = dbj.ExecuteSql2(SQLpr1)

            ' With no rows the loop is skipped, and ERRCHK and OUTCNT stay untouched.
            If MyRecordset.HasRows Then
                Do Until MyRecordset.Read = False
                    '--------------------------------------------------------                

                    Dim W_NENDO As Date = MyRecordset("tb1_NENDO")
                    Dim args(1) As String
                    Dim h_sum As Decimal

                    ' Both slots start at "0" for every row. A local declared inside a VB loop
                    ' keeps its previous value, so without this reset a DBNull join value would
                    ' carry over the last row's G0C598.
                    For i As Integer = 0 To 1
                        args(i) = "0"
                    Next

                    If MyRecordset.HasRows = True Then
                        ' Only a non-null G0C598 overwrites the "0" default.
                        If Not IsDBNull(MyRecordset("tb2_G0C598")) Then
                            args(0) = MyRecordset("tb2_G0C598")
                        End If
                    End If

                    ' Val reads the leading number of the string, so "0" or a missing join gives
                    ' 0, and "1500" gives 1500. The + 0 leaves the value unchanged.
                    h_sum = Val(args(0)) + 0

                    ' OUTCNT is raised before the ReDim so that the new column index equals the
                    ' new count. Starting from 0, the first row lands in column 1, and this method
                    ' never writes column 0.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can grow only the last dimension, so the rows are fixed at 0
                    ' to 400 and results grow along the second index. The highest slot written is
                    ' 226, which fits within 400.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' Slot 0 holds NENDO, parsed and rewritten as yyyy/MM/dd.
                    ERRCHK(0, OUTCNT) = Date.Parse(MyRecordset("tb1_NENDO")).ToString("yyyy/MM/dd")

                    ' A null TUKI becomes an empty string in slot 1 instead of a formatted date.
                    If Not IsDBNull(MyRecordset("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = Date.Parse(MyRecordset("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If

                    ' Slots 2 and 3 carry the TCD and HCD keys as read from the row.
                    ERRCHK(2, OUTCNT) = MyRecordset("tb1_TCD")
                    ERRCHK(3, OUTCNT) = MyRecordset("tb1_HCD")
                    ' Slots 4 and 5 are the same for every column this method writes: the table
                    ' label and the value 19.
                    ERRCHK(4, OUTCNT) = "給付別表Ｕ表"
                    ERRCHK(5, OUTCNT) = 19

                    '//1

                    ERRCHK(6, OUTCNT) = "EU00001"
                    ' Every check at slot k puts its code at k, the formatted left amount at k+64,
                    ' the right amount at k+128 and the mark at k+192. For EU00001 at slot 6 these
                    ' are slots 70, 134 and 198. The #,0 format shows 1234567 as 1,234,567.
                    ERRCHK(6 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_1")).ToString("#,0")
                    ERRCHK(6 + (2 * 64), OUTCNT) = h_sum.ToString("#,0")
                    ' EU00001 gives ○ only when U_1 equals h_sum exactly. With no GETUC05 match
                    ' the right side is 0, so any nonzero U_1 gets ×.
                    ERRCHK(6 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_1") = h_sum, "○", "×")

                    '//2

                    ERRCHK(7, OUTCNT) = "EU00002"
                    ' EU00002 through EU00017 are ≥ tests of one amount against one or the sum of
                    ' two others. For example, U_1 = 100, U_2 = 60 and U_5 = 30 show 90 on the
                    ' right and give ○, while U_5 = 50 shows 110 and gives ×.
                    ERRCHK(7 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_1")).ToString("#,0")
                    ERRCHK(7 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_2") + MyRecordset("tb1_U_5")).ToString("#,0")
                    ' The mark compares the raw column values, not the Val-converted figures
                    ' stored in slots k+64 and k+128.
                    ERRCHK(7 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_1") >= (MyRecordset("tb1_U_2") + MyRecordset("tb1_U_5")), "○", "×")

                    '//3

                    ERRCHK(8, OUTCNT) = "EU00003"
                    ERRCHK(8 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_26")).ToString("#,0")
                    ERRCHK(8 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_27") + MyRecordset("tb1_U_30")).ToString("#,0")
                    ERRCHK(8 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_26") >= (MyRecordset("tb1_U_27") + MyRecordset("tb1_U_30")), "○", "×")

                    '//4

                    ERRCHK(9, OUTCNT) = "EU00004"
                    ERRCHK(9 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_31")).ToString("#,0")
                    ERRCHK(9 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_32") + MyRecordset("tb1_U_35")).ToString("#,0")
                    ERRCHK(9 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_31") >= (MyRecordset("tb1_U_32") + MyRecordset("tb1_U_35")), "○", "×")

                    '//5

                    ERRCHK(10, OUTCNT) = "EU00005"
                    ERRCHK(10 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_36")).ToString("#,0")
                    ERRCHK(10 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_37") + MyRecordset("tb1_U_40")).ToString("#,0")
                    ERRCHK(10 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_36") >= (MyRecordset("tb1_U_37") + MyRecordset("tb1_U_40")), "○", "×")

                    '//6

                    ERRCHK(11, OUTCNT) = "EU00006"
                    ERRCHK(11 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_41")).ToString("#,0")
                    ERRCHK(11 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_42") + MyRecordset("tb1_U_45")).ToString("#,0")
                    ERRCHK(11 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_41") >= (MyRecordset("tb1_U_42") + MyRecordset("tb1_U_45")), "○", "×")

                    '//7

                    ERRCHK(12, OUTCNT) = "EU00007"
                    ERRCHK(12 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_46")).ToString("#,0")
                    ERRCHK(12 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_47") + MyRecordset("tb1_U_50")).ToString("#,0")
                    ERRCHK(12 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_46") >= (MyRecordset("tb1_U_47") + MyRecordset("tb1_U_50")), "○", "×")

                    '//8

                    ERRCHK(13, OUTCNT) = "EU00008"
                    ' EU00008 and EU00009 compare against a single column rather than a sum.
                    ERRCHK(13 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_51")).ToString("#,0")
                    ERRCHK(13 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_55")).ToString("#,0")
                    ERRCHK(13 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_51") >= MyRecordset("tb1_U_55"), "○", "×")

                    '//9

                    ERRCHK(14, OUTCNT) = "EU00009"
                    ERRCHK(14 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_56")).ToString("#,0")
                    ERRCHK(14 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_60")).ToString("#,0")
                    ERRCHK(14 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_56") >= MyRecordset("tb1_U_60"), "○", "×")

                    '//10

                    ERRCHK(15, OUTCNT) = "EU00010"
                    ERRCHK(15 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_71")).ToString("#,0")
                    ERRCHK(15 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_72") + MyRecordset("tb1_U_75")).ToString("#,0")
                    ERRCHK(15 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_71") >= (MyRecordset("tb1_U_72") + MyRecordset("tb1_U_75")), "○", "×")

                    '//11

                    ERRCHK(16, OUTCNT) = "EU00011"
                    ' From EU00011 onward, the left amount is itself a right-side term of an
                    ' earlier check (U_2 comes from EU00002), so these limits nest one level
                    ' deeper.
                    ERRCHK(16 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_2")).ToString("#,0")
                    ERRCHK(16 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_3") + MyRecordset("tb1_U_4")).ToString("#,0")
                    ERRCHK(16 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_2") >= (MyRecordset("tb1_U_3") + MyRecordset("tb1_U_4")), "○", "×")

                    '//12

                    ERRCHK(17, OUTCNT) = "EU00012"
                    ERRCHK(17 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_27")).ToString("#,0")
                    ERRCHK(17 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_28") + MyRecordset("tb1_U_29")).ToString("#,0")
                    ERRCHK(17 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_27") >= (MyRecordset("tb1_U_28") + MyRecordset("tb1_U_29")), "○", "×")

                    '//13

                    ERRCHK(18, OUTCNT) = "EU00013"
                    ERRCHK(18 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_32")).ToString("#,0")
                    ERRCHK(18 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_33") + MyRecordset("tb1_U_34")).ToString("#,0")
                    ERRCHK(18 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_32") >= (MyRecordset("tb1_U_33") + MyRecordset("tb1_U_34")), "○", "×")

                    '//14

                    ERRCHK(19, OUTCNT) = "EU00014"
                    ERRCHK(19 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_37")).ToString("#,0")
                    ERRCHK(19 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_38") + MyRecordset("tb1_U_39")).ToString("#,0")
                    ERRCHK(19 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_37") >= (MyRecordset("tb1_U_38") + MyRecordset("tb1_U_39")), "○", "×")

                    '//15

                    ERRCHK(20, OUTCNT) = "EU00015"
                    ERRCHK(20 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_42")).ToString("#,0")
                    ERRCHK(20 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_43") + MyRecordset("tb1_U_44")).ToString("#,0")
                    ERRCHK(20 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_42") >= (MyRecordset("tb1_U_43") + MyRecordset("tb1_U_44")), "○", "×")

                    '//16

                    ERRCHK(21, OUTCNT) = "EU00016"
                    ERRCHK(21 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_47")).ToString("#,0")
                    ERRCHK(21 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_48") + MyRecordset("tb1_U_49")).ToString("#,0")
                    ERRCHK(21 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_47") >= (MyRecordset("tb1_U_48") + MyRecordset("tb1_U_49")), "○", "×")

                    '//17

                    ERRCHK(22, OUTCNT) = "EU00017"
                    ERRCHK(22 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_72")).ToString("#,0")
                    ERRCHK(22 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_73") + MyRecordset("tb1_U_74")).ToString("#,0")
                    ERRCHK(22 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_72") >= (MyRecordset("tb1_U_73") + MyRecordset("tb1_U_74")), "○", "×")

                    '//18

                    ERRCHK(23, OUTCNT) = "EU00030"
                    ' Slots 23 to 27 carry codes EU00030 to EU00034, so code numbers do not follow
                    ' slot order. A result has to be matched by its code string, not by its slot.
                    ERRCHK(23 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_91")).ToString("#,0")
                    ' EU00030 needs U_91 to equal exactly the sum of twelve columns. Only equality
                    ' gives ○, so a total that is off by 1 shows ×.
                    ERRCHK(23 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_21") + MyRecordset("tb1_U_26") + MyRecordset("tb1_U_31") + MyRecordset("tb1_U_36") + MyRecordset("tb1_U_41") + MyRecordset("tb1_U_46") + MyRecordset("tb1_U_51") + MyRecordset("tb1_U_56") + MyRecordset("tb1_U_61") + MyRecordset("tb1_U_66") + MyRecordset("tb1_U_71") + MyRecordset("tb1_U_81")).ToString("#,0")
                    ERRCHK(23 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_91") = (MyRecordset("tb1_U_21") + MyRecordset("tb1_U_26") + MyRecordset("tb1_U_31") + MyRecordset("tb1_U_36") + MyRecordset("tb1_U_41") + MyRecordset("tb1_U_46") + MyRecordset("tb1_U_51") + MyRecordset("tb1_U_56") + MyRecordset("tb1_U_61") + MyRecordset("tb1_U_66") + MyRecordset("tb1_U_71") + MyRecordset("tb1_U_81")), "○", "×")

                    '//19

                    ERRCHK(24, OUTCNT) = "EU00031"
                    ERRCHK(24 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_92")).ToString("#,0")
                    ' EU00031 to EU00034 repeat this equality test for U_92 to U_95. Each one sums
                    ' the matching term of every group, for example U_27, U_32, U_37 and so on for
                    ' U_92.
                    ERRCHK(24 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_27") + MyRecordset("tb1_U_32") + MyRecordset("tb1_U_37") + MyRecordset("tb1_U_42") + MyRecordset("tb1_U_47") + MyRecordset("tb1_U_72") + MyRecordset("tb1_U_82")).ToString("#,0")
                    ERRCHK(24 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_92") = (MyRecordset("tb1_U_27") + MyRecordset("tb1_U_32") + MyRecordset("tb1_U_37") + MyRecordset("tb1_U_42") + MyRecordset("tb1_U_47") + MyRecordset("tb1_U_72") + MyRecordset("tb1_U_82")), "○", "×")

                    '//20

                    ERRCHK(25, OUTCNT) = "EU00032"
                    ERRCHK(25 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_93")).ToString("#,0")
                    ERRCHK(25 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_28") + MyRecordset("tb1_U_33") + MyRecordset("tb1_U_38") + MyRecordset("tb1_U_43") + MyRecordset("tb1_U_48") + MyRecordset("tb1_U_73") + MyRecordset("tb1_U_83")).ToString("#,0")
                    ERRCHK(25 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_93") = (MyRecordset("tb1_U_28") + MyRecordset("tb1_U_33") + MyRecordset("tb1_U_38") + MyRecordset("tb1_U_43") + MyRecordset("tb1_U_48") + MyRecordset("tb1_U_73") + MyRecordset("tb1_U_83")), "○", "×")

                    '//21

                    ERRCHK(26, OUTCNT) = "EU00033"
                    ERRCHK(26 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_94")).ToString("#,0")
                    ERRCHK(26 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_29") + MyRecordset("tb1_U_34") + MyRecordset("tb1_U_39") + MyRecordset("tb1_U_44") + MyRecordset("tb1_U_49") + MyRecordset("tb1_U_74") + MyRecordset("tb1_U_84")).ToString("#,0")
                    ERRCHK(26 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_94") = (MyRecordset("tb1_U_29") + MyRecordset("tb1_U_34") + MyRecordset("tb1_U_39") + MyRecordset("tb1_U_44") + MyRecordset("tb1_U_49") + MyRecordset("tb1_U_74") + MyRecordset("tb1_U_84")), "○", "×")

                    '//22

                    ERRCHK(27, OUTCNT) = "EU00034"
                    ERRCHK(27 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_95")).ToString("#,0")
                    ' EU00034 sums nine columns, including U_55 and U_60, which come from the
                    ' single-column checks EU00008 and EU00009.
                    ERRCHK(27 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_30") + MyRecordset("tb1_U_35") + MyRecordset("tb1_U_40") + MyRecordset("tb1_U_45") + MyRecordset("tb1_U_50") + MyRecordset("tb1_U_55") + MyRecordset("tb1_U_60") + MyRecordset("tb1_U_75") + MyRecordset("tb1_U_85")).ToString("#,0")
                    ERRCHK(27 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_95") = (MyRecordset("tb1_U_30") + MyRecordset("tb1_U_35") + MyRecordset("tb1_U_40") + MyRecordset("tb1_U_45") + MyRecordset("tb1_U_50") + MyRecordset("tb1_U_55") + MyRecordset("tb1_U_60") + MyRecordset("tb1_U_75") + MyRecordset("tb1_U_85")), "○", "×")

                    '//23

                    ERRCHK(28, OUTCNT) = "EU00023"
                    ' Slots 28 to 34 hold codes EU00023 to EU00029, placed after the totals.
                    ' EU00023 to EU00027 require each of U_1 to U_5 to be at least its total, U_91
                    ' to U_95.
                    ERRCHK(28 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_1")).ToString("#,0")
                    ERRCHK(28 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_91")).ToString("#,0")
                    ERRCHK(28 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_1") >= MyRecordset("tb1_U_91"), "○", "×")

                    '//24

                    ERRCHK(29, OUTCNT) = "EU00024"
                    ERRCHK(29 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_2")).ToString("#,0")
                    ERRCHK(29 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_92")).ToString("#,0")
                    ERRCHK(29 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_2") >= MyRecordset("tb1_U_92"), "○", "×")

                    '//25

                    ERRCHK(30, OUTCNT) = "EU00025"
                    ERRCHK(30 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_3")).ToString("#,0")
                    ERRCHK(30 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_93")).ToString("#,0")
                    ERRCHK(30 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_3") >= MyRecordset("tb1_U_93"), "○", "×")

                    '//26

                    ERRCHK(31, OUTCNT) = "EU00026"
                    ERRCHK(31 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_4")).ToString("#,0")
                    ERRCHK(31 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_94")).ToString("#,0")
                    ERRCHK(31 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_4") >= MyRecordset("tb1_U_94"), "○", "×")

                    '//27

                    ERRCHK(32, OUTCNT) = "EU00027"
                    ERRCHK(32 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_5")).ToString("#,0")
                    ERRCHK(32 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_95")).ToString("#,0")
                    ERRCHK(32 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_5") >= MyRecordset("tb1_U_95"), "○", "×")

                    '//28

                    ERRCHK(33, OUTCNT) = "EU00028"
                    ' EU00028 and EU00029 check the 8x columns the same way: U_81 ≥ U_82, then
                    ' U_82 ≥ U_83 + U_84.
                    ERRCHK(33 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_81")).ToString("#,0")
                    ERRCHK(33 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_82")).ToString("#,0")
                    ERRCHK(33 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_81") >= MyRecordset("tb1_U_82"), "○", "×")

                    '//29

                    ERRCHK(34, OUTCNT) = "EU00029"
                    ERRCHK(34 + (1 * 64), OUTCNT) = Val(MyRecordset("tb1_U_82")).ToString("#,0")
                    ERRCHK(34 + (2 * 64), OUTCNT) = Val(MyRecordset("tb1_U_83") + MyRecordset("tb1_U_84")).ToString("#,0")
                    ' Slot 34, with its mark at 226, is the highest slot this method writes.
                    ERRCHK(34 + (3 * 64), OUTCNT) = If(MyRecordset("tb1_U_82") >= (MyRecordset("tb1_U_83") + MyRecordset("tb1_U_84")), "○", "×")

                    '----------------------------------------------------------------------------------

                Loop

            End If

            ' The reader is set to Nothing after disposal so that, on the normal path, the Finally
            ' skips a second Dispose.
            MyRecordset.Dispose()
            MyRecordset = Nothing

        Catch ex As Exception
            ' Any failure, such as a missing column alias or an unparsable date, is rethrown with
            ' the method name prefixed to the message and the original kept as the inner
            ' exception. ERRCHK keeps whatever columns were written before the failure.
            Throw New Exception("別UCHK2 " & ex.Message, ex)
        Finally

            ' On the error path the reader is still set, so it is disposed here.
            If Not MyRecordset Is Nothing Then
                MyRecordset.Dispose()
            End If

        End Try

        別UCHK2 = True
    End Function


End Class
End Namespace
