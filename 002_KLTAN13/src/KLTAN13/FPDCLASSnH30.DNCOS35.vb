' Builds one fixed-layout text record for report 35 for each eligible row in NENC0, and adds it to
' class-level arrays that hold the records and their sort keys. DNCOS35 selects rows for a range
' of years and a prefecture, and optionally for a single insurer. For each row it reads fifteen
' amounts from NENC05 and the insurer's alternate code and DIV value from 保険者マスタ, then writes
' these out as a header followed by signed, zero-padded numeric fields. Each record is stored at
' index DCNT of ary, and its key parts are stored at the same index of keys1 to keys5, so the
' arrays must grow together. The database helper db and the functions Refer and GetWareki are used
' here but not declared in this file.
Imports KLTAN13.fmCmn
Imports KLTAN13.clsBatch
Imports System.Text.Encoding

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '**************************************************
    'FPDCOS35 
    '**************************************************
    Public Function DNCOS35(ByVal g開始年度 As String, _
                            ByVal g終了年度 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        ' The reader is declared outside the Try so that the Finally block can dispose of it even
        ' when ExecuteSql2 or a later read fails.
        Dim oreadef As System.Data.Odbc.OdbcDataReader = Nothing
        Dim s  As String = ""
        Dim v  As String = ""

        '該当データ取得
        '対象件数取得
        s = "select "
        ' The aliased column names are the names the loop below uses to read values from the
        ' reader, so the two must be changed together.
        s &= " tb1.NENDO as tb1_NENDO"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"
        s &= ",tb1.TUKI As tb1_TUKI"
        s &= " from NENC0 as tb1 "
        ' An empty insurer number means the query covers every insurer in the prefecture; any
        ' other value limits it to that one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Doubling single quotes keeps the year bounds inside their SQL string literals. The
            ' prefecture number passes through Integer.Parse, so "07" is written as 7, and a
            ' non-numeric value throws FormatException before the Try is reached. That exception
            ' therefore has no DNCOS35 prefix. A row is kept only when its insurer exists in
            ' 保険者マスタ and 報告マスタ has N_FPD = 1 for it, and insurer codes 901 to 914 are excluded.
            s &= " where " & _
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
            "  and  " & _
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
            " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
            " and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' These filters match the branch above, with one addition: the insurer number is
            ' parsed as an integer and must equal HCD, so a non-numeric insurer number also throws
            ' before the Try.
            s &= " where " & _
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
            "  and  " & _
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " & _
            "  and  " & _
            " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and  " & _
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
            " and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' If an exception occurs, the Catch rethrows it, so callers either get True or an
        ' exception. This False is never returned.
        DNCOS35 = False
        Try
            Dim dTUKI As Date
            ' The second argument, -1, is passed to ExecuteSql2 without any explanation here.
            oreadef = db.ExecuteSql2(s, -1)
            If oreadef.HasRows = True Then
                ' A query that finds no rows adds nothing, leaves DCNT and the arrays unchanged,
                ' and still returns True.
                Do Until oreadef.Read = False
                    ' The date is reset for every row, so a NULL TUKI keeps Date's default
                    ' midnight value. The key step at the end of the loop tests for exactly that
                    ' value.
                    dTUKI = New Date
                    If IsDBNull(oreadef("tb1_TUKI")) = False Then
                        dTUKI = oreadef("tb1_TUKI")
                    End If

                    ' NENDO must convert to a Date, because its year becomes the fallback value
                    ' for keys1.
                    Dim dNENDO As Date = oreadef("tb1_NENDO")
                    ' An OLDHCD value of "0" is treated the same as no alternate code. In that
                    ' case the row's own HCD is used as the insurer code in both the record and
                    ' keys4.
                    Dim s規格一括コード As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & oreadef("tb1_TCD") & " and " & "HCD=" & oreadef("tb1_HCD"))
                    If s規格一括コード = "0" Then
                        s規格一括コード = ""
                    End If

                    ' Example: if OLDHCD is "0" and HCD is 12, the code becomes 12 and is later
                    ' written as "012".
                    Dim sKIKAKUKOURENBANGOU As String = IIf(s規格一括コード <> "", s規格一括コード, oreadef("tb1_HCD"))
                    ' Each NENC05 lookup uses the same year, prefecture and insurer filter and
                    ' reads one column, N0C511 to N0C525, in order. Adding 0 forces a numeric
                    ' conversion, so a result that cannot be read as a number throws and is
                    ' reported through the Catch. The number is then stored back as a string.
                    Dim sy01_10 As String = Refer("NENC05", "N0C511", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s患者数 As String = Refer("NENC05", "N0C512", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s医療費_fp As String = Refer("NENC05", "N0C513", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s負担金 As String = Refer("NENC05", "N0C514", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診以外件数 As String = Refer("NENC05", "N0C515", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診対象件数 As String = Refer("NENC05", "N0C516", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診受診件数 As String = Refer("NENC05", "N0C517", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診総合判定値_fp As String = Refer("NENC05", "N0C518", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診追加対象件数 As String = Refer("NENC05", "N0C519", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診追加受診件数 As String = Refer("NENC05", "N0C520", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診追加受診ﾌｧｲﾙ件数 As String = Refer("NENC05", "N0C521", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診確認総件数 As String = Refer("NENC05", "N0C522", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診確認中件数 As String = Refer("NENC05", "N0C523", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診確認済件数 As String = Refer("NENC05", "N0C524", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    Dim s特定健診事後確認データ件数 As String = Refer("NENC05", "N0C525", "NENDO='" & oreadef("tb1_NENDO") & "'" & _
                                                               " And " & "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    ' DCNT is incremented before the arrays are resized, so the new record and its
                    ' keys all go at the new highest index. keys0 is resized to stay the same
                    ' length as the others, but it is not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record starts with two characters taken from position 5 of the era-style
                    ' year text returned by GetWareki. Next come "0000" and the prefecture code
                    ' padded to two digits, for example TCD 7 gives "07".
                    v = ""
                    'レコード区分
                    v &= GetWareki(oreadef("tb1_NENDO")).Substring(5, 2)
                    'データ識別番号
                    v &= "0000"
                    ' After the prefecture come the three-digit insurer code, the form marker "C "
                    ' (C and a space), report number "35", branch "2", today's date as yyMMdd and
                    ' "0000".
                    v &= Integer.Parse(oreadef("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    v &= Integer.Parse(sKIKAKUKOURENBANGOU).ToString("000").ToString
                    '様式番号
                    v &= "C" & " "
                    '報告書番号
                    v &= "35"
                    '枝番
                    v &= "2"
                    '作成日
                    v &= DateTime.Today.ToString("yyMMdd").ToString
                    '届出日
                    v &= "0000"
                    '報告年月日 
                    Dim prderr As Boolean = oreadef("tb1_HCD") = 0 Or oreadef("tb1_HCD") = 888 Or oreadef("tb1_HCD") = 999
                    ' HCD values 0, 888 and 999 have no usable DIV value, so the report year-month
                    ' field is written as "0" for those rows.
                    Dim s当月報告年月 As String = "0"
                    ' For all other insurers the DIV value is formatted with no decimals, so any
                    ' fraction is rounded and the field can be more than one character wide.
                    Dim dTAISSHOCODENENGETU As Double = Refer("保険者マスタ", "DIV", "TCD" & "=" & oreadef("tb1_TCD") & _
                                                               " And " & "HCD" & "=" & oreadef("tb1_HCD")) + 0
                    v &= IIf(prderr = True, s当月報告年月, dTAISSHOCODENENGETU.ToString("0").ToString)

                    ' These 13, 13 and 8 spaces make a 34-character blank area between the header
                    ' and the numeric fields.
                    v &= Space(13)
                    v &= Space(13)
                    v &= Space(8)

                    ' Each of the fifteen amounts becomes a 13-character field: a sign character
                    ' ("0" for zero or positive, "-" for negative) followed by the absolute value
                    ' padded to 12 digits. For example, 1234 becomes "0000000001234" and -56
                    ' becomes "-000000000056". The integer-only format rounds away any fraction.
                    Dim sy10 As String = IIf(sy01_10 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sy01_10 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(sy01_10 + 0)).ToString("000000000000"))
                    v = v & sy10

                    Dim s01_19 As String = IIf(s患者数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s患者数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s患者数 + 0)).ToString("000000000000"))
                    v = v & s01_19

                    Dim s20_29 As String = IIf(s医療費_fp + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s医療費_fp + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s医療費_fp + 0)).ToString("000000000000"))
                    v = v & s20_29

                    Dim s30_39 As String = IIf(s負担金 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s負担金 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s負担金 + 0)).ToString("000000000000"))
                    v = v & s30_39

                    Dim s40_49 As String = IIf(s特定健診以外件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診以外件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診以外件数 + 0)).ToString("000000000000"))
                    v = v & s40_49

                    Dim s50_59 As String = IIf(s特定健診対象件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診対象件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診対象件数 + 0)).ToString("000000000000"))
                    v = v & s50_59

                    Dim s60_69 As String = IIf(s特定健診受診件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診受診件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診受診件数 + 0)).ToString("000000000000"))
                    v = v & s60_69

                    Dim s70_79 As String = IIf(s特定健診総合判定値_fp + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診総合判定値_fp + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診総合判定値_fp + 0)).ToString("000000000000"))
                    v = v & s70_79

                    Dim s80_89 As String = IIf(s特定健診追加対象件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診追加対象件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診追加対象件数 + 0)).ToString("000000000000"))
                    v = v & s80_89

                    Dim s90_99 As String = IIf(s特定健診追加受診件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診追加受診件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診追加受診件数 + 0)).ToString("000000000000"))
                    v = v & s90_99

                    Dim s100_109 As String = IIf(s特定健診追加受診ﾌｧｲﾙ件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診追加受診ﾌｧｲﾙ件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診追加受診ﾌｧｲﾙ件数 + 0)).ToString("000000000000"))
                    v = v & s100_109

                    Dim s110_119 As String = IIf(s特定健診確認総件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診確認総件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診確認総件数 + 0)).ToString("000000000000"))
                    v = v & s110_119

                    Dim s120_129 As String = IIf(s特定健診確認中件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診確認中件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診確認中件数 + 0)).ToString("000000000000"))
                    v = v & s120_129

                    Dim s130_139 As String = IIf(s特定健診確認済件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診確認済件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診確認済件数 + 0)).ToString("000000000000"))
                    v = v & s130_139

                    Dim s140_149 As String = IIf(s特定健診事後確認データ件数 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s特定健診事後確認データ件数 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s特定健診事後確認データ件数 + 0)).ToString("000000000000"))
                    v = v & s140_149

                    ' A missing TUKI leaves the default date, and in that case the key year comes
                    ' from NENDO instead of TUKI.
                    If dTUKI = #12:00:00 AM# Then
                        keys1(DCNT) = dNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = dTUKI.ToString("yyyy")
                    End If
                    ' The category key is "131" for HCD 0, "132" for 999, "133" for 888, and "231"
                    ' for every other insurer.
                    keys2(DCNT) = IIf(oreadef("tb1_HCD") = 0, "131", IIf(oreadef("tb1_HCD") = 999, "132", IIf(oreadef("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 use the same padding as the record header, so the keys match
                    ' the codes inside the record text.
                    keys3(DCNT) = Integer.Parse(oreadef("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sKIKAKUKOURENBANGOU).ToString("000").ToString
                    keys5(DCNT) = "35"
                    ' ary and keys1 to keys5 are only ever written at the same DCNT index, so that
                    ' index is the only link between a record and its keys.
                    ary(DCNT) = v
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is added
            ' to the front of the message.
            Throw New Exception("DNCOS35 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It can still be Nothing if
            ' building the query or calling ExecuteSql2 failed.
            If oreadef IsNot Nothing Then
                oreadef.Dispose()
            End If
        End Try

        ' The method reaches this line only after every row has been added without an exception.
        DNCOS35 = True
    End Function
End Class
End Namespace
