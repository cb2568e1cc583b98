' Builds fixed-width output records from NENB0 rows for a range of years within one prefecture
' code, optionally narrowed to one insurer code, and appends them to class-level arrays. The query
' keeps only insurers that exist in 保険者マスタ, have N_FPD = 1 in 報告マスタ, and are not codes 901 to 914.
' Each row read becomes one string in ary. Key values go into keys1 to keys5 at the same index.
' DCNT is the shared counter that decides that index, so repeated calls keep appending after
' earlier output rather than replacing it. Any failure is rethrown with the function name
' prefixed.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year arguments are quoted and compared as text in a BETWEEN, so they must share one
    ''' format. The prefecture and insurer codes go through Val, so non-numeric text yields 0. An
    ''' empty insurer code selects every qualifying insurer in the prefecture.
    ''' </summary>
    Public Function DNBOS02(ByVal g開始年度 As String, ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '-----------------------------------------------------------------------------------------
        ' 処理概要：ＦＰ後期高齢者医療高額個別の出力
        '-----------------------------------------------------------------------------------------
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim REC_ARY As String
        Dim SQLstr As String
        Dim dttmp As Date

        ' The result becomes True only after every row has been processed. Failures leave by the
        ' rethrow in the Catch block instead of returning a value.
        DNBOS02 = False

        ' Every column is aliased with a tb1_ prefix, and the reader looks up fields by exactly
        ' these aliases below, so renaming an alias breaks the matching rs.Item call.
        SQLstr = "select "
        SQLstr = SQLstr & " tb1.NENDO as tb1_NENDO"
        SQLstr = SQLstr & ",tb1.TCD as tb1_TCD"
        SQLstr = SQLstr & ",tb1.HCD as tb1_HCD"
        SQLstr = SQLstr & ",tb1.NYB021 as tb1_NYB021"
        SQLstr = SQLstr & ",tb1.NYB022 as tb1_NYB022"
        SQLstr = SQLstr & ",tb1.N0B016 as tb1_N0B016"
        SQLstr = SQLstr & ",tb1.N0B017 as tb1_N0B017"
        SQLstr = SQLstr & ",tb1.N0B018 as tb1_N0B018"
        SQLstr = SQLstr & ",tb1.N0B019 as tb1_N0B019"
        SQLstr = SQLstr & ",tb1.N0B020 as tb1_N0B020"
        SQLstr = SQLstr & ",tb1.N0B021 as tb1_N0B021"
        SQLstr = SQLstr & ",tb1.N0B022 as tb1_N0B022"
        SQLstr = SQLstr & ",tb1.N0B023 as tb1_N0B023"
        SQLstr = SQLstr & ",tb1.N0B024 as tb1_N0B024"
        SQLstr = SQLstr & ",tb1.N0B025 as tb1_N0B025"
        SQLstr = SQLstr & ",tb1.N0B026 as tb1_N0B026"
        SQLstr = SQLstr & ",tb1.N0B027 as tb1_N0B027"
        SQLstr = SQLstr & ",tb1.N0B028 as tb1_N0B028"
        SQLstr = SQLstr & ",tb1.N0B029 as tb1_N0B029"
        SQLstr = SQLstr & ",tb1.N0B030 as tb1_N0B030"
        SQLstr = SQLstr & ",tb1.TUKI As tb1_TUKI"

        SQLstr = SQLstr & " from NENB0 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year strings are doubled so they stay inside the literal. The
            ' codes become bare numbers through Val, for example "13x" gives "tb1.TCD=13". The
            ' 報告マスタ lookup is a scalar subquery compared with 1, so it expects at most one row per
            ' TCD and HCD. The exclusion list compares HCD as text against '901' to '914'.
            SQLstr = SQLstr & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "'" &
                                                  " and '" & Replace(g終了年度, "'", "''") & "'" &
                                                  "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                                                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                                                    " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
                                                                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" &
                                                                    " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Identical to the other branch except for the extra HCD equality, so any change to
            ' the shared filters must be made in both branches.
            SQLstr = SQLstr & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "'" &
                                                  " and '" & Replace(g終了年度, "'", "''") & "'" &
                                                  "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                                  "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                                                                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                                                    " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
                                                                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" &
                                                                    " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Try
            rs = db.ExecuteSql2(SQLstr, -1)
            ' With no rows, nothing is appended, DCNT is unchanged and the function still returns
            ' True.
            If rs.HasRows = True Then
                While rs.Read                                   'データの無くなる迄繰り返し
                    ' A new Date equals Date.MinValue. It stays that way when TUKI is null, and
                    ' the key logic further down tests for that value.
                    dttmp = New Date
                    If IsDBNull(rs.Item("tb1_TUKI")) = False Then
                        dttmp = rs.Item("tb1_TUKI")
                    End If
                    Dim dtnendo As Date
                    ' NENDO must convert to a Date. A null here throws, and the Catch block wraps
                    ' the error.
                    dtnendo = rs.Item("tb1_NENDO")

                    'H23/02/25
                    Dim OLDHCDSTR As String
                    Dim OLDHCD As String
                    ' Like the DIV lookup below, this lookup filters on HCD and also
                    ' matches TCD. A stored "0" counts as no old code.
                    OLDHCDSTR = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD=" & rs.Item("tb1_HCD"))
                    If OLDHCDSTR = "0" Then
                        OLDHCDSTR = ""
                    End If
                    ' IIf evaluates both branches. OLDHCD falls back to the row's own HCD when no
                    ' old code is stored. The result must parse as an integer, because both the
                    ' record and keys4 format it with Integer.Parse.
                    OLDHCD = IIf(OLDHCDSTR <> "", OLDHCDSTR, rs.Item("tb1_HCD"))


                    '****
                    DCNT += 1       '高額
                    ' DCNT is advanced before the arrays are resized. Each new record therefore
                    ' lands at index DCNT, and all seven arrays stay the same length, so they must
                    ' always be resized together.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    REC_ARY = ""
                    '１．マスターヘッダーレコード
                    '設定１
                    REC_ARY = REC_ARY & GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)

                    REC_ARY = REC_ARY & "0000"
                    '設定２
                    REC_ARY = REC_ARY & Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    '設定３

                    REC_ARY = REC_ARY & Integer.Parse(OLDHCD).ToString("000").ToString

                    '設定４
                    REC_ARY = REC_ARY & "B "
                    '設定５
                    REC_ARY = REC_ARY & "02"
                    '設定６
                    REC_ARY = REC_ARY & "2"
                    '設定７
                    REC_ARY = REC_ARY & Date.Today.ToString("yyMMdd").ToString
                    '設定８
                    REC_ARY = REC_ARY & "0000"

                    '２．共通データレコード
                    '設定１～２
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_HCD") = 0 Or rs.Item("tb1_HCD") = 888 Or rs.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " And " & "HCD" & "=" & rs.Item("tb1_HCD")) + 0).ToString("0").ToString)


                    '設定３
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_NYB021") >= 0,
                                                                 "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_NYB021"))).ToString("000000000000"),
                                                                 "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_NYB021")))).ToString("000000000000"))

                    '設定４
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_NYB022") >= 0,
                                                                 "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_NYB022"))).ToString("000000000000"),
                                                                 "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_NYB022")))).ToString("000000000000"))

                    '設定６
                    REC_ARY = REC_ARY & "        "

                    '設定***********
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20010101",
                                                     IIf(rs.Item("tb1_N0B016") >= 0,
                                                   "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B016"))).ToString("000000000000"),
                                                     "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B016")))).ToString("000000000000")), "0000000000000")
                    ' Each amount field is a sign character followed by 12 digits of the absolute
                    ' value: "0" for zero or positive, "-" for negative. For example, -1234
                    ' becomes "-000000001234" and 500 becomes "0000000000500". The gate compares
                    ' the formatted date as text: NENDO 2000-04-01 gives "20000401", which is not
                    ' after "20010101", so the value is written; any later date writes thirteen
                    ' zeros.
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20010101",
                                                     IIf(rs.Item("tb1_N0B017") >= 0,
                                                   "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B017"))).ToString("000000000000"),
                                                     "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B017")))).ToString("000000000000")), "0000000000000")
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20010101",
                                                     IIf(rs.Item("tb1_N0B018") >= 0,
                                                   "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B018"))).ToString("000000000000"),
                                                     "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B018")))).ToString("000000000000")), "0000000000000")

                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20010101",
                                                     IIf(rs.Item("tb1_N0B019") >= 0,
                                                           "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B019"))).ToString("000000000000"),
                                                             "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B019")))).ToString("000000000000")), "0000000000000")

                    ' This is the last of the five N0B fields gated on the 2001-01-01 cutoff,
                    ' which covers 016 through 020.
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20010101",
                                                     IIf(rs.Item("tb1_N0B020") >= 0,
                                                           "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B020"))).ToString("000000000000"),
                                                             "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B020")))).ToString("000000000000")), "0000000000000")
                    ' N0B021 through N0B025 are written regardless of NENDO. A null in any of
                    ' these fields makes Decimal.Parse throw.
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B021") >= 0,
                                                                "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B021"))).ToString("000000000000"),
                                                                  "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B021")))).ToString("000000000000"))
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B022") >= 0,
                                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B022"))).ToString("000000000000"),
                                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B022")))).ToString("000000000000"))
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B023") >= 0,
                                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B023"))).ToString("000000000000"),
                                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B023")))).ToString("000000000000"))
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B024") >= 0,
                                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B024"))).ToString("000000000000"),
                                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B024")))).ToString("000000000000"))
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B025") >= 0,
                                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B025"))).ToString("000000000000"),
                                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B025")))).ToString("000000000000"))
                    ' N0B026, N0B027 and N0B029 use a second cutoff of 2017-01-01 with the same
                    ' text comparison. Later years get thirteen zeros in these fields.
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20170101",
                                                     IIf(rs.Item("tb1_N0B026") >= 0,
                                                           "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B026"))).ToString("000000000000"),
                                                             "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B026")))).ToString("000000000000")), "0000000000000")
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20170101",
                                                     IIf(rs.Item("tb1_N0B027") >= 0,
                                                           "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B027"))).ToString("000000000000"),
                                                             "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B027")))).ToString("000000000000")), "0000000000000")
                    ' N0B028 sits between gated fields but is always written, so field positions
                    ' do not depend on the date.
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B028") >= 0,
                                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B028"))).ToString("000000000000"),
                                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B028")))).ToString("000000000000"))
                    REC_ARY = REC_ARY & If(dtnendo.ToString("yyyyMMdd") <= "20170101",
                                                     IIf(rs.Item("tb1_N0B029") >= 0,
                                                           "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B029"))).ToString("000000000000"),
                                                             "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B029")))).ToString("000000000000")), "0000000000000")
                    ' N0B030 is always written and closes the record. An amount wider than 12
                    ' digits lengthens its field instead of being cut.
                    REC_ARY = REC_ARY & IIf(rs.Item("tb1_N0B030") >= 0,
                                              "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0B030"))).ToString("000000000000"),
                                                "-" & (Math.Abs(Decimal.Parse(rs.Item("tb1_N0B030")))).ToString("000000000000"))

                    ' When TUKI was present, its year becomes the key. For example, 2019-03-15
                    ' gives "2019"; otherwise the year of NENDO is used.
                    If dttmp = Date.MinValue Then
                        keys1(DCNT) = dtnendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = dttmp.ToString("yyyy")    '振替日付
                    End If
                    ' HCD 0 maps to "121", 999 to "122", 888 to "123", and every other code to
                    ' "221". These are the same three codes that force "0" in the DIV field of the
                    ' record.
                    keys2(DCNT) = IIf(rs.Item("tb1_HCD") = 0, "121",
                                  IIf(rs.Item("tb1_HCD") = 999, "122",
                                   IIf(rs.Item("tb1_HCD") = 888, "123", "221")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record header.
                    keys3(DCNT) = Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(OLDHCD).ToString("000").ToString
                    ' Matches the constant "02" written into the record header.
                    keys5(DCNT) = "02"
                    ' The record is stored at the same index as its keys, so a reader of ary can
                    ' pair each entry with keys1 to keys5.
                    ary(DCNT) = REC_ARY

                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception. Records appended before the
            ' failing row remain in the arrays, and DCNT stays advanced.
            Throw New Exception("DNBOS02 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure alike. rs is still Nothing if the query call itself
            ' threw.
            If rs IsNot Nothing Then rs.Dispose()

        End Try

        ' Reached only when no exception occurred, including the case where the query returned no
        ' rows.
        DNBOS02 = True
    End Function

End Class
End Namespace
