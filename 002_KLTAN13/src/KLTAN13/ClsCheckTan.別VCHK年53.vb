' Checks the internal consistency of the 別表V年 records of kind 3 for one year, prefecture number
' and holder number, and writes each result into the class-level ERRCHK table. 別VCHK年53 builds one
' SELECT, reads every matching row through dbj.ExecuteSql2, and for each row appends a new ERRCHK
' column by first raising OUTCNT. Within a column, a check code at slot n is paired with the left
' value at n+64, the right value at n+128 and a ○ or × verdict at n+192. Three kinds of rule are
' applied: a total against the sum of its parts, a part against the truncated 70% of its total,
' and a restated figure against an upper bound.
Imports System
Imports System.Math
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Returns True once every row has been processed, including when no rows match, in which case
    ''' OUTCNT and ERRCHK are left unchanged. Any failure is rethrown rather than reported as False.
    ''' </summary>
    Public Function 別VCHK年53(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' Holds the year of the row currently being read and decides which form of the EV03041
        ' rule is applied.
        Dim DenDate As DateTime

        '別表Ⅴ年(4)
        strSQL = "SELECT "
        strSQL &= " tb1.NENDO   As tb1_NENDO"   '年度
        strSQL &= ", tb1.TCD   As tb1_TCD"     ' 都道府県番号
        strSQL &= ", tb1.HCD   As tb1_HCD"     ' 法人番号

        '決算
        strSQL &= ", tb1.V_14  As tb1_V_14"   '期中死亡者数（計）
        strSQL &= ", tb1.V_15  As tb1_V_15"   '　男月数
        strSQL &= ", tb1.V_16  As tb1_V_16"   '　女月数
        strSQL &= ", tb1.V_17  As tb1_V_17"   '　不明月数
        strSQL &= ", tb1.V_25  As tb1_V_25"   '期中中途脱退者数（計）
        strSQL &= ", tb1.V_26  As tb1_V_26"   '　男月数
        strSQL &= ", tb1.V_27  As tb1_V_27"   '　女月数
        strSQL &= ", tb1.V_28  As tb1_V_28"   '　不明月数
        strSQL &= ", tb1.V_36  As tb1_V_36"   '期中定年到達者数（計）
        strSQL &= ", tb1.V_37  As tb1_V_37"   '　男月数
        strSQL &= ", tb1.V_38  As tb1_V_38"   '　女月数
        strSQL &= ", tb1.V_39  As tb1_V_39"   '　不明月数
        strSQL &= ", tb1.V_47  As tb1_V_47"   '期中長期脱退者数（計）
        strSQL &= ", tb1.V_48  As tb1_V_48"   '　男月数
        strSQL &= ", tb1.V_49  As tb1_V_49"   '　女月数
        strSQL &= ", tb1.V_50  As tb1_V_50"   '　不明月数
        strSQL &= ", tb1.V_301 As tb1_V_301"  '　期中地方裁量脱退者
        strSQL &= ", tb1.V_302 As tb1_V_302"  '　　　　男計
        strSQL &= ", tb1.V_303 As tb1_V_303"  '　　　　女計
        strSQL &= ", tb1.V_305 As tb1_V_305"  '加入員期末現在数
        strSQL &= ", tb1.V_91  As tb1_V_91"   '加入員期末現在数のうち有職者数（計）
        strSQL &= ", tb1.V_92  As tb1_V_92"   '　男月数
        strSQL &= ", tb1.V_93  As tb1_V_93"   '　女月数
        strSQL &= ", tb1.V_94  As tb1_V_94"   '　不明月数
        strSQL &= ", tb1.V_12  As tb1_V_12"   '期中死亡者数（再掲）
        strSQL &= ", tb1.V_23  As tb1_V_23"   '期中中途脱退者数（再掲）
        strSQL &= ", tb1.V_34  As tb1_V_34"   '期中定年到達者数（再掲）
        strSQL &= ", tb1.V_45  As tb1_V_45"   '期中長期脱退者数（再掲）
        strSQL &= ", tb1.V_300 As tb1_V_300"  '期中地方裁量脱退者
        strSQL &= ", tb1.V_89  As tb1_V_89"   '加入員期末現在数のうち有職者数（再掲）

        strSQL &= " FROM 別表V年 As tb1 "

        ' The year is quoted, with embedded single quotes doubled. The two numeric keys are
        ' concatenated as integers, and 区分=3 limits the query to the third kind of record.
        strSQL &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") _
                & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                & " AND tb1.区分=3 "

        別VCHK年53 = False
        Try
            ' If ExecuteSql2 does not return an OdbcDataReader, the CType fails and the error is
            ' wrapped by the Catch below.
            dr = CType(Me.dbj.ExecuteSql2(strSQL), OdbcDataReader)
            If dr.HasRows = True Then
                ' Each row is handled on its own. DenDate is re-parsed from NENDO through a
                ' yyyy/MM/dd round trip, so only the date part is kept.
                Do While dr.Read = True
                    ' 年度を取得
                    DenDate = DateTime.Parse(DateTime.Parse(CType(dr.Item("tb1_NENDO"), String)).ToString("yyyy/MM/dd"))

                    ' OUTCNT is raised before the ReDim so that the new column index exists. ReDim
                    ' Preserve can only grow the last dimension, so the first dimension stays 0 to
                    ' 400 and earlier columns keep their contents.
                    OUTCNT += 1
                    ReDim Preserve ERRCHK(400, OUTCNT)   'CHK16' 'CHK16'

                    ' Slots 0, 2 and 3 identify the record, while slots 4 and 5 carry the table
                    ' label and the kind number.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(CType(dr.Item("tb1_NENDO"), String)).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = CStr(CType(dr.Item("tb1_TCD"), String))
                    ERRCHK(3, OUTCNT) = CStr(CType(dr.Item("tb1_HCD"), String))
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（３）"
                    ERRCHK(5, OUTCNT) = CStr(3)

                    '第14項
                    ERRCHK(7, OUTCNT) = "EV03002"
                    ' The column values are Objects, so the additions and comparisons are
                    ' late-bound. For example, V_14=10 with parts 4, 5 and 1 shows 10 and 10 and
                    ' gives ○. The "#,0" format groups thousands, so 1234 becomes "1,234".
                    ERRCHK(71, OUTCNT) = Val(dr.Item("tb1_V_14")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(dr.Item("tb1_V_15") + dr.Item("tb1_V_16") + dr.Item("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dr.Item("tb1_V_14") = dr.Item("tb1_V_15") + dr.Item("tb1_V_16") + dr.Item("tb1_V_17"), "○", "×")


                    '第25項
                    ERRCHK(8, OUTCNT) = "EV03003"
                    ERRCHK(72, OUTCNT) = Val(dr.Item("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dr.Item("tb1_V_26") + dr.Item("tb1_V_27") + dr.Item("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dr.Item("tb1_V_25") = dr.Item("tb1_V_26") + dr.Item("tb1_V_27") + dr.Item("tb1_V_28"), "○", "×")


                    '第36項
                    ERRCHK(9, OUTCNT) = "EV03004"
                    ERRCHK(73, OUTCNT) = Val(dr.Item("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dr.Item("tb1_V_37") + dr.Item("tb1_V_38") + dr.Item("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dr.Item("tb1_V_36") = dr.Item("tb1_V_37") + dr.Item("tb1_V_38") + dr.Item("tb1_V_39"), "○", "×")


                    '第47項
                    ERRCHK(10, OUTCNT) = "EV03005"
                    ERRCHK(74, OUTCNT) = Val(dr.Item("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dr.Item("tb1_V_48") + dr.Item("tb1_V_49") + dr.Item("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dr.Item("tb1_V_47") = dr.Item("tb1_V_48") + dr.Item("tb1_V_49") + dr.Item("tb1_V_50"), "○", "×")


                    ERRCHK(11, OUTCNT) = "EV03006"
                    ERRCHK(75, OUTCNT) = Val(dr.Item("tb1_V_301")).ToString("#,0")
                    ' In this sum check the three addends are V_302, V_303 and V_305, compared
                    ' against V_301.
                    ERRCHK(139, OUTCNT) = Val(dr.Item("tb1_V_302") + dr.Item("tb1_V_303") + dr.Item("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dr.Item("tb1_V_301") = dr.Item("tb1_V_302") + dr.Item("tb1_V_303") + dr.Item("tb1_V_305"), "○", "×")


                    '第91項
                    ERRCHK(14, OUTCNT) = "EV03009"
                    ERRCHK(78, OUTCNT) = Val(dr.Item("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dr.Item("tb1_V_92") + dr.Item("tb1_V_93") + dr.Item("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dr.Item("tb1_V_91") = dr.Item("tb1_V_92") + dr.Item("tb1_V_93") + dr.Item("tb1_V_94"), "○", "×")


                    '15項1年以上1年未満 >=14項*0.7
                    ERRCHK(18, OUTCNT) = "EV03013"
                    ERRCHK(82, OUTCNT) = Val(dr.Item("tb1_V_15")).ToString("#,0")
                    ' The bound is the total times 0.7, turned into a string, parsed as Decimal
                    ' and truncated toward zero. With V_14=15 this gives 10.5, which truncates to
                    ' 10. A V_15 of 10 then passes and 9 fails.
                    ERRCHK(146, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_14") * 0.7))).ToString("#,0")

                    ' The comparison uses the same truncated bound that is shown in slot 146, so
                    ' the displayed figure and the verdict agree.
                    ERRCHK(210, OUTCNT) = If(dr.Item("tb1_V_15") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_14") * 0.7))), "○", "×")


                    ' 第26項1年以上1年未満 >=25項*0.7
                    ERRCHK(19, OUTCNT) = "EV03014"
                    ERRCHK(83, OUTCNT) = Val(dr.Item("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_25") * 0.7))).ToString("#,0")

                    ERRCHK(211, OUTCNT) = If(dr.Item("tb1_V_26") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_25") * 0.7))), "○", "×")


                    ' 第37項1年以上1年未満 >=36項*0.7
                    ERRCHK(20, OUTCNT) = "EV03015"
                    ERRCHK(84, OUTCNT) = Val(dr.Item("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_36") * 0.7))).ToString("#,0")

                    ERRCHK(212, OUTCNT) = If(dr.Item("tb1_V_37") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_36") * 0.7))), "○", "×")


                    '第48項1年以上1年未満 >=47項*0.7
                    ERRCHK(21, OUTCNT) = "EV03016"
                    ERRCHK(85, OUTCNT) = Val(dr.Item("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_47") * 0.7))).ToString("#,0")

                    ERRCHK(213, OUTCNT) = If(dr.Item("tb1_V_48") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_47") * 0.7))), "○", "×")


                    '第302項
                    ERRCHK(22, OUTCNT) = "EV03017"
                    ERRCHK(86, OUTCNT) = Val(dr.Item("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_301") * 0.7))).ToString("#,0")

                    ' Same 70% rule, here comparing V_302 against V_301.
                    ERRCHK(214, OUTCNT) = If(dr.Item("tb1_V_302") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_301") * 0.7))), "○", "×")


                    ERRCHK(25, OUTCNT) = "EV03020"
                    ERRCHK(89, OUTCNT) = Val(dr.Item("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_91") * 0.7))).ToString("#,0")

                    ' Same 70% rule, here comparing V_92 against V_91.
                    ERRCHK(217, OUTCNT) = If(dr.Item("tb1_V_92") >= Truncate(Decimal.Parse(CStr(dr.Item("tb1_V_91") * 0.7))), "○", "×")


                    '12項0年以上1年未満 <=16項
                    ERRCHK(43, OUTCNT) = "EV03038"
                    ERRCHK(107, OUTCNT) = Val(dr.Item("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(dr.Item("tb1_V_16")).ToString("#,0")

                    ' A restated count passes when it is at most the compared column. Equal values
                    ' give ○.
                    ERRCHK(235, OUTCNT) = If(dr.Item("tb1_V_12") <= dr.Item("tb1_V_16"), "○", "×")


                    '23項0年以上1年未満 <=27項
                    ERRCHK(44, OUTCNT) = "EV03039"
                    ERRCHK(108, OUTCNT) = Val(dr.Item("tb1_V_23")).ToString("#,0")

                    ERRCHK(172, OUTCNT) = Val(dr.Item("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(dr.Item("tb1_V_23") <= dr.Item("tb1_V_27"), "○", "×")


                    '34項0年以上1年未満 <=38項
                    ERRCHK(45, OUTCNT) = "EV03040"
                    ERRCHK(109, OUTCNT) = Val(dr.Item("tb1_V_34")).ToString("#,0")

                    ERRCHK(173, OUTCNT) = Val(dr.Item("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(dr.Item("tb1_V_34") <= dr.Item("tb1_V_38"), "○", "×")


                    '45項(平成２３年１月１日以後開始年度) 5年以上5年未満 <=49項
                    '45項(平成２３年1月1日より前の開始年度) 5年以上5年未満　= 49項
                    ERRCHK(46, OUTCNT) = "EV03041"
                    ERRCHK(110, OUTCNT) = Val(dr.Item("tb1_V_45")).ToString("#,0")

                    ERRCHK(174, OUTCNT) = Val(dr.Item("tb1_V_49")).ToString("#,0")
                    ' The two strings are both eight fixed-width digits, so comparing them as text
                    ' orders them by date. For example, "20101231" sorts before "20110101" and
                    ' therefore gets the equality rule.
                    If DenDate.ToString("yyyyMMdd") >= "20110101" Then
                        ERRCHK(238, OUTCNT) = If(dr.Item("tb1_V_45") <= dr.Item("tb1_V_49"), "○", "×")
                    Else
                        ERRCHK(238, OUTCNT) = If(dr.Item("tb1_V_45") = dr.Item("tb1_V_49"), "○", "×")
                    End If

                    ERRCHK(47, OUTCNT) = "EV03042"
                    ERRCHK(111, OUTCNT) = Val(dr.Item("tb1_V_300")).ToString("#,0")

                    ERRCHK(175, OUTCNT) = Val(dr.Item("tb1_V_303")).ToString("#,0")
                    ' Same at-most rule, comparing V_300 with V_303.
                    ERRCHK(239, OUTCNT) = If(dr.Item("tb1_V_300") <= dr.Item("tb1_V_303"), "○", "×")


                    ERRCHK(50, OUTCNT) = "EV03045"
                    ERRCHK(114, OUTCNT) = Val(dr.Item("tb1_V_89")).ToString("#,0")

                    ERRCHK(178, OUTCNT) = Val(dr.Item("tb1_V_93")).ToString("#,0")
                    ' Same at-most rule, comparing V_89 with V_93.
                    ERRCHK(242, OUTCNT) = If(dr.Item("tb1_V_89") <= dr.Item("tb1_V_93"), "○", "×")


                Loop
            End If
            ' The reader is cleared after disposal so that the Finally block does not dispose it a
            ' second time. The Finally block still releases it if a row throws part way through.
            dr.Dispose()
            dr = Nothing

            別VCHK年53 = True

        Catch ex As Exception

            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("別VCHK年53 " + ex.Message, ex)
        Finally
            If IsNothing(dr) = False Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
