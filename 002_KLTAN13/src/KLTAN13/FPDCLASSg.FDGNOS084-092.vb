' Builds fixed-width text records from rows of the 別表N table and appends them to shared arrays,
' one record per row. Both functions assemble the same filtered query, run it through
' db.ExecuteSql2, and for each row grow ary and keys0–keys5 to the shared counter DCNT before
' filling the new slot. FDGNOS084 writes the row's amount columns under processing code "08".
' FDGNOS092 writes the same header with every amount field zero-filled under code "09". Because
' DCNT and the arrays are class state, successive calls keep appending after earlier records
' unless something else resets them.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System

Imports Microsoft.VisualBasic.Information
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Runtime.InteropServices.Marshal


Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "FDGNOS084 広域連合別表Nデータ"
    ''' <summary>
    ''' Appends one record per matching 別表N row to ary, with sort keys in keys1–keys5, and returns
    ''' True; any failure is rethrown with the method name prefixed, so False is never actually
    ''' returned. The start and end months are compared as text in the BETWEEN clause. An empty
    ''' prefecture or insurer number means no filter on that column.
    ''' </summary>
    Public Function FDGNOS084(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        ' Every column is aliased with a tb1_ prefix, and the loop below reads the row only
        ' through those aliases.
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & ",tb1.N_106A as tb1_N_106A"
        SQL = SQL & ",tb1.N_107A as tb1_N_107A"
        SQL = SQL & ",tb1.N_109A as tb1_N_109A"
        SQL = SQL & ",tb1.N_110A as tb1_N_110A"
        SQL = SQL & ",tb1.N_111A as tb1_N_111A"
        SQL = SQL & ",tb1.N_112A as tb1_N_112A"
        SQL = SQL & ",tb1.N_113A as tb1_N_113A"
        SQL = SQL & ",tb1.N_114A as tb1_N_114A"
        SQL = SQL & ",tb1.N_115A as tb1_N_115A"
        SQL = SQL & ",tb1.N_116A as tb1_N_116A"
        SQL = SQL & " from 別表N as tb1 "
        ' Both branches keep rows whose HCD exists in 保険者マスタ and drop HCD codes 901 to 914. Single
        ' quotes in the month strings are doubled so they stay inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " & _
                        " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                        " and " & _
                        "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        " and " & _
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number passes through Val and is written unquoted. For example, "012"
            ' becomes tb1.HCD=12, and a non-numeric string becomes tb1.HCD=0.
            SQL = SQL & " where " & _
                         " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                         " and " & _
                         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        "  " & " and " & _
                        " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & _
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE branch, so it always joins with
        ' AND. Val turns "07" into TCD=7.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        '症状詳記別表N
        FDGNOS084 = False
        ' The Finally block disposes the reader on both success and failure.
        Try
            'ＳＱＬ文実行
            reader = db.ExecuteSql2(SQL)
            If reader.HasRows Then
                While reader.Read = True
                    ' TUKI and NENDO are converted to DateTime here. w drives the cutoff-date
                    ' branch and keys1.
                    Dim w As DateTime = reader("tb1_TUKI")
                    Dim NEN As DateTime = reader("tb1_NENDO")
                    ' DCNT is incremented before use, so this row's slot is the new DCNT index.
                    ' All seven arrays are resized together, and earlier entries are preserved.
                    ' keys0 is resized but never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record is concatenated field by field with no separators, so every field
                    ' must keep its width. It holds the fiscal year and month taken from index 5
                    ' of GetWarekiYM's output, a 2-digit TCD, a 3-digit HCD, the 区分 code, "08",
                    ' "1" and today's yyMMdd. The date field uses TUKI itself when the yyyyMMdd
                    ' string sorts before 20020601; otherwise it uses HIdukeWA(TUKI, -3, "M"). It
                    ' then holds DIV looked up from 保険者マスタ for HCD 001–887, or one space, and
                    ' 13+13+8 blanks. Each amount is 13 characters: a "0" or "-" sign plus 12
                    ' digits of the absolute value, so 1234 gives 0000000001234 and -5 gives
                    ' -000000000005. Every amount is all zeros when 区分 is not 0.
                    Dim LWK As String = ""
                    '年度
                    LWK = LWK & GetWarekiYM(DateTime.Parse(reader("tb1_NENDO"))).Substring(5, 2)
                    '月
                    LWK = LWK & GetWarekiYM(DateTime.Parse(reader("tb1_TUKI"))).Substring(5, 4)
                    '県
                    LWK = LWK & Integer.Parse(reader("tb1_TCD")).ToString("00")
                    '保険者番号
                    LWK = LWK & Integer.Parse(reader("tb1_HCD")).ToString("000")
                    '集計区分
                    LWK = LWK & If(reader("tb1_区分") = 2, "N2", If(reader("tb1_区分") = 3, "N3", If(reader("tb1_区分") = 4, "N4", If(reader("tb1_区分") = 5, "N5", "N "))))
                    '処理区分
                    LWK = LWK & "08"
                    '抽出区分
                    LWK = LWK & "1"
                    '作成年月日
                    LWK = LWK & Date.Today.ToString("yyMMdd")
                    '制度施行日より前の分
                    '制度施行日より後の分
                    '2002年6月から和暦で始まった
                    LWK = LWK & If(w.ToString("yyyyMMdd") < "20020601", GetWarekiYM(DateTime.Parse(reader("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -3, "M")).Substring(5, 4))

                    '保険者マスタ参照因数
                    LWK = LWK & If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    'カナ氏名
                    LWK = LWK & "             "
                    '漢字氏名	
                    LWK = LWK & "             "
                    '生年月日
                    LWK = LWK & "        "
                    '療養給付費
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_106A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_106A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_106A"))).ToString("000000000000")))
                    '療養費
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_107A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_107A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_107A"))).ToString("000000000000")))
                    '移送費
                    LWK = LWK & "0000000000000"
                    '再掲/現金給付_看護
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_109A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_109A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_109A"))).ToString("000000000000")))
                    '再掲/HELPER201
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_110A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_110A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_110A"))).ToString("000000000000")))
                    '再掲/医療給付費
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_111A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_111A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_111A"))).ToString("000000000000")))
                    '再掲/二八条
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_112A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_112A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_112A"))).ToString("000000000000")))
                    '再掲／二六条
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_113A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_113A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_113A"))).ToString("000000000000")))
                    '再掲／過性
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_114A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_114A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_114A"))).ToString("000000000000")))
                    '再掲／調査研究
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_115A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_115A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_115A"))).ToString("000000000000")))
                    '再掲／管理介護費
                    LWK = LWK & If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_116A") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N_116A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N_116A"))).ToString("000000000000")))
                    '再掲／施設等給付費
                    LWK = LWK & "0000000000000"
                    '再掲／特定診療費
                    LWK = LWK & "0000000000000"
                    '再掲／特別療養費 
                    LWK = LWK & "0000000000000"
                    '再掲／診療開始日 
                    LWK = LWK & "0000000000000"
                    ' keys1 holds the four-digit calendar year of TUKI. The NENDO branch applies
                    ' only if w tests as DBNull.
                    If IsDBNull(w) Then
                        keys1(DCNT) = NEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = w.ToString("yyyy")
                    End If
                    ' keys2 maps 区分 2–5 to 6N2–6N5 and any other value to 6N0. This parallels the
                    ' N2–N5 / "N " code written into the record.
                    keys2(DCNT) = If(reader("tb1_区分") = 2, "6N2", If(reader("tb1_区分") = 3, "6N3", If(reader("tb1_区分") = 4, "6N4", If(reader("tb1_区分") = 5, "6N5", "6N0"))))
                    ' keys3 and keys4 repeat the zero-padded TCD and HCD from the record, so the
                    ' keys and the text agree.
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(reader("tb1_HCD")).ToString("000")
                    ' keys5 carries the same processing code "08" that is embedded in the record,
                    ' which separates these rows from the "09" rows written by FDGNOS092.
                    keys5(DCNT) = "08"
                    ' The record is stored last, at the same DCNT index as its keys.
                    ary(DCNT) = LWK
                End While
            End If
        Catch ex As System.Exception
            ' The original exception stays as InnerException, and the message is prefixed so the
            ' caller can tell which builder failed.
            Throw New Exception("FDGNOS084 " + ex.Message.ToString, ex)
        Finally
            ' reader is Nothing if ExecuteSql2 threw before returning, hence the check.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' This is reached only when the query and every row succeeded.
        FDGNOS084 = True
    End Function
