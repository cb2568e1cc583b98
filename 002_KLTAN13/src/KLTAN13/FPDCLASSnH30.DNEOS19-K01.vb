' Builds fixed-width 256-character report records from yearly rows and appends each record, with
' its keys, to arrays held by the class. Each method builds a filtered query and reads the rows.
' For every row it grows ary and keys0 through keys5 to the new DCNT index and fills that slot, so
' the arrays stay the same length and a record and its keys share one index. DNEOS19 and DNEOS20
' read NENE0 per insurer and differ only in the code "19" or "20" written into the record and
' keys5. DNEOSK01 reads NENE県 and writes a fixed insurer 777 and code "01". Nothing here resets
' DCNT or the arrays, so successive calls keep appending to the same collection.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Appends one record per matching NENE0 row for the year range and prefecture, optionally
    ''' narrowed to one insurer. Any failure from the query, a lookup or a parse is rethrown with
    ''' "DNEOS19" before the message. Rows processed before the failure stay appended.
    ''' </summary>
    Function DNEOS19(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim vcstr As String = ""
        Dim rtn As Boolean

        ' Only the year, prefecture, insurer and month columns are read, and the aliases are the
        ' names the read loop indexes by.
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENE0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture, and otherwise the query
        ' also pins HCD. Both branches keep only insurers present in 保険者マスタ whose 報告マスタ N_FPD is
        ' 1, and both drop HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1" &
      " and " &
      " (tb1.HCD<>'901'" &
      " and tb1.HCD<>'902'" &
      " and tb1.HCD<>'903'" &
      " and tb1.HCD<>'904'" &
      " and tb1.HCD<>'905'" &
      " and tb1.HCD<>'906'" &
      " and tb1.HCD<>'907'" &
      " and tb1.HCD<>'908'" &
      " and tb1.HCD<>'909'" &
      " and tb1.HCD<>'910'" &
      " and tb1.HCD<>'911'" &
      " and tb1.HCD<>'912'" &
      " and tb1.HCD<>'913'" &
      " and tb1.HCD<>'914')"
        Else
            ' The prefecture and insurer numbers pass through Val, so text not starting with
            ' digits becomes 0: "13" gives TCD=13 and "x" gives TCD=0. The year bounds are instead
            ' quoted, with any single quote doubled.
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            "   and " &
            "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
      " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1" &
      " and " &
      " (tb1.HCD<>'901'" &
      " and tb1.HCD<>'902'" &
      " and tb1.HCD<>'903'" &
      " and tb1.HCD<>'904'" &
      " and tb1.HCD<>'905'" &
      " and tb1.HCD<>'906'" &
      " and tb1.HCD<>'907'" &
      " and tb1.HCD<>'908'" &
      " and tb1.HCD<>'909'" &
      " and tb1.HCD<>'910'" &
      " and tb1.HCD<>'911'" &
      " and tb1.HCD<>'912'" &
      " and tb1.HCD<>'913'" &
      " and tb1.HCD<>'914') "
        End If

        ' rtn becomes True only after the Try finishes, and every failure leaves through the
        ' rethrow, so the method never returns False.
        rtn = False
        Try
            ' The reader is disposed in Finally whether reading succeeds or throws.
            rs = db.ExecuteSql2(SQL, -1)
            ' TUKI and NENDO are taken from each row, so every record in this call gets its own
            ' row's keys1 year.
            If rs.HasRows Then

                While rs.Read
                    ' A default Date stands for a NULL month; the keys1 step later tests for it by
                    ' comparing with Nothing.
                    Dim TUKI1 As Date = New Date
                    If Not IsDBNull(rs("tb1_TUKI")) Then
                        TUKI1 = CType(rs("tb1_TUKI"), Date)
                    End If
                    ' NENDO is cast straight to Date, so a NULL year throws and aborts the call.
                    Dim NENDO1 As Date = CType(rs("tb1_NENDO"), Date)

                    ' The insurer written out is OLDHCD when that lookup gives a nonzero value,
                    ' else the row's own HCD: OLDHCD "0" or "" keeps HCD, while "123" writes 123.
                    Dim HCD2 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If HCD2 = "0" Then
                        HCD2 = ""
                    End If
                    Dim PDATA4 As String = IIf(HCD2 <> "", HCD2, rs("tb1_HCD"))
                    ' DCNT is incremented before the arrays grow, so the new record lands at index
                    ' DCNT. ReDim Preserve carries the earlier entries into each larger array,
                    ' once per row.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    vcstr = ""
                    ' The record opens with two characters from position 5 of the era-year text
                    ' for NENDO. A text shorter than seven characters makes Substring throw.
                    vcstr += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    vcstr += "0000"
                    ' Prefecture and insurer are zero-padded to two and three digits: TCD 1 gives
                    ' "01" and insurer 5 gives "005". Integer.Parse throws on a non-numeric value,
                    ' and the Catch rewraps that exception.
                    vcstr += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    vcstr += Integer.Parse(PDATA4).ToString("000").ToString
                    vcstr += "E "
                    ' Same value as keys5 below, so a record and its key agree on this code.
                    vcstr += "19"
                    vcstr += "2"
                    ' Today's date in yyMMdd form is embedded, so the same rows give different
                    ' records on different days.
                    vcstr += Date.Today.ToString("yyMMdd").ToString
                    vcstr += "0000"
                    ' The DIV digit is "0" for HCD 0, 888 and 999, and otherwise the 保険者マスタ DIV
                    ' value formatted with "0". IIf evaluates both branches, so the DIV lookup and
                    ' CDbl still run for those three codes and can throw there.
                    vcstr &= IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    ' After the DIV digit come 34 blanks, then 15 zero fields of 13 characters
                    ' each. With a one-digit DIV the record is 256 characters long.
                    vcstr += "             "
                    vcstr += "             "
                    vcstr += "        "
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"

                    If TUKI1 = Nothing Then
                        keys1(DCNT) = NENDO1.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI1.ToString("yyyy")
                    End If
                    ' keys2 groups rows by insurer code: HCD 0 gives 151, 999 gives 152, 888 gives
                    ' 153 and any other gives 251.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "151", IIf(rs("tb1_HCD") = 999, "152", IIf(rs("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the padded prefecture and insurer written into the
                    ' record, so the OLDHCD substitution applies to the key too.
                    keys4(DCNT) = Integer.Parse(PDATA4).ToString("000").ToString
                    keys5(DCNT) = "19"
                    ary(DCNT) = vcstr
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the prefix tells which of
            ' the three builders failed.
            Throw New Exception("DNEOS19" & " " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        rtn = True
        Return rtn
    End Function

    ''' <summary>
    ''' Matches DNEOS19 in query, lookups, layout and keys. Only the code "20" in the record and in
    ''' keys5 differs, and failures are prefixed "DNEOS20".
    ''' </summary>
    Function DNEOS20(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim vcstr As String = ""
        Dim rtn As Boolean

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENE0 as tb1 "
        ' Same filters as DNEOS19: an empty insurer number means all insurers of the prefecture,
        ' with HCD 901 through 914 excluded either way.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1" &
      " and " &
      " (tb1.HCD<>'901'" &
      " and tb1.HCD<>'902'" &
      " and tb1.HCD<>'903'" &
      " and tb1.HCD<>'904'" &
      " and tb1.HCD<>'905'" &
      " and tb1.HCD<>'906'" &
      " and tb1.HCD<>'907'" &
      " and tb1.HCD<>'908'" &
      " and tb1.HCD<>'909'" &
      " and tb1.HCD<>'910'" &
      " and tb1.HCD<>'911'" &
      " and tb1.HCD<>'912'" &
      " and tb1.HCD<>'913'" &
      " and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            "   and " &
            "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
      " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1" &
      " and " &
      " (tb1.HCD<>'901'" &
      " and tb1.HCD<>'902'" &
      " and tb1.HCD<>'903'" &
      " and tb1.HCD<>'904'" &
      " and tb1.HCD<>'905'" &
      " and tb1.HCD<>'906'" &
      " and tb1.HCD<>'907'" &
      " and tb1.HCD<>'908'" &
      " and tb1.HCD<>'909'" &
      " and tb1.HCD<>'910'" &
      " and tb1.HCD<>'911'" &
      " and tb1.HCD<>'912'" &
      " and tb1.HCD<>'913'" &
      " and tb1.HCD<>'914') "
        End If

        rtn = False
        Try
            rs = db.ExecuteSql2(SQL, -1)
            If rs.HasRows Then

                While rs.Read
                    Dim TUKI1 As Date = New Date
                    If Not IsDBNull(rs("tb1_TUKI")) Then
                        TUKI1 = CType(rs("tb1_TUKI"), Date)
                    End If
                    Dim NENDO1 As Date = CType(rs("tb1_NENDO"), Date)

                    ' OLDHCD replaces HCD only when it is nonzero, as in DNEOS19.
                    Dim HCD2 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If HCD2 = "0" Then
                        HCD2 = ""
                    End If
                    Dim PDATA4 As String = IIf(HCD2 <> "", HCD2, rs("tb1_HCD"))
                    ' Because DCNT is shared, these records follow those of any earlier call in
                    ' the same arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    vcstr = ""
                    vcstr += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    vcstr += "0000"
                    vcstr += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    vcstr += Integer.Parse(PDATA4).ToString("000").ToString
                    vcstr += "E "
                    ' This code, here and in keys5, is the only field that differs from DNEOS19's
                    ' record.
                    vcstr += "20"
                    vcstr += "2"
                    vcstr += Date.Today.ToString("yyMMdd").ToString
                    vcstr += "0000"
                    ' As in DNEOS19, IIf runs the DIV lookup even for HCD 0, 888 and 999.
                    vcstr &= IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    vcstr += "             "
                    vcstr += "             "
                    vcstr += "        "
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"

                    If TUKI1 = Nothing Then
                        keys1(DCNT) = NENDO1.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI1.ToString("yyyy")
                    End If
                    ' Same grouping as DNEOS19: 151, 152 and 153 for HCD 0, 999 and 888, and 251
                    ' otherwise.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "151", IIf(rs("tb1_HCD") = 999, "152", IIf(rs("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(PDATA4).ToString("000").ToString
                    keys5(DCNT) = "20"
                    ary(DCNT) = vcstr
                End While
            End If

        Catch ex As Exception
            Throw New Exception("DNEOS20" & " " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        rtn = True
        Return rtn
    End Function

    ''' <summary>
    ''' Appends one record per matching NENE県 row. Every record carries insurer 777, code "01" and
    ''' DIV digit 0, and every keys2 is 154, so no per-row 保険者マスタ lookups happen. HCD only filters
    ''' the query here.
    ''' </summary>
    Function DNEOSK01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim vcstr As String = ""
        Dim rtn As Boolean

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENE県 as tb1 "
        ' Unlike the NENE0 builders, no HCD 901 through 914 exclusion applies. A given insurer
        ' number still narrows rows by HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
      " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1"
        Else
            SQL = SQL & " where " &
            " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and " &
            "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            "   and " &
            "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
      " and " &
      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
      "  and " &
      "  (select N_FPD from 報告マスタ " &
      "where TCD=tb1.TCD  " &
      " and   HCD=tb1.HCD)=1 "
        End If

        rtn = False
        Try
            rs = db.ExecuteSql2(SQL, -1)
            If rs.HasRows Then

                While rs.Read
                    Dim TUKI1 As Date = New Date
                    If Not IsDBNull(rs("tb1_TUKI")) Then
                        TUKI1 = CType(rs("tb1_TUKI"), Date)
                    End If
                    Dim NENDO1 As Date = CType(rs("tb1_NENDO"), Date)

                    ' Fixed insurer number; padding it to three digits in keys4 leaves "777"
                    ' unchanged.
                    Dim PDATA4 As String = "777"
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    vcstr = ""
                    vcstr += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    vcstr += "0000"
                    vcstr += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    ' The constant takes the three-character insurer field that DNEOS19 and
                    ' DNEOS20 fill from PDATA4.
                    vcstr += "777"
                    vcstr += "E "
                    vcstr += "01"
                    vcstr += "2"
                    vcstr += Date.Today.ToString("yyMMdd").ToString
                    vcstr += "0000"
                    ' The fixed DIV digit keeps this record at 256 characters, the same length as
                    ' NENE0 records with a one-digit DIV.
                    vcstr += "0"
                    vcstr += "             "
                    vcstr += "             "
                    vcstr += "        "
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"
                    vcstr += "0000000000000"

                    If TUKI1 = Nothing Then
                        keys1(DCNT) = NENDO1.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI1.ToString("yyyy")
                    End If
                    ' Constant group key, distinct from the 151–153 and 251 values the NENE0
                    ' builders assign.
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(PDATA4).ToString("000").ToString
                    keys5(DCNT) = "01"
                    ary(DCNT) = vcstr
                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNEOSK01" & " " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Like the other two builders, returns True on completion and otherwise rethrows, here
        ' prefixed "DNEOSK01".
        rtn = True
        Return rtn
    End Function

End Class
End Namespace
