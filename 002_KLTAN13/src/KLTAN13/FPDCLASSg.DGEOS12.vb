Imports System.Data.Odbc
Imports System.Math
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends one record of kind "12" to the shared ary and keys arrays for each matching GETUE0
    ''' row, carrying the E166, E167 and E177 to E180 amounts. The row filter, the header layout and
    ''' the keys follow DGEOS11_A. No NENDO cutoff is applied to any amount.
    ''' </summary>
    Function DGEOS12(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing '240926
        Dim strSQL As String = ""
        Dim x As String = ""
        ' Each column is aliased with a tb1_ prefix, and those aliases are the names the loop
        ' reads through dr(...).
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        'E166 期首預り金に係る動産 
        strSQL += ",tb1.G0E166 as tb1_G0E166"
        'E167  期首預り金に係る不動産
        strSQL += ",tb1.G0E167 as tb1_G0E167"
        'E177  歳入入額
        strSQL += ",tb1.G0E177 as tb1_G0E177"
        'E178  歳入入額　不動産
        strSQL += ",tb1.G0E178 as tb1_G0E178"
        'E179  歳入入額 寄付金
        strSQL += ",tb1.G0E179 as tb1_G0E179"
        'E180  歳入入額 預り金
        strSQL += ",tb1.G0E180 as tb1_G0E180"

        strSQL += " from GETUE0 as tb1 "
        ' Single quotes in the month bounds are doubled, so each bound stays one quoted SQL
        ' literal.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")
        ' Without an HCD, the query covers every HCD of the TCD in the month range. In either
        ' branch it keeps only rows present in 保険者マスタ that have G_FPD = 1 in 報告マスタ and an HCD
        ' outside 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where  tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                    " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                    " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                    " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where  tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
             " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
              " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                    " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                    " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                    " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the loop ends. The Catch block rethrows, so a caller sees
        ' an exception on failure rather than a False result.
        DGEOS12 = False
        Try
            ' The reader stays open through the loop and is disposed in Finally on both the normal
            ' path and the error path.
            dr = db.ExecuteSql2(strSQL) '240926
            If dr.HasRows Then

                While dr.Read()

                    ' These Date values feed only keys1 and keys2. The header is built from the
                    ' raw column values.
                    Dim tb1_TUKI As Date = dr("tb1_TUKI")
                    Dim tb1_NENDO As Date = dr("tb1_NENDO")

                    '6.  市町村番号の採番
                    Dim OLDHCD As String = ""
                    ' Whenever OLDHCD is not "0", it replaces HCD in the header and in keys4. For
                    ' example, OLDHCD "45" with HCD "120" writes "045".
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD")) '暫定対応(2016/6/30)
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim strHCD As String = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))
                    ' Growing all seven shared arrays together keeps them at one upper bound, with
                    ' earlier entries from this call and from other callers preserved.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '7.  データの出力
                    'データ1行目
                    '項番    項目名   文字数    属  性   備  考
                    'A(01)   年度   2 X(2)
                    'A(02)   月 X(2)
                    'A(03)   都道府県番号 X(2)
                    'A(04)   保険者等一連番号 X(3)
                    'A(05)   データ区分 X(1)
                    'A(06)   年度 X(2)
                    'A(07)   月報･四半期報･決算報 X(1)
                    'A(08)   処理日時 X(6)
                    'A(09)   年月 X(6)
                    'A(10)   計算区分 X(1) (*2)
                    'A(11)   保険者コード X(9) (*3)
                    '項番    項目名   文字数    属  性   備  考
                    'A(12)   生活保護                      
                    'A(124)   期首預り金に係る動産  12 N(1)+ N(11) (*4)
                    'A(125)   期首預り金に係る不動産  12 N(1)+ N(11) (*4)
                    'A(126)   期首預り金に係る有価証券等  12 N(1)+ N(11) (*4)
                    'A(127)   期首預り金に係る現金・預貯金  12 N(1)+ N(11) (*4)
                    'A(128)   期首預り金に係る基金  12 N(1)+ N(11) (*4)
                    'A(129)   歳入入額 動産  12 N(1)+ N(11) (*4)
                    'A(130)   歳入入額 不動産  12 N(1)+ N(11) (*4)
                    'A(131)   歳入入額 寄付金  12 N(1)+ N(11) (*4)
                    'A(132)   歳入入額 預り金  12 N(1)+ N(11) (*4)

                    x = ""
                    ' The header repeats DGEOS11_A's layout, with "12" as the record kind written
                    ' after the "E " marker.
                    x = x & GetWareki(dr("tb1_NENDO")).Substring(5, 2) '年度
                    x = x & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) '月
                    x = x & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    x = x & Integer.Parse(strHCD).ToString("000").ToString
                    x = x & "E "

                    x = x & "12"
                    x = x & "1"
                    x = x & DateTime.Today.ToString("yyMMdd").ToString
                    x = x & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) '年月処理日時
                    ' DIV is written only for HCD 001 through 887, else one space. IIf evaluates
                    ' both branches, so the Refer lookup runs for every row.
                    x = x & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ") '計算区分
                    ' These three literals add 34 spaces of fill before the first amount field.
                    x = x & "             "
                    x = x & "             " '保険者コード
                    x = x & "        "
                    ' E166 and E167 are each a sign character ("0" or "-") followed by the
                    ' absolute value in 12 digits. For example, -500 gives "-000000000500" and 500
                    ' gives "0000000000500".
                    x = x & IIf(dr("tb1_G0E166") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E166") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E166") + 0)).ToString("000000000000").ToString)
                    x = x & IIf(dr("tb1_G0E167") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E167") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E167") + 0)).ToString("000000000000").ToString)
                    ' Nine zero fields fill E168 through E176, which keeps E177 at its fixed
                    ' position.
                    x = x & "0000000000000" 'E168
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    x = x & "0000000000000"
                    'E177以降===================
                    x = x & IIf(dr("tb1_G0E177") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E177") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E177") + 0)).ToString("000000000000").ToString) 'E177
                    ' E178 to E180 use the same 13-character format as E177. A magnitude over 12
                    ' digits would lengthen its field and shift the fields after it.
                    x = x & IIf(dr("tb1_G0E178") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E178") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E178") + 0)).ToString("000000000000").ToString) 'E178
                    x = x & IIf(dr("tb1_G0E179") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E179") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E179") + 0)).ToString("000000000000").ToString) 'E179
                    x = x & IIf(dr("tb1_G0E180") + 0 >= 0 - 0, "0" & Abs(Decimal.Parse(dr("tb1_G0E180") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(dr("tb1_G0E180") + 0)).ToString("000000000000").ToString) 'E180
                    ' keys1 takes the four-digit calendar year of TUKI.
                    If IsDBNull(tb1_TUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")
                    End If
                    ' The keys2 prefix is "1" when TUKI is April or May and its year differs from
                    ' NENDO's year, otherwise "2". The suffix is E1 for HCD 0, E2 for 999, E3 for
                    ' 888 and E4 for any other HCD. For example, HCD 5 in May with NENDO a year
                    ' earlier gives "1E4".
                    keys2(DCNT) = IIf((tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And tb1_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dr("tb1_HCD") = 0, "1E1", IIf(dr("tb1_HCD") = 999, "1E2", IIf(dr("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dr("tb1_HCD") = 0, "2E1", IIf(dr("tb1_HCD") = 999, "2E2", IIf(dr("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 to keys5 hold the padded TCD, the padded strHCD and the kind "12", all
                    ' at the same DCNT index as the record in ary.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ary(DCNT) = x
                End While 'dr.Read()
            End If

        Catch ex As System.Exception
            ' Any failure stops the loop and is rethrown with the method name prefixed and the
            ' original exception kept inside. Records already appended stay in the shared arrays.
            Throw New System.Exception("DGEOS12 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' True is returned when the loop finishes, including when the query returned no rows.
        DGEOS12 = True
    End Function
End Class
End Namespace
