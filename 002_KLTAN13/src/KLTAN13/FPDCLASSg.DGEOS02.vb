' Builds fixed-width report records for one prefecture, and optionally one insurer, from GETUE0
' rows in a year-month range. Each record and its sort keys are appended to arrays shared across
' the class. DGEOS02 builds the query and reads rows through db.ExecuteSql2. It resolves the
' insurer number with Refer against 保険者マスタ, then writes header fields followed by fifteen signed
' 13-character amounts. DCNT, ary and keys0–keys5 are class-level state that this method only
' grows, so records from earlier calls stay and new ones follow them.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Namespace KLTAN13
Partial Public Class FPDCLASSg

    '事業主工場別出力（119）
    Public Function DGEOS02(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim SQLtext As String = ""
        Dim tField1 As String = ""
        SQLtext = "select "
        SQLtext &= " tb1.NENDO as tb1_NENDO"
        SQLtext &= ",tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.TCD as tb1_TCD"
        SQLtext &= ",tb1.HCD as tb1_HCD"
        SQLtext &= ",tb1.G0E016 as tb1_G0E016"
        SQLtext &= ",tb1.G0E017 as tb1_G0E017"
        SQLtext &= ",tb1.G0E018 as tb1_G0E018"
        SQLtext &= ",tb1.G0E019 as tb1_G0E019"
        SQLtext &= ",tb1.G0E020 as tb1_G0E020"
        SQLtext &= ",tb1.G0E021 as tb1_G0E021"
        SQLtext &= ",tb1.G0E022 as tb1_G0E022"
        SQLtext &= ",tb1.G0E023 as tb1_G0E023"
        SQLtext &= ",tb1.G0E024 as tb1_G0E024"
        SQLtext &= ",tb1.G0E025 as tb1_G0E025"
        SQLtext &= ",tb1.G0E026 as tb1_G0E026"
        SQLtext &= ",tb1.G0E027 as tb1_G0E027"
        SQLtext &= ",tb1.G0E028 as tb1_G0E028"
        SQLtext &= ",tb1.G0E029 as tb1_G0E029"
        SQLtext &= ",tb1.G0E030 as tb1_G0E030"
        SQLtext &= " from GETUE0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year-month bounds are quoted with embedded quotes doubled. The prefecture number
            ' goes through CLng, so a blank or non-numeric value throws before any query runs.
            SQLtext &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' Rows are kept only when the insurer exists in 保険者マスタ and its 報告マスタ G_FPD flag is 1.
            ' Insurer codes 901 to 914 are always excluded.
            SQLtext &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLtext &= " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and   " & "HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' When an insurer number is given, this branch adds an HCD equality filter, again
            ' through CLng. Otherwise all qualifying insurers of the prefecture are returned.
            SQLtext &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQLtext &= "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQLtext &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQLtext &= " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and   " & "HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False only until the end. Failures surface as exceptions rather than a
        ' False return.
        DGEOS02 = False

        Try
            dbReader = db.ExecuteSql2(SQLtext)
            ' An empty result skips the loop and still returns True, leaving the shared arrays
            ' unchanged.
            If Not dbReader.HasRows Then
                GoTo processExit
            End If
            While dbReader.Read = True

                ' TUKI is read as the review month and NENDO as the fiscal-year date. Both feed
                ' the date cutoffs and keys below.
                Dim tmpNENDO As Date = dbReader("tb1_TUKI")
                Dim tmpNENDO2 As Date = dbReader("tb1_NENDO")
                ' An OLDHCD of "0" counts as absent. The record then carries the current HCD,
                ' otherwise the old number. For example, OLDHCD "0" with HCD 123 gives tHCD 123.
                Dim GOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbReader("tb1_TCD") & " and " & "HCD=" & dbReader("tb1_HCD"))
                If GOLDHCD = "0" Then
                    GOLDHCD = ""
                End If
                Dim tHCD As String = IIf(GOLDHCD <> "", GOLDHCD, dbReader("tb1_HCD"))

                '
                '   保険者のレコード数をカウントする
                '
                DCNT += 1
                ' Every array is grown by one slot before the loop writes into it. This keeps
                ' index DCNT aligned across ary and all key arrays.
                ReDim Preserve ary(DCNT)
                ReDim Preserve keys0(DCNT)
                ReDim Preserve keys1(DCNT)
                ReDim Preserve keys2(DCNT)
                ReDim Preserve keys3(DCNT)
                ReDim Preserve keys4(DCNT)
                ReDim Preserve keys5(DCNT)

                '
                '    固定
                '
                tField1 = ""

                '会計年度
                tField1 &= GetWareki(dbReader("tb1_NENDO")).Substring(5, 2)
                '審査対象年月
                tField1 &= GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)

                '都道府県番号
                tField1 &= Integer.Parse(dbReader("tb1_TCD")).ToString("00").ToString
                '保険者番号

                tField1 &= Integer.Parse(tHCD).ToString("000").ToString
                'データ種別コード
                tField1 &= "E "
                'データコード
                tField1 &= "02"
                'データ区分
                tField1 &= "1"
                'ファイル作成年月日
                tField1 &= Date.Today.ToString("yyMMdd").ToString

                ' After the creation date comes the review year-month again. A division code
                ' follows for HCD values between "001" and "887", which are compared as strings;
                ' any other HCD gets a single space.
                tField1 &= GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)
                tField1 &= IIf(dbReader("tb1_HCD") >= "001" And dbReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dbReader("tb1_TCD") & " and " & "HCD" & "=" & dbReader("tb1_HCD")), " ")
                ' These three literals pad 34 blank characters between the header and the amount
                ' fields.
                tField1 &= "             "
                tField1 &= "             "
                ' Each amount takes 13 characters: a sign character, "0" or "-", then the absolute
                ' value padded to 12 digits. For example, -1234 becomes "-000000001234" and 500
                ' becomes "0000000000500".
                tField1 &= "        "
                '決算・精算額　２　総計
                tField1 &= IIf(dbReader("tb1_G0E016") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E016"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E016"))).ToString("000000000000").ToString)
                '決算・精算額　２－１ 療養の給付

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E017") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E017"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E017"))).ToString("000000000000").ToString))

                '決算・精算額　２－２ 入院時食事療養費

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E018") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E018"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E018"))).ToString("000000000000").ToString))

                '決算・精算額　２－３ 訪問看護療養費

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E019") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E019"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E019"))).ToString("000000000000").ToString))

                '決算・精算額　３　現金給付
                tField1 &= IIf(dbReader("tb1_G0E020") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E020"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E020"))).ToString("000000000000").ToString)

                '決算・精算額　３－１ 法第54条第1項に規定する療養費

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E021") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E021"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E021"))).ToString("000000000000").ToString))

                '決算・精算額　３－２ 高額療養費

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E022") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E022"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E022"))).ToString("000000000000").ToString))

                '決算・精算額　３－２－１ 現金給付

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E023") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E023"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E023"))).ToString("000000000000").ToString))

                '決算・精算額　３－２－２ 附加給付

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E024") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E024"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E024"))).ToString("000000000000").ToString))

                '決算・精算額　４　移送費

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E025") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E025"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E025"))).ToString("000000000000").ToString))

                '決算・精算額　５　付加金

                tField1 &= If(tmpNENDO.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(dbReader("tb1_G0E026") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E026"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E026"))).ToString("000000000000").ToString))

                '決算・精算額　６　その他 (被保険者班島・救出活動関係)

                tField1 &= If(tmpNENDO2.ToString("yyyyMMdd") >= "20180101", "0000000000000", IIf(dbReader("tb1_G0E027") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E027"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E027"))).ToString("000000000000").ToString))

                '決算・精算額　６　 (輸血関係)

                tField1 &= If(tmpNENDO2.ToString("yyyyMMdd") >= "20180101", "0000000000000", IIf(dbReader("tb1_G0E028") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E028"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E028"))).ToString("000000000000").ToString))

                '決算・精算額　　

                tField1 &= IIf(dbReader("tb1_G0E029") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E029"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E029"))).ToString("000000000000").ToString)

                '過年度分　　
                tField1 &= IIf(dbReader("tb1_G0E030") >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E030"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0E030"))).ToString("000000000000").ToString)


                If IsDBNull(tmpNENDO) Then
                    keys1(DCNT) = tmpNENDO2.ToString("yyyy")
                Else
                    keys1(DCNT) = tmpNENDO.ToString("yyyy")
                End If

                ' The prefix is "1" when the review month is April or May and its year differs
                ' from NENDO's year, otherwise "2". The suffix is E1 for HCD 0, E2 for 999, E3 for
                ' 888 and E4 for the rest. For example, TUKI 2020-05 with NENDO 2019 and HCD 123
                ' gives "1E4".
                keys2(DCNT) = IIf((tmpNENDO.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tmpNENDO.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And tmpNENDO2.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tmpNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dbReader("tb1_HCD") = 0, "1E1", IIf(dbReader("tb1_HCD") = 999, "1E2", IIf(dbReader("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dbReader("tb1_HCD") = 0, "2E1", IIf(dbReader("tb1_HCD") = 999, "2E2", IIf(dbReader("tb1_HCD") = 888, "2E3", "2E4"))))

                ' The prefecture and insurer keys use the same zero-padding as the record. The
                ' insurer key therefore follows the resolved old number when one exists.
                keys3(DCNT) = Integer.Parse(dbReader("tb1_TCD")).ToString("00").ToString
                keys4(DCNT) = Integer.Parse(tHCD).ToString("000").ToString
                keys5(DCNT) = "02"

                ' The finished record goes into the same slot as its keys. Callers can then sort
                ' or group records by the key arrays.
                ary(DCNT) = tField1

            End While

        Catch ex As Exception

            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGEOS02 " & ex.Message, ex)

        Finally
            ' Disposal also runs on the jump to processExit for empty results, because leaving the
            ' Try block runs Finally.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If

        End Try


processExit:

        ' This point is reached after every row is processed or when there were none.
        DGEOS02 = True

    End Function
End Class
End Namespace
