' Reads monthly rows from GETUC0 for one prefecture code and a month range, optionally narrowed to
' one insurer, and turns each row into a fixed-width text record. DGCOS09 builds the SQL, runs it
' through db.ExecuteSql2, and for each row calls Refer twice against 保険者マスタ, once for the old
' insurer code and once for DIV. It then appends the record to ary and its sort keys to keys1
' through keys5, all at the shared index DCNT. DGCOS09NumericCode turns the prefecture and insurer
' arguments into plain integers before they go into the SQL. DCNT and the arrays are class state,
' so repeated calls append rather than replace.
Imports System.Math
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Both month arguments are compared as text against TUKI, so they must be written in the same
    ''' format as that column. The method returns True whenever it finishes, including when nothing
    ''' matches; any failure is raised as an exception, and False is never returned.
    ''' </summary>
    Public Function DGCOS09(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim WW_SQL_Border As String = ""
        Dim WW_WK As String = ""
        Dim WW_H As String
        Dim WW_GES As Date
        Dim WW_NENDO As Date

        WW_SQL_Border = "select "
        WW_SQL_Border += " tb1.NENDO as tb1_NENDO"
        WW_SQL_Border += ",tb1.TUKI as tb1_TUKI"
        WW_SQL_Border += ",tb1.TCD as tb1_TCD"
        WW_SQL_Border += ",tb1.HCD as tb1_HCD"
        WW_SQL_Border += ",tb1.G0C121 as tb1_G0C121"
        WW_SQL_Border += ",tb1.G0C122 as tb1_G0C122"
        WW_SQL_Border += ",tb1.G0C123 as tb1_G0C123"
        WW_SQL_Border += ",tb1.G0C124 as tb1_G0C124"
        WW_SQL_Border += ",tb1.G0C125 as tb1_G0C125"
        WW_SQL_Border += ",tb1.G0C126 as tb1_G0C126"
        WW_SQL_Border += ",tb1.G0C127 as tb1_G0C127"
        WW_SQL_Border += ",tb1.G0C128 as tb1_G0C128"
        WW_SQL_Border += ",tb1.G0C129 as tb1_G0C129"
        WW_SQL_Border += ",tb1.G0C130 as tb1_G0C130"
        WW_SQL_Border += ",tb1.G0C131 as tb1_G0C131"
        WW_SQL_Border += ",tb1.G0C132 as tb1_G0C132"
        WW_SQL_Border += ",tb1.G0C133 as tb1_G0C133"
        WW_SQL_Border += ",tb1.G0C134 as tb1_G0C134"
        WW_SQL_Border += ",tb1.G0C135 as tb1_G0C135"

        WW_SQL_Border += " from GETUC0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture, while a non-empty one
        ' adds an exact HCD match. Both branches require a matching row in 保険者マスタ and G_FPD = 1 in
        ' 報告マスタ, and they exclude HCD 901 through 914. Quotes in the month strings are doubled so
        ' the values stay inside their SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            WW_SQL_Border &= " where " _
                     & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                     & " and   tb1.TCD=" & DGCOS09NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                     & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            WW_SQL_Border &= " where " _
                     & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                     & " and   tb1.TCD=" & DGCOS09NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                     & "   and   tb1.HCD=" & DGCOS09NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                     & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        rtn = False

        Try
            ' Any error from the query or from the row loop below reaches the Catch block and is
            ' rethrown with the method name as a prefix.
            dr = db.ExecuteSql2(WW_SQL_Border)


            ' With no rows, DCNT and the arrays are left unchanged.
            If dr.HasRows Then

                Do While dr.Read

                    ' TUKI and NENDO are assigned into Date variables, so each value must convert
                    ' to a date or the row raises an exception.
                    WW_GES = dr("tb1_TUKI")
                    WW_NENDO = dr("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old code. When an old code exists, it replaces
                    ' the current HCD in both the record and keys4.
                    WW_WK = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))

                    If WW_WK = "0" Then
                        WW_WK = ""
                    End If

                    WW_H = IIf(WW_WK <> "", WW_WK, dr("tb1_HCD"))

                    ' DCNT is incremented before the resize, so the new row always goes to index
                    ' DCNT. The seven arrays are grown together so that index DCNT lines up across
                    ' ary and all the key arrays.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WW_WK = ""

                    ' The record starts with two characters from the era form of NENDO, then four
                    ' from the era form of TUKI. Next come TCD padded to two digits and WW_H
                    ' padded to three, so TCD 7 and WW_H "12" give "07012". After these come the
                    ' fixed "C 091" and today's date as yyMMdd.
                    WW_WK &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    WW_WK &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    WW_WK &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    WW_WK &= Integer.Parse(WW_H).ToString("000").ToString
                    WW_WK &= "C "
                    WW_WK &= "09"
                    WW_WK &= "1"
                    WW_WK &= Date.Today.ToString("yyMMdd").ToString
                    ' This field is a month shifted back from TUKI, and the size of the shift
                    ' depends on the row. It moves three months for rows from 20020601 onward
                    ' whose HCD is 1–299 or 999, and two months for all others. For example, April
                    ' 2003 with HCD 100 gives January 2003, while HCD 500 gives February 2003. The
                    ' yyyyMMdd strings have a fixed width, so the text comparison follows date
                    ' order.
                    WW_WK &= IIf((WW_GES.ToString("yyyyMMdd").ToString >= "20020601" And _
                                 ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or _
                                   dr("tb1_HCD") = 999)), _
                                 GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                 GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' When HCD lies between "001" and "887", DIV is read from 保険者マスタ for the same
                    ' TCD and HCD. Any other HCD gets a single blank.
                    WW_WK &= IIf((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887"), _
                                  Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                                  " ")


                    ' Thirty-four blanks fill the positions between the header fields and the
                    ' amounts.
                    WW_WK &= "             "
                    WW_WK &= "             "
                    WW_WK &= "        "

                    ' Each amount is 13 characters: "0" for zero or positive, "-" for negative,
                    ' then twelve digits of the absolute value (-1234 gives "-000000001234").
                    ' Months from the cutoff onward get all zeros, and Decimal.Parse does not run
                    ' on those rows.
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C121") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C121"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C121"))).ToString("000000000000").ToString))
                    ' The same 13-character rule applies to each column from G0C122 through
                    ' G0C135, in column order, giving fifteen amounts in all.
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C122") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C122"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C122"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C123") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C123"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C123"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C124") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C124"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C124"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C125") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C125"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C125"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C126") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C126"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C126"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C127") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C127"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C127"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C128") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C128"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C128"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C129") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C129"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C129"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C130") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C130"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C130"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C131") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C131"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C131"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C132") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C132"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C132"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C133") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C133"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C133"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C134") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C134"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C134"))).ToString("000000000000").ToString))
                    WW_WK &= If(WW_GES.ToString("yyyyMMdd").ToString >= "20021201", _
                                   "0000000000000", _
                                   IIf(dr("tb1_G0C135") >= 0, _
                                       "0" & Abs(Decimal.Parse(dr("tb1_G0C135"))).ToString("000000000000").ToString, _
                                       "-" & Abs(Decimal.Parse(dr("tb1_G0C135"))).ToString("000000000000").ToString))


                    If IsDBNull(WW_GES) Then
                        keys1(DCNT) = WW_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = WW_GES.ToString("yyyy")
                    End If

                    ' The keys classify HCD: 0 becomes "2C1", 999 becomes "2C2", 888 becomes
                    ' "2C3", and any other code becomes "2C4". keys1 holds the four-digit year of
                    ' the month value.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))

                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the padded TCD and WW_H from the record, and keys5
                    ' repeats its "09", so the keys agree with the record text at the same index.
                    keys4(DCNT) = Integer.Parse(WW_H).ToString("000").ToString
                    keys5(DCNT) = "09"

                    ' The finished record is stored at the same index as its keys.
                    ary(DCNT) = WW_WK

                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("DGCOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success, on an empty result, and after an exception.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        rtn = True

        Return rtn
    End Function

    ''' <summary>
    ''' Parses with invariant culture and integer style, which accepts surrounding spaces and a
    ''' leading sign, then writes the number back without padding, so "07" becomes "7". Empty or
    ''' non-numeric text throws FormatException, and values beyond the Long range throw
    ''' OverflowException, so in both cases no query is run.
    ''' </summary>
    Private Shared Function DGCOS09NumericCode(ByVal value As String) As String
        Return Long.Parse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
