' Reads the yearly "総括表（その他）" amounts from NENC05 and turns each row into one fixed-width text
' record. The rows come from one prefecture and a range of fiscal years, and optionally from a
' single insurer. Each record is appended, with its sort/grouping keys, to the class-level arrays
' ary and keys0–keys5 at index DCNT. Because DCNT is only ever incremented, rows from earlier
' calls stay in place and each call adds after them. Database access goes through db.ExecuteSql2
' and the helper lookups Refer and GetWareki.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '   総括表（その他）
    Public Function DNCOS36(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block disposes a reader only when ExecuteSql2 actually
        ' returned one.
        Dim Reader As OdbcDataReader = Nothing
        Dim SR As String = ""
        Dim W61 As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop below reads the row by those
        ' aliases. That includes the fifteen amount columns N0C526–N0C540, which are emitted in
        ' this same order.
        SR = "select "
        SR &= " tb1.NENDO as tb1_NENDO"
        SR &= ",tb1.TCD as tb1_TCD"
        SR &= ",tb1.HCD as tb1_HCD"
        SR &= ",tb1.N0C526 as tb1_N0C526"
        SR &= ",tb1.N0C527 as tb1_N0C527"
        SR &= ",tb1.N0C528 as tb1_N0C528"
        SR &= ",tb1.N0C529 as tb1_N0C529"
        SR &= ",tb1.N0C530 as tb1_N0C530"
        SR &= ",tb1.N0C531 as tb1_N0C531"
        SR &= ",tb1.N0C532 as tb1_N0C532"
        SR &= ",tb1.N0C533 as tb1_N0C533"
        SR &= ",tb1.N0C534 as tb1_N0C534"
        SR &= ",tb1.N0C535 as tb1_N0C535"
        SR &= ",tb1.N0C536 as tb1_N0C536"
        SR &= ",tb1.N0C537 as tb1_N0C537"
        SR &= ",tb1.N0C538 as tb1_N0C538"
        SR &= ",tb1.N0C539 as tb1_N0C539"
        SR &= ",tb1.N0C540 as tb1_N0C540"
        SR &= ",tb1.TUKI As tb1_TUKI"
        SR &= " from NENC05 as tb1 "
        ' With no insurer number, every insurer of the prefecture qualifies. A row must have a
        ' matching 保険者マスタ entry and a 報告マスタ N_FPD of 1, and codes 901–914 are excluded. Only the
        ' year strings are quoted, with embedded quotes doubled. The prefecture number goes
        ' through Val, so "13" and "13x" both give 13, and non-numeric text gives 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SR &= " where " &
                  " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                  "   and " &
                  "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                  " and " &
                  "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
                  " tb1.HCD and TCD=tb1.TCD) " &
                  " and " &
                  "   (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                  "   and " &
                  "   HCD=tb1.HCD)=1 and " &
                  " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, narrowed to one insurer. The insurer number also
            ' passes through Val, so for example "007" becomes 7 before it is compared with HCD.
            SR &= " where " &
                       " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                       "   and " &
                       "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                       "   and " &
                       "   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                       " and " &
                       "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
                       " tb1.HCD and TCD=tb1.TCD) " &
                       " and " &
                       "   (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                       "   and " &
                       "   HCD=tb1.HCD)=1 and " &
                       " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Set back to True only after the loop ends. Any error is rethrown below, so a caller
        ' receives either True or an exception.
        DNCOS36 = False
        Try
            Reader = db.ExecuteSql2(SR, -1)
            ' A query with no rows appends nothing and still returns True.
            If Reader.HasRows = False Then
            Else
                Do While Reader.Read()
                    ' Stays at the default Date value when TUKI is null, and the keys1 choice
                    ' below tests for exactly that value.
                    Dim d As Date = New Date
                    If IsDBNull(Reader("tb1_TUKI")) Then
                    Else
                        d = (Reader("tb1_TUKI"))
                    End If
                    Dim e As Date = (Reader("tb1_NENDO"))
                    ' The old code from 保険者マスタ replaces HCD in the record and in keys4, unless it
                    ' is blank or "0". For example, OLDHCD "0" with HCD 12 gives n = "12".
                    Dim nn As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                    If nn = "0" Then
                        nn = ""
                    End If
                    Dim n As String = IIf(nn <> "", nn, Reader("tb1_HCD"))

                    ' DCNT is incremented before use, so this row lands at the new DCNT. ReDim
                    ' Preserve grows every array to that upper bound and keeps the earlier
                    ' entries. keys0 is resized here but never assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    W61 = ""
                    ' The record starts with the two characters at index 5 of GetWareki's result
                    ' for NENDO, then the fixed text "0000". After that come the prefecture as 2
                    ' digits and n as 3 digits, for example TCD 1 and n 7 give "01007". Then come
                    ' the fixed codes, today's date as yyMMdd, and "0000".
                    W61 = W61 & GetWareki(Reader("tb1_NENDO")).Substring(5, 2)
                    W61 = W61 & "0000"
                    W61 = W61 & Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    W61 = W61 & Integer.Parse(n).ToString("000").ToString
                    W61 = W61 & "C "
                    W61 = W61 & "36"
                    W61 = W61 & "2"
                    W61 = W61 & Date.Today.ToString("yyMMdd").ToString
                    W61 = W61 & "0000"
                    'boで、それれ以外での処理を区分
                    Dim bo As Boolean = Reader("tb1_HCD") = 0 Or Reader("tb1_HCD") = 888 Or Reader("tb1_HCD") = 999
                    Dim sD As String = "0"
                    Dim d31 As Double = Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " And " & "HCD" & "=" & Reader("tb1_HCD")) + 0
                    ' Those three codes always get "0" here. Any other code gets the DIV value
                    ' from 保険者マスタ, formatted without decimals. A one-digit DIV keeps the record at
                    ' 256 characters.
                    W61 = W61 & IIf(bo, sD, d31.ToString("0").ToString)
                    ' Together these add 34 blank characters between the header and the amounts.
                    W61 = W61 & "             "
                    W61 = W61 & "             "
                    W61 = W61 & "        "
                    ' Each amount takes 13 characters: a sign character, then the absolute value
                    ' padded to 12 digits. For example, -1234 becomes "-000000001234" and 5
                    ' becomes "0000000000005".
                    W61 = W61 & IIf(Reader("tb1_N0C526") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C526") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C526") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C527") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C527") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C527") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C528") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C528") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C528") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C529") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C529") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C529") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C530") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C530") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C530") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C531") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C531") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C531") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C532") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C532") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C532") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C533") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C533") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C533") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C534") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C534") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C534") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C535") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C535") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C535") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C536") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C536") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C536") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C537") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C537") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C537") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C538") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C538") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C538") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C539") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C539") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C539") + 0)).ToString("000000000000"))
                    W61 = W61 & IIf(Reader("tb1_N0C540") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C540") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C540") + 0)).ToString("000000000000"))
                    ' keys1 is the year of TUKI when one is present, and otherwise the year of
                    ' NENDO.
                    If d = New Date Then 'null値をセットしているキーは除外
                        keys1(DCNT) = e.ToString("yyyy")
                    Else
                        keys1(DCNT) = d.ToString("yyyy")
                    End If
                    ' Codes 0, 999 and 888 map to "131", "132" and "133" in that order, and every
                    ' other insurer gets "231".
                    keys2(DCNT) = IIf(Reader("tb1_HCD") = 0, "131", IIf(Reader("tb1_HCD") = 999, "132",
                                  IIf(Reader("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(n).ToString("000").ToString

                    ' The key "36" is the same literal written into the record body.
                    keys5(DCNT) = "36"
                    ary(DCNT) = W61
                Loop
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("DNCOS36 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
        DNCOS36 = True
    End Function

End Class
End Namespace
