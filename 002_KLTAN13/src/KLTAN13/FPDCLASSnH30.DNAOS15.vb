' Builds fixed-width records of data kind 15 from NENA0 rows for one prefecture over a range of
' fiscal years, optionally narrowed to one insurer. It checks and escapes the arguments, assembles
' a SQL query and reads it through db.ExecuteSql2. Each row appends one record string to the
' shared array ary and matching keys to keys1 through keys5, all at the index given by the shared
' counter DCNT. An insurer's number is replaced by its OLDHCD from 保険者マスタ when one is set. The
' reader is disposed on every exit, and failures are rethrown with the method name prefixed.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '   016.診療実績状況レコード
    Public Function DNAOS15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        Dim RR As OdbcDataReader = Nothing
        Dim LSQL As String = ""
        Dim gyymm As String = ""

        Dim wNUM As Long
        ' The prefecture number, and the insurer number when given, are spliced into the SQL
        ' without quotes, so both must parse as Long; an empty insurer number selects all insurers
        ' of the prefecture.
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, wNUM) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, wNUM)) Then
            Throw New ArgumentException("DNAOS15 invalid number")
        End If
        ' The year bounds sit inside quotes in the SQL, so any single quote is doubled.
        g開始年度 = Replace(g開始年度, "'", "''")
        g終了年度 = Replace(g終了年度, "'", "''")

        LSQL = "select "
        LSQL += " tb1.NENDO as tb1_NENDO"
        LSQL += ",tb1.TCD as tb1_TCD"
        LSQL += ",tb1.HCD as tb1_HCD"
        LSQL += ",tb1.TUKI As tb1_TUKI"
        LSQL += " from NENA0 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row qualifies only when its insurer exists in 保険者マスタ for the same prefecture, its
            ' 報告マスタ N_FPD is 1, and HCD is not 901 through 914; HCD 0, 888 and 999 still pass.
            LSQL += " where " & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " & "  and " & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" & " and  " & " EXISTS(SELECT HCD " & _
                      "FROM 保険者マスタ WHERE " & _
                      "HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & "" & "" & "" & "" & "" & "" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the branch above, narrowed to the one given insurer number.
            LSQL += " where " & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " & "  and " & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" & "   and  " & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and  " & " EXISTS(SELECT HCD " & _
                      "FROM 保険者マスタ WHERE " & _
                      "HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & "" & "" & "" & "" & "" & "" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'データリスト作成（Recordset）
        DNAOS15 = False
        Try
            RR = db.ExecuteSql2(LSQL, -1)
            If RR.HasRows Then

                While RR.Read
                    ' A null TUKI leaves wTUKI at the default Date, which the key step below
                    ' treats as missing.
                    Dim wTUKI As Date = New Date
                    If Not IsDBNull(RR("tb1_TUKI")) Then
                        wTUKI = RR("tb1_TUKI")
                    End If
                    Dim wNENDO As Date = RR("tb1_NENDO")

                    Dim OLDHCD As String = ""
                    Dim NEWHCD As String = ""

                    ' An OLDHCD of "0" counts as none: OLDHCD "0" with HCD 123 gives NEWHCD "123",
                    ' while OLDHCD "45" gives "45", later padded to "045".
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & RR("tb1_TCD") & " and " & "HCD=" & RR("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    NEWHCD = IIf(OLDHCD <> "", OLDHCD, RR("tb1_HCD"))

                    ' DCNT is raised before the resizes, so the record and its keys land at the
                    ' new upper bound and every array stays aligned by index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    '内容
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record string is rebuilt from empty for each row.
                    gyymm = ""

                    '        1 9　レコード区分
                    gyymm += GetWareki(RR("tb1_NENDO")).Substring(5, 2)

                    '       10    18    16    点検年月
                    gyymm += "0000"
                    '      26    1     2     都道府県番号
                    gyymm += Integer.Parse(RR("tb1_TCD")).ToString("00").ToString
                    '      28    2     3     保険者番号
                    gyymm += Integer.Parse(NEWHCD).ToString("000").ToString

                    '      30    31    2     診療年月
                    gyymm += "A "
                    '      33    34    2     データ種別 15 3 4
                    gyymm += "15"
                    '      35    35    1     レコード識別番号
                    gyymm += "2"
                    '      36    41    6     作成年月日
                    gyymm += DateTime.Today.ToString("yyMMdd").ToString
                    '      42  46  5 一連番号
                    gyymm += "0000"
                    '      47  61  15  申請区分
                    gyymm += IIf(RR("tb1_HCD") = 0 Or RR("tb1_HCD") = 888 Or RR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & RR("tb1_TCD") & " And " & "HCD" & "=" & RR("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Blank fields of 13, 13 and 8 spaces follow the one-character division flag,
                    ' which is "0" for HCD 0, 888 or 999 and otherwise the DIV value from 保険者マスタ.
                    gyymm += "             "

                    gyymm += "             "
                    gyymm += "        "


                    ' Fifteen zero-filled 13-digit numeric fields close the record.
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"
                    gyymm += "0000000000000"


                    'キー　診療年月
                    If wTUKI = Nothing Then
                        ' The year key comes from TUKI when present, otherwise from NENDO.
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    'キー　データ種別
                    keys2(DCNT) = IIf(RR("tb1_HCD") = 0, "111", IIf(RR("tb1_HCD") = 999, "112", IIf(RR("tb1_HCD") = 888, "113", "211")))

                    '取得キー　都道府県番号
                    keys3(DCNT) = Integer.Parse(RR("tb1_TCD")).ToString("00").ToString
                    '取得キー　保険者番号
                    keys4(DCNT) = Integer.Parse(NEWHCD).ToString("000").ToString
                    'キー　データ種別
                    keys5(DCNT) = "15"

                    ' The record is stored last; keys2 at the same index holds 111, 112 or 113 for
                    ' HCD 0, 999 or 888 and 211 for any other insurer, so HCD 888 gives 113.
                    ary(DCNT) = gyymm
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("DNAOS15 " & ex.Message, ex)
        Finally
            If RR IsNot Nothing Then RR.Dispose()
        End Try

        ' This line is reached only when no exception escapes, so a normal return is always True,
        ' even when no rows matched.
        DNAOS15 = True
    End Function

End Class
End Namespace
