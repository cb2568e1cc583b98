' Reads yearly NENB02 rows for one prefecture code (TCD), and optionally one HCD, and turns each
' row into a fixed-width text record for table "19". Each row must have a matching 保険者マスタ entry
' and a 報告マスタ entry whose N_FPD is 1, and its HCD must be outside the listed 901–914 range.
' Records are appended to the class-level array ary. Parallel sort-key arrays keys1–keys5 are
' filled at the same index, and DCNT is the shared counter that indexes them all. Since DCNT and
' the arrays are only grown here and never reset, repeated calls keep appending to the results of
' earlier calls.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' The first two parameters bound tb1.NENDO as quoted string literals, so the BETWEEN compares
    ''' them in the column's own type. The last two are reduced to numbers with Val, so a
    ''' non-numeric value becomes 0. The function returns True on any run that does not throw,
    ''' whether or not any rows matched.
    ''' </summary>
    Public Function DNBOS19(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rc As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim SelS As String = ""
        Dim TxtData As String = ""

        ' Fields N0B271 through N0B285 are selected in order, and they become the fifteen
        ' 13-character amount fields of the record in that same order. Reordering them here or
        ' below changes the record layout.
        SelS = "select "
        SelS &= " tb1.NENDO as tb1_NENDO"
        SelS &= ",tb1.TCD as tb1_TCD"
        SelS &= ",tb1.HCD as tb1_HCD"
        SelS &= ",tb1.N0B271 as tb1_N0B271"
        SelS &= ",tb1.N0B272 as tb1_N0B272"
        SelS &= ",tb1.N0B273 as tb1_N0B273"
        SelS &= ",tb1.N0B274 as tb1_N0B274"
        SelS &= ",tb1.N0B275 as tb1_N0B275"
        SelS &= ",tb1.N0B276 as tb1_N0B276"
        SelS &= ",tb1.N0B277 as tb1_N0B277"
        SelS &= ",tb1.N0B278 as tb1_N0B278"
        SelS &= ",tb1.N0B279 as tb1_N0B279"
        SelS &= ",tb1.N0B280 as tb1_N0B280"
        SelS &= ",tb1.N0B281 as tb1_N0B281"
        SelS &= ",tb1.N0B282 as tb1_N0B282"
        SelS &= ",tb1.N0B283 as tb1_N0B283"
        SelS &= ",tb1.N0B284 as tb1_N0B284"
        SelS &= ",tb1.N0B285 as tb1_N0B285"
        SelS &= ",tb1.TUKI As tb1_TUKI"
        SelS &= " from NENB02 as tb1 "
        '
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' When the fourth parameter is blank, every HCD in the prefecture that passes the
            ' master-table checks is included. The HCD exclusions compare against quoted strings.
            SelS &= " where " &
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                     "   and " &
                     "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                     " and " &
                     "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD)" &
                     " " &
                     " and " &
                     "  (select N_FPD from 報告マスタ" &
                     " where TCD=tb1.TCD" &
                     "   and   HCD=tb1.HCD)=1" &
                     " and " &
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            '
        Else
            ' This branch differs from the one above only in the extra tb1.HCD condition. The HCD
            ' parameter goes through Val, so "012" and "12" select the same rows.
            SelS &= " where " &
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                     "   and " &
                     "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                     "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                     " and " &
                     "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD)" &
                     " " &
                     " and " &
                     "  (select N_FPD from 報告マスタ" &
                     " where TCD=tb1.TCD" &
                     "   and   HCD=tb1.HCD)=1" &
                     " and " &
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            '
        End If

        rc = False
        Try
            ' The reader stays open for the whole loop because every field is read from the
            ' current row while the row is processed.
            rs = db.ExecuteSql2(SelS, -1)           'デフォルトタイムアウト

            If rs.HasRows Then
                '
                'While文開始
                While rs.Read
                    ' New Date(0) equals DateTime.MinValue. Leaving Tuki at that value when
                    ' tb1_TUKI is null is what later makes keys1 fall back to the NENDO year.
                    Dim Tuki As Date = New Date(0)
                    Dim FSTnF0 As Date
                    If IsDBNull(rs("tb1_TUKI")) Then
                    Else
                        Tuki = rs("tb1_TUKI")
                    End If
                    ' NENDO must be convertible by CDate, because its date drives both the year
                    ' key and the cutoff test applied to every amount field.
                    FSTnF0 = CDate(rs("tb1_NENDO"))

                    Dim SHCD As String = ""
                    Dim str_j As String = ""

                    '==================================================
                    'ここから
                    '==================================================
                    SHCD = Refer("保険者マスタ", "OLDHCD",
                                 "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    '
                    If SHCD = "0" Then
                        ' An OLDHCD of "0" is treated as having no old code. In that case str_j
                        ' takes the current HCD; otherwise the old code is used both in the record
                        ' and in keys4.
                        SHCD = ""
                    End If
                    '
                    str_j = CStr(IIf(SHCD <> "", SHCD, rs("tb1_HCD")))

                    ' DCNT is incremented before the arrays are resized, so each new entry lands
                    ' at index DCNT. Each ReDim Preserve copies the existing array, so the cost
                    ' grows with the number of rows already held.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)

                    'SORT KEY
                    ReDim Preserve keys0(DCNT)

                    '西暦発生
                    ReDim Preserve keys1(DCNT)

                    '制度管理コード
                    ReDim Preserve keys2(DCNT)

                    'TCD
                    ReDim Preserve keys3(DCNT)

                    'HCD
                    ReDim Preserve keys4(DCNT)

                    '表番号
                    ReDim Preserve keys5(DCNT)

                    ' A single record is 2+4+2+3+2+2+1+6+4+1+34 header characters plus 15×13
                    ' amount characters, which totals 256 characters as long as the DIV value
                    ' below is a single digit.
                    TxtData = ""    '初期化する

                    ' Substring(5, 2) needs GetWareki to return at least seven characters;
                    ' otherwise it throws, and the exception is rewrapped below.
                    TxtData &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)   '和暦 元号を除いて年度を返す
                    TxtData &= "0000"
                    '都道府県番号
                    TxtData &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '
                    TxtData &= Integer.Parse(str_j).ToString("000").ToString

                    '上2桁
                    TxtData &= "B "
                    '表番号
                    TxtData &= "19"
                    '縦横集計区分
                    TxtData &= "2"
                    '作成年月日
                    TxtData &= Date.Today.ToString("yyMMdd").ToString
                    'レコード種別1
                    TxtData &= "0000"

                    'レコード種別2
                    '0:被保険者60歳未満
                    '7:被保険者60歳以上
                    '9:被扶養者60歳未満
                    '8:被扶養者60歳以上
                    TxtData &= IIf(rs("tb1_HCD") = 0 Or
                              rs("tb1_HCD") = 888 Or
                              rs("tb1_HCD") = 999,
                "0",
                (Refer("保険者マスタ", "DIV",
                               "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)


                    ' These three literals are 34 blank filler characters that keep the amount
                    ' fields at fixed offsets.
                    TxtData &= "             "
                    TxtData &= "             "
                    TxtData &= "        "

                    ' The year test is a string comparison, which is safe because yyyyMMdd is
                    ' fixed-width. Rows before the cutoff write thirteen zeros. Otherwise a sign
                    ' character is followed by the 12-digit absolute value, so -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056". IIf evaluates both branches,
                    ' so Decimal.Parse runs twice whatever the sign is.
                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B271") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B271"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B271"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B272") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B272"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B272"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B273") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B273"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B273"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B274") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B274"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B274"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B275") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B275"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B275"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B276") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B276"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B276"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B277") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B277"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B277"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B278") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B278"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B278"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B279") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B279"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B279"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B280") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B280"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B280"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B281") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B281"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B281"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B282") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B282"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B282"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B283") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B283"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B283"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B284") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B284"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B284"))).ToString("000000000000")),
                            "0000000000000")

                    TxtData &= If(FSTnF0.ToString("yyyyMMdd") >= "20080101",
                        IIf(rs("tb1_N0B285") >= 0,
                            "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B285"))).ToString("000000000000"),
                            "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B285"))).ToString("000000000000")),
                            "0000000000000")

                    ' keys1 holds a four-digit year, taken from TUKI when it is present and from
                    ' NENDO otherwise.
                    If Tuki = DateTime.MinValue Then
                        keys1(DCNT) = FSTnF0.ToString("yyyy")
                    Else
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    End If

                    ' HCD values 0, 999 and 888 map to 121, 122 and 123 respectively, and every
                    ' other HCD maps to 221. As in the record-type field above, HCD 0, 888 and 999
                    ' get special handling. IIf there still evaluates the Refer lookup for them,
                    ' even though "0" is written.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "121",
                          IIf(rs("tb1_HCD") = 999, "122",
                          IIf(rs("tb1_HCD") = 888, "123", "221")))
                    '
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same zero-padded str_j as the record, so an HCD of 7 with no
                    ' old code gives "007" in both places.
                    keys4(DCNT) = Integer.Parse(str_j).ToString("000").ToString
                    keys5(DCNT) = "19"
                    ' ary receives the record only after every key is set, so each key array and
                    ' ary hold the same row at index DCNT.
                    ary(DCNT) = TxtData
                    '
                End While

                '-------------------------------------------
                'ここまで
                '-------------------------------------------

            End If

        Catch ex As Exception
            ' Any failure, whether in the query, a parse or a lookup, is rethrown with the method
            ' name prefixed and the original exception kept as InnerException. Rows added before
            ' the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DNBOS19 " & ex.Message, ex)
            '
        Finally
            '
            If rs IsNot Nothing Then
                ' The reader is disposed on both the normal path and the exception path, which
                ' frees the ODBC reader before the exception propagates.
                rs.Dispose()
            End If
        End Try

        ' rc is reached only after the Try block completes without an exception, so the False set
        ' earlier is never returned.
        rc = True
        Return rc
    End Function
End Class
End Namespace
