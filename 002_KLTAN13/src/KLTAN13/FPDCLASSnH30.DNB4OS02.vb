' Reads NENB4 rows for a range of years and one prefecture, optionally narrowed to one insurer,
' and turns each row into a fixed-layout text record of kind B4/02. Rows are kept only when the
' insurer exists in 保険者マスタ, its 報告マスタ N_FPD equals 1, and HCD is not one of 901 to 914. Each
' record is appended to the class's ary array, with parallel key arrays keys0 to keys5 resized
' alongside it. DCNT is the shared count and is not reset here, so repeated calls keep appending
' after earlier results. The function returns True once every row has been read.
Imports KLTAN13.Common
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are quoted as text, while the prefecture and insurer numbers go through
    ''' Integer.Parse. That parsing runs before the Try, so a non-numeric number throws without the
    ''' DNB4OS02 prefix.
    ''' </summary>
    Public Function DNB4OS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim objDr As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim AFILE As String = ""
        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.N0Q016 as tb1_N0Q016"
        SQLSTR &= ",tb1.N0Q017 as tb1_N0Q017"
        SQLSTR &= ",tb1.N0Q018 as tb1_N0Q018"
        SQLSTR &= ",tb1.N0Q019 as tb1_N0Q019"
        SQLSTR &= ",tb1.N0Q020 as tb1_N0Q020"
        SQLSTR &= ",tb1.N0Q021 as tb1_N0Q021"
        SQLSTR &= ",tb1.N0Q022 as tb1_N0Q022"
        SQLSTR &= ",tb1.N0Q023 as tb1_N0Q023"
        SQLSTR &= ",tb1.N0Q024 as tb1_N0Q024"
        SQLSTR &= ",tb1.N0Q025 as tb1_N0Q025"
        SQLSTR &= ",tb1.N0Q026 as tb1_N0Q026"
        SQLSTR &= ",tb1.N0Q027 as tb1_N0Q027"
        SQLSTR &= ",tb1.N0Q028 as tb1_N0Q028"
        SQLSTR &= ",tb1.N0Q029 as tb1_N0Q029"
        SQLSTR &= ",tb1.N0Q030 as tb1_N0Q030"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= " from NENB4 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture. Otherwise
        ' HCD must also equal the parsed insurer number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR &= " where " & " tb1.NENDO between '" & QuoteLiteral(g開始年度) & "' and '" & QuoteLiteral(g終了年度) & "' " &
            "  and " & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and   HCD=tb1.HCD)=1" &
            " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" '1.Chg 2013/01/29
        Else
            SQLSTR &= " where " & " tb1.NENDO between '" & QuoteLiteral(g開始年度) & "' and '" & QuoteLiteral(g終了年度) & "' " &
            "  and " & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
            "  and " & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and   HCD=tb1.HCD)=1" &
            " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "   '1.Chg 2013/01/29
        End If
        DNB4OS02 = False
        Try
            objDr = db.ExecuteSql2(SQLSTR, -1)
            If objDr.HasRows Then
                While objDr.Read
                    ' keys1 for every row comes from these two values, which are read from that
                    ' row. When TUKI is null, DKYM stays at Date.MinValue and the year of NENDO is
                    ' used instead.
                    Dim DKYM As DateTime = New DateTime
                    If IsDBNull(objDr("tb1_TUKI")) = False Then
                        DKYM = objDr("tb1_TUKI")
                    End If
                    Dim SNENDO As Date = objDr("tb1_NENDO")

                    ' When the insurer master gives an OLDHCD, it replaces HCD in both the record
                    ' and keys4. A stored "0" is treated as no old number.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & objDr("tb1_TCD") & " and " & "HCD=" & objDr("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, objDr("tb1_HCD"))

                    ' DCNT is raised before the arrays grow, so this row lands at index DCNT. All
                    ' seven arrays keep the same upper bound and are read together by that index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '旧システムと同じ　明細書通番を使用
                    AFILE = ""
                    'データ識別番号
                    AFILE = AFILE & GetWareki(objDr("tb1_NENDO")).Substring(5, 2)
                    'データ番号
                    AFILE = AFILE & "0000"
                    '都道府県番号
                    AFILE = AFILE & Integer.Parse(objDr("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    AFILE = AFILE & Integer.Parse(HCD).ToString("000").ToString
                    'ﾚｺｰﾄ種別コード１
                    AFILE = AFILE & "B4"
                    'ﾚｺｰﾄ種別コード２
                    AFILE = AFILE & "02"
                    'ﾚｺｰﾄ識別(初期設定)
                    AFILE = AFILE & "2"
                    'データ作成年月日
                    Dim DT5 As DateTime = DateTime.Today
                    ' The creation date is the day the method runs, so the same data produces a
                    ' different record on a different day.
                    AFILE = AFILE & DT5.ToString("yyMMdd").ToString
                    '予備
                    AFILE = AFILE & "0000"
                    '月別都道府県補助金　補助対象者数
                    AFILE = AFILE & IIf((objDr("tb1_HCD") = 0 Or objDr("tb1_HCD") = 888 Or objDr("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & objDr("tb1_TCD") & " And " & "HCD" & "=" & objDr("tb1_HCD") & "") + 0).ToString("0").ToString)
                    '空白13バイト
                    AFILE = AFILE & "             "
                    '空白13バイト
                    AFILE = AFILE & "             "
                    '空白8バイト
                    AFILE = AFILE & "        "

                    ' Each of the fifteen amounts takes 13 characters: a sign character ("0" for
                    ' zero or positive, "-" for negative) and then twelve zero-padded digits. For
                    ' example, -1234 becomes "-000000001234" and 56 becomes "0000000000056".
                    AFILE = AFILE & IIf(objDr("tb1_N0Q016") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q016"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q016"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q017") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q017"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q017"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q018") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q018"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q018"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q019") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q019"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q019"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q020") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q020"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q020"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q021") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q021"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q021"))).ToString("000000000000"))
                    ' N0Q022 to N0Q027 are multiplied by 100 before formatting, so 12.34 is
                    ' written as "0000000001234". N0Q028 to N0Q030, like N0Q016 to N0Q021, are
                    ' written unscaled.
                    AFILE = AFILE & IIf(objDr("tb1_N0Q022") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q022") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q022") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q023") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q023") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q023") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q024") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q024") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q024") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q025") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q025") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q025") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q026") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q026") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q026") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q027") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q027") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q027") * 100)).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q028") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q028"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q028"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q029") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q029"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q029"))).ToString("000000000000"))
                    AFILE = AFILE & IIf(objDr("tb1_N0Q030") >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q030"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objDr("tb1_N0Q030"))).ToString("000000000000"))


                    ' For example, a row whose TUKI holds a date in 2015 gets keys1 "2015",
                    ' whatever its NENDO.
                    If DKYM = Date.MinValue Then
                        keys1(DCNT) = SNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = DKYM.ToString("yyyy")
                    End If

                    ' keys2 and keys5 are the same fixed values for every row this method adds.
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers already
                    ' written into the record.
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Integer.Parse(objDr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "02"
                    ary(DCNT) = AFILE
                End While
            End If
        Catch ex As Exception
            ' Any failure during the query or the row loop is rethrown with the method name
            ' prefixed and the original kept as the inner exception. Rows already appended before
            ' the failure stay in the arrays and in DCNT.
            Throw New Exception("DNB4OS02 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It is Nothing only if
            ' ExecuteSql2 threw before returning.
            If objDr IsNot Nothing Then
                objDr.Dispose()
            End If
        End Try
        ' True is reached only when no exception escaped, including the case where the query
        ' returned no rows and nothing was appended.
        DNB4OS02 = True
    End Function

End Class
End Namespace
