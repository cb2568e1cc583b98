Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' A表 項目 "10"（G0A147～G0A150 を 12～15 番目の金額欄へ）の出力レコードを ary・keys1～5 に足す
    ''' </summary>
    Public Function DGAOS10(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Errors inside the Try are rethrown, so the method either throws or returns True,
        ' including when no rows match.
        DGAOS10 = False
        Try
            ' 月報出力対象 always filters on TCD, and an empty prefecture number becomes 0 through Val,
            ' so only TCD 0 rows would be read.
            For Each dr As DataRow In 月報出力対象("GETUA0", "tb1.G0A147,tb1.G0A148,tb1.G0A149,tb1.G0A150", g開始年月, g終了年月, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).Rows
                Dim str As String = 月報出力見出し(dr, "A ", "10", GetWarekiYM(dr("TUKI")).Substring(5, 4))
                ' Each zero field has the same 13-character width as a 金額13 field, so these 11
                ' fields fill positions 1 to 11 with 143 zeros.
                For X As Integer = 1 To 11
                    str &= "0000000000000"
                Next
                str &= 金額13(dr("G0A147")) & 金額13(dr("G0A148")) & 金額13(dr("G0A149")) & 金額13(dr("G0A150"))
                月報出力追加(dr, str, IIf(dr("HCD") = 0, "2A1", IIf(dr("HCD") = 999, "2A2", IIf(dr("HCD") = 888, "2A3", "2A4"))), "10")
            Next
        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("DGAOS10 " & ex.Message, ex)
        End Try
        DGAOS10 = True
    End Function

    ''' <summary>
    ''' F表 項目 "25"（GETUF04 の G0F361～G0F375）の出力レコードを ary・keys1～5 に足す
    ''' </summary>
    Public Function DGFOS25(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Builds the 15 column names tb1.G0F361 to tb1.G0F375, which are passed joined with
        ' commas; the "000" format keeps each number at three digits.
        Dim 列 As New List(Of String)
        For X As Integer = 361 To 375
            列.Add("tb1.G0F" & X.ToString("000"))
        Next
        DGFOS25 = False
        Try
            For Each dr As DataRow In 月報出力対象("GETUF04", String.Join(",", 列), g開始年月, g終了年月, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).Rows
                '調査年月は 2002/06 以降 3か月前、それより前は 2か月前
                Dim 調査 As String = GetWarekiYM(HIdukeWA(dr("TUKI"), IIf(CDate(dr("TUKI")).ToString("yyyyMMdd") >= "20020601", -3, -2), "M")).Substring(5, 4)
                Dim str As String = 月報出力見出し(dr, "F ", "25", 調査)
                ' Same numbers as the column list, so the 15 amount fields come out in column
                ' order.
                For X As Integer = 361 To 375
                    str &= 金額13(dr("G0F" & X.ToString("000")))
                Next
                月報出力追加(dr, str, IIf(dr("HCD") = 0, "2F1", IIf(dr("HCD") = 999, "2F2", IIf(dr("HCD") = 888, "2F3", "2F4"))), "25")
            Next
        Catch ex As Exception
            Throw New Exception("DGFOS25 " & ex.Message, ex)
        End Try
        DGFOS25 = True
    End Function

    ''' <summary>
    ''' 入所老人 項目 "01"（W1、W4～W8）の出力レコードを ary・keys1～5 に足す（DIV=1、2008年度以降）
    ''' </summary>
    Public Function FDGWOS012(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        FDGWOS012 = False
        Try
            Dim SQL As String = ""
            ' Values must be added in the same order as the ? marks: start, end, then HCD if
            ' given, then TCD.
            Dim 値 As New List(Of Object)(New Object() {g開始年月, g終了年月})
            SQL = "select tb1.NENDO, tb1.TUKI, tb1.TCD, tb1.HCD, tb1.W1, tb1.W4, tb1.W5, tb1.W6, tb1.W7, tb1.W8"
            SQL &= " from 入所老人 as tb1 "
            ' Unlike 月報出力対象, the prefecture is optional here, 保険者マスタ is matched on HCD only, and
            ' 報告マスタ is not checked.
            SQL &= " where tb1.TUKI between ? and ? and EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = tb1.HCD)"
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
                SQL &= " and tb1.HCD = ?"
                値.Add(CInt(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)))
            End If
            SQL &= " and tb1.HCD not between 901 and 914 and tb1.DIV = 1 and tb1.NENDO >= '2008/01/01'"
            If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
                SQL &= " and tb1.TCD = ?"
                値.Add(CInt(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)))
            End If
            For Each dr As DataRow In db.ExecuteSql(SQL, 値.ToArray()).Rows
                Dim W12サービス年月 As Date = dr("TUKI")
                Dim W12年月 As Date = dr("NENDO")
                ' Written the other way round from DGFOS25 but with the same result: TUKI
                ' 2002-06-15 gives "20020615", which is not below "20020601", so the month goes
                ' back 3.
                Dim 調査 As String = GetWarekiYM(HIdukeWA(dr("TUKI"), IIf(W12サービス年月.ToString("yyyyMMdd") < "20020601", -2, -3), "M")).Substring(5, 4)
                Dim str As String = 月報出力見出し(dr, "W ", "01", 調査)
                ' W1 goes in field 1, fields 2 and 3 are zero, W4 to W8 fill fields 4 to 8, and
                ' the loop below zeroes fields 9 to 15.
                str &= 金額13(dr("W1")) & "0000000000000" & "0000000000000"
                str &= 金額13(dr("W4")) & 金額13(dr("W5")) & 金額13(dr("W6")) & 金額13(dr("W7")) & 金額13(dr("W8"))
                For X As Integer = 1 To 7
                    str &= "0000000000000"
                Next
                '4・5月で年度が前年のものは前年度分として先に並べる
                Dim keys2 As String = "7W0"
                ' Example: TUKI 2009-05 with NENDO 2008 gives "4W0"; TUKI 2009-05 with NENDO 2009
                ' keeps "7W0".
                If (W12サービス年月.Month = 4 Or W12サービス年月.Month = 5) And W12年月.Year <> W12サービス年月.Year Then keys2 = "4W0"
                月報出力追加(dr, str, keys2, "01")
            Next
        Catch ex As Exception
            Throw New Exception(" FDGWOS012 " & ex.Message, ex)
        End Try
        FDGWOS012 = True
    End Function

    ''' <summary>
    ''' 出力対象の行（年月の範囲、都道府県、保険者(空なら全て)、保険者マスタにあり報告マスタの G_FPD が 1、
    ''' 901～914 を除く）を NENDO・TUKI・TCD・HCD と p列 で返す
    ''' </summary>
    Private Function 月報出力対象(ByVal pTable As String, ByVal p列 As String, ByVal g開始年月 As String, ByVal g終了年月 As String,
                                ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As DataTable
        Dim SQL As String = ""
        ' The prefecture is always the third parameter; an empty string becomes 0 through Val.
        Dim 値 As New List(Of Object)(New Object() {g開始年月, g終了年月, CInt(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ))})
        ' pTable and p列 go into the SQL text as they are; only the period and the codes are passed
        ' as parameters.
        SQL = "select tb1.NENDO, tb1.TUKI, tb1.TCD, tb1.HCD, " & p列
        SQL &= " from " & pTable & " as tb1 "
        SQL &= " where tb1.TUKI between ? and ? and tb1.TCD = ?"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " and tb1.HCD = ?"
            値.Add(CInt(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)))
        End If
        SQL &= " and EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = tb1.HCD and TCD = tb1.TCD)"
        ' If there is no 報告マスタ row, the subquery gives NULL, the comparison is not true, and the
        ' row is dropped.
        SQL &= " and (select G_FPD from 報告マスタ where TCD = tb1.TCD and HCD = tb1.HCD) = 1"
        SQL &= " and tb1.HCD not between 901 and 914"
        Return db.ExecuteSql(SQL, 値.ToArray())
    End Function

    ''' <summary>
    ''' 出力レコードの先頭61桁（年度・年月・都道府県・保険者(旧番号があれば旧番号)・報告区分・様式・データ区分・作成日・調査年月・DIV・空白）
    ''' </summary>
    Private Function 月報出力見出し(ByVal dr As DataRow, ByVal p区分 As String, ByVal p様式 As String, ByVal p調査年月 As String) As String
        Dim str As String = ""
        str &= GetWareki(dr("NENDO")).Substring(5, 2)
        str &= GetWarekiYM(dr("TUKI")).Substring(5, 4)
        str &= Integer.Parse(dr("TCD")).ToString("00")
        str &= Integer.Parse(旧保険者番号(dr)).ToString("000")
        str &= p区分 & p様式 & "1"
        ' The run date is used, so the same data gives a different header on another day.
        str &= DateTime.Today.ToString("yyMMdd")
        str &= p調査年月
        ' IIf evaluates both branches, so the DIV lookup runs for every row; only HCD 1 to 887
        ' uses its result.
        str &= IIf(dr("HCD") >= 1 And dr("HCD") <= 887, Refer("保険者マスタ", "DIV", "TCD=" & dr("TCD") & " and HCD=" & dr("HCD")), " ")
        str &= "             " & "             " & "        "
        Return str
    End Function

    '保険者マスタの旧番号(OLDHCD)があればその番号、無ければ HCD
    Private Function 旧保険者番号(ByVal dr As DataRow) As String
        Dim w旧 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("TCD") & " and HCD=" & dr("HCD"))
        ' Both an empty OLDHCD and "0" fall back to the current HCD.
        Return If(w旧 <> "" And w旧 <> "0", w旧, dr("HCD").ToString)
    End Function

    '出力レコードと並び順のキーを足す
    Private Sub 月報出力追加(ByVal dr As DataRow, ByVal pRec As String, ByVal pKey2 As String, ByVal pKey5 As String)
        ' DCNT is not reset here, so each call appends after earlier records; all seven arrays are
        ' resized together, so one index is one record, and keys0 is left unset.
        DCNT += 1
        ReDim Preserve ary(DCNT)
        ReDim Preserve keys0(DCNT)
        ReDim Preserve keys1(DCNT)
        ReDim Preserve keys2(DCNT)
        ReDim Preserve keys3(DCNT)
        ReDim Preserve keys4(DCNT)
        ReDim Preserve keys5(DCNT)
        ' keys1 is the calendar year of TUKI, not of NENDO.
        keys1(DCNT) = CDate(dr("TUKI")).ToString("yyyy")
        keys2(DCNT) = pKey2
        keys3(DCNT) = Integer.Parse(dr("TCD")).ToString("00")
        ' Uses the same number as the header, so the sort key matches the record.
        keys4(DCNT) = Integer.Parse(旧保険者番号(dr)).ToString("000")
        keys5(DCNT) = pKey5
        ary(DCNT) = pRec
    End Sub

    '金額欄13桁（符号 "0" または "-" と絶対値12桁）
    Private Function 金額13(ByVal pValue As Object) As String
        ' Examples: 1234 gives "0000000001234", -1234 gives "-000000001234", and 0 gives
        ' "0000000000000"; more than 12 digits widens the field.
        Return IIf(pValue + 0 >= 0, "0", "-") & Math.Abs(Decimal.Parse(pValue + 0)).ToString("000000000000")
    End Function

End Class
End Namespace
