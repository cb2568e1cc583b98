' Builds one fixed-width "C 13" record per insurer and month for a prefecture, from monthly totals
' in GETUC0 and GETUC02, and appends it to the shared arrays ary and keys1 to keys5 at index DCNT.
' DGCOS13 first builds a SQL string and then reads the rows through db.ExecuteSql2. Refer looks up
' master values and GetWareki, GetWarekiYM and HIdukeWA format the dates. DCNT is not reset here,
' so repeated calls keep appending after earlier records.
Imports System.Data.Odbc
Imports KLTAN13.CmnMod
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg


    '-------------------------------------------------
    '　国保連合会
    '※データ作成（COS13C）
    '　保険者単位（1レコード）
    '-------------------------------------------------
    Public Function DGCOS13(ByVal g開始年月 As String, ByVal g終了年月 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim R1 As OdbcDataReader = Nothing
        Dim stnw As String = ""
        Dim stk As String = ""

        ' The two tables are joined on prefecture, insurer and month, so each row carries all
        ' fifteen amounts for one insurer-month.
        stnw = "select "
        stnw += " tb1.NENDO as tb1_NENDO"
        stnw += ",tb1.TUKI as tb1_TUKI"
        stnw += ",tb1.TCD as tb1_TCD"
        stnw += ",tb1.HCD as tb1_HCD"
        stnw += ",tb1.G0C181 as tb1_G0C181"
        stnw += ",tb1.G0C182 as tb1_G0C182"
        stnw += ",tb1.G0C183 as tb1_G0C183"
        stnw += ",tb1.G0C184 as tb1_G0C184"
        stnw += ",tb1.G0C185 as tb1_G0C185"
        stnw += ",tb1.G0C186 as tb1_G0C186"
        stnw += ",tb2.G0C187 as tb2_G0C187"
        stnw += ",tb2.G0C188 as tb2_G0C188"
        stnw += ",tb2.G0C189 as tb2_G0C189"
        stnw += ",tb2.G0C190 as tb2_G0C190"
        stnw += ",tb2.G0C191 as tb2_G0C191"
        stnw += ",tb2.G0C192 as tb2_G0C192"
        stnw += ",tb2.G0C193 as tb2_G0C193"
        stnw += ",tb2.G0C194 as tb2_G0C194"
        stnw += ",tb2.G0C195 as tb2_G0C195"
        stnw += " from GETUC0 as tb1 "
        stnw += " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer number selects every insurer in the prefecture; otherwise one insurer
        ' is selected. Both branches also require an entry in 保険者マスタ and G_FPD = 1 in 報告マスタ, and
        ' they exclude insurer codes 901 to 914. Single quotes in the month bounds are doubled.
        ' Val turns the prefecture and insurer numbers into bare integers, so "012" becomes 12,
        ' and text that does not start with a number becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            stnw = stnw + " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                   "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                   " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" 'V2_MOD 
        Else
            stnw = stnw + " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                  "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " 'V2_MOD 
        End If

        ' The result is True only if the code reaches the end, and any failure is rethrown rather
        ' than returned as False. No matching rows leaves the arrays unchanged and still returns
        ' True.
        DGCOS13 = False
        Try
            R1 = db.ExecuteSql2(stnw)
            If R1.HasRows Then
                Do Until R1.Read() = False


                    Dim wTUKI As DateTime = R1("tb1_TUKI")
                    Dim wNENDO As DateTime = R1("tb1_NENDO")
                    Dim WＨＣＤ As String
                    ' An OLDHCD value of "0" means no old number, so HCD falls back to the row's
                    ' own insurer code. Otherwise the old number is what goes into the record and
                    ' keys4.
                    WＨＣＤ = Refer("保険者マスタ", "OLDHCD", "TCD=" & R1("tb1_TCD") & " and " & "HCD=" & R1("tb1_HCD"))
                    If WＨＣＤ = "0" Then
                        WＨＣＤ = ""
                    End If
                    Dim HCD As String = IIf(WＨＣＤ <> "", WＨＣＤ, R1("tb1_HCD"))

                    ' DCNT is incremented before it is used, and each ReDim Preserve grows the
                    ' arrays by one while keeping earlier entries. The new record therefore always
                    ' lands in the last slot.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    stk = ""

                    ' The record starts with two characters at offset 5 of the era-formatted
                    ' fiscal year and four characters at offset 5 of the era-formatted month. The
                    ' prefecture and insurer numbers follow, zero-padded to 2 and 3 digits, for
                    ' example 13 and 5 become "13005".
                    stk += GetWareki(R1("tb1_NENDO")).Substring(5, 2)   '1.年度（２桁）
                    stk += GetWarekiYM(R1("tb1_TUKI")).Substring(5, 4)  '1.年月（４桁）
                    stk += Integer.Parse(R1("tb1_TCD")).ToString("00").ToString  '2.都道府県番号（2桁）
                    stk += Integer.Parse(HCD).ToString("000").ToString   '5.保険者番号（3桁）
                    stk += "C "                                         '3.「Ｃ区分」をセット（2桁）
                    stk += "13"                                         '4.データ種別をセット（2桁）
                    stk += "1"                                          '1．保険者単位（1桁） 
                    ' The creation date comes from the machine's current date at run time, not
                    ' from the data.
                    stk += Date.Today.ToString("yyMMdd").ToString()     '2.資料作成年月日（6桁)
                    ' The yyyyMMdd strings compare correctly as text because they have a fixed
                    ' width. For example, month 2003-04 with insurer 150 steps back three months
                    ' to 2003-01, while insurer 500 steps back two months to 2003-02. Months
                    ' before June 2002 always step back two months.
                    stk += IIf(wTUKI.ToString("yyyyMMdd").ToString() >= "20020601" _
                    And (R1("tb1_HCD") >= 1 And R1("tb1_HCD") <= 299 Or R1("tb1_HCD") = 999) _
                    , GetWarekiYM(HIdukeWA(R1("tb1_TUKI"), -3, "M")).Substring(5, 4) _
                    , GetWarekiYM(HIdukeWA(R1("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Only insurer codes in the 001 to 887 range get the DIV value from 保険者マスタ;
                    ' every other code gets a single space.
                    stk += IIf(R1("tb1_HCD") >= "001" And R1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & R1("tb1_TCD") & " and " &
                   "HCD" & "=" & R1("tb1_HCD")), " ")                                                                  '6.区分（1桁）                  
                    ' These three pads add 34 spaces. That brings the header to 61 characters
                    ' before the amount fields begin.
                    stk += "             "                                                                           'ブランク
                    stk += "             "                                                                           'ダミー
                    stk += "        "                                                                                'ダミー


                    ' Each amount field is 13 characters: a sign character, "0" or "-", followed
                    ' by the absolute value zero-padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 5678 becomes "0000000005678". A value with more than 12
                    ' digits is not truncated, so it would make the record longer.
                    stk += IIf(R1("tb1_G0C181") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C181") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C181") + 0)).ToString("000000000000").ToString())                   '【保険者負担額】
                    stk += IIf(R1("tb1_G0C182") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C182") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C182") + 0)).ToString("000000000000").ToString())                   '【一部負担金】
                    stk += IIf(R1("tb1_G0C183") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C183") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb1_G0C183") + 0)).ToString("000000000000").ToString())                   '【食事（入院）】
                    stk += IIf(R1("tb1_G0C184") + 0 >= 0, "0" &
                                Math.Abs(Decimal.Parse(R1("tb1_G0C184") + 0)).ToString("000000000000").ToString(), "-" &
                                Math.Abs(Decimal.Parse(R1("tb1_G0C184") + 0)).ToString("000000000000").ToString())                  '【食事（時間外）】
                    stk += IIf(R1("tb1_G0C185") + 0 >= 0, "0" &
                    Math.Abs(Decimal.Parse(R1("tb1_G0C185") + 0)).ToString("000000000000").ToString(), "-" &
                    Math.Abs(Decimal.Parse(R1("tb1_G0C185") + 0)).ToString("000000000000").ToString())                          '【食事（来院）】
                    stk += IIf(R1("tb1_G0C186") + 0 >= 0, "0" &
                                Math.Abs(Decimal.Parse(R1("tb1_G0C186") + 0)).ToString("000000000000").ToString(), "-" &
                                Math.Abs(Decimal.Parse(R1("tb1_G0C186") + 0)).ToString("000000000000").ToString())                  '【食事（修正額）】       
                    ' The next nine fields come from GETUC02 in column order G0C187 to G0C195.
                    ' With the six GETUC0 fields before them, that makes fifteen 13-character
                    ' fields, so the whole record is 256 characters.
                    stk += IIf(R1("tb2_G0C187") + 0 >= 0, "0" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C187") + 0)).ToString("000000000000").ToString(), "-" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C187") + 0)).ToString("000000000000").ToString())                  '高額療養費（入院外）
                    stk += IIf(R1("tb2_G0C188") + 0 >= 0, "0" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C188") + 0)).ToString("000000000000").ToString(), "-" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C188") + 0)).ToString("000000000000").ToString())                  '高額療養費（歯科）
                    stk += IIf(R1("tb2_G0C189") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C189") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C189") + 0)).ToString("000000000000").ToString())                   '高額療養費（入院）
                    stk += IIf(R1("tb2_G0C190") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C190") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C190") + 0)).ToString("000000000000").ToString())                   '療養費（入院外）
                    stk += IIf(R1("tb2_G0C191") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C191") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C191") + 0)).ToString("000000000000").ToString())                   '療養費（歯科）       
                    stk += IIf(R1("tb2_G0C192") + 0 >= 0, "0" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C192") + 0)).ToString("000000000000").ToString(), "-" &
                               Math.Abs(Decimal.Parse(R1("tb2_G0C192") + 0)).ToString("000000000000").ToString())                   '療養費（入院）
                    stk += IIf(R1("tb2_G0C193") + 0 >= 0, "0" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C193") + 0)).ToString("000000000000").ToString(), "-" &
                                Math.Abs(Decimal.Parse(R1("tb2_G0C193") + 0)).ToString("000000000000").ToString())                  '移送費
                    stk += IIf(R1("tb2_G0C194") + 0 >= 0, "0" &
                    Math.Abs(Decimal.Parse(R1("tb2_G0C194") + 0)).ToString("000000000000").ToString(), "-" &
                    Math.Abs(Decimal.Parse(R1("tb2_G0C194") + 0)).ToString("000000000000").ToString())                          '基準該当療養費
                    stk += IIf(R1("tb2_G0C195") + 0 >= 0, "0" &
                    Math.Abs(Decimal.Parse(R1("tb2_G0C195") + 0)).ToString("000000000000").ToString(), "-" &
                    Math.Abs(Decimal.Parse(R1("tb2_G0C195") + 0)).ToString("000000000000").ToString())
                    If IsDBNull(wTUKI) = True Then

                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of the row's month, not the era
                        ' year used inside the record.
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' keys2 classifies the original insurer code, not the old number: 0 gives
                    ' "2C1", 999 gives "2C2", 888 gives "2C3", and anything else gives "2C4".
                    keys2(DCNT) = IIf(R1("tb1_HCD") = 0, "2C1", IIf(R1("tb1_HCD") = 999, "2C2", IIf(R1("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(R1("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same possibly-replaced HCD as the record, so the key and
                    ' record text agree.
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "13"

                    ' The record and its keys share the index DCNT, so any consumer must read all
                    ' these arrays in parallel.
                    ary(DCNT) = stk

                Loop
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can see which data builder failed.
            Throw New Exception("DGCOS13 " & ex.Message, ex)
        Finally
            'ＣＬＯＳＥ
            If R1 IsNot Nothing Then
                ' The reader is disposed on both success and failure; Nothing is checked because
                ' the query itself may have thrown before R1 was assigned.
                R1.Dispose()
            End If

        End Try

        DGCOS13 = True

    End Function


End Class
End Namespace
