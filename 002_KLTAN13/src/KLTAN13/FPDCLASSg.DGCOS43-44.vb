' Builds fixed-width "C" records for execution type codes 43 and 44 from GETUC05 rows and appends
' them to class-level buffers. Each method filters GETUC05 by month range and prefecture, and
' optionally by one insurer. It keeps only insurers present in 保険者マスタ whose 報告マスタ G_FPD is 1 and
' whose HCD is not one of 901 to 914. Per row it resolves a carried-over insurer number through
' Refer, grows ary and keys0 to keys5 to DCNT, and stores the record line and its keys at that
' index. Both methods share DCNT and the arrays, and nothing here resets them, so calling DGCOS43
' then DGCOS44 leaves the 43 records ahead of the 44 records.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '
#Region "実行種別コード-設定一括"
    '
    '補填実行種別コード コードレコード
    Public Function DGCOS43(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The result stays False only until the last line; an error inside Try reaches the caller
        ' as an exception, not as a False return.
        DGCOS43 = False
        Dim RD As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strL As String = ""
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.G0C631 as tb1_G0C631"
        strSQL &= " from GETUC05 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture in the month range,
        ' while a given one adds an HCD condition. Month bounds are quoted with apostrophes
        ' doubled, and prefecture and insurer go through Val, so a non-numeric value such as "ab"
        ' becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                                            " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                                            " and   HCD=tb1.HCD)=1" &
                                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                                            " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                            "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                                            " and   HCD=tb1.HCD)=1" &
                                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" &
                                            " "
        End If
        Try
            ' The reader is read forward once, and each row that passes the filter yields exactly
            ' one record.
            RD = db.ExecuteSql2(strSQL)
            If RD.HasRows Then
                While RD.Read
                    Dim p_TUKI As Date = RD("tb1_TUKI")
                    Dim p_NEN As Date = RD("tb1_NENDO")
                    ' Refer is asked for OLDHCD of the same TCD and HCD pair, and "0" is blanked
                    ' so the current HCD is used. Example: OLDHCD 45 gives "045" in the record and
                    ' keys4, while OLDHCD 0 with HCD 123 gives "123".
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RD("tb1_TCD") & " and " & "HCD=" & RD("tb1_HCD"))
                    If HCD = "0" Then  '保険者番号引き継ぎがある場合のみ
                        HCD = ""
                    End If
                    Dim OLDHCD As String = IIf(HCD <> "", HCD, RD("tb1_HCD"))
                    ' DCNT is raised before every array is resized with Preserve, so all seven
                    ' arrays share one upper bound and index DCNT ties the record line to its
                    ' keys.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The line is built left to right from fixed-width fields, so each piece must
                    ' keep its exact width for later fields to stay in position.
                    strL = ""
                    strL &= GetWareki(RD("tb1_NENDO")).Substring(5, 2)  '和暦(2バイト)
                    strL &= GetWarekiYM(RD("tb1_TUKI")).Substring(5, 4)  '年度4バイト
                    strL &= Integer.Parse(RD("tb1_TCD")).ToString("00").ToString() '都道府県2バイト
                    ' Integer.Parse throws on a non-numeric OLDHCD or TCD, and the Catch below
                    ' wraps that exception.
                    strL &= Integer.Parse(OLDHCD).ToString("000").ToString() '保険者番号3バイト
                    strL &= "C "   'レコード種別C(1バイト)＋スペース(1バイト)
                    strL &= "43" '実行種別コード（２バイト）
                    strL &= "1" '保険者番号の状態コード（1バイト）
                    strL &= Date.Today.ToString("yyMMdd").ToString() '適用データ作成日(6バイト)
                    ' Comparing yyyyMMdd text with "20020601" orders the same way as the dates,
                    ' because both are eight fixed-width digits. When TUKI is on or after that day
                    ' and HCD is 1 to 299 or 999, HIdukeWA gets -3, otherwise -2, so HCD 150 in a
                    ' later month takes -3 and HCD 500 takes -2. The next field is DIV from 保険者マスタ
                    ' for HCD 001 to 887, else one space.
                    strL &= IIf(p_TUKI.ToString("yyyyMMdd").ToString() >= "20020601" And (
                        (RD("tb1_HCD") >= 1 And RD("tb1_HCD") <= 299) Or
                        RD("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(RD("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                         GetWarekiYM(HIdukeWA(RD("tb1_TUKI"), -2, "M")).Substring(5, 4)) '施行日(4バイト)
                    'レセ電共通、'施行日は着用開始日を設定する
                    strL &= IIf(RD("tb1_HCD") >= "001" And RD("tb1_HCD") <= "887",
                                        Refer("保険者マスタ", "DIV", "TCD=" & RD("tb1_TCD") & " and " & "HCD" & "=" & RD("tb1_HCD")), " ") '一部負担金等の額の修正する場合（1バイト）
                    ' The receipt number, group code and identifier fields are blank-filled, 34
                    ' characters in all.
                    strL &= StrDup(13, " ") 'レセプト番号(13バイト)
                    strL &= StrDup(13, " ") '団体コード(13バイト)
                    strL &= StrDup(8, " ") '薬剤レセ/歯科ﾚｾ識別(8バイト)
                    '
                    strL &=
                        IIf(RD("tb1_G0C631") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(RD("tb1_G0C631") + 0)).ToString("000000000000").ToString(),
                                               "-" & System.Math.Abs(Decimal.Parse(RD("tb1_G0C631") + 0)).ToString("000000000000").ToString())
                    ' The amount just appended is one sign character plus twelve digits: a G0C631
                    ' of 1234 gives "0000000001234" and -1234 gives "-000000001234". The fourteen
                    ' 13-byte fields that follow are zero-filled.
                    strL &= StrDup(13, "0") '保険者負担額金額(合計分)）（13バイト）
                    strL &= StrDup(13, "0") '保険者負担額金額(食事生活療養分）（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '患者負担額金額(合計分）（13バイト）
                    strL &= StrDup(13, "0") '患者負担額金額(食事生活療養分）（13バイト）
                    strL &= StrDup(13, "0") '患者負担額金額(生活療養以外分のうち療養の給付と直接関係しない保険外負担分）（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（届出療養費）（13バイト）
                    strL &= StrDup(13, "0") '高額療養費（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '保険者外給付額(合計分）（13バイト）
                    strL &= StrDup(13, "0") '保険者外給付額(食事生活療養分）（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    '
                    If IsDBNull(p_TUKI) Then
                        keys1(DCNT) = p_NEN.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year used for ordering, taken from TUKI on
                        ' this branch.
                        keys1(DCNT) = p_TUKI.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "2C1", 999 to "2C2", 888 to "2C3" and any other to "2C4".
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers written
                    ' into the record.
                    keys2(DCNT) = IIf(RD("tb1_HCD") = 0, "2C1", IIf(RD("tb1_HCD") = 999, "2C2", IIf(RD("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(RD("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(OLDHCD).ToString("000").ToString
                    ' keys5 carries the execution type code, which keeps 43 and 44 records apart
                    ' inside the shared arrays.
                    keys5(DCNT) = "43"
                    ary(DCNT) = strL
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException with the method name prefixed. Rows
            ' appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DGCOS43 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If RD IsNot Nothing Then RD.Dispose()
        End Try
        DGCOS43 = True
    End Function
    '
    '公費請求　（補填実行種別コード）一括レコード
    Public Function DGCOS44(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Mirrors DGCOS43 step for step but uses code 44 and selects no amount column. Its amount
        ' area is fifteen zero-filled 13-byte fields, so both record kinds come out the same
        ' length.
        DGCOS44 = False
        Dim RD As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strL As String = ""
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= " from GETUC05 as tb1 "
        ' The selection matches DGCOS43, so for the same arguments each method appends one record
        ' per matching row.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                                            " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                                            " and   HCD=tb1.HCD)=1" &
                                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " &
                                            " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                            "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                                            " and   HCD=tb1.HCD)=1" &
                                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" &
                                            " "
        End If
        Try
            RD = db.ExecuteSql2(strSQL)
            If RD.HasRows Then
                While RD.Read
                    Dim p_TUKI As Date = RD("tb1_TUKI")
                    Dim p_NEN As Date = RD("tb1_NENDO")
                    ' As in DGCOS43, an OLDHCD of "0" means the current HCD is written to the
                    ' record and to keys4.
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RD("tb1_TCD") & " and " & "HCD=" & RD("tb1_HCD"))
                    If HCD = "0" Then  '保険者番号引き継ぎがある場合のみ
                        HCD = ""
                    End If
                    Dim OLDHCD As String = IIf(HCD <> "", HCD, RD("tb1_HCD"))
                    ' This shares DCNT and the arrays with DGCOS43, so these records follow any
                    ' already appended.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strL = ""
                    strL &= GetWareki(RD("tb1_NENDO")).Substring(5, 2)  '和暦(2バイト)
                    strL &= GetWarekiYM(RD("tb1_TUKI")).Substring(5, 4)  '年度4バイト
                    strL &= Integer.Parse(RD("tb1_TCD")).ToString("00").ToString() '都道府県2バイト
                    strL &= Integer.Parse(OLDHCD).ToString("000").ToString() '保険者番号3バイト
                    strL &= "C "   'レコード種別C(1バイト)＋スペース(1バイト)
                    strL &= "44" '実行種別コード（２バイト）
                    strL &= "1" '保険者番号の状態コード（1バイト）
                    strL &= Date.Today.ToString("yyMMdd").ToString() '適用データ作成日(6バイト)
                    ' The same choice between -3 and -2 as in DGCOS43 is followed by DIV or a
                    ' space for HCD 001 to 887.
                    strL &= IIf(p_TUKI.ToString("yyyyMMdd").ToString() >= "20020601" And (
                        (RD("tb1_HCD") >= 1 And RD("tb1_HCD") <= 299) Or
                        RD("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(RD("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                         GetWarekiYM(HIdukeWA(RD("tb1_TUKI"), -2, "M")).Substring(5, 4)) '施行日(4バイト)
                    'レセ電共通、'施行日は着用開始日を設定する
                    strL &= IIf(RD("tb1_HCD") >= "001" And RD("tb1_HCD") <= "887",
                                        Refer("保険者マスタ", "DIV", "TCD=" & RD("tb1_TCD") & " and " & "HCD" & "=" & RD("tb1_HCD")), " ") '一部負担金等の額の修正する場合（1バイト）
                    strL &= StrDup(13, " ") 'レセプト番号(13バイト)
                    strL &= StrDup(13, " ") '団体コード(13バイト)
                    strL &= StrDup(8, " ") '薬剤レセ/歯科ﾚｾ識別(8バイト)
                    '
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    strL &= StrDup(13, "0") '（13バイト）
                    '
                    If IsDBNull(p_TUKI) Then
                        keys1(DCNT) = p_NEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = p_TUKI.ToString("yyyy")
                    End If
                    ' The insurer class is derived as in DGCOS43: 0 gives "2C1", 999 "2C2", 888
                    ' "2C3" and others "2C4".
                    keys2(DCNT) = IIf(RD("tb1_HCD") = 0, "2C1", IIf(RD("tb1_HCD") = 999, "2C2", IIf(RD("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(RD("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(OLDHCD).ToString("000").ToString
                    ' keys5 marks these entries as code 44.
                    keys5(DCNT) = "44"
                    ary(DCNT) = strL
                End While
            End If
        Catch ex As Exception
            ' The original exception is wrapped with the method name, and records appended earlier
            ' in this call are kept.
            Throw New Exception("DGCOS44 " & ex.Message, ex)
        Finally
            If RD IsNot Nothing Then RD.Dispose()
        End Try
        DGCOS44 = True
    End Function
    '
#End Region
    '
End Class
End Namespace