#End Region
    ''' <summary>
    ''' Produces the same record header and keys as FDGNOS084 for the same filters, but tags them
    ''' "09" and writes every amount field as zeros. As a result, only the key columns and 区分 are
    ''' selected.
    ''' </summary>
    Public Function FDGNOS092(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        ' No amount columns are read, because every amount field in this record is a constant.
        SQL = SQL & " from 別表N as tb1 "
        ' These filters match FDGNOS084 exactly, so both functions see the same set of rows for
        ' the same arguments.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " & _
                        " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                        " and " & _
                        "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        " and " & _
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " & _
                         " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                         " and " & _
                         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        "  " & " and " & _
                        " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & _
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        '保険者
        FDGNOS092 = False
        Try
            'ＳＱＬ文実行
            reader = db.ExecuteSql2(SQL)
            ' An empty result adds nothing and leaves DCNT unchanged, yet still returns True.
            If reader.HasRows Then
                While reader.Read = True
                    Dim w As DateTime = reader("tb1_TUKI")
                    Dim NEN As DateTime = reader("tb1_NENDO")
                    ' Records are appended after whatever earlier calls stored, because DCNT is
                    ' shared with FDGNOS084.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The header fields up to the three blank name and birth-date fields are built
                    ' as in FDGNOS084, except for processing code "09". They are followed by
                    ' fifteen 13-character zero fields, so the record has the same length as the
                    ' 084 record, whose layout also ends in fifteen 13-character fields.
                    Dim LWK As String = ""
                    '年度
                    LWK = LWK & GetWarekiYM(DateTime.Parse(reader("tb1_NENDO"))).Substring(5, 2)
                    '月
                    LWK = LWK & GetWarekiYM(DateTime.Parse(reader("tb1_TUKI"))).Substring(5, 4)
                    '県
                    LWK = LWK & Integer.Parse(reader("tb1_TCD")).ToString("00")
                    '保険者番号
                    LWK = LWK & Integer.Parse(reader("tb1_HCD")).ToString("000")
                    '集計区分
                    LWK = LWK & If(reader("tb1_区分") = 2, "N2", If(reader("tb1_区分") = 3, "N3", If(reader("tb1_区分") = 4, "N4", If(reader("tb1_区分") = 5, "N5", "N "))))
                    '処理区分
                    LWK = LWK & "09"
                    '抽出区分
                    LWK = LWK & "1"
                    '作成年月日
                    LWK = LWK & Date.Today.ToString("yyMMdd")

                    '制度施行日より前の分
                    '制度施行日より後の分
                    '2002年6月から和暦で始まった
                    LWK = LWK & If(w.ToString("yyyyMMdd") < "20020601", GetWarekiYM(DateTime.Parse(reader("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -3, "M")).Substring(5, 4))

                    '保険者マスタ参照因数
                    LWK = LWK & If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")

                    'カナ氏名
                    LWK = LWK & "             "
                    '漢字氏名	
                    LWK = LWK & "             "
                    '生年月日
                    LWK = LWK & "        "
                    'キャラクタ１２０ 詳記欄者数
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０ 計（療養給付費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　 計（同件数）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（療養費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（移送費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　現金給付費総計（看護）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（HELPER201　療養費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（医療給付費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（二八条総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（二六条総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（過性総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（調査研究総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（管理介護費総計）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（わしたす）
                    LWK = LWK & "0000000000000"
                    'キャラクタ１２０　計（わしたす）
                    LWK = LWK & "0000000000000"
                    ' As in FDGNOS084, keys1 is the calendar year of TUKI, with NENDO used only
                    ' for a DBNull w.
                    If IsDBNull(w) Then
                        keys1(DCNT) = NEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = w.ToString("yyyy")
                    End If
                    ' Codes 2 to 5 become 6N2 to 6N5, and any other 区分, including 0, becomes 6N0.
                    keys2(DCNT) = If(reader("tb1_区分") = 2, "6N2", If(reader("tb1_区分") = 3, "6N3", If(reader("tb1_区分") = 4, "6N4", If(reader("tb1_区分") = 5, "6N5", "6N0"))))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(reader("tb1_HCD")).ToString("000")
                    ' "09" matches the processing code written into the record text.
                    keys5(DCNT) = "09"
                    ary(DCNT) = LWK
                End While
            End If
        Catch ex As System.Exception
            ' The message prefix identifies this function, and the inner exception keeps the
            ' original stack trace.
            Throw New Exception("FDGNOS092 " + ex.Message.ToString, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Returns True only after every row has been appended without error.
        FDGNOS092 = True
    End Function
End Class
End Namespace
