' Four functions read annual rows of NENE県 for one prefecture code and a range of NENDO values,
' and turn every row into a fixed-width 256-character record whose count fields are all zero. They
' differ only in the two-digit form code written into the record and into keys5 ("10" to "13") and
' in the name prefixed to rethrown errors. Each appends to state shared across the class: the
' counter DCNT, the record array ary and the parallel key arrays keys0 to keys5, which are all
' grown to the same upper bound DCNT. Nothing here resets that state, so records from successive
' calls, in any order, accumulate after those already present.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '10	:年度内訳（全制度）    FPD_C_NENDO_38_44
    '11	:年度内訳（全制度）    FPD_D_NENDO_38_44
    '12	:年度内訳（全制度）    FPD_E_NENDO_39_45
    '13	:年度内訳（全制度）    FPD_F_NENDO_39_45

    Public Function DNEOSK10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '    年度内訳（男女年齢）
        Dim DNEO_tenyu As OdbcDataReader = Nothing
        ' s1 collects the whole query text, which is sent once with the year bounds quoted and the
        ' codes inlined as numbers; strArg is rebuilt from empty for each row read.
        Dim s1 As String = ""
        Dim strArg As String = ""

        ' The selected columns get a tb1_ alias, and the row loop reads them back only by those
        ' alias names, so renaming an alias here means changing the reader lookups too.
        s1 = "select "
        s1 &= " tb1.NENDO as tb1_NENDO"
        s1 &= ",tb1.TCD as tb1_TCD"
        s1 &= ",tb1.TUKI As tb1_TUKI"

        s1 &= " from NENE県 as tb1 "
        ' An empty insurer code lets every insurer of the prefecture qualify; any other value
        ' narrows the rows to that single HCD.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' Year bounds are compared as quoted text with single quotes doubled, so BETWEEN
            ' follows the database's text ordering. The prefecture code goes through CLng, so an
            ' empty or non-numeric value throws here, before the Try, and reaches the caller
            ' without the DNEOSK10 prefix. A row is kept only if its insurer exists in 保険者マスタ for
            ' the same prefecture and its 報告マスタ N_FPD equals 1; with no 報告マスタ row the subquery is
            ' NULL and the row is dropped.
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
        Else
            ' Same filter plus tb1.HCD equal to the insurer code; CLng turns "0123" into 123 and
            ' throws on a non-numeric value before any query runs.
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 "
        End If

        ' Every failure inside the Try is rethrown, so callers see either True or an exception,
        ' not False.
        DNEOSK10 = False

        Try
            ' The reader returned here is read forward only and released in Finally.
            DNEO_tenyu = db.ExecuteSql2(s1, -1)

            ' With no matching rows nothing is appended, DCNT stays as it was, and the function
            ' still returns True.
            If DNEO_tenyu.HasRows = True Then
                ' Read advances before each pass, so the body runs once per row and the loop ends
                ' when Read returns False.
                Do Until Not DNEO_tenyu.Read
                    ' Assigning Nothing to a Date gives Date.MinValue, which stays in place when
                    ' TUKI is DBNull and is tested below to choose the key year.
                    Dim wTukizenOrEmpty As Date = Nothing
                    Dim wNenTo As Date
                    If Not IsDBNull(DNEO_tenyu("tb1_TUKI")) Then
                        wTukizenOrEmpty = CDate(DNEO_tenyu("tb1_TUKI"))
                    End If
                    ' NENDO must convert with CDate; a null or unparsable value throws and is
                    ' rethrown with the method name prefixed.
                    wNenTo = CDate(DNEO_tenyu("tb1_NENDO"))

                    ' sHCD holds the same "777" written as the insurer field, so records never
                    ' carry the real HCD; with an empty insurer argument, rows of several insurers
                    ' in one year yield records with identical keys.
                    Dim sHCD As String = "777"
                    ' DCNT is raised before use, so the first record of this call lands one past
                    ' its value on entry; entering with DCNT = 4 and reading three rows fills
                    ' indexes 5, 6 and 7.
                    DCNT += 1
                    ' Each ReDim Preserve copies the array into a new one of length DCNT + 1; all
                    ' seven grow together, including keys0, which this method does not fill, so
                    ' every index up to DCNT exists in each array.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Field widths in order are 2, 4, 2, 3, 2, 2, 1, 6, 4, 1, 13, 13 and 8, a
                    ' 61-character header, followed by fifteen 13-digit counts of 195 characters,
                    ' 256 in all.
                    strArg = ""
                    ' Takes two characters from index 5 of the GetWareki text; a result shorter
                    ' than seven characters makes Substring throw, and the Catch rewraps that.
                    strArg &= GetWareki(DNEO_tenyu("tb1_NENDO")).Substring(5, 2)    '年
                    strArg &= "0000"                                                '回数
                    ' Format "00" pads one-digit codes, so 5 becomes "05" and 13 stays "13"; a
                    ' code of 100 or more prints three digits and shifts every later field one
                    ' place right.
                    strArg &= Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString          '都道府県
                    strArg &= "777"                                                '保険者
                    strArg &= "E "                                                 '診療区分
                    strArg &= "10"                                                 '様式
                    strArg &= "2"                                                  '提出区分
                    ' The local date when the row is built, six digits of two each for year, month
                    ' and day; rows built across midnight can differ.
                    strArg &= DateTime.Today.ToString("yyMMdd").ToString  '提出年月日
                    strArg &= "0000"                                               '県回コード
                    strArg &= "0"                                                  '削除
                    strArg &= "             "                                     '予備１
                    strArg &= "             "                                     '予備２
                    strArg &= "        "                                           '予備3
                    ' Every count is the literal zero string, so the records carry header data
                    ' only and no figure is read from the database.
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 4000～(65～74歳
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 4000～
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）1～2000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）2000～4000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）4000～

                    ' TUKI, when present, decides the year key, otherwise NENDO does; a TUKI equal
                    ' to Date.MinValue also falls back, since the test cannot tell it from a null.
                    If wTukizenOrEmpty = Date.MinValue Then
                        keys1(DCNT) = wNenTo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTukizenOrEmpty.ToString("yyyy")
                    End If
                    ' keys3 repeats the two-digit prefecture field, keys4 formats "777" as three
                    ' digits, unchanged, and keys5 matches the form code placed in the record.
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                    keys5(DCNT) = "10"

                    ' The record sits at the same index as its keys, keeping ary and the key
                    ' arrays aligned for positional reads.
                    ary(DCNT) = strArg
                Loop
            End If

            ' Exit Try leaves the block normally, and Finally still runs.
            Exit Try
        Catch ex As Exception
            ' The prefix names which of the four builders failed, and the original exception is
            ' kept as InnerException.
            Throw New Exception("DNEOSK10 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing if ExecuteSql2 threw, hence the check before Dispose.
            If DNEO_tenyu IsNot Nothing Then
                DNEO_tenyu.Dispose()
            End If
            DNEO_tenyu = Nothing
        End Try

        ' Reached only when the query and every row were processed without error.
        DNEOSK10 = True
    End Function
    ''' <summary>
    ''' Query, filters and layout match DNEOSK10; only the form code "11" at record offset 13 and in
    ''' keys5, and the error prefix, differ, so a change to one builder usually has to be made in
    ''' all four.
    ''' </summary>
    Public Function DNEOSK11(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度内訳（ＪＣＢＲ）支出の部（全制度）
        Dim DNEO_tenyu As OdbcDataReader = Nothing
        Dim s1 As String = ""
        Dim strArg As String = ""

        s1 = "select "
        s1 &= " tb1.NENDO as tb1_NENDO"
        s1 &= ",tb1.TCD as tb1_TCD"
        s1 &= ",tb1.TUKI As tb1_TUKI"

        s1 &= " from NENE県 as tb1 "
        ' Only an empty string selects all insurers; a string of spaces does not count as empty
        ' and goes to CLng.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
        Else
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 "
        End If

        ' As above, failures surface as exceptions rather than as this False.
        DNEOSK11 = False


        Try
            DNEO_tenyu = db.ExecuteSql2(s1, -1)

            If DNEO_tenyu.HasRows = True Then
                ' Each row read appends exactly one record, so DCNT grows by the number of rows
                ' returned.
                Do Until Not DNEO_tenyu.Read
                    Dim wTukizenOrEmpty As Date = Nothing
                    Dim wNenTo As Date
                    ' CDate on DBNull throws, so without this check a missing TUKI would abort the
                    ' whole call.
                    If Not IsDBNull(DNEO_tenyu("tb1_TUKI")) Then
                        wTukizenOrEmpty = CDate(DNEO_tenyu("tb1_TUKI"))
                    End If
                    wNenTo = CDate(DNEO_tenyu("tb1_NENDO"))

                    Dim sHCD As String = "777"
                    ' Records from this call follow any already appended by earlier calls; DCNT is
                    ' the shared highest used index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strArg = ""
                    strArg &= GetWareki(DNEO_tenyu("tb1_NENDO")).Substring(5, 2)    '年
                    strArg &= "0000"                                                '回数
                    strArg &= Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString          '都道府県
                    strArg &= "777"                                                '保険者
                    ' "E " is two characters, its trailing space filling the field to width 2.
                    strArg &= "E "                                                 '診療区分
                    strArg &= "11"                                                 '様式
                    strArg &= "2"                                                  '提出区分
                    strArg &= DateTime.Today.ToString("yyMMdd").ToString  '提出年月日
                    strArg &= "0000"                                               '県回コード
                    strArg &= "0"                                                  '削除
                    ' The three blank spares are 13, 13 and 8 spaces; their lengths must stay
                    ' exact or every count field moves.
                    strArg &= "             "                                     '予備１
                    strArg &= "             "                                     '予備２
                    strArg &= "        "                                           '予備3
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 4000～(65～74歳
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 4000～
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）1～2000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）2000～4000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）4000～

                    ' Same year-key choice as in DNEOSK10: TUKI year first, NENDO year when TUKI
                    ' was null.
                    If wTukizenOrEmpty = Date.MinValue Then
                        keys1(DCNT) = wNenTo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTukizenOrEmpty.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                    ' Must stay equal to the form code at record offsets 13 and 14.
                    keys5(DCNT) = "11"

                    ary(DCNT) = strArg
                Loop
            End If

            Exit Try
        Catch ex As Exception
            ' Wrapped with this method's name so a failure in the "11" records can be told apart.
            Throw New Exception("DNEOSK11 " & ex.Message, ex)
        Finally
            If DNEO_tenyu IsNot Nothing Then
                DNEO_tenyu.Dispose()
            End If
            DNEO_tenyu = Nothing
        End Try

        DNEOSK11 = True
    End Function
    ''' <summary>
    ''' A third copy of the same builder; it writes form code "12" and otherwise produces the same
    ''' 256-character records.
    ''' </summary>
    Public Function DNEOSK12(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度内訳（ＪＣＢＲ）支出の部（全制度）
        Dim DNEO_tenyu As OdbcDataReader = Nothing
        Dim s1 As String = ""
        Dim strArg As String = ""

        s1 = "select "
        s1 &= " tb1.NENDO as tb1_NENDO"
        s1 &= ",tb1.TCD as tb1_TCD"
        s1 &= ",tb1.TUKI As tb1_TUKI"

        s1 &= " from NENE県 as tb1 "
        ' Branch choice and filter rules are those of DNEOSK10.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
        Else
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 "
        End If

        ' The visible result is True or an exception.
        DNEOSK12 = False


        Try
            ' The same query text as the other builders, so for equal arguments each returns the
            ' same rows.
            DNEO_tenyu = db.ExecuteSql2(s1, -1)

            If DNEO_tenyu.HasRows = True Then
                Do Until Not DNEO_tenyu.Read
                    Dim wTukizenOrEmpty As Date = Nothing
                    Dim wNenTo As Date
                    If Not IsDBNull(DNEO_tenyu("tb1_TUKI")) Then
                        wTukizenOrEmpty = CDate(DNEO_tenyu("tb1_TUKI"))
                    End If
                    wNenTo = CDate(DNEO_tenyu("tb1_NENDO"))

                    Dim sHCD As String = "777"
                    ' Appending continues from the shared DCNT, so after DNEOSK10 and DNEOSK11
                    ' these records follow theirs.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strArg = ""
                    ' Depends on GetWareki text having at least seven characters.
                    strArg &= GetWareki(DNEO_tenyu("tb1_NENDO")).Substring(5, 2)    '年
                    strArg &= "0000"                                                '回数
                    strArg &= Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString          '都道府県
                    strArg &= "777"                                                '保険者
                    strArg &= "E "                                                 '診療区分
                    ' The only record field here that differs from the other builders.
                    strArg &= "12"                                                 '様式
                    strArg &= "2"                                                  '提出区分
                    strArg &= DateTime.Today.ToString("yyMMdd").ToString  '提出年月日
                    strArg &= "0000"                                               '県回コード
                    strArg &= "0"                                                  '削除
                    strArg &= "             "                                     '予備１
                    strArg &= "             "                                     '予備２
                    strArg &= "        "                                           '予備3
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 4000～(65～74歳
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 4000～
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）1～2000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）2000～4000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）4000～

                    ' The year key comes from TUKI when present, else from NENDO.
                    If wTukizenOrEmpty = Date.MinValue Then
                        keys1(DCNT) = wNenTo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTukizenOrEmpty.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                    ' keys5 carries "12" to match the record's form field.
                    keys5(DCNT) = "12"

                    ary(DCNT) = strArg
                Loop
            End If

            Exit Try
        Catch ex As Exception
            ' The name prefix identifies the "12" builder in the message.
            Throw New Exception("DNEOSK12 " & ex.Message, ex)
        Finally
            If DNEO_tenyu IsNot Nothing Then
                DNEO_tenyu.Dispose()
            End If
            DNEO_tenyu = Nothing
        End Try

        ' True only after every row has been appended.
        DNEOSK12 = True
    End Function
    ''' <summary>
    ''' The last copy of the builder, writing form code "13"; query, filters and layout match the
    ''' other three.
    ''' </summary>
    Public Function DNEOSK13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度内訳（ＪＣＢＲ）支出の部（全制度）
        Dim DNEO_tenyu As OdbcDataReader = Nothing
        Dim s1 As String = ""
        Dim strArg As String = ""

        s1 = "select "
        s1 &= " tb1.NENDO as tb1_NENDO"
        s1 &= ",tb1.TCD as tb1_TCD"
        s1 &= ",tb1.TUKI As tb1_TUKI"

        s1 &= " from NENE県 as tb1 "
        ' Empty insurer code means all qualifying insurers; otherwise one HCD.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1"
        Else
            s1 &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 "
        End If

        ' As in the other builders, the caller never sees this False.
        DNEOSK13 = False


        Try
            ' The reader is disposed in Finally whatever happens in the loop.
            DNEO_tenyu = db.ExecuteSql2(s1, -1)

            If DNEO_tenyu.HasRows = True Then
                Do Until Not DNEO_tenyu.Read
                    Dim wTukizenOrEmpty As Date = Nothing
                    Dim wNenTo As Date
                    If Not IsDBNull(DNEO_tenyu("tb1_TUKI")) Then
                        wTukizenOrEmpty = CDate(DNEO_tenyu("tb1_TUKI"))
                    End If
                    wNenTo = CDate(DNEO_tenyu("tb1_NENDO"))

                    Dim sHCD As String = "777"
                    ' Continues the shared index after whatever the earlier builders appended.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strArg = ""
                    strArg &= GetWareki(DNEO_tenyu("tb1_NENDO")).Substring(5, 2)    '年
                    strArg &= "0000"                                                '回数
                    strArg &= Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString          '都道府県
                    strArg &= "777"                                                '保険者
                    strArg &= "E "                                                 '診療区分
                    ' Form code "13" at offsets 13 and 14; all other fields match DNEOSK10.
                    strArg &= "13"                                                 '様式
                    strArg &= "2"                                                  '提出区分
                    strArg &= DateTime.Today.ToString("yyMMdd").ToString  '提出年月日
                    strArg &= "0000"                                               '県回コード
                    strArg &= "0"                                                  '削除
                    strArg &= "             "                                     '予備１
                    strArg &= "             "                                     '予備２
                    strArg &= "        "                                           '予備3
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）一般・特例 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）本人 4000～(65～74歳
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均）家族 4000～
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 1～2000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 2000～4000
                    strArg &= "0000000000000"                                      '第1-1-1 事業別被保険者（年間平均） 加入者数 4000～
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）1～2000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）2000～4000
                    strArg &= "0000000000000"                                      '一般被保険者（年間平均）4000～

                    ' A null TUKI leaves Date.MinValue, so the NENDO year becomes the key.
                    If wTukizenOrEmpty = Date.MinValue Then
                        keys1(DCNT) = wNenTo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTukizenOrEmpty.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(DNEO_tenyu("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                    ' Kept equal to the record's form code.
                    keys5(DCNT) = "13"

                    ary(DCNT) = strArg
                Loop
            End If

            Exit Try
        Catch ex As Exception
            ' Rethrown with the "DNEOSK13" prefix and the original as InnerException.
            Throw New Exception("DNEOSK13 " & ex.Message, ex)
        Finally
            If DNEO_tenyu IsNot Nothing Then
                DNEO_tenyu.Dispose()
            End If
            DNEO_tenyu = Nothing
        End Try

        ' Reached only after the reader was fully read and released.
        DNEOSK13 = True
    End Function


End Class

End Namespace
