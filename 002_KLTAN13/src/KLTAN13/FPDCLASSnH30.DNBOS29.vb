' Reads NENB02 rows for a range of NENDO values and one TCD, optionally narrowed to one HCD, and
' turns each row into a fixed-width text record with sort keys. The query is built first, and each
' reader row is then mapped using Refer lookups on 保険者マスタ and GetWareki formatting. Each record is
' added to the class arrays ary and keys1 to keys5 at index DCNT, which is raised before every
' add, so repeated calls append after earlier results.
Imports System.Web
Imports System.Drawing.Imaging
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Function DNBOS29(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim data As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB02 as tb1 "

        ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ drops the HCD condition, so every HCD under the TCD is taken. Both
        ' branches keep the other filters: the pair exists in 保険者マスタ, N_FPD in 報告マスタ is 1, and HCD
        ' 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where "
            ' NENDO bounds are quoted with single quotes doubled, while TCD goes through Val, so
            ' "13" stays 13 and a non-numeric value such as "ab" becomes 0.
            sql &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sql &= " where "
            sql &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString & " " _
                & "  and " _
                & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString).ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        DNBOS29 = False
        Try
            r = db.ExecuteSql2(sql, -1)

            If (r.HasRows) Then
                While r.Read()
                    ' DateTime(0) equals Nothing for a DateTime, so a null TUKI is caught by the
                    ' Nothing test below.
                    Dim tmp_td As DateTime = New DateTime(0)
                    If IsDBNull(r("tb1_TUKI")) = False Then
                        tmp_td = r("tb1_TUKI")
                    End If


                    Dim tmp_ky As DateTime = r("tb1_NENDO")

                    Dim tmp_hihoSCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))

                    ' An OLDHCD of "0" counts as none, so m_HCD then falls back to the row's own
                    ' HCD.
                    If tmp_hihoSCD = "0" Then
                        tmp_hihoSCD = ""
                    End If
                    Dim m_HCD As String = IIf(tmp_hihoSCD <> "", tmp_hihoSCD, r("tb1_HCD"))

                    ' DCNT is raised before resizing, so each row lands at the new last index.
                    ' keys0 is resized in step but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    Dim outval As String = ""

                    '11,12	年次	4	1							年次	YY12
                    outval = ""

                    ' Takes two characters from index 5 of the GetWareki result. A shorter result
                    ' throws and is rewrapped below.
                    outval += GetWareki(r("tb1_NENDO")).Substring(5, 2)

                    '13-16	月次	4	1							0000固定
                    outval += "0000"

                    '17-18	都道府県番号	2	1							都道府県番号
                    outval += Integer.Parse(r("tb1_TCD")).ToString("00").ToString

                    '19-21	保険者番号	3	1							034の場合帳票作成時の保険者番号を出力
                    outval += Integer.Parse(m_HCD).ToString("000").ToString

                    '22-22	Ｂ	1	オペレータ入力不要		○		B固定
                    outval += "B "
                    '23-24	様式番号	2	1							29固定
                    outval += "29"
                    '25-25	データ区分	1	オペレータ入力不要		○		被保険者台帳資格情報	2固定
                    outval += "2"

                    '26-31	処理年月日	6	オペレータ入力不要		○		西暦/YYMMDD形式
                    outval += DateTime.Today.ToString("yyMMdd").ToString
                    '32-35	前回取込結果	4	オペレータ入力不要		○		0000固定（使用しない）
                    outval += "0000"

                    ' HCD 0, 888 or 999 writes "0". Any other HCD writes DIV from 保険者マスタ, made
                    ' numeric by adding 0. This lookup uses the row's HCD, not m_HCD.
                    outval &= IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString)

                    ' Filler of 34 spaces over three lines, then fifteen blocks of 13 zeros.
                    outval += "             "
                    outval += "             "
                    outval += "        "
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    outval += "0000000000000"
                    ' A null TUKI takes the year from NENDO instead, so NENDO in 2020 gives
                    ' "2020".
                    If tmp_td = Nothing Then
                        keys1(DCNT) = tmp_ky.ToString("yyyy")
                    Else
                        keys1(DCNT) = tmp_td.ToString("yyyy")
                    End If
                    ' 0 gives "121", 999 gives "122", 888 gives "123", and any other HCD gives
                    ' "221".
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "121", IIf(r("tb1_HCD") = 999, "122", IIf(r("tb1_HCD") = 888, "123", "221")))

                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(m_HCD).ToString("000").ToString
                    keys5(DCNT) = "29"

                    ary(DCNT) = outval
                End While
            End If

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed and the original kept as the
            ' inner exception. Rows already added stay in the arrays.
            Throw New Exception("DNBOS29 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        DNBOS29 = True
    End Function

End Class
End Namespace
