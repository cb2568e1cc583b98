' Reads monthly rows of GETUF0 for one prefecture code, and optionally one insurer code, within a
' TUKI range, and keeps only rows that the insurer and report masters allow. Each kept row becomes
' one fixed-width text record. The record and its key parts are appended to the class-level arrays
' ary and keys1 to keys5 at index DCNT, which goes up by one per row, so that counter and those
' arrays carry results across calls. ToSqlNumber turns the code parameters into bare numeric SQL
' literals before they are put into the query, while the month bounds are quoted with doubled
' apostrophes.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "国保連レイアウト"
    ''' <summary>
    ''' 国保連請求Ｆ０６　レイアウト
    ''' </summary>
    ''' <param name="g開始年月"></param>
    ''' <param name="g終了年月"></param>
    ''' <returns></returns>
    Public Function DGFOS06(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is disposed in the Finally block whichever way the Try block is left.
        Dim com1 As OdbcDataReader = Nothing
        Dim sql1 As New System.Text.StringBuilder
        Dim SW As String = ""

        '調整・給付取得（追加・更新）
        sql1.Append("select ")
        ' NENDO and TUKI are later read as Date values and TCD is parsed as an integer, so these
        ' columns must hold values that convert.
        sql1.Append(" tb1.NENDO as tb1_NENDO")
        sql1.Append(",tb1.TUKI as tb1_TUKI")
        sql1.Append(",tb1.TCD as tb1_TCD")
        sql1.Append(",tb1.HCD as tb1_HCD")
        ' G0F076 to G0F090 are fifteen amount columns, written to the record in this order as
        ' 13-character signed fields.
        sql1.Append(",tb1.G0F076 as tb1_G0F076")
        sql1.Append(",tb1.G0F077 as tb1_G0F077")
        sql1.Append(",tb1.G0F078 as tb1_G0F078")
        sql1.Append(",tb1.G0F079 as tb1_G0F079")
        sql1.Append(",tb1.G0F080 as tb1_G0F080")
        sql1.Append(",tb1.G0F081 as tb1_G0F081")
        sql1.Append(",tb1.G0F082 as tb1_G0F082")
        sql1.Append(",tb1.G0F083 as tb1_G0F083")
        sql1.Append(",tb1.G0F084 as tb1_G0F084")
        sql1.Append(",tb1.G0F085 as tb1_G0F085")
        sql1.Append(",tb1.G0F086 as tb1_G0F086")
        sql1.Append(",tb1.G0F087 as tb1_G0F087")
        sql1.Append(",tb1.G0F088 as tb1_G0F088")
        sql1.Append(",tb1.G0F089 as tb1_G0F089")
        sql1.Append(",tb1.G0F090 as tb1_G0F090")
        sql1.Append(" from GETUF0 as tb1 ")
        ' An empty insurer code selects every insurer of the prefecture; any other value adds an
        ' exact HCD match, and ToSqlNumber throws if it is not numeric.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row needs a matching 保険者マスタ entry and a 報告マスタ G_FPD of 1, and HCD values 901 to
            ' 914 are excluded.
            sql1.Append(" where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & "  and " _
                & "  (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
                )
        Else
            ' Same conditions as the branch above, plus the single-insurer filter.
            sql1.Append(" where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & "   and " _
                & "  tb1.HCD=" & ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & "  and " _
                & "  (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                )
        End If
        ' This is set to True at Foot after a normal exit; failures surface as exceptions instead
        ' of a False result.
        DGFOS06 = False
        Try
            com1 = db.ExecuteSql2(sql1.ToString)
            If com1.HasRows Then
                While com1.Read
                    Dim 日付TUKI As Date = com1("tb1_TUKI")
                    Dim 日付NEN As Date = com1("tb1_NENDO")

                    ' A stored OLDHCD of "0" is treated as no old code.
                    Dim 旧HCD As String = 0
                    Dim W_HCD As String = ""
                    旧HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & com1("tb1_TCD") & " and " & "HCD=" & com1("tb1_HCD"))
                    '旧保険者なければ10桁の保険者番号
                    If 旧HCD = "0" Then
                        旧HCD = ""
                    End If

                    ' W_HCD is the insurer code used in the record and in keys4. It is the old
                    ' code when one is set and otherwise the row's HCD, so OLDHCD 0 with HCD 12
                    ' gives "012".
                    W_HCD = IIf(旧HCD <> "", 旧HCD, com1("tb1_HCD"))

                    ' DCNT goes up before it is used, so each row lands at the new upper bound.
                    ' All seven arrays grow together so that one index refers to the same row in
                    ' each.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ区分
                    SW = ""
                    ' Two characters come from position 5 of the NENDO era string, then four from
                    ' position 5 of the TUKI era year-month. Substring throws if those strings are
                    ' shorter.
                    SW = SW & GetWareki(com1("tb1_NENDO")).Substring(5, 2)
                    SW = SW & GetWarekiYM(com1("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to two digits, for example 7 becomes "07". The insurer code
                    ' follows as three digits.
                    SW = SW & Integer.Parse(com1("tb1_TCD")).ToString("00").ToString
                    '保険者
                    SW = SW & Integer.Parse(W_HCD).ToString("000").ToString
                    ' Fixed literals "F ", "06" and "1" follow.
                    SW = SW & "F "
                    SW = SW & "06"

                    SW = SW & "1"
                    ' Today's date as yyMMdd makes output from the same data differ by run date.
                    ' The payment month then compares TUKI as a yyyyMMdd string: 20020601 and
                    ' later pass -3 with "M" to HIdukeWA, while earlier months pass -2.
                    SW = SW & Today.ToString("yyMMdd").ToString
                    '支払年月
                    SW = SW & IIf(日付TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(com1("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(com1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '療養サービス給付費
                    SW = SW & IIf(com1("tb1_HCD") >= "001" And com1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & com1("tb1_TCD") & " and " & "HCD" & "=" & com1("tb1_HCD")), " ")
                    '介護予防サービス給付費
                    SW = SW & "             "
                    '地域密着型介護予防サービス給付費
                    SW = SW & "             "
                    '複合型サービス給付費
                    SW = SW & "        "

                    ' Before the amounts come DIV from 保険者マスタ for HCD "001" to "887" (otherwise
                    ' one space) and three space-filled fields of 13, 13 and 8 characters. Each
                    ' amount is a sign character ("0" for zero or more, "-" for negative) followed
                    ' by the absolute value padded to 12 digits. So -1234 gives "-000000001234"
                    ' and 500 gives "0000000000500".
                    SW = SW & IIf(com1("tb1_G0F076") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F076"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F076"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F077") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F077"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F077"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F078") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F078"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F078"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F079") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F079"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F079"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F080") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F080"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F080"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F081") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F081"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F081"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F082") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F082"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F082"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F083") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F083"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F083"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F084") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F084"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F084"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F085") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F085"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F085"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F086") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F086"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F086"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F087") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F087"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F087"))).ToString("000000000000").ToString)
                    SW = SW & IIf(com1("tb1_G0F088") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F088"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F088"))).ToString("000000000000").ToString)

                    ' For TUKI on or after 2002-12-01 this field is always thirteen zeros; earlier
                    ' months format G0F089 like the other amounts.
                    SW = SW & If(日付TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(com1("tb1_G0F089") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F089"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F089"))).ToString("000000000000").ToString))

                    ' G0F090 is the last amount field in the record.
                    SW = SW & IIf(com1("tb1_G0F090") >= 0, "0" & Math.Abs(Decimal.Parse(com1("tb1_G0F090"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com1("tb1_G0F090"))).ToString("000000000000").ToString)
                    'KURIAGE  20150301 START
                    If IsDBNull(日付TUKI) Then
                        keys1(DCNT) = 日付NEN.ToString("yyyy")
                    Else
                        ' keys1 is the four-digit year, so a TUKI of 2015-03-01 gives "2015".
                        keys1(DCNT) = 日付TUKI.ToString("yyyy")
                    End If

                    'キー項目２
                    keys2(DCNT) = IIf(com1("tb1_HCD") = 0, "2F1", IIf(com1("tb1_HCD") = 999, "2F2", IIf(com1("tb1_HCD") = 888, "2F3", "2F4")))
                    'キー項目３
                    keys3(DCNT) = Integer.Parse(com1("tb1_TCD")).ToString("00").ToString
                    'キー項目4
                    keys4(DCNT) = Integer.Parse(W_HCD).ToString("000").ToString

                    'キー項目5
                    keys5(DCNT) = "06"

                    ' keys2 maps HCD 0, 999 and 888 to 2F1, 2F2 and 2F3 and every other code to
                    ' 2F4. keys3 and keys4 repeat the prefecture and insurer codes used in the
                    ' record, and ary gets the record at the same index as its keys.
                    ary(DCNT) = SW
                    'KURIAGE  20150301 END
                End While
            End If
            ' The Finally block runs before control reaches Foot.
            GoTo Foot
        Catch ex As Exception
            ' The method name is prefixed to the message and the original error is kept as the
            ' inner exception. Rows appended before the failure stay in the arrays, and DCNT stays
            ' advanced.
            Throw New Exception("DGFOS06 " & ex.Message, ex)
        Finally
            If com1 IsNot Nothing Then
                com1.Dispose()
            End If
        End Try
Foot:
        DGFOS06 = True

    End Function

    ''' <summary>
    ''' Checks that a code is an integer and returns it in plain invariant form, ready to be placed
    ''' in SQL without quotes.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String) As String
        Dim n As Long
        ' Only surrounding spaces and a leading sign are allowed, so decimals, grouping separators
        ' and letters fail.
        If Not Long.TryParse(value,
                             Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingSign,
                             Globalization.CultureInfo.InvariantCulture, n) Then
            ' An empty string also ends up here, which is why the caller handles an empty insurer
            ' code in its own branch.
            Throw New ArgumentException("Code value must be numeric: " & value)
        End If
        ' Padding and leading zeros are dropped, so " 013" becomes "13", "+5" becomes "5" and "-2"
        ' stays "-2".
        Return n.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

End Class
End Namespace
