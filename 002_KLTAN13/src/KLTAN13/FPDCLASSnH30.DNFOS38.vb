' Builds fixed-width records for form type 38 from yearly NENF04 rows of one prefecture,
' optionally narrowed to one insurer. It appends each record to the class-level arrays ary and
' keys1–keys5 under the shared counter DCNT. The query selects the rows, then each row gets
' lookups through Refer (old insurer code, NENF05 amounts, DIV) before its record string and key
' values are stored at the same index. DCNT and the arrays live on the class, so repeated calls
' keep appending, and callers must read records and keys together by index.
Option Explicit On
Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True once every matching row has been appended; any failure is rethrown instead of
    ''' returning False.
    ''' </summary>
    Public Function DNFOS38(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim w_SQL As String = ""

        'データを抽出
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.N0F566 as tb1_N0F566"
        SQL = SQL & ",tb1.N0F567 as tb1_N0F567"
        SQL = SQL & ",tb1.N0F568 as tb1_N0F568"
        SQL = SQL & ",tb1.N0F569 as tb1_N0F569"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENF04 as tb1 "

        'MOD 2013/07/05
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            ' The years are compared as quoted text with doubled quotes and BETWEEN includes both
            ' ends, while the prefecture number passes through Val, so non-numeric text becomes 0.
            ' Only insurers present in 保険者マスタ whose 報告マスタ N_FPD is 1 and whose HCD is outside
            ' 901–914 are kept.
            SQL = SQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the all-insurer branch plus an exact HCD match, with the insurer
            ' number also passed through Val.
            SQL = SQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        'MOD E 2013/07/05

        DNFOS38 = False

        Try
            ' The reader stays open for the whole loop because each row is read while further
            ' Refer lookups run.
            Reader = db.ExecuteSql2(SQL, -1)

            ' With no matching rows nothing is appended and the function still returns True.
            If Reader.HasRows = True Then

                Do Until Not Reader.Read
                    '西暦変換（年度）
                    Dim s_年度 As Date = New Date()
                    ' TUKI and NENDO are read from each row, so every record appended by
                    ' this call gets its own row's year key.
                    If IsDBNull(Reader.Item("tb1_TUKI")) <> True Then
                        ' When TUKI is null, s_年度 keeps its default Date value, which later
                        ' selects the NENDO year for keys1.
                        s_年度 = Reader.Item("tb1_TUKI")
                    End If
                    Dim s_年月 As Date = Reader.Item("tb1_NENDO")

                    ' Looks up the insurer's former code so records are filed under it when one
                    ' exists.
                    Dim s_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader.Item("tb1_TCD") & " and " & "HCD=" & Reader.Item("tb1_HCD"))
                    ' A stored "0" means no former code, and the value is cleared so the current
                    ' HCD is used.
                    If s_OLDHCD = "0" Then
                        s_OLDHCD = ""
                    End If
                    ' IIf evaluates both branches, so tb1_HCD is read even when the old code wins.
                    Dim s_HCD As String = IIf(s_OLDHCD <> "", s_OLDHCD, Reader.Item("tb1_HCD"))

                    ' Adding 0 makes a missing or empty lookup numeric before it is stored as
                    ' text. The variables named s_N0F566–s_N0F569 hold NENF05 columns
                    ' N0F556–N0F559. Those fill positions 71–126, while the NENF04 columns of the
                    ' same names fill 211–266.
                    Dim s_N0F566 As String = Refer("NENF05", "N0F556", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F567 As String = Refer("NENF05", "N0F557", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F568 As String = Refer("NENF05", "N0F558", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F569 As String = Refer("NENF05", "N0F559", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F560 As String = Refer("NENF05", "N0F560", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F561 As String = Refer("NENF05", "N0F561", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F562 As String = Refer("NENF05", "N0F562", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F563 As String = Refer("NENF05", "N0F563", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F564 As String = Refer("NENF05", "N0F564", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    Dim s_N0F565 As String = Refer("NENF05", "N0F565", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    ' The health-check amount for positions 267–280 comes from NENF05 column
                    ' N0F570.
                    Dim s_N0F570 As String = Refer("NENF05", "N0F570", "NENDO='" & Reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & "=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0

                    ' DCNT is raised before use, so this row lands at the new last index and all
                    ' seven arrays stay DCNT+1 long.
                    DCNT = DCNT + 1
                    ' ReDim Preserve copies each array on every row, keeping the earlier records
                    ' and keys at their indexes.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード情報
                    w_SQL = ""
                    ' Takes the two characters at offset 5 of the string GetWareki returns for
                    ' this row's NENDO.
                    w_SQL = w_SQL & GetWareki(Reader.Item("tb1_NENDO")).Substring(5, 2) '1-2:年度
                    w_SQL = w_SQL & "0000" '3-6:自治体コード
                    ' The prefecture is zero-padded to two digits, for example 5 becomes "05"; a
                    ' non-integer value raises and aborts the call.
                    w_SQL = w_SQL & Integer.Parse(Reader.Item("tb1_TCD")).ToString("00").ToString '7-8:都道府県番号
                    ' The insurer code, old or current, is zero-padded to three digits, for
                    ' example 12 becomes "012".
                    w_SQL = w_SQL & Integer.Parse(s_HCD).ToString("000").ToString '9-11:保険者コード
                    w_SQL = w_SQL & "F " '12-13:データ区分
                    w_SQL = w_SQL & "38" '14-15:帳票種別
                    w_SQL = w_SQL & "2" '16:作成区分
                    ' The creation date is today's server date, so records built on different days
                    ' differ here.
                    w_SQL = w_SQL & Date.Today().ToString("yyMMdd").ToString '17-22:作成年月日
                    w_SQL = w_SQL & "0000" '23-26:バージョン番号（MC用）
                    '27-36:市区町村番号（すべての調整項目（一番上）に入れる）
                    w_SQL = w_SQL & IIf(Reader.Item("tb1_HCD") = 0 Or Reader.Item("tb1_HCD") = 888 Or Reader.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0).ToString("0").ToString())
                    ' The two 13-space blocks and the 8-space block keep the amount fields at
                    ' their fixed offsets.
                    w_SQL = w_SQL & "             "                 '37-49:予備（13バイト）
                    w_SQL = w_SQL & "             "                 '50-62:予備（13バイト）
                    w_SQL = w_SQL & "        " '63-70:空白
                    '71-84:給付負担割合
                    w_SQL = w_SQL & IIf(s_N0F566 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F566 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F566 + 0)).ToString("000000000000"))
                    '85-98:合併等減額分
                    w_SQL = w_SQL & IIf(s_N0F567 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F567 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F567 + 0)).ToString("000000000000"))
                    '99-112:普通調整交付金
                    w_SQL = w_SQL & IIf(s_N0F568 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F568 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F568 + 0)).ToString("000000000000"))
                    '113-126:特別調整交付金
                    w_SQL = w_SQL & IIf(s_N0F569 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F569 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F569 + 0)).ToString("000000000000"))
                    '127-140:減額調整額
                    w_SQL = w_SQL & IIf(s_N0F560 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F560 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F560 + 0)).ToString("000000000000"))
                    '141-154:医療事務費拠出金
                    w_SQL = w_SQL & IIf(s_N0F561 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F561 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F561 + 0)).ToString("000000000000"))
                    '155-168:審査支払事務費拠出金
                    w_SQL = w_SQL & IIf(s_N0F562 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F562 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F562 + 0)).ToString("000000000000"))
                    '169-182:保険財政共同安定化事業拠出金
                    w_SQL = w_SQL & IIf(s_N0F563 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F563 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F563 + 0)).ToString("000000000000"))
                    '183-196:高額医療費共同事業拠出金
                    w_SQL = w_SQL & IIf(s_N0F564 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F564 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F564 + 0)).ToString("000000000000"))
                    '197-210:保険財政共同安定化事業負担金
                    w_SQL = w_SQL & IIf(s_N0F565 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F565 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F565 + 0)).ToString("000000000000"))
                    '211-224:予備
                    w_SQL = w_SQL & IIf(Reader.Item("tb1_N0F566") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F566") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F566") + 0)).ToString("000000000000"))
                    '225-238:予備
                    w_SQL = w_SQL & IIf(Reader.Item("tb1_N0F567") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F567") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F567") + 0)).ToString("000000000000"))
                    '239-252:予備
                    w_SQL = w_SQL & IIf(Reader.Item("tb1_N0F568") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F568") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F568") + 0)).ToString("000000000000"))
                    '253-266:予備
                    w_SQL = w_SQL & IIf(Reader.Item("tb1_N0F569") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F569") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader.Item("tb1_N0F569") + 0)).ToString("000000000000"))
                    '267-280:特定健診・保健指導分
                    w_SQL = w_SQL & IIf(s_N0F570 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s_N0F570 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s_N0F570 + 0)).ToString("000000000000"))
                    'Set new value to keys array
                    If s_年度 = Nothing Then
                        ' Used only when TUKI was null, so the key year falls back to the row's
                        ' NENDO.
                        keys1(DCNT) = s_年月.ToString("yyyy")
                    Else
                        ' When TUKI is present its year is the key, even if it differs from NENDO.
                        keys1(DCNT) = s_年度.ToString("yyyy")
                    End If
                    ' Maps the current insurer code to a group key: 0 gives "161", 999 gives
                    ' "162", 888 gives "163", and any other code gives "261".
                    keys2(DCNT) = IIf(Reader.Item("tb1_HCD") = 0, "161", IIf(Reader.Item("tb1_HCD") = 999, "162", IIf(Reader.Item("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(Reader.Item("tb1_TCD")).ToString("00").ToString
                    ' keys4 repeats record positions 9–11, so a remapped old insurer code also
                    ' appears in the key.
                    keys4(DCNT) = Integer.Parse(s_HCD).ToString("000").ToString
                    keys5(DCNT) = "38"

                    'Set new value to ary
                    ary(DCNT) = w_SQL

                Loop

            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original as the inner exception. Records
            ' appended before the failure stay in the arrays with DCNT already counted.
            Throw New Exception("DNFOS38 " & ex.Message, ex)

        Finally
            ' The reader may still be Nothing if the query call itself failed, hence the check
            ' before disposing.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try

        ' Reached only when the query and every row succeeded without an exception.
        DNFOS38 = True

    End Function
End Class
End Namespace
