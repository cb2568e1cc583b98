' Turns GETUE0 rows for one prefecture code and a month range into fixed-layout text records and
' appends them, with sort keys, to the shared arrays ary and keys1 to keys5, counted by DCNT.
' DGEOS10 builds the query, quoting the month bounds through DGEOS10SqlText and inlining the codes
' as parsed numbers. It then runs the query through db.ExecuteSql2 and, for each row, pulls master
' values with Refer and era-date text with GetWareki and GetWarekiYM. Because DCNT and the arrays
' are shared, each call appends after whatever entries earlier calls left.
Option Explicit On

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' An empty insurer number selects every insurer of the prefecture. The prefecture and insurer
    ''' numbers are parsed before the Try, so non-numeric text raises a plain FormatException, not
    ''' the wrapped one. Other failures surface as exceptions, not as a False result.
    ''' </summary>
    Public Function DGEOS10(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLs As String = ""
        Dim sFILE As String = ""

        ' Every column gets a tb1_ alias, and the dr.Item calls below read these aliases, so
        ' renaming one means changing both places.
        SQLs = "select "
        SQLs &= " tb1.NENDO as tb1_NENDO"
        SQLs &= ",tb1.TUKI as tb1_TUKI"
        SQLs &= ",tb1.TCD as tb1_TCD"
        SQLs &= ",tb1.HCD as tb1_HCD"
        SQLs &= ",tb1.G0E150 as tb1_G0E150"
        SQLs &= ",tb1.G0E147 as tb1_G0E147"
        SQLs &= ",tb1.G0E136 as tb1_G0E136"
        SQLs &= ",tb1.G0E137 as tb1_G0E137"
        SQLs &= ",tb1.G0E138 as tb1_G0E138"
        SQLs &= ",tb1.G0E139 as tb1_G0E139"
        SQLs &= ",tb1.G0E140 as tb1_G0E140"
        SQLs &= ",tb1.G0E141 as tb1_G0E141"
        SQLs &= ",tb1.G0E142 as tb1_G0E142"
        SQLs &= ",tb1.G0E143 as tb1_G0E143"
        SQLs &= ",tb1.G0E144 as tb1_G0E144"
        SQLs &= ",tb1.G0E148 as tb1_G0E148"
        SQLs &= ",tb1.G0E149 as tb1_G0E149"
        SQLs &= ",tb1.G0E150_A as tb1_G0E150_A"
        SQLs &= " from GETUE0 as tb1 "
        ' The two branches build the same WHERE clause, except that the Else branch adds an
        ' equality on HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLs &= " where "
            SQLs &= " tb1.TUKI between " & DGEOS10SqlText(g開始年月) & " and " & DGEOS10SqlText(g終了年月)
            SQLs &= "   and"
            ' Long.Parse drops leading zeros, so "05" becomes 5, and TCD is compared as a number,
            ' not as text.
            SQLs &= "   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQLs &= " and"
            ' A row is kept only if its TCD/HCD pair exists in 保険者マスタ and its 報告マスタ entry has
            ' G_FPD = 1.
            SQLs &= "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLs &= " and"
            SQLs &= "   (select G_FPD from 報告マスタ where "
            SQLs &= " TCD=tb1.TCD "
            SQLs &= "  " & "and "
            SQLs &= "  " & "HCD=tb1.HCD)=1"
            SQLs &= " and "
            ' Codes 901 to 914 are excluded by comparison with string literals; 888 and 999 still
            ' pass and are handled in keys2 below.
            SQLs &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLs &= " where "
            SQLs &= " tb1.TUKI between " & DGEOS10SqlText(g開始年月) & " and " & DGEOS10SqlText(g終了年月)
            SQLs &= "   and"
            SQLs &= "   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQLs &= "   and"
            ' The insurer number gets the same numeric parse as the prefecture number, for example
            ' "012" becomes 12.
            SQLs &= "   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQLs &= " and"
            SQLs &= "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLs &= " and"
            SQLs &= "   (select G_FPD from 報告マスタ where "
            SQLs &= " TCD=tb1.TCD "
            SQLs &= "  " & "and "
            SQLs &= "  " & "HCD=tb1.HCD)=1"
            SQLs &= " and "
            SQLs &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The return value stays False until the loop finishes without an exception.
        DGEOS10 = False
        Try

            ' The reader is disposed in the Finally block whether or not the loop completes.
            dr = db.ExecuteSql2(SQLs)
            If dr.HasRows = True Then
                Do Until dr.Read = False

                    'HCD読替
                    Dim rts_DATE As DateTime
                    Dim rts_NDATE As DateTime

                    ' TUKI and NENDO are read as dates: NENDO chooses between the layouts before
                    ' and after 2000, and TUKI controls the 2002-10 cutoff on the last field.
                    rts_DATE = dr.Item("tb1_TUKI")
                    rts_NDATE = dr.Item("tb1_NENDO")

                    ' OLDHCD is the replacement code. A result of "0" is treated like an empty
                    ' one, so the row's own HCD is used, and ShaHC feeds both the record and
                    ' keys4.
                    Dim hcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If hcd = "0" Then hcd = ""

                    Dim ShaHC As String = IIf(hcd <> "", hcd, dr.Item("tb1_HCD"))

                    ' Every amount field uses this 13-character shape, a sign character and then
                    ' 12 zero-padded digits: -1234 gives "-000000001234" and 56 gives
                    ' "0000000000056".
                    Dim G06 As String = IIf(dr.Item("tb1_G0E150_A") >= 0 _
                                            , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150_A"))).ToString("000000000000").ToString _
                                            , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150_A"))).ToString("000000000000").ToString)


                    ' The G0E150 value is kept in the same shape for rows whose NENDO is before
                    ' 2000; both G06 and G06old are computed for every row.
                    Dim G06old As String = IIf(dr.Item("tb1_G0E150") >= 0 _
                                               , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150"))).ToString("000000000000").ToString _
                                               , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150"))).ToString("000000000000").ToString)

                    ' DCNT is incremented first and every array is grown with Preserve, so earlier
                    ' entries survive and this row lands at index DCNT. keys0 is resized but not
                    ' assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record buffer is cleared for each row.
                    sFILE = ""

                    ' Takes two characters from index 5 of the era text of NENDO, then four from
                    ' index 5 of the era year-month of TUKI, so field positions depend on the
                    ' layout of those helpers' output.
                    sFILE &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    sFILE &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to two digits (7 becomes "07") and ShaHC to three (12 becomes
                    ' "012"); Integer.Parse throws if ShaHC is not numeric.
                    sFILE &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    sFILE &= Integer.Parse(ShaHC).ToString("000").ToString
                    ' These fixed literals follow the codes; "10" matches the value stored in
                    ' keys5.
                    sFILE &= "E "
                    sFILE &= "10"
                    sFILE &= "1"
                    ' Today's date as yyMMdd, so the same data yields different records on
                    ' different run days.
                    sFILE &= DateTime.Today.ToString("yyMMdd").ToString
                    sFILE &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates all its arguments, so Refer runs for every row. The amounts
                    ' below that depend on the date are parsed only on the branch taken; a NULL
                    ' amount column that is parsed fails the whole call.
                    sFILE &= IIf(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887" _
                                                , Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")) _
                                                , " ")

                    ' If short-circuits, unlike IIf. When NENDO is on or after 2000-01-01 this
                    ' field holds G0E150; otherwise it holds 13 spaces that keep the width.
                    ' Comparing fixed eight-digit strings orders dates correctly, for example
                    ' "19991231" < "20000101".
                    sFILE &= If(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                , IIf(dr.Item("tb1_G0E150") >= 0 _
                                                        , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150"))).ToString("000000000000").ToString _
                                                        , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E150"))).ToString("000000000000").ToString) _
                                                , "             ")
                    ' Same rule for G0E147, which appears here only for NENDO on or after 2000.
                    sFILE &= If(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                , IIf(dr.Item("tb1_G0E147") >= 0 _
                                                        , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E147"))).ToString("000000000000").ToString _
                                                        , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E147"))).ToString("000000000000").ToString) _
                                                , "             ")
                    ' Eight spaces of filler between the two blocks of amounts.
                    sFILE &= "        "

                    ' The nine amounts G0E136 to G0E144 are always written in column order, each
                    ' 13 characters wide.
                    sFILE &= IIf(dr.Item("tb1_G0E136") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E136"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E136"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E137") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E137"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E137"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E138") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E138"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E138"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E139") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E139"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E139"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E140") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E140"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E140"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E141") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E141"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E141"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E142") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E142"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E142"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E143") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E143"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E143"))).ToString("000000000000").ToString)
                    sFILE &= IIf(dr.Item("tb1_G0E144") >= 0 _
                                 , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E144"))).ToString("000000000000").ToString _
                                 , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E144"))).ToString("000000000000").ToString)
                    ' Two fields that are always zero, each 13 characters.
                    sFILE &= "0000000000000"
                    sFILE &= "0000000000000"
                    ' These three fields mirror the first block: zeros when NENDO is 2000 or
                    ' later, otherwise G0E147, G0E148 and G0E149. So G0E147 is written in exactly
                    ' one of its two positions.
                    sFILE &= If(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                , "0000000000000" _
                                                , IIf(dr.Item("tb1_G0E147") >= 0 _
                                                        , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E147"))).ToString("000000000000").ToString _
                                                        , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E147"))).ToString("000000000000").ToString _
                                                    )
                                        )
                    sFILE &= If(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                , "0000000000000" _
                                                , IIf(dr.Item("tb1_G0E148") >= 0 _
                                                        , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E148"))).ToString("000000000000").ToString _
                                                        , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E148"))).ToString("000000000000").ToString _
                                                    )
                                        )
                    sFILE &= If(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                , "0000000000000" _
                                                , IIf(dr.Item("tb1_G0E149") >= 0 _
                                                        , "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E149"))).ToString("000000000000").ToString _
                                                        , "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0E149"))).ToString("000000000000").ToString _
                                                    )
                                        )

                    ' The last field is zeros when TUKI is on or after 2002-10-01. Before that it
                    ' takes G06 (from G0E150_A) when NENDO is 2000 or later, and G06old otherwise.
                    ' For example, TUKI 2002-09 with NENDO 2002-04 gives G06.
                    sFILE &= IIf(rts_DATE.ToString("yyyyMMdd").ToString >= "20021001" _
                                       , "0000000000000" _
                                       , IIf(rts_NDATE.ToString("yyyyMMdd") >= "20000101" _
                                                 , G06 _
                                                 , G06old _
                                             )
                                     )

                    ' keys1 holds a four-digit year as text.
                    If IsDBNull(rts_DATE) Then
                        keys1(DCNT) = rts_NDATE.ToString("yyyy")
                    Else
                        keys1(DCNT) = rts_DATE.ToString("yyyy")
                    End If
                    ' The prefix is "1" when TUKI falls in April or May of a year that differs
                    ' from NENDO's year, and "2" otherwise. HCD 0, 999 and 888 map to E1, E2 and
                    ' E3, and any other code to E4. For example, NENDO 2019 with TUKI 2020-04 and
                    ' HCD 123 gives "1E4".
                    keys2(DCNT) = IIf((rts_DATE.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or rts_DATE.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (rts_NDATE.ToString("yyyyMMdd").ToString.Substring(0, 4) <> rts_DATE.ToString("yyyyMMdd").ToString.Substring(0, 4)) _
                                                    , IIf(dr.Item("tb1_HCD") = 0 _
                                                             , "1E1" _
                                                             , IIf(dr.Item("tb1_HCD") = 999 _
                                                                   , "1E2" _
                                                                   , IIf(dr.Item("tb1_HCD") = 888 _
                                                                         , "1E3" _
                                                                         , "1E4"
                                                                        )
                                                                  )
                                                           ) _
                                                    , IIf(dr.Item("tb1_HCD") = 0 _
                                                             , "2E1" _
                                                             , IIf(dr.Item("tb1_HCD") = 999 _
                                                                   , "2E2" _
                                                                   , IIf(dr.Item("tb1_HCD") = 888 _
                                                                         , "2E3" _
                                                                         , "2E4"
                                                                        )
                                                                  )
                                                           )
                                                    )

                    ' keys3 and keys4 use the same padding as the TCD and ShaHC fields in the
                    ' record, so a key matches its record text.
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ShaHC).ToString("000").ToString
                    keys5(DCNT) = "10"

                    ' The record goes in at the same index as its keys, which keeps ary and keys1
                    ' to keys5 aligned.
                    ary(DCNT) = sFILE

                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGEOS10 " & ex.Message, ex)
        Finally
            ' Closing the reader here frees it both after a normal loop and after an exception.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when the query and every row were processed without an exception.
        DGEOS10 = True
    End Function

    ''' <summary>
    ''' Turns a value into a quoted SQL string literal for the month bounds of the BETWEEN clause.
    ''' </summary>
    Private Shared Function DGEOS10SqlText(ByVal s As String) As String
        ' Nothing becomes '', and each embedded quote is doubled: 2020'04 becomes '2020''04', so
        ' the value cannot end the literal early.
        Return "'" & If(s, "").Replace("'", "''") & "'"
    End Function

End Class
End Namespace
