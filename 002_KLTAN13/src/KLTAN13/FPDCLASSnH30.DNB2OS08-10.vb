' Builds fixed-width B2 records for summary items 08, 09 and 10, one record per matching NENB2
' row. Each of the three functions queries NENB2 for a year range and a prefecture, optionally
' narrowed to one insurer. It keeps only insurers that exist in 保険者マスタ, have N_FPD = 1 in 報告マスタ,
' and fall outside codes 901 to 914. For each row it grows the class-level arrays ary and keys0 to
' keys5 to index DCNT, then stores the record text in ary and its key parts in keys1 to keys5. The
' functions differ only in the item number written to the record and to keys5; because all three
' append to the same arrays and counter, calling them in turn concatenates their output.
Option Explicit On 
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '     (8)第8表
    Function DNB2OS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The caller never sees this False: any failure inside the Try is rethrown, so the
        ' function either throws or reaches the True assignment at the end, even when no rows
        ' match.
        DNB2OS08 = False

        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' query call throws, and the Finally check allows for that.
        Dim dr As OdbcDataReader = Nothing '20170817
        Dim wStr As String = ""
        ' Despite its name, this holds the fixed-width output record for one row, not SQL; it is
        ' cleared at the start of each row.
        Dim wstrSQL As String = ""

        wStr = ""
        wStr = "select "

        ' Each column is aliased with a tb1_ prefix, and the loop reads values back only by these
        ' alias names, so renaming one here means changing the matching dr.Item calls below.
        wStr &= " tb1.NENDO as tb1_NENDO"
        wStr &= ",tb1.TCD as tb1_TCD"
        wStr &= ",tb1.HCD as tb1_HCD"
        wStr &= ",tb1.TUKI As tb1_TUKI"
        wStr &= " from NENB2 as tb1 "

        ' An empty insurer code selects every qualifying insurer of the prefecture; any other
        ' value adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds go in as quoted literals with single quotes doubled. The prefecture
            ' code goes through Val, which reads the leading number and gives 0 for non-numeric
            ' text, e.g. "13" becomes 13 and "ab" becomes 0. The 報告マスタ subquery yields NULL when
            ' no row exists, so such insurers fail the =1 test and are dropped.
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same conditions as the branch above, plus HCD equal to Val of the insurer code, so "
            ' 12" and "12" both select insurer 12.
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Try

            ' The reader returned here is consumed row by row below and closed only in the Finally
            ' block.
            dr = db.ExecuteSql2(wStr, -1)
            ' MinValue marks a missing TUKI and is tested when keys1 is set.
            Dim 申請年月 As Date = DateTime.MinValue
            Dim 作成日付 As DateTime

            Dim 年度 As DateTime


            ' With no rows nothing is appended, DCNT and the arrays keep their previous contents,
            ' and the function still returns True.
            If dr.HasRows = True Then


                Do While dr.Read

                    申請年月 = DateTime.MinValue
                    ' The reset just above keeps a NULL TUKI in this row from inheriting the
                    ' previous row's value.
                    If Not IsDBNull(dr.Item("tb1_TUKI")) Then
                        申請年月 = dr.Item("tb1_TUKI")
                    End If


                    年度 = dr.Item("tb1_NENDO")

                    ' OLDHCD from 保険者マスタ for this prefecture and insurer, when present, replaces
                    ' HCD as the insurer number in the record and in keys4.
                    Dim 連番 As String = ""
                    連番 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    ' A stored 0 counts as no old code, so the current HCD is used instead.
                    If 連番 = "0" Then 連番 = ""

                    ' Picks OLDHCD when it is set and HCD otherwise, e.g. OLDHCD "0" with HCD 35
                    ' gives 35.
                    Dim w_連番 As String = IIf(連番 <> "", 連番, dr.Item("tb1_HCD"))

                    ' DCNT is class-level and is incremented before use, so each record goes one
                    ' past the last index written, across rows and across calls.
                    DCNT += 1

                    ' All seven arrays are grown to the same upper bound together so that index
                    ' DCNT is valid in each; Preserve keeps the records appended earlier.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '再編レコードフォーマット

                    wstrSQL = ""

                    '共通部分
                    'レコード区分        １～２     ２桁   11 ０ 2
                    wstrSQL &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)

                    'メディア作成都道府県
                    wstrSQL &= "0000"
                    'メディア作成保険者
                    wstrSQL &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    ' At this point the record holds two characters taken from offset 5 of the
                    ' GetWareki result (this throws if that string is shorter than seven
                    ' characters), four zeros, and the prefecture padded to two digits. Now the
                    ' insurer number is padded to three, e.g. prefecture 1 and insurer 7 give "01"
                    ' and "007". Integer.Parse throws on a non-numeric OLDHCD, which ends the
                    ' whole method.
                    wstrSQL &= Integer.Parse(w_連番).ToString("000").ToString()
                    'レコード種別
                    wstrSQL &= "B2"
                    '集計項目番号
                    wstrSQL &= "08"
                    '東部データ項目
                    wstrSQL &= "2"
                    '作成日付
                    作成日付 = DateTime.Today
                    ' Stamped with the run date as six digits, so the same data produces different
                    ' records on different days.
                    wstrSQL &= 作成日付.ToString("yyMMdd").ToString()
                    'SEQ
                    wstrSQL &= "0000"

                    '保険者コードが0,888,999のときは"0"、それ以外は保険者マスタのDIV
                    wstrSQL &= IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, _
                        "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString())


                    ' The DIV field comes just before this. IIf evaluates both branches, so the
                    ' 保険者マスタ DIV lookup and its + 0 numeric conversion run even for insurers 0,
                    ' 888 and 999, whose field is still "0". A blank area of 13 + 13 + 8 = 34
                    ' spaces follows.
                    wstrSQL &= "             " _
                             & "             " _
                             & "        "

                    ' Fifteen zero-filled 13-digit fields, F2 through FG, add 195 characters. With
                    ' a one-digit DIV the record totals 256 characters
                    ' (2+4+2+3+2+2+1+6+4+1+34+195).
                    wstrSQL &= "0000000000000" 'F2
                    wstrSQL &= "0000000000000" 'F3
                    wstrSQL &= "0000000000000" 'F4
                    wstrSQL &= "0000000000000" 'F5
                    wstrSQL &= "0000000000000" 'F6
                    wstrSQL &= "0000000000000" 'F7
                    wstrSQL &= "0000000000000" 'F8
                    wstrSQL &= "0000000000000" 'F9
                    wstrSQL &= "0000000000000" 'FA
                    wstrSQL &= "0000000000000" 'FB
                    wstrSQL &= "0000000000000" 'FC
                    wstrSQL &= "0000000000000" 'FD
                    wstrSQL &= "0000000000000" 'FE
                    wstrSQL &= "0000000000000" 'FF
                    wstrSQL &= "0000000000000" 'FG

                    ' keys1 takes the four-digit year of TUKI when present, otherwise the year of
                    ' NENDO.
                    If 申請年月 = DateTime.MinValue Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 申請年月.ToString("yyyy")
                    End If
                    ' keys3 and keys4 reuse the same padded prefecture and insurer numbers written
                    ' into the record, and every key shares index DCNT with its record in ary.
                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(w_連番).ToString("000").ToString()
                    ' This is the only key that differs among the three functions, and it equals
                    ' the item number in the record.
                    keys5(DCNT) = "08"
                    ary(DCNT) = wstrSQL

                Loop


            End If


        Catch ex As Exception
            ' Rethrows with the function name prefixed and the original exception kept as
            ' InnerException. Rows processed before the failure stay in the arrays, and a row that
            ' fails after the ReDim leaves an enlarged slot with DCNT already advanced.
            Throw New Exception("DNB2OS08 " & ex.Message, ex)

        Finally

            ' Runs on success and failure alike, closing the reader before the function returns or
            ' the wrapped exception propagates.
            If dr IsNot Nothing Then dr.Dispose()
        End Try


        DNB2OS08 = True

    End Function

    ''' <summary>
    ''' Same query, record layout and key construction as DNB2OS08; only the item number "09" in the
    ''' record and in keys5 differs.
    ''' </summary>
    Function DNB2OS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        DNB2OS09 = False

        Dim dr As OdbcDataReader = Nothing '20170817
        Dim wStr As String = ""
        Dim wstrSQL As String = ""

        wStr = ""
        wStr = "select "

        wStr &= " tb1.NENDO as tb1_NENDO"
        wStr &= ",tb1.TCD as tb1_TCD"
        wStr &= ",tb1.HCD as tb1_HCD"
        wStr &= ",tb1.TUKI As tb1_TUKI"
        wStr &= " from NENB2 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' These filter conditions match DNB2OS08 word for word, so a change to the insurer
            ' selection rules must be made in all three functions to keep the items consistent.
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Try

            ' Each function runs its own query, so data changed between calls can make the three
            ' items cover different rows.
            dr = db.ExecuteSql2(wStr, -1)
            Dim 申請年月 As Date = DateTime.MinValue
            Dim 作成日付 As DateTime

            Dim 年度 As DateTime


            If dr.HasRows = True Then


                Do While dr.Read

                    申請年月 = DateTime.MinValue
                    If Not IsDBNull(dr.Item("tb1_TUKI")) Then
                        申請年月 = dr.Item("tb1_TUKI")
                    End If


                    年度 = dr.Item("tb1_NENDO")

                    Dim 連番 As String = ""
                    連番 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If 連番 = "0" Then 連番 = ""

                    Dim w_連番 As String = IIf(連番 <> "", 連番, dr.Item("tb1_HCD"))

                    ' Continues from the counter left by any earlier call, so item 09 records are
                    ' appended after those already stored.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '再編レコードフォーマット

                    wstrSQL = ""

                    '共通部分
                    'レコード区分        １～２     ２桁   11 ０ 2
                    wstrSQL &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)

                    'メディア作成都道府県
                    wstrSQL &= "0000"
                    'メディア作成保険者
                    wstrSQL &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    wstrSQL &= Integer.Parse(w_連番).ToString("000").ToString()
                    'レコード種別
                    wstrSQL &= "B2"
                    '集計項目番号
                    wstrSQL &= "09"
                    '東部データ項目
                    wstrSQL &= "2"
                    '作成日付
                    作成日付 = DateTime.Today
                    wstrSQL &= 作成日付.ToString("yyMMdd").ToString()
                    'SEQ
                    wstrSQL &= "0000"

                    '保険者コードが0,888,999のときは"0"、それ以外は保険者マスタのDIV
                    wstrSQL &= IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, _
                        "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString())


                    wstrSQL &= "             " _
                             & "             " _
                             & "        "

                    wstrSQL &= "0000000000000" 'F2
                    wstrSQL &= "0000000000000" 'F3
                    wstrSQL &= "0000000000000" 'F4
                    wstrSQL &= "0000000000000" 'F5
                    wstrSQL &= "0000000000000" 'F6
                    wstrSQL &= "0000000000000" 'F7
                    wstrSQL &= "0000000000000" 'F8
                    wstrSQL &= "0000000000000" 'F9
                    wstrSQL &= "0000000000000" 'FA
                    wstrSQL &= "0000000000000" 'FB
                    wstrSQL &= "0000000000000" 'FC
                    wstrSQL &= "0000000000000" 'FD
                    wstrSQL &= "0000000000000" 'FE
                    wstrSQL &= "0000000000000" 'FF
                    wstrSQL &= "0000000000000" 'FG

                    If 申請年月 = DateTime.MinValue Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 申請年月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(w_連番).ToString("000").ToString()
                    ' Item number for this function; the record's item field written earlier
                    ' carries the same "09".
                    keys5(DCNT) = "09"
                    ary(DCNT) = wstrSQL

                Loop


            End If


        Catch ex As Exception
            ' The prefix names this function so the caller can tell which item failed.
            Throw New Exception("DNB2OS09 " & ex.Message, ex)

        Finally

            If dr IsNot Nothing Then dr.Dispose()
        End Try


        DNB2OS09 = True

    End Function

    ''' <summary>
    ''' Third variant, writing item number "10"; its query, row loop and error handling follow
    ''' DNB2OS08 line for line.
    ''' </summary>
    Function DNB2OS10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        DNB2OS10 = False

        Dim dr As OdbcDataReader = Nothing '20170817
        Dim wStr As String = ""
        Dim wstrSQL As String = ""

        wStr = ""
        wStr = "select "

        wStr &= " tb1.NENDO as tb1_NENDO"
        wStr &= ",tb1.TCD as tb1_TCD"
        wStr &= ",tb1.HCD as tb1_HCD"
        wStr &= ",tb1.TUKI As tb1_TUKI"
        wStr &= " from NENB2 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            wStr &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Try

            dr = db.ExecuteSql2(wStr, -1)
            Dim 申請年月 As Date = DateTime.MinValue
            Dim 作成日付 As DateTime

            Dim 年度 As DateTime


            If dr.HasRows = True Then


                Do While dr.Read

                    申請年月 = DateTime.MinValue
                    If Not IsDBNull(dr.Item("tb1_TUKI")) Then
                        申請年月 = dr.Item("tb1_TUKI")
                    End If


                    年度 = dr.Item("tb1_NENDO")

                    Dim 連番 As String = ""
                    連番 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If 連番 = "0" Then 連番 = ""

                    Dim w_連番 As String = IIf(連番 <> "", 連番, dr.Item("tb1_HCD"))

                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '再編レコードフォーマット

                    wstrSQL = ""

                    '共通部分
                    'レコード区分        １～２     ２桁   11 ０ 2
                    wstrSQL &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)

                    'メディア作成都道府県
                    wstrSQL &= "0000"
                    'メディア作成保険者
                    wstrSQL &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    wstrSQL &= Integer.Parse(w_連番).ToString("000").ToString()
                    'レコード種別
                    wstrSQL &= "B2"
                    '集計項目番号
                    wstrSQL &= "10"
                    '東部データ項目
                    wstrSQL &= "2"
                    '作成日付
                    作成日付 = DateTime.Today
                    wstrSQL &= 作成日付.ToString("yyMMdd").ToString()
                    'SEQ
                    wstrSQL &= "0000"

                    '保険者コードが0,888,999のときは"0"、それ以外は保険者マスタのDIV
                    wstrSQL &= IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, _
                        "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString())


                    wstrSQL &= "             " _
                             & "             " _
                             & "        "

                    wstrSQL &= "0000000000000" 'F2
                    wstrSQL &= "0000000000000" 'F3
                    wstrSQL &= "0000000000000" 'F4
                    wstrSQL &= "0000000000000" 'F5
                    wstrSQL &= "0000000000000" 'F6
                    wstrSQL &= "0000000000000" 'F7
                    wstrSQL &= "0000000000000" 'F8
                    wstrSQL &= "0000000000000" 'F9
                    wstrSQL &= "0000000000000" 'FA
                    wstrSQL &= "0000000000000" 'FB
                    wstrSQL &= "0000000000000" 'FC
                    wstrSQL &= "0000000000000" 'FD
                    wstrSQL &= "0000000000000" 'FE
                    wstrSQL &= "0000000000000" 'FF
                    wstrSQL &= "0000000000000" 'FG

                    If 申請年月 = DateTime.MinValue Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 申請年月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(w_連番).ToString("000").ToString()
                    ' Item "10" here and in the record's item field.
                    keys5(DCNT) = "10"
                    ary(DCNT) = wstrSQL


                Loop

            End If

        Catch ex As Exception
            Throw New Exception("DNB2OS10 " & ex.Message, ex)

        Finally

            If dr IsNot Nothing Then dr.Dispose()
        End Try


        ' Reached only when the query and every row succeeded.
        DNB2OS10 = True
    End Function


End Class
End Namespace
