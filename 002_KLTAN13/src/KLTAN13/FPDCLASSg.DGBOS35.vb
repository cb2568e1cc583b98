' Builds one fixed-layout text record for each GETUB02 row that falls in a month range and a
' prefecture code, and can narrow the rows to one insurer code. Each row must also have a matching
' 保険者マスタ row and a 報告マスタ flag of 1, and must not use the listed 9xx HCD codes. Each record is
' added to the shared arrays ary and keys0 to keys5 at the index DCNT. DCNT is only ever
' incremented here, so repeated calls add to what earlier calls stored. The function returns True
' when the read finishes, and any failure inside the Try is rethrown.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '40C 35 2015 add ↓-----
    '40C 35 2015 add ↑-----
#Region "データ出for3.5"
    '-----------------------------------------------------------------------------------------------------------------
    Function DGBOS35(ByVal g開始年月 As String, ByVal g終了年月 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim x As String = ""
        Dim NENDO As DateTime
        Dim TUKI As DateTime

        ' The dr(...) lookups below read these columns through their tb1_ aliases.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & " from GETUB02 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture. Otherwise the query is
        ' narrowed to that one HCD, and the remaining filters are the same in both branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '保険者指定なし
            sql += " where  tb1.TUKI between '" & SqlTextLiteral(g開始年月) & "' and '" & SqlTextLiteral(g終了年月) & "' " &
                   "  and   tb1.TCD=" & SqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                   " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" &
                       "   and tb1.NENDO >= '2018/01/01'"
        Else
            '保険者指定あり
            sql = sql & " where  tb1.TUKI between '" & SqlTextLiteral(g開始年月) & "' and '" & SqlTextLiteral(g終了年月) & "' "
            ' SqlIntegerLiteral runs before the Try, so non-numeric codes throw here without the
            ' DGBOS35 prefix.
            sql = sql & "  and   tb1.TCD=" & SqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            sql = sql & "   and   tb1.HCD=" & SqlIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            sql = sql & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql = sql & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            sql = sql & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            sql = sql & "   and tb1.NENDO >= '2018/01/01'"

        End If

        ' rtn becomes True only after the loop finishes; any caught failure is rethrown instead of
        ' returning False.
        rtn = False

        Try
            dr = db.ExecuteSql2(sql)
            If dr.HasRows Then

                Do While dr.Read

                    TUKI = dr("tb1_TUKI")
                    NENDO = dr("tb1_NENDO")
                    '----- 振替データ -----
                    Dim Newhokensya As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If Newhokensya = "0" Then
                        Newhokensya = ""
                    End If
                    Dim OutputHokensya As String = IIf(Newhokensya <> "", Newhokensya, dr("tb1_HCD"))

                    ' DCNT is incremented first and used as the index, so ary and keys1 to keys5
                    ' get the row's values at the same position. keys0 is resized but never filled
                    ' here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    '40C 35 2015 add ↓-----
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '40C 35 2015 add ↑-----


                    x = ""

                    '県番号/報告者番号共通項目
                    x = x & GetWareki(dr("tb1_NENDO")).Substring(5, 2)       '年度

                    x = x & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)      '月
                    ' Pads the prefecture to two digits, so 3 becomes "03". The insurer code is
                    ' padded to three digits, so "7" becomes "007".
                    x = x & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString          '県番号
                    x = x & Integer.Parse(OutputHokensya).ToString("000").ToString          '保険者番号
                    x = x & "B "
                    x = x & "35"  '区分
                    x = x & "1"                                             'バージョン
                    ' Stamps the run date, so the same data produces different records on
                    ' different days.
                    x = x & Date.Today.ToString("yyMMdd").ToString()        '処理年月日
                    '経常期
                    x = x & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)     '経常年月13
                    '審査支払機関
                    x = x & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                                Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    '郵便番号(21～33)     /6.13
                    x = x & "             " '13桁
                    '電話番号(34～46)     /6.13
                    x = x & "             " '13桁
                    '空白(47～54)         /6.13
                    x = x & "        "
                    '合計欄☆------------------------------------------------------
                    '件数合計(55～74)     /6.13
                    x = x & "0000000000000"   '13桁
                    'レセプト点数(75～94) /6.13
                    x = x & "0000000000000"   '13桁
                    '共同計算件数(95～114)/6.13
                    x = x & "0000000000000"   '13桁
                    '共同計算金額(115～134)6.13
                    x = x & "0000000000000"   '13桁
                    '自己負担額(135〜154) /6.13
                    x = x & "0000000000000"   '13桁
                    '法別入院件数(155～174)6.13
                    x = x & "0000000000000"   '13桁
                    '法別入院日数(175～194)6.13
                    x = x & "0000000000000"   '13桁
                    '法別＿入院食事件数(195～214)6.13
                    x = x & "0000000000000"   '13桁
                    '法別＿入院食事日数(215～234)6.13
                    x = x & "0000000000000"   '13桁
                    '2023/03/02 Start
                    '施設療養__外来件数(295～314) 24.06 195→295
                    x = x & "0000000000000"   '13桁
                    '施設療養__外来日数(315～334) 24.06 215→315
                    x = x & "0000000000000"   '13桁
                    '合計欄終わり☆------------------------------------------------
                    '外来件数(395～414) 24.06 275→395
                    x = x & "0000000000000"   '13桁
                    '外来処方日数(415～434)
                    x = x & "0000000000000"   '13桁
                    '外来調査件数(435～454) 24.06 315→435
                    x = x & "0000000000000"   '13桁
                    '外来調査日数(455～474) 24.06 335→455
                    x = x & "0000000000000"   '13桁
                    '2023/03/02 End

                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' The first character is "1" when TUKI is April or May and TUKI's year differs
                    ' from NENDO's year; otherwise it is "2". The suffix comes from HCD: 0 gives
                    ' B1, 999 gives B2, 888 gives B3, and anything else gives B4. For example,
                    ' NENDO 2023 with TUKI 2024-05 and HCD 888 gives "1B3".
                    keys2(DCNT) = IIf((TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                IIf(dr("tb1_HCD") = 0, "1B1",
                                IIf(dr("tb1_HCD") = 999, "1B2",
                                IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))),
                                IIf(dr("tb1_HCD") = 0, "2B1",
                                IIf(dr("tb1_HCD") = 999, "2B2",
                                IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' Uses the same padding as the record's prefecture and insurer fields, so the
                    ' keys match the record text.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(OutputHokensya).ToString("000").ToString()
                    keys5(DCNT) = "35"  '区分

                    ' The record goes in at the same index as its keys, so the arrays stay
                    ' aligned.
                    ary(DCNT) = x

                Loop
            End If


            ' Also reached when the query returns no rows, which means success with nothing added.
            rtn = True
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("DGBOS35 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 threw before returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value stays inside its quoted SQL literal, so a'b becomes a''b.
    ''' Nothing gives an empty literal.
    ''' </summary>
    Private Shared Function SqlTextLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parsing and reformatting leaves only an integer's digits and sign, so " 07" becomes "7".
    ''' Empty, non-numeric or out-of-range text throws.
    ''' </summary>
    Private Shared Function SqlIntegerLiteral(ByVal value As String) As String
        Return Integer.Parse(value).ToString()
    End Function
#End Region

End Class
End Namespace
