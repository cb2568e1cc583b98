' Reads yearly rows from NENE0 through an ODBC reader and turns each row into one fixed-width "E"
' record, stored in the class-level array ary at index DCNT, with its sort keys stored in keys1 to
' keys5 at the same index. DNEOS01 builds the query text and runs it through db.ExecuteSql2. For
' each row it calls Refer against 保険者マスタ to get an old insurer code and a division digit.
' NumericCode checks the prefecture and insurer codes, which are pasted into the SQL without
' quotes, so only digits reach the statement. DCNT is never reset here, so each call appends after
' the records already held.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '----------------------------------------------------------------------
    'データ作成（ＤＢから読み込む）  -- E
    '----------------------------------------------------------------------
    Public Function DNEOS01(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim da As OdbcDataReader = Nothing
        Dim wsql As String = ""
        Dim wkstr As String = ""

        '取得項目
        wsql = "select "
        wsql += " tb1.NENDO as tb1_NENDO"
        wsql += ",tb1.TCD as tb1_TCD"
        wsql += ",tb1.HCD as tb1_HCD"
        wsql += ",tb1.N0E001 as tb1_N0E001"
        wsql += ",tb1.N0E002 as tb1_N0E002"
        wsql += ",tb1.N0E003 as tb1_N0E003"
        wsql += ",tb1.N0E004 as tb1_N0E004"
        wsql += ",tb1.N0E005 as tb1_N0E005"
        wsql += ",tb1.N0E006 as tb1_N0E006"
        wsql += ",tb1.N0E007 as tb1_N0E007"
        wsql += ",tb1.N0E008 as tb1_N0E008"
        wsql += ",tb1.N0E009 as tb1_N0E009"
        wsql += ",tb1.N0E010 as tb1_N0E010"
        wsql += ",tb1.N0E011 as tb1_N0E011"
        wsql += ",tb1.N0E012 as tb1_N0E012"
        wsql += ",tb1.N0E013 as tb1_N0E013"
        wsql += ",tb1.N0E014 as tb1_N0E014"
        wsql += ",tb1.N0E015 as tb1_N0E015"
        wsql += ",tb1.TUKI As tb1_TUKI"

        wsql += " from NENE0 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture. Both branches keep only
        ' rows that have a 保険者マスタ entry and a 報告マスタ flag N_FPD of 1, and both drop insurer codes
        ' 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wsql += " where " _
         & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
         & "   and   tb1.TCD=" & NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
         & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
         & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
         & " and " _
         & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" _
         & " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as above, narrowed to the one insurer code given.
            wsql += " where " _
         & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
         & "   and   tb1.TCD=" & NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
         & "   and   tb1.HCD=" & NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") _
         & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
         & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
         & " and " _
         & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" _
         & " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function only reaches True after the loop ends without an exception, so zero
        ' matching rows still returns True.
        DNEOS01 = False

        Try
            da = db.ExecuteSql2(wsql, -1)

            If da.HasRows Then
                Do Until Not da.Read

                    Dim ＴＵＫＩ As Date

                    ＴＵＫＩ = New Date 'データがないときは作成しない
                    ' A null TUKI leaves ＴＵＫＩ at the default Date, which the key step below tests
                    ' with "= Nothing".
                    If Not IsDBNull(da("tb1_TUKI")) Then
                        ＴＵＫＩ = da("tb1_TUKI") '旧コードの場合使用している月が取得できる
                    End If

                    Dim zz年度 As Date = da("tb1_NENDO") '以降の項目で使用する

                    Dim ws全角 As String = ""
                    Dim ws保険者 As String

                    '保険者旧コードの場合その番号を使用
                    ws全角 = Refer("保険者マスタ", "OLDHCD", "TCD=" & da("tb1_TCD") & " and " & "HCD=" & da("tb1_HCD"))
                    ' Refer returning "0" counts as no old code, so the row's own HCD is used
                    ' instead.
                    If ws全角 = "0" Then
                        ws全角 = ""
                    End If
                    ws保険者 = IIf(ws全角 <> "", ws全角, da("tb1_HCD"))

                    ' DCNT is raised before the ReDim, so each array grows to DCNT+1 slots and the
                    ' new record goes in the last slot.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wkstr = ""
                    ' Takes the two characters at zero-based positions 5 and 6 of the string
                    ' GetWareki returns, followed by four zeros.
                    wkstr += GetWareki(da("tb1_NENDO")).Substring(5, 2)
                    wkstr += "0000"

                    wkstr += Integer.Parse(da("tb1_TCD")).ToString("00").ToString

                    ' Integer.Parse throws on a non-numeric code, and the exception is wrapped
                    ' below. "000" pads, so 7 becomes "007". A code above 999 would print more
                    ' digits and shift every later field.
                    wkstr += Integer.Parse(ws保険者).ToString("000").ToString

                    wkstr += "E "                                       'レコード開始，事業区分
                    wkstr += "01"                                       '処理区
                    wkstr += "2"                                        '指示区分 2
                    ' The record carries today's date, so running on a different day gives
                    ' different output for the same data.
                    wkstr += Date.Today.ToString("yyMMdd").ToString     '処理日付（基準日）
                    wkstr += "0000"                                     '夜間バッチフラグ（本システムは通常動かさない）
                    'ｳｨｰｸﾘｰ区分 | 数字１文字① | 指定なしの場合 0 を送信
                    wkstr += IIf(da("tb1_HCD") = 0 Or da("tb1_HCD") = 888 Or da("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & da("tb1_TCD") & " And " & "HCD" & "=" & da("tb1_HCD")) + 0).ToString("0").ToString)

                    ' Two 13-space fields and an 8-space field keep the record's width fixed
                    ' before the amounts start.
                    wkstr += "             "                            '当月一般保険者数-加入者　5.団塊の世代複合プログラム関連（項目値設定なし）
                    wkstr += "             "                            '当月一般共済従業員数-加入者　5.団塊の世代複合プログラム関連（項目値設定なし）
                    wkstr += "        "                                 '予備項目 ※予備項目は必ず、半角空白 で項目値を設定すること

                    ' Each amount is 13 characters: "0" or "-" followed by the absolute value
                    ' padded to 12 digits, so -1234 becomes "-000000001234". The year check
                    ' compares yyyyMMdd strings, so NENDO 2000-04-01 ("20000401") prints the
                    ' value, while 2001-04-01 ("20010401") prints thirteen zeros.
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E001") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E001"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E001"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E002") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E002"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E002"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E003") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E003"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E003"))).ToString("000000000000")), "0000000000000")
                    ' Fields 004, 008 and 012 skip the year check and are printed for every year.
                    wkstr += IIf(da("tb1_N0E004") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E004"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E004"))).ToString("000000000000"))
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E005") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E005"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E005"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E006") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E006"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E006"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E007") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E007"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E007"))).ToString("000000000000")), "0000000000000")
                    wkstr += IIf(da("tb1_N0E008") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E008"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E008"))).ToString("000000000000"))
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E009") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E009"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E009"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E010") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E010"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E010"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E011") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E011"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E011"))).ToString("000000000000")), "0000000000000")
                    wkstr += IIf(da("tb1_N0E012") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E012"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E012"))).ToString("000000000000"))
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E013") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E013"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E013"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E014") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E014"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E014"))).ToString("000000000000")), "0000000000000")
                    wkstr += If(zz年度.ToString("yyyyMMdd") <= "20010101", IIf(da("tb1_N0E015") >= 0, "0" & Math.Abs(Decimal.Parse(da("tb1_N0E015"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(da("tb1_N0E015"))).ToString("000000000000")), "0000000000000")


                    ' The key year comes from TUKI when the row had one, and otherwise from NENDO.
                    If ＴＵＫＩ = Nothing Then
                        keys1(DCNT) = zz年度.ToString("yyyy") 'データがない場合は年度からキーを作る
                    Else
                        keys1(DCNT) = ＴＵＫＩ.ToString("yyyy")
                    End If


                    ' Insurer code 0 maps to "151", 999 to "152", 888 to "153", and every other
                    ' code to "251".
                    keys2(DCNT) = IIf(da("tb1_HCD") = 0, "151", IIf(da("tb1_HCD") = 999, "152", IIf(da("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(da("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ws保険者).ToString("000").ToString
                    keys5(DCNT) = "01"

                    ary(DCNT) = wkstr

                Loop

            End If

        Catch ex As Exception
            ' The wrapped message is prefixed with the function name, and the original exception
            ' is kept as the inner exception.
            Throw New Exception("DNEOS01 " & ex.Message, ex)
        Finally
            ' The reader is closed even when a row fails part way through. Records already
            ' appended stay in the arrays.
            If da IsNot Nothing Then da.Dispose()
        End Try

        DNEOS01 = True

    End Function

    ''' <summary>
    ''' Trims the input and treats Nothing as empty. It rejects an empty result and any character
    ''' outside ASCII 0 to 9 with an ArgumentException named after the parameter. For example, " 13
    ''' " returns "13", while "1a" and "-1" throw.
    ''' </summary>
    Private Shared Function NumericCode(ByVal value As String, ByVal name As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("数字のみ指定できます", name)
        End If
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数字のみ指定できます", name)
            End If
        Next
        Return s
    End Function

End Class
End Namespace
