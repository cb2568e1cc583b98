' Turns monthly rows of GETUB02 for one prefecture code and a month range (optionally one HCD)
' into fixed-width text records, appending each record and its sort keys to the class's shared
' arrays. The query keeps only rows whose HCD exists in 保険者マスタ, whose 報告マスタ G_FPD is 1 and whose
' HCD is not 901–914. For each row, HCD is swapped for the OLDHCD lookup when that is not "0". The
' record is then built from date pieces, codes, fixed markers, today's date, DIV and five signed
' amounts. DCNT, ary and keys0–keys5 grow together, so one index links a record to its keys.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '''------------------------------------------------------------------------------------------------------
    '''  バランスファイル
    '''------------------------------------------------------------------------------------------------------
    Public Function DGBOS18(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is released in the Finally block whether the loop ends normally or throws.
        Dim readbuf As Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String
        Dim memo As String
        sql = ""
        memo = ""

        sql = "select "

        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"

        sql &= ",tb1.G0B256 as tb1_G0B256"
        sql &= ",tb1.G0B257 as tb1_G0B257"
        sql &= ",tb1.G0B258 as tb1_G0B258"
        sql &= ",tb1.G0B259 as tb1_G0B259"
        sql &= ",tb1.G0B260 as tb1_G0B260"

        sql &= " from GETUB02 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month bounds are doubled so they stay inside their literals;
            ' the prefecture code is concatenated without quotes.
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                   "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                   " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" &
                   "   and tb1.NENDO >= '2008/01/01'"
        Else
            ' Same filter as the other branch, plus an equality test on the given HCD.
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                   "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                   "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                   " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" &
                   "   and tb1.NENDO >= '2008/01/01'"
        End If

        DGBOS18 = False

        Try
            readbuf = db.ExecuteSql2(sql)

            If (readbuf.HasRows) Then
                While (readbuf.Read())

                    Dim TUKI As Date = readbuf("tb1_TUKI")
                    Dim NENDO As Date = readbuf("tb1_NENDO")
                    Dim HCD As String

                    ' An OLDHCD lookup of "0" means there is no older code, so the row's own HCD
                    ' is used instead.
                    HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & readbuf("tb1_TCD") & " and " & "HCD=" & readbuf("tb1_HCD"))
                    If (HCD = "0") Then
                        HCD = ""
                    End If
                    ' HCDNUM feeds both the record and keys4, so they always agree; for example,
                    ' OLDHCD "12" becomes "012" in both.
                    Dim HCDNUM As String = IIf(HCD <> "", HCD, readbuf("tb1_HCD"))

                    ' Every array is resized to the same upper bound DCNT, so the new record and
                    ' its keys share that index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    memo = ""

                    ' Takes two characters from position 5 of the NENDO conversion and four from
                    ' position 5 of the TUKI conversion.
                    memo &= GetWareki(readbuf("tb1_NENDO")).Substring(5, 2)
                    memo &= GetWarekiYM(readbuf("tb1_TUKI")).Substring(5, 4)
                    memo &= Integer.Parse(readbuf("tb1_TCD")).ToString("00").ToString
                    memo &= Integer.Parse(HCDNUM).ToString("000").ToString

                    ' Fixed markers "B ", "18" and "1"; "18" is also written to keys5.
                    memo &= "B "
                    memo &= "18"
                    memo &= "1"
                    ' Today's date as six digits in yyMMdd form.
                    memo &= Date.Today.ToString("yyMMdd").ToString
                    memo &= GetWarekiYM(readbuf("tb1_TUKI")).Substring(5, 4)

                    ' DIV is looked up only when HCD is between "001" and "887" by string
                    ' comparison; otherwise a single space holds the place.
                    memo &= IIf(readbuf("tb1_HCD") >= "001" And readbuf("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & readbuf("tb1_TCD") & " and " & "HCD" & "=" & readbuf("tb1_HCD")), " ")

                    '11.管轄ブロック
                    memo &= "             "
                    ' Blank filler that keeps the amount fields at fixed offsets.
                    memo &= "             "
                    memo &= "        "
                    ' Adding 0 forces numeric comparison. A non-negative value gives 13 digits,
                    ' and a negative one gives "-" plus 12 digits, so for example -45 becomes
                    ' "-000000000045".
                    memo &= IIf(readbuf("tb1_G0B256") + 0 >= 0, Math.Abs(Decimal.Parse(readbuf("tb1_G0B256") + 0)).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B256") + 0)).ToString("000000000000").ToString)
                    ' Non-negative values get a leading "0" plus 12 digits, so 1234 becomes
                    ' "0000000001234"; either way the field is 13 characters.
                    memo &= IIf(readbuf("tb1_G0B257") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B257") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B257") + 0)).ToString("000000000000").ToString)
                    memo &= IIf(readbuf("tb1_G0B258") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B258") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B258") + 0)).ToString("000000000000").ToString)
                    memo &= IIf(readbuf("tb1_G0B259") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B259") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B259") + 0)).ToString("000000000000").ToString)
                    memo &= IIf(readbuf("tb1_G0B260") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B260") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(readbuf("tb1_G0B260") + 0)).ToString("000000000000").ToString)
                    ' Ten zero-filled 13-character fields follow the five amounts.
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"
                    memo &= "0000000000000"

                    ' The year for keys1 comes from TUKI, with NENDO as the other branch.
                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' The first character is 1 when TUKI's month is 04 or 05 and TUKI's year
                    ' differs from NENDO's year, otherwise 2. The last character maps HCD 0 to 1,
                    ' 999 to 2, 888 to 3 and any other HCD to 4. For example, HCD 888 in a June
                    ' row gives "2B3".
                    keys2(DCNT) = IIf((TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(readbuf("tb1_HCD") = 0, "1B1", IIf(readbuf("tb1_HCD") = 999, "1B2", IIf(readbuf("tb1_HCD") = 888, "1B3", "1B4"))), IIf(readbuf("tb1_HCD") = 0, "2B1", IIf(readbuf("tb1_HCD") = 999, "2B2", IIf(readbuf("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' Two-digit prefecture code, matching the record's own padding.
                    keys3(DCNT) = Integer.Parse(readbuf("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCDNUM).ToString("000").ToString
                    keys5(DCNT) = "18"

                    ' The record is stored last, at the same index as its keys.
                    ary(DCNT) = memo

                End While
            End If

        Catch ex As Exception
            ' Rewraps the error with the method name and keeps the original as the inner
            ' exception.
            Throw New Exception("DGBOS18 " & ex.Message, ex)
        Finally
            If readbuf IsNot Nothing Then
                readbuf.Dispose()
            End If
        End Try

        ' Reached only when no exception occurred; a query with no rows also returns True and
        ' appends nothing.
        DGBOS18 = True

    End Function

End Class
End Namespace
