' Reads 別表U rows whose TUKI lies in a given range and turns each row into one fixed-width text
' record stored in the class's shared arrays. The query keeps only HCD values that exist in 保険者マスタ
' and are not 901 to 914, and it can be narrowed to one HCD and one TCD. For each row, DCNT is
' raised and ary plus keys0 to keys5 are grown to that index, so records from repeated calls pile
' up instead of replacing earlier ones. Each record is a header of codes and date strings followed
' by fifteen signed amounts taken from U_31 to U_45.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' The two month arguments bound TUKI inclusively through BETWEEN, with single quotes doubled
    ''' before they are embedded; an empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ means every HCD, and an empty gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
    ''' means every TCD.
    ''' </summary>
    Function FDGUOS03(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String
        Dim sq As String

        sql = ""
        sq = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.U_31 as tb1_U_31"
        sql &= ",tb1.U_32 as tb1_U_32"
        sql &= ",tb1.U_33 as tb1_U_33"
        sql &= ",tb1.U_34 as tb1_U_34"
        sql &= ",tb1.U_35 as tb1_U_35"
        sql &= ",tb1.U_36 as tb1_U_36"
        sql &= ",tb1.U_37 as tb1_U_37"
        sql &= ",tb1.U_38 as tb1_U_38"
        sql &= ",tb1.U_39 as tb1_U_39"
        sql &= ",tb1.U_40 as tb1_U_40"
        sql &= ",tb1.U_41 as tb1_U_41"
        sql &= ",tb1.U_42 as tb1_U_42"
        sql &= ",tb1.U_43 as tb1_U_43"
        sql &= ",tb1.U_44 as tb1_U_44"
        sql &= ",tb1.U_45 as tb1_U_45"

        sql &= " from 別表U as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Only the digits of gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ are kept, so "A-12" becomes tb1.HCD=12, while a
            ' value with no digits gives tb1.HCD=NULL, which matches no row.
            sql &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " &
            "  " & " and  " &
            "  tb1.HCD=" & If(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Any(Function(c) Char.IsDigit(c)), New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()), "NULL") & "" & " and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number, so "13" adds TCD=13 and "abc" adds TCD=0.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        rtn = False
        Try
            dr = db.ExecuteSql2(sql)

            If dr.HasRows Then

                Do Until dr.Read = False

                    Dim sTUKI As Date
                    Dim sNENDO As Date
                    sTUKI = dr.Item("tb1_TUKI")
                    sNENDO = dr.Item("tb1_NENDO")
                    ' DCNT is raised before the arrays are resized, so this row's data lands in
                    ' the new last slot, one past the previous DCNT.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sq = ""     'ヘッダ
                    ' Substring(5, 2) and Substring(5, 4) need GetWarekiYM to return at least 7
                    ' and 9 characters, or an exception is raised and rethrown below.
                    sq = sq & GetWarekiYM((Date.Parse(dr.Item("tb1_NENDO")))).Substring(5, 2)
                    sq = sq & GetWarekiYM((Date.Parse(dr.Item("tb1_TUKI")))).Substring(5, 4)
                    ' Codes are zero-padded to fixed widths, so TCD "1" becomes "01" and HCD "27"
                    ' becomes "027"; a non-numeric code makes Integer.Parse throw.
                    sq = sq & Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    sq = sq & Integer.Parse(dr.Item("tb1_HCD")).ToString("000")
                    sq = sq & "U "
                    sq = sq & "03"
                    sq = sq & "1"
                    sq = sq & Date.Today.ToString("yyMMdd")
                    ' The header also carries characters 5 to 8 of GetWarekiYM applied to TUKI
                    ' after HIdukeWA shifts it with -2 and "M".
                    sq = sq & GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    ' The DIV column of 保険者マスタ is looked up by TCD and HCD only when HCD falls
                    ' between "001" and "887"; any other HCD gets a single space.
                    sq = sq & If(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ") '区分
                    ' These three fills are blank fields of 13, 13 and 8 spaces that keep later
                    ' positions fixed.
                    sq = sq & "             " ' 償還払区分
                    sq = sq & "             " 'リース・レセコン区分
                    sq = sq & "        "
                    ' Each amount takes 13 characters: a sign character, "0" when the value is
                    ' zero or more and "-" when it is negative, then the absolute value padded to
                    ' 12 digits, so 1500 gives "0000000001500" and -20 gives "-000000000020".
                    sq = sq & If(dr.Item("tb1_U_31") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_31"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_31"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_32") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_32"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_33") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_33"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_34") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_34"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_35") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_35"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_35"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_36") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_36"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_36"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_37") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_37"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_37"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_38") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_38"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_38"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_39") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_39"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_39"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_40") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_40"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_40"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_41") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_41"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_41"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_42") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_42"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_42"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_43") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_43"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_43"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_44") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_44"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_44"))).ToString("000000000000"))
                    sq = sq & If(dr.Item("tb1_U_45") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_45"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_U_45"))).ToString("000000000000"))


                    ' keyターゲッテト年度
                    If IsDBNull(sTUKI) = True Then
                        keys1(DCNT) = sNENDO.ToString("yyyy")
                    Else
                        ' keys1 gets the four-digit year of the row's date.
                        keys1(DCNT) = sTUKI.ToString("yyyy")
                    End If
                    ' The keys arrays and ary are written at the same DCNT index, so one position
                    ' across all of them describes one record.
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"
                    ary(DCNT) = sq
                Loop

            End If

            ' The jump leaves the Try normally, so Finally still disposes the reader before
            ' OK_EXIT runs.
            GoTo OK_EXIT

        Catch ex As Exception

            ' Any failure is rethrown with the method name in front of the message, and the
            ' original exception is kept as the inner exception.
            Throw New Exception("FDGUOS03 " & ex.Message, ex)

        Finally
            ' dr is still Nothing when ExecuteSql2 itself failed, so it is only disposed when it
            ' was actually obtained.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
OK_EXIT:
        ' True is reached only when no exception occurred; a query with no rows also returns True
        ' and leaves DCNT and the arrays unchanged.
        rtn = True
        Return rtn

    End Function
End Class
End Namespace
