' Builds one fixed-width text record for each qualifying GETUF05 row and appends it to arrays
' shared across the class. DGFOS37 builds a query for a TUKI range and one TCD, optionally
' narrowed to one HCD, and runs it through db.ExecuteSql2. Each row becomes a line built from date
' fields, padded codes, master lookups and fifteen signed amounts. The line goes into ary at a new
' index DCNT, with sort keys at the same index in keys1 to keys5. Because DCNT only grows, rows
' from earlier calls stay in place and this call's rows follow them.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Returns True once every row has been read, including when nothing matches; failures surface
    ''' as exceptions, not as False.
    ''' </summary>
    Public Function DGFOS37(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim odrT As OdbcDataReader = Nothing

        Dim SQLtxt As String = ""
        Dim strLine As String = ""

        ' The tb1_ aliases are the names the reader is indexed by below, so a column renamed here
        ' must also be renamed there.
        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"

        SQLtxt += ",tb1.G0F541 as tb1_G0F541"
        SQLtxt += ",tb1.G0F542 as tb1_G0F542"
        SQLtxt += ",tb1.G0F543 as tb1_G0F543"
        SQLtxt += ",tb1.G0F544 as tb1_G0F544"
        SQLtxt += ",tb1.G0F545 as tb1_G0F545"
        SQLtxt += ",tb1.G0F546 as tb1_G0F546"
        SQLtxt += ",tb1.G0F547 as tb1_G0F547"
        SQLtxt += ",tb1.G0F548 as tb1_G0F548"
        SQLtxt += ",tb1.G0F549 as tb1_G0F549"
        SQLtxt += ",tb1.G0F550 as tb1_G0F550"
        SQLtxt += ",tb1.G0F551 as tb1_G0F551"
        SQLtxt += ",tb1.G0F552 as tb1_G0F552"
        SQLtxt += ",tb1.G0F553 as tb1_G0F553"
        SQLtxt += ",tb1.G0F554 as tb1_G0F554"
        SQLtxt += ",tb1.G0F555 as tb1_G0F555"

        SQLtxt += " from GETUF05 as tb1 "

        ' An empty HCD means every HCD under the TCD. Both branches keep the same filters: the row
        ' must exist in 保険者マスタ for its TCD and HCD, its 報告マスタ G_FPD must be 1, and HCD codes 901
        ' to 914 are excluded. Single quotes in the year-month values are doubled so they stay
        ' inside their literals. TCD and HCD are inserted unquoted, so they must be plain numeric
        ' text.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                     & "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                     & "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                     & "  and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Dim flg As Boolean = False

        Try

            odrT = db.ExecuteSql2(SQLtxt)

            ' With no rows, DCNT and the arrays are left exactly as they were.
            If odrT.HasRows = True Then
                While (odrT.Read())

                    ' Both fields are converted implicitly to Date, so they must hold
                    ' date-convertible values.
                    Dim wTUKI As Date = odrT("tb1_TUKI")
                    Dim wNENDO As Date = odrT("tb1_NENDO")

                    ' An OLDHCD of "0" counts as no old code. Example: OLDHCD "0" makes zHCD fall
                    ' back to the row's HCD, while OLDHCD "15" makes zHCD "15", which is written
                    ' as "015".
                    Dim naibuHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & odrT("tb1_TCD") & " and HCD=" & odrT("tb1_HCD"))
                    If naibuHCD = "0" Then
                        naibuHCD = ""
                    End If
                    Dim zHCD As String = IIf(naibuHCD <> "", naibuHCD, odrT("tb1_HCD"))

                    ' DCNT is raised before the resize, so the new upper bound is the slot this
                    ' row fills. Every array gets the same bound, which keeps index DCNT aligned
                    ' across ary and the key arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strLine = ""
                    ' The record opens with 2 characters of GetWareki(NENDO) and 4 of
                    ' GetWarekiYM(TUKI), both taken from offset 5. Then come TCD as 2 digits (5
                    ' gives "05") and zHCD as 3 digits.
                    strLine += GetWareki(odrT("tb1_NENDO")).Substring(5, 2)
                    strLine += GetWarekiYM(odrT("tb1_TUKI")).Substring(5, 4)
                    strLine += Integer.Parse(odrT("tb1_TCD")).ToString("00").ToString
                    strLine += Integer.Parse(zHCD).ToString("000").ToString
                    strLine += "F "
                    strLine += "37"
                    strLine += "1"
                    ' After today's date as six digits comes the period field. yyyyMMdd strings
                    ' compare in date order, so a TUKI on or after 20020601 goes through HIdukeWA
                    ' with -3 months and an earlier one with -2.
                    strLine += DateTime.Today.ToString("yyMMdd").ToString

                    '前期分の場合処理年月の３ヶ月前とする。
                    strLine &= IIf(wTUKI.ToString("yyyyMMdd").ToString >= "20020601",
                                   GetWarekiYM(HIdukeWA(odrT("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                   GetWarekiYM(HIdukeWA(odrT("tb1_TUKI"), -2, "M")).Substring(5, 4))


                    ' The bounds are compared as strings, so "001" to "887" inclusive takes DIV
                    ' from 保険者マスタ and any other code gets a single space. IIf evaluates both
                    ' branches, so this Refer runs for every row.
                    strLine &= IIf(odrT("tb1_HCD") >= "001" And odrT("tb1_HCD") <= "887",
                                   Refer("保険者マスタ", "DIV", "TCD=" & odrT("tb1_TCD") & " and " &
                                                                "HCD" &
                                                                "=" & odrT("tb1_HCD")),
                                         " ")

                    '追加項目　ここから
                    strLine &= "             "                                                'レセプト件数
                    strLine &= "             "                                                '日数
                    strLine &= "        "                                                     '未使用
                    '追加項目　ここまで
                    strLine &= IIf((odrT("tb1_G0F541") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F541") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F541") + 0)).ToString("000000000000").ToString)

                    ' Each amount from G0F541 to G0F555 takes 13 characters: a sign character ('0'
                    ' when zero or positive, '-' when negative) and then the absolute value padded
                    ' to 12 digits. Example: 500 gives "0000000000500" and -1234 gives
                    ' "-000000001234".
                    strLine &= IIf((odrT("tb1_G0F542") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F542") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F542") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F543") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F543") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F543") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F544") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F544") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F544") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F545") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F545") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F545") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F546") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F546") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F546") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F547") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F547") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F547") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F548") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F548") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F548") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F549") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F549") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F549") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F550") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F550") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F550") + 0)).ToString("000000000000").ToString)


                    strLine &= IIf((odrT("tb1_G0F551") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F551") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F551") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F552") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F552") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F552") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F553") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F553") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F553") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F554") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F554") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F554") + 0)).ToString("000000000000").ToString)

                    strLine &= IIf((odrT("tb1_G0F555") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(odrT("tb1_G0F555") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odrT("tb1_G0F555") + 0)).ToString("000000000000").ToString)

                    ' keys1 carries the year as four digits.
                    If IsDBNull(wTUKI) = True Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' HCD is compared numerically here: 0 gives "2F1", 999 gives "2F2", 888 gives
                    ' "2F3" and every other code gives "2F4". keys3 and keys4 repeat the padded
                    ' TCD and HCD written into the line, and keys5 repeats the literal "37".
                    keys2(DCNT) = IIf(odrT("tb1_HCD") = 0, "2F1", IIf(odrT("tb1_HCD") = 999, "2F2", IIf(odrT("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(odrT("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(zHCD).ToString("000").ToString
                    keys5(DCNT) = "37"
                    ' The finished line goes at the same index as its keys, so sorting by the keys
                    ' can carry the line with them.
                    ary(DCNT) = strLine


                End While
            End If

        Catch ex As Exception
            ' The exception is rethrown with the method name added to its message, and the
            ' original is kept as the inner exception.
            Throw New Exception("DGFOS37 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader on failure as well as after a full read.
            If odrT IsNot Nothing Then odrT.Dispose()
        End Try


        flg = True

        Return flg

    End Function


End Class

End Namespace
