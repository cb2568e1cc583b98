' Both functions read NENE2 rows for a year range and one prefecture code (optionally one insurer
' code) and turn each row into a fixed-width text record. Each record is appended to the
' class-level array ary, and matching sort keys go into keys1–keys5. DCNT is raised by one per
' row, and every array is resized to it, so repeated calls keep adding after earlier rows. The two
' functions differ in the two-digit code written into the record and into keys5 ("10" or "11") and
' in the name used in error messages. Each returns True once all rows are appended, and otherwise
' raises a wrapped exception.
Option Strict Off
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Years are compared as quoted strings with single quotes doubled. Prefecture and insurer
    ''' codes pass through Val, so non-numeric text becomes 0. An empty insurer code selects every
    ''' insurer of the prefecture.
    ''' </summary>
    Public Function DNE2OS10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim PrnWork As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE2 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row qualifies only if it has a matching 保険者マスタ entry and the 報告マスタ N_FPD for the
            ' same TCD/HCD equals 1. If no 報告マスタ row exists, the subquery yields NULL, the
            ' comparison is not true, and the row is dropped. HCD values '901' to '914' are also
            ' excluded.
            strSQL += " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS" _
                        & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                        & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the other branch, with HCD also fixed to the numeric value of the
            ' insurer argument.
            strSQL += " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS" _
                        & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                        & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS10 = False
        Try
            RS = db.ExecuteSql2(strSQL, -1)
            If RS.HasRows = True Then
                While RS.Read = True
                    ' New Date equals Date.MinValue, so a NULL TUKI keeps this value and keys1
                    ' later falls back to the NENDO year.
                    Dim tuki As Date = New Date
                    If Not (IsDBNull(RS("tb1_TUKI"))) Then
                        tuki = RS("tb1_TUKI")
                    End If
                    ' With Option Strict Off, NENDO is converted to Date implicitly, and a value
                    ' that cannot convert throws inside the Try and is wrapped.
                    Dim nendo As Date = RS("tb1_NENDO")

                    ' A non-empty OLDHCD other than "0" replaces HCD in the record and in keys4.
                    ' The DIV lookup and the IIf test below still use the row's own HCD.
                    Dim OLDHCD As String = Refer("保険者マスタ" _
                                , "OLDHCD" _
                                , "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, RS("tb1_HCD"))

                    ' DCNT is incremented before the resize, so this row lands at index DCNT. All
                    ' arrays stay the same length, and keys0 is grown but never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    PrnWork = ""
                    ' Takes two characters starting at index 5 of the GetWareki result, so a
                    ' result shorter than seven characters makes Substring throw.
                    PrnWork += GetWareki(CStr(RS("tb1_NENDO"))).Substring(5, 2)
                    PrnWork += "0000"                                           '000  
                    ' Codes are zero-padded: TCD 7 gives "07", and HCD 12 gives "012". Int32.Parse
                    ' throws if an OLDHCD value is not numeric.
                    PrnWork += Int32.Parse(CStr(RS("tb1_TCD"))).ToString("00").ToString '00   
                    PrnWork += Int32.Parse(HCD).ToString("000").ToString    '000  
                    PrnWork += "E2"                                             '07 ﾚｾﾌﾟﾄE
                    PrnWork += "10"                                             '10 ﾚｾﾌﾟﾄﾃﾞｰﾀ種類番号
                    PrnWork += "2"                                              '04 ﾃﾞｰﾀ種類ｺｰﾄﾞ
                    ' Six digits of today's date in year-month-day order, so records built on
                    ' different days differ here even for the same row.
                    PrnWork += Date.Today.ToString("yyMMdd").ToString       '06 作成年月日
                    PrnWork += "0000"                                           '04 作成曜日(他)
                    ' HCD 0, 888 or 999 writes "0". Otherwise DIV from 保険者マスタ is forced numeric by
                    ' "+ 0" and written without padding, so a DIV of 3 gives "3". IIf evaluates
                    ' both branches, so Refer runs even for the three special codes.
                    PrnWork &= IIf(RS("tb1_HCD") = 0 Or RS("tb1_HCD") = 888 Or RS("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " And " & "HCD" & "=" & RS("tb1_HCD")) + 0).ToString("0").ToString) '01 免)
                    ' Three blank fields (13, 13 and 8 spaces) are followed by fifteen zero-filled
                    ' 13-digit amounts. With a one-digit DIV, the record totals 256 characters: 27
                    ' for the header, 34 blank and 195 zeros.
                    PrnWork += "             "                                  '13 資格証ｶﾅﾅﾏｴ)
                    PrnWork += "             "                                  '13 資格証ｶﾅｲﾁﾒｲ)
                    PrnWork += "        "                                       '08 資格証生年月日)
                    PrnWork += "0000000000000"                                  '13 新戸数(A)
                    PrnWork += "0000000000000"                                  '13 新個人分(A)
                    PrnWork += "0000000000000"                                  '13
                    PrnWork += "0000000000000"                                  '13 新生計分(A)
                    PrnWork += "0000000000000"                                  '13 新一般(A)
                    PrnWork += "0000000000000"                                  '13 新老健(A)
                    PrnWork += "0000000000000"                                  '13 継続戸数(A)
                    PrnWork += "0000000000000"                                  '13 継続個人分(A)
                    PrnWork += "0000000000000"                                  '13 国保事業(A)
                    PrnWork += "0000000000000"                                  '13 後期高齢(A)
                    PrnWork += "0000000000000"                                  '13 前期高齢(A)
                    PrnWork += "0000000000000"                                  '13 生計分(A)
                    PrnWork += "0000000000000"                                  '13 一般(A)
                    PrnWork += "0000000000000"                                  '13 老健(A)
                    PrnWork += "0000000000000"                                  '13 特退(A)
                    ' keys1 is the four-digit year of TUKI when present, else of NENDO.
                    If tuki = Date.MinValue Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")                     '作表日（年）
                    End If
                    ' keys2 is constant for both functions, and keys5 repeats the record's
                    ' data-kind code, so rows from the two functions can be told apart by keys5.
                    keys2(DCNT) = "252"                                         '報告書種別
                    keys3(DCNT) = Int32.Parse(CStr(RS("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "10"                                          '調整額

                    ary(DCNT) = PrnWork
                End While
            End If
            ' Leaves the Try, runs Finally, and then sets the True result.
            Exit Try
        Catch ex As Exception
            ' Prefixes the function name and keeps the original exception as InnerException for
            ' callers.
            Throw New Exception("DNE2OS10 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        DNE2OS10 = True

    End Function

    ''' <summary>
    ''' Takes the same arguments and applies the same NENE2 filter as DNE2OS10, and appends to the
    ''' same shared arrays and counter.
    ''' </summary>
    Public Function DNE2OS11(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim PrnWork As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE2 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS" _
                        & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                        & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Insurer-specific branch, identical in conditions to the one in DNE2OS10.
            strSQL += " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS" _
                        & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                        & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS11 = False
        Try
            ' Zero qualifying rows leave DCNT and all arrays untouched, and the function still
            ' returns True.
            RS = db.ExecuteSql2(strSQL, -1)
            If RS.HasRows = True Then
                While RS.Read = True
                    Dim tuki As Date = New Date
                    If Not (IsDBNull(RS("tb1_TUKI"))) Then
                        tuki = RS("tb1_TUKI")
                    End If
                    Dim nendo As Date = RS("tb1_NENDO")

                    Dim OLDHCD As String = Refer("保険者マスタ" _
                                , "OLDHCD" _
                                , "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    ' HCD holds the replacement code when OLDHCD is usable. It feeds the padded
                    ' code in the record and keys4, while DIV is still looked up with the row's
                    ' HCD.
                    Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, RS("tb1_HCD"))

                    ' Appends after any rows added earlier, including rows from DNE2OS10 if it ran
                    ' first in the same object.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    PrnWork = ""
                    PrnWork += GetWareki(CStr(RS("tb1_NENDO"))).Substring(5, 2)
                    PrnWork += "0000"                                           '000  
                    PrnWork += Int32.Parse(CStr(RS("tb1_TCD"))).ToString("00").ToString '00   
                    PrnWork += Int32.Parse(HCD).ToString("000").ToString    '000  
                    PrnWork += "E2"                                             '07 ﾚｾﾌﾟﾄE
                    ' "11" here is the only byte-level difference from DNE2OS10's record, at the
                    ' same offset after "E2".
                    PrnWork += "11"                                             '11 ﾚｾﾌﾟﾄﾃﾞｰﾀ種類番号
                    PrnWork += "2"                                              '04 ﾃﾞｰﾀ種類ｺｰﾄﾞ
                    PrnWork += Date.Today.ToString("yyMMdd").ToString       '06 作成年月日
                    PrnWork += "0000"                                           '04 作成曜日(他)
                    ' Same special-code rule as DNE2OS10: 0, 888 and 999 give "0", and other codes
                    ' give the unpadded DIV value.
                    PrnWork &= IIf(RS("tb1_HCD") = 0 Or RS("tb1_HCD") = 888 Or RS("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " And " & "HCD" & "=" & RS("tb1_HCD")) + 0).ToString("0").ToString) '01 免)
                    PrnWork += "             "                                  '13 資格証ｶﾅﾅﾏｴ)
                    PrnWork += "             "                                  '13 資格証ｶﾅｲﾁﾒｲ)
                    PrnWork += "        "                                       '08 資格証生年月日)
                    PrnWork += "0000000000000"                                  '13 新戸数(A)
                    PrnWork += "0000000000000"                                  '13 新個人分(A)
                    PrnWork += "0000000000000"                                  '13
                    PrnWork += "0000000000000"                                  '13 新生計分(A)
                    PrnWork += "0000000000000"                                  '13 新一般(A)
                    PrnWork += "0000000000000"                                  '13 新老健(A)
                    PrnWork += "0000000000000"                                  '13 継続戸数(A)
                    PrnWork += "0000000000000"                                  '13 継続個人分(A)
                    PrnWork += "0000000000000"                                  '13 国保事業(A)
                    PrnWork += "0000000000000"                                  '13 後期高齢(A)
                    PrnWork += "0000000000000"                                  '13 前期高齢(A)
                    PrnWork += "0000000000000"                                  '13 生計分(A)
                    PrnWork += "0000000000000"                                  '13 一般(A)
                    PrnWork += "0000000000000"                                  '13 老健(A)
                    PrnWork += "0000000000000"                                  '13 特退(A)
                    ' Date.MinValue here means TUKI was NULL in the row.
                    If tuki = Date.MinValue Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")                     '作表日（年）
                    End If
                    keys2(DCNT) = "252"                                         '報告書種別
                    keys3(DCNT) = Int32.Parse(CStr(RS("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString
                    ' keys5 mirrors the "11" written into the record.
                    keys5(DCNT) = "11"                                          '調整額

                    ary(DCNT) = PrnWork
                End While
            End If
            Exit Try
        Catch ex As Exception
            ' Error text starts with DNE2OS11 so failures from the two functions can be
            ' distinguished.
            Throw New Exception("DNE2OS11 " + ex.Message, ex)
        Finally
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        ' Reached only when no exception escaped the loop.
        DNE2OS11 = True

    End Function

End Class
End Namespace
