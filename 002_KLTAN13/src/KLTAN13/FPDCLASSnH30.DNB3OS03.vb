' Reads NENB3 rows for a range of years and one prefecture, optionally narrowed to one insurer,
' and turns each row into a fixed-width text record. The query comes from db.ExecuteSql2, and
' extra insurer fields come from single-value Refer lookups in 保険者マスタ. Each record and its
' sort-key parts are appended to the class-level arrays ary and keys1–keys5 at the slot DCNT
' reaches after being incremented. This method never resets DCNT or the arrays, so repeated calls
' keep appending. The function either returns True or throws.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    '''　[B3|NENB3]レコードカレントを　DB書込する
    ''' </summary>
    Public Function DNB3OS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean
        Dim dr1 As OdbcDataReader = Nothing
        Dim SQL As String

        SQL = ""
        Dim x As String = ""
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0Q031 as tb1_N0Q031"
        SQL &= ",tb1.N0Q032 as tb1_N0Q032"
        SQL &= ",tb1.N0Q033 as tb1_N0Q033"
        SQL &= ",tb1.N0Q034 as tb1_N0Q034"
        SQL &= ",tb1.N0Q035 as tb1_N0Q035"
        SQL &= ",tb1.N0Q036 as tb1_N0Q036"
        SQL &= ",tb1.N0Q037 as tb1_N0Q037"
        SQL &= ",tb1.N0Q038 as tb1_N0Q038"
        SQL &= ",tb1.N0Q039 as tb1_N0Q039"
        SQL &= ",tb1.N0Q040 as tb1_N0Q040"
        SQL &= ",tb1.N0Q041 as tb1_N0Q041"
        SQL &= ",tb1.N0Q042 as tb1_N0Q042"
        SQL &= ",tb1.N0Q043 as tb1_N0Q043"
        SQL &= ",tb1.N0Q044 as tb1_N0Q044"
        SQL &= ",tb1.N0Q045 as tb1_N0Q045"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENB3 as tb1 "

        ' An empty insurer number selects every qualifying insurer in the prefecture. Otherwise an
        ' HCD filter is added. Both branches require the insurer to exist in 保険者マスタ under the same
        ' TCD, have N_FPD = 1 in 報告マスタ, and fall outside 901–914. Year strings are quoted with
        ' embedded quotes doubled. TCD and HCD pass through Val, so "13" becomes 13 and
        ' non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where "
            SQL &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL &= " " & " and " & " " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' Under standard SQL, a row with no matching 報告マスタ entry makes this subquery NULL, so
            ' the row is excluded.
            SQL &= " and " & " " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL &= " " & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where "
            SQL &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL &= " " & " and " & " " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL &= " " & " " & " and " & " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            SQL &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL &= " and " & " " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL &= " " & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        rtn = False

        Try
            dr1 = db.ExecuteSql2(SQL, -1)

            If dr1.HasRows Then
                While dr1.Read

                    '保険者単位　　請求年月
                    Dim wTUKI As Date = New Date(0)
                    If IsDBNull(dr1("tb1_TUKI")) = False Then
                        '存在すれば 入力された月から算出した請求月をセットする
                        wTUKI = dr1("tb1_TUKI")
                    Else
                        '存在しなければセットされない
                    End If

                    ' A null NENDO makes this conversion throw, and the Catch below rethrows it.
                    Dim wNENDO As Date = dr1("tb1_NENDO")

                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr1("tb1_TCD") & " and " & "HCD=" & dr1("tb1_HCD"))

                    ' An OLDHCD of "0" counts as no old number, so wHCD falls back to the row's
                    ' current HCD. wHCD feeds both the record's insurer field and keys4.
                    If wOLDHCD = "0" Then wOLDHCD = ""

                    Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, dr1("tb1_HCD"))

                    ' DCNT is incremented before the ReDim Preserve calls, so the new row lands at
                    ' index DCNT. keys0 is resized in step but not assigned in this method.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '各レコードの情報
                    'レコード情報01　データ部

                    x = ""
                    ' The record starts with two characters taken from offset 5 of GetWareki's
                    ' result, then "0000". Next come a two-digit prefecture and a three-digit
                    ' insurer number, so TCD 13 with wHCD "5" gives "13005".
                    x &= GetWareki(dr1("tb1_NENDO")).Substring(5, 2)
                    x &= "0000"
                    x &= Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString
                    x &= Integer.Parse(wHCD).ToString("000").ToString
                    x &= "B3"
                    x &= "03"
                    x &= "2"
                    ' Today's date in yyMMdd form makes the output depend on the run day.
                    x &= DateTime.Today.ToString("yyMMdd").ToString
                    x &= "0000"

                    '負担割合
                    Dim wWARI As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr1("tb1_TCD") & " And " & "HCD" & "=" & dr1("tb1_HCD")) + 0
                    Dim ﾌﾀﾝﾜﾘｱｲ_0 As String = "0"
                    x &= IIf(dr1("tb1_HCD") = 0 Or dr1("tb1_HCD") = 888 Or dr1("tb1_HCD") = 999, ﾌﾀﾝﾜﾘｱｲ_0, wWARI.ToString("0").ToString)

                    ' These three literals add 34 spaces of blank filler before the amount fields.
                    x &= "             "
                    x &= "             "
                    x &= "        "

                    ' Each of the fifteen amounts N0Q031–N0Q045 becomes 13 characters: "0" or "-"
                    ' as a sign, then the absolute value zero-padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 50 becomes "0000000000050".
                    x &= IIf(dr1("tb1_N0Q031") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q031"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q031"))).ToString("000000000000"))
                    'ｂ
                    x &= IIf(dr1("tb1_N0Q032") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q032"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q032"))).ToString("000000000000"))
                    'ｃ
                    x &= IIf(dr1("tb1_N0Q033") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q033"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q033"))).ToString("000000000000"))
                    'ｄ
                    x &= IIf(dr1("tb1_N0Q034") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q034"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q034"))).ToString("000000000000"))
                    'ｅ
                    x &= IIf(dr1("tb1_N0Q035") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q035"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q035"))).ToString("000000000000"))
                    'ｆ
                    x &= IIf(dr1("tb1_N0Q036") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q036"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q036"))).ToString("000000000000"))
                    'ｇ
                    x &= IIf(dr1("tb1_N0Q037") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q037"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q037"))).ToString("000000000000"))
                    'ｈ
                    x &= IIf(dr1("tb1_N0Q038") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q038"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q038"))).ToString("000000000000"))
                    'ｉ
                    x &= IIf(dr1("tb1_N0Q039") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q039"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q039"))).ToString("000000000000"))
                    'ｊ
                    x &= IIf(dr1("tb1_N0Q040") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q040"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q040"))).ToString("000000000000"))
                    'ｋ
                    x &= IIf(dr1("tb1_N0Q041") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q041"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q041"))).ToString("000000000000"))
                    'ｌ
                    x &= IIf(dr1("tb1_N0Q042") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q042"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q042"))).ToString("000000000000"))
                    'ｍ 保健事業分（第5の2の1より）
                    x &= IIf(dr1("tb1_N0Q043") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q043"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q043"))).ToString("000000000000"))
                    'ｎ
                    x &= IIf(dr1("tb1_N0Q044") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q044"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q044"))).ToString("000000000000"))
                    'ｏ
                    x &= IIf(dr1("tb1_N0Q045") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q045"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0Q045"))).ToString("000000000000"))

                    ' The year key comes from TUKI when present, otherwise from NENDO. A TUKI in
                    ' 2024 therefore gives keys1 "2024" even when NENDO is a different year.
                    If wTUKI = Date.MinValue Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are fixed values for this record type, and keys5 matches the
                    ' "03" written into the record itself.
                    keys2(DCNT) = "223"
                    keys3(DCNT) = Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "03"
                    ' The record is stored at the same index as its keys, so ary(i) and
                    ' keys1(i)–keys5(i) describe the same row.
                    ary(DCNT) = x
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNB3OS03 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the error path.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        rtn = True

        Return rtn

    End Function

End Class
End Namespace
