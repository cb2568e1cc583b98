' Builds fixed-width text records from monthly GETUC02 rows for one TCD and, optionally, one HCD
' within a TUKI range. Only HCDs that exist in 保険者マスタ, have G_FPD = 1 in 報告マスタ and fall outside
' 901–914 are kept. Each row read raises the shared counter DCNT and stores its record in ary and
' its sort keys in keys1–keys5 at that index. Because the arrays are grown with Preserve and never
' cleared here, repeated calls keep appending. The method returns True once all rows are
' processed, or rethrows any failure with a "DGCOS26 " prefix.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    'NW移行対応 大幅に訂正
    Public Function DGCOS26(ByVal g開始年月 As String, ByVal g終了年月 As String _
            , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
            , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is declared outside Try so that Finally can dispose it even when the query
        ' itself throws.
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim str As String = ""
        ' The aliases given here are the names the loop reads back through dr("tb1_...").
        sql = "select "
        sql = sql & " " & "tb1.NENDO as tb1_NENDO"
        sql = sql & "," & "tb1.TUKI as tb1_TUKI"
        sql = sql & "," & "tb1.TCD as tb1_TCD"
        sql = sql & "," & "tb1.HCD as tb1_HCD"
        sql = sql & "," & "tb1.G0C376 as tb1_G0C376"
        sql = sql & "," & "tb1.G0C377 as tb1_G0C377"
        sql = sql & "," & "tb1.G0C378 as tb1_G0C378"
        sql = sql & "," & "tb1.G0C379 as tb1_G0C379"
        sql = sql & "," & "tb1.G0C380 as tb1_G0C380"
        sql = sql & "," & "tb1.G0C381 as tb1_G0C381"
        sql = sql & "," & "tb1.G0C382 as tb1_G0C382"
        sql = sql & "," & "tb1.G0C383 as tb1_G0C383"
        sql = sql & "," & "tb1.G0C384 as tb1_G0C384"
        sql = sql & "," & "tb1.G0C385 as tb1_G0C385"
        sql = sql & "," & "tb1.G0C386 as tb1_G0C386"
        sql = sql & "," & "tb1.G0C387 as tb1_G0C387"
        sql = sql & "," & "tb1.G0C388 as tb1_G0C388"
        sql = sql & "," & "tb1.G0C389 as tb1_G0C389"
        sql = sql & "," & "tb1.G0C390 as tb1_G0C390"
        sql = sql & " from GETUC02 as tb1 "
        ' An empty insurer number means every HCD under the given TCD is selected, and the two
        ' branches differ only by the extra HCD equality. The start and end months are quoted with
        ' single quotes doubled, while TCD and HCD are inserted unquoted as numbers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                & " and  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD " _
                & "  and   HCD=tb1.HCD)=1" _
                & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                & " and  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                & "   and  " & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD " _
                & "  and   HCD=tb1.HCD)=1" _
                & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' ALL0 stays False only while an exception is propagating, so a normal return is always
        ' True.
        Dim ALL0 As Boolean = False
        Try
            ' A reader with no rows skips the loop, leaving DCNT and the arrays untouched.
            dr = db.ExecuteSql2(sql)
            If dr.HasRows() = True Then
                While dr.Read()

                    Dim jyuryonen As Date = dr("tb1_TUKI")
                    Dim nendo As Date = dr("tb1_NENDO")
                    Dim OLDHCD As String
                    ' The OLDHCD column of 保険者マスタ is looked up for this TCD/HCD pair, and the
                    ' value "0" counts as having none.
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    ' The record and keys4 use OLDHCD when it is present, and the row's own HCD
                    ' otherwise. For example, HCD 101 with OLDHCD 57 yields "057".
                    Dim app_HCD As String = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))
                    ' DCNT is incremented before the arrays are resized, so the new entry sits at
                    ' the new upper bound. Preserve keeps the entries that earlier rows or calls
                    ' already stored.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    str = ""
                    ' The record header is 2 characters from the GetWareki result for NENDO, 4
                    ' from GetWarekiYM for TUKI, a 2-digit TCD, a 3-digit HCD, then "C ", "26",
                    ' "1" and today's date as yyMMdd.
                    str = str & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    str = str & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    str = str & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    str = str & Integer.Parse(app_HCD).ToString("000").ToString()
                    str = str & "C "
                    str = str & "26"
                    str = str & "1"
                    str = str & System.DateTime.Today.ToString("yyMMdd").ToString()
                    ' The 8-digit yyyyMMdd strings compare correctly as text. Rows from 20020601
                    ' onward whose HCD is 1–299 or 999 give HIdukeWA -3 with "M", and all other
                    ' rows give it -2. Four characters of the wareki result are kept in either
                    ' case.
                    str = str & IIf(jyuryonen.ToString("yyyyMMdd").ToString() >= "20020601" _
                            And (dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299 _
                            Or dr("tb1_HCD") = 999), _
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' The DIV value is looked up only for HCDs in the "001"–"887" range. Every
                    ' other HCD gets a single space, so the field keeps one character.
                    str = str & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", _
                            Refer("保険者マスタ", "DIV", _
                            "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    ' These three fills add 34 spaces before the amounts, keeping the amount
                    ' fields at fixed offsets.
                    str = str & "             " '13　ゼロセット
                    str = str & "             " '13　ゼロセット
                    str = str & "        " '8 ゼロセット

                    ' Each of the 15 amounts G0C376–G0C390 takes 13 characters: a sign character
                    ' ("0" when zero or positive, "-" when negative) followed by the absolute
                    ' value padded to 12 digits. For example, -1234 becomes "-000000001234" and
                    ' 500 becomes "0000000000500".
                    str = str & IIf(dr("tb1_G0C376") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C376") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C376") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C377") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C377") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C377") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C378") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C378") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C378") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C379") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C379") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C379") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C380") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C380") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C380") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C381") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C381") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C381") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C382") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C382") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C382") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C383") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C383") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C383") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C384") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C384") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C384") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C385") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C385") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C385") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C386") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C386") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C386") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C387") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C387") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C387") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C388") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C388") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C388") + 0)).ToString("000000000000").ToString())
                    str = str & IIf(dr("tb1_G0C389") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C389") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C389") + 0)).ToString("000000000000").ToString())
                    ' G0C390 is the last field, so every record ends with 15 × 13 = 195 amount
                    ' characters.
                    str = str & IIf(dr("tb1_G0C390") + 0 >= 0, _
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C390") + 0)).ToString("000000000000").ToString(), _
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C390") + 0)).ToString("000000000000").ToString())

                    ' keys1 holds the four-digit year of TUKI, with NENDO's year as the
                    ' alternative branch.
                    If IsDBNull(jyuryonen) Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = jyuryonen.ToString("yyyy")
                    End If
                    ' keys2 groups rows by HCD: 0 gives "2C1", 999 gives "2C2", 888 gives "2C3"
                    ' and every other HCD gives "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", _
                                  IIf(dr("tb1_HCD") = 999, "2C2", _
                                  IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 repeat the zero-padded TCD and the effective HCD from the
                    ' record header, so the keys sort the same way as the record prefix.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(app_HCD).ToString("000").ToString()
                    keys5(DCNT) = "26"
                    ' The record is stored last, after all its keys, at the same DCNT index.
                    ary(DCNT) = str

                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed so
            ' that callers can tell which record builder failed.
            Throw New Exception("DGCOS26 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path. When the query
            ' throws before assigning dr, it is still Nothing and nothing is disposed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ALL0 = True
        Return ALL0
    End Function

End Class
End Namespace
