' Builds fixed-width text records from GETUB0 rows that fall in a month range for one prefecture
' number, and optionally for one insurer number. Each row becomes one line, stored in the
' class-level array ary. Matching entries are stored in keys1 to keys5 at the same DCNT index,
' holding a year, a category code, the prefecture number, the insurer number and the record id
' "14". The reader is always disposed. A failure surfaces as a wrapped exception, not as a False
' result, and rows already appended stay in the arrays.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are compared as strings by BETWEEN. The prefecture and insurer numbers pass
    ''' through Val, so non-numeric text becomes 0; for example, Val("13") gives 13 and Val("x")
    ''' gives 0. An empty insurer number selects every insurer of the prefecture.
    ''' </summary>
    Public Function DGBOS14(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim MSQL As String = ""
        Dim ls As String = ""
        Dim msg As String = ""
        Dim cnt As Integer = 0
        '--TB1--
        Dim 月 As Date
        Dim 年度 As Date
        Dim hcdName As String
        Dim hcd As String

        ' Every column gets a tb1_ alias, and the reader loop looks columns up by those aliases.
        MSQL = "select "

        MSQL += " tb1.NENDO as tb1_NENDO"
        MSQL += ",tb1.TUKI as tb1_TUKI"
        MSQL += ",tb1.TCD as tb1_TCD"
        MSQL += ",tb1.HCD as tb1_HCD"

        MSQL += ",tb1.G0B196 as tb1_G0B196"
        MSQL += ",tb1.G0B197 as tb1_G0B197"
        MSQL += ",tb1.G0B198 as tb1_G0B198"
        MSQL += ",tb1.G0B199 as tb1_G0B199"
        MSQL += ",tb1.G0B200 as tb1_G0B200"
        MSQL += ",tb1.G0B201 as tb1_G0B201"
        MSQL += ",tb1.G0B202 as tb1_G0B202"
        MSQL += ",tb1.G0B205 as tb1_G0B205"
        MSQL += ",tb1.G0B206 as tb1_G0B206"
        MSQL += ",tb1.G0B207 as tb1_G0B207"
        MSQL += ",tb1.G0B208 as tb1_G0B208"
        MSQL += ",tb1.G0B209 as tb1_G0B209"
        MSQL += ",tb1.G0B210 as tb1_G0B210"

        MSQL += " from GETUB0 as tb1 "

        ' Rows are kept only if the same TCD/HCD pair exists in 保険者マスタ, its 報告マスタ G_FPD equals 1,
        ' and HCD is not one of 901 to 914. Single quotes in the month strings are doubled so they
        ' stay inside the SQL literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            MSQL += " where " &
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and " &
                    "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " &
                    "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This branch uses the same filters and also pins HCD to the numeric insurer number,
            ' so "012" is matched as 12.
            MSQL += " where " &
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and " &
                    "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " &
                    "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Dim cCUL As Integer = 0

        '-----------------
        '--TB1--
        DGBOS14 = False
        Try
            rd = db.ExecuteSql2(MSQL)

            ' With no rows, nothing is appended and the method still returns True.
            If (rd.HasRows) Then
                While rd.Read()
                    月 = rd("tb1_TUKI")
                    年度 = rd("tb1_NENDO")
                    ' A non-empty OLDHCD from the insurer master replaces HCD in the output. The
                    ' value "0" counts as empty, so in that case tb1_HCD is used.
                    hcdName = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If hcdName = "0" Then hcdName = ""
                    hcd = IIf(hcdName <> "", hcdName, rd("tb1_HCD"))

                    ' DCNT is raised before resizing, so this method never fills index 0. ReDim
                    ' Preserve keeps earlier entries, and ary and the key arrays are resized
                    ' together so their indexes stay aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Dim csv As String = ""

                    ls = ""
                    'ファイル区分
                    ls += GetWareki(rd("tb1_NENDO")).Substring(5, 2)
                    ls += GetWarekiYM(rd("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    ls += Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    '点検対象者保険者番号
                    ls += Integer.Parse(hcd).ToString("000").ToString
                    'レセプト番号
                    ls += "B "
                    ls += "14"    '記録識別番号
                    ls += "1"    '特定健診等データ区分
                    '作成年月日
                    ls += Date.Today.ToString("yyMMdd").ToString
                    '対象年月
                    ls += GetWarekiYM(rd("tb1_TUKI")).Substring(5, 4)

                    '請求点数
                    ls &= IIf((rd("tb1_HCD") >= "001" And rd("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " and " & "HCD" & "=" & rd("tb1_HCD")), " ")

                    ' The field before this is the DIV lookup, used only when HCD sorts between
                    ' "001" and "887" as a string; otherwise it is a single space. These three
                    ' runs add 34 blank characters.
                    ls += "             "
                    ls += "             "
                    ' Each count field after this is 13 characters: "0" or "-" followed by the
                    ' absolute value padded to 12 digits. For example, 45 becomes "0000000000045"
                    ' and -45 becomes "-000000000045". Adding 0 forces the database value into a
                    ' number before the sign test.
                    ls += "        "

                    '初回訪問加算
                    ls &= IIf(rd("tb1_G0B196") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B196") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B196") + 0)).ToString("000000000000").ToString)
                    '生活機能の低下につながる内臓疾患等の医学的知見を有する者
                    ls &= IIf(rd("tb1_G0B197") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B197") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B197") + 0)).ToString("000000000000").ToString)
                    'BMI
                    ls &= IIf(rd("tb1_G0B198") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B198") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B198") + 0)).ToString("000000000000").ToString)
                    '生活機能の低下につながる歩行速度
                    ls &= IIf(rd("tb1_G0B199") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B199") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B199") + 0)).ToString("000000000000").ToString)
                    '生活機能の低下につながる開眼片足立ち
                    ls &= IIf(rd("tb1_G0B200") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B200") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B200") + 0)).ToString("000000000000").ToString)
                    '生活機能の低下につながる咀嚼の状況
                    ls &= IIf(rd("tb1_G0B201") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B201") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B201") + 0)).ToString("000000000000").ToString)
                    '服薬
                    ls &= IIf(rd("tb1_G0B202") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B202") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B202") + 0)).ToString("000000000000").ToString)

                    '口腔機能の向上----------------------------------------------------
                    ls += "0000000000000"   'サロンでの実施期間
                    ' These constant zero fields keep the later columns at their fixed positions.
                    ls += "0000000000000"   '集団での実施期間
                    '------------------------------------------------------------------

                    '栄養改善
                    ls &= IIf(rd("tb1_G0B205") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B205") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B205") + 0)).ToString("000000000000").ToString)
                    '睡眠
                    ls &= IIf(rd("tb1_G0B206") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B206") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B206") + 0)).ToString("000000000000").ToString)
                    '喫緊会改善
                    ls &= IIf(rd("tb1_G0B207") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B207") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B207") + 0)).ToString("000000000000").ToString)
                    '喫緊会禁煙
                    ls &= IIf(rd("tb1_G0B208") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B208") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B208") + 0)).ToString("000000000000").ToString)
                    '研修会等参加
                    ls &= IIf(rd("tb1_G0B209") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B209") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B209") + 0)).ToString("000000000000").ToString)
                    '集団での介入の実施期間
                    ls &= IIf(rd("tb1_G0B210") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0B210") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rd("tb1_G0B210") + 0)).ToString("000000000000").ToString)


                    ''取得情報・ファイル参照
                    If IsDBNull(月) = True Then
                        keys1(DCNT) = 年度.ToString("yyyy")   'ファイル作成年月
                    Else
                        ' keys1 receives the four-digit calendar year of TUKI.
                        keys1(DCNT) = 月.ToString("yyyy")   'ファイル作成年月
                    End If
                    ' The prefix is 1 when TUKI is in April or May and its year differs from the
                    ' NENDO year; otherwise it is 2. The suffix follows HCD: 0 gives B1, 999 gives
                    ' B2, 888 gives B3, and anything else gives B4. For example, NENDO 2023-04-01
                    ' with TUKI 2024-05-01 and HCD 888 gives "1B3", while TUKI 2023-06-01 with HCD
                    ' 12 gives "2B4".
                    keys2(DCNT) = IIf((月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or 月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> 月.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(rd("tb1_HCD") = 0, "1B1", IIf(rd("tb1_HCD") = 999, "1B2", IIf(rd("tb1_HCD") = 888, "1B3", "1B4"))), IIf(rd("tb1_HCD") = 0, "2B1", IIf(rd("tb1_HCD") = 999, "2B2", IIf(rd("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer values that were
                    ' written into the line, including any OLDHCD substitution.
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString   '都道府県（広域連合）番号
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString  'ファイル／保険者番号
                    ' keys5 matches the record id written into the line.
                    keys5(DCNT) = "14"   '記録識別番号

                    ' The line goes into the same index as its keys.
                    ary(DCNT) = ls
                End While
            End If
            '--------------

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGBOS14 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If rd IsNot Nothing Then rd.Dispose()
        End Try

        ' This is reached only when no exception occurred.
        DGBOS14 = True
    End Function

End Class
End Namespace
