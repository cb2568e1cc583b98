' Builds the B4 点検結果一覧 records for sequence numbers 09 and 10 from NENB4 rows. Each function
' assembles a filtered query and runs it through db.ExecuteSql2. For each row it reads the
' successor insurer number and the DIV key from 保険者マスタ through Refer, then lays out one
' fixed-width text record. Records and their key parts are appended to the class-level arrays ary
' and keys0–keys5 at index DCNT, so successive calls accumulate into the same arrays. The two
' functions differ only in the sequence value written to the record and to keys5.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '***点検結果一覧 B4 20090819
    Public Function DNB4OS09(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Returns True once every row has been appended; a failure inside the Try leaves by an
        ' exception rather than by returning False, so callers see either True or an exception.
        Dim rc As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' The year bounds are embedded with single quotes doubled, and the prefecture and insurer
        ' codes pass through Val and CLng so only a number reaches the SQL, for example "13a"
        ' becomes 13 and an empty string becomes 0.
        Dim msql As String = ""
        ' Holds the record for the current row; cleared at the start of each row.
        Dim mdbd As String = ""

        msql = "select "
        msql += " tb1.NENDO as tb1_NENDO"
        msql += ",tb1.TCD as tb1_TCD"
        msql += ",tb1.HCD as tb1_HCD"
        msql += ",tb1.TUKI As tb1_TUKI"
        msql += " from NENB4 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture; otherwise the same
        ' filters apply plus an exact HCD match. Both branches keep only rows whose insurer exists
        ' in 保険者マスタ for the same TCD and whose 報告マスタ N_FPD is 1. A row with no 報告マスタ match
        ' compares NULL and drops out. Rows whose HCD is one of the literal codes 901 to 914 are
        ' also excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全件
            msql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & " " _
                 & " and " _
                 & "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                 & " tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and  " _
                 & " HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            '指定
            msql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & " " _
                 & " and " _
                 & "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " _
                 & " " _
                 & " and " _
                 & "  tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                 & " tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and  " _
                 & " HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim dateHOGO_KIKAN_UMU As Date
        Dim dateHOGO_KIKAN As Date

        rc = False
        Try
            dr = db.ExecuteSql2(msql, -1)
            If dr.HasRows = True Then
                While dr.Read = True
                    ' Reset per row so a TUKI date from the previous row cannot carry over; the
                    ' Nothing value marks a NULL TUKI at the keys1 step below.
                    dateHOGO_KIKAN = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        dateHOGO_KIKAN = CDate(dr("tb1_TUKI"))
                    End If
                    ' NENDO must convert with CDate, otherwise the row raises an exception that
                    ' the Catch rewraps.
                    dateHOGO_KIKAN_UMU = CDate(dr("tb1_NENDO"))
                    Dim nowHokenNo As String

                    '保険者マスタから統合先を得る
                    '得た保険者番号が"0"の場合は、連番保険者。このときは、連番保険者をそのまま採用する
                    nowHokenNo = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no successor, so the row's own HCD is written;
                    ' any other non-empty OLDHCD replaces HCD in both the record and keys4.
                    ' Example: HCD 12 with OLDHCD 0 gives "012", and with OLDHCD 34 gives "034".
                    If nowHokenNo = "0" Then
                        nowHokenNo = ""
                    End If
                    '出力すべき保険者番号を求める
                    Dim gHokenshaNo As String = IIf(nowHokenNo <> "", nowHokenNo, dr("tb1_HCD"))

                    ' DCNT is shared across the class and incremented before use, so each record
                    ' lands one slot past the last one written by any earlier call. All seven
                    ' arrays are resized together to stay parallel, and ReDim Preserve keeps
                    ' earlier entries.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Record layout in append order: two characters from offset 5 of GetWareki's
                    ' result for NENDO, "0000", TCD as two digits, the insurer number as three
                    ' digits, "B4", sequence "09", "2", today's date as yyMMdd, "0000", one key
                    ' character, 34 spaces and 195 zeros.
                    mdbd = ""

                    '年月日
                    '年度１
                    '方向４−７

                    mdbd += GetWareki(CStr(dr("tb1_NENDO"))).Substring(5, 2)

                    mdbd += "0000"

                    '府県８−９
                    mdbd += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者番号１０−１２
                    mdbd += Integer.Parse(gHokenshaNo).ToString("000").ToString

                    '種別１３−１４
                    mdbd += "B4"
                    '連番１５−１６
                    mdbd += "09"
                    '負担者区分１７
                    mdbd += "2"
                    '処理年月日１８−２３

                    mdbd += Date.Today.ToString("yyMMdd").ToString


                    '作成日時２４−２７
                    mdbd += "0000"

                    'キータイプが0の時は文字"0"
                    Dim dscr As String = "0"
                    ' DIV is read for every row, even when the key character ends up as "0",
                    ' because IIf evaluates both branches; a DIV value that CDbl cannot convert
                    ' raises an exception for the whole call.
                    Dim div As Double = CDbl(Me.Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") _
                                                      & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0
                    ' HCD 0, 888 or 999 writes the fixed "0". Any other insurer writes DIV rounded
                    ' by the "0" format, which stays one character only while DIV is between 0 and
                    ' 9; for example, 2.6 gives "3". The test uses the row's own HCD, not the
                    ' successor number.
                    mdbd += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, dscr, div.ToString("0").ToString)

                    'ブランク２８－４５
                    mdbd += "             "
                    ' Together with the run above, these give 34 blanks (13+13+8).
                    mdbd += "             "
                    mdbd += "        "
                    '項目ごとの数字46-ｵｼﾘ
                    mdbd += "0000000000000"
                    ' Fifteen runs of 13 zeros, counting the one above, fill 195 characters, so a
                    ' record with a one-character key is 256 characters long.
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"


                    ' keys1 takes the four-digit year of TUKI when present, else the year of
                    ' NENDO.
                    If dateHOGO_KIKAN = Nothing Then
                        keys1(DCNT) = dateHOGO_KIKAN_UMU.ToString("yyyy")
                    Else
                        keys1(DCNT) = dateHOGO_KIKAN.ToString("yyyy")
                    End If

                    ' keys2 to keys5 mirror fixed parts of the record: "224", the two-digit TCD,
                    ' the three-digit insurer number after the OLDHCD substitution, and the
                    ' sequence "09". keys0 is resized but not assigned in this method.
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHokenshaNo).ToString("000").ToString
                    keys5(DCNT) = "09"

                    ' Storing the record at the same index ties ary(DCNT) to keys1(DCNT) through
                    ' keys5(DCNT).
                    ary(DCNT) = mdbd

                End While
            End If
        Catch ex As Exception
            ' Prefixes the function name and keeps the original as the inner exception; rows
            ' appended before the failure stay in the arrays and DCNT stays advanced.
            Throw New Exception("DNB4OS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws; dr stays Nothing if
            ' ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try




        rc = True
        Return rc
    End Function

    '***点検結果一覧 B4 20090819
    Public Function DNB4OS10(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Same steps as DNB4OS09 with sequence "10" in the record and in keys5; each call appends
        ' one record per qualifying NENB4 row.
        Dim rc As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim msql As String = ""
        Dim mdbd As String = ""

        msql = "select "
        msql += " tb1.NENDO as tb1_NENDO"
        msql += ",tb1.TCD as tb1_TCD"
        msql += ",tb1.HCD as tb1_HCD"
        msql += ",tb1.TUKI As tb1_TUKI"
        msql += " from NENB4 as tb1 "

        ' Same filters as DNB4OS09: an empty insurer code means all insurers of the prefecture.
        ' HCD 901 to 914 are excluded, as are rows without a matching 保険者マスタ entry or with N_FPD
        ' other than 1.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全件
            msql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & " " _
                 & " and " _
                 & "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                 & " tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and  " _
                 & " HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            '指定
            msql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & " " _
                 & " and " _
                 & "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " _
                 & " " _
                 & " and " _
                 & "  tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString _
                 & " and  " _
                 & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                 & " tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and  " _
                 & " HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim dateHOGO_KIKAN_UMU As Date
        Dim dateHOGO_KIKAN As Date

        rc = False
        Try
            dr = db.ExecuteSql2(msql, -1)
            If dr.HasRows = True Then
                While dr.Read = True
                    ' The per-row reset keeps a previous row's TUKI from standing in for a NULL
                    ' one.
                    dateHOGO_KIKAN = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        dateHOGO_KIKAN = CDate(dr("tb1_TUKI"))
                    End If
                    dateHOGO_KIKAN_UMU = CDate(dr("tb1_NENDO"))
                    Dim nowHokenNo As String

                    '保険者マスタから統合先を得る
                    '得た保険者番号が"0"の場合は、連番保険者。このときは、連番保険者をそのまま採用する
                    nowHokenNo = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' OLDHCD "0" falls back to the row's own HCD, as in DNB4OS09.
                    If nowHokenNo = "0" Then
                        nowHokenNo = ""
                    End If
                    '出力すべき保険者番号を求める
                    Dim gHokenshaNo As String = IIf(nowHokenNo <> "", nowHokenNo, dr("tb1_HCD"))

                    ' Continues from the shared DCNT, so these records follow whatever earlier
                    ' calls appended.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Same 256-character layout as DNB4OS09 when the key is one character, except
                    ' that the sequence field is "10".
                    mdbd = ""

                    '年月日
                    '年度１
                    '方向４−７

                    mdbd += GetWareki(CStr(dr("tb1_NENDO"))).Substring(5, 2)

                    mdbd += "0000"

                    '府県８−９
                    mdbd += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者番号１０−１２
                    mdbd += Integer.Parse(gHokenshaNo).ToString("000").ToString

                    '種別１３−１４
                    mdbd += "B4"
                    '連番１５−１６
                    mdbd += "10"
                    '負担者区分１７
                    mdbd += "2"
                    '処理年月日１８−２３

                    mdbd += Date.Today.ToString("yyMMdd").ToString


                    '作成日時２４−２７
                    mdbd += "0000"

                    'キータイプが0の時は文字"0"
                    Dim dscr As String = "0"
                    ' Read for every row because IIf evaluates both branches; an unconvertible DIV
                    ' aborts the call.
                    Dim div As Double = CDbl(Me.Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") _
                                                      & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0
                    ' HCD 0, 888 or 999 gives key "0"; others give DIV formatted with no decimals.
                    mdbd += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, dscr, div.ToString("0").ToString)

                    'ブランク２８－４５
                    mdbd += "             "
                    mdbd += "             "
                    mdbd += "        "
                    '項目ごとの数字46-ｵｼﾘ
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"
                    mdbd += "0000000000000"


                    ' Year of TUKI, else year of NENDO.
                    If dateHOGO_KIKAN = Nothing Then
                        keys1(DCNT) = dateHOGO_KIKAN_UMU.ToString("yyyy")
                    Else
                        keys1(DCNT) = dateHOGO_KIKAN.ToString("yyyy")
                    End If

                    keys2(DCNT) = "224"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHokenshaNo).ToString("000").ToString
                    ' Sequence "10" is what separates this function's entries from DNB4OS09's in
                    ' keys5.
                    keys5(DCNT) = "10"

                    ary(DCNT) = mdbd

                End While
            End If
        Catch ex As Exception
            ' Rewrapped with this function's name, keeping the original as the inner exception.
            Throw New Exception("DNB4OS10 " & ex.Message, ex)
        Finally
            ' Disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try




        ' Reached only when no exception escaped the Try.
        rc = True
        Return rc
    End Function

End Class
End Namespace
