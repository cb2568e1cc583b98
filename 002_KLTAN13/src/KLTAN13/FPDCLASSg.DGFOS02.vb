' Builds fixed-width text records from monthly GETUF0 totals and appends them to arrays the class
' shares. DGFOS02 selects rows for one prefecture, and optionally one insurer, over a range of
' months. It keeps only insurers that exist in 保険者マスタ, have G_FPD = 1 in 報告マスタ and whose code is
' not 901 through 914. Each row becomes one record in ary, with sort keys in keys1 to keys5 at the
' same index, all sized by the shared counter DCNT. Refer, GetWareki, GetWarekiYM and HIdukeWA
' supply lookups and era-date text, and db.ExecuteSql2 runs the query.
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.Web
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "DGFOS02"
    ''' <summary>
    ''' 20 件数集計レコード
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DGFOS02(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is closed in the Finally block, so it is released whether reading succeeds or
        ' throws.
        Dim tr As OdbcDataReader = Nothing
        Dim stSQL As String = ""
        Dim wRec As String = ""

        '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
        '&& 明細
        '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&

        '0:診療年月
        stSQL = "select "
        ' The tb1_ aliases are the names the reader loop uses below. The fifteen amount columns
        ' G0F016 to G0F030 are written to the record in this same order.
        stSQL = stSQL & " tb1.NENDO as tb1_NENDO"
        stSQL = stSQL & ",tb1.TUKI as tb1_TUKI"
        stSQL = stSQL & ",tb1.TCD as tb1_TCD"
        stSQL = stSQL & ",tb1.HCD as tb1_HCD"
        stSQL = stSQL & ",tb1.G0F016 as tb1_G0F016"
        stSQL = stSQL & ",tb1.G0F017 as tb1_G0F017"
        stSQL = stSQL & ",tb1.G0F018 as tb1_G0F018"
        stSQL = stSQL & ",tb1.G0F019 as tb1_G0F019"
        stSQL = stSQL & ",tb1.G0F020 as tb1_G0F020"
        stSQL = stSQL & ",tb1.G0F021 as tb1_G0F021"
        stSQL = stSQL & ",tb1.G0F022 as tb1_G0F022"
        stSQL = stSQL & ",tb1.G0F023 as tb1_G0F023"
        stSQL = stSQL & ",tb1.G0F024 as tb1_G0F024"
        stSQL = stSQL & ",tb1.G0F025 as tb1_G0F025"
        stSQL = stSQL & ",tb1.G0F026 as tb1_G0F026"
        stSQL = stSQL & ",tb1.G0F027 as tb1_G0F027"
        stSQL = stSQL & ",tb1.G0F028 as tb1_G0F028"
        stSQL = stSQL & ",tb1.G0F029 as tb1_G0F029"
        stSQL = stSQL & ",tb1.G0F030 as tb1_G0F030"
        stSQL = stSQL & " from GETUF0 as tb1 "

        ' An empty insurer number selects every qualifying insurer of the prefecture. Both
        ' branches double single quotes in the month bounds. They also pass the codes through Val,
        ' so "013" becomes 13 and text that is not numeric becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then       '都道府県
            stSQL = stSQL & " where " &
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                                "  and " &
                                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                                " and " &
                                " " &
                                " EXISTS(SELECT HCD FROM 保険者マスタ" &
                                " WHERE HCD = " &
                                "  tb1.HCD and TCD=tb1.TCD" &
                                ") " &
                                " " &
                                " and " &
                                " " &
                                " (select G_FPD from 報告マスタ where " &
                                " TCD=tb1.TCD  " &
                                " and  " &
                                " HCD=tb1.HCD)=1 and " &
                                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the prefecture branch, plus an exact match on the insurer code.
            stSQL = stSQL & " where " &
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                                "  and " &
                                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                                "  and " &
                                "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
                                " and " &
                                " " &
                                " EXISTS(SELECT HCD FROM 保険者マスタ" &
                                " WHERE HCD = " &
                                "  tb1.HCD and TCD=tb1.TCD" &
                                ") " &
                                " " &
                                " and " &
                                " " &
                                " (select G_FPD from 報告マスタ where " &
                                " TCD=tb1.TCD  " &
                                " and  " &
                                " HCD=tb1.HCD)=1 and " &
                                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' The result stays False only until the reader has been processed. It ends True even when
        ' no rows match, and failures reach the caller as the rethrown exception, not as False.
        DGFOS02 = False
        Try
            tr = db.ExecuteSql2(stSQL)
            If tr.HasRows = True Then
                Do Until tr.Read() = False

                    '請求年度
                    Dim hyoDate As Date = tr("tb1_TUKI")
                    ' NenDate is read only as the alternative source of the year for keys1.
                    Dim NenDate As Date = tr("tb1_NENDO")

                    '保険者番号
                    '設定定数の確認	hokenchoHCD OLDHCD
                    Dim hk As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & tr("tb1_TCD") & " and " & "HCD=" & tr("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no replacement. A nonzero OLDHCD replaces the
                    ' row's HCD in the record and in keys4, so OLDHCD 45 is written as "045".
                    If hk = "0" Then hk = ""
                    Dim hkHCD As String = IIf(hk <> "", hk, tr("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, and all seven arrays are
                    ' resized together. This keeps the record and its keys at the same index
                    ' across calls. keys0 grows but is not set here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '先頭
                    wRec = ""
                    '年度
                    wRec = wRec & GetWareki(tr("tb1_NENDO")).Substring(5, 2)       '元号年月日 5文字以上
                    '診療年月
                    wRec = wRec & GetWarekiYM(tr("tb1_TUKI")).Substring(5, 4)       '元号年月日 5文字以上
                    '都道府県
                    wRec = wRec & Integer.Parse(tr("tb1_TCD")).ToString("00").ToString       '都道府県
                    '保険者
                    wRec = wRec & Integer.Parse(hkHCD).ToString("000").ToString       '保険者
                    ' The literal parts of the record header: "F ", record kind "02" (also used
                    ' for keys5) and flag "1".
                    wRec = wRec & "F "
                    wRec = wRec & "02"
                    ' Next come today's date as yyMMdd and a four-character notification month. If
                    ' TUKI is on or after the 20020601 cutoff, that month is TUKI moved back three
                    ' months by HIdukeWA, otherwise two. The cutoff test works because yyyyMMdd
                    ' strings of equal width compare in date order. For HCD "001" to "887" the DIV
                    ' value from 保険者マスタ follows, otherwise one space.
                    wRec = wRec & "1"     '非該当
                    '作成年月日
                    wRec = wRec & Date.Today().ToString("yyMMdd").ToString       '年月日
                    '通知番号
                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString >= "20020601",
                                     GetWarekiYM(HIdukeWA(tr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                     GetWarekiYM(HIdukeWA(tr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '全体区分
                    wRec = wRec & IIf(tr("tb1_HCD") >= "001" And tr("tb1_HCD") <= "887",
                                        Refer("保険者マスタ", "DIV", "TCD=" & tr("tb1_TCD") & " and " & "HCD" & "=" & tr("tb1_HCD")), " ")

                    '空白
                    wRec = wRec & "             "

                    '予備 空白
                    wRec = wRec & "             "
                    ' After the 34 blank characters of the spare fields, each amount takes exactly
                    ' 13 characters.
                    wRec = wRec & "        "

                    '出産療養費・出産費の支給件数及び金額

                    '給付対象総額
                    wRec = wRec & IIf(tr("tb1_G0F016") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F016"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F016"))).ToString("000000000000").ToString)
                    ' Each amount is a sign character followed by the absolute value in 12 digits:
                    ' 1234 becomes "0000000001234" and -1234 becomes "-000000001234". A value
                    ' longer than 12 digits would widen the field and shift every later column.
                    wRec = wRec & IIf(tr("tb1_G0F017") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F017"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F017"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F018") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F018"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F018"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F019") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F019"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F019"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F020") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F020"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F020"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F021") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F021"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F021"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F022") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F022"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F022"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F023") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F023"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F023"))).ToString("000000000000").ToString)
                    wRec = wRec & IIf(tr("tb1_G0F024") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F024"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F024"))).ToString("000000000000").ToString)

                    ' For G0F025 to G0F028 and G0F030, the field is forced to thirteen zeros when
                    ' TUKI is exactly 20080601 and HCD is 1–299 or 999. Because VB IIf evaluates
                    ' both branches, Decimal.Parse still runs on the stored value even when zeros
                    ' are written.
                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString = "20080601" And
                          ((tr("tb1_HCD") >= 1 And
                          tr("tb1_HCD") <= 299) Or
                          tr("tb1_HCD") = 999),
                             "0000000000000",
                                  IIf(tr("tb1_G0F025") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F025"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F025"))).ToString("000000000000").ToString))

                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString = "20080601" And
                          ((tr("tb1_HCD") >= 1 And
                          tr("tb1_HCD") <= 299) Or
                          tr("tb1_HCD") = 999),
                             "0000000000000",
                                  IIf(tr("tb1_G0F026") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F026"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F026"))).ToString("000000000000").ToString))

                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString = "20080601" And
                          ((tr("tb1_HCD") >= 1 And
                          tr("tb1_HCD") <= 299) Or
                          tr("tb1_HCD") = 999),
                             "0000000000000",
                                  IIf(tr("tb1_G0F027") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F027"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F027"))).ToString("000000000000").ToString))

                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString = "20080601" And
                          ((tr("tb1_HCD") >= 1 And
                          tr("tb1_HCD") <= 299) Or
                          tr("tb1_HCD") = 999),
                             "0000000000000",
                                  IIf(tr("tb1_G0F028") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F028"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F028"))).ToString("000000000000").ToString))

                    ' G0F029 has no zero override and is always written from its stored value.
                    wRec = wRec & IIf(tr("tb1_G0F029") >= 0, "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F029"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F029"))).ToString("000000000000").ToString)

                    wRec = wRec & IIf(hyoDate.ToString("yyyyMMdd").ToString = "20080601" And
                          ((tr("tb1_HCD") >= 1 And
                          tr("tb1_HCD") <= 299) Or
                          tr("tb1_HCD") = 999),
                             "0000000000000",
                                  IIf(tr("tb1_G0F030") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(tr("tb1_G0F030"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(tr("tb1_G0F030"))).ToString("000000000000").ToString))

                    ' keys1 receives the four-digit year as a string, taken here from TUKI.
                    If IsDBNull(hyoDate) Then
                        keys1(DCNT) = NenDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = hyoDate.ToString("yyyy")
                    End If

                    '0: PONCHI
                    keys2(DCNT) = IIf(tr("tb1_HCD") = 0, "2F1",
                                      IIf(tr("tb1_HCD") = 999, "2F2",
                                          IIf(tr("tb1_HCD") = 888, "2F3", "2F4")))
                    '3: 都道府県番号
                    keys3(DCNT) = Integer.Parse(tr("tb1_TCD")).ToString("00").ToString()
                    '4: 保険者番号
                    keys4(DCNT) = Integer.Parse(hkHCD).ToString("000").ToString()
                    '5: 
                    keys5(DCNT) = "02"

                    ' ary receives the record after all of its keys at the same index are set.
                    ' keys2 maps HCD 0 to "2F1", 999 to "2F2", 888 to "2F3" and any other code to
                    ' "2F4". keys3 and keys4 repeat the prefecture and insurer codes written into
                    ' the record.
                    ary(DCNT) = wRec

                Loop
            End If
        Catch ex As Exception
            ' The rethrown exception carries the method name and keeps the original as its inner
            ' exception. Records appended before the failure stay in ary and the keys, and DCNT is
            ' not rolled back.
            Throw New Exception("DGFOS02 " & ex.Message, ex)
        Finally
            ' Dispose runs on both the success and the exception path.
            If tr IsNot Nothing Then tr.Dispose()
        End Try

        ' Reached only after every returned row has been appended.
        DGFOS02 = True

    End Function

#End Region

End Class
End Namespace
