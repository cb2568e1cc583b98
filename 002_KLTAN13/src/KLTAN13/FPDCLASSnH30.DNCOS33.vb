' Extracts report 33 data for a range of fiscal years and one prefecture code, and optionally one
' insurer code, by joining NENC03 with NENC04 and filtering through 保険者マスタ and 報告マスタ. Each result
' row becomes one fixed-layout text record in ary. Its sort keys go into keys1 to keys5 at the
' same index DCNT. DCNT and these arrays are not declared in the method, so each call appends
' after whatever earlier calls left there. Master lookups go through Refer, and the query runs
' through db.ExecuteSql2.
Imports System.IO.Compression                      'ZIP圧縮解凍のため
Imports KLTAN13.CLASSACCDB
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNCOS33(g開始年度 As String,
                      g終了年度 As String,
                      gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs1 As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wrec As String = ""
        '可変長ファイルレイアウトセット①
        'COSデータ抽出
        Dim w54年度 As Date = Nothing
        ' w54年度 is set per row from TUKI, and Nothing (the Date default) stands for a null column.
        ' w年度 takes NENDO and is the fallback for the year key.
        Dim w年度 As Date
        Dim whcd As String
        ' Every column carries a tb1_ or tb2_ alias so the reader below can fetch it by name. Five
        ' amounts come from NENC03 and ten from NENC04, and the record writes them in the order
        ' N0C481 to N0C495.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0C481 as tb1_N0C481"
        SQL += ",tb1.N0C482 as tb1_N0C482"
        SQL += ",tb1.N0C483 as tb1_N0C483"
        SQL += ",tb1.N0C484 as tb1_N0C484"
        SQL += ",tb1.N0C485 as tb1_N0C485"
        SQL += ",tb2.N0C486 as tb2_N0C486"
        SQL += ",tb2.N0C487 as tb2_N0C487"
        SQL += ",tb2.N0C488 as tb2_N0C488"
        SQL += ",tb2.N0C489 as tb2_N0C489"
        SQL += ",tb2.N0C490 as tb2_N0C490"
        SQL += ",tb2.N0C491 as tb2_N0C491"
        SQL += ",tb2.N0C492 as tb2_N0C492"
        SQL += ",tb2.N0C493 as tb2_N0C493"
        SQL += ",tb2.N0C494 as tb2_N0C494"
        SQL += ",tb2.N0C495 as tb2_N0C495"
        SQL += ",tb1.TUKI As tb1_TUKI"

        SQL += " from NENC03 as tb1 "
        ' The join matches TCD, HCD and NENDO together, so a NENC03 row with no NENC04 row for the
        ' same prefecture, insurer and year is dropped.
        SQL += " inner join NENC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every insurer of the prefecture. Both branches share the
        ' year range, the existence check in 保険者マスタ, N_FPD = 1 in 報告マスタ, and the exclusion of HCD
        ' 901 to 914. Year strings are quoted with single quotes doubled. TCD passes through Val,
        ' so "013" becomes 13 and non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " _
                & " tb1.NENDO" & " between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and " & "'" & Replace(g終了年度, "'", "''") & "'" _
                & "   and " _
                & "  tb1.TCD" & "=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & " and " _
                & "  EXISTS(SELECT " & "HCD FROM 保険者マスタ WHERE " _
                & "HCD =  tb1.HCD" _
                & " and " & "TCD" & "=" & "tb1." & "TCD" & ") " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where " & "TCD" & "=" & "tb1." & "TCD" _
                & " " & "  and" & " " _
                & "  " & "HCD" & "=" & "tb1." & "HCD" & ")" & "=1" _
                & " " & "and" & "  " & "(" _
                & "tb1.HCD" & "<>'901'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'902'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'903'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'904'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'905'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'906'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'907'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'908'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'909'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'910'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'911'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'912'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'913'" & " " _
                & "and" & " " _
                & "tb1.HCD" & "<>'914'" & ")"
        Else
            ' Same filters plus tb1.HCD = Val(insurer number). A non-numeric insurer number yields
            ' HCD=0, which selects insurer 0 rather than all insurers.
            SQL = SQL & " where " _
                & " tb1.NENDO" & " between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and " & "'" & Replace(g終了年度, "'", "''") & "'" _
                & "   " & "and" & "   " _
                & "tb1." & "TCD" & "=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & "   " & "and" & "   " _
                & "tb1." & "HCD" & "=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and " _
                & "  EXISTS(SELECT " & "HCD FROM 保険者マスタ WHERE " _
                & "HCD" & " =  " & "tb1." & "HCD" _
                & " and " & "TCD" & "=" & "tb1." & "TCD" & ") " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where " & "TCD" & "=" & "tb1." & "TCD" _
                & "   and   " _
                & "HCD" & "=" & "tb1." & "HCD" & ")" _
                & "=1" _
                & " and  " & "(" _
                & "tb1." & "HCD" & "<>'901'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'902'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'903'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'904'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'905'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'906'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'907'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'908'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'909'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'910'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'911'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'912'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'913'" _
                & " " & "and" & " " _
                & "tb1." & "HCD" & "<>'914'" & ")" _
                & " "
        End If
        ' This False is never returned. A failure leaves through the Catch as an exception, so the
        ' caller sees either True or an exception.
        DNCOS33 = False
        Try

            ' The reader is disposed in Finally even if a row fails to convert midway. Records
            ' appended to ary before that failure stay there.
            rs1 = db.ExecuteSql2(SQL, -1)
            If rs1.HasRows = True Then
                Do Until rs1.Read = False
                    If IsDBNull(rs1("tb1_TUKI")) Then
                        w54年度 = Nothing
                    Else
                        w54年度 = rs1("tb1_TUKI")
                    End If
                    w年度 = rs1("tb1_NENDO")
                    ' OLDHCD is looked up per row, and "0" counts as no old code. A non-empty
                    ' value replaces HCD in the record and in keys4, while keys2 and the DIV
                    ' lookup still use the current HCD.
                    whcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs1("tb1_TCD") & " and " & "HCD=" & rs1("tb1_HCD"))
                    If whcd = "0" Then
                        whcd = ""
                    End If
                    Dim wKeyHCD As String = IIf(whcd <> "", whcd, rs1("tb1_HCD"))
                    ' DCNT is raised before the arrays grow, so index DCNT exists when it is
                    ' written. ReDim Preserve keeps earlier entries. keys0 is grown in step, but
                    ' this method never fills it.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)  'ソート時によく使う
                    ReDim Preserve keys1(DCNT)  'ソート時によく使う
                    ReDim Preserve keys2(DCNT)  'ソート時によく使う
                    ReDim Preserve keys3(DCNT)  'ソート時によく使う
                    ReDim Preserve keys4(DCNT)  'ソート時によく使う
                    ReDim Preserve keys5(DCNT)  'ソート時によく使う
                    wrec = ""
                    '西暦の下二桁をセット
                    wrec = wrec & GetWareki(rs1("tb1_NENDO")).Substring(5, 2)
                    wrec = wrec & "0000" '予備
                    ' Integer.Parse pads TCD to two digits and the key insurer code to three, e.g.
                    ' TCD 7 and HCD 12 give "07012". An OLDHCD that is not an integer makes
                    ' Integer.Parse throw.
                    wrec = wrec & Integer.Parse(rs1("tb1_TCD")).ToString("00").ToString
                    wrec = wrec & Integer.Parse(wKeyHCD).ToString("000").ToString
                    wrec = wrec & "C "
                    wrec = wrec & "33" 'レポートID
                    wrec = wrec & "2"
                    ' The creation date is today's date, so the same data exported on different
                    ' days gives different record text.
                    wrec = wrec & Date.Today.ToString("yyMMdd").ToString
                    wrec = wrec & "0000" '予備計
                    ' This is a one-character division field: HCD 0, 888 and 999 get "0", and the
                    ' others get the DIV column of 保険者マスタ. IIf evaluates both arms, so the DIV
                    ' lookup also runs for those three codes and its result is discarded.
                    wrec = wrec & IIf(rs1("tb1_HCD") = 0 Or rs1("tb1_HCD") = 888 Or rs1("tb1_HCD") = 999, "0",
                    (Refer("保険者マスタ", "DIV", "TCD=" & rs1("tb1_TCD") & " And " & "HCD" & "=" & rs1("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Three blank fills of 13, 13 and 8 characters bring the part before the
                    ' amounts to 61 characters.
                    wrec = wrec & "             "
                    wrec = wrec & "             "
                    wrec = wrec & "        "
                    ' Each amount takes 13 characters: a sign character ("0" for zero or positive,
                    ' "-" for negative) followed by the absolute value in 12 zero-padded digits.
                    ' For example, 567 gives "0000000000567" and -1234 gives "-000000001234".
                    ' Fifteen fields make 195 characters, so a record is 256 characters when every
                    ' part keeps its width. A magnitude over 12 digits widens its field and shifts
                    ' everything after it.
                    wrec = wrec & IIf(rs1("tb1_N0C481") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb1_N0C481") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb1_N0C481") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb1_N0C482") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb1_N0C482") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb1_N0C482") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb1_N0C483") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb1_N0C483") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb1_N0C483") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb1_N0C484") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb1_N0C484") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb1_N0C484") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb1_N0C485") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb1_N0C485") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb1_N0C485") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C486") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C486") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C486") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C487") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C487") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C487") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C488") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C488") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C488") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C489") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C489") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C489") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C490") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C490") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C490") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C491") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C491") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C491") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C492") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C492") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C492") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C493") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C493") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C493") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C494") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C494") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C494") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(rs1("tb2_N0C495") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs1("tb2_N0C495") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs1("tb2_N0C495") + 0)).ToString("000000000000"))
                    '保険者対象者調査は年度ベースで考える
                    If w54年度 = Nothing Then
                        ' The year key comes from w54年度 or w年度, which are read from each
                        ' row, so every record added by one call gets its own row's keys1.
                        keys1(DCNT) = w年度.ToString("yyyy") '年度セット
                    Else
                        ' When TUKI is present its year overrides NENDO, so the year key can
                        ' differ from the fiscal year in the record's first field.
                        keys1(DCNT) = w54年度.ToString("yyyy") '年度セット
                    End If

                    ' keys2 maps HCD 0 to "131", 999 to "132", 888 to "133" and any other insurer
                    ' to "231". It is based on the current HCD, not OLDHCD.
                    keys2(DCNT) = IIf(rs1("tb1_HCD") = 0, "131", IIf(rs1("tb1_HCD") = 999, "132", IIf(rs1("tb1_HCD") = 888, "133", "231"))) 'キー値
                    keys3(DCNT) = Integer.Parse(rs1("tb1_TCD")).ToString("00").ToString '県番号
                    ' keys3 and keys4 repeat the padded prefecture and key-insurer fields of the
                    ' record, so sorting on them agrees with the record text.
                    keys4(DCNT) = Integer.Parse(wKeyHCD).ToString("000").ToString '保険者
                    keys5(DCNT) = "33" 'レポートID
                    'データセット
                    ary(DCNT) = wrec
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNCOS33 " & ex.Message, ex)
        Finally
            If rs1 IsNot Nothing Then rs1.Dispose()
        End Try
        ' This line is also reached when the query returns no rows; DCNT and the arrays are then
        ' left unchanged.
        DNCOS33 = True
    End Function
End Class
End Namespace
