' Builds the per-insurer records for report 33 and stores them with their sort keys. One ODBC
' query joins NENF02 and NENF03 rows for a year range and a prefecture, optionally narrowed to one
' insurer. Each row becomes a fixed-width string of header fields and fifteen signed counts. Each
' record is appended to the class-level arrays ary and keys1–keys5 at a new DCNT index. The reader
' is disposed in Finally, and any failure is rethrown with the method name prefixed.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '*******************************************************************************
    '　機能：５歳階級3年生まで　帳票３３の保険者別のファイル作成
    '　引数：(IN)
    '*******************************************************************************
    Public Function DNFOS33(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim nRecs As Int32 = 0
        Dim strSQL As String = ""
        Dim RecData As String = ""
        'ＳＱＬ文実行準備
        strSQL = "select "
        ' The tb1_/tb2_ aliases are the names the reader is indexed by below, so renaming a column
        ' here means changing both places.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0F481 as tb1_N0F481"
        strSQL += ",tb1.N0F482 as tb1_N0F482"
        strSQL += ",tb1.N0F483 as tb1_N0F483"
        strSQL += ",tb1.N0F484 as tb1_N0F484"
        strSQL += ",tb1.N0F485 as tb1_N0F485"
        strSQL += ",tb1.N0F486 as tb1_N0F486"
        strSQL += ",tb1.N0F487 as tb1_N0F487"
        strSQL += ",tb1.N0F488 as tb1_N0F488"
        strSQL += ",tb1.N0F489 as tb1_N0F489"
        strSQL += ",tb1.N0F490 as tb1_N0F490"
        strSQL += ",tb1.N0F491 as tb1_N0F491"
        ' These four counts come from NENF03. Because of the inner join on TCD, HCD and NENDO, a
        ' NENF02 row with no matching NENF03 row produces no record.
        strSQL += ",tb2.N0F492 as tb2_N0F492"
        strSQL += ",tb2.N0F493 as tb2_N0F493"
        strSQL += ",tb2.N0F494 as tb2_N0F494"
        strSQL += ",tb2.N0F495 as tb2_N0F495"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENF02 as tb1 "
        strSQL += " inner join NENF03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every insurer in the prefecture. Both branches also
        ' require the insurer to exist in 保険者マスタ, require N_FPD=1 in 報告マスタ, and exclude HCD
        ' 901–914.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' Single quotes in the year strings are doubled before quoting. The prefecture number
            ' goes through Val, so "13" gives 13, "13abc" gives 13, and an empty string gives 0.
            strSQL += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Identical to the other branch apart from the extra tb1.HCD filter, which also passes
            ' through Val.
            strSQL += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The Catch rethrows, so callers see either True or an exception.
        DNFOS33 = False
        Dim dr As Odbc.OdbcDataReader = Nothing
        Try
            dr = db.ExecuteSql2(strSQL, -1) 'SQL実行 
            ' With no rows the shared arrays and DCNT are left unchanged.
            If (dr.HasRows = True) Then
                'キーブレイクあり
                Do Until dr.Read = False
                    ' A null TUKI leaves the default Date, which is midnight and equals #12:00:00
                    ' AM#. The year key then falls back to NENDO.
                    Dim tuki As Date = New Date()
                    If (IsDBNull(dr("tb1_TUKI"))) Then
                    Else
                        tuki = dr("tb1_TUKI") '月
                    End If
                    ' NENDO must convert to Date, because its year feeds keys1 when TUKI is null.
                    Dim nendo As Date = dr("tb1_NENDO") '当初年度

                    ' An OLDHCD of "0" is treated the same as no old code.
                    Dim temp1 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD")) '旧保険者コード
                    If (temp1 = "0") Then temp1 = ""
                    ' When an old code exists it replaces the current HCD in both the record and
                    ' keys4. For example, OLDHCD "0" gives temp1 "", so the current HCD is used.
                    Dim oldhcd As String = IIf(temp1 <> "", temp1, dr("tb1_HCD"))
                    ' DCNT is incremented before each ReDim, so this method fills indexes from
                    ' DCNT+1 onward and never index 0 of a fresh set. All six arrays grow together
                    ' and stay parallel.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ行１レコード目を作成する****************************************************
                    RecData = ""
                    ' Two characters are taken from position 5 of the GetWareki result. A result
                    ' shorter than seven characters throws and ends the whole run.
                    RecData += GetWareki(dr("tb1_NENDO")).Substring(5, 2) '@01_自-２年度 '年度の２桁を取得
                    RecData += "0000" '@2_自-３年度から末尾まで
                    Dim TCD As Integer = Integer.Parse(dr("tb1_TCD"))
                    ' "00" pads the prefecture to two digits, for example 1 gives "01".
                    RecData += TCD.ToString("00").ToString '@3_自-３末尾 '県コード
                    TCD = Integer.Parse(oldhcd)
                    ' "000" pads the insurer code, for example 5 gives "005". A value above 999
                    ' widens the field and shifts every later column.
                    RecData += TCD.ToString("000").ToString '@4_自1-1 '保険者コード
                    RecData += "F " '@5_自2-8 'ファイル管理情報
                    RecData += "33" '@6_自1-2 '統計表
                    RecData += "2" '@７自1-1 '項目サイズ
                    ' The creation date is the machine's current date as six yyMMdd digits.
                    RecData += Date.Today.ToString("yyMMdd").ToString '@8_自6-1 '作成日
                    '** 2 改行 ***********************************************
                    RecData += "0000" '@9_自●「データ部」0x0D,0x0A
                    'データ部０ｘ０Ｄ0x0A
                    '**「データサイズ」から「データ部」まで のサイズ************
                    '(3～12行目)
                    RecData += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString) '@11_自10-010-20 データサイズ

                    ' Fixed blanks of 13, 13 and 8 characters keep the count fields at fixed
                    ' offsets.
                    RecData += "             " '@12_自11-5 ブランク
                    RecData += "             " '@13_自16-5 ブランク
                    RecData += "        " '@14_自21-4 拡張領域

                    ' Each count becomes 13 characters: a sign ("0" or "-") plus 12 zero-padded
                    ' digits of its absolute value. For example, 42 gives "0000000000042" and -7
                    ' gives "-000000000007".
                    RecData += IIf((dr("tb1_N0F481") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F481") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F481") + 0)).ToString("000000000000")) ' 健診対象者数
                    RecData += IIf((dr("tb1_N0F482") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F482") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F482") + 0)).ToString("000000000000")) ' 人間ドック
                    RecData += IIf((dr("tb1_N0F483") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F483") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F483") + 0)).ToString("000000000000")) ' 協会独自契約
                    RecData += IIf((dr("tb1_N0F484") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F484") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F484") + 0)).ToString("000000000000")) ' 職場環境改善等
                    RecData += IIf((dr("tb1_N0F485") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F485") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F485") + 0)).ToString("000000000000")) ' 他健診（診療等）
                    RecData += IIf((dr("tb1_N0F486") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F486") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F486") + 0)).ToString("000000000000")) ' 特定健診受診者数
                    RecData += IIf((dr("tb1_N0F487") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F487") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F487") + 0)).ToString("000000000000")) ' 事業主健診
                    RecData += IIf((dr("tb1_N0F488") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F488") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F488") + 0)).ToString("000000000000")) ' 医療保険者
                    RecData += IIf((dr("tb1_N0F489") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F489") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F489") + 0)).ToString("000000000000")) ' 職場健診
                    RecData += IIf((dr("tb1_N0F490") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F490") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F490") + 0)).ToString("000000000000")) ' 他健診
                    RecData += IIf((dr("tb1_N0F491") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F491") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F491") + 0)).ToString("000000000000")) ' 特定健診　保健指導該当者数

                    ' The four NENF03 counts follow the eleven NENF02 counts in the same
                    ' 13-character format.
                    RecData += IIf((dr("tb2_N0F492") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_N0F492") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0F492") + 0)).ToString("000000000000")) ' 特定健診　動機づけ支援対象者のうち動機付け支援を実施した者
                    RecData += IIf((dr("tb2_N0F493") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_N0F493") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0F493") + 0)).ToString("000000000000")) ' 特定健診　積極的支援対象者のうち同支援を終了した者
                    RecData += IIf((dr("tb2_N0F494") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_N0F494") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0F494") + 0)).ToString("000000000000")) ' 集団の特定健診　65～74歳　受診者数
                    RecData += IIf((dr("tb2_N0F495") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_N0F495") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0F495") + 0)).ToString("000000000000"))		' 被扶養者家族

                    'キーブレイク毎に転送***************************************************************
                    'キーブレイク判定においては,順が重要となる
                    If (tuki = #12:00:00 AM#) Then
                        ' Per the note above, the key order matters. keys1 holds the year of TUKI,
                        ' or of NENDO when TUKI was null.
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy") '年 
                    End If
                    ' HCD 0 maps to "161", 999 to "162" and 888 to "163"; any other insurer maps
                    ' to "261". These are the same three codes that force the data size field to
                    ' "0".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    ' TCD is reused as scratch and refilled from the row because it was
                    ' overwritten with the insurer code at the record step.
                    TCD = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = TCD.ToString("00").ToString '県コード
                    TCD = Integer.Parse(oldhcd)
                    ' keys4 uses the same old-or-current insurer code as the record header.
                    keys4(DCNT) = TCD.ToString("000").ToString '保険者コード
                    keys5(DCNT) = "33"
                    ' The record shares its index with the five keys, so ordering by the keys can
                    ' be mapped back to ary.
                    ary(DCNT) = RecData
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception("DNFOS33 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when every row was converted without an exception.
        DNFOS33 = True
    End Function


End Class
End Namespace
