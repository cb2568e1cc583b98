' Turns rows of the 別表N table for a range of months into fixed-width text records. Each record is
' appended to the shared array ary, and its sort keys go into keys1 to keys5, all indexed by the
' shared counter DCNT. The SQL is built as a string and run through db.ExecuteSql2. Every row read
' is then formatted field by field with GetWarekiYM, HIdukeWA and Refer. Option Strict Off lets
' reader values be compared with strings and numbers and assigned to Date through late-bound
' conversion.
Option Strict Off
Imports Microsoft.VisualBasic


Namespace KLTAN13
Partial Public Class FPDCLASSg


#Region "〔月別薬剤給付状況表(別表N)〕用"
    ''' <summary>
    ''' An empty insurer number selects every insurer found in 保険者マスタ. An empty prefecture number
    ''' adds no prefecture filter. The function returns True once all rows are read and throws on
    ''' any error.
    ''' </summary>
    Function FDGNOS044(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim odr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim dr As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.N_46A as tb1_N_46A"
        sql &= ",tb1.N_47A as tb1_N_47A"
        sql &= ",tb1.N_48A as tb1_N_48A"
        sql &= ",tb1.N_111 as tb1_N_111"
        sql &= ",tb1.N_112 as tb1_N_112"
        sql &= ",tb1.N_113 as tb1_N_113"
        sql &= ",tb1.N_114 as tb1_N_114"
        sql &= ",tb1.N_115 as tb1_N_115"
        sql &= ",tb1.N_116 as tb1_N_116"
        sql &= " from 別表N as tb1 "

        ' Both branches keep only HCD values present in 保険者マスタ and drop 901 to 914. Single quotes
        ' in the month bounds are doubled so the values stay inside their SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and  " &
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' The insurer number goes through Val and is inserted unquoted, so text with no
            ' leading digits becomes 0.
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and  " &
                   " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                   "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' This is appended after the WHERE clause, so it is ANDed with the month and insurer
            ' conditions.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGNOS044 = False

        Try

            odr = db.ExecuteSql2(sql)

            If odr.HasRows Then
                Do While odr.Read
                    Dim gyymm As Date = odr("tb1_TUKI")
                    Dim gnen As Date = odr("tb1_NENDO")
                    ' DCNT is raised before the arrays grow with ReDim Preserve, so each row lands
                    ' at the new DCNT and earlier entries are kept.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)         '-----月度
                    ReDim Preserve keys1(DCNT)         '-----年度
                    ReDim Preserve keys2(DCNT)         '-----レコード識別番号用
                    ReDim Preserve keys3(DCNT)         '-----都府県番号
                    ReDim Preserve keys4(DCNT)         '-----保険者番号
                    ReDim Preserve keys5(DCNT)         '-----年度月度コード

                    dr = ""
                    dr &= GetWarekiYM(Date.Parse(odr("tb1_NENDO"))).Substring(5, 2)
                    dr &= GetWarekiYM(Date.Parse(odr("tb1_TUKI"))).Substring(5, 4)
                    dr &= Integer.Parse(odr("tb1_TCD")).ToString("00")
                    dr &= Integer.Parse(odr("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 give N2 to N5, and any other value gives "N " so the field
                    ' stays two characters wide.
                    dr &= If(odr("tb1_区分") = 2, "N2", If(odr("tb1_区分") = 3, "N3", If(odr("tb1_区分") = 4, "N4", If(odr("tb1_区分") = 5, "N5", "N "))))
                    dr &= "04"
                    dr &= "1"
                    dr &= Date.Today.ToString("yyMMdd")
                    ' The yyyyMMdd strings have a fixed width, so string order matches date order.
                    ' A May 2002 month ("20020501") uses TUKI as is. From June 2002 on, TUKI is
                    ' first shifted by -3 "M" through HIdukeWA.
                    dr &= If(gyymm.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(odr("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(odr("tb1_TUKI"), -3, "M")).Substring(5, 4))
                    ' Insurer codes from 001 to 887 take DIV from 保険者マスタ, matched on both TCD and
                    ' HCD. Any other code gives a single space.
                    dr &= If(odr("tb1_HCD") >= "001" And odr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & odr("tb1_TCD") & " and " & "HCD" & "=" & odr("tb1_HCD")), " ")
                    dr &= "             "
                    dr &= "             "
                    dr &= "        "

                    ' Each amount is 13 characters: a sign ("0" or "-") followed by the 12-digit
                    ' absolute value, so -1234 becomes "-000000001234".
                    dr &= If(odr("tb1_N_46A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_46A"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_47A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_47A"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_48A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_48A"))).ToString("000000000000")
                    ' These two zero fields fill the slots between N_48A and N_111.
                    dr &= "0000000000000"
                    dr &= "0000000000000"
                    dr &= If(odr("tb1_N_111") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_111"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_112") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_112"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_113") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_113"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_114") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_114"))).ToString("000000000000")
                    dr &= If(odr("tb1_N_115") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_115"))).ToString("000000000000")

                    Dim yyyymm As Date = Date.Parse(odr("tb1_TUKI"))

                    ' Before June 2012, N_116 is written only for 区分 0, 2 and 5. Every other case
                    ' writes a zero field in its place.
                    If yyyymm.ToString("yyyyMMdd") < "20120601" Then
                        If odr("tb1_区分") = 0 Or odr("tb1_区分") = 2 Or odr("tb1_区分") = 5 Then
                            dr &= If(odr("tb1_N_116") >= 0, "0", "-") & Math.Abs(Decimal.Parse(odr("tb1_N_116"))).ToString("000000000000")
                        Else
                            dr &= "0000000000000"
                        End If
                    Else
                        dr &= "0000000000000"
                    End If
                    ' The record ends with four more zero-filled 13-character fields.
                    dr &= "0000000000000"
                    dr &= "0000000000000"
                    dr &= "0000000000000"
                    dr &= "0000000000000"
                    If IsDBNull(gyymm) Then
                        keys1(DCNT) = gnen.ToString("yyyy")
                    Else
                        keys1(DCNT) = gyymm.ToString("yyyy")
                    End If
                    ' keys2 is "6N" plus the 区分 digit for 2 to 5, and "6N0" otherwise.
                    keys2(DCNT) = If(odr("tb1_区分") = 2, "6N2", If(odr("tb1_区分") = 3, "6N3", If(odr("tb1_区分") = 4, "6N4", If(odr("tb1_区分") = 5, "6N5", "6N0"))))
                    keys3(DCNT) = Integer.Parse(odr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(odr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "04"
                    ary(DCNT) = dr
                Loop
            End If

        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' the inner exception. Finally disposes the reader on both paths.
            Throw New Exception("FDGNOS044 " & ex.Message, ex)
        Finally
            If odr IsNot Nothing Then odr.Dispose()
        End Try

        FDGNOS044 = True
        Exit Function

    End Function

#End Region

End Class
End Namespace
