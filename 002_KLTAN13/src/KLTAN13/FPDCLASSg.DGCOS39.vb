' Reads monthly amount rows for one prefecture, and optionally one insurer, over a month range.
' Each row becomes a fixed-width text record tagged "39". DGCOS39 builds the SQL and runs it
' through db.ExecuteSql2. For every row it appends the record to ary and key values to keys1 to
' keys5, all at index DCNT, which grows by one per row. The arrays and counter belong to the
' partial class and are not reset here, so each call appends after what earlier calls left.
' DGCOS39ToNumericLiteral checks the prefecture and insurer numbers before they go into the SQL
' text.
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes, because every failure in querying or formatting is
    ''' rethrown rather than turned into False. The month bounds go in as quoted literals with
    ''' single quotes doubled. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every qualifying insurer of the
    ''' prefecture.
    ''' </summary>
    Public Function DGCOS39(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean   'PHASE3-1102

        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2 or a
        ' row fails.
        Dim DR As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim buf As String = ""

        Dim w_TUKI As DateTime
        Dim w_NENDO As DateTime

        Dim wHCD As String
        Dim wKEY As String

        ' G0C571 to G0C580 come from GETUC05 and G0C581 to G0C585 from GETUC02; the loop reads
        ' them back by these tb1_/tb2_ aliases.
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.G0C571 as tb1_G0C571"
        SQLtxt &= ",tb1.G0C572 as tb1_G0C572"
        SQLtxt &= ",tb1.G0C573 as tb1_G0C573"
        SQLtxt &= ",tb1.G0C574 as tb1_G0C574"
        SQLtxt &= ",tb1.G0C575 as tb1_G0C575"
        SQLtxt &= ",tb1.G0C576 as tb1_G0C576"
        SQLtxt &= ",tb1.G0C577 as tb1_G0C577"
        SQLtxt &= ",tb1.G0C578 as tb1_G0C578"
        SQLtxt &= ",tb1.G0C579 as tb1_G0C579"
        SQLtxt &= ",tb1.G0C580 as tb1_G0C580"

        SQLtxt &= ",tb2.G0C581 as tb2_G0C581"
        SQLtxt &= ",tb2.G0C582 as tb2_G0C582"
        SQLtxt &= ",tb2.G0C583 as tb2_G0C583"
        SQLtxt &= ",tb2.G0C584 as tb2_G0C584"
        SQLtxt &= ",tb2.G0C585 as tb2_G0C585"

        SQLtxt &= " from GETUC05 as tb1 "
        ' Being an inner join, a month is read only when both tables have a row for the same
        ' prefecture, insurer and month.
        SQLtxt &= " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        '本体
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both branches apply the same filters: the insurer must exist in 保険者マスタ, its 報告マスタ
            ' G_FPD must be 1, and codes 901 to 914 are excluded. Only the month bounds are
            ' quoted; the prefecture number goes in unquoted after the digits-only check.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                " and   tb1.TCD=" & DGCOS39ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Adds an exact insurer number to the same filters, so only that insurer's rows are
            ' read.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
            " and   tb1.TCD=" & DGCOS39ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
            "   and   tb1.HCD=" & DGCOS39ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGCOS39 = False
        Try
            DR = db.ExecuteSql2(SQLtxt)
            With DR
                ' With no rows nothing is appended and DCNT stays unchanged, yet the function
                ' still returns True.
                If .HasRows = True Then
                    '１件づつ処理
                    While .Read

                        ' Both columns are assigned to DateTime, so a NULL or non-date value here
                        ' raises an error that the Catch rewraps.
                        w_TUKI = .Item("tb1_TUKI")
                        w_NENDO = .Item("tb1_NENDO")

                        ' A result of "0" is treated as no old number, so wKEY falls back to the
                        ' current HCD. Example: HCD 123 with OLDHCD 45 gives wKEY "45", written
                        ' later as "045"; with OLDHCD 0 it gives "123".
                        wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & .Item("tb1_TCD") & " and " & "HCD=" & .Item("tb1_HCD"))
                        If wHCD = "0" Then
                            wHCD = ""
                        End If
                        wKEY = IIf(Not (wHCD = ""), wHCD, .Item("tb1_HCD"))

                        ' DCNT is incremented first and every array is then grown to it, so the
                        ' new row's record and keys share index DCNT. Each ReDim Preserve copies
                        ' the array, so cost grows with the row count.
                        DCNT += 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        ' The record starts with two characters from position 5 of
                        ' GetWareki(NENDO), four from position 5 of GetWarekiYM(TUKI), the
                        ' prefecture as 2 digits, wKEY as 3 digits, "C ", "39", "1" and today's
                        ' date as yyMMdd. Integer.Parse throws if wKEY is not numeric.
                        buf = ""

                        '-------------------------------------------------------------------------------
                        '0000008(9)        診療年月(6)
                        buf += GetWareki(.Item("tb1_NENDO")).Substring(5, 2)
                        ' A later field takes four characters of GetWarekiYM of TUKI shifted by
                        ' HIdukeWA. The shift is -3 "M" when TUKI is on or after 20020601 and HCD
                        ' is 1 to 299 or 999, otherwise -2. Example: TUKI 2005-04 with HCD 150
                        ' uses -3, while HCD 400 uses -2.
                        buf += GetWarekiYM(.Item("tb1_TUKI")).Substring(5, 4)
                        '-------------------------------------------------------------------------------
                        '0000008(9)         都道府県番号(2)
                        buf += Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString
                        '-------------------------------------------------------------------------------
                        '0000002(11)保険者番号(3)
                        buf += Integer.Parse(wKEY).ToString("000").ToString
                        '-------------------------------------------------------------------------------
                        '0000001(14)    介護(1)
                        buf += "C "
                        '''0000002(14)    データ交換情報
                        buf += "39"
                        '-------------------------------------------------------------------------------
                        '0000001(16)    入院(1)
                        buf += "1"
                        '-------------------------------------------------------------------------------
                        '0000007(40)    FPD様式番号
                        buf += Date.Today.ToString("yyMMdd").ToString
                        '------------------------------------------------------------------------------------
                        '0000013(53) その他（13）
                        buf &= IIf(w_TUKI.ToString("yyyyMMdd").ToString >= "20020601" And (.Item("tb1_HCD") >= 1 And .Item("tb1_HCD") <= 299 Or .Item("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))
                        ' Writes DIV from 保険者マスタ for HCD 001 to 887, otherwise a single space, so
                        ' this field's width follows what Refer returns. IIf evaluates both
                        ' branches, so the lookup runs for every row.
                        buf &= IIf(.Item("tb1_HCD") >= "001" And .Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & .Item("tb1_TCD") & " and " & "HCD" & "=" & .Item("tb1_HCD")), " ")
                        ' Together with the next two lines this pads 34 blanks (13+13+8) before
                        ' the amounts.
                        buf &= "             "
                        buf &= "             "
                        ' Fifteen amounts follow, G0C571 to G0C585, each 13 characters wide. Each
                        ' has a sign character, "0" for zero or positive and "-" for negative,
                        ' then the absolute value zero-padded to 12 digits. Example: 1234 gives
                        ' "0000000001234" and -500 gives "-000000000500". The format rounds away
                        ' fractions and does not cut values longer than 12 digits.
                        buf &= "        "
                        '------------------------------------------------------------------------------------
                        '0000012 A 認定を受けた方のうち限度額対象・標準宣言の額　入院分（12）
                        buf &= IIf((.Item("tb1_G0C571") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C571") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C571") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 B 限度額適用・標準負担額減額認定書を提示したことにより請求額から控除した額　入院分（12）
                        buf &= IIf((.Item("tb1_G0C572") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C572") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C572") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 C -- 食事の標準負担額(1~3)【下欄】（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C573") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C573") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C573") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 D -- １３日以上３０日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C574") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C574") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C574") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 E -- ３１日以上60日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C575") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C575") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C575") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 F -- ６１日以上90日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C576") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C576") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C576") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 G -- ９１日以上１２０日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C577") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C577") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C577") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 H -- １２１日以上１５０日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C578") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C578") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C578") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 I -- １５１日以上１８０日以下の標準負担額（入院分）（12）
                        buf &= IIf((.Item("tb1_G0C579") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C579") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C579") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 J --８１日以上１２０日以下の標準負担額（入院分：障害者施設等）（12）
                        buf &= IIf((.Item("tb1_G0C580") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_G0C580") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_G0C580") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 K -- 食事の標準負担額(１~３)【下欄】（療養型介護）（12）
                        buf &= IIf((.Item("tb2_G0C581") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb2_G0C581") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb2_G0C581") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 L -- 食事の標準負担額（１~３）【下欄】（グループホーム）（12）
                        buf &= IIf((.Item("tb2_G0C582") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb2_G0C582") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb2_G0C582") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        '0000012 M -- 食事の標準負担額（１~３）【下欄】（居宅）（12）
                        buf &= IIf((.Item("tb2_G0C583") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb2_G0C583") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb2_G0C583") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        buf &= IIf((.Item("tb2_G0C584") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb2_G0C584") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb2_G0C584") + 0)).ToString("000000000000").ToString)
                        '------------------------------------------------------------------------------------
                        buf &= IIf((.Item("tb2_G0C585") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb2_G0C585") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb2_G0C585") + 0)).ToString("000000000000").ToString)

                        '------------------------------------------------------------------------------------
                        '月初で同月再認定
                        If IsDBNull(w_TUKI) = True Then
                            keys1(DCNT) = w_NENDO.ToString("yyyy")
                        Else
                            keys1(DCNT) = w_TUKI.ToString("yyyy")
                        End If

                        ' Category key by insurer number: 0 gives "2C1", 999 "2C2", 888 "2C3",
                        ' anything else "2C4".
                        keys2(DCNT) = IIf(.Item("tb1_HCD") = 0, "2C1",
                                      IIf(.Item("tb1_HCD") = 999, "2C2",
                                      IIf(.Item("tb1_HCD") = 888, "2C3",
                                      "2C4")))

                        ' keys3 and keys4 repeat the prefecture and insurer digits already written
                        ' into the record, e.g. TCD 7 gives "07" and wKEY 45 gives "045".
                        keys3(DCNT) = Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(wKEY).ToString("000").ToString

                        ' Fixed at "39", the same data code placed in the record.
                        keys5(DCNT) = "39"
                        ' Stored last, so every key for this row is already set at the same index.
                        ary(DCNT) = buf

                    End While

                End If
            End With

        Catch ex As Exception

            ' Every failure is wrapped with the routine name and keeps the original as
            ' InnerException; Finally still disposes the reader.
            Throw New Exception("DGCOS39 " & ex.Message, ex)

        Finally

            If DR IsNot Nothing Then
                DR.Dispose()
            End If

        End Try

        ' Reached only when no exception escaped the Try.
        DGCOS39 = True
        Exit Function

    End Function

    ''' <summary>
    ''' Checks values that are spliced unquoted into the SQL. Nothing becomes empty and surrounding
    ''' spaces are trimmed, after which one or more ASCII digits must remain. Example: " 13 "
    ''' returns "13" and "01" keeps its leading zero, while "", "1a" or "-1" throw
    ''' ArgumentException. The message shows the untrimmed input.
    ''' </summary>
    Private Shared Function DGCOS39ToNumericLiteral(ByVal value As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("数値ではありません: " & value)
        End If
        ' Comparing against '0'c and '9'c accepts only ASCII digits, so full-width digits are
        ' rejected.
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値ではありません: " & value)
            End If
        Next
        Return s
    End Function

End Class
End Namespace
