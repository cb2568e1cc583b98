' Builds one fixed-width text record for each row of GETUC03 joined to GETUC04 and appends it to
' the shared array ary, with matching key values in keys1 to keys5. DGCOS20 first assembles a
' filtered query from the month range and the two codes, then runs it through db.ExecuteSql2. For
' each row it reads extra columns from 保険者マスタ with Refer and formats dates through GetWareki,
' GetWarekiYM and HIdukeWA. DCNT is the shared counter that sizes and indexes all of these arrays.
' ToIntegerLiteral checks the code arguments before they are pasted unquoted into the SQL text.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the query and the record building finish without error. Any failure is
    ''' rethrown rather than returned as False. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every HCD of the
    ''' prefecture, and a non-empty one restricts the query to that single HCD.
    ''' </summary>
    Public Function DGCOS20(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                           ) As Boolean
        Dim SQL As String = ""
        Dim SQL1 As String = ""

        Dim dr As OdbcDataReader = Nothing

        Dim tuki As Date
        Dim nendo As Date

        SQL = "select "

        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.G0C286 as tb1_G0C286"
        SQL += ",tb1.G0C287 as tb1_G0C287"
        SQL += ",tb1.G0C288 as tb1_G0C288"
        SQL += ",tb1.G0C289 as tb1_G0C289"
        SQL += ",tb1.G0C290 as tb1_G0C290"
        SQL += ",tb1.G0C291 as tb1_G0C291"
        SQL += ",tb1.G0C292 as tb1_G0C292"
        SQL += ",tb1.G0C293 as tb1_G0C293"

        SQL += ",tb2.G0C294 as tb2_G0C294"
        SQL += ",tb2.G0C295 as tb2_G0C295"
        SQL += ",tb2.G0C296 as tb2_G0C296"
        SQL += ",tb2.G0C297 as tb2_G0C297"
        SQL += ",tb2.G0C298 as tb2_G0C298"
        SQL += ",tb2.G0C299 as tb2_G0C299"
        SQL += ",tb2.G0C300 as tb2_G0C300"


        SQL += " from GETUC03 as tb1 "
        ' The join matches on TCD, HCD and TUKI, so each row pairs one month of one code from both
        ' tables. tb1 supplies eight amount columns and tb2 supplies seven.
        SQL += " inner join GETUC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' Both branches share every filter except tb1.HCD. The month bounds are quoted with
        ' doubled apostrophes. The numeric codes go through ToIntegerLiteral, which throws
        ' ArgumentException before the Try block if a code is not an integer. An empty prefecture
        ' code therefore always throws.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Rows are kept only when the code pair exists in 保険者マスタ and its G_FPD in 報告マスタ equals
            ' 1. The HCD values 901 to 914, compared as strings, are left out.
            SQL = SQL & " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                 & " and  " _
                 & " tb1.TCD=" & ToIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            SQL = SQL & " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                 & " and  " _
                 & " tb1.TCD=" & ToIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                 & " and  " _
                 & " tb1.HCD=" & ToIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "


        End If


        ' The result is only set to True after the loop completes, at the end of the function.
        DGCOS20 = False

        Try

            dr = db.ExecuteSql2(SQL)


            If dr.HasRows = True Then
                Do Until dr.Read = False
                    tuki = CDate(dr("tb1_TUKI"))

                    nendo = CDate(dr("tb1_NENDO"))

                    ' Refer looks up OLDHCD for this TCD and HCD. A value of "0" counts as having
                    ' no old code. w_HCD then takes the old code when one exists, or the row's own
                    ' HCD otherwise.
                    Dim volText01 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and HCD=" & dr("tb1_HCD"))
                    If volText01 = "0" Then
                        volText01 = ""
                    End If
                    Dim w_HCD As String = IIf(volText01 <> "", volText01, dr("tb1_HCD"))

                    ' DCNT is only ever incremented here, so each new row is appended after the
                    ' entries that earlier calls left behind. The record and its keys all share
                    ' the index DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Record head: 2 characters of the era year from NENDO, 4 of the era
                    ' year-month from TUKI, a 2-digit TCD, a 3-digit w_HCD, the literals "C ",
                    ' "20" and "1", then today's date as yyMMdd. Together these come to 22
                    ' characters.
                    SQL1 = ""
                    SQL1 &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    SQL1 &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    SQL1 &= Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    SQL1 &= Int32.Parse(w_HCD).ToString("000").ToString
                    SQL1 &= "C "
                    SQL1 &= "20"
                    SQL1 &= "1"
                    SQL1 &= Date.Today.ToString("yyMMdd").ToString

                    ' Adds a 4-character era year-month built from HIdukeWA with offset -3 when
                    ' TUKI is on or after 20020601 and HCD is in 1–299 or equals 999. Otherwise
                    ' the offset is -2. IIf evaluates both branches, so both HIdukeWA calls run
                    ' every time.
                    SQL1 &= IIf((tuki.ToString("yyyyMMdd").ToString.CompareTo("20020601") >= 0) _
                                    And _
                                    ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999), _
                                    GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                    GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))


                    ' Adds the DIV column from 保険者マスタ when HCD lies between "001" and "887", and a
                    ' single space otherwise. Because IIf evaluates both arguments, Refer is
                    ' called for every row whatever the HCD.
                    SQL1 &= IIf((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), _
                                Refer("保険者マスタ", "DIV", _
                       "TCD=" & dr("tb1_TCD") & " and " _
                       & "HCD" _
                       & "=" & dr("tb1_HCD")), " ")

                    ' These fields are blank fillers of 13, 13 and 8 characters.
                    SQL1 &= Space(13)          '医科－処方箋
                    SQL1 &= Space(13)          '医科－薬剤

                    SQL1 &= Space(8)

                    ' Each amount field is 13 characters: a sign character ("0" when the value is
                    ' zero or positive, "-" when negative) followed by the absolute value padded
                    ' to 12 digits. For example, 1234 becomes "0000000001234" and -56 becomes
                    ' "-000000000056". There are 15 such fields, 195 characters in all.
                    SQL1 &= IIf((dr("tb1_G0C286") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C286") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C286") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb1_G0C287") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C287") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C287") + 0)).ToString("000000000000").ToString)

                    ' For the month 20080601 with HCD in 1–299 or equal to 999, this field is
                    ' written as thirteen zeros. The same rule applies to G0C289, G0C290, G0C291
                    ' and G0C293. The value is still parsed, because IIf evaluates both branches.
                    SQL1 &= IIf(tuki.ToString("yyyyMMdd").ToString = "20080601" _
                                And _
                                ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999) _
                                , "0000000000000", _
                                IIf((dr("tb1_G0C288") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C288") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C288") + 0)).ToString("000000000000").ToString))

                    SQL1 &= IIf(tuki.ToString("yyyyMMdd").ToString = "20080601" _
                                And _
                                ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999) _
                                , "0000000000000", _
                                IIf((dr("tb1_G0C289") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C289") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C289") + 0)).ToString("000000000000").ToString))

                    SQL1 &= IIf(tuki.ToString("yyyyMMdd").ToString = "20080601" _
                                And _
                                ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999) _
                                , "0000000000000", _
                                IIf((dr("tb1_G0C290") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C290") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C290") + 0)).ToString("000000000000").ToString))

                    SQL1 &= IIf(tuki.ToString("yyyyMMdd").ToString = "20080601" _
                                And _
                                ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999) _
                                , "0000000000000", _
                                IIf((dr("tb1_G0C291") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C291") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C291") + 0)).ToString("000000000000").ToString))

                    ' G0C286, G0C287 and G0C292 have no 20080601 override and always carry the
                    ' row's value.
                    SQL1 &= IIf((dr("tb1_G0C292") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C292") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C292") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf(tuki.ToString("yyyyMMdd").ToString = "20080601" _
                                And _
                                ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999) _
                                , "0000000000000", _
                                IIf((dr("tb1_G0C293") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C293") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb1_G0C293") + 0)).ToString("000000000000").ToString))

                    ' The seven tb2 amounts follow the tb1 ones in column order and use the same
                    ' sign-plus-12-digit layout.
                    SQL1 &= IIf((dr("tb2_G0C294") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C294") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C294") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C295") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C295") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C295") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C296") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C296") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C296") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C297") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C297") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C297") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C298") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C298") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C298") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C299") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C299") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C299") + 0)).ToString("000000000000").ToString)

                    SQL1 &= IIf((dr("tb2_G0C300") + 0) >= 0, "0" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C300") + 0)).ToString("000000000000").ToString _
                                , "-" _
                                & Math.Abs(Decimal.Parse(dr("tb2_G0C300") + 0)).ToString("000000000000").ToString)


                    ' keys1 receives a four-digit year taken from tuki, or from nendo in the
                    ' DBNull branch.
                    If IsDBNull(tuki) = True Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' keys2 classifies the HCD: 0 gives "2C1", 999 gives "2C2", 888 gives "2C3",
                    ' and any other value gives "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1" _
                                    , IIf(dr("tb1_HCD") = 999, "2C2" _
                                    , IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))

                    ' keys3 and keys4 repeat the padded TCD and w_HCD used in the record head, so
                    ' a replaced old code also appears in the key. keys5 matches the "20" literal
                    ' in the record.
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(w_HCD).ToString("000").ToString
                    keys5(DCNT) = "20"

                    ' The record is stored last, at the same index as its keys.
                    ary(DCNT) = SQL1
                Loop
            End If

        Catch ex As Exception
            ' Any failure, including a parse error in one row, is rethrown with a "DGCOS20 "
            ' prefix and the original exception kept as the inner one. Entries already appended
            ' for earlier rows stay in the arrays.
            Throw New Exception("DGCOS20 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        DGCOS20 = True
    End Function

    ''' <summary>
    ''' Accepts only text that parses as a Long under the invariant culture with integer style. This
    ''' style allows surrounding spaces and a leading sign. Nothing and an empty string both throw
    ''' ArgumentException.
    ''' </summary>
    Private Shared Function ToIntegerLiteral(ByVal value As String) As String
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("DGCOS20 invalid code: " & value)
        End If
        ' Returns the trimmed original text, not the parsed number, so " 13 " becomes "13" while
        ' "007" stays "007".
        Return value.Trim()
    End Function

End Class
End Namespace
