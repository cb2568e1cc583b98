' Reads yearly rows from NENB3 for a range of NENDO values and one TCD, optionally narrowed to one
' HCD, and turns each row into a fixed-width text record. Rows are kept only when a 保険者マスタ row
' exists for the same TCD and HCD, 報告マスタ has N_FPD = 1 for them, and HCD is not one of '901' to
' '914'. Each record goes into the class-level array ary, with sort or grouping keys in keys1 to
' keys5 at the same DCNT index. Records are appended after whatever DCNT already counts, so
' repeated calls accumulate. The function returns True when it completes, and any failure surfaces
' as a wrapped exception.
Option Strict Off
Imports System.Data.Odbc
Imports System.IO.Path

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '高額以外
    '処理年度
    '処理年月
    '都道府県番号
    '保険者番号
    '事業所番号

    '高額以外


    Public Function DNB3OS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim SQL As String
        Dim RS As OdbcDataReader = Nothing

        ' Single quotes are doubled because both year values are placed inside quoted SQL string
        ' literals.
        Dim s開始年度 As String = g開始年度.Replace("'", "''")
        Dim s終了年度 As String = g終了年度.Replace("'", "''")
        ' Integer.Parse makes the TCD numeric before it is written unquoted into the SQL, so "07"
        ' becomes 7. Non-numeric input throws before any query runs.
        Dim sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString

        SQL = ""
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.N0Q016 as tb1_N0Q016"
        SQL = SQL & ",tb1.N0Q017 as tb1_N0Q017"
        SQL = SQL & ",tb1.N0Q018 as tb1_N0Q018"
        SQL = SQL & ",tb1.N0Q019 as tb1_N0Q019"
        SQL = SQL & ",tb1.N0Q020 as tb1_N0Q020"
        SQL = SQL & ",tb1.N0Q021 as tb1_N0Q021"
        SQL = SQL & ",tb1.N0Q022 as tb1_N0Q022"
        SQL = SQL & ",tb1.N0Q023 as tb1_N0Q023"
        SQL = SQL & ",tb1.N0Q024 as tb1_N0Q024"
        SQL = SQL & ",tb1.N0Q025 as tb1_N0Q025"
        SQL = SQL & ",tb1.N0Q026 as tb1_N0Q026"
        SQL = SQL & ",tb1.N0Q027 as tb1_N0Q027"
        SQL = SQL & ",tb1.N0Q028 as tb1_N0Q028"
        SQL = SQL & ",tb1.N0Q029 as tb1_N0Q029"
        SQL = SQL & ",tb1.N0Q030 as tb1_N0Q030"
        '******************訂正対応 2021/1/21*********************
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"  '**************訂正対応 2021/1/21**********************
        SQL = SQL & " from NENB3 as tb1 "    'from.1

        ' An empty HCD argument selects every HCD for the TCD. Otherwise the else branch parses it
        ' and adds an exact HCD match. Both branches share the master-existence, N_FPD and 901–914
        ' exclusion conditions.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then 'where.10
            SQL = SQL & " where " & " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "' " & "  and " & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
               " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
               "  and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
               " and   HCD=tb1.HCD)=1" & _
                " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" 'where.13
        Else
            SQL = SQL & " where " & " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "' " & "  and " & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
               "   and  " & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
               " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
               "  and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
               " and   HCD=tb1.HCD)=1" & _
                " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "  'where.13
        End If                                                  'where.10

        DNB3OS02 = False

        Try

            RS = db.ExecuteSql2(SQL, -1)

            If RS.HasRows Then    'if.20

                '##20160312追加

                While RS.Read = True   'while.1
                    '##20160312追加
                    Dim tmpDate As DateTime = New DateTime(0) '20160312追加
                    ' tmpDate starts at tick 0, which equals DateTime.MinValue. A null TUKI leaves
                    ' it unchanged, and keys1 then falls back to the NENDO year.
                    If Not IsDBNull(RS.Item("tb1_TUKI")) Then
                        tmpDate = RS.Item("tb1_TUKI")
                    End If
                    ' With Option Strict Off, NENDO is converted implicitly to a DateTime, so the
                    ' column value must be convertible to a date or the row throws.
                    Dim minDate As DateTime = RS.Item("tb1_NENDO")
                    '### 20200803 保険者内の集約 ########################
                    Dim strhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS.Item("tb1_TCD") & " and " & "HCD=" & RS.Item("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as no OLDHCD. When one is present, it
                    ' replaces the row's HCD in the record and in keys4, so rows are grouped under
                    ' the older code. For example, HCD 123 with OLDHCD 45 yields "045".
                    If strhcd = "0" Then strhcd = ""
                    Dim hcd As String = IIf(strhcd <> "", strhcd, RS.Item("tb1_HCD"))

                    ' DCNT is raised first and every array is then resized to it, so index DCNT is
                    ' valid in all of them. ReDim Preserve keeps earlier entries.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)

                    Dim idate As DateTime

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The SQL variable is reused as the record buffer once the query has run. The
                    ' header is two characters taken from the GetWareki result at offset 5, then
                    ' "0000", a two-digit TCD, a three-digit HCD, "B3", "02", "2", today's yyMMdd,
                    ' "0000", the DIV value and 34 spaces.
                    SQL = ""
                    SQL = SQL & GetWareki(RS.Item("tb1_NENDO")).Substring(5, 2)
                    SQL = SQL & "0000"
                    SQL = SQL & Integer.Parse(RS.Item("tb1_TCD")).ToString("00").ToString
                    SQL = SQL & Integer.Parse(hcd).ToString("000").ToString
                    SQL = SQL & "B3"
                    SQL = SQL & "02"
                    SQL = SQL & "2"
                    idate = Date.Today
                    ' Date.Today is used, so the same data produces different records on different
                    ' days.
                    SQL = SQL & idate.ToString("yyMMdd").ToString
                    SQL = SQL & "0000"
                    ' HCD 0, 888 and 999 get "0". Any other HCD gets DIV from 保険者マスタ, rounded to a
                    ' whole number. IIf evaluates both branches, so the Refer lookup and CDbl run
                    ' even for those three codes, and CDbl must succeed on the result.
                    SQL = SQL & IIf((RS.Item("tb1_HCD") = 0 Or RS.Item("tb1_HCD") = 888 Or RS.Item("tb1_HCD") = 999), "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & RS.Item("tb1_TCD") & " And " & "HCD" & "=" & RS.Item("tb1_HCD"))).ToString("0").ToString)
                    SQL = SQL & "             "
                    SQL = SQL & "             "
                    SQL = SQL & "        "

                    ' Each amount field is 13 characters: "0" for zero or positive values, or "-"
                    ' for negative ones, followed by the absolute value padded to 12 digits. For
                    ' example, -1234 becomes "-000000001234". Fractions are rounded by the format,
                    ' and values above 12 digits lengthen the field and shift everything after it.
                    SQL = SQL & IIf(RS.Item("tb1_N0Q016") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q016"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q016"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q017") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q017"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q017"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q018") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q018"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q018"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q019") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q019"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q019"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q020") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q020"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q020"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q021") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q021"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q021"))).ToString("000000000000"))
                    ' N0Q022 through N0Q027 are multiplied by 100 before formatting, so 12.34 is
                    ' written as "0000000001234".
                    SQL = SQL & IIf(RS.Item("tb1_N0Q022") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q022") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q022") * 100)).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q023") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q023") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q023") * 100)).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q024") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q024") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q024") * 100)).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q025") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q025") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q025") * 100)).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q026") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q026") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q026") * 100)).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q027") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q027") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q027") * 100)).ToString("000000000000"))
                    ' N0Q028 through N0Q030 return to unscaled values, like N0Q016 through N0Q021.
                    SQL = SQL & IIf(RS.Item("tb1_N0Q028") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q028"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q028"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q029") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q029"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q029"))).ToString("000000000000"))
                    SQL = SQL & IIf(RS.Item("tb1_N0Q030") >= 0, "0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q030"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0Q030"))).ToString("000000000000"))

                    '##20160312追加
                    If tmpDate = DateTime.MinValue Then '20160312追加
                        ' keys1 holds the four-digit year from TUKI when it was present, otherwise
                        ' from NENDO.
                        keys1(DCNT) = minDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = tmpDate.ToString("yyyy")
                    End If
                    '##20160312追加
                    keys2(DCNT) = "223"
                    ' keys3 and keys4 use the same zero-padded TCD and HCD as the record header,
                    ' so the keys match the record text.
                    keys3(DCNT) = Integer.Parse(RS.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "02"

                    ' The record is stored at the same index as its keys, which keeps all the
                    ' arrays parallel.
                    ary(DCNT) = SQL

                End While            'while.1

            End If              'if.20

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNB3OS02 " & ex.Message, ex)
        Finally
            ' The Finally block disposes the reader on both success and failure, including when no
            ' rows were returned.
            If RS IsNot Nothing Then
                Call RS.Dispose()
            End If
        End Try


        ' This line is reached only when no exception was thrown, including the case of zero
        ' matching rows.
        DNB3OS02 = True
    End Function
End Class
End Namespace
