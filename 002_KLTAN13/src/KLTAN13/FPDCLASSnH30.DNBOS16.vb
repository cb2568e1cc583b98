' Builds one fixed-width record of record type "16" for each matching NENB02 row of a prefecture
' (and optionally one insurer) over a range of years, and appends it to the class's shared record
' arrays. DNBOS16 composes the SELECT, reads it through db.ExecuteSql2, and resolves insurer codes
' and DIV values with Refer. It formats header and count fields with GetWareki and zero padding.
' Each row advances the shared counter DCNT and grows ary and keys0 to keys5 together, so a record
' and its sort keys share one index and the rows appended here follow whatever DCNT held before
' the call.
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "B_bc* B_明細レイアウト"

#Region "DNBOS16"
    ''' <summary>
    ''' Takes the start and end year as strings compared against NENDO, a prefecture number and an
    ''' insurer number; an empty insurer number selects every insurer in the prefecture. Returns
    ''' True once all rows are appended, including when nothing matched; any failure is rethrown
    ''' rather than returned as False.
    ''' </summary>
    Public Function DNBOS16(
            ByVal g開始年度 As String,
            ByVal g終了年度 As String,
            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2 or a
        ' row conversion throws.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

        ' s holds the SQL text; s2 is reused per row as the record being built.
        Dim s As String = ""
        Dim s2 As String = ""

        '--- NENB + 保険者マスタ
        '(1)対象テーブルの条件に応じて、与えられた条件でＳＥＬＥＣＴする---------------------------------------------------------------
        s = "select "
        ' Each column gets a tb1_ alias, and the read loop looks values up only by these aliases.
        s += " tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        s += ",tb1.N0B226 as tb1_N0B226"
        s += ",tb1.N0B227 as tb1_N0B227"
        s += ",tb1.N0B228 as tb1_N0B228"
        s += ",tb1.N0B229 as tb1_N0B229"
        s += ",tb1.N0B230 as tb1_N0B230"
        s += ",tb1.N0B231 as tb1_N0B231"
        s += ",tb1.N0B232 as tb1_N0B232"
        s += ",tb1.N0B233 as tb1_N0B233"
        s += ",tb1.N0B234 as tb1_N0B234"
        s += ",tb1.N0B235 as tb1_N0B235"
        s += ",tb1.N0B236 as tb1_N0B236"
        s += ",tb1.N0B237 as tb1_N0B237"
        s += ",tb1.N0B238 as tb1_N0B238"
        s += ",tb1.N0B239 as tb1_N0B239"
        s += ",tb1.N0B240 as tb1_N0B240"
        s += ",tb1.TUKI As tb1_TUKI"
        s += " from NENB02 as tb1 "
        ' The two branches differ only in the extra HCD equality when an insurer number is given.
        ' Both keep rows whose insurer exists in 保険者マスタ, whose 報告マスタ N_FPD is 1, and whose HCD is
        ' outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            s = s + " where " +
                    " tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " +
                    "  and " +
                    "  tb1.TCD=" + Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() + " " +
                    "and  " +
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " +
                    " " +
                    "and " +
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " +
                    " and  " +
                    " HCD=tb1.HCD)=1" +
                    " and " +
                      " (tb1.HCD<>'901' and " +
                      "tb1.HCD<>'902' " +
                      "and tb1.HCD<>'903' " +
                      "and tb1.HCD<>'904' " +
                      "and tb1.HCD<>'905' " +
                      "and tb1.HCD<>'906' " +
                      "and tb1.HCD<>'907' " +
                      "and tb1.HCD<>'908' " +
                      "and tb1.HCD<>'909' " +
                      "and tb1.HCD<>'910' " +
                      "and tb1.HCD<>'911' " +
                      "and tb1.HCD<>'912' " +
                      "and tb1.HCD<>'913' " +
                      "and tb1.HCD<>'914')"
        Else
            ' Val is also applied to the insurer number, so only its leading numeric part reaches
            ' the query.
            s = s + " where " +
                    " tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " +
                    "  and " +
                     "  tb1.TCD=" + Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() + " " +
                     "  and " +
                    "  tb1.HCD=" + Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() + " " +
                    "and  " +
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " +
                    " " +
                    "and " +
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " +
                    " and  " +
                    " HCD=tb1.HCD)=1" +
                    " and " +
                      " (tb1.HCD<>'901' and " +
                      "tb1.HCD<>'902' " +
                      "and tb1.HCD<>'903' " +
                      "and tb1.HCD<>'904' " +
                      "and tb1.HCD<>'905' " +
                      "and tb1.HCD<>'906' " +
                      "and tb1.HCD<>'907' " +
                      "and tb1.HCD<>'908' " +
                      "and tb1.HCD<>'909' " +
                      "and tb1.HCD<>'910' " +
                      "and tb1.HCD<>'911' " +
                      "and tb1.HCD<>'912' " +
                      "and tb1.HCD<>'913' " +
                      "and tb1.HCD<>'914') "

        End If

        '//////////////////////////////////////////////////////////////////////////////////////
        DNBOS16 = False '//////////////////////////////////////////////////////////////////////
        '//////////////////////////////////////////////////////////////////////////////////////
        Try
            ' The reader returned here is walked once, forward only.
            dr = db.ExecuteSql2(s, -1)

            If dr.HasRows Then
                While dr.Read() = True
                    ' New DateTime(0) is the minimum date, used as the marker for a NULL TUKI and
                    ' tested again when keys1 is chosen.
                    Dim saishuu2 As New DateTime(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        saishuu2 = dr("tb1_TUKI")
                    End If
                    ' NENDO is read as a date; its year drives both the wareki prefix and the
                    ' cutoffs that decide which count fields are written.
                    Dim d年度2 As DateTime = dr("tb1_NENDO")
                    Dim h保険者コード2 As String
                    Dim h保険者マスタ2 As String = ""
                    ' Looks up OLDHCD for this prefecture and insurer; a non-empty value replaces
                    ' HCD as the three-digit insurer code.
                    h保険者マスタ2 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If h保険者マスタ2 = "0" Then '保険者コードを3ケタにするために 必要
                        h保険者マスタ2 = ""
                    End If
                    ' IIf evaluates both arguments, but the choice is simple: OLDHCD when present,
                    ' otherwise HCD. For example, OLDHCD "0" with HCD 45 gives "045" after the
                    ' padding below.
                    h保険者コード2 = IIf(h保険者マスタ2 <> "", h保険者マスタ2, dr("tb1_HCD"))
                    ' DCNT is shared class state, so the new record lands one past whatever
                    ' earlier calls left.
                    DCNT = DCNT + 1
                    ' Preserve keeps earlier records while all seven arrays grow to the same upper
                    ' bound DCNT. keys0 is resized here but not assigned.
                    ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    ' Resetting s2 stops the previous row's record from carrying over.
                    s2 = ""

                    'レコードシーケンス番号 xxxxxxx   収録関連省令様式（変更）
                    s2 += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    'レコードシーケンス番号 xxxxxxx 収録関連省令様式（空白）（変更）
                    s2 += "0000"
                    '保険者団体を一意に特定する番号 xx
                    s2 += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()

                    '保険者を一意に特定する番号 xxx
                    s2 += Integer.Parse(h保険者コード2).ToString("000").ToString()

                    '被保険者及び被扶養者一人ごとに定めるレコードID 1
                    s2 += "B "

                    '・レコード種別 2
                    s2 += "16"
                    '・様式番号 1
                    s2 += "2"
                    '・作成年月日 6
                    s2 += DateTime.Today.ToString("yyMMdd").ToString()
                    '・業務区分 xxxx
                    s2 += "0000"

                    '--------------------------------------------------------------------------------------------------
                    '(番号 )
                    '保険者番号 xxxxxx
                    s2 &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999,
                     "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())

                    '記号 xxxxxxxxxxxxx
                    '番号 xxxxxxxxxxxxx
                    '枝番 xxxxxxxx
                    s2 += "             "
                    ' The symbol, number and branch-number fields are written as blanks of 13, 13
                    ' and 8 characters.
                    s2 += "             "
                    s2 += "        "

                    '（前期より）加入者数_前期_男性_0-5歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_男性_6-14歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_男性_15-39歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_男性_40-64歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_男性_65-69歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_男性_70-離島分結核分更正分 xxxxxxxxxxxxx
                    '（前期より）加入者数 _前期_女性_0-5歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_女性_6-14歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_女性_15-39歳 xxxxxxxxxxxxx
                    '（前期より）加入者数_前期_女性_40-64歳 xxxxxxxxxxxxx()
                    '（前期より）加入者数_前期_女性_65-69歳 xxxxxxxxxxxxx()
                    '（前期より）加入者数_前期_女性_70-離島分結核分更正分 xxxxxxxxxxxxx()

                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B226") >= 0, Math.Abs(Decimal.Parse(dr("tb1_N0B226"))).ToString("0000000000000").ToString(), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B226"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B227") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B227"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B227"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B228") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B228"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B228"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B229") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B229"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B229"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B230") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B230"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B230"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B231") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B231"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B231"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B232") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B232"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B232"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B233") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B233"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B233"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B234") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B234"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B234"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B235") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B235"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B235"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B236") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B236"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B236"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B237") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B237"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B237"))).ToString("000000000000")), "0000000000000")
                    ' The last three count fields use the opposite test: they carry data only up
                    ' to the 2017 cutoff and are zero-filled for later years. The fixed yyyyMMdd
                    ' strings compare correctly as text.
                    s2 &= If(d年度2.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B238") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B238"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B238"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B239") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B239"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B239"))).ToString("000000000000")), "0000000000000")
                    s2 &= If(d年度2.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B240") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0B240"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0B240"))).ToString("000000000000")), "0000000000000")

                    '========================================================================================
                    If saishuu2 = #1/1/0001# Then
                        ' When TUKI was NULL the marker date matches and the key year falls back
                        ' to NENDO.
                        keys1(DCNT) = d年度2.ToString("yyyy")
                    Else
                        keys1(DCNT) = saishuu2.ToString("yyyy")

                    End If

                    ' Maps the special insurer codes to fixed key values: 0 to "121", 999 to
                    ' "122", 888 to "123", and all other HCD values to "221".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    '========================================================================================



                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' Uses the same resolved insurer code as the record header, so the key and the
                    ' record agree.
                    keys4(DCNT) = Integer.Parse(h保険者コード2).ToString("000").ToString()
                    ' Matches the record type "16" written into the header.
                    keys5(DCNT) = "16"

                    ' The record is stored only after every field and key has been set, so a
                    ' conversion error mid-row leaves this slot unfilled while DCNT has already
                    ' advanced.
                    ary(DCNT) = s2
                End While
            End If


        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException, so
            ' callers can tell which record builder failed.
            Throw New Exception("DNBOS16 " + ex.Message, ex)
        Finally
            ' The reader stays Nothing if ExecuteSql2 threw, hence the check before disposing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Reached only when the Try finished without an exception.
        DNBOS16 = True '//////////////////////////////////////////////////////////////////////
    End Function
#End Region

#End Region

End Class
End Namespace
