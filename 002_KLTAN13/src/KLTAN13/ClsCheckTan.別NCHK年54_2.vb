' Runs a check of 別表N年 rows matching one year, prefecture number and insurer number with 区分 = 4,
' and appends one result column per row to the shared ERRCHK array, advancing the shared OUTCNT
' counter. Each check writes a code string into a slot k, the left-hand value into k+64, the
' compared value into k+128 and a ○ or × verdict into k+192. The first kind of check tests that a
' total field equals the sum of its three sub-fields. The second tests that a part is at least 43%
' of its total, truncated to a whole number. The function either returns True or throws, with the
' method name prefixed to the message.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class ClsCheckTan
    '届出ファイルから読込んだデータ

    '別NCHK年54_2
    Public Function 別NCHK年54_2(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Set to True only after every row has been processed.
        Dim 戻り値 As Boolean
        ' Kept outside the Try so the Finally block can dispose it if reading fails partway.
        Dim dbreader As OdbcDataReader = Nothing
        Dim sql As String = ""

        'The SQL statement
        sql = "SELECT "
        ' Each column gets a tb1_ alias, and the loop below reads values back by those aliases, so
        ' renaming one here means renaming its reads too.
        sql += " tb1.NENDO  As tb1_NENDO"
        sql += ", tb1.TCD   As tb1_TCD"
        sql += ", tb1.HCD   As tb1_HCD"
        sql += ", tb1.N_12  As tb1_N_12"
        sql += ", tb1.N_13  As tb1_N_13"
        sql += ", tb1.N_14  As tb1_N_14"
        sql += ", tb1.N_15  As tb1_N_15"
        sql += ", tb1.N_22  As tb1_N_22"
        sql += ", tb1.N_23  As tb1_N_23"
        sql += ", tb1.N_24  As tb1_N_24"
        sql += ", tb1.N_25  As tb1_N_25"
        sql += ", tb1.N_32  As tb1_N_32"
        sql += ", tb1.N_33  As tb1_N_33"
        sql += ", tb1.N_34  As tb1_N_34"
        sql += ", tb1.N_35  As tb1_N_35"
        sql += ", tb1.N_42  As tb1_N_42"
        sql += ", tb1.N_43  As tb1_N_43"
        sql += ", tb1.N_44  As tb1_N_44"
        sql += ", tb1.N_45  As tb1_N_45"
        ' The N_102 to N_105 group is selected between the N_4x and N_6x groups, and it is checked
        ' in that same position below.
        sql += ", tb1.N_102 As tb1_N_102"
        sql += ", tb1.N_103 As tb1_N_103"
        sql += ", tb1.N_104 As tb1_N_104"
        sql += ", tb1.N_105 As tb1_N_105"
        sql += ", tb1.N_62  As tb1_N_62"
        sql += ", tb1.N_63  As tb1_N_63"
        sql += ", tb1.N_64  As tb1_N_64"
        sql += ", tb1.N_65  As tb1_N_65"
        sql += ", tb1.N_82  As tb1_N_82"
        sql += ", tb1.N_83  As tb1_N_83"
        sql += ", tb1.N_84  As tb1_N_84"
        sql += ", tb1.N_85  As tb1_N_85"
        sql += ", tb1.N_112 As tb1_N_112"
        sql += ", tb1.N_113 As tb1_N_113"
        sql += ", tb1.N_114 As tb1_N_114"
        sql += ", tb1.N_115 As tb1_N_115"
        sql += ", tb1.N_53  As tb1_N_53"
        sql += ", tb1.N_52  As tb1_N_52"
        ' N_52 and N_53 appear only in the 43% checks, not in any sum check.
        sql += " FROM 別表N年 As tb1 "
        ' The year is embedded as a quoted string with single quotes doubled. The two numbers are
        ' embedded unquoted through ToString, so they need no escaping.
        sql += " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " AND tb1.区分=4 "

        戻り値 = False
        ' Any failure inside, including a conversion error on a field value, ends up in the Catch
        ' and is rethrown.
        Try

            ' The reader must be read forward only, one row at a time, which is why each row's
            ' results are written inside the loop.
            dbreader = dbj.ExecuteSql2(sql)

            ' When nothing matches, nothing is appended, OUTCNT stays unchanged and the function
            ' still returns True.
            If dbreader.HasRows = True Then
                ' Several matching rows each get their own ERRCHK column.
                Do While dbreader.Read = True
                    '法人のデータ
                    Dim W_年度 As Date = dbreader.Item("tb1_NENDO")

                    'データ存在
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only grow the last dimension, so results are stored
                    ' column-wise and the first bound stays 400. OUTCNT is incremented before use,
                    ' so each row fills the index one past the previous count.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    'エラーリストよりもってきて
                    ERRCHK(0, OUTCNT) = DateTime.Parse(dbreader.Item("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ' Slots 2 and 3 hold the prefecture and insurer keys as read from the row.
                    ERRCHK(2, OUTCNT) = dbreader.Item("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dbreader.Item("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（４）"
                    ' Slots 1 and 6 are not written by this method.
                    ERRCHK(5, OUTCNT) = 9
                    ERRCHK(7, OUTCNT) = "EN04002"
                    ' Val followed by "#,0" gives display text with thousands separators, so
                    ' 1234567 becomes 1,234,567.
                    ERRCHK(71, OUTCNT) = Val(dbreader.Item("tb1_N_12")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(dbreader.Item("tb1_N_13") + dbreader.Item("tb1_N_14") + dbreader.Item("tb1_N_15")).ToString("#,0")
                    ' For example, with N_12 = 1000 and sub-fields 400, 300 and 300, the sum is
                    ' 1000, so the result is ○. If N_15 were 299, the result would be ×.
                    ERRCHK(199, OUTCNT) = If(dbreader.Item("tb1_N_12") = (dbreader.Item("tb1_N_13") + dbreader.Item("tb1_N_14") + dbreader.Item("tb1_N_15")), "○", "×")
                    ERRCHK(8, OUTCNT) = "EN04003"
                    ERRCHK(72, OUTCNT) = Val(dbreader.Item("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dbreader.Item("tb1_N_23") + dbreader.Item("tb1_N_24") + dbreader.Item("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dbreader.Item("tb1_N_22") = (dbreader.Item("tb1_N_23") + dbreader.Item("tb1_N_24") + dbreader.Item("tb1_N_25")), "○", "×")
                    ERRCHK(9, OUTCNT) = "EN04004"
                    ERRCHK(73, OUTCNT) = Val(dbreader.Item("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dbreader.Item("tb1_N_33") + dbreader.Item("tb1_N_34") + dbreader.Item("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dbreader.Item("tb1_N_32") = (dbreader.Item("tb1_N_33") + dbreader.Item("tb1_N_34") + dbreader.Item("tb1_N_35")), "○", "×")
                    ERRCHK(10, OUTCNT) = "EN04005"
                    ERRCHK(74, OUTCNT) = Val(dbreader.Item("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dbreader.Item("tb1_N_43") + dbreader.Item("tb1_N_44") + dbreader.Item("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dbreader.Item("tb1_N_42") = (dbreader.Item("tb1_N_43") + dbreader.Item("tb1_N_44") + dbreader.Item("tb1_N_45")), "○", "×")
                    ERRCHK(11, OUTCNT) = "EN04006"
                    ERRCHK(75, OUTCNT) = Val(dbreader.Item("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dbreader.Item("tb1_N_103") + dbreader.Item("tb1_N_104") + dbreader.Item("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dbreader.Item("tb1_N_102") = (dbreader.Item("tb1_N_103") + dbreader.Item("tb1_N_104") + dbreader.Item("tb1_N_105")), "○", "×")
                    ' Code EN04007 and slots 12, 76, 140 and 204 are skipped, so those entries
                    ' keep whatever they held after the ReDim.
                    ERRCHK(13, OUTCNT) = "EN04008"
                    ERRCHK(77, OUTCNT) = Val(dbreader.Item("tb1_N_62")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(dbreader.Item("tb1_N_63") + dbreader.Item("tb1_N_64") + dbreader.Item("tb1_N_65")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(dbreader.Item("tb1_N_62") = (dbreader.Item("tb1_N_63") + dbreader.Item("tb1_N_64") + dbreader.Item("tb1_N_65")), "○", "×")
                    ERRCHK(14, OUTCNT) = "EN04009"
                    ERRCHK(78, OUTCNT) = Val(dbreader.Item("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dbreader.Item("tb1_N_83") + dbreader.Item("tb1_N_84") + dbreader.Item("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dbreader.Item("tb1_N_82") = (dbreader.Item("tb1_N_83") + dbreader.Item("tb1_N_84") + dbreader.Item("tb1_N_85")), "○", "×")
                    ERRCHK(15, OUTCNT) = "EN04010"
                    ERRCHK(79, OUTCNT) = Val(dbreader.Item("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(dbreader.Item("tb1_N_113") + dbreader.Item("tb1_N_114") + dbreader.Item("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(dbreader.Item("tb1_N_112") = (dbreader.Item("tb1_N_113") + dbreader.Item("tb1_N_114") + dbreader.Item("tb1_N_115")), "○", "×")
                    ' From here on, each check compares a part against 43% of its total. The
                    ' product is converted to Decimal and then truncated, not rounded.
                    ERRCHK(27, OUTCNT) = "EN04122"
                    ERRCHK(91, OUTCNT) = Val(dbreader.Item("tb1_N_13")).ToString("#,0")
                    ' For example, with N_12 = 1001, the product 430.43 truncates to 430, so an
                    ' N_13 of 430 gives ○ and 429 gives ×.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_12") * 0.43)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dbreader.Item("tb1_N_13") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_12") * 0.43)), "○", "×")
                    ERRCHK(28, OUTCNT) = "EN04123"
                    ERRCHK(92, OUTCNT) = Val(dbreader.Item("tb1_N_23")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_22") * 0.43)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dbreader.Item("tb1_N_23") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_22") * 0.43)), "○", "×")
                    ERRCHK(29, OUTCNT) = "EN04124"
                    ERRCHK(93, OUTCNT) = Val(dbreader.Item("tb1_N_33")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_32") * 0.43)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dbreader.Item("tb1_N_33") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_32") * 0.43)), "○", "×")
                    ERRCHK(30, OUTCNT) = "EN04125"
                    ERRCHK(94, OUTCNT) = Val(dbreader.Item("tb1_N_43")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_42") * 0.43)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dbreader.Item("tb1_N_43") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_42") * 0.43)), "○", "×")
                    ERRCHK(31, OUTCNT) = "EN04126"
                    ERRCHK(95, OUTCNT) = Val(dbreader.Item("tb1_N_103")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_102") * 0.43)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dbreader.Item("tb1_N_103") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_102") * 0.43)), "○", "×")
                    ERRCHK(32, OUTCNT) = "EN04127"
                    ' This pairing compares N_53 against N_52, unlike the neighbouring checks,
                    ' which use the N_x3 field against the N_x2 field of the same group.
                    ERRCHK(96, OUTCNT) = Val(dbreader.Item("tb1_N_53")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_52") * 0.43)).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(dbreader.Item("tb1_N_53") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_52") * 0.43)), "○", "×")
                    ERRCHK(33, OUTCNT) = "EN04128"
                    ERRCHK(97, OUTCNT) = Val(dbreader.Item("tb1_N_63")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_62") * 0.43)).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(dbreader.Item("tb1_N_63") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_62") * 0.43)), "○", "×")
                    ' Codes EN04129 and EN04130 are not produced, so slots 34 and 35 and their
                    ' +64, +128 and +192 counterparts stay unwritten.
                    ERRCHK(36, OUTCNT) = "EN04131"
                    ERRCHK(100, OUTCNT) = Val(dbreader.Item("tb1_N_83")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_82") * 0.43)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dbreader.Item("tb1_N_83") >= Math.Truncate(Decimal.Parse(dbreader.Item("tb1_N_82") * 0.43)), "○", "×")
                Loop
            End If

            ' The reader is cleared after disposal so the Finally block does not dispose it a
            ' second time on the success path.
            dbreader.Dispose()
            dbreader = Nothing

            戻り値 = True
        Catch ex As Exception
            ' The inner exception is kept, and the method name is put before the message so the
            ' caller can tell which check failed.
            Throw New Exception("別NCHK年54_2" & " " & ex.Message, ex)
        Finally
            ' This is reached after an exception, when the reader was opened but not yet released
            ' by the success path.
            If dbreader IsNot Nothing Then
                dbreader.Dispose()
            End If
        End Try

        ' This can only be True, because every failure path throws instead of returning.
        Return 戻り値
    End Function

End Class
End Namespace
