' Builds one fixed-width text record for each qualifying yearly row of NENC0 and appends it, with
' its sort keys, to the class arrays ary and keys0 to keys5 at index DCNT. A query selects rows in
' a year range for one prefecture code, and optionally one insurer code. It keeps only insurers
' present in 保険者マスタ whose 報告マスタ N_FPD is 1, and it excludes HCD 901 to 914. Each row may have its
' insurer code replaced through OLDHCD before formatting. DCNT and the arrays are shared class
' state, so records accumulate across calls instead of being reset here.
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Year bounds are quoted as text with single quotes doubled; prefecture and insurer codes pass
    ''' through Val, so non-numeric text becomes 0 and "12a" becomes 12. An empty insurer code
    ''' selects every eligible insurer of the prefecture.
    ''' </summary>
    Public Function DNCOS10(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim objrs1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim CSVLine As String = ""
        Dim strSQL As String = ""
        Dim HCD As String

        ' Every column gets a tb1_ alias, and the reader below looks fields up by those aliases,
        ' so a renamed alias must change in both places.
        strSQL = "select "
        strSQL += " " & "tb1.NENDO as tb1_NENDO"
        strSQL += "," & "tb1.TCD as tb1_TCD"
        strSQL += "," & "tb1.HCD as tb1_HCD"
        strSQL += "," & "tb1.N0C136 as tb1_N0C136"
        strSQL += "," & "tb1.N0C137 as tb1_N0C137"
        strSQL += "," & "tb1.N0C138 as tb1_N0C138"
        strSQL += "," & "tb1.N0C139 as tb1_N0C139"
        strSQL += "," & "tb1.N0C140 as tb1_N0C140"
        strSQL += "," & "tb1.N0C141 as tb1_N0C141"
        strSQL += "," & "tb1.N0C142 as tb1_N0C142"
        strSQL += "," & "tb1.N0C143 as tb1_N0C143"
        strSQL += "," & "tb1.N0C144 as tb1_N0C144"
        strSQL += "," & "tb1.N0C145 as tb1_N0C145"
        strSQL += "," & "tb1.N0C146 as tb1_N0C146"
        strSQL += "," & "tb1.N0C147 as tb1_N0C147"
        strSQL += "," & "tb1.N0C148 as tb1_N0C148"
        strSQL += "," & "tb1.N0C149 as tb1_N0C149"
        strSQL += "," & "tb1.N0C150 as tb1_N0C150"
        strSQL += "," & "tb1.TUKI As tb1_TUKI"
        strSQL += " from NENC0 as tb1 "

        ' Only the empty-insurer case drops the tb1.HCD filter; both branches otherwise apply
        ' identical year, prefecture, master and exclusion conditions.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            strSQL += " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" &
                      "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString &
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
                      "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is compared as a bare number here, while the 901–914 exclusions are
            ' compared as quoted text.
            strSQL += " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" &
                      "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString &
                      "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString).ToString &
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
                      "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS10 = False
        Try

            ' The reader is consumed strictly forward, one row per loop pass, and is released in
            ' Finally.
            objrs1 = db.ExecuteSql2(strSQL, -1)

            ' With no rows nothing is appended, DCNT is unchanged, and the method still returns
            ' True.
            If objrs1.HasRows Then

                While objrs1.Read

                    Dim tuki As Date '' データ月
                    Dim nendo As Date '' データ年度

                    ' The default DateTime equals the #12:00:00 AM# literal tested later, so a
                    ' null TUKI makes the year key fall back to NENDO.
                    tuki = New DateTime
                    If IsDBNull(objrs1("tb1_TUKI")) = False Then
                        tuki = objrs1("tb1_TUKI")
                    End If

                    ' NENDO is assigned straight to a Date, so the column must convert to a date
                    ' and must not be null.
                    nendo = objrs1("tb1_NENDO")

                    '名寄せ
                    Dim hcd3 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & objrs1("tb1_TCD") & " and " & "HCD=" & objrs1("tb1_HCD"))
                    ' A lookup result of "0" counts the same as empty, so the row's own HCD is
                    ' kept; any other value, such as "27", becomes the code written as "027" in
                    ' the record and in keys4.
                    If hcd3 = "0" Then
                        hcd3 = ""
                    End If
                    Select Case hcd3
                        Case Is <> ""
                            HCD = hcd3
                        Case Else
                            HCD = objrs1("tb1_HCD")
                    End Select

                    ' All seven arrays grow together to upper bound DCNT, so one index addresses a
                    ' record and its keys as a parallel set.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード識別番号
                    CSVLine = ""
                    ' Header layout: two characters taken from position 5 of GetWareki's result
                    ' (which must be at least seven long), "0000", a two-digit prefecture, a
                    ' three-digit insurer, "C ", "10" and "2"; TCD 13 with HCD 27 gives "13027".
                    CSVLine += GetWareki(objrs1("tb1_NENDO")).Substring(5, 2)
                    CSVLine += "0000"
                    CSVLine += Int32.Parse(objrs1("tb1_TCD")).ToString("00").ToString
                    ' HCD must be numeric text, or Int32.Parse throws and the whole call fails
                    ' through the Catch.
                    CSVLine += Int32.Parse(HCD).ToString("000").ToString
                    CSVLine += "C "
                    CSVLine += "10"
                    ' After the header come today's yyMMdd, "0000", the creator number, fixed
                    ' blanks and fifteen 13-character amounts from N0C136 to N0C150. Each amount
                    ' is a sign character ("0" or "-") plus 12 zero-padded digits, so 500 gives
                    ' "0000000000500" and -1234 gives "-000000001234". The first four amounts are
                    ' filled only when NENDO as yyyyMMdd sorts at or before "20010101", and are
                    ' all zeros otherwise. IIf evaluates both branches, so every Decimal.Parse and
                    ' the DIV lookup run even when the other branch is chosen.
                    CSVLine += "2"

                    '作成日付
                    CSVLine += System.DateTime.Today.ToString("yyMMdd").ToString

                    '抽出開始日付
                    CSVLine += "0000"

                    '作成担当者番号
                    CSVLine += IIf(objrs1("tb1_HCD") = 0 Or objrs1("tb1_HCD") = 888 Or objrs1("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & objrs1("tb1_TCD") & " And " & "HCD" & "=" & objrs1("tb1_HCD")) + 0).ToString("0").ToString)

                    '繰入状況
                    CSVLine += "             "

                    '貸付状況
                    CSVLine += "             "

                    'ダムフィールド
                    CSVLine += "        "

                    '賦課額_一般会計_経理上繰入額
                    CSVLine += If(nendo.ToString("yyyyMMdd") <= "20010101",
                                   IIf(objrs1("tb1_N0C136") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C136"))).ToString("000000000000"),
                                                                   "-" & Abs(Decimal.Parse(objrs1("tb1_N0C136"))).ToString("000000000000")),
                                   "0000000000000")

                    '賦課額_一般会計_定率分
                    CSVLine += If(nendo.ToString("yyyyMMdd") <= "20010101",
                                   IIf(objrs1("tb1_N0C137") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C137"))).ToString("000000000000"),
                                                                   "-" & Abs(Decimal.Parse(objrs1("tb1_N0C137"))).ToString("000000000000")),
                                   "0000000000000")

                    '賦課額_一般会計_調整交付金
                    CSVLine += If(nendo.ToString("yyyyMMdd") <= "20010101",
                                   IIf(objrs1("tb1_N0C138") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C138"))).ToString("000000000000"),
                                                                   "-" & Abs(Decimal.Parse(objrs1("tb1_N0C138"))).ToString("000000000000")),
                                   "0000000000000")

                    '賦課額_一般会計_その他(収入)
                    CSVLine += If(nendo.ToString("yyyyMMdd") <= "20010101",
                                   IIf(objrs1("tb1_N0C139") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C139"))).ToString("000000000000"),
                                                                   "-" & Abs(Decimal.Parse(objrs1("tb1_N0C139"))).ToString("000000000000")),
                                   "0000000000000")

                    '賦課額_特別会計_経理上繰入額
                    CSVLine += IIf(objrs1("tb1_N0C140") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C140"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C140"))).ToString("000000000000"))

                    '賦課額_特別会計_定率分
                    CSVLine += IIf(objrs1("tb1_N0C141") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C141"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C141"))).ToString("000000000000"))

                    '賦課額_特別会計_調整交付金
                    CSVLine += IIf(objrs1("tb1_N0C142") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C142"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C142"))).ToString("000000000000"))

                    '賦課額_特別会計_その他(収入)
                    CSVLine += IIf(objrs1("tb1_N0C143") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C143"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C143"))).ToString("000000000000"))

                    '賦課額_介護保険料納付額
                    CSVLine += IIf(objrs1("tb1_N0C144") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C144"))).ToString("000000000000"),
                                                              "-" & Abs(Decimal.Parse(objrs1("tb1_N0C144"))).ToString("000000000000"))
                    '実質収入額_一般会計_経理上繰入額
                    CSVLine += IIf(objrs1("tb1_N0C145") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C145"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C145"))).ToString("000000000000"))
                    '実質収入額_一般会計_定率分
                    CSVLine += IIf(objrs1("tb1_N0C146") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C146"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C146"))).ToString("000000000000"))
                    '実質収入額_一般会計_調整交付金
                    CSVLine += IIf(objrs1("tb1_N0C147") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C147"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C147"))).ToString("000000000000"))

                    '実質収入額_一般会計_その他(収入)
                    CSVLine += IIf(objrs1("tb1_N0C148") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C148"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C148"))).ToString("000000000000"))
                    '実質収入額_特別会計_経理上繰入額
                    CSVLine += IIf(objrs1("tb1_N0C149") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C149"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C149"))).ToString("000000000000"))
                    '実質収入額_特別会計_定率分
                    CSVLine += IIf(objrs1("tb1_N0C150") >= 0, "0" & Abs(Decimal.Parse(objrs1("tb1_N0C150"))).ToString("000000000000"),
                                                               "-" & Abs(Decimal.Parse(objrs1("tb1_N0C150"))).ToString("000000000000"))

                    ' The year key prefers the data month; NENDO 2019-04-01 with a null TUKI gives
                    ' "2019".
                    If tuki = #12:00:00 AM# Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If

                    ' The target class is chosen from the raw HCD, not the OLDHCD replacement: 0
                    ' gives "131", 999 gives "132", 888 gives "133", and every other code gives
                    ' "231".
                    If objrs1("tb1_HCD") = 0 Then
                        '対象都道府県（政令市）
                        keys2(DCNT) = "131"
                    Else
                        If objrs1("tb1_HCD") = 999 Then
                            '対象国保連
                            keys2(DCNT) = "132"
                        Else
                            If objrs1("tb1_HCD") = 888 Then
                                '対象都道府県（その他）
                                keys2(DCNT) = "133"
                            Else
                                '対象保険者
                                keys2(DCNT) = "231"
                            End If
                        End If
                    End If
                    ' Prefecture and insurer keys use the same formatting as the record header, so
                    ' keys and record text agree for each index.
                    keys3(DCNT) = Int32.Parse(objrs1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString
                    ' The fixed "10" matches the "10" written into the record header.
                    keys5(DCNT) = "10"
                    ary(DCNT) = CSVLine

                End While
            End If

        Catch ex As Exception
            ' The message gains the method name and keeps the original as inner exception; rows
            ' appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DNCOS10 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If objrs1 IsNot Nothing Then
                objrs1.Dispose()
            End If
        End Try

        ' True is reached only after every row has been read without an exception.
        DNCOS10 = True


    End Function

End Class

End Namespace
