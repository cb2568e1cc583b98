' Both functions read GETUB02 rows for a month range and a prefecture code (TCD), optionally
' narrowed to one HCD, and turn each row into a fixed-width text record. DGBOS25 and DGBOS26
' differ only in the form type they write ("25" or "26"). Each row's record is appended to the
' class-level array ary. Its sort and grouping keys go to keys1–keys5 at the same index, DCNT, so
' all the arrays stay aligned. DCNT and the arrays are shared fields that are never reset here, so
' successive calls accumulate rows after whatever earlier calls stored.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '共同事務所
    Public Function DGBOS25(ByVal g開始年月 As String, ByVal g終了年月 As String _
                            , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                            , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim s As String = ""
        ' dm11 holds the row's TUKI month and dm1 its NENDO; both are compared later to build
        ' keys2.
        Dim dm11 As Date
        Dim dm1 As Date

        ''基本情報（固定）
        strSQL = "select "
        ' The four columns are aliased with a tb1_ prefix, and the loop reads them back by those
        ' aliases.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        strSQL += " from GETUB02 as tb1 "

        ' An empty insurer number means every eligible HCD in the prefecture is included;
        ' otherwise the next branch adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted with single quotes doubled. TCD goes through Val, so
            ' non-numeric input becomes 0 and no quoting is needed. Rows must also exist in
            ' 保険者マスタ, have G_FPD = 1 in 報告マスタ, use an HCD outside 901–914, and have NENDO at or
            ' after the fixed cutoff.
            strSQL += " where " &
          " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
          "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
          "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
          "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " " &
               "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " &
                      "  and tb1.NENDO >= '2018/01/01'"

        Else
            ' This is the same filter as the branch above, plus tb1.HCD equal to Val of the given
            ' insurer number.
            strSQL += " where " &
          " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
          "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
          "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " &
         "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
          "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " " &
               "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & "  and tb1.NENDO >= '2018/01/01'"

        End If
        ' The result stays False until the loop finishes; any failure below is rethrown instead of
        ' returned.
        DGBOS25 = False
        Try


            ' db.ExecuteSql2 returns an open reader, which the Finally block disposes.
            DR = db.ExecuteSql2(strSQL)

            ' With no matching rows nothing is appended and the function still returns True.
            If DR.HasRows = True Then
                Do While DR.Read
                    '制度年月
                    dm11 = DR("tb1_TUKI")


                    '制度開始年月
                    '基本情報（生活保護）
                    dm1 = DR("tb1_NENDO")
                    ' OLDHCD is looked up per row. A value of "0" is treated as none, and any
                    ' other non-empty value replaces HCD in the record and in keys4.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If wHCD = "0" Then wHCD = ""
                    ' For example, OLDHCD "12" gives syHCD "12", which is later written as "012";
                    ' an OLDHCD of "0" falls back to the row's own HCD.
                    Dim syHCD As String = IIf(wHCD <> "", wHCD, DR("tb1_HCD"))

                    '件数セット
                    DCNT = DCNT + 1
                    ' DCNT is incremented first and every array is grown to that index, so entries
                    ' for one row share an index. keys0 is resized but not filled here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built by appending fields in a fixed order; each field's width
                    ' must stay constant for the layout to hold.
                    s = ""
                    s += GetWareki(DR("tb1_NENDO")).Substring(5, 2) '処理年
                    s += GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) '処理月
                    s += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString '都道府県番号（２桁）
                    ' Integer.Parse throws on a non-numeric syHCD. The Catch block then rethrows
                    ' it with the method name prefixed.
                    s += Integer.Parse(syHCD).ToString("000").ToString   '保険者番号（３桁）
                    s += "B "   '対象者がＤｋコードである場合は、先頭の「０」に変え、π省略。

                    s += "25"  '帳票種類
                    s += "1"   '帳票の個数 またはデータバージョンを記入
                    ' Today's date goes into the record, so the same data produces different
                    ' records on different days.
                    s += Date.Today.ToString("yyMMdd").ToString  '作成年月日]

                    ' Next, an IIf appends the DIV value from 保険者マスタ when HCD falls between "001"
                    ' and "887", and one space otherwise. IIf evaluates both arguments, so that
                    ' Refer lookup runs for every row.
                    s += GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) '計上年月（診療年月）

                    '振替保険者番号（３桁）  1.当月の再審査回数 2.翌月の再審査回数 
                    s += IIf(DR("tb1_HCD") >= "001" And DR("tb1_HCD") <= "887",
                             Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " and " & "HCD" & "=" & DR("tb1_HCD")), " ")
                    ' These are two blank 13-character office codes followed by 8 blanks.
                    s += "             " '事務所コード1
                    s += "             " '事務所コード2
                    s += "        " '空白
                    ' Fifteen 13-digit zero fields follow (195 characters) and close the record.
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"

                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    ' keys1 gets the four-digit year of the TUKI month.
                    If IsDBNull(dm11) = True Then
                        keys1(DCNT) = dm1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dm11.ToString("yyyy")
                    End If

                    ''追加
                    keys2(DCNT) = IIf((dm11.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or dm11.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") _
                    And dm1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> dm11.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                      IIf(DR("tb1_HCD") = 0, "1B1", IIf(DR("tb1_HCD") = 999, "1B2", IIf(DR("tb1_HCD") = 888, "1B3", "1B4"))),
                                      IIf(DR("tb1_HCD") = 0, "2B1", IIf(DR("tb1_HCD") = 999, "2B2", IIf(DR("tb1_HCD") = 888, "2B3", "2B4"))))

                    ' keys2, set above, starts with "1B" when TUKI is April or May and its year
                    ' differs from NENDO's year, and with "2B" otherwise. It then adds 1 for HCD
                    ' 0, 2 for 999, 3 for 888 and 4 for any other value. For example, TUKI in
                    ' April of one year, NENDO in the year before, and HCD 123 give "1B4". keys3
                    ' and keys4 use the same zero-padded codes as the record.
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(syHCD).ToString("000").ToString
                    ' keys5 repeats the form type so rows from DGBOS25 and DGBOS26 can be told
                    ' apart in the shared arrays.
                    keys5(DCNT) = "25"

                    ' The record is stored only after all keys are set.
                    ary(DCNT) = s

                Loop
            End If


        Catch ex As Exception
            ' Wrapping keeps the original exception as InnerException and adds the method name to
            ' the message.
            Throw New Exception("DGBOS25 " & ex.Message, ex)
        Finally
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        ' Reaching this point means every row was appended without error.
        DGBOS25 = True

    End Function

    '共同事務所
    Public Function DGBOS26(ByVal g開始年月 As String, ByVal g終了年月 As String _
                            , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                            , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' This follows the same flow as DGBOS25 and appends to the same shared arrays. Only the
        ' form type differs: "26" in both the record and keys5.
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim s As String = ""
        Dim dm11 As Date
        Dim dm1 As Date

        ''基本情報（固定）
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        strSQL += " from GETUB02 as tb1 "

        ' An empty insurer number selects all eligible HCDs for the prefecture; otherwise the
        ' filter also matches one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " &
          " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
          "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
          "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
          "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " " &
               "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " &
                      "  and tb1.NENDO >= '2018/01/01'"

        Else
            strSQL += " where " &
          " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
          "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " &
          "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " &
         "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
          "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " " &
               "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & "  and tb1.NENDO >= '2018/01/01'"

        End If
        DGBOS26 = False
        Try


            ' The reader is disposed in Finally even when a row fails partway through.
            DR = db.ExecuteSql2(strSQL)

            If DR.HasRows = True Then
                Do While DR.Read
                    '制度年月
                    dm11 = DR("tb1_TUKI")


                    '制度開始年月
                    '基本情報（生活保護）
                    dm1 = DR("tb1_NENDO")
                    ' As in DGBOS25, OLDHCD replaces HCD unless it is empty or "0".
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If wHCD = "0" Then wHCD = ""
                    Dim syHCD As String = IIf(wHCD <> "", wHCD, DR("tb1_HCD"))

                    '件数セット
                    DCNT = DCNT + 1
                    ' The arrays grow together to the new DCNT, keeping index alignment with rows
                    ' appended by earlier calls.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s = ""
                    s += GetWareki(DR("tb1_NENDO")).Substring(5, 2) '処理年
                    s += GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) '処理月
                    s += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString '都道府県番号（２桁）
                    s += Integer.Parse(syHCD).ToString("000").ToString   '保険者番号（３桁）
                    s += "B "   '対象者がＤｋコードである場合は、先頭の「０」に変え、π省略。

                    ' The form type field is the only record difference from DGBOS25.
                    s += "26"  '帳票種類
                    s += "1"   '帳票の個数 またはデータバージョンを記入
                    s += Date.Today.ToString("yyMMdd").ToString  '作成年月日]

                    s += GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) '計上年月（診療年月）

                    '振替保険者番号（３桁）  1.当月の再審査回数 2.翌月の再審査回数 
                    s += IIf(DR("tb1_HCD") >= "001" And DR("tb1_HCD") <= "887",
                             Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " and " & "HCD" & "=" & DR("tb1_HCD")), " ")
                    s += "             " '事務所コード1
                    s += "             " '事務所コード2
                    s += "        " '空白
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"

                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    s += "0000000000000"
                    If IsDBNull(dm11) = True Then
                        keys1(DCNT) = dm1.ToString("yyyy")
                    Else
                        ' keys1 takes the year of TUKI, as in DGBOS25.
                        keys1(DCNT) = dm11.ToString("yyyy")
                    End If

                    ''追加
                    keys2(DCNT) = IIf((dm11.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or dm11.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") _
                    And dm1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> dm11.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                      IIf(DR("tb1_HCD") = 0, "1B1", IIf(DR("tb1_HCD") = 999, "1B2", IIf(DR("tb1_HCD") = 888, "1B3", "1B4"))),
                                      IIf(DR("tb1_HCD") = 0, "2B1", IIf(DR("tb1_HCD") = 999, "2B2", IIf(DR("tb1_HCD") = 888, "2B3", "2B4"))))

                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(syHCD).ToString("000").ToString
                    ' keys5 marks these rows as form 26.
                    keys5(DCNT) = "26"

                    ary(DCNT) = s

                Loop
            End If


        Catch ex As Exception
            ' The message prefix identifies which builder failed when both run in sequence.
            Throw New Exception("DGBOS26 " & ex.Message, ex)
        Finally
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        ' The function returns True after all rows, or none, have been appended.
        DGBOS26 = True

    End Function


End Class
End Namespace
