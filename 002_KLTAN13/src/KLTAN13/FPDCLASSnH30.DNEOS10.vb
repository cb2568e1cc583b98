' Reads yearly rows from the NENE0 table for one prefecture code, and optionally one insurer code,
' and turns each row into a fixed-width text record with matching sort keys. DNEOS10 builds the
' SQL and runs it through db.ExecuteSql2. For each row it appends the record to ary and key
' strings to keys1 through keys5, growing all of them to the counter DCNT. DNEOS10QuoteLiteral
' escapes the year bounds placed in that SQL. Callers read the accumulated arrays afterwards, and
' the Boolean result only reports that the whole loop finished.
Imports KLTAN13.CmnMod
Imports KLTAN13.CmnDatClass

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '=====================================================================================
    Public Function DNEOS10(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '=====================================================================================
        DNEOS10 = False

        Dim Ｒ As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim WK As String = ""

        ' Column aliases carry a tb1_ prefix and the loop below reads fields by those alias names,
        ' so renaming one here needs the matching reader lookup changed too.
        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.N0E136 as tb1_N0E136"
        SQLSTR &= ",tb1.N0E137 as tb1_N0E137"
        SQLSTR &= ",tb1.N0E138 as tb1_N0E138"
        SQLSTR &= ",tb1.N0E139 as tb1_N0E139"
        SQLSTR &= ",tb1.N0E140 as tb1_N0E140"
        SQLSTR &= ",tb1.N0E141 as tb1_N0E141"
        SQLSTR &= ",tb1.N0E142 as tb1_N0E142"
        SQLSTR &= ",tb1.N0E143 as tb1_N0E143"
        SQLSTR &= ",tb1.N0E144 as tb1_N0E144"
        SQLSTR &= ",tb1.N0E150 as tb1_N0E150"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= " from NENE0 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture; otherwise HCD is also
        ' fixed. Both branches require a row in 保険者マスタ and N_FPD equal to 1 in 報告マスタ, and both
        ' exclude HCD 901 through 914. The codes pass through Integer.Parse, so only digits reach
        ' the SQL, and a non-numeric code throws here, outside the Try, without the DNEOS10
        ' prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR &= " where  tb1.NENDO between '" & DNEOS10QuoteLiteral(g開始年度) & "' and '" & DNEOS10QuoteLiteral(g終了年度) & "'" &
                        "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                       " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLSTR &= " where  tb1.NENDO between '" & DNEOS10QuoteLiteral(g開始年度) & "' and '" & DNEOS10QuoteLiteral(g終了年度) & "'" &
                        "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                        "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNEOS10 = False
        Try
            Ｒ = db.ExecuteSql2(SQLSTR, -1)
            ' With no rows nothing is appended and the function still returns True.
            If Ｒ.HasRows Then
                Dim LevelBR As DateTime
                Dim LevelAR As DateTime

                Do Until Ｒ.Read = False
                    ' LevelBR is reset to DateTime's default on every row so that a null TUKI can
                    ' be detected below; a TUKI equal to that default is treated the same as null.
                    LevelBR = New DateTime()
                    If IsDBNull(Ｒ("tb1_TUKI")) = False Then
                        LevelBR = Ｒ("tb1_TUKI")
                    End If
                    LevelAR = Ｒ("tb1_NENDO")

                    Dim APK As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Ｒ("tb1_TCD") & " and " & "HCD=" & Ｒ("tb1_HCD"))
                    ' An OLDHCD of "0" counts as absent, and when it is absent the row's own HCD
                    ' fills the three-digit insurer field and keys4.
                    If APK = "0" Then
                        APK = ""
                    End If

                    Dim ApK_add As String = IIf(APK <> "", APK, Ｒ("tb1_HCD"))

                    ' DCNT is incremented before use, so each entry lands at the new DCNT and
                    ' index 0 is never filled here. All arrays are resized together to keep
                    ' indexes aligned, and nothing here resets DCNT or the arrays between calls.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys0(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys1(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys2(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys3(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys4(DCNT)   'データ数セット（復活）
                    ReDim Preserve keys5(DCNT)   'データ数セット（復活）
                    ' Builds the fixed-width record, with trailing comments giving each part's
                    ' width. When every part has its commented width, the finished record is 256
                    ' characters.
                    WK = ""
                    ' Takes two characters starting at index 5 of GetWareki's text; a shorter
                    ' result throws ArgumentOutOfRangeException.
                    WK &= GetWareki(Ｒ("tb1_NENDO")).Substring(5, 2)    '2
                    WK &= "0000"
                    WK &= Integer.Parse(Ｒ("tb1_TCD")).ToString("00").ToString   '2 
                    WK &= Integer.Parse(ApK_add).ToString("000").ToString        '3
                    WK &= "E "                                          '2
                    WK &= "10"                                          '2
                    WK &= "2"                                           '1
                    WK &= DateTime.Today.ToString("yyMMdd").ToString    '6  
                    ' After this filler comes one digit. It is "0" when HCD is 0, 888 or 999, and
                    ' otherwise the DIV value from 保険者マスタ formatted with "0", which takes more
                    ' than one character if DIV is 10 or more.
                    WK &= "0000"                                        'ブランク

                    '連番処理
                    '*****************************************
                    'Xd(14)
                    '*****************************************
                    WK &= IIf(Ｒ("tb1_HCD") = 0 Or Ｒ("tb1_HCD") = 888 Or Ｒ("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Ｒ("tb1_TCD") & " And " & "HCD" & "=" & Ｒ("tb1_HCD")) + 0).ToString("0").ToString) '1  
                    WK &= "             "                                   'ブランク
                    WK &= "             "                                   'ブランク
                    WK &= "        "                                        'ブランク
                    '*****************************************
                    WK &= IIf(Ｒ("tb1_N0E136") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E136"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E136"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E137") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E137"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E137"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E138") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E138"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E138"))).ToString("000000000000")) '13

                    WK &= IIf(Ｒ("tb1_N0E139") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E139"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E139"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E140") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E140"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E140"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E141") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E141"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E141"))).ToString("000000000000")) '13

                    WK &= IIf(Ｒ("tb1_N0E142") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E142"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E142"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E143") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E143"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E143"))).ToString("000000000000")) '13
                    WK &= IIf(Ｒ("tb1_N0E144") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E144"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E144"))).ToString("000000000000")) '13
                    '*****************************************

                    WK &= "0000000000000"                                    '13 
                    ' This field and the one above belong to five constant all-zero 13-character
                    ' amounts that no column feeds.
                    WK &= "0000000000000"                                    '13 
                    WK &= "0000000000000"                                    '13 
                    WK &= "0000000000000"                                    '13 
                    WK &= "0000000000000"                                    '13 

                    ' N0E150 is written only when NENDO formats to a yyyyMMdd string not after
                    ' "20010101"; later years get 13 zeros instead. Fixed-width digit strings like
                    ' these compare in date order.
                    WK &= If(LevelAR.ToString("yyyyMMdd") <= "20010101", IIf(Ｒ("tb1_N0E150") >= 0, "0" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E150"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Ｒ("tb1_N0E150"))).ToString("000000000000")), "0000000000000") '13

                    ' keys1 holds the year of TUKI when it is present, and the year of NENDO
                    ' otherwise.
                    If LevelBR = New DateTime() Then
                        keys1(DCNT) = LevelAR.ToString("yyyy")
                    Else
                        keys1(DCNT) = LevelBR.ToString("yyyy")
                    End If

                    ' HCD 0, 999 and 888 map to "151", "152" and "153", and any other HCD maps to
                    ' "251".
                    keys2(DCNT) = IIf(Ｒ("tb1_HCD") = 0, "151", IIf(Ｒ("tb1_HCD") = 999, "152", IIf(Ｒ("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(Ｒ("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ApK_add).ToString("000").ToString
                    keys5(DCNT) = "10"

                    ary(DCNT) = WK
                Loop
            End If

        Catch ex As Exception
            ' Wraps any failure with the DNEOS10 prefix and keeps the original as the inner
            ' exception; entries already appended for earlier rows stay in the arrays.
            Throw New Exception("DNEOS10 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure.
            If Ｒ IsNot Nothing Then
                Ｒ.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped the loop.
        DNEOS10 = True
    End Function

    ''' <summary>
    ''' Doubles each single quote so that a quote inside a year bound stays part of the SQL literal.
    ''' Nothing is returned unchanged, and VB concatenation then treats it as an empty string.
    ''' </summary>
    Private Shared Function DNEOS10QuoteLiteral(value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace
