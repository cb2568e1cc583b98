' Builds fixed-width text records from NENB3 rows for one TCD code and a range of NENDO values,
' optionally narrowed to one HCD. Each record and its sort keys are appended to the class-level
' arrays ary and keys1 to keys5, and DCNT is advanced. DNB3OS05, DNB3OS06 and DNB3OS07 run the
' same query and layout and differ only in the record type code "05", "06" or "07", which is
' written into the record and into keys5. Each checks its codes through FpdNumericCode before they
' go into the SQL, reads rows through db.ExecuteSql2, and looks up OLDHCD and DIV for each row
' with Refer. DCNT is never reset here, so calling the three in turn adds their records after
' whatever the arrays already held, in call order.
Option Explicit On
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever nothing was thrown, including when no row matched and nothing was
    ''' appended. Any failure in the query or in building a row surfaces as an exception prefixed
    ''' with "DNB3OS05 ". Rows appended before the failure stay in the arrays, with DCNT already
    ''' advanced past them.
    ''' </summary>
    Function DNB3OS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The TCD code is placed in the SQL without quotes, so it must parse as a whole number.
        ' FpdNumericCode throws ArgumentException otherwise and returns the text trimmed, so " 13
        ' " becomes "13".
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty HCD code means no insurer filter and skips the check. Any other value is
        ' checked the same way, so " 7" passes as "7" but "A7" throws.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sryo As String = ""

        ' The four columns are aliased with a tb1_ prefix, and the row loop reads them only by
        ' those aliases.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"

        sql = sql & " from NENB3 as tb1 "
        ' Both branches share the same filters and differ only in the extra tb1.HCD equality. A
        ' row is kept when its NENDO lies between the two years inclusive, its TCD matches, a
        ' 保険者マスタ row exists for the same TCD and HCD, and the 報告マスタ N_FPD for that pair equals 1.
        ' HCD must also be none of '901' through '914'. The years are compared as quoted strings,
        ' with any single quote doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim retBln As Boolean = False
        Try
            ' The reader is disposed in the Finally block whether the loop finishes or throws, so
            ' a failing row does not leave it open.
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim w報告日FROM As Date = New Date
                    ' When TUKI is null the date keeps its default value, which the keys1 choice
                    ' further down treats as missing.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        w報告日FROM = dr("tb1_TUKI")
                    End If
                    ' NENDO must convert to Date; a value that cannot be converted throws here and
                    ' is rewrapped by the Catch.
                    Dim w報告日TO As Date = dr("tb1_NENDO")
                    ' A non-empty OLDHCD from 保険者マスタ replaces the HCD written to the record and to
                    ' keys4. A stored "0" is turned into empty so it means no replacement. For
                    ' example, tb1_HCD 12 with OLDHCD 5 writes "005", while OLDHCD 0 keeps "012".
                    Dim oldHcd As String =
                       Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If oldHcd = "0" Then
                        oldHcd = ""
                    End If
                    Dim HCD As String =
                       IIf(oldHcd <> "", oldHcd, dr("tb1_HCD"))
                    '件数カウンタアップ
                    DCNT = DCNT + 1

                    ' DCNT is raised before the resize, so each row lands at index DCNT and all
                    ' seven arrays keep the same upper bound. Preserve keeps the entries added by
                    ' earlier rows and by earlier calls.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sryo = ""
                    ' The record opens with characters 6 and 7 of the string GetWareki returns for
                    ' NENDO. That string must be at least seven characters long, or Substring
                    ' throws and the row is lost through the Catch.
                    sryo = sryo & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sryo = sryo & "0000"
                    ' TCD is padded to two digits and HCD to three, so TCD 7 and HCD 12 give
                    ' "07012". A wider value is written in full and makes the record longer.
                    sryo = sryo & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    sryo = sryo & Integer.Parse(HCD).ToString("000").ToString
                    sryo = sryo & "B3"           '④データ種別コード
                    sryo = sryo & "05"           '⑤レコード種別コード
                    sryo = sryo & "2"            '⑥レコード種別枝番
                    ' The creation date comes from the machine clock at run time, so the same data
                    ' built on different days gives different records.
                    sryo = sryo & Date.Today.ToString("yyMMdd").ToString
                    sryo = sryo & "0000"         '⑦作成処理通番

                    ' The 0, 888 and 999 test and the DIV lookup use the row's own tb1_HCD, not
                    ' the OLDHCD replacement. An insurer whose code was replaced still takes its
                    ' DIV from the master row of its current code.
                    Dim HOK As Boolean = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)
                    Dim HOKNO As String = "0"
                    Dim DIV As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0

                    ' Those three codes write "0"; any other code writes DIV with format "0",
                    ' which rounds away the decimals, so 2.6 gives "3". With a one-character value
                    ' here the record is 256 characters long: 26 before this field, then 34 spaces
                    ' and fifteen blocks of 13 zeros (195 characters).
                    sryo = sryo & IIf(HOK, HOKNO, DIV.ToString("0").ToString)
                    sryo = sryo & "             "
                    sryo = sryo & "             "
                    sryo = sryo & "        "
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    ' keys1 takes the year of TUKI when it was present and otherwise the year of
                    ' NENDO, so a null TUKI with a NENDO in 2021 gives "2021".
                    If w報告日FROM = Nothing Then
                        keys1(DCNT) = w報告日TO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w報告日FROM.ToString("yyyy")
                    End If
                    ' keys2 holds one constant for every record built here. keys3 and keys4 repeat
                    ' the padded TCD and the HCD used in the record, and keys5 repeats the record
                    ' type code.
                    keys2(DCNT) = "223"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "05"
                    ary(DCNT) = sryo
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one, so a caller can tell which of the three record types failed.
            Throw New Exception("DNB3OS05 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        retBln = True
        Return retBln
    End Function
    ''' <summary>
    ''' Same query, row handling and layout as DNB3OS05; only the record type code "06" and the
    ''' exception prefix differ. When called after DNB3OS05, its entries follow that method's
    ''' entries because DCNT carries over.
    ''' </summary>
    Function DNB3OS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' A non-numeric TCD, or a non-empty non-numeric HCD, throws here before any SQL is built.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sryo As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"

        sql = sql & " from NENB3 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim retBln As Boolean = False
        Try
            ' Rows are appended in the order the reader returns them. The SQL has no ORDER BY, so
            ' that order is whatever the database yields.
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim w報告日FROM As Date = New Date
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        w報告日FROM = dr("tb1_TUKI")
                    End If
                    Dim w報告日TO As Date = dr("tb1_NENDO")
                    Dim oldHcd As String =
                       Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If oldHcd = "0" Then
                        oldHcd = ""
                    End If
                    ' As in DNB3OS05, a non-empty OLDHCD replaces tb1_HCD only in the padded
                    ' insurer field and in keys4.
                    Dim HCD As String =
                       IIf(oldHcd <> "", oldHcd, dr("tb1_HCD"))
                    '件数カウンタアップ
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sryo = ""
                    sryo = sryo & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sryo = sryo & "0000"
                    sryo = sryo & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    sryo = sryo & Integer.Parse(HCD).ToString("000").ToString
                    sryo = sryo & "B3"           '④データ種別コード
                    ' This code and keys5 must stay equal. Together with the run date, it is the
                    ' only field that makes these records differ from the DNB3OS05 and DNB3OS07
                    ' records built from the same row.
                    sryo = sryo & "06"           '⑤レコード種別コード
                    sryo = sryo & "2"            '⑥レコード種別枝番
                    sryo = sryo & Date.Today.ToString("yyMMdd").ToString
                    sryo = sryo & "0000"         '⑦作成処理通番

                    Dim HOK As Boolean = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)
                    Dim HOKNO As String = "0"
                    Dim DIV As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0

                    sryo = sryo & IIf(HOK, HOKNO, DIV.ToString("0").ToString)
                    sryo = sryo & "             "
                    sryo = sryo & "             "
                    sryo = sryo & "        "
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    ' A null TUKI leaves the default date, so the year falls back to NENDO.
                    If w報告日FROM = Nothing Then
                        keys1(DCNT) = w報告日TO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w報告日FROM.ToString("yyyy")
                    End If
                    keys2(DCNT) = "223"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "06"
                    ary(DCNT) = sryo
                Loop
            End If
        Catch ex As Exception
            ' The prefix names this method so a caller can tell a type "06" failure from the other
            ' two.
            Throw New Exception("DNB3OS06 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        retBln = True
        Return retBln
    End Function
    ''' <summary>
    ''' Same query, row handling and layout as DNB3OS05, with record type code "07" and its own
    ''' exception prefix. It returns True on every normal return and adds its entries after any
    ''' already in the arrays.
    ''' </summary>
    Function DNB3OS07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = FpdNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sryo As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"

        sql = sql & " from NENB3 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and  " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" &
                " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" &
                " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" &
                " tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim retBln As Boolean = False
        Try
            ' Rows come back in database order, because the query has no ORDER BY.
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim w報告日FROM As Date = New Date
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        w報告日FROM = dr("tb1_TUKI")
                    End If
                    Dim w報告日TO As Date = dr("tb1_NENDO")
                    Dim oldHcd As String =
                       Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If oldHcd = "0" Then
                        oldHcd = ""
                    End If
                    Dim HCD As String =
                       IIf(oldHcd <> "", oldHcd, dr("tb1_HCD"))
                    '件数カウンタアップ
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sryo = ""
                    sryo = sryo & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sryo = sryo & "0000"
                    sryo = sryo & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    sryo = sryo & Integer.Parse(HCD).ToString("000").ToString
                    sryo = sryo & "B3"           '④データ種別コード
                    ' Keep this code equal to keys5 below, which is set to the same "07".
                    sryo = sryo & "07"           '⑤レコード種別コード
                    sryo = sryo & "2"            '⑥レコード種別枝番
                    sryo = sryo & Date.Today.ToString("yyMMdd").ToString
                    sryo = sryo & "0000"         '⑦作成処理通番

                    Dim HOK As Boolean = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)
                    Dim HOKNO As String = "0"
                    Dim DIV As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0

                    ' A one-character DIV or "0" keeps the record at 256 characters; a DIV of 10
                    ' or more makes it longer and shifts every field after it.
                    sryo = sryo & IIf(HOK, HOKNO, DIV.ToString("0").ToString)
                    sryo = sryo & "             "
                    sryo = sryo & "             "
                    sryo = sryo & "        "
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    sryo = sryo & "0000000000000"
                    If w報告日FROM = Nothing Then
                        keys1(DCNT) = w報告日TO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w報告日FROM.ToString("yyyy")
                    End If
                    keys2(DCNT) = "223"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    ' keys5 equal to "07" is what separates these entries from the DNB3OS05 and
                    ' DNB3OS06 entries that share the same keys3 and keys4.
                    keys5(DCNT) = "07"
                    ary(DCNT) = sryo
                Loop
            End If
        Catch ex As Exception
            ' The inner exception keeps the original error; the prefix marks type "07".
            Throw New Exception("DNB3OS07 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        retBln = True
        Return retBln
    End Function
    ''' <summary>
    ''' Accepts only text that parses as a 64-bit integer with optional white space around it, read
    ''' in invariant culture. Signs, group separators and values beyond the Long range are rejected.
    ''' The original text is returned trimmed rather than the parsed number, so leading zeros stay:
    ''' " 007" returns "007". Null or empty input throws ArgumentException, as does any text that
    ''' does not parse.
    ''' </summary>
    Private Function FpdNumericCode(ByVal value As String) As String
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite, System.Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("numeric code expected: " & value)
        End If
        Return value.Trim()
    End Function
End Class
End Namespace
