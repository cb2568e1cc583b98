' Checks the 別表N年 rows for one year, prefecture code and insurer code with 区分=3, and writes each
' row's results into the shared ERRCHK grid. The method builds one SELECT, reads rows through
' dbj.ExecuteSql2, raises the shared OUTCNT counter and widens ERRCHK by one column per row. It
' then fills fixed row slots of that column with an error ID, the values shown and a ○/× result.
' Each check uses four slots: the ID in row n, the first value in n+64, the second value in n+128
' and the result in n+192 (for example 7, 71, 135 and 199).
Imports System.Data.Odbc
Imports System.Net.NetworkInformation
Imports System.Security.Principal

Namespace KLTAN13
Partial Public Class ClsCheckTan


    ''' <summary>
    ''' The year is quoted as text in the SQL, and both codes are inserted as integer literals. A
    ''' normal return always gives True. Any failure is rethrown rather than returning False.
    ''' </summary>
    Public Function 別NCHK年53_2(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""

        'SQL
        SQL = "SELECT "
        SQL += " tb1.NENDO  As tb1_NENDO"
        SQL += ", tb1.TCD   As tb1_TCD"
        SQL += ", tb1.HCD   As tb1_HCD"
        SQL += ", tb1.N_12  As tb1_N_12"
        SQL += ", tb1.N_13  As tb1_N_13"
        SQL += ", tb1.N_14  As tb1_N_14"
        SQL += ", tb1.N_15  As tb1_N_15"
        SQL += ", tb1.N_22  As tb1_N_22"
        SQL += ", tb1.N_23  As tb1_N_23"
        SQL += ", tb1.N_24  As tb1_N_24"
        SQL += ", tb1.N_25  As tb1_N_25"
        SQL += ", tb1.N_32  As tb1_N_32"
        SQL += ", tb1.N_33  As tb1_N_33"
        SQL += ", tb1.N_34  As tb1_N_34"
        SQL += ", tb1.N_35  As tb1_N_35"
        SQL += ", tb1.N_42  As tb1_N_42"
        SQL += ", tb1.N_43  As tb1_N_43"
        SQL += ", tb1.N_44  As tb1_N_44"
        SQL += ", tb1.N_45  As tb1_N_45"
        SQL += ", tb1.N_102 As tb1_N_102"
        SQL += ", tb1.N_103 As tb1_N_103"
        SQL += ", tb1.N_104 As tb1_N_104"
        SQL += ", tb1.N_105 As tb1_N_105"
        SQL += ", tb1.N_82  As tb1_N_82"
        SQL += ", tb1.N_83  As tb1_N_83"
        SQL += ", tb1.N_84  As tb1_N_84"
        SQL += ", tb1.N_85  As tb1_N_85"
        SQL += ", tb1.N_112 As tb1_N_112"
        SQL += ", tb1.N_113 As tb1_N_113"
        SQL += ", tb1.N_114 As tb1_N_114"
        SQL += ", tb1.N_115 As tb1_N_115"
        SQL += " FROM 別表N年 As tb1 "
        ' Doubling single quotes keeps the year inside its string literal. Only rows whose 区分 is 3
        ' are checked.
        SQL = SQL & " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " AND tb1.区分=3 "


        別NCHK年53_2 = False

        Try

            '------------------------------------------------------------
            '  テーブル参照（別表N年）
            '------------------------------------------------------------
            dr = dbj.ExecuteSql2(SQL)
            ' If no rows match, OUTCNT and ERRCHK stay unchanged and the method still returns
            ' True.
            If dr.HasRows = True Then
                Do While dr.Read
                    'データセット
                    Dim gｸｫﾝｲｬｰREC_tb1_NENDO As Date = dr("tb1_NENDO") 'データ年度

                    '■■■エラーチェックロジック■■■
                    '取得されたレコードデータよりチェック。
                    '記述部（カウントアップ＆チェック結果出力）
                    OUTCNT += 1
                    ' ReDim Preserve may only change the last dimension, so the 401 slot rows stay
                    ' fixed and each record adds one column. OUTCNT is incremented first so that
                    ' the column written next exists.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' NENDO is parsed as a date and shown as yyyy/MM/dd. A value that cannot be
                    ' parsed throws, and the exception is wrapped below.
                    ERRCHK(0, OUTCNT) = Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd") '年度
                    ERRCHK(2, OUTCNT) = dr("tb1_TCD") '都道府県番号
                    ERRCHK(3, OUTCNT) = dr("tb1_HCD") '保険者番号
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（３）" 'ワークシート名
                    ERRCHK(5, OUTCNT) = 8 'ワークシートNo

                    'エラー内容
                    'チェックの際に参照するテーブル項目データ

                    ERRCHK(7, OUTCNT) = "EN03002" 'エラーID
                    ' These sum checks need the first item to equal the sum of the next three. For
                    ' example, N_12=100 with 40+30+30 gives ○, but 40+30+20=90 gives ×. The "#,0"
                    ' format adds thousands separators, so 1234567 is shown as 1,234,567.
                    ERRCHK(71, OUTCNT) = Val(dr("tb1_N_12")).ToString("#,0") ' 12
                    ERRCHK(135, OUTCNT) = Val(dr("tb1_N_13") + dr("tb1_N_14") + dr("tb1_N_15")).ToString("#,0") ' 13+14+15
                    ERRCHK(199, OUTCNT) = If(dr("tb1_N_12") = dr("tb1_N_13") + dr("tb1_N_14") + dr("tb1_N_15"), "○", "×") ' 結果
                    ERRCHK(8, OUTCNT) = "EN03003" 'エラーID
                    ERRCHK(72, OUTCNT) = Val(dr("tb1_N_22")).ToString("#,0") ' 22
                    ERRCHK(136, OUTCNT) = Val(dr("tb1_N_23") + dr("tb1_N_24") + dr("tb1_N_25")).ToString("#,0") ' 23+24+25
                    ERRCHK(200, OUTCNT) = If(dr("tb1_N_22") = dr("tb1_N_23") + dr("tb1_N_24") + dr("tb1_N_25"), "○", "×") ' 結果
                    ERRCHK(9, OUTCNT) = "EN03004" 'エラーID
                    ERRCHK(73, OUTCNT) = Val(dr("tb1_N_32")).ToString("#,0") ' 32
                    ERRCHK(137, OUTCNT) = Val(dr("tb1_N_33") + dr("tb1_N_34") + dr("tb1_N_35")).ToString("#,0") ' 33+34+35
                    ERRCHK(201, OUTCNT) = If(dr("tb1_N_32") = dr("tb1_N_33") + dr("tb1_N_34") + dr("tb1_N_35"), "○", "×") ' 結果
                    ERRCHK(10, OUTCNT) = "EN03005" 'エラーID
                    ERRCHK(74, OUTCNT) = Val(dr("tb1_N_42")).ToString("#,0") ' 42
                    ERRCHK(138, OUTCNT) = Val(dr("tb1_N_43") + dr("tb1_N_44") + dr("tb1_N_45")).ToString("#,0") ' 43+44+45
                    ERRCHK(202, OUTCNT) = If(dr("tb1_N_42") = dr("tb1_N_43") + dr("tb1_N_44") + dr("tb1_N_45"), "○", "×") ' 結果
                    ERRCHK(11, OUTCNT) = "EN03006" 'エラーID
                    ERRCHK(75, OUTCNT) = Val(dr("tb1_N_102")).ToString("#,0") ' 102
                    ERRCHK(139, OUTCNT) = Val(dr("tb1_N_103") + dr("tb1_N_104") + dr("tb1_N_105")).ToString("#,0") ' 103+104+105
                    ERRCHK(203, OUTCNT) = If(dr("tb1_N_102") = dr("tb1_N_103") + dr("tb1_N_104") + dr("tb1_N_105"), "○", "×") ' 結果
                    ' The slot row follows the ID's last digits, so EN03002 maps to row 7 and
                    ' EN03009 to row 14. Rows 12 and 13 and their offset partners are therefore
                    ' not written here.
                    ERRCHK(14, OUTCNT) = "EN03009" 'エラーID
                    ERRCHK(78, OUTCNT) = Val(dr("tb1_N_82")).ToString("#,0") ' 82
                    ERRCHK(142, OUTCNT) = Val(dr("tb1_N_83") + dr("tb1_N_84") + dr("tb1_N_85")).ToString("#,0") ' 83+84+85
                    ERRCHK(206, OUTCNT) = If(dr("tb1_N_82") = dr("tb1_N_83") + dr("tb1_N_84") + dr("tb1_N_85"), "○", "×") ' 結果
                    ERRCHK(15, OUTCNT) = "EN03010" 'エラーID
                    ERRCHK(79, OUTCNT) = Val(dr("tb1_N_112")).ToString("#,0") ' 112
                    ERRCHK(143, OUTCNT) = Val(dr("tb1_N_113") + dr("tb1_N_114") + dr("tb1_N_115")).ToString("#,0") ' 113+114+115
                    ERRCHK(207, OUTCNT) = If(dr("tb1_N_112") = dr("tb1_N_113") + dr("tb1_N_114") + dr("tb1_N_115"), "○", "×") ' 結果
                    ' From here the row is the ID number minus 95, so EN03122 maps to row 27 and
                    ' EN03131 to row 36. Rows 32–35 are skipped.
                    ERRCHK(27, OUTCNT) = "EN03122" 'エラーID
                    ERRCHK(91, OUTCNT) = Val(dr("tb1_N_13")).ToString("#,0") ' N13
                    ' The threshold is N_12 × 0.43 truncated toward zero. For example, 1000 gives
                    ' 430 and 999 gives 429.57, which becomes 429.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_12") * 0.43)).ToString("#,0") ' N12 X 0.43
                    ' The check passes when N_13 is at least the truncated threshold. With
                    ' N_12=1000, N_13=430 gives ○ and 429 gives ×.
                    ERRCHK(219, OUTCNT) = If(dr("tb1_N_13") >= Math.Truncate(Decimal.Parse(dr("tb1_N_12") * 0.43)), "○", "×") ' N13>=N12 X 0.43
                    ERRCHK(28, OUTCNT) = "EN03123" 'エラーID
                    ERRCHK(92, OUTCNT) = Val(dr("tb1_N_23")).ToString("#,0") ' N23
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_22") * 0.43)).ToString("#,0") ' N22 X 0.43
                    ERRCHK(220, OUTCNT) = If(dr("tb1_N_23") >= Math.Truncate(Decimal.Parse(dr("tb1_N_22") * 0.43)), "○", "×") ' N23>=N22 X 0.43
                    ERRCHK(29, OUTCNT) = "EN03124" 'エラーID
                    ERRCHK(93, OUTCNT) = Val(dr("tb1_N_33")).ToString("#,0") ' N33
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_32") * 0.43)).ToString("#,0") ' N32 X 0.43
                    ERRCHK(221, OUTCNT) = If(dr("tb1_N_33") >= Math.Truncate(Decimal.Parse(dr("tb1_N_32") * 0.43)), "○", "×") ' N33>=N32 X 0.43
                    ERRCHK(30, OUTCNT) = "EN03125" 'エラーID
                    ERRCHK(94, OUTCNT) = Val(dr("tb1_N_43")).ToString("#,0") ' N43
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_42") * 0.43)).ToString("#,0") ' N42 X 0.43
                    ERRCHK(222, OUTCNT) = If(dr("tb1_N_43") >= Math.Truncate(Decimal.Parse(dr("tb1_N_42") * 0.43)), "○", "×") ' N43>=N42 X 0.43
                    ERRCHK(31, OUTCNT) = "EN03126" 'エラーID
                    ERRCHK(95, OUTCNT) = Val(dr("tb1_N_103")).ToString("#,0") ' N103
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_102") * 0.43)).ToString("#,0") ' N102 X 0.43
                    ERRCHK(223, OUTCNT) = If(dr("tb1_N_103") >= Math.Truncate(Decimal.Parse(dr("tb1_N_102") * 0.43)), "○", "×") ' N103>=N102 X 0.43
                    ERRCHK(36, OUTCNT) = "EN03131" 'エラーID
                    ERRCHK(100, OUTCNT) = Val(dr("tb1_N_83")).ToString("#,0") ' N83
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_N_82") * 0.43)).ToString("#,0") ' N82 X 0.43
                    ERRCHK(228, OUTCNT) = If(dr("tb1_N_83") >= Math.Truncate(Decimal.Parse(dr("tb1_N_82") * 0.43)), "○", "×") ' N83>=N82 X 0.43


                Loop
            End If
            ' Setting dr to Nothing after disposal stops the Finally block from disposing it a
            ' second time.
            dr.Dispose()
            dr = Nothing

            別NCHK年53_2 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("別NCHK年53_2 " & ex.Message, ex)
        Finally
            ' This covers a failure after the reader was opened but before the normal dispose was
            ' reached.
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
