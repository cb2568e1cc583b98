' Builds fixed-width report lines for content code 12 from GETUB0 rows in a month range for one
' prefecture code and, optionally, one insurer code. DGBOS12 assembles the SQL, with codes checked
' by DGBOS12NumericCode, and reads the rows through the shared db object. Each row becomes one
' string in ary, with sort or group keys in keys1 to keys5 at the same index. DCNT is the shared
' counter for these arrays, so repeated calls append after earlier results rather than replacing
' them.
Imports System.Data.Odbc

Namespace KLTAN13
    Partial Public Class FPDCLASSg

        ''' <summary>
        ''' Returns True once every matching row has been appended to the shared arrays. Any failure
        ''' is rethrown rather than reported through the return value.
        ''' </summary>
        Public Function DGBOS12(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
            Dim rs As OdbcDataReader = Nothing
            Dim sql As String = ""
            Dim result As String = ""
            ' Selects NENDO, TUKI, the two codes and the eleven amount columns G0B170 to G0B180.
            ' The aliases are the names the read loop uses, so they must change together.
            sql = "select "
            sql += " tb1.NENDO as tb1_NENDO"
            sql += ",tb1.TUKI as tb1_TUKI"
            sql += ",tb1.TCD as tb1_TCD"
            sql += ",tb1.HCD as tb1_HCD"
            sql += ",tb1.G0B170 as tb1_G0B170"
            sql += ",tb1.G0B171 as tb1_G0B171"
            sql += ",tb1.G0B172 as tb1_G0B172"
            sql += ",tb1.G0B173 as tb1_G0B173"
            sql += ",tb1.G0B174 as tb1_G0B174"
            sql += ",tb1.G0B175 as tb1_G0B175"
            sql += ",tb1.G0B176 as tb1_G0B176"
            sql += ",tb1.G0B177 as tb1_G0B177"
            sql += ",tb1.G0B178 as tb1_G0B178"
            sql += ",tb1.G0B179 as tb1_G0B179"
            sql += ",tb1.G0B180 as tb1_G0B180"
            sql += " from GETUB0 as tb1 "
            ' With no insurer code, all insurers of the prefecture are read. Both branches add the
            ' same filters: the insurer must exist in 保険者マスタ, its 報告マスタ G_FPD must be 1, and HCD
            ' must not be '901' to '914'. Month bounds are quoted with single quotes doubled,
            ' while codes go in unquoted after DGBOS12NumericCode has checked them.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                sql = sql & " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                    & "  and " & "  tb1.TCD=" & DGBOS12NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                    & "  and " & "  HCD=tb1.HCD)=1" _
                    & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            Else
                ' Same filters as above, plus HCD equal to the given insurer code, which is also
                ' passed through the digit check.
                sql = sql & " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                    & "  and " & "  tb1.TCD=" & DGBOS12NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                    & "  and " & "  tb1.HCD=" & DGBOS12NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                    & "  and " & "  HCD=tb1.HCD)=1" _
                    & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If
            ' The result becomes True only after the reader has been disposed at the end.
            DGBOS12 = False
            Try
                ' An empty result skips the loop, adds nothing to the arrays and still returns
                ' True.
                rs = db.ExecuteSql2(sql)
                If rs.HasRows Then
                    Dim g0B170 As String
                    Dim z0B170 As String
                    Dim g0B171 As String
                    Dim z0B171 As String
                    Dim g0B172 As String
                    Dim z0B172 As String
                    Dim g0B173 As String
                    Dim z0B173 As String
                    Dim g0B174 As String
                    Dim z0B174 As String
                    Dim g0B175 As String
                    Dim z0B175 As String
                    Dim g0B176 As String
                    Dim z0B176 As String
                    Dim g0B177 As String
                    Dim z0B177 As String
                    Dim g0B178 As String
                    Dim z0B178 As String
                    Dim g0B179 As String
                    Dim z0B179 As String
                    Dim g0B180 As String
                    Dim z0B180 As String
                    Dim TCD1 As Integer
                    Dim HCD1 As Integer
                    While rs.Read()
                        ' DT1 is the treatment month and DT2 is the processing date. Both feed the
                        ' header fields and keys2.
                        Dim DT1 As Date = rs("tb1_TUKI")
                        Dim DT2 As Date = rs("tb1_NENDO")
                        ' Looks up an older insurer number for this pair. A "0" from the lookup is
                        ' treated as no replacement.
                        Dim CmbStr As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                        If CmbStr = "0" Then
                            CmbStr = ""
                        End If

                        ' NewHCD is used for the insurer number in the record and in keys4. keys2
                        ' and the DIV lookup still use the row's own HCD.
                        Dim NewHCD As String = IIf(CmbStr <> "", CmbStr, rs("tb1_HCD"))

                        '１２区分（金額）
                        g0B170 = IIf(rs("tb1_G0B170") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B170"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B170"))).ToString("000000000000").ToString)
                        ' Each amount becomes 13 characters: a sign of "0" or "-" followed by the
                        ' absolute value padded to 12 digits. For example, 5678 becomes
                        ' "0000000005678" and -1234 becomes "-000000001234". Each z value is the
                        ' all-zero field of the same width.
                        z0B170 = "0000000000000"
                        g0B171 = IIf(rs("tb1_G0B171") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B171"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B171"))).ToString("000000000000").ToString)
                        z0B171 = "0000000000000"
                        g0B172 = IIf(rs("tb1_G0B172") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B172"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B172"))).ToString("000000000000").ToString)
                        z0B172 = "0000000000000"
                        g0B173 = IIf(rs("tb1_G0B173") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B173"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B173"))).ToString("000000000000").ToString)
                        z0B173 = "0000000000000"
                        g0B174 = IIf(rs("tb1_G0B174") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B174"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B174"))).ToString("000000000000").ToString)
                        z0B174 = "0000000000000"
                        g0B175 = IIf(rs("tb1_G0B175") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B175"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B175"))).ToString("000000000000").ToString)
                        z0B175 = "0000000000000"
                        g0B176 = IIf(rs("tb1_G0B176") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B176"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B176"))).ToString("000000000000").ToString)
                        z0B176 = "0000000000000"
                        g0B177 = IIf(rs("tb1_G0B177") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B177"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B177"))).ToString("000000000000").ToString)
                        z0B177 = "0000000000000"
                        g0B178 = IIf(rs("tb1_G0B178") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B178"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B178"))).ToString("000000000000").ToString)
                        z0B178 = "0000000000000"
                        g0B179 = IIf(rs("tb1_G0B179") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B179"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B179"))).ToString("000000000000").ToString)
                        z0B179 = "0000000000000"
                        g0B180 = IIf(rs("tb1_G0B180") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0B180"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0B180"))).ToString("000000000000").ToString)
                        z0B180 = "0000000000000"

                        With Me
                            ' DCNT is raised before the arrays grow, so DCNT is this row's slot in
                            ' ary and every keys array. Preserve keeps the entries already
                            ' written. keys0 is resized but not filled here.
                            DCNT += 1
                            ReDim Preserve .ary(DCNT)
                            ReDim Preserve .keys0(DCNT)
                            ReDim Preserve .keys1(DCNT)
                            ReDim Preserve .keys2(DCNT)
                            ReDim Preserve .keys3(DCNT)
                            ReDim Preserve .keys4(DCNT)
                            ReDim Preserve .keys5(DCNT)

                            '"集計処理年月"
                            result = ""
                            ' The first two fields take fixed slices, starting at index 5, of the
                            ' strings returned by GetWareki and GetWarekiYM. Those strings must be
                            ' long enough for the slices.
                            result = result & GetWareki(rs("tb1_NENDO")).Substring(5, 2)

                            '"診療年月"
                            result = result & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)

                            '"都道府県番号"
                            With Me
                                ' The prefecture code is written as two digits, so 1 becomes "01".
                                TCD1 = Int32.Parse(rs("tb1_TCD"))
                                result = result & TCD1.ToString("00").ToString

                                '"保険者番号"
                                HCD1 = Int32.Parse(NewHCD)
                                result = result & HCD1.ToString("000").ToString

                                '"区分（Ｂ）"
                                result = result & "B "

                                '"内容コード"
                                result = result & "12"

                                '"情報区分"
                                result = result & "1"

                                ' Today's date is written as yyMMdd, so the same data produces
                                ' different lines on different days.
                                result = result & DateTime.Today.ToString("yyMMdd").ToString
                                result = result & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                                ' The DIV value is used only when HCD falls between "001" and
                                ' "887" as a string comparison, otherwise a single space. IIf
                                ' evaluates both branches, so the DIV lookup runs for every row.
                                result = result & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")

                                '"再々審査年月"
                                result = result & "             "

                                '"再々審査請求管理番号"
                                result = result & "             "

                                '"再々審査通知日"
                                result = result & "        "

                                ' Four all-zero 13-character amount fields fill their positions
                                ' ahead of the eleven amounts.
                                result = result & "0000000000000"
                                result = result & "0000000000000"
                                result = result & "0000000000000"
                                result = result & "0000000000000"

                                ' The real amounts are written only when the processing date is on
                                ' or after 2000-01-01. The check compares yyyyMMdd strings, which
                                ' sort the same way as the dates.
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B170, z0B170)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B171, z0B171)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B172, z0B172)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B173, z0B173)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B174, z0B174)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B175, z0B175)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B176, z0B176)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B177, z0B177)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B178, z0B178)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B179, z0B179)
                                result = result & IIf((DT2.ToString("yyyyMMdd") >= "20000101"), g0B180, z0B180)

                                If IsDBNull(DT1) Then
                                    .keys1(DCNT) = DT2.ToString("yyyy")
                                Else
                                    .keys1(DCNT) = DT1.ToString("yyyy")
                                End If

                                ' The prefix is "1B" when the treatment month is April or May and
                                ' its year differs from the processing year, otherwise "2B". The
                                ' suffix is 1 for HCD 0, 2 for 999, 3 for 888 and 4 for any other
                                ' code. For example, TUKI 2023-05 with NENDO in 2022 and HCD 888
                                ' gives "1B3".
                                .keys2(DCNT) = IIf(((DT1.ToString("yyyyMMdd").ToString().Substring(4, 2) = "04" Or DT1.ToString("yyyyMMdd").ToString().Substring(4, 2) = "05")) And (DT2.ToString("yyyyMMdd").ToString().Substring(0, 4) <> DT1.ToString("yyyyMMdd").ToString().Substring(0, 4)), IIf(rs("tb1_HCD") = 0, "1B1", IIf(rs("tb1_HCD") = 999, "1B2", IIf(rs("tb1_HCD") = 888, "1B3", "1B4"))),
                                    IIf(rs("tb1_HCD") = 0, "2B1", IIf(rs("tb1_HCD") = 999, "2B2", IIf(rs("tb1_HCD") = 888, "2B3", "2B4"))))

                                ' keys3 and keys4 repeat the two-digit and three-digit codes
                                ' written into the record. keys5 marks content code 12.
                                .keys3(DCNT) = Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                                .keys4(DCNT) = Int32.Parse(NewHCD).ToString("000").ToString
                                .keys5(DCNT) = "12"
                                .ary(DCNT) = result
                            End With
                        End With
                    End While
                End If
            Catch ex As Exception
                ' The method name is prefixed to the message, and the original exception is kept
                ' as the inner exception.
                Throw New Exception("DGBOS12 " & ex.Message, ex)
            Finally
                ' The reader is disposed on success and on failure. It stays Nothing only if
                ' ExecuteSql2 throws.
                If rs IsNot Nothing Then
                    rs.Dispose()
                End If
            End Try
            DGBOS12 = True
        End Function

        ''' <summary>
        ''' Accepts only ASCII digits 0 to 9 after trimming, so a value can be placed into SQL
        ''' unquoted. For example, " 13 " returns "13". Values such as "1a", "-5" or full-width
        ''' digits raise ArgumentException.
        ''' </summary>
        Private Shared Function DGBOS12NumericCode(ByVal value As String) As String
            ' Nothing is treated as empty and so raises the "not specified" error below.
            Dim s As String = If(value, "").Trim()
            If s.Length = 0 Then
                Throw New ArgumentException("数値コードが指定されていません。")
            End If
            For Each c As Char In s
                If c < "0"c OrElse c > "9"c Then
                    Throw New ArgumentException("数値コードが不正です。")
                End If
            Next
            Return s
        End Function

    End Class
End Namespace
