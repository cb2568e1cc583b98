' Collects provisional settlement grant amounts per year, prefecture and insurer from the 別表V年
' table and turns each row into a fixed-width text record. A query is built from the year range
' and optional prefecture and insurer filters, then run through db.ExecuteSql2. Each result row is
' appended to the class-level arrays ary and keys0 to keys5 at index DCNT. Those arrays therefore
' grow across calls and build on entries left by earlier calls, since DCNT is only ever
' incremented here. ary holds the record text, and keys1 to keys5 hold per-row key parts.
Imports KLTAN13.FPDCLASS
Imports KLTAN13.FPDCLSVAR16
Imports KLTAN13.FPDCLSVAR22
Imports KLTAN13.FPDCLSVAR28


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function FDNVOS043(ByVal g開始年度 As String, ByVal g終了年度 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rp As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim wrk As String = ""

        '都道府県・保険者・年度別 暫定精算交付額表（別表Ⅴ）
        sSQL = "select "
        sSQL += " tb1.NENDO as tb1_NENDO"
        sSQL += ",tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += ",tb1.区分 as tb1_区分"
        sSQL += ",tb1.V_89 as tb1_V_89"
        sSQL += ",tb1.V_91 as tb1_V_91"
        sSQL += ",tb1.V_92 as tb1_V_92"
        sSQL += ",tb1.V_93 as tb1_V_93"
        sSQL += ",tb1.V_94 as tb1_V_94"
        sSQL += ",tb1.V_51A as tb1_V_51A"
        sSQL += ",tb1.V_52A as tb1_V_52A"
        sSQL += ",tb1.V_53A as tb1_V_53A"
        sSQL += ",tb1.V_54A as tb1_V_54A"
        sSQL += ",tb1.V_55A as tb1_V_55A"
        sSQL += ",tb1.V_56A as tb1_V_56A"
        sSQL += ",tb1.V_57A as tb1_V_57A"
        sSQL += ",tb1.V_58A as tb1_V_58A"
        sSQL += ",tb1.V_59A as tb1_V_59A"
        sSQL += ",tb1.V_60A as tb1_V_60A"
        sSQL += " from 別表V年 as tb1 "
        ' An empty insurer number means all insurers in the year range. Both branches require the
        ' row's HCD to exist in 保険者マスタ and exclude HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year strings are doubled so they stay inside the quoted SQL
            ' literals.
            sSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" &
                                                " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" &
                                                " AND (tb1.HCD<>901" &
                                                " AND tb1.HCD<>902" &
                                                " AND tb1.HCD<>903" &
                                                " AND tb1.HCD<>904" &
                                                " AND tb1.HCD<>905" &
                                                " AND tb1.HCD<>906" &
                                                " AND tb1.HCD<>907" &
                                                " AND tb1.HCD<>908" &
                                                " AND tb1.HCD<>909" &
                                                " AND tb1.HCD<>910" &
                                                " AND tb1.HCD<>911" &
                                                " AND tb1.HCD<>912" &
                                                " AND tb1.HCD<>913" &
                                                " AND tb1.HCD<>914)"
        Else
            sSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" &
                                                " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" &
                                                " AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
                                                " AND (tb1.HCD<>901" &
                                                " AND tb1.HCD<>902" &
                                                " AND tb1.HCD<>903" &
                                                " AND tb1.HCD<>904" &
                                                " AND tb1.HCD<>905" &
                                                " AND tb1.HCD<>906" &
                                                " AND tb1.HCD<>907" &
                                                " AND tb1.HCD<>908" &
                                                " AND tb1.HCD<>909" &
                                                " AND tb1.HCD<>910" &
                                                " AND tb1.HCD<>911" &
                                                " AND tb1.HCD<>912" &
                                                " AND tb1.HCD<>913" &
                                                " AND tb1.HCD<>914) "
        End If
        ' Both branches above already opened the WHERE clause, so the prefecture filter can be
        ' appended with AND.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sSQL += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNVOS043 = False

        Try
            ' The second argument -1 is passed unchanged to ExecuteSql2.
            rp = db.ExecuteSql2(sSQL, -1)
            If rp.HasRows Then
                Do While rp.Read
                    Dim keyNENDO As Date = rp.Item("tb1_NENDO")
                    ' DCNT is incremented before the arrays are resized, so each row lands in the
                    ' new last slot and earlier entries are preserved.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record begins with two characters taken from offset 5 of GetWarekiYM's
                    ' result for the row's year date, followed by "0000". TCD is then padded to 2
                    ' digits and HCD to 3, so TCD 13 and HCD 7 give "13007".
                    wrk = ""
                    wrk += GetWarekiYM(Date.Parse(rp.Item("tb1_NENDO"))).Substring(5, 2)
                    wrk += "0000"
                    wrk += Integer.Parse(rp.Item("tb1_TCD")).ToString("00")
                    wrk += Integer.Parse(rp.Item("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 become "V2" to "V5". Any other value becomes "V " with a
                    ' trailing space, which keeps the field two characters wide.
                    If rp.Item("tb1_区分") = 2 Then
                        wrk += "V2"
                    ElseIf rp.Item("tb1_区分") = 3 Then
                        wrk += "V3"
                    ElseIf rp.Item("tb1_区分") = 4 Then
                        wrk += "V4"
                    ElseIf rp.Item("tb1_区分") = 5 Then
                        wrk += "V5"
                    Else
                        wrk += "V "
                    End If

                    ' The constants "04" and "2", today's date as yyMMdd and "0000" follow. This
                    ' makes the prefix before the DIV field 26 characters long.
                    wrk += "04"
                    wrk += "2"
                    wrk += Date.Today.ToString("yyMMdd")
                    wrk += "0000"
                    ' The comparison is made against the strings "001" and "887". When it holds,
                    ' the insurer's DIV value is read from the 保険者マスタ row matching both TCD and
                    ' HCD. Otherwise a single space fills the slot.
                    If (rp.Item("tb1_HCD") >= "001" And rp.Item("tb1_HCD") <= "887") Then
                        wrk += Refer("保険者マスタ", "DIV", "TCD=" & rp.Item("tb1_TCD") & " AND " & "HCD" & "=" & rp.Item("tb1_HCD"))
                    Else
                        wrk += " "
                    End If
                    ' These blanks add 34 spaces (13 + 13 + 8) before the amount fields.
                    wrk += "             "
                    wrk += "             "
                    wrk += "        "
                    ' Each amount becomes 13 characters: a sign character followed by the absolute
                    ' value padded to 12 digits. For example, -1234 gives "-000000001234", while
                    ' 5678 and 0 give "0000000005678" and "0000000000000". The fifteen amounts
                    ' therefore add 195 characters. A fractional value is rounded to a whole
                    ' number by the digit format.
                    If Not rp.Item("tb1_V_89") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_89"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_89"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_91") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_91"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_91"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_92") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_92"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_92"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_93") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_93"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_93"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_94") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_94"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_94"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_51A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_51A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_51A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_52A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_52A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_52A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_53A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_53A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_53A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_54A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_54A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_54A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_55A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_55A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_55A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_56A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_56A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_56A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_57A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_57A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_57A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_58A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_58A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_58A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_59A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_59A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_59A"))).ToString("000000000000")
                    End If
                    If Not rp.Item("tb1_V_60A") >= 0 Then
                        wrk += "-" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_60A"))).ToString("000000000000")
                    Else
                        wrk += "0" & Math.Abs(Decimal.Parse(rp.Item("tb1_V_60A"))).ToString("000000000000")
                    End If

                    ' keys1 holds the four-digit year of the row's NENDO date, which may differ
                    ' from the two-character year field written into the record itself.
                    keys1(DCNT) = keyNENDO.ToString("yyyy")

                    ' The 区分 mapping matches the record above, except that other values become
                    ' "3V0" rather than a blank suffix.
                    If rp.Item("tb1_区分") = 2 Then
                        keys2(DCNT) = "3V2"
                    ElseIf rp.Item("tb1_区分") = 3 Then
                        keys2(DCNT) = "3V3"
                    ElseIf rp.Item("tb1_区分") = 4 Then
                        keys2(DCNT) = "3V4"
                    ElseIf rp.Item("tb1_区分") = 5 Then
                        keys2(DCNT) = "3V5"
                    Else
                        keys2(DCNT) = "3V0"
                    End If
                    ' The prefecture and insurer keys use the same zero padding as in the record,
                    ' so the keys line up with ary entries that share an index.
                    keys3(DCNT) = Integer.Parse(rp.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(rp.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "04"
                    ' The finished record is stored at the same index as its keys, keeping all
                    ' parallel arrays aligned by DCNT.
                    ary(DCNT) = wrk

                Loop
            End If
        Catch ex As Exception
            ' The error is rethrown with the method name prefixed, and the original is kept as the
            ' inner exception. Rows appended before the failure remain in the arrays.
            Throw New Exception("FDNVOS043 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the error path.
            If rp IsNot Nothing Then rp.Dispose()
        End Try
        ' True is returned whenever the query and the loop finish, including when no rows matched
        ' and nothing was appended.
        FDNVOS043 = True

    End Function

End Class
End Namespace
