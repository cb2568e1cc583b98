' Reads NENC02 rows for a range of years and one prefecture-number value, optionally narrowed to
' one insurer number, and turns each row into a fixed-width text record. Rows pass only if the
' insurer exists in 保険者マスタ, its 報告マスタ.N_FPD is 1, and HCD is not 901 to 914. For each row the
' record goes into ary and its sort or grouping parts go into keys1 to keys5, all at index DCNT.
' DCNT and these arrays are class state that is appended to, not reset, so earlier calls' rows
' stay in place.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' データセット（１５）
    ''' </summary>
    Function DNCOS15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RTN As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        ' Holds one record while it is built; it is cleared for each row.
        Dim WK_S As String = ""
        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.N0C211 as tb1_N0C211"
        sqlstr += ",tb1.N0C212 as tb1_N0C212"
        sqlstr += ",tb1.N0C213 as tb1_N0C213"
        sqlstr += ",tb1.N0C214 as tb1_N0C214"
        sqlstr += ",tb1.N0C215 as tb1_N0C215"
        sqlstr += ",tb1.N0C216 as tb1_N0C216"
        sqlstr += ",tb1.N0C217 as tb1_N0C217"
        sqlstr += ",tb1.N0C218 as tb1_N0C218"
        sqlstr += ",tb1.N0C219 as tb1_N0C219"
        sqlstr += ",tb1.N0C220 as tb1_N0C220"
        sqlstr += ",tb1.N0C221 as tb1_N0C221"
        sqlstr += ",tb1.N0C222 as tb1_N0C222"
        sqlstr += ",tb1.N0C223 as tb1_N0C223"
        sqlstr += ",tb1.N0C224 as tb1_N0C224"
        sqlstr += ",tb1.N0C225 as tb1_N0C225"
        sqlstr += ",tb1.TUKI As tb1_TUKI"
        sqlstr += " from NENC02 as tb1 "
        ' An empty insurer number selects every insurer under the prefecture number. Otherwise the
        ' branch below adds an exact HCD match. The remaining filters are the same in both
        ' branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr += " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " &
                " and " &
                "  tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and " &
                "  HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sqlstr += " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " &
                " and " &
                "  tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " &
                " and " &
                "  tb1.HCD=" & ToSqlIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and " &
                "  HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The function returns True on success and throws on failure, so False is never returned.
        RTN = False
        Try
            dr = db.ExecuteSql2(sqlstr, -1)
            If dr.HasRows Then
                While dr.Read
                    ' New Date(0) is the Date default, so a NULL TUKI later compares equal to
                    ' Nothing in the keys1 choice.
                    Dim WK_tb1_TUKI As Date = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        WK_tb1_TUKI = dr("tb1_TUKI")
                    End If
                    Dim WK_tb1_NENDO As Date = dr("tb1_NENDO")
                    ' Looks up OLDHCD for this prefecture and insurer. A result of "0" is treated
                    ' like no value.
                    Dim WK_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If WK_HCD = "0" Then
                        WK_HCD = ""
                    End If
                    ' The record and keys4 use OLDHCD when there is one, otherwise the row's own
                    ' HCD.
                    Dim WK_ATENA_HCD As String = IIf(WK_HCD <> "", WK_HCD, dr("tb1_HCD"))
                    ' DCNT is raised before the arrays grow, so each row's entries sit at the new
                    ' DCNT. keys0 is resized but not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    WK_S = ""
                    ' The record begins with two characters taken at offset 5 of GetWareki's text
                    ' for NENDO. After them come the literal "0000", TCD as 2 digits, the chosen
                    ' HCD as 3 digits, then "C ", "15", "2", today's date as yyMMdd and "0000".
                    WK_S += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    WK_S += "0000"
                    WK_S += Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    WK_S += Int32.Parse(WK_ATENA_HCD).ToString("000").ToString
                    WK_S += "C "
                    WK_S += "15"
                    WK_S += "2"
                    WK_S += System.DateTime.Today.ToString("yyMMdd").ToString
                    WK_S += "0000"
                    ' Insurer numbers 0, 888 and 999 get "0". Any other number gets DIV from
                    ' 保険者マスタ, formatted as a whole number. IIf evaluates both branches, so the DIV
                    ' lookup and CDbl run for every row.
                    WK_S += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString)
                    ' These add 34 blank characters, 13+13+8, before the amounts.
                    WK_S += "             "
                    WK_S += "             "
                    WK_S += "        "
                    ' Each of the fifteen amounts N0C211 to N0C225 becomes a sign character ("0"
                    ' if non-negative, "-" if negative) plus its absolute value padded to 12
                    ' digits. For example, 56 gives "0000000000056" and -1234 gives
                    ' "-000000001234". A value longer than 12 digits is not cut, so it widens its
                    ' field.
                    WK_S += IIf((dr("tb1_N0C211") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C211") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C211") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C212") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C212") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C212") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C213") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C213") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C213") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C214") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C214") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C214") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C215") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C215") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C215") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C216") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C216") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C216") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C217") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C217") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C217") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C218") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C218") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C218") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C219") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C219") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C219") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C220") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C220") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C220") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C221") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C221") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C221") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C222") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C222") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C222") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C223") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C223") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C223") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C224") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C224") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C224") + 0)).ToString("000000000000"))
                    WK_S += IIf((dr("tb1_N0C225") + 0) >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0C225") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0C225") + 0)).ToString("000000000000"))
                    ' keys1 is the four-digit year of TUKI when TUKI is present, otherwise the
                    ' year of NENDO.
                    If WK_tb1_TUKI = Nothing Then
                        keys1(DCNT) = WK_tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = WK_tb1_TUKI.ToString("yyyy")
                    End If
                    ' Chosen from the row's own HCD, not OLDHCD: 0 gives "131", 999 gives "132",
                    ' 888 gives "133", and any other value gives "231".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131", IIf(dr("tb1_HCD") = 999, "132", IIf(dr("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(WK_ATENA_HCD).ToString("000").ToString
                    ' Matches the "15" written into the record body.
                    keys5(DCNT) = "15"
                    ary(DCNT) = WK_S
                End While
            End If
            ' Jumps past the handler to the success return once the reader is disposed.
            GoTo Check_END
        Catch ex As Exception
            ' Wraps any failure, including a parse or format error on a single row, with the
            ' function name as prefix. Rows already appended before the failure stay in the
            ' arrays.
            Throw New Exception("DNCOS15 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
Check_END:
        RTN = True
        Return RTN
    End Function

End Class
End Namespace
