' Builds one fixed-width text record per GETUC0 row whose month lies in the given range for one
' prefecture code, and optionally one insurer code. Each record and its sort keys are appended to
' the shared class arrays ary and keys0 to keys5, and DCNT counts the rows. The class helpers
' Refer, GetWareki, GetWarekiYM and HIdukeWA supply master lookups and era-calendar text.
' DGCOS06SqlNumber checks the numeric codes before they are placed in the SQL, and SqlText is
' applied to the month bounds. DCNT must match the current array sizes before a call, because each
' row grows every array to DCNT.
Imports System.Data.Odbc
Imports System.Linq

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' The range uses SQL BETWEEN, so both end months are included. An empty insurer code selects
    ''' every insurer of the prefecture. Rows are appended after any rows that earlier calls have
    ''' already stored.
    ''' </summary>
    Public Function DGCOS06(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '総括票出力
        Dim cmd As OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim sRec As String = ""
        ''取得データ
        sSql = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.G0C076 as tb1_G0C076"
        sSql += ",tb1.G0C077 as tb1_G0C077"
        sSql += ",tb1.G0C078 as tb1_G0C078"
        sSql += ",tb1.G0C079 as tb1_G0C079"
        sSql += ",tb1.G0C080 as tb1_G0C080"
        sSql += ",tb1.G0C081 as tb1_G0C081"
        sSql += ",tb1.G0C082 as tb1_G0C082"
        sSql += ",tb1.G0C083 as tb1_G0C083"
        sSql += ",tb1.G0C084 as tb1_G0C084"
        sSql += ",tb1.G0C085 as tb1_G0C085"
        sSql += ",tb1.G0C086 as tb1_G0C086"
        sSql += ",tb1.G0C087 as tb1_G0C087"
        sSql += ",tb1.G0C088 as tb1_G0C088"
        sSql += ",tb1.G0C089 as tb1_G0C089"
        sSql += ",tb1.G0C090 as tb1_G0C090"
        sSql += " from GETUC0 as tb1 "
        ' Both branches keep only rows whose insurer exists in 保険者マスタ for the same prefecture and
        ' whose 報告マスタ G_FPD is 1. They also drop HCD 901 through 914. The second branch adds an
        ' equality test on HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' This string is built outside the Try. An ArgumentException from DGCOS06SqlNumber
            ' therefore reaches the caller unwrapped, before any query runs.
            sSql += " where " & "" & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " & "  and  " & " tb1.TCD=" & DGCOS06SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSql += " where " & "" & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " & "  and  " & " tb1.TCD=" & DGCOS06SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & "  and  " & " tb1.HCD=" & DGCOS06SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        '実行
        Dim retBln As Boolean = False
        Try
            ' The reader returned by ExecuteSql2 is held in cmd so that Finally can dispose of it.
            cmd = db.ExecuteSql2(sSql)
            If cmd.HasRows() Then
                While cmd.Read
                    Dim vTUKI As Date = cmd("tb1_TUKI")
                    Dim vNENDO As Date = cmd("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old code. For example, OLDHCD "0" with HCD 131
                    ' leaves vaCODE as the HCD, which is written as "131".
                    Dim vCODE As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & cmd("tb1_TCD") & " and " & "HCD=" & cmd("tb1_HCD"))
                    If vCODE = "0" Then
                        vCODE = ""
                    End If
                    Dim vaCODE As String = IIf(vCODE <> "", vCODE, cmd("tb1_HCD"))
                    ' DCNT is incremented before the resize, so this method fills entries from
                    ' index 1 onward. ReDim Preserve keeps the existing entries and sets every
                    ' array's upper bound to DCNT, which keeps the arrays the same length.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'ｷｰ設定
                    sRec = ""
                    ' The key part is two characters from the NENDO era text, four from the TUKI
                    ' era year-month, a two-digit TCD and a three-digit code. It is followed by
                    ' the fixed "C ", "06" and "1". With TCD 13 and code 5 these give "13" and
                    ' "005".
                    sRec += GetWareki(cmd("tb1_NENDO")).Substring(5, 2)
                    sRec += GetWarekiYM(cmd("tb1_TUKI")).Substring(5, 4)
                    sRec += Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    sRec += Integer.Parse(vaCODE).ToString("000").ToString
                    sRec += "C "
                    sRec += "06"
                    sRec += "1"
                    ' Two fields follow today's yyMMdd date. The first is a four-character era
                    ' year-month of TUKI moved back by HIdukeWA: three months when TUKI is on or
                    ' after 20020601 and HCD is 1 to 299 or 999, and two months otherwise. The
                    ' second is DIV from 保険者マスタ when HCD falls between "001" and "887", and a
                    ' single space otherwise.
                    sRec += Date.Today.ToString("yyMMdd").ToString
                    '和暦(年号)　0610～
                    sRec += IIf(vTUKI.ToString("yyyyMMdd").ToString >= "20020601" And ((cmd("tb1_HCD") >= 1 And cmd("tb1_HCD") <= 299) Or cmd("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(cmd("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(cmd("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    'DIV「0001～品川区以降広域連合」
                    sRec += IIf(cmd("tb1_HCD") >= "001" And cmd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & cmd("tb1_TCD") & " and " & "HCD" & "=" & cmd("tb1_HCD")), " ")
                    sRec += "             " '未定
                    sRec += "             " '未定
                    ' Each amount column from G0C076 through G0C090 becomes thirteen characters: a
                    ' sign character, "0" or "-", followed by the absolute value padded to twelve
                    ' digits. For example, -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500".
                    sRec += "        "      '保険者レセプト番号
                    '76()　収入=計
                    sRec += IIf(cmd("tb1_G0C076") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C076"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C076"))).ToString("000000000000").ToString)
                    '77() (1) 公費だけで給付する療養の給付　(ｲ) 診療報酬(調剤報酬)
                    sRec += IIf(cmd("tb1_G0C077") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C077"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C077"))).ToString("000000000000").ToString)
                    '78()  (1) 公費だけで給付する療養の給付  　(ﾛ)食事療養、生活療養(食事部分)の標準負担額（食事の自己負担額）
                    sRec += IIf(cmd("tb1_G0C078") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C078"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C078"))).ToString("000000000000").ToString)
                    '79() 療養の給付と公費負担 (ｲ) 診療報酬(調剤報酬)
                    sRec += IIf(cmd("tb1_G0C079") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C079"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C079"))).ToString("000000000000").ToString)
                    '80() 療養の給付と公費負担 (ﾛ)食事療養、生活療養(食事部分)の標準負担額（食事の自己負担額）
                    sRec += IIf(cmd("tb1_G0C080") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C080"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C080"))).ToString("000000000000").ToString)
                    '81()  (3)入院時食事(生活)療養費　(ｲ)食事(生活)療養に要する費用の額－入院時食事(生活)療養標準負担額　　　
                    sRec += IIf(cmd("tb1_G0C081") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C081"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C081"))).ToString("000000000000").ToString)
                    '82()  (3)入院時食事(生活)療養費　(ﾛ)入院時食事療養標準負担額(食事の標準負担額)　　　　　　　　
                    sRec += IIf(cmd("tb1_G0C082") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C082"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C082"))).ToString("000000000000").ToString)
                    '83()  65歳以上の者 (ｲ)食事(生活)療養に要する費用の額－入院時食事(生活)療養標準負担額　　　
                    sRec += IIf(cmd("tb1_G0C083") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C083"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C083"))).ToString("000000000000").ToString)
                    '84()  65歳以上の者 (ﾛ)入院時食事療養標準負担額(食事の標準負担額)　　　　　　　　
                    sRec += IIf(cmd("tb1_G0C084") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C084"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C084"))).ToString("000000000000").ToString)
                    '85() 特定疾患に係る者　(ｲ)食事(生活)療養に要する費用の額－入院時食事(生活)療養標準負担額
                    sRec += IIf(cmd("tb1_G0C085") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C085"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C085"))).ToString("000000000000").ToString)
                    '86() 特定疾患に係る者　(ﾛ)入院時食事療養標準負担額(食事の標準負担額)　　　　　　　　
                    sRec += IIf(cmd("tb1_G0C086") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C086"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C086"))).ToString("000000000000").ToString)
                    '87() (ｲ)食事(生活)療養に要する費用の額　　　　－入院時食事(生活)療養標準負担額　　　
                    sRec += IIf(cmd("tb1_G0C087") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C087"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C087"))).ToString("000000000000").ToString)
                    '88() 療養給付　(ﾛ)入院時食事療養標準負担額(食事の標準負担額)　　　　　　　　　
                    sRec += IIf(cmd("tb1_G0C088") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C088"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C088"))).ToString("000000000000").ToString)
                    '89() (ｲ)食事(生活)療養に要する費用の額　　　　－入院時食事(生活)療養標準負担額　　　
                    sRec += IIf(cmd("tb1_G0C089") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C089"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C089"))).ToString("000000000000").ToString)
                    '90() 療養給付　(ﾛ)入院時食事療養標準負担額(食事の標準負担額)　　　　　　　　　
                    sRec += IIf(cmd("tb1_G0C090") >= 0, "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C090"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C090"))).ToString("000000000000").ToString)
                    ' keys1 holds the four-digit calendar year as a sort key.
                    If IsDBNull(vTUKI) Then
                        keys1(DCNT) = vNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = vTUKI.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "2C1", 999 to "2C2", 888 to "2C3", and every other code to
                    ' "2C4".
                    keys2(DCNT) = IIf(cmd("tb1_HCD") = 0, "2C1", IIf(cmd("tb1_HCD") = 999, "2C2", IIf(cmd("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 use the same zero padding as the record's prefecture and
                    ' insurer fields, so a key sort follows the record columns.
                    keys3(DCNT) = Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(vaCODE).ToString("000").ToString
                    ' keys5 repeats the "06" written into the record, so these rows can be told
                    ' apart from those of other record types. keys0 is resized here but not
                    ' assigned.
                    keys5(DCNT) = "06"
                    ' The record shares index DCNT with its keys, so the arrays must be read
                    ' together by index.
                    ary(DCNT) = sRec
                End While
            End If
        Catch ex As Exception
            ' The original exception stays as the inner exception. Entries appended before the
            ' failure remain in the arrays, and DCNT keeps its incremented value.
            Throw New Exception("DGCOS06 " & ex.Message, ex)
        Finally
            If cmd IsNot Nothing Then
                ' Finally runs on success and on failure, so the reader is released either way.
                cmd.Dispose()
            End If
        End Try
        ' The method returns True whenever the loop completes, including when no rows match.
        ' Failures are reported only as exceptions.
        Return True
    End Function


    ''' <summary>
    ''' Nothing is treated as an empty string. Surrounding spaces are trimmed, and the result must
    ''' be non-empty and contain only ASCII digits. " 13 " returns "13", while "1a" or "" throws.
    ''' The result is placed in the SQL without quotes, as a number.
    ''' </summary>
    Private Shared Function DGCOS06SqlNumber(value As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 OrElse Not s.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then
            Throw New ArgumentException("DGCOS06 invalid code: " & value)
        End If
        Return s
    End Function
End Class
End Namespace
