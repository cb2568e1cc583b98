' Turns NENF0 rows for one prefecture and a range of years into fixed-width text records and key
' values, and appends them to a counter and arrays declared outside this method. DNFOS04 builds
' one SQL query and runs it through db.ExecuteSql2. It then reads each row, looks up the insurer's
' old number and DIV value in 保険者マスタ through Refer, and writes one record string plus its key
' parts at the same index. Other members of the partial class share DCNT, ary and keys0–keys5, so
' each call adds to whatever earlier calls left there.
Imports System.Data.Odbc
Imports KLTAN13.CmnCls
Imports KLTAN13.FPDMake

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNFOS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim st As OdbcDataReader = Nothing
        Dim us As String = ""
        Dim sql As String = ""

        us = "select "
        us &= " tb1.NENDO as tb1_NENDO"
        us &= ",tb1.TCD as tb1_TCD"
        us &= ",tb1.HCD as tb1_HCD"
        us &= ",tb1.N0F046 as tb1_N0F046"
        us &= ",tb1.N0F047 as tb1_N0F047"
        us &= ",tb1.N0F048 as tb1_N0F048"
        us &= ",tb1.N0F049 as tb1_N0F049"
        us &= ",tb1.N0F050 as tb1_N0F050"
        us &= ",tb1.N0F051 as tb1_N0F051"
        us &= ",tb1.N0F052 as tb1_N0F052"
        us &= ",tb1.N0F053 as tb1_N0F053"
        us &= ",tb1.N0F054 as tb1_N0F054"
        us &= ",tb1.N0F055 as tb1_N0F055"
        us &= ",tb1.N0F056 as tb1_N0F056"
        us &= ",tb1.N0F057 as tb1_N0F057"
        us &= ",tb1.N0F058 as tb1_N0F058"
        us &= ",tb1.N0F059 as tb1_N0F059"
        us &= ",tb1.N0F060 as tb1_N0F060"
        us &= ",tb1.TUKI As tb1_TUKI"
        us &= " from NENF0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture. Otherwise the query is
        ' limited to that one HCD. Both branches keep only insurers that exist in 保険者マスタ and whose
        ' 報告マスタ N_FPD is 1, and both drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted, with any single quote doubled. The prefecture number
            ' goes through Integer.Parse, so "05" becomes 5. Non-numeric text throws here, before
            ' the Try, so that error does not get the "DNFOS04" prefix.
            us &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
                  "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                  " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1 " &
                  " and " &
                  " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is also parsed and written unquoted, so "007" is compared as 7.
            us &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
                  "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "  " &
                  " and " & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " " &
                  " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1 " &
                  " and " &
                  " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Dim re As Boolean = False
        Try
            st = db.ExecuteSql2(us, -1)
            ' With no matching rows nothing is appended, and the function still returns True.
            If st.HasRows Then
                While st.Read
                    ' A new Date equals Nothing, so a null TUKI leaves this value at the test
                    ' below, and the key year then comes from NENDO.
                    Dim LastMst As Date = New Date
                    If IsDBNull(st("tb1_TUKI")) = False Then
                        LastMst = st("tb1_TUKI")
                    End If
                    Dim WP年度 As Date

                    '追加 201509
                    Dim OldHCD As String
                    Dim KQFC As Boolean
                    Dim OKCD As String
                    Dim dat As String

                    ' The NENDO column value is converted to Date here. Its year is used as the
                    ' key year when TUKI is null.
                    WP年度 = st("tb1_NENDO")

                    '旧保険者番号
                    OldHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & st("tb1_TCD") & " and " & "HCD=" & st("tb1_HCD"))
                    ' An old number of "0" counts as none. The current HCD is then used for both
                    ' the record and keys4.
                    If OldHCD = "0" Then OldHCD = ""
                    ' For example, an old number of 12 gives OKCD "12", which is written below as
                    ' "012". Without an old number the row's own HCD is used.
                    OKCD = IIf(OldHCD <> "", OldHCD, st("tb1_HCD"))

                    ' The counter is raised before the arrays are resized to it, so the new record
                    ' goes into the last slot, DCNT. If a later step in this row throws, DCNT and
                    ' the resized arrays stay advanced.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ' Only keys1 to keys5 and ary are filled below. keys2 gets "161" for HCD 0,
                    ' "162" for 999, "163" for 888 and "261" for any other HCD. keys3 is the
                    ' two-digit prefecture and keys5 is always "04".
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Fields are appended in a fixed order with fixed widths, because a field's
                    ' position in the string defines it. Each of the 15 count columns is written
                    ' as a sign character followed by 12 digits. For example, 1234 becomes
                    ' "0000000001234" and -5 becomes "-000000000005".
                    Dim BW As String = ""

                    'ﾎｰﾑ用データ作成
                    '①レコード種別
                    BW &= GetWareki(st("tb1_NENDO")).Substring(5, 2)
                    '②道府県コード＆広域連合番号(２桁)
                    BW &= "0000"
                    '③保険者番号
                    BW &= Integer.Parse(st("tb1_TCD")).ToString("00").ToString()
                    ' The insurer number is padded to three digits after the two-digit prefecture
                    ' number.
                    BW &= Integer.Parse(OKCD).ToString("000").ToString()   '変更 201509
                    '④様式番号
                    BW &= "F "
                    '⑤項目番号
                    BW &= "04"
                    '⑥同月内訂正等処理区分
                    BW &= "2"
                    '⑦処理年月(西暦年月日)
                    BW &= Date.Today.ToString("yyMMdd").ToString()
                    '⑧診療年月(西暦年)
                    BW &= "0000"
                    '⑨保険者

                    '変更 201311 
                    Dim BW0 As Boolean = (st("tb1_HCD") = 0 Or st("tb1_HCD") = 888 Or st("tb1_HCD") = 999)
                    ' Insurers 0, 888 and 999 always get "0" in this field. Every other insurer
                    ' gets its DIV value from 保険者マスタ, rounded by the "0" format. For example, a
                    ' DIV of 2 is written as "2".
                    Dim BW1 As String = "0"
                    ' Adding 0 makes the Refer result numeric before it is stored as a Double.
                    Dim BW2 As Double = Refer("保険者マスタ", "DIV", "TCD=" & st("tb1_TCD") & " And " &
                                        "HCD" & "=" & st("tb1_HCD")) + 0
                    BW &= IIf(BW0 = True, BW1, BW2.ToString("0").ToString())
                    '⑩診療年月(月)
                    BW &= "             "
                    '⑪特殊発生区分(1)
                    BW &= "             "
                    '⑫特殊発生区分(2)
                    BW &= "        "
                    '⑬胃－１
                    BW &= IIf(st("tb1_N0F046") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F046"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F046"))).ToString("000000000000"))
                    '⑭胃－２
                    BW &= IIf(st("tb1_N0F047") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F047"))).ToString("000000000000"))
                    '⑮十二指腸－１
                    BW &= IIf(st("tb1_N0F048") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F048"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F048"))).ToString("000000000000"))
                    '⑯十二指腸－２
                    BW &= IIf(st("tb1_N0F049") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F049"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F049"))).ToString("000000000000"))
                    '⑰上２分の１－１
                    BW &= IIf(st("tb1_N0F050") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F050"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F050"))).ToString("000000000000"))
                    '⑱上２分の１－２
                    BW &= IIf(st("tb1_N0F051") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F051"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F051"))).ToString("000000000000"))
                    '⑲上非ﾌｨﾙﾑ－１
                    BW &= IIf(st("tb1_N0F052") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F052"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F052"))).ToString("000000000000"))
                    '⑳上非ﾌｨﾙﾑ－２
                    BW &= IIf(st("tb1_N0F053") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F053"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F053"))).ToString("000000000000"))
                    '21)上白内障－１
                    BW &= IIf(st("tb1_N0F054") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F054"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F054"))).ToString("000000000000"))
                    '22)上白内障－２
                    BW &= IIf(st("tb1_N0F055") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F055"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F055"))).ToString("000000000000"))
                    '23)下２分の１－１
                    BW &= IIf(st("tb1_N0F056") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F056"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F056"))).ToString("000000000000"))
                    '24)下２分の１－２
                    BW &= IIf(st("tb1_N0F057") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F057"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F057"))).ToString("000000000000"))
                    '25)下非ﾌｨﾙﾑ－１
                    BW &= IIf(st("tb1_N0F058") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F058"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F058"))).ToString("000000000000"))
                    '26)下非ﾌｨﾙﾑ－２
                    BW &= IIf(st("tb1_N0F059") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F059"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F059"))).ToString("000000000000"))
                    '27)下白内障－１
                    BW &= IIf(st("tb1_N0F060") >= 0, "0" & Math.Abs(Decimal.Parse(st("tb1_N0F060"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(st("tb1_N0F060"))).ToString("000000000000"))

                    'DB登録用データKEY作成
                    '①西暦年度
                    If LastMst = Nothing Then
                        ' The key year is taken from TUKI when it is not null, otherwise from
                        ' NENDO. Both are read from each row, so every record of the call
                        ' gets its own row's key year.
                        keys1(DCNT) = WP年度.ToString("yyyy")
                    Else
                        ' TUKI is used only when it held a non-null value, so a real TUKI date
                        ' overrides the NENDO year.
                        keys1(DCNT) = LastMst.ToString("yyyy")
                    End If

                    '②都道府県番号
                    keys2(DCNT) = IIf(st("tb1_HCD") = 0, "161", IIf(st("tb1_HCD") = 999, "162", IIf(st("tb1_HCD") = 888, "163", "261")))
                    '③保険者都道府県
                    keys3(DCNT) = Integer.Parse(st("tb1_TCD")).ToString("00").ToString()
                    '④保険者番号
                    keys4(DCNT) = Integer.Parse(OKCD).ToString("000").ToString()   '変更 201509
                    '⑤様式番号
                    keys5(DCNT) = "04"
                    'データバッファへ
                    ary(DCNT) = BW
                End While
            End If

        Catch ex As Exception

            ' Errors from the query or from building a row are rethrown with the method name as a
            ' prefix, and the original exception is kept as the inner exception. Records appended
            ' before the failure stay in the shared arrays.
            Throw New Exception("DNFOS04 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If st IsNot Nothing Then st.Dispose()
        End Try
        ' This point is reached only when no exception occurred, so the function returns True or
        ' throws and never returns False.
        re = True
        Return re

    End Function

End Class
End Namespace
