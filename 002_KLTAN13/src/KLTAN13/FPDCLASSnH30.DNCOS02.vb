' Reads yearly rows from NENC0 for one prefecture over a year range, optionally for a single
' insurer, and turns each row into a fixed-width text record. Rows are kept only when the insurer
' exists in 保険者マスタ, its N_FPD flag in 報告マスタ is 1, and HCD is not 901 to 914. Each record goes into
' the class-level array ary, and its sort or grouping keys go into keys1 to keys5. All of these
' share the counter DCNT, so repeated calls append rather than overwrite.
Option Explicit On
Imports System.Data.Odbc
Imports System.Math


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds records for the given start and end years and prefecture number, and for the insurer
    ''' number or all insurers when it is empty. Returns True after all rows are appended; failures
    ''' inside the query loop surface as an exception prefixed with "DNCOS02 ".
    ''' </summary>
    Public Function DNCOS02(
       ByVal g開始年度 As String,
       ByVal g終了年度 As String,
       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim mySql As String = ""
        Dim Reader As OdbcDataReader = Nothing
        Dim W_List As String = ""
        Dim w_oldhcd As String
        Dim w_hcd As String

        ' The fifteen amount columns N0C016 to N0C030 are written into the record in this order.
        ' TUKI only decides the year key.
        mySql = "select "
        mySql &= " tb1.NENDO as tb1_NENDO"
        mySql &= ",tb1.TCD as tb1_TCD"
        mySql &= ",tb1.HCD as tb1_HCD"
        mySql &= ",tb1.N0C016 as tb1_N0C016"
        mySql &= ",tb1.N0C017 as tb1_N0C017"
        mySql &= ",tb1.N0C018 as tb1_N0C018"
        mySql &= ",tb1.N0C019 as tb1_N0C019"
        mySql &= ",tb1.N0C020 as tb1_N0C020"
        mySql &= ",tb1.N0C021 as tb1_N0C021"
        mySql &= ",tb1.N0C022 as tb1_N0C022"
        mySql &= ",tb1.N0C023 as tb1_N0C023"
        mySql &= ",tb1.N0C024 as tb1_N0C024"
        mySql &= ",tb1.N0C025 as tb1_N0C025"
        mySql &= ",tb1.N0C026 as tb1_N0C026"
        mySql &= ",tb1.N0C027 as tb1_N0C027"
        mySql &= ",tb1.N0C028 as tb1_N0C028"
        mySql &= ",tb1.N0C029 as tb1_N0C029"
        mySql &= ",tb1.N0C030 as tb1_N0C030"
        mySql &= ",tb1.TUKI As tb1_TUKI"
        mySql &= " from NENC0 as tb1 "

        ' Single quotes are doubled because both years are embedded inside quoted SQL literals.
        Dim w_kaishi As String = g開始年度.Replace("'", "''")
        Dim w_shuryo As String = g終了年度.Replace("'", "''")
        ' Long.Parse is outside the Try, so a non-numeric prefecture number throws an unwrapped
        ' FormatException before any query runs. It also drops leading zeros, so "07" becomes 7.
        Dim w_tcd As String = Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()

        ' An empty insurer number selects every qualifying insurer. Otherwise the HCD filter is
        ' added, normalised by Long.Parse in the same way.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            mySql &= " where " _
         & " tb1.NENDO between '" & w_kaishi & "' and '" & w_shuryo & "'" _
         & "   and   tb1.TCD=" & w_tcd _
         & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
         & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
             & "   and   HCD=tb1.HCD)=1" _
         & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            mySql &= " where " _
        & " tb1.NENDO between '" & w_kaishi & "' and '" & w_shuryo & "'" _
        & "   and   tb1.TCD=" & w_tcd _
        & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
            & "   and   HCD=tb1.HCD)=1" _
        & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS02 = False
        Try
            Reader = db.ExecuteSql2(mySql, -1)
            If Reader.HasRows Then
                Do While Reader.Read()
                    ' When TUKI is null, this stays at DateTime's default value, which the later
                    ' comparison with Nothing detects, so the year key falls back to NENDO.
                    Dim w_tougetsu As DateTime = New DateTime
                    If Not IsDBNull(Reader.Item("tb1_TUKI")) Then
                        w_tougetsu = Reader.Item("tb1_TUKI")
                    End If
                    Dim w_nendo As DateTime = Reader.Item("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old number. When one exists, it replaces HCD
                    ' in the record and in keys4, while keys2 and the insurer-type test still use
                    ' the current HCD.
                    w_oldhcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader.Item("tb1_TCD") & " and " & "HCD=" & Reader.Item("tb1_HCD"))
                    If w_oldhcd = "0" Then w_oldhcd = ""
                    w_hcd = IIf(w_oldhcd <> "", w_oldhcd, Reader.Item("tb1_HCD"))
                    ' DCNT is incremented first, so the new row lands at the fresh last index.
                    ' ReDim Preserve keeps rows from earlier calls. keys0 is resized but not
                    ' filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    W_List = ""
                    ' Two characters are taken from position 5 of the GetWareki text for NENDO.
                    W_List &= GetWareki(Reader.Item("tb1_NENDO")).Substring(5, 2)    '処理年月（年）
                    W_List &= "0000"    '処理年月（月）
                    ' The prefecture is zero-padded to two digits and the insurer to three, e.g.
                    ' TCD 7 becomes "07" and HCD 12 becomes "012".
                    W_List &= Int32.Parse(Reader.Item("tb1_TCD")).ToString("00").ToString   '当該都道府県
                    W_List &= Int32.Parse(w_hcd).ToString("000").ToString   '当該保険者番号２
                    W_List &= "C "    '報告識別コード１,２
                    W_List &= "02"    '報告識別コード３
                    W_List &= "2"     '報告書種別コード１
                    ' The creation date is today's date at the time of running, not a value from
                    ' the data.
                    W_List &= DateTime.Today.ToString("yyMMdd").ToString    '作成年月日（西暦）
                    W_List &= "0000"                                        '作成者職員番号
                    ' HCD 0, 888 and 999 write "0" in this field. Every other insurer writes its
                    ' DIV from 保険者マスタ, rounded to a whole number by the "0" format.
                    Dim w_hoken As Boolean = (Reader.Item("tb1_HCD") = 0 Or Reader.Item("tb1_HCD") = 888 Or Reader.Item("tb1_HCD") = 999)
                    Dim w_div As Double = Refer("保険者マスタ", "DIV", "TCD=" & Reader.Item("tb1_TCD") & " And " & "HCD" & "=" & Reader.Item("tb1_HCD")) + 0
                    W_List &= IIf(w_hoken, "0", w_div.ToString("0").ToString)               '「保険者番号」
                    ' These spacers are 13, 13 and 8 spaces wide, and downstream positions depend
                    ' on these widths.
                    W_List &= "             "               '（予備）
                    W_List &= "             "               '（予備）
                    W_List &= "        "                    '（リアル・バッチ処理フラグ等）
                    ' For N0C016 to N0C025, each amount is a sign character plus 12 digits: "0"
                    ' when non-negative and "-" when negative. For example, -1234 becomes
                    ' "-000000001234", always 13 characters.
                    W_List &= IIf(Reader.Item("tb1_N0C016") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C016"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C016"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C017") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C017"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C017"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C018") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C018"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C018"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C019") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C019"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C019"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C020") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C020"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C020"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C021") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C021"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C021"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C022") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C022"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C022"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C023") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C023"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C023"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C024") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C024"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C024"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C025") >= 0, "0" + Abs(Decimal.Parse(Reader.Item("tb1_N0C025"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C025"))).ToString("000000000000"))
                    ' For N0C026 to N0C030, non-negative values use 13 digits with no sign
                    ' character, e.g. 5 becomes "0000000000005", and negatives use "-" plus 12
                    ' digits, so the width stays 13 either way.
                    W_List &= IIf(Reader.Item("tb1_N0C026") >= 0, Abs(Decimal.Parse(Reader.Item("tb1_N0C026"))).ToString("0000000000000").ToString, "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C026"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C027") >= 0, Abs(Decimal.Parse(Reader.Item("tb1_N0C027"))).ToString("0000000000000").ToString, "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C027"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C028") >= 0, Abs(Decimal.Parse(Reader.Item("tb1_N0C028"))).ToString("0000000000000").ToString, "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C028"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C029") >= 0, Abs(Decimal.Parse(Reader.Item("tb1_N0C029"))).ToString("0000000000000").ToString, "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C029"))).ToString("000000000000"))
                    W_List &= IIf(Reader.Item("tb1_N0C030") >= 0, Abs(Decimal.Parse(Reader.Item("tb1_N0C030"))).ToString("0000000000000").ToString, "-" + Abs(Decimal.Parse(Reader.Item("tb1_N0C030"))).ToString("000000000000"))

                    ' The year key comes from TUKI when present, otherwise from NENDO.
                    If w_tougetsu = Nothing Then
                        keys1(DCNT) = w_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_tougetsu.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(Reader.Item("tb1_HCD") = 0, "131", IIf(Reader.Item("tb1_HCD") = 999, "132", IIf(Reader.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Int32.Parse(Reader.Item("tb1_TCD")).ToString("00").ToString   '当該都道府県
                    keys4(DCNT) = Int32.Parse(w_hcd).ToString("000").ToString   '当該保険者番号２
                    ' "02" matches the report identification code 3 written into the record.
                    keys5(DCNT) = "02"
                    ary(DCNT) = W_List
                Loop
            End If
            ' Jumps past the Try so the function returns True, and the Finally block still
            ' disposes the reader on the way out.
            GoTo RTN_NCOS02
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the function name.
            Throw New Exception("DNCOS02 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try

RTN_NCOS02:
        DNCOS02 = True
    End Function

End Class
End Namespace
