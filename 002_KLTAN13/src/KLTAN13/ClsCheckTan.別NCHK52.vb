' Checks the consistency of table 別表N rows with 区分=2 for one month, prefecture code and insurer
' code, and writes the results into the class-level ERRCHK array, one column per row read. Each
' 別表N row is LEFT JOINed to GETUC02 on the same NENDO, TUKI, TCD and HCD, so two GETUC02 values
' take part in the checks. For each row, OUTCNT grows by one and that column gets its header
' fields, then a set of checks. Each check k keeps the same layout: message ID at row k, the value
' shown at k+64, the value it is compared against at k+128, and ○ or × at k+192. The checks are of
' four kinds: a total equals the sum of its three parts, a part is at least a truncated 28% of its
' total, a field equals zero, and a field equals a GETUC02 value.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ' エラーリスト用
    '   ERRCHK(  0,x)   1:年度
    '            (  1,x)   2:月
    '            (  2,x)   3:都道府県CD
    '            (  3,x)   4:保険者CD
    '            (  4,x)   5:シート名


    ''' <summary>
    ''' 別表Ｎ（２）矛盾チェック
    ''' </summary>
    ''' <remarks>別表Ｎ（２）を読み込む</remarks>
    Public Function 別NCHK52(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Reader over the joined result; it is disposed either after the loop or in Finally.
        Dim myDr As OdbcDataReader = Nothing
        ' The query is built up piece by piece in this string before it is run.
        Dim mySQL As String = ""
        ' Loop counter used only to reset the GETUC02 work array for each row.
        Dim cnt As Integer

        ' Each column gets a tb1_ or tb2_ alias, and every later myDr(...) lookup uses these
        ' aliases. A column added here must get an alias in the same form to be readable below.
        mySQL = "SELECT "
        mySQL = mySQL & " tb1.NENDO As tb1_NENDO"
        mySQL = mySQL & ", tb1.TUKI As tb1_TUKI"
        mySQL = mySQL & ", tb1.TCD As tb1_TCD"
        mySQL = mySQL & ", tb1.HCD As tb1_HCD"
        mySQL = mySQL & ", tb1.N_12 As tb1_N_12"
        mySQL = mySQL & ", tb1.N_13 As tb1_N_13"
        mySQL = mySQL & ", tb1.N_14 As tb1_N_14"
        mySQL = mySQL & ", tb1.N_15 As tb1_N_15"
        mySQL = mySQL & ", tb1.N_22 As tb1_N_22"
        mySQL = mySQL & ", tb1.N_23 As tb1_N_23"
        mySQL = mySQL & ", tb1.N_24 As tb1_N_24"
        mySQL = mySQL & ", tb1.N_25 As tb1_N_25"
        mySQL = mySQL & ", tb1.N_32 As tb1_N_32"
        mySQL = mySQL & ", tb1.N_33 As tb1_N_33"
        mySQL = mySQL & ", tb1.N_34 As tb1_N_34"
        mySQL = mySQL & ", tb1.N_35 As tb1_N_35"
        mySQL = mySQL & ", tb1.N_42 As tb1_N_42"
        mySQL = mySQL & ", tb1.N_43 As tb1_N_43"
        mySQL = mySQL & ", tb1.N_44 As tb1_N_44"
        mySQL = mySQL & ", tb1.N_45 As tb1_N_45"
        mySQL = mySQL & ", tb1.N_102 As tb1_N_102"
        mySQL = mySQL & ", tb1.N_103 As tb1_N_103"
        mySQL = mySQL & ", tb1.N_104 As tb1_N_104"
        mySQL = mySQL & ", tb1.N_105 As tb1_N_105"
        mySQL = mySQL & ", tb1.N_82 As tb1_N_82"
        mySQL = mySQL & ", tb1.N_83 As tb1_N_83"
        mySQL = mySQL & ", tb1.N_84 As tb1_N_84"
        mySQL = mySQL & ", tb1.N_85 As tb1_N_85"
        mySQL = mySQL & ", tb1.N_112 As tb1_N_112"
        mySQL = mySQL & ", tb1.N_113 As tb1_N_113"
        mySQL = mySQL & ", tb1.N_114 As tb1_N_114"
        mySQL = mySQL & ", tb1.N_115 As tb1_N_115"
        mySQL = mySQL & ", tb1.N_62A As tb1_N_62A"
        mySQL = mySQL & ", tb1.N_61A As tb1_N_61A"
        mySQL = mySQL & ", tb1.N_111 As tb1_N_111"
        mySQL = mySQL & ", tb1.N_63A As tb1_N_63A"
        mySQL = mySQL & ", tb1.N_64A As tb1_N_64A"
        ' These two GETUC02 columns are the only values used from the joined table, in checks
        ' EN02044 and EN02045.
        mySQL = mySQL & ", tb2.G0C456 As tb2_G0C456"
        mySQL = mySQL & ", tb2.G0C458 As tb2_G0C458"
        mySQL = mySQL & " FROM 別表N As tb1 "
        ' LEFT JOIN keeps 別表N rows that have no GETUC02 match; their tb2_ columns come back NULL
        ' and are later treated as "0".
        mySQL = mySQL & " LEFT JOIN GETUC02 As tb2"
        mySQL = mySQL & " ON(tb2.NENDO=tb1.NENDO AND tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"
        ' The month value has its single quotes doubled before it goes into the literal. The
        ' prefecture and insurer codes are Integers, so they are concatenated without quotes. Only
        ' rows with 区分=2 are read.
        mySQL = mySQL & " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=2 "
        別NCHK52 = False

        ' Every failure in the query or the per-row checks goes to the Catch below and comes back
        ' to the caller as an exception, not as a False result.
        Try
            ' dbj is the class's database helper; its ExecuteSql2 returns the open reader for the
            ' query.
            myDr = dbj.ExecuteSql2(mySQL)

            ' With no matching rows, nothing is added to ERRCHK, OUTCNT stays unchanged, and the
            ' method still returns True.
            If myDr.HasRows Then
                ' Each row read becomes one new column in ERRCHK.
                While myDr.Read
                    Dim wk_nendo As Date = myDr("tb1_NENDO")

                    ' Work array for the GETUC02 values as text; only indexes 0 and 1 are read
                    ' afterwards.
                    Dim DibA(2) As String
                    ' Numeric forms of the two GETUC02 values, compared with N_111 and N_112
                    ' further down.
                    Dim DibAW1, DibAW2 As Decimal

                    ' Reset to "0" for each row, so a row with NULL GETUC02 columns does not keep
                    ' the previous row's values.
                    For cnt = 0 To 2
                        DibA(cnt) = "0"
                    Next
                    If myDr.HasRows Then
                        ' Only non-NULL GETUC02 values replace the "0" default. For example, a row
                        ' with no GETUC02 match keeps "0", and its check then expects N_111 to be
                        ' 0.
                        If Not IsDBNull(myDr("tb2_G0C456")) Then DibA(0) = myDr("tb2_G0C456")
                        If Not IsDBNull(myDr("tb2_G0C458")) Then DibA(1) = myDr("tb2_G0C458")
                    End If
                    ' Val reads the leading numeric part of the text, so "0" or text that does not
                    ' start with a number gives 0.
                    DibAW1 = Val(DibA(0)) + 0
                    DibAW2 = Val(DibA(1)) + 0

                    ' OUTCNT is state outside this method, so these columns come after any already
                    ' written to ERRCHK.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can change only the last dimension, so rows 0 to 400 stay
                    ' fixed and the column count grows to OUTCNT while earlier columns keep their
                    ' values.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    '1: 年度
                    ERRCHK(0, OUTCNT) = DateTime.Parse(myDr("tb1_NENDO")).ToString("yyyy/MM/dd")
                    '2: 月
                    If Not IsDBNull(myDr("tb1_TUKI")) Then
                        ' The month column is parsed as a date and written as yyyy/MM/dd; a NULL
                        ' month is written as an empty string.
                        ERRCHK(1, OUTCNT) = DateTime.Parse(myDr("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ' An empty string keeps the month cell blank instead of failing on a NULL
                        ' value.
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    '3: 都道府県CD
                    ERRCHK(2, OUTCNT) = myDr("tb1_TCD")
                    '4: 保険者CD
                    ERRCHK(3, OUTCNT) = myDr("tb1_HCD")
                    '5: シート表示
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（２）"
                    '6: エラーNo
                    ERRCHK(5, OUTCNT) = 12

                    '7: メッセージID
                    ERRCHK(7, OUTCNT) = "EN02002"
                    'D項目
                    ERRCHK(71, OUTCNT) = Val(myDr("tb1_N_12")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(135, OUTCNT) = Val(myDr("tb1_N_13") + myDr("tb1_N_14") + myDr("tb1_N_15")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(199, OUTCNT) = IIf(myDr("tb1_N_12") = myDr("tb1_N_13") + myDr("tb1_N_14") + myDr("tb1_N_15"), "○", "×")
                    '7: メッセージID
                    ERRCHK(8, OUTCNT) = "EN02003"
                    'D項目
                    ERRCHK(72, OUTCNT) = Val(myDr("tb1_N_22")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(136, OUTCNT) = Val(myDr("tb1_N_23") + myDr("tb1_N_24") + myDr("tb1_N_25")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(200, OUTCNT) = IIf(myDr("tb1_N_22") = myDr("tb1_N_23") + myDr("tb1_N_24") + myDr("tb1_N_25"), "○", "×")
                    '7: メッセージID
                    ERRCHK(9, OUTCNT) = "EN02004"
                    'D項目
                    ERRCHK(73, OUTCNT) = Val(myDr("tb1_N_32")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(137, OUTCNT) = Val(myDr("tb1_N_33") + myDr("tb1_N_34") + myDr("tb1_N_35")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(201, OUTCNT) = IIf(myDr("tb1_N_32") = myDr("tb1_N_33") + myDr("tb1_N_34") + myDr("tb1_N_35"), "○", "×")
                    '7: メッセージID
                    ERRCHK(10, OUTCNT) = "EN02005"
                    'D項目
                    ERRCHK(74, OUTCNT) = Val(myDr("tb1_N_42")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(138, OUTCNT) = Val(myDr("tb1_N_43") + myDr("tb1_N_44") + myDr("tb1_N_45")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(202, OUTCNT) = IIf(myDr("tb1_N_42") = myDr("tb1_N_43") + myDr("tb1_N_44") + myDr("tb1_N_45"), "○", "×")
                    '7: メッセージID
                    ERRCHK(11, OUTCNT) = "EN02006"
                    'D項目
                    ERRCHK(75, OUTCNT) = Val(myDr("tb1_N_102")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(139, OUTCNT) = Val(myDr("tb1_N_103") + myDr("tb1_N_104") + myDr("tb1_N_105")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(203, OUTCNT) = IIf(myDr("tb1_N_102") = myDr("tb1_N_103") + myDr("tb1_N_104") + myDr("tb1_N_105"), "○", "×")

                    '7: メッセージID
                    ERRCHK(14, OUTCNT) = "EN02009"
                    'D項目
                    ERRCHK(78, OUTCNT) = Val(myDr("tb1_N_82")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(142, OUTCNT) = Val(myDr("tb1_N_83") + myDr("tb1_N_84") + myDr("tb1_N_85")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(206, OUTCNT) = IIf(myDr("tb1_N_82") = myDr("tb1_N_83") + myDr("tb1_N_84") + myDr("tb1_N_85"), "○", "×")
                    '7: メッセージID
                    ERRCHK(15, OUTCNT) = "EN02010"
                    'D項目
                    ERRCHK(79, OUTCNT) = Val(myDr("tb1_N_112")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(143, OUTCNT) = Val(myDr("tb1_N_113") + myDr("tb1_N_114") + myDr("tb1_N_115")).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(207, OUTCNT) = IIf(myDr("tb1_N_112") = myDr("tb1_N_113") + myDr("tb1_N_114") + myDr("tb1_N_115"), "○", "×")
                    '7: メッセージID
                    ERRCHK(28, OUTCNT) = "EN02142"
                    'D項目
                    ERRCHK(92, OUTCNT) = Val(myDr("tb1_N_13")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_12") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(220, OUTCNT) = IIf(myDr("tb1_N_13") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_12") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(29, OUTCNT) = "EN02143"
                    'D項目
                    ERRCHK(93, OUTCNT) = Val(myDr("tb1_N_23")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_22") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(221, OUTCNT) = IIf(myDr("tb1_N_23") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_22") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(30, OUTCNT) = "EN02144"
                    'D項目
                    ERRCHK(94, OUTCNT) = Val(myDr("tb1_N_33")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_32") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(222, OUTCNT) = IIf(myDr("tb1_N_33") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_32") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(31, OUTCNT) = "EN02145"
                    'D項目
                    ERRCHK(95, OUTCNT) = Val(myDr("tb1_N_43")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_42") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(223, OUTCNT) = IIf(myDr("tb1_N_43") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_42") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(32, OUTCNT) = "EN02146"
                    'D項目
                    ERRCHK(96, OUTCNT) = Val(myDr("tb1_N_103")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(160, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_102") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(224, OUTCNT) = IIf(myDr("tb1_N_103") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_102") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(37, OUTCNT) = "EN02151"
                    'D項目
                    ERRCHK(101, OUTCNT) = Val(myDr("tb1_N_83")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(165, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_82") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(229, OUTCNT) = IIf(myDr("tb1_N_83") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_82") * 0.28)), "○", "×")
                    '7: メッセージID
                    ERRCHK(57, OUTCNT) = "EN02152"
                    'D項目
                    ERRCHK(121, OUTCNT) = Val(myDr("tb1_N_62A")).ToString("#,0")
                    'LV式完結からの値出力
                    ERRCHK(185, OUTCNT) = Math.Truncate(Decimal.Parse(myDr("tb1_N_61A") * 0.28)).ToString("#,0")
                    'F項目（イコール）
                    ERRCHK(249, OUTCNT) = IIf(myDr("tb1_N_62A") >= Math.Truncate(Decimal.Parse(myDr("tb1_N_61A") * 0.28)), "○", "×")

                    '7: メッセージID
                    ERRCHK(39, OUTCNT) = "EN02034"
                    '　Ｋ項目
                    ERRCHK(103, OUTCNT) = Val(myDr("tb1_N_25")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(167, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(231, OUTCNT) = IIf(myDr("tb1_N_25") = 0, "○", "×")
                    '7: メッセージID
                    ERRCHK(40, OUTCNT) = "EN02035"
                    '　Ｋ項目
                    ERRCHK(104, OUTCNT) = Val(myDr("tb1_N_35")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(168, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(232, OUTCNT) = IIf(myDr("tb1_N_35") = 0, "○", "×")
                    '7: メッセージID
                    ERRCHK(41, OUTCNT) = "EN02036"
                    '　Ｋ項目
                    ERRCHK(105, OUTCNT) = Val(myDr("tb1_N_45")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(169, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(233, OUTCNT) = IIf(myDr("tb1_N_45") = 0, "○", "×")

                    '7: メッセージID
                    ERRCHK(42, OUTCNT) = "EN02037"

                    '　Ｋ項目
                    ERRCHK(106, OUTCNT) = Val(myDr("tb1_N_105")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(170, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(234, OUTCNT) = IIf(myDr("tb1_N_105") = 0, "○", "×")
                    '7: メッセージID
                    ERRCHK(48, OUTCNT) = "EN02043"
                    '　Ｋ項目
                    ERRCHK(112, OUTCNT) = Val(myDr("tb1_N_84")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(176, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(240, OUTCNT) = IIf(myDr("tb1_N_84") = 0, "○", "×")
                    '7: メッセージID
                    ERRCHK(49, OUTCNT) = "EN02044"
                    '　Ｋ項目
                    ERRCHK(113, OUTCNT) = Val(myDr("tb1_N_111")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(177, OUTCNT) = DibAW1.ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(241, OUTCNT) = IIf(myDr("tb1_N_111") = DibAW1, "○", "×")

                    ' Message ID for the check of N_112 against the second GETUC02 value, G0C458,
                    ' in the same layout as the check before it.
                    ERRCHK(50, OUTCNT) = "EN02045"
                    '　Ｋ項目
                    ERRCHK(114, OUTCNT) = Val(myDr("tb1_N_112")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(178, OUTCNT) = DibAW2.ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(242, OUTCNT) = IIf(myDr("tb1_N_112") = DibAW2, "○", "×")
                    '7: メッセージID
                    ERRCHK(51, OUTCNT) = "EN02046"
                    '　Ｋ項目
                    ERRCHK(115, OUTCNT) = Val(myDr("tb1_N_61A")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(179, OUTCNT) = Val(myDr("tb1_N_62A") + myDr("tb1_N_63A") + myDr("tb1_N_64A")).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(243, OUTCNT) = IIf(myDr("tb1_N_61A") = myDr("tb1_N_62A") + myDr("tb1_N_63A") + myDr("tb1_N_64A"), "○", "×")
                    '7: メッセージID
                    ERRCHK(53, OUTCNT) = "EN02048"
                    '　Ｋ項目
                    ERRCHK(117, OUTCNT) = Val(myDr("tb1_N_64A")).ToString("#,0")
                    '　LV式完結
                    ERRCHK(181, OUTCNT) = (0).ToString("#,0")
                    '　Ｆ項目(イコール)
                    ERRCHK(245, OUTCNT) = IIf(myDr("tb1_N_64A") = 0, "○", "×")


                End While
            End If
            ' The reader is released on the normal path before the method returns.
            myDr.Dispose()
            ' Clearing the reference makes the Finally block skip a second Dispose.
            myDr = Nothing
            ' Leaves the Try block; Finally runs, and then the method returns True.
            Exit Try
        Catch ex As Exception
            ' The method name is added in front of the message and the original exception is kept
            ' as the inner exception, so the caller sees which check failed and why.
            Throw New Exception("別NCHK52 " & ex.Message, ex)
        Finally
            ' The reader is still set here only when an exception came before the normal-path
            ' disposal, so it is released on that path too.
            If IsNothing(myDr) = False Then
                ' Disposing the reader here, even on failure, keeps the connection from being held
                ' open by an unread result.
                myDr.Dispose()
            End If
        End Try
        別NCHK52 = True
    End Function

End Class
End Namespace
