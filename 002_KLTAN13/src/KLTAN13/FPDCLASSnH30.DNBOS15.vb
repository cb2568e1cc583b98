' Builds fixed-width text records for report type 15 from the NENB0 yearly table, one per row
' matching a range of years, a prefecture number and optionally one insurer number. The query
' keeps NENB0 rows whose insurer exists in 保険者マスタ, whose 報告マスタ N_FPD flag is 1 and whose HCD is
' outside 901 to 914. Each row is then enriched through Refer lookups into 保険者マスタ and NENB02. Each
' finished line goes into the class-level array ary, and its key fields into keys1 to keys5, all
' at index DCNT, which grows by one per record so the arrays stay aligned. Entries from earlier
' calls are kept because every resize uses Preserve.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.Web
Imports System.Web.HttpServerUtility
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '１５－２　被保険者台帳(NENB0,NENB02)（特定健診・特定保健指導業務関係）
    Public Function DNBOS15(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '戻り値　True=正常終了
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strLine As String = ""

        '抽出用SQL文作成
        strSQL = "select "
        ' Every column is aliased with a tb1_ prefix because the reader below looks fields up by
        ' these alias names, so renaming one here means changing the matching dr("...") lookup.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0B211 as tb1_N0B211"
        strSQL += ",tb1.N0B212 as tb1_N0B212"
        strSQL += ",tb1.N0B213 as tb1_N0B213"
        strSQL += ",tb1.N0B214 as tb1_N0B214"
        strSQL += ",tb1.N0B215 as tb1_N0B215"
        strSQL += ",tb1.N0B216 as tb1_N0B216"
        strSQL += ",tb1.N0B217 as tb1_N0B217"
        strSQL += ",tb1.N0B218 as tb1_N0B218"
        strSQL += ",tb1.N0B219 as tb1_N0B219"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB0 as tb1 "
        ' A blank insurer number selects every insurer of the prefecture, otherwise the query is
        ' narrowed to one HCD; both branches repeat the same remaining filters, so a change to one
        ' filter must be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year bounds are quoted with single quotes doubled, so 20'19 becomes 20''19 inside
            ' the literal; the prefecture number passes through Val, which turns non-numeric text
            ' into 0, and is compared as a number without quotes.
            strSQL += " where  tb1.NENDO between '" _
                     & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                     & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as the other branch plus tb1.HCD compared to Val of the insurer number,
            ' so "013" is compared as 13.
            strSQL += " where  tb1.NENDO between '" _
                     & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                     & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The result stays False until the whole loop has finished; an exception leaves through
        ' the Catch below instead of returning a value.
        DNBOS15 = False
        Try
            ' With no matching rows the loop is skipped, the arrays are left unchanged and the
            ' method still returns True.
            dr = db.ExecuteSql2(strSQL, -1)
            'データーセット
            If dr.HasRows = True Then
                '2017/08/7 年度TABLEの健診者数、保健指導者数は2017年データから移行しない
                'データーヨミコミ\
                Do While dr.Read = True
                    ' A new Date is Date.MinValue, which equals Nothing for a Date, so a null TUKI
                    ' is detected later by the test against Nothing.
                    Dim ad_TUKI As Date = New Date
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        ad_TUKI = dr("tb1_TUKI")
                    End If
                    ' NENDO must convert to a Date; its year feeds keys1 when TUKI is null, and
                    ' its yyyyMMdd form decides which amount fields carry data.
                    Dim dNENDO As Date = dr("tb1_NENDO")
                    '保険者マスタ.TCD,HCDは古いコードが小と大で異なるため、保険者番号には小をセットする
                    'そのため、保険者マスタを参照し、OLDHCDに値がある場合、保険者番号として設定する
                    Dim strOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))

                    ' A stored OLDHCD of "0" means there is no old code, so it is blanked and the
                    ' current HCD is used instead.
                    If strOLDHCD = "0" Then
                        strOLDHCD = ""
                    End If
                    ' strHCD feeds only the insurer number in the line and keys4; every lookup
                    ' below still uses the current tb1_HCD.
                    Dim strHCD As String = IIf(strOLDHCD <> "", strOLDHCD, dr("tb1_HCD"))
                    ' Each NENB02 count comes from a separate Refer lookup on the same NENDO, TCD
                    ' and HCD; adding 0 pushes the result through numeric conversion under Option
                    ' Strict Off, so the string holds a number in text form.
                    Dim d受診件数 As String = Refer("NENB02", "N0B220", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                      & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                      & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim d健診者数 As String = Refer("NENB02", "N0B221", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                      & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                      & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim d取組実績数 As String = Refer("NENB02", "N0B222", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                        & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                        & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim d対象者数 As String = Refer("NENB02", "N0B223", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                      & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                      & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim d積極利用者数 As String = Refer("NENB02", "N0B224", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                          & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                          & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    ' This is the last of six NENB02 columns, N0B220 to N0B225, read per record,
                    ' so each output line costs six lookups here in addition to those into 保険者マスタ.
                    Dim d動積極利用者数 As String = Refer("NENB02", "N0B225", "NENDO='" & dr("tb1_NENDO") & "'" _
                                                                            & " And " & "TCD" & "=" & dr("tb1_TCD") _
                                                                            & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    '配列初期化
                    DCNT += 1
                    ' DCNT was incremented first, so each record lands at the new top index of
                    ' every array while Preserve keeps the entries already stored.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ' keys0 is resized together with the others so all seven arrays keep the same
                    ' length.
                    ReDim Preserve keys5(DCNT)

                    ' The line is built by appending fixed-width fields in the numbered order
                    ' below, so every field position depends on each earlier piece having exactly
                    ' its width.
                    strLine = ""
                    '①処理対象データの提供年月（ｎ）（西暦上 4 桁）
                    strLine += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '②処理対象データの提供年月（ｎ）（月）
                    strLine += "0000"
                    '③都道府県番号
                    strLine += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '④保険者番号
                    strLine += Integer.Parse(strHCD).ToString("000").ToString
                    '⑤自然数（整数）（仕様参照）
                    strLine += "B "
                    '⑥結果帳票種別
                    strLine += "15"
                    '⑦帳票種別
                    strLine += "2"
                    '⑧システム提供年月
                    strLine += Date.Today.ToString("yyMMdd").ToString
                    ' Four zeros follow today's six-digit yyMMdd date, making this a ten-character
                    ' field of the form yyMMdd0000.
                    strLine += "0000"
                    '⑨保険者種別コード
                    strLine &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    '２０２０年４月 記録要
                    strLine += "             "
                    '半角スペース
                    strLine += "             "
                    ' With the two 13-space runs before it, this leaves 34 blank characters. Each
                    ' amount field after it is 13 characters: a sign character, "0" for zero or
                    ' positive and "-" for negative, then the absolute value rounded to a whole
                    ' number and zero-padded to 12 digits, so -345 becomes -000000000345 and 1234
                    ' becomes 0000000001234. A field whose year test fails is written as thirteen
                    ' zeros. The year tests compare eight-digit yyyyMMdd strings, which order like
                    ' dates, so any NENDO later than 20170101 fails the <= tests.
                    strLine += "        "

                    '荷重平均現金給付費(億円単位)（傷病手当金）_総数（１～３）_一般，退職
                    '２０２０年４月 記録要
                    strLine &= If(dNENDO.ToString("yyyyMMdd") >= "20030101", IIf(dr("tb1_N0B211") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B211"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B211"))).ToString("000000000000")), "0000000000000")
                    '荷重平均現金給付費(億円単位)（傷病手当金）_１歳～５歳_一般，退職
                    '２０２０年４月 記録要
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B212") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B212"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B212"))).ToString("000000000000")), "0000000000000")
                    '荷重平均現金給付費(億円単位)（傷病手当金）_入院_一般，退職
                    '２０２０年４月 記録要
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B213") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B213"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B213"))).ToString("000000000000")), "0000000000000")
                    '荷重平均現金給付費(億円単位)（傷病手当金）_入院以外_一般，退職
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B214") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B214"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B214"))).ToString("000000000000")), "0000000000000")
                    '高額療養費等の支給実績(千円単位)　総数(1－3)
                    strLine &= If(dNENDO.ToString("yyyyMMdd") >= "20060101", IIf(dr("tb1_N0B215") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B215"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B215"))).ToString("000000000000")), "0000000000000")
                    '療養費の支給実績(千円単位)　1歳以上6歳未満
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B216") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B216"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B216"))).ToString("000000000000")), "0000000000000")
                    '療養費の支給実績(千円単位)　6歳以上70歳未満
                    strLine &= If(dNENDO.ToString("yyyyMMdd") >= "20060101", IIf(dr("tb1_N0B217") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B217"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B217"))).ToString("000000000000")), "0000000000000")
                    '療養費の支給実績(千円単位)　70歳以上74歳未満
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B218") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B218"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B218"))).ToString("000000000000")), "0000000000000")
                    '療養費の支給実績(千円単位)　75歳以上
                    strLine &= If(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B219") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B219"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B219"))).ToString("000000000000")), "0000000000000")
                    '受診件数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") >= "20080101", IIf(d受診件数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d受診件数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d受診件数)).ToString("000000000000")), "0000000000000")
                    '健診者数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") >= "20080101", IIf(d健診者数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d健診者数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d健診者数)).ToString("000000000000")), "0000000000000")
                    '取組実績数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") >= "20080101", IIf(d取組実績数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d取組実績数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d取組実績数)).ToString("000000000000")), "0000000000000")
                    '対象者数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") >= "20080101", IIf(d対象者数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d対象者数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d対象者数)).ToString("000000000000")), "0000000000000")
                    '積極的支援利⽤者数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") >= "20080101", IIf(d積極利用者数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d積極利用者数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d積極利用者数)).ToString("000000000000")), "0000000000000")
                    '動機づけ支援利⽤者数
                    strLine &= IIf(dNENDO.ToString("yyyyMMdd") <= "20170101", IIf(d動積極利用者数 >= 0, "0" & System.Math.Abs(Decimal.Parse(d動積極利用者数)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(d動積極利用者数)).ToString("000000000000")), "0000000000000")

                    '01:年度
                    If ad_TUKI = Nothing Then
                        ' When TUKI is null the year key comes from NENDO, otherwise from TUKI, so
                        ' a record can be keyed under a different year than its NENDO.
                        keys1(DCNT) = dNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = ad_TUKI.ToString("yyyy")
                    End If
                    '12:都道府県
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", _
                                      IIf(dr("tb1_HCD") = 999, "122", _
                                          IIf(dr("tb1_HCD") = 888, "123", "221")))
                    '03:都道府県番号
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '04:保険者番号
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    '05:法別
                    keys5(DCNT) = "15"

                    ' Storing the line last keeps ary in step with the keys already written at the
                    ' same DCNT index.
                    ary(DCNT) = strLine
                Loop
            End If
        Catch ex As Exception
            ' Any failure, including a parse or lookup error on a single row, ends the whole run;
            ' the message gets the method name as prefix and the original exception stays as
            ' InnerException, while DCNT and the arrays keep the records added before the failure.
            Throw New Exception("DNBOS15 " + ex.Message, ex)
        Finally
            ' The reader is disposed on every exit path, including when the wrapped exception is
            ' thrown.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' Reached only when no exception escaped, so True means every selected row became a line,
        ' including the case where the query returned no rows.
        DNBOS15 = True
    End Function

End Class
End Namespace
