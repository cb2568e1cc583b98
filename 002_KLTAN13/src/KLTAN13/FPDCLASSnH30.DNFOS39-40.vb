' Two routines read yearly rows from NENF0 for one TCD, and optionally one HCD, and turn each row
' into a fixed-width text record plus sort keys. DNFOS39 and DNFOS40 differ only in the code
' written into the record and keys5 ("39" or "40") and in the amount field: DNFOS39 fills it from
' NENF05.N0F571, while DNFOS40 leaves it zero. Both append to the class-level arrays ary and keys0
' through keys5 and the counter DCNT. Calling them one after another therefore adds records from
' each call rather than replacing them. Each returns True when it finishes and rethrows any query
' or row failure with its own name prepended.
Imports KLTAN13.CLASS1
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Builds one record per matching NENF0 row for years g開始年度 through g終了年度; an empty
    ''' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ means every HCD of the given TCD. The code arguments go through Integer.Parse
    ''' while the SQL is built, before the Try, so a non-numeric value throws an unwrapped
    ''' FormatException and nothing is appended.
    ''' </summary>
    Public Function DNFOS39(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RET As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim SC As String = ""
        Dim sc2 As String = ""
        SC = "select "
        SC += " tb1.NENDO as tb1_NENDO"
        SC += ",tb1.TCD as tb1_TCD"
        SC += ",tb1.HCD as tb1_HCD"
        SC += ",tb1.TUKI As tb1_TUKI"
        SC += " from NENF0 as tb1 "

        ' Both branches apply the same filters. NENDO must fall within the quoted range, with
        ' single quotes doubled. The TCD/HCD pair must exist in 保険者マスタ, and 報告マスタ.N_FPD must be 1
        ' for it, so a pair with no 報告マスタ row is dropped. HCD '901' to '914' are excluded. The
        ' else branch adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SC += " where " &
                          " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                  "   and " &
                  "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                  " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SC += " where " &
                              " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                      "   and " &
                      "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                      "   and " &
                      "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                      " and " &
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                      " and " &
                      "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                      "  and " &
                      "  HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        RET = False
        Try
            rd = db.ExecuteSql2(SC, -1)
            If rd.HasRows = True Then
                While rd.Read = True
                    ' p and nendo are read from each row, so every record from this call
                    ' gets the keys1 year of its own row.
                    Dim p As New DateTime(0)
                    ' When TUKI is NULL, p stays at DateTime(0), which equals Nothing for a Date;
                    ' the keys1 step relies on that to fall back to NENDO.
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        p = rd("tb1_TUKI")
                    End If

                    Dim nendo As Date = rd("tb1_NENDO")
                    Dim w_HCD As String
                    ' OLDHCD, when set, replaces the row's HCD as the insurer number in the record
                    ' and keys4, and an OLDHCD of "0" counts as unset. Example: HCD 5 with OLDHCD
                    ' 123 gives "123", and with OLDHCD 0 gives "005".
                    w_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If w_HCD = "0" Then w_HCD = ""
                    Dim W_HOKEN As String = IIf(w_HCD <> "", w_HCD, rd("tb1_HCD"))
                    ' The N0F571 value is forced numeric by + 0 and stored back as a string; it
                    ' becomes the signed amount field further down.
                    Dim SEITEITEN As String = Refer("NENF05", "N0F571", "NENDO='" & rd("tb1_NENDO") & "'" & " And " & "TCD" & "=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0
                    ' DCNT is advanced before every ReDim Preserve, so all arrays share the same
                    ' upper bound and this row's values go at index DCNT, after whatever earlier
                    ' calls left there.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    Dim w_syori_year As Integer
                    Dim w_today As Date
                    Dim w_d As Double
                    Dim w_kingaku As Decimal
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sc2 = ""
                    ' The record starts with two characters taken at offset 5 of GetWareki's
                    ' result for NENDO; that result must be at least seven characters long or
                    ' Substring throws. Next come "0000", TCD as two digits and the insurer number
                    ' as three digits.
                    sc2 += GetWareki(rd("tb1_NENDO")).Substring(5, 2)
                    sc2 += "0000"
                    w_syori_year = Integer.Parse(rd("tb1_TCD"))
                    sc2 += w_syori_year.ToString("00").ToString
                    w_syori_year = Integer.Parse(W_HOKEN)
                    sc2 += w_syori_year.ToString("000").ToString
                    ' These are fixed fields: "F ", file code 39, "2", then today's date as
                    ' yyMMdd. The same rows exported on different days therefore give different
                    ' records.
                    sc2 += "F "
                    sc2 += "39"
                    sc2 += "2"
                    w_today = Date.Today
                    sc2 += w_today.ToString("yyMMdd").ToString
                    sc2 += "0000"
                    w_d = Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0
                    ' DIV is written as one rounded digit, except that HCD 0, 888 and 999 always
                    ' write "0". IIf evaluates both branches, so the DIV lookup and its formatting
                    ' still run for those rows.
                    sc2 &= IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", w_d.ToString("0").ToString)
                    ' Thirty-four spaces of blank fields follow.
                    sc2 += "             "
                    sc2 += "             "
                    sc2 += "        "
                    ' The amount field is one sign character ("0" for zero or positive, "-" for
                    ' negative) followed by the absolute value padded to twelve digits and rounded
                    ' to a whole number by the format. Example: -1234 gives "-000000001234", and
                    ' 5000 gives "0000000005000".
                    w_kingaku = Math.Abs(Decimal.Parse(SEITEITEN + 0))
                    sc2 &= IIf(SEITEITEN + 0 >= 0, "0" & w_kingaku.ToString("000000000000"), "-" & w_kingaku.ToString("000000000000"))
                    ' Fourteen zero-filled 13-character fields close the record. With a one-digit
                    ' DIV, the record is 27 + 34 + 13 + 182 = 256 characters.
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"

                    ' keys1 is the four-digit year of TUKI when present, otherwise of NENDO.
                    If p = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = p.ToString("yyyy")
                    End If

                    ' keys2 classifies the row by HCD: 0 gives "161", 999 gives "162", 888 gives
                    ' "163", and any other HCD gives "261". keys3 and keys4 repeat the zero-padded
                    ' TCD and insurer number from the record.
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "161", IIf(rd("tb1_HCD") = 999, "162", IIf(rd("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(W_HOKEN).ToString("000").ToString
                    keys5(DCNT) = "39"
                    ary(DCNT) = sc2

                End While
            End If
            ' GoTo RTN leaves the Try after Finally has disposed the reader. The label is only
            ' reached on success, so the function never returns False.
            GoTo RTN
        Catch ex As Exception
            ' Keeps the original error as the inner exception. Rows already appended, and arrays
            ' already grown for the failing row, are not rolled back.
            Throw New Exception("DNFOS39 " & ex.Message, ex)

        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
RTN:
        RET = True
        Return RET
    End Function  '■ファイル０３（39.4.3版）：国保ファイル出力（PDFデータ）

    ''' <summary>
    ''' Uses the same query, filters and record layout as DNFOS39, but writes file code 40 and makes
    ''' no NENF05 lookup.
    ''' </summary>
    Public Function DNFOS40(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RET As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim SC As String = ""
        Dim sc2 As String = ""
        SC = "select "
        SC += " tb1.NENDO as tb1_NENDO"
        SC += ",tb1.TCD as tb1_TCD"
        SC += ",tb1.HCD as tb1_HCD"
        SC += ",tb1.TUKI As tb1_TUKI"
        SC += " from NENF0 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SC += " where " &
                          " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                  "   and " &
                  "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                  " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &
                  "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SC += " where " &
                              " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                      "   and " &
                      "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                      "   and " &
                      "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                      " and " &
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                      " and " &
                      "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                      "  and " &
                      "  HCD=tb1.HCD)=1" &
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        RET = False
        Try
            rd = db.ExecuteSql2(SC, -1)
            If rd.HasRows = True Then
                While rd.Read = True
                    Dim p As New DateTime(0)
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        p = rd("tb1_TUKI")
                    End If

                    Dim nendo As Date = rd("tb1_NENDO")
                    Dim w_HCD As String
                    w_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If w_HCD = "0" Then w_HCD = ""
                    Dim W_HOKEN As String = IIf(w_HCD <> "", w_HCD, rd("tb1_HCD"))
                    ' Grows the shared arrays the same way as DNFOS39, with DCNT advanced first,
                    ' so records from both routines follow one another in call order.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    Dim w_syori_year As Integer
                    Dim w_today As Date
                    Dim w_d As Double
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sc2 = ""
                    sc2 += GetWareki(rd("tb1_NENDO")).Substring(5, 2)
                    sc2 += "0000"
                    w_syori_year = Integer.Parse(rd("tb1_TCD"))
                    sc2 += w_syori_year.ToString("00").ToString
                    w_syori_year = Integer.Parse(W_HOKEN)
                    sc2 += w_syori_year.ToString("000").ToString
                    sc2 += "F "
                    ' Code 40 is the only field that differs from DNFOS39 before the blank fields.
                    sc2 += "40"
                    sc2 += "2"
                    w_today = Date.Today
                    sc2 += w_today.ToString("yyMMdd").ToString
                    sc2 += "0000"
                    w_d = Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0
                    sc2 &= IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", w_d.ToString("0").ToString)
                    sc2 += "             "
                    sc2 += "             "
                    sc2 += "        "
                    ' Fifteen zero fields take the place of DNFOS39's signed amount and its
                    ' fourteen zeros. This keeps the record at 61 + 195 = 256 characters when DIV
                    ' is one digit.
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    sc2 += "0000000000000"
                    ' Uses the same fallback as DNFOS39: a NULL TUKI leaves p equal to Nothing, so
                    ' NENDO's year is used.
                    If p = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = p.ToString("yyyy")
                    End If

                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "161", IIf(rd("tb1_HCD") = 999, "162", IIf(rd("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(W_HOKEN).ToString("000").ToString
                    ' keys5 carries "40", so these entries can be told apart from DNFOS39's "39"
                    ' entries in the shared arrays.
                    keys5(DCNT) = "40"
                    ary(DCNT) = sc2

                End While
            End If
            ' Success follows the same path as DNFOS39: the function returns True, and failures
            ' surface only as exceptions.
            GoTo RTN
        Catch ex As Exception
            ' Wraps the error the same way as DNFOS39, with a "DNFOS40 " prefix on the message.
            Throw New Exception("DNFOS40 " & ex.Message, ex)

        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
RTN:
        RET = True
        Return RET
    End Function  '■ファイル０３（40.4.3版）：国保ファイル出力（PDFデータ）
End Class
End Namespace
