Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '============================================================================================
    'データ作成
    Public Function DNEOS07( _
                                        ByVal g開始年度 As String, _
                                        ByVal g終了年度 As String, _
                                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                                        ) As Boolean
        ' The reader is declared outside the Try so that the Finally block can dispose it whether
        ' reading finishes or throws.
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' OutData is cleared for each row and holds one fixed-width record of type 07 while it is
        ' built.
        Dim OutData As String = ""

        strSQL = "select "

        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        ' N0E097 to N0E105 are nine amount columns. The first five are always written, and the
        ' last four depend on the NENDO date.
        strSQL += ",tb1.N0E097 as tb1_N0E097"
        strSQL += ",tb1.N0E098 as tb1_N0E098"
        strSQL += ",tb1.N0E099 as tb1_N0E099"
        strSQL += ",tb1.N0E100 as tb1_N0E100"
        strSQL += ",tb1.N0E101 as tb1_N0E101"
        strSQL += ",tb1.N0E102 as tb1_N0E102"
        strSQL += ",tb1.N0E103 as tb1_N0E103"
        strSQL += ",tb1.N0E104 as tb1_N0E104"
        strSQL += ",tb1.N0E105 as tb1_N0E105"

        ' TUKI may be null. It is used only to choose the year in keys1.
        strSQL += ",tb1.TUKI As tb1_TUKI"

        strSQL += " from NENE0 as tb1 "
        ' Single quotes in the year text are doubled so the text stays inside its quoted SQL
        ' literal. A Nothing year is left as is and concatenates as an empty string.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        ' Under VB string comparison, both Nothing and "" select every insurer of the prefecture.
        ' Any other value restricts the query to that one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Rows must fall in the NENDO range, belong to the prefecture, have a matching 保険者マスタ
            ' row and have N_FPD = 1 in 報告マスタ, and HCD 901 to 914 are excluded. The prefecture
            ' number is inserted unquoted and unchanged. Calling ToString on a Nothing prefecture
            ' throws NullReferenceException before the Try, so that exception carries no "DNEOS07"
            ' prefix.
            strSQL += " where " & _
                                " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " & _
                                " and " & _
                                " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & _
                                " and " & _
                                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                " and " & _
                                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                                " and  " & _
                                " HCD=tb1.HCD)=1 " & _
                                " and " & _
                                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
                                "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
                                "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
                                "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' These are the same conditions as the other branch, with an added equality on HCD.
            ' The insurer number is also inserted unquoted and unchanged.
            strSQL += " where " & _
                                " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " & _
                                " and " & _
                                " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " & _
                                " and " & _
                                " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " & _
                                " and " & _
                                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                " and " & _
                                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                                " and  " & _
                                " HCD=tb1.HCD)=1 " & _
                                " and " & _
                                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
                                "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
                                "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
                                "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The Catch always rethrows, so the method either returns True or throws. This False is
        ' never seen by a caller.
        DNEOS07 = False
        Try
            rd = db.ExecuteSql2(strSQL, -1)

            ' An empty result adds nothing to the arrays, and the method still returns True.
            If rd.HasRows Then
                'OLDHCDが入力されている場合、OLDHCDをHCDとする。
                While rd.Read
                    ' New Date(0) equals the default Date value. It is kept when TUKI is null, and
                    ' the keys1 test below relies on that.
                    Dim w_TUKI As Date = New Date(0)
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        w_TUKI = rd("tb1_TUKI")
                    End If
                    ' With Option Strict Off, NENDO is converted implicitly to Date. A null NENDO
                    ' would throw here and be rewrapped by the Catch.
                    Dim w_NENDO As Date = rd("tb1_NENDO")

                    Dim w_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    ' An OLDHCD of "0" means there is no old number, so the row's own HCD is used.
                    If w_OLDHCD = "0" Then
                        w_OLDHCD = ""
                    End If
                    ' IIf evaluates both branches. The chosen value, either the old number or the
                    ' row's HCD, feeds the record and keys4.
                    Dim w_HCD As String = IIf(w_OLDHCD <> "", w_OLDHCD, rd("tb1_HCD"))
                    Dim i As Integer

                    ' DCNT grows before it is used, so index 0 of every array stays empty and this
                    ' call appends after the entries of earlier calls.
                    DCNT = DCNT + 1
                    ' All seven arrays are resized to the same length so that one index links a
                    ' record to its keys. Preserve keeps the earlier entries. If a later step of
                    ' this row throws, the slot has already been added but stays unfilled.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'ファイル出力
                    OutData = ""
                    ' The record starts with the two characters at index 5 of the GetWareki text.
                    ' A shorter result throws ArgumentOutOfRangeException.
                    OutData += GetWareki(CStr(rd("tb1_NENDO"))).Substring(5, 2)
                    OutData += "0000"
                    ' For example, TCD 1 gives "01" and HCD 23 gives "023". A value above the
                    ' width widens the field and shifts every later column.
                    OutData += Int32.Parse(rd("tb1_TCD")).ToString("00").ToString
                    OutData += Int32.Parse(w_HCD).ToString("000").ToString
                    OutData += "E "
                    ' This record type must match keys5 below.
                    OutData += "07"
                    OutData += "2"
                    ' The creation date is today's date, so the same data gives different lines on
                    ' different days.
                    OutData += System.DateTime.Today.ToString("yyMMdd").ToString

                    ' Next comes one character: "0" for HCD 0, 888 or 999, otherwise DIV from
                    ' 保険者マスタ, which is single-digit only when DIV is 0 to 9.
                    OutData += "0000"
                    '保険者区分の設定　2013/07/15 30対応
                    OutData += IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0).ToString("0").ToString)

                    ' These are blank fields of 13, 13 and 8 spaces.
                    OutData += "             " '1463
                    OutData += "             " '1464
                    OutData += "        " '1465

                    ' These are six 13-character amount fields that are always zero.
                    OutData += "0000000000000"
                    OutData += "0000000000000"
                    OutData += "0000000000000"
                    OutData += "0000000000000"
                    OutData += "0000000000000"
                    OutData += "0000000000000"

                    '被扶養者・配偶者出産育児一時金
                    If 0 <= rd("tb1_N0E097") Then
                        ' Each amount is a sign character followed by 12 digits. For example, 500
                        ' gives "0000000000500" and -1234 gives "-000000001234". A value with more
                        ' than 12 digits widens the field.
                        OutData += "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E097"))).ToString("000000000000")
                    Else
                        OutData += "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E097"))).ToString("000000000000")
                    End If
                    If 0 <= rd("tb1_N0E098") Then
                        '被扶養者葬祭費
                        OutData += "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E098"))).ToString("000000000000")
                    Else
                        '被扶養者葬祭費
                        OutData += "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E098"))).ToString("000000000000")
                    End If
                    If 0 <= rd("tb1_N0E099") Then
                        '被扶養者移送費
                        OutData += "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E099"))).ToString("000000000000")
                    Else
                        '被扶養者移送費
                        OutData += "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E099"))).ToString("000000000000")
                    End If
                    If 0 <= rd("tb1_N0E100") Then
                        '被扶養者傷病手当金
                        OutData += "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E100"))).ToString("000000000000")
                    Else
                        '被扶養者傷病手当金
                        OutData += "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E100"))).ToString("000000000000")
                    End If
                    ' The four fields after this one are written only when NENDO formatted as
                    ' yyyyMMdd sorts at or before "20010101". A later date writes "0000000000000".
                    ' Fixed-width text order matches date order here.
                    If 0 <= rd("tb1_N0E101") Then
                        '【新設】配偶者出産育児一時金
                        OutData += "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E101"))).ToString("000000000000")
                    Else
                        '【新設】配偶者出産育児一時金
                        OutData += "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E101"))).ToString("000000000000")
                    End If

                    '高額療養費貸付金
                    OutData += If(w_NENDO.ToString("yyyyMMdd") <= "20010101", IIf(0 <= rd("tb1_N0E102"), "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E102"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E102"))).ToString("000000000000")), "0000000000000")
                    '亡養費
                    OutData += If(w_NENDO.ToString("yyyyMMdd") <= "20010101", IIf(0 <= rd("tb1_N0E103"), "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E103"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E103"))).ToString("000000000000")), "0000000000000")
                    '家族葬祭費
                    OutData += If(w_NENDO.ToString("yyyyMMdd") <= "20010101", IIf(0 <= rd("tb1_N0E104"), "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E104"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E104"))).ToString("000000000000")), "0000000000000")
                    '家族移送費
                    OutData += If(w_NENDO.ToString("yyyyMMdd") <= "20010101", IIf(0 <= rd("tb1_N0E105"), "0" & Math.Abs(Decimal.Parse(rd("tb1_N0E105"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0E105"))).ToString("000000000000")), "0000000000000")


                    ' This compares against the default Date left at the start of the loop, so a
                    ' null TUKI falls back to the NENDO year.
                    If w_TUKI = Nothing Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    ' The category key uses the row's own HCD, not the old number. 0 gives 151,
                    ' 999 gives 152, 888 gives 153, and any other value gives 251.
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "151", IIf(rd("tb1_HCD") = 999, "152", IIf(rd("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Int32.Parse(rd("tb1_TCD")).ToString("00").ToString
                    ' This uses the same formatting as the record, so keys4 matches the insurer
                    ' field written into the line.
                    keys4(DCNT) = Int32.Parse(w_HCD).ToString("000").ToString
                    keys5(DCNT) = "07"
                    ' The record is stored only after all of its keys are set.
                    ary(DCNT) = OutData
                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception stays as
            ' InnerException.
            Throw New Exception("DNEOS07 " + ex.Message, ex)
        Finally
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try
        ' This is reached only when no exception escaped the Try.
        DNEOS07 = True
    End Function
End Class
End Namespace
