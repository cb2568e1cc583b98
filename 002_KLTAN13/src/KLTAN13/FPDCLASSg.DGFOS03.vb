' Builds one fixed-width text record per row of GETUF0 for a month range and prefecture,
' optionally narrowed to one insurer, and appends each record with its sort keys to the class's
' shared arrays. DGFOS03 first assembles the SQL, then reads rows through db.ExecuteSql2. For each
' row it looks up 保険者マスタ through Refer and formats the date, code and amount fields. The arrays
' ary and keys1 to keys5 share the index DCNT. Each call extends them from the current DCNT, so
' output from earlier calls is kept.
Imports System.Data.Odbc
Imports System.Globalization
Namespace KLTAN13
Partial Public Class FPDCLASSg
    Public Function DGFOS03(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim setdata As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0F031 as tb1_G0F031"
        strSQL += ",tb1.G0F032 as tb1_G0F032"
        strSQL += ",tb1.G0F033 as tb1_G0F033"
        strSQL += ",tb1.G0F034 as tb1_G0F034"
        strSQL += ",tb1.G0F035 as tb1_G0F035"
        strSQL += ",tb1.G0F036 as tb1_G0F036"
        strSQL += ",tb1.G0F037 as tb1_G0F037"
        strSQL += ",tb1.G0F038 as tb1_G0F038"
        strSQL += ",tb1.G0F039 as tb1_G0F039"
        strSQL += ",tb1.G0F040 as tb1_G0F040"
        strSQL += ",tb1.G0F041 as tb1_G0F041"
        strSQL += ",tb1.G0F042 as tb1_G0F042"
        strSQL += ",tb1.G0F043 as tb1_G0F043"
        strSQL += ",tb1.G0F044 as tb1_G0F044"
        strSQL += ",tb1.G0F045 as tb1_G0F045"
        strSQL += " from GETUF0 as tb1 "
        ' The prefecture code is parsed before the Try block, so empty or non-numeric input throws
        ' without the "DGFOS03" prefix. A value such as "07" is written into the SQL as 7 and
        ' compared numerically against TCD.
        Dim 都道府県番号値 As String = Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(CultureInfo.InvariantCulture)
        ' An empty insurer code selects every insurer in the prefecture except HCD 901 through
        ' 914. A row also needs a matching 保険者マスタ row and G_FPD = 1 in 報告マスタ, whose subquery must
        ' return a single value.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted with apostrophes doubled. BETWEEN includes both ends.
            strSQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                & "   and   tb1.TCD=" & 都道府県番号値 _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is parsed like the prefecture code, so a value such as "012"
            ' becomes 12 in the HCD filter.
            Dim 保険者番号値 As String = Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(CultureInfo.InvariantCulture)
            strSQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                & "   and   tb1.TCD=" & 都道府県番号値 _
                & "   and   tb1.HCD=" & 保険者番号値 _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Because Exit Try continues after End Try, a query with no rows still returns True. Any
        ' failure surfaces as an exception instead of False.
        DGFOS03 = False

        Try

            rs = db.ExecuteSql2(strSQL)
            If Not rs.HasRows Then Exit Try
            Dim 月 As DateTime
            Dim 年度 As DateTime
            Dim 一時保管番号 As String

            Do Until rs.Read = False

                月 = CDate(rs("tb1_TUKI"))
                年度 = CDate(rs("tb1_NENDO"))
                '旧保険者番号は「保険者マスタ」テーブルから取得
                Dim 旧保険者番号 As String
                旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                ' An old number of "0" is treated as absent, so the next line falls back to the
                ' row's own HCD.
                If 旧保険者番号 = "0" Then 旧保険者番号 = ""
                一時保管番号 = IIf(旧保険者番号 <> "", 旧保険者番号, rs("tb1_HCD"))

                '----------------------- DCNT = DCNT + 1 被保険者数をインクリメント
                DCNT = DCNT + 1
                ' DCNT is incremented first, and then every array gets upper bound DCNT. That
                ' keeps index DCNT valid and all arrays the same length.
                ReDim Preserve ary(DCNT)
                ReDim Preserve keys0(DCNT)
                ReDim Preserve keys1(DCNT)
                ReDim Preserve keys2(DCNT)
                ReDim Preserve keys3(DCNT)
                ReDim Preserve keys4(DCNT)
                ReDim Preserve keys5(DCNT)

                setdata = ""

                ' The record starts with two characters from position 5 of GetWareki's result for
                ' NENDO, then four from position 5 of GetWarekiYM's result for TUKI.
                setdata = setdata & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                setdata = setdata & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                ' The prefecture is padded to two digits, so 7 becomes "07". The insurer on the
                ' next line is padded to three, so 12 becomes "012", using the old number when one
                ' exists.
                setdata = setdata & Int32.Parse(rs("tb1_TCD")).ToString("00").ToString

                setdata = setdata & Int32.Parse(一時保管番号).ToString("000").ToString
                setdata = setdata & "F "
                setdata = setdata & "03"
                setdata = setdata & "1"
                ' Today's date is written as six digits, yyMMdd.
                setdata = setdata & CDate(Today).ToString("yyMMdd").ToString

                ' Months from the cutoff in the code onward use the month three back; earlier
                ' months use two back. IIf evaluates both HIdukeWA calls, so both must succeed for
                ' every row.
                setdata = setdata & IIf(月.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))

                ' Insurers within 001 to 887 get DIV from 保険者マスタ, and others get one space. The
                ' Refer call also runs for every row because IIf evaluates both branches.
                setdata = setdata & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")

                ' These three lines add 34 blanks in total.
                setdata = setdata & Space(13)
                setdata = setdata & Space(13)
                setdata = setdata & Space(8)
                ' Each amount becomes a sign character ("0" for zero or positive, "-" for
                ' negative) followed by the absolute value in 12 digits. For example, -1234 gives
                ' "-000000001234" and 500 gives "0000000000500". Values of 13 or more digits widen
                ' the field.
                setdata = setdata & IIf(rs("tb1_G0F031") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F031"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F031"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F032") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F032"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F032"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F033") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F033"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F033"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F034") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F034"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F034"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F035") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F035"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F035"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F036") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F036"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F036"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F037") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F037"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F037"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F038") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F038"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F038"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F039") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F039"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F039"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F040") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F040"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F040"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F041") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F041"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F041"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F042") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F042"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F042"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F043") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F043"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F043"))).ToString("000000000000").ToString)
                setdata = setdata & IIf(rs("tb1_G0F044") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F044"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F044"))).ToString("000000000000").ToString)
                ' G0F031 through G0F045 are 15 amounts, adding 195 characters when no value
                ' overflows.
                setdata = setdata & IIf(rs("tb1_G0F045") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F045"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F045"))).ToString("000000000000").ToString)

                ' keys1 receives the four-digit year of the TUKI month.
                If IsDBNull(月) Then
                    keys1(DCNT) = 年度.ToString("yyyy")
                Else
                    keys1(DCNT) = 月.ToString("yyyy")
                End If

                ' keys2 classifies the row's own HCD, not the old number: 0 gives "2F1", 999 gives
                ' "2F2", 888 gives "2F3", and any other value gives "2F4".
                keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2F1", IIf(rs("tb1_HCD") = 999, "2F2", IIf(rs("tb1_HCD") = 888, "2F3", "2F4")))
                keys3(DCNT) = Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                ' keys4 matches the insurer digits in the record, so the old number is used here
                ' when present.
                keys4(DCNT) = Int32.Parse(一時保管番号).ToString("000").ToString
                keys5(DCNT) = "03"
                ' The record is stored at the same index as its keys so later code can pair them.
                ary(DCNT) = setdata

            Loop


        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException. Finally disposes the reader on both paths.
            Throw New Exception("DGFOS03 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' This line is reached after every row is read or when no rows matched.
        DGFOS03 = True

    End Function

End Class
End Namespace
