' Copies employment-stabilisation amounts from the sorted work buffer SRTWK into the in-memory
' table 別表US, then writes that table to the database table 別表U年. FDNUIS02 through FDNUIS07 each
' scan SRTWK for rows whose type column is "U " and whose code column equals their own two-digit
' code. They skip rows dated outside the given range, get a 別表US row index from HYOU_SEARCH_FPD2,
' and fill a block of 別表US columns that none of the other five touches. FDNUIS08 only reads 別表US,
' so the fill methods must run before it; their order among themselves does not matter.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '**************************************
    ' 雇用安定事業等（港湾労働者派遣）
    '**************************************
    Function FDNUIS02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' The type code includes a trailing space, so SRTWK(i2, 4) must hold exactly "U " with
        ' that space to match.
        Dim strTKBN As String = "U "
        ' Value compared with SRTWK column 5; FDNUIS03 to FDNUIS07 use "03" to "07" in the same
        ' place to pick their own rows.
        Dim strHCD As String = "02"
        ' Receives the 別表US row index for each matched SRTWK row; it is reassigned for every
        ' match.
        Dim i As Integer = 0
        ' Key column names handed to HYOU_SEARCH_FPD2 along with the source and target table names
        ' when it resolves the target row.
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        ' Stays False until the loop finishes. Every exception is rethrown below, so in practice a
        ' caller gets either True or an exception.
        FDNUIS02 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                ' i2 runs from 0 through inBufCnt1 inclusive. AndAlso short-circuits, so DSPFLG is
                ' only consulted for rows whose type and code already match.
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    ' Both dates are reformatted as fixed-width yyyyMMdd text and compared as
                    ' strings, so text order equals date order, e.g. "20240331" < "20240401". Both
                    ' bounds are inclusive: a row dated exactly on the start or end date is kept.
                    ' An unparseable date in column 29 or in either argument throws and aborts the
                    ' whole method.
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        ' An out-of-range row is skipped before any 別表US row is looked up, so it
                        ' leaves no trace in the table.
                        Continue For
                    End If
                    ' The returned index decides which 別表US row the assignments below overwrite.
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Each amount is parsed and left-padded to 12 digits, e.g. "1234" becomes
                    ' "000000001234"; a blank or non-numeric cell throws. Columns 12 to 17 take
                    ' SRTWK columns 18 and 23 to 27 and end up in U_21 and U_26 to U_30 in
                    ' FDNUIS08. Values are assigned, not added, so if two rows resolve to the same
                    ' index the later one wins.
                    Me.別表US(i, 12) = Long.Parse(SRTWK(i2, 18)).ToString("000000000000")
                    Me.別表US(i, 13) = Long.Parse(SRTWK(i2, 23)).ToString("000000000000")
                    Me.別表US(i, 14) = Long.Parse(SRTWK(i2, 24)).ToString("000000000000")
                    Me.別表US(i, 15) = Long.Parse(SRTWK(i2, 25)).ToString("000000000000")
                    Me.別表US(i, 16) = Long.Parse(SRTWK(i2, 26)).ToString("000000000000")
                    Me.別表US(i, 17) = Long.Parse(SRTWK(i2, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the failing step stays traceable.
            Throw New Exception("FDNUIS02 " + ex.Message, ex)
        End Try
        ' Reached only when every matching row was copied without error.
        FDNUIS02 = True
    End Function
    '**************************************
    ' 雇用安定事業等（建設業務労働者就業機会確保事業）
    '**************************************
    Function FDNUIS03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strTKBN As String = "U "
        ' Selects SRTWK rows with code "03"; filtering and lookup are otherwise the same as in
        ' FDNUIS02.
        Dim strHCD As String = "03"
        Dim i As Integer = 0
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNUIS03 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    ' Same inclusive, text-based date range filter as FDNUIS02; rows outside it
                    ' are skipped.
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        Continue For
                    End If
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Fills 別表US columns 18 to 32 from the contiguous SRTWK columns 13 to 27, one
                    ' to one. FDNUIS08 writes them to U_31 to U_45.
                    Me.別表US(i, 18) = Long.Parse(SRTWK(i2, 13)).ToString("000000000000")
                    Me.別表US(i, 19) = Long.Parse(SRTWK(i2, 14)).ToString("000000000000")
                    Me.別表US(i, 20) = Long.Parse(SRTWK(i2, 15)).ToString("000000000000")
                    Me.別表US(i, 21) = Long.Parse(SRTWK(i2, 16)).ToString("000000000000")
                    Me.別表US(i, 22) = Long.Parse(SRTWK(i2, 17)).ToString("000000000000")
                    Me.別表US(i, 23) = Long.Parse(SRTWK(i2, 18)).ToString("000000000000")
                    Me.別表US(i, 24) = Long.Parse(SRTWK(i2, 19)).ToString("000000000000")
                    Me.別表US(i, 25) = Long.Parse(SRTWK(i2, 20)).ToString("000000000000")
                    Me.別表US(i, 26) = Long.Parse(SRTWK(i2, 21)).ToString("000000000000")
                    Me.別表US(i, 27) = Long.Parse(SRTWK(i2, 22)).ToString("000000000000")
                    Me.別表US(i, 28) = Long.Parse(SRTWK(i2, 23)).ToString("000000000000")
                    Me.別表US(i, 29) = Long.Parse(SRTWK(i2, 24)).ToString("000000000000")
                    Me.別表US(i, 30) = Long.Parse(SRTWK(i2, 25)).ToString("000000000000")
                    Me.別表US(i, 31) = Long.Parse(SRTWK(i2, 26)).ToString("000000000000")
                    Me.別表US(i, 32) = Long.Parse(SRTWK(i2, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' Wraps the failure with this method's name; the caller sees which block failed.
            Throw New Exception("FDNUIS03 " + ex.Message, ex)
        End Try
        FDNUIS03 = True
    End Function
    '**************************************
    ' 雇用安定事業等（建設労働者確保育成助成金等）
    '**************************************
    Function FDNUIS04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strTKBN As String = "U "
        ' Selects SRTWK rows with code "04".
        Dim strHCD As String = "04"
        Dim i As Integer = 0
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNUIS04 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        Continue For
                    End If
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Fills 別表US columns 33 to 41 from SRTWK columns 13 to 18, then 22, 23 and 27,
                    ' skipping 19 to 21 and 24 to 26. FDNUIS08 writes them to U_46 to U_51, U_55,
                    ' U_56 and U_60.
                    Me.別表US(i, 33) = Long.Parse(SRTWK(i2, 13)).ToString("000000000000")
                    Me.別表US(i, 34) = Long.Parse(SRTWK(i2, 14)).ToString("000000000000")
                    Me.別表US(i, 35) = Long.Parse(SRTWK(i2, 15)).ToString("000000000000")
                    Me.別表US(i, 36) = Long.Parse(SRTWK(i2, 16)).ToString("000000000000")
                    Me.別表US(i, 37) = Long.Parse(SRTWK(i2, 17)).ToString("000000000000")
                    Me.別表US(i, 38) = Long.Parse(SRTWK(i2, 18)).ToString("000000000000")
                    Me.別表US(i, 39) = Long.Parse(SRTWK(i2, 22)).ToString("000000000000")
                    Me.別表US(i, 40) = Long.Parse(SRTWK(i2, 23)).ToString("000000000000")
                    Me.別表US(i, 41) = Long.Parse(SRTWK(i2, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNUIS04 " + ex.Message, ex)
        End Try
        FDNUIS04 = True
    End Function
    '**************************************
    ' 雇用安定事業等（建設雇用改善助成金等）
    '**************************************
    Function FDNUIS05(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strTKBN As String = "U "
        ' Selects SRTWK rows with code "05".
        Dim strHCD As String = "05"
        Dim i As Integer = 0
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNUIS05 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        Continue For
                    End If
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Fills 別表US columns 42 to 48 from SRTWK columns 13, 18 and 23 to 27. FDNUIS08
                    ' writes them to U_61, U_66 and U_71 to U_75.
                    Me.別表US(i, 42) = Long.Parse(SRTWK(i2, 13)).ToString("000000000000")
                    Me.別表US(i, 43) = Long.Parse(SRTWK(i2, 18)).ToString("000000000000")
                    Me.別表US(i, 44) = Long.Parse(SRTWK(i2, 23)).ToString("000000000000")
                    Me.別表US(i, 45) = Long.Parse(SRTWK(i2, 24)).ToString("000000000000")
                    Me.別表US(i, 46) = Long.Parse(SRTWK(i2, 25)).ToString("000000000000")
                    Me.別表US(i, 47) = Long.Parse(SRTWK(i2, 26)).ToString("000000000000")
                    Me.別表US(i, 48) = Long.Parse(SRTWK(i2, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNUIS05 " + ex.Message, ex)
        End Try
        FDNUIS05 = True
    End Function
    '**************************************
    ' 雇用安定事業等（障害者雇用安定助成金等）
    '**************************************
    Function FDNUIS06(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strTKBN As String = "U "
        ' Selects SRTWK rows with code "06".
        Dim strHCD As String = "06"
        Dim i As Integer = 0
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNUIS06 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        Continue For
                    End If
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Fills 別表US columns 49 to 53 from SRTWK columns 18 to 22. FDNUIS08 writes
                    ' them to U_81 to U_85.
                    Me.別表US(i, 49) = Long.Parse(SRTWK(i2, 18)).ToString("000000000000")
                    Me.別表US(i, 50) = Long.Parse(SRTWK(i2, 19)).ToString("000000000000")
                    Me.別表US(i, 51) = Long.Parse(SRTWK(i2, 20)).ToString("000000000000")
                    Me.別表US(i, 52) = Long.Parse(SRTWK(i2, 21)).ToString("000000000000")
                    Me.別表US(i, 53) = Long.Parse(SRTWK(i2, 22)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNUIS06 " + ex.Message, ex)
        End Try
        FDNUIS06 = True
    End Function
    '**************************************
    ' 雇用安定事業等（三セク等を特定された者の雇用安定助成金等）
    '**************************************
    Function FDNUIS07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strTKBN As String = "U "
        ' Selects SRTWK rows with code "07".
        Dim strHCD As String = "07"
        Dim i As Integer = 0
        Dim COLNM() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNUIS07 = False
        Try
            ' SRTWK --> 別表US
            For i2 As Integer = 0 To inBufCnt1
                If SRTWK(i2, 4) = strTKBN AndAlso SRTWK(i2, 5) = strHCD AndAlso DSPFLG(SRTWK, i2) Then
                    If Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                       Or Date.Parse(SRTWK(i2, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd") Then
                        Continue For
                    End If
                    i = HYOU_SEARCH_FPD2("SRTWK", i2, "別表US", COLNM)
                    ' Fills 別表US columns 54 to 58 from SRTWK columns 13 to 17. FDNUIS08 writes
                    ' them to U_91 to U_95.
                    Me.別表US(i, 54) = Long.Parse(SRTWK(i2, 13)).ToString("000000000000")
                    Me.別表US(i, 55) = Long.Parse(SRTWK(i2, 14)).ToString("000000000000")
                    Me.別表US(i, 56) = Long.Parse(SRTWK(i2, 15)).ToString("000000000000")
                    Me.別表US(i, 57) = Long.Parse(SRTWK(i2, 16)).ToString("000000000000")
                    Me.別表US(i, 58) = Long.Parse(SRTWK(i2, 17)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNUIS07 " + ex.Message, ex)
        End Try
        FDNUIS07 = True
    End Function
    '**************************************
    ' 雇用安定事業等　データ作成
    '**************************************
    Function FDNUIS08() As Boolean
        ' Rebuilt for every 別表US row. It first holds the UPDATE, and is replaced by the INSERT
        ' text only when the UPDATE matched nothing.
        Dim wkSQL As String
        ' Holds 別表US column 0 parsed as a date; only its year is used, for CHKKEY.
        Dim wk年度 As Date

        FDNUIS08 = False
        Try
            '年度
            wkSQL = ""
            ' Rows are processed in order until the first one whose column 0 is empty. In VB a
            ' Nothing string also compares equal to "", so never-filled rows end the loop too, and
            ' rows after such a gap are never written.
            For i As Integer = 0 To 別表US.GetLength(0) - 1
                If 別表US(i, 0) = "" Then
                    Exit For
                End If
                ' CDate follows the current culture; a value it cannot read throws and ends the
                ' method through the Catch.
                wk年度 = CDate(別表US(i, 0))
                ' Normalises TCD to two digits and HCD to three for the key, e.g. "5" becomes "05"
                ' and "2" becomes "002". A blank value throws in Integer.Parse.
                Dim wkTCD As String = Integer.Parse(別表US(i, 2)).ToString("00")
                Dim wkHCD As String = Integer.Parse(別表US(i, 3)).ToString("000")
                ' CHKKEY is the year, six zeros, TCD, HCD and "00". Year 2024 with TCD 5 and HCD 2
                ' gives 20240000000500200, 17 characters. The INSERT builds the key with the same
                ' expression, so both paths store an identical key.
                wkSQL = ""
                'UPDATE
                wkSQL = wkSQL + "UPDATE 別表U年"
                ' The SET list maps 別表US columns by position: 0 to 5 go to NENDO, TUKI, TCD, HCD,
                ' DIV and 区分; 7 to 11 go to U_1 to U_5; 12 to 58 go to U_21 to U_95 as filled by
                ' FDNUIS02 to FDNUIS07; 60 to 62 go to U_901 to U_903; and 63 goes to SEL. Columns
                ' 6 and 59 are not written. NENDO and TUKI become SQL null when they trim to "" or
                ' "0"; otherwise SqlStr quotes them. The remaining numeric cells are placed
                ' unquoted, so 000000001234 goes in as a numeric literal.
                wkSQL = wkSQL + "   SET "
                ' NENDO 
                ' 2015/11/02 CHG 新所得税法対応 -------------------------------------------------->>>>
                wkSQL = wkSQL + "NENDO = " & If(別表US(i, 0).Trim = "" Or 別表US(i, 0).Trim = "0", "null", SqlStr(別表US(i, 0)))    ' 対象年月
                ' 2015/11/02 CHG 新所得税法対応 --------------------------------------------------<<<<

                ' TUKI 
                ' 2015/11/02 CHG 新所得税法対応 -------------------------------------------------->>>>
                wkSQL = wkSQL + ",TUKI = " & If(別表US(i, 1).Trim = "" Or 別表US(i, 1).Trim = "0", "null", SqlStr(別表US(i, 1)))  ' 対象月
                ' 2015/11/02 CHG 新所得税法対応 --------------------------------------------------<<<<

                ' TCD 
                wkSQL = wkSQL + ",TCD = " & 別表US(i, 2)
                ' HCD 
                wkSQL = wkSQL + ",HCD = " & 別表US(i, 3)
                ' DIV 
                wkSQL = wkSQL + ",DIV = " & 別表US(i, 4)
                ' 区分 
                wkSQL = wkSQL + ",区分 = " & 別表US(i, 5)
                ' CHKKEY (条件を自動生成)
                wkSQL = wkSQL + ",CHKKEY =  '" & wk年度.ToString("yyyy") & "000000" & wkTCD & wkHCD & "00'"
                ' U_1 
                wkSQL = wkSQL + ",U_1 = " & 別表US(i, 7)
                ' U_2 
                wkSQL = wkSQL + ",U_2 = " & 別表US(i, 8)
                ' U_3 
                wkSQL = wkSQL + ",U_3 = " & 別表US(i, 9)
                ' U_4 
                wkSQL = wkSQL + ",U_4 = " & 別表US(i, 10)
                ' U_5 
                wkSQL = wkSQL + ",U_5 = " & 別表US(i, 11)
                ' U_21 
                wkSQL = wkSQL + ",U_21 = " & 別表US(i, 12)
                ' U_26 
                wkSQL = wkSQL + ",U_26 = " & 別表US(i, 13)
                ' U_27 
                wkSQL = wkSQL + ",U_27 = " & 別表US(i, 14)
                ' U_28 
                wkSQL = wkSQL + ",U_28 = " & 別表US(i, 15)
                ' U_29 
                wkSQL = wkSQL + ",U_29 = " & 別表US(i, 16)
                ' U_30 
                wkSQL = wkSQL + ",U_30 = " & 別表US(i, 17)
                ' U_31 
                wkSQL = wkSQL + ",U_31 = " & 別表US(i, 18)
                ' U_32 
                wkSQL = wkSQL + ",U_32 = " & 別表US(i, 19)
                ' U_33 
                wkSQL = wkSQL + ",U_33 = " & 別表US(i, 20)
                ' U_34 
                wkSQL = wkSQL + ",U_34 = " & 別表US(i, 21)
                ' U_35 
                wkSQL = wkSQL + ",U_35 = " & 別表US(i, 22)
                ' U_36 
                wkSQL = wkSQL + ",U_36 = " & 別表US(i, 23)
                ' U_37 
                wkSQL = wkSQL + ",U_37 = " & 別表US(i, 24)
                ' U_38 
                wkSQL = wkSQL + ",U_38 = " & 別表US(i, 25)
                ' U_39 
                wkSQL = wkSQL + ",U_39 = " & 別表US(i, 26)
                ' U_40 
                wkSQL = wkSQL + ",U_40 = " & 別表US(i, 27)
                ' U_41 
                wkSQL = wkSQL + ",U_41 = " & 別表US(i, 28)
                ' U_42 
                wkSQL = wkSQL + ",U_42 = " & 別表US(i, 29)
                ' U_43 
                wkSQL = wkSQL + ",U_43 = " & 別表US(i, 30)
                ' U_44 
                wkSQL = wkSQL + ",U_44 = " & 別表US(i, 31)
                ' U_45 
                wkSQL = wkSQL + ",U_45 = " & 別表US(i, 32)
                ' U_46 
                wkSQL = wkSQL + ",U_46 = " & 別表US(i, 33)
                ' U_47 
                wkSQL = wkSQL + ",U_47 = " & 別表US(i, 34)
                ' U_48 
                wkSQL = wkSQL + ",U_48 = " & 別表US(i, 35)
                ' U_49 
                wkSQL = wkSQL + ",U_49 = " & 別表US(i, 36)
                ' U_50 
                wkSQL = wkSQL + ",U_50 = " & 別表US(i, 37)
                ' U_51 
                wkSQL = wkSQL + ",U_51 = " & 別表US(i, 38)
                ' U_55 
                wkSQL = wkSQL + ",U_55 = " & 別表US(i, 39)
                ' U_56 
                wkSQL = wkSQL + ",U_56 = " & 別表US(i, 40)
                ' U_60 
                wkSQL = wkSQL + ",U_60 = " & 別表US(i, 41)
                ' U_61 
                wkSQL = wkSQL + ",U_61 = " & 別表US(i, 42)
                ' U_66 
                wkSQL = wkSQL + ",U_66 = " & 別表US(i, 43)
                ' U_71 
                wkSQL = wkSQL + ",U_71 = " & 別表US(i, 44)
                ' U_72 
                wkSQL = wkSQL + ",U_72 = " & 別表US(i, 45)
                ' U_73 
                wkSQL = wkSQL + ",U_73 = " & 別表US(i, 46)
                ' U_74 
                wkSQL = wkSQL + ",U_74 = " & 別表US(i, 47)
                ' U_75 
                wkSQL = wkSQL + ",U_75 = " & 別表US(i, 48)
                ' U_81 
                wkSQL = wkSQL + ",U_81 = " & 別表US(i, 49)
                ' U_82 
                wkSQL = wkSQL + ",U_82 = " & 別表US(i, 50)
                ' U_83 
                wkSQL = wkSQL + ",U_83 = " & 別表US(i, 51)
                ' U_84 
                wkSQL = wkSQL + ",U_84 = " & 別表US(i, 52)
                ' U_85 
                wkSQL = wkSQL + ",U_85 = " & 別表US(i, 53)
                ' U_91 
                wkSQL = wkSQL + ",U_91 = " & 別表US(i, 54)
                ' U_92 
                wkSQL = wkSQL + ",U_92 = " & 別表US(i, 55)
                ' U_93 
                wkSQL = wkSQL + ",U_93 = " & 別表US(i, 56)
                ' U_94 
                wkSQL = wkSQL + ",U_94 = " & 別表US(i, 57)
                ' U_95 
                wkSQL = wkSQL + ",U_95 = " & 別表US(i, 58)
                ' U_901 
                wkSQL = wkSQL + ",U_901 =  " & SqlStr(別表US(i, 60))
                ' U_902 
                wkSQL = wkSQL + ",U_902 =  " & SqlStr(別表US(i, 61))
                ' U_903 
                wkSQL = wkSQL + ",U_903 =  " & SqlStr(別表US(i, 62))
                ' SEL 
                wkSQL = wkSQL + ",SEL = " & 別表US(i, 63)

                'WHERE 
                wkSQL = wkSQL + " WHERE NENDO = " & SqlStr(別表US(i, 0))
                ' The match uses only NENDO, quoted as text, plus TCD and HCD. TUKI, DIV and 区分
                ' are not part of it, so every stored row sharing those three values is rewritten.
                wkSQL = wkSQL + "   AND TCD = " & 別表US(i, 2)
                wkSQL = wkSQL + "   AND HCD = " & 別表US(i, 3)
                ' The result is taken as the number of rows updated. Zero or less means nothing
                ' matched, and the same 別表US row is inserted instead.
                If db.ExecuteSql5(wkSQL, -1) <= 0 Then
                    ' UPDATEで対象が無ければ INSERT
                    wkSQL = ""
                    ' This column list must keep the same order and count as the Values list built
                    ' below. Adding a column means changing the SET list, this list and the Values
                    ' list together.
                    wkSQL += "Insert Into 別表U年"
                    wkSQL += "  ("
                    wkSQL += "NENDO"
                    wkSQL += ",TUKI"
                    wkSQL += ",TCD"
                    wkSQL += ",HCD"
                    wkSQL += ",DIV"
                    wkSQL += ",区分"
                    wkSQL += ",CHKKEY"
                    wkSQL += ",U_1"
                    wkSQL += ",U_2"
                    wkSQL += ",U_3"
                    wkSQL += ",U_4"
                    wkSQL += ",U_5"
                    wkSQL += ",U_21"
                    wkSQL += ",U_26"
                    wkSQL += ",U_27"
                    wkSQL += ",U_28"
                    wkSQL += ",U_29"
                    wkSQL += ",U_30"
                    wkSQL += ",U_31"
                    wkSQL += ",U_32"
                    wkSQL += ",U_33"
                    wkSQL += ",U_34"
                    wkSQL += ",U_35"
                    wkSQL += ",U_36"
                    wkSQL += ",U_37"
                    wkSQL += ",U_38"
                    wkSQL += ",U_39"
                    wkSQL += ",U_40"
                    wkSQL += ",U_41"
                    wkSQL += ",U_42"
                    wkSQL += ",U_43"
                    wkSQL += ",U_44"
                    wkSQL += ",U_45"
                    wkSQL += ",U_46"
                    wkSQL += ",U_47"
                    wkSQL += ",U_48"
                    wkSQL += ",U_49"
                    wkSQL += ",U_50"
                    wkSQL += ",U_51"
                    wkSQL += ",U_55"
                    wkSQL += ",U_56"
                    wkSQL += ",U_60"
                    wkSQL += ",U_61"
                    wkSQL += ",U_66"
                    wkSQL += ",U_71"
                    wkSQL += ",U_72"
                    wkSQL += ",U_73"
                    wkSQL += ",U_74"
                    wkSQL += ",U_75"
                    wkSQL += ",U_81"
                    wkSQL += ",U_82"
                    wkSQL += ",U_83"
                    wkSQL += ",U_84"
                    wkSQL += ",U_85"
                    wkSQL += ",U_91"
                    wkSQL += ",U_92"
                    wkSQL += ",U_93"
                    wkSQL += ",U_94"
                    wkSQL += ",U_95"
                    wkSQL += ",U_901"
                    wkSQL += ",U_902"
                    wkSQL += ",U_903"
                    wkSQL += ",SEL"
                    ' The values follow the same position mapping and the same null rule for NENDO
                    ' and TUKI as the UPDATE above.
                    wkSQL += ") Values  ("
                    ' NENDO
                    ' 2015/11/02 CHG 新所得税法対応 -------------------------------------------------->>>>
                    wkSQL += If(別表US(i, 0).Trim = "" Or 別表US(i, 0).Trim = "0", "null", SqlStr(別表US(i, 0)))    ' 対象年月
                    ' 2015/11/02 CHG 新所得税法対応 --------------------------------------------------<<<<

                    ' TUKI
                    ' 2015/11/02 CHG 新所得税法対応 -------------------------------------------------->>>>
                    wkSQL += "," & If(別表US(i, 1).Trim = "" Or 別表US(i, 1).Trim = "0", "null", SqlStr(別表US(i, 1)))  ' 対象月
                    ' 2015/11/02 CHG 新所得税法対応 --------------------------------------------------<<<<

                    ' TCD
                    wkSQL += "," & 別表US(i, 2)
                    ' HCD
                    wkSQL += "," & 別表US(i, 3)
                    ' DIV
                    wkSQL += "," & 別表US(i, 4)
                    ' 区分
                    wkSQL += "," & 別表US(i, 5)
                    ' CHKKEY (条件を自動生成)
                    wkSQL += ", '" & wk年度.ToString("yyyy") & "000000" & wkTCD & wkHCD & "00'"
                    ' U_1
                    wkSQL += "," & 別表US(i, 7)
                    ' U_2
                    wkSQL += "," & 別表US(i, 8)
                    ' U_3
                    wkSQL += "," & 別表US(i, 9)
                    ' U_4
                    wkSQL += "," & 別表US(i, 10)
                    ' U_5
                    wkSQL += "," & 別表US(i, 11)
                    ' U_21
                    wkSQL += "," & 別表US(i, 12)
                    ' U_26
                    wkSQL += "," & 別表US(i, 13)
                    ' U_27
                    wkSQL += "," & 別表US(i, 14)
                    ' U_28
                    wkSQL += "," & 別表US(i, 15)
                    ' U_29
                    wkSQL += "," & 別表US(i, 16)
                    ' U_30
                    wkSQL += "," & 別表US(i, 17)
                    ' U_31
                    wkSQL += "," & 別表US(i, 18)
                    ' U_32
                    wkSQL += "," & 別表US(i, 19)
                    ' U_33
                    wkSQL += "," & 別表US(i, 20)
                    ' U_34
                    wkSQL += "," & 別表US(i, 21)
                    ' U_35
                    wkSQL += "," & 別表US(i, 22)
                    ' U_36
                    wkSQL += "," & 別表US(i, 23)
                    ' U_37
                    wkSQL += "," & 別表US(i, 24)
                    ' U_38
                    wkSQL += "," & 別表US(i, 25)
                    ' U_39
                    wkSQL += "," & 別表US(i, 26)
                    ' U_40
                    wkSQL += "," & 別表US(i, 27)
                    ' U_41
                    wkSQL += "," & 別表US(i, 28)
                    ' U_42
                    wkSQL += "," & 別表US(i, 29)
                    ' U_43
                    wkSQL += "," & 別表US(i, 30)
                    ' U_44
                    wkSQL += "," & 別表US(i, 31)
                    ' U_45
                    wkSQL += "," & 別表US(i, 32)
                    ' U_46
                    wkSQL += "," & 別表US(i, 33)
                    ' U_47
                    wkSQL += "," & 別表US(i, 34)
                    ' U_48
                    wkSQL += "," & 別表US(i, 35)
                    ' U_49
                    wkSQL += "," & 別表US(i, 36)
                    ' U_50
                    wkSQL += "," & 別表US(i, 37)
                    ' U_51
                    wkSQL += "," & 別表US(i, 38)
                    ' U_55
                    wkSQL += "," & 別表US(i, 39)
                    ' U_56
                    wkSQL += "," & 別表US(i, 40)
                    ' U_60
                    wkSQL += "," & 別表US(i, 41)
                    ' U_61
                    wkSQL += "," & 別表US(i, 42)
                    ' U_66
                    wkSQL += "," & 別表US(i, 43)
                    ' U_71
                    wkSQL += "," & 別表US(i, 44)
                    ' U_72
                    wkSQL += "," & 別表US(i, 45)
                    ' U_73
                    wkSQL += "," & 別表US(i, 46)
                    ' U_74
                    wkSQL += "," & 別表US(i, 47)
                    ' U_75
                    wkSQL += "," & 別表US(i, 48)
                    ' U_81
                    wkSQL += "," & 別表US(i, 49)
                    ' U_82
                    wkSQL += "," & 別表US(i, 50)
                    ' U_83
                    wkSQL += "," & 別表US(i, 51)
                    ' U_84
                    wkSQL += "," & 別表US(i, 52)
                    ' U_85
                    wkSQL += "," & 別表US(i, 53)
                    ' U_91
                    wkSQL += "," & 別表US(i, 54)
                    ' U_92
                    wkSQL += "," & 別表US(i, 55)
                    ' U_93
                    wkSQL += "," & 別表US(i, 56)
                    ' U_94
                    wkSQL += "," & 別表US(i, 57)
                    ' U_95
                    wkSQL += "," & 別表US(i, 58)
                    ' U_901
                    wkSQL += ", " & SqlStr(別表US(i, 60))
                    ' U_902
                    wkSQL += ", " & SqlStr(別表US(i, 61))
                    ' U_903
                    wkSQL += ", " & SqlStr(別表US(i, 62))
                    ' SEL
                    wkSQL += "," & 別表US(i, 63)

                    ' Closes the Values list opened after the column names.
                    wkSQL += ")"

                    ' The INSERT's return value is not examined; the loop moves on to the next
                    ' 別表US row either way.
                    db.ExecuteSql5(wkSQL, -1)
                End If
            Next

        Catch ex As Exception
            ' Each statement runs as soon as it is built, so rows handled before a failure are
            ' already written when this exception leaves the method.
            Throw New Exception("FDNUIS08 " + ex.Message, ex)
        End Try
        ' Reached only after every non-empty 別表US row has been updated or inserted.
        FDNUIS08 = True
    End Function

    ''' <summary>
    ''' Produces a quoted SQL text literal: it wraps the value in single quotes and doubles any
    ''' embedded quote, so it's becomes 'it''s'. A Nothing argument is treated as empty and yields
    ''' ''.
    ''' </summary>
    Private Shared Function SqlStr(ByVal s As String) As String
        Return "'" & If(s, String.Empty).Replace("'", "''") & "'"
    End Function
End Class
End Namespace
