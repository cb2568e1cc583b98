' Turns NENF03 rows for a range of years and one prefecture code, optionally narrowed to one
' insurer code, into fixed-width text records, and appends each record to the class-level array
' ary. Each record's keys go at the same index in keys1 to keys5, and all arrays grow by the
' shared counter DCNT. The method builds one SQL string and runs it through db.ExecuteSql2. For
' each row it maps the insurer to an aggregation code and a division digit through Refer lookups,
' then formats the record. Rows are added after whatever DCNT already counts, so earlier results
' from other calls are kept.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are quoted in a BETWEEN with single quotes doubled. The prefecture and
    ''' insurer codes pass through Val and CLng, so text like "12a" becomes 12 and empty text
    ''' becomes 0. An empty insurer code selects every insurer that passes the other filters.
    ''' </summary>
    Public Function DNFOS20(ByVal g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim SqlString As String = ""
        Dim strbud As String = ""

        ' Every column gets a tb1_ alias, and the row loop reads the columns only by these
        ' aliases, so a renamed alias must be changed in both places.
        SqlString = "select "
        SqlString += " tb1.NENDO as tb1_NENDO"
        SqlString += ",tb1.TCD as tb1_TCD"
        SqlString += ",tb1.HCD as tb1_HCD"

        SqlString += ",tb1.N0F286 as tb1_N0F286"
        SqlString += ",tb1.N0F287 as tb1_N0F287"
        SqlString += ",tb1.N0F288 as tb1_N0F288"
        SqlString += ",tb1.N0F289 as tb1_N0F289"
        SqlString += ",tb1.N0F290 as tb1_N0F290"
        SqlString += ",tb1.N0F291 as tb1_N0F291"
        SqlString += ",tb1.N0F292 as tb1_N0F292"
        SqlString += ",tb1.N0F293 as tb1_N0F293"
        SqlString += ",tb1.N0F294 as tb1_N0F294"
        SqlString += ",tb1.N0F295 as tb1_N0F295"
        SqlString += ",tb1.N0F296 as tb1_N0F296"
        SqlString += ",tb1.N0F297 as tb1_N0F297"
        SqlString += ",tb1.N0F298 as tb1_N0F298"
        SqlString += ",tb1.N0F299 as tb1_N0F299"
        SqlString += ",tb1.N0F300 as tb1_N0F300"

        SqlString += ",tb1.TUKI As tb1_TUKI"

        SqlString += " from NENF03 as tb1 "
        ' This branch filters on the year range and the prefecture. The insurer must also exist in
        ' 保険者マスタ under the same TCD, and its 報告マスタ N_FPD must equal 1. A pair with no 報告マスタ row
        ' gives NULL and is dropped. Codes 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlString = SqlString & _
                    " where " & _
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
              "  and  " & _
              " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & _
              " and  " & _
          " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
           " tb1.HCD and TCD=tb1.TCD) " & _
              " and  " & _
              " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
              " and  " & _
              " HCD=tb1.HCD)=1" & _
              " and " & _
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" & _
                                                        " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" & _
                                                        " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' These are the same filters plus an exact insurer match compared as a number. For
            ' example, "007" becomes tb1.HCD=7.
            SqlString = SqlString & _
                   " where " & _
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
             "  and  " & _
             " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & _
             "  " & _
             " and  " & _
             " tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString & _
             " and  " & _
         " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
          " tb1.HCD and TCD=tb1.TCD) " & _
             " and  " & _
             " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
             " and  " & _
             " HCD=tb1.HCD)=1" & _
             " and " & _
             " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" & _
                                                       " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" & _
                                                       " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Exceptions are rethrown below, so the function returns only after it reaches the final
        ' assignment of True.
        DNFOS20 = False
        Try
            reader = db.ExecuteSql2(SqlString, -1)

            If reader.HasRows Then
                While reader.Read
                    ' A new Date equals Nothing, and the null check before keys1 relies on that,
                    ' so a null TUKI stays recognisable.
                    Dim wTukin As Date = New Date
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        wTukin = reader("tb1_TUKI")
                    End If
                    Dim wNenden As Date = reader("tb1_NENDO")
                    ' An OLDHCD of "0" means no old code. The aggregation code then falls back to
                    ' the row's HCD: HCD 123 gives "123", while OLDHCD 45 gives "045".
                    Dim wHokenCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If wHokenCD = "0" Then
                        wHokenCD = ""
                    End If
                    Dim o健保集約コード As String = IIf(wHokenCD <> "", wHokenCD, reader("tb1_HCD"))

                    ' DCNT is raised first, and every parallel array is resized to that new upper
                    ' bound. The record and its keys therefore share index DCNT.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strbud = ""
                    ' This takes two characters at positions 5 and 6 of the GetWareki result, so
                    ' that result must be at least seven characters long.
                    strbud = strbud & GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    strbud = strbud & "0000"
                    ' The prefecture code is padded to two digits, so 1 gives "01". The
                    ' aggregation code on the next line is padded to three.
                    strbud = strbud & Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    strbud = strbud & Integer.Parse(o健保集約コード).ToString("000").ToString '健保集約コード（Cd）
                    strbud = strbud & "F "
                    strbud = strbud & "20"
                    strbud = strbud & "2"
                    strbud = strbud & Date.Today.ToString("yyMMdd").ToString  '作成月日(yymmdd)
                    strbud = strbud & "0000" '交換番号
                    ' The division digit is "0" for HCD 0, 888 or 999, and otherwise DIV from
                    ' 保険者マスタ. The format "0" does not cap the width, so a DIV of 12 writes two
                    ' characters and shifts every later field.
                    strbud = strbud & IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)

                    ' These three runs add 13, 13 and 8 spaces, 34 blank characters in all, before
                    ' the amount fields.
                    strbud = strbud & "             "
                    strbud = strbud & "             "
                    strbud = strbud & "        "
                    ' Each of the fifteen amounts N0F286 to N0F300 takes 13 characters, 195 in
                    ' all. The sign character is "0" for zero or positive and "-" for negative,
                    ' followed by the absolute value padded to 12 digits. For example, -1234 gives
                    ' "-000000001234" and 5 gives "0000000000005".
                    strbud = strbud & IIf((reader("tb1_N0F286") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F286") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F286") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F287") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F287") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F287") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F288") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F288") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F288") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F289") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F289") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F289") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F290") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F290") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F290") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F291") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F291") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F291") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F292") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F292") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F292") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F293") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F293") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F293") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F294") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F294") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F294") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F295") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F295") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F295") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F296") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F296") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F296") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F297") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F297") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F297") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F298") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F298") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F298") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F299") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F299") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F299") + 0)).ToString("000000000000"))
                    strbud = strbud & IIf((reader("tb1_N0F300") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F300") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F300") + 0)).ToString("000000000000"))

                    ' TUKI and NENDO are read from each row, so every row gets its own
                    ' year key. A null TUKI leaves wTukin at its default Date, and the key falls
                    ' back to the NENDO year.
                    If wTukin = Nothing Then
                        keys1(DCNT) = wNenden.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTukin.ToString("yyyy")
                    End If
                    ' The insurer category key is "161" for HCD 0, "162" for 999, "163" for 888
                    ' and "261" for any other code.
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "161", IIf(reader("tb1_HCD") = 999, "162", IIf(reader("tb1_HCD") = 888, "163", "261")))
                    ' keys3 and keys4 repeat the padded prefecture and aggregation codes already
                    ' in the record. keys5 matches the fixed "20" written at the same spot in
                    ' every record.
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(o健保集約コード).ToString("000").ToString
                    keys5(DCNT) = "20"

                    ' The record is stored last, at the same index as its keys.
                    ary(DCNT) = strbud
                End While 'ループ終了
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the inner exception is kept. Rows
            ' appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DNFOS20 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                ' The Finally block runs on both success and failure. The reader is still Nothing
                ' if ExecuteSql2 threw before it was assigned.
                reader.Dispose()
            End If
        End Try
        ' The function returns True even when the query matched no rows and nothing was appended.
        DNFOS20 = True

    End Function

End Class
End Namespace
