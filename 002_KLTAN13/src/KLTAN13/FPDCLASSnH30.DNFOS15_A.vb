' Builds one fixed-width output line for each NENF0 row that matches a year range and prefecture,
' and appends it with its key values to the arrays ary and keys0 to keys5 and the counter DCNT,
' which are kept outside this method. DNFOS15_A builds a SQL query from its arguments and reads
' the rows. For each row it looks up the insurer's former number and DIV in 保険者マスタ through Refer,
' then writes the line with every count field zeroed. DCNT is raised before any array is resized,
' so a row's line and its keys share one index, and later rows go after any entries already
' present.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports KLTAN13.KLCONST

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '総数

    Public Function DNFOS15_A(g開始年度$, g終了年度$, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ$, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ$) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL$ = ""
        Dim w_record$ = ""
        Dim strHCD$
        Dim tempHCD$
        Dim tdate As Date
        Dim wdate As Date

        '######################################
        '### submain_15_aが終了すれば保険者を順番に処理する.

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.TUKI As tb1_TUKI"
        strSQL = strSQL & " from NENF0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture; otherwise only that
        ' insurer. Both branches keep only insurers present in 保険者マスタ with N_FPD = 1 in 報告マスタ, and
        ' drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL &
            " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
            "  and  " & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
            "  and  " & " HCD=tb1.HCD)=1 and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL &
            " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
            "  and  " & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
            "  and  " & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
            "  and  " & " HCD=tb1.HCD)=1 and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Any failure is rethrown wrapped, so a call that returns always returns True.
        DNFOS15_A = False
        Try
            rd = db.ExecuteSql2(strSQL, -1)
            ' With no matching rows nothing is appended and DCNT is unchanged.
            If rd.HasRows = True Then
                While rd.Read = True
                    ' Nothing resets the Date to its default value, which the test further down
                    ' treats as "no month recorded".
                    wdate = Nothing
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        wdate = CType(rd("tb1_TUKI"), Date)
                    End If
                    tdate = CType(rd("tb1_NENDO"), Date)
                    ' A former number of "0" counts as none. When a former number exists it
                    ' replaces HCD in the line and in keys4.
                    strHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If strHCD = "0" Then
                        strHCD = ""
                    End If
                    tempHCD = IIf(strHCD <> "", strHCD, rd("tb1_HCD"))

                    ' Each array grows to the new DCNT with its old entries kept. For example,
                    ' with DCNT at 3 the row is stored at index 4.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '//////////////////////////////////////////////////////
                    w_record = ""
                    ' Takes the two characters at index 5 of GetWareki's result.
                    w_record &= GetWareki(rd("tb1_NENDO")).Substring(5, 2)        '年度
                    w_record &= "0000"                               '県内市町村コード変換前(まだ２Ｆ00００)
                    ' Zero-padded to fixed width, e.g. prefecture 1 becomes "01" and insurer 7
                    ' becomes "007".
                    w_record &= Integer.Parse(rd("tb1_TCD")).ToString("00").ToString          '都道府県番号
                    w_record &= Integer.Parse(tempHCD).ToString("000").ToString                 '保険者番号
                    w_record &= "F "                                 '保険者区分
                    w_record &= "15"                                 '帳票種別
                    w_record &= "2"                                  '予備1
                    ' Stamped with the run day, so output for the same data differs between days.
                    w_record &= Date.Today().ToString("yyMMdd").ToString       '作成年月日
                    w_record &= "0000"                               '予備2
                    ' HCD 0, 888 and 999 get "0" without a master lookup. Other insurers take DIV
                    ' rounded to a whole number, so "2" gives "2". The line is 256 characters when
                    ' this field is one digit.
                    w_record &= IIf((rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999), "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD"))) + 0).ToString("0").ToString) ' 医療保険者区分　保険者区分
                    ' The three blank fields take 34 characters, so the count fields start at
                    ' character 62 when the DIV field is one digit.
                    w_record &= "             "                      '予備３
                    w_record &= "             "                      '予備４
                    w_record &= "        "                           '空白
                    ' All fifteen count fields are written as 13-digit zeros here.
                    w_record &= "0000000000000"          '加入者総数
                    w_record &= "0000000000000"          '被保険者本人総数
                    w_record &= "0000000000000"          '                  本人外来数
                    w_record &= "0000000000000"          '                  本人入院数
                    w_record &= "0000000000000"          '                  本人歯科数
                    w_record &= "0000000000000"          '                  本人調剤数
                    w_record &= "0000000000000"          '家族総数
                    w_record &= "0000000000000"          '                  家族外来数
                    w_record &= "0000000000000"          '                  家族入院数
                    w_record &= "0000000000000"          '                  家族歯科数
                    w_record &= "0000000000000"          '                  家族調剤数
                    w_record &= "0000000000000"          '未就学者総数
                    w_record &= "0000000000000"          '                  未就学者外来数
                    w_record &= "0000000000000"          '                  未就学者入院数
                    w_record &= "0000000000000"          '                  未就学者歯科数

                    ' The year key comes from TUKI when it is present, else from NENDO.
                    If wdate = Nothing Then
                        keys1(DCNT) = tdate.ToString("yyyy")
                    Else
                        keys1(DCNT) = wdate.ToString("yyyy")
                    End If

                    ' HCD 0 maps to "161", 999 to "162", 888 to "163", and any other insurer to
                    ' "261".
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "161", IIf(rd("tb1_HCD") = 999, "162", IIf(rd("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    ' Uses the same possibly former number as the line, so key and record agree.
                    keys4(DCNT) = Integer.Parse(tempHCD).ToString("000").ToString
                    keys5(DCNT) = "15"
                    ary(DCNT) = w_record
                End While
            End If
            '############################
        Catch ex As Exception
            ' Prefixes the method name and keeps the original as the inner exception.
            Throw New Exception("DNFOS15_A " & ex.Message, ex)

        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If rd IsNot Nothing Then rd.Dispose()

        End Try

        DNFOS15_A = True
    End Function

End Class
End Namespace
