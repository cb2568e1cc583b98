' Turns monthly rows of GETUF0 into fixed-width text records for one prefecture code and
' optionally one insurer code. The query keeps only insurers that exist in 保険者マスタ, whose 報告マスタ
' flag G_FPD is 1, and whose code is not 901–914. For each row it builds a record string and a set
' of sort or grouping keys. It appends them to the class-level arrays ary and keys1–keys5, grown
' through the shared counter DCNT, so results from repeated calls pile up in the same arrays.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are quote-escaped and compared as strings with an inclusive BETWEEN on
    ''' TUKI. The two codes are spliced into the SQL without quotes, so they must be numeric text.
    ''' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ means every insurer under the prefecture.
    ''' </summary>
    Function DGFOS04(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RecsetWK As Data.Odbc.OdbcDataReader
        Dim csvKEY As String
        Dim SQLWK As String

        RecsetWK = Nothing

        SQLWK = ""
        csvKEY = ""

        ' The prefecture code is checked before it is put into the SQL unquoted. Only an
        ' optionally signed integer, with optional surrounding whitespace, passes; anything else
        ' throws before the database is touched.
        If Not Regex.IsMatch(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "^\s*-?\d+\s*$") Then
            Throw New ArgumentException("DGFOS04 gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        End If

        SQLWK = "select "
        SQLWK = SQLWK & " tb1.NENDO as tb1_NENDO"
        SQLWK = SQLWK & ",tb1.TUKI as tb1_TUKI"
        SQLWK = SQLWK & ",tb1.TCD as tb1_TCD"
        SQLWK = SQLWK & ",tb1.HCD as tb1_HCD"
        SQLWK = SQLWK & ",tb1.G0F046 as tb1_G0F046"
        SQLWK = SQLWK & ",tb1.G0F047 as tb1_G0F047"
        SQLWK = SQLWK & ",tb1.G0F048 as tb1_G0F048"
        SQLWK = SQLWK & ",tb1.G0F049 as tb1_G0F049"
        SQLWK = SQLWK & ",tb1.G0F050 as tb1_G0F050"
        SQLWK = SQLWK & ",tb1.G0F051 as tb1_G0F051"
        SQLWK = SQLWK & ",tb1.G0F052 as tb1_G0F052"
        SQLWK = SQLWK & ",tb1.G0F053 as tb1_G0F053"
        SQLWK = SQLWK & ",tb1.G0F054 as tb1_G0F054"
        SQLWK = SQLWK & ",tb1.G0F055 as tb1_G0F055"
        SQLWK = SQLWK & ",tb1.G0F056 as tb1_G0F056"
        SQLWK = SQLWK & ",tb1.G0F057 as tb1_G0F057"
        SQLWK = SQLWK & ",tb1.G0F058 as tb1_G0F058"
        SQLWK = SQLWK & ",tb1.G0F059 as tb1_G0F059"
        SQLWK = SQLWK & ",tb1.G0F060 as tb1_G0F060"

        SQLWK = SQLWK & " from GETUF0 as tb1 "

        ' Both branches share the same filters, and the second branch adds only the tb1.HCD
        ' equality. Any change to the shared filters must be made in both strings.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLWK = SQLWK & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                    "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() &
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                    "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            ' The insurer code is checked only when it is given, for the same reason as the
            ' prefecture code: it is concatenated without quotes.
            If Not Regex.IsMatch(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "^\s*-?\d+\s*$") Then
                Throw New ArgumentException("DGFOS04 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
            End If
            SQLWK = SQLWK & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                    "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() &
                    "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() &
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                    "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS04 = False

        Try
            ' A reader with no rows skips the loop, and the function still reaches True with
            ' nothing appended.
            RecsetWK = db.ExecuteSql2(SQLWK)

            If RecsetWK.HasRows Then

                While RecsetWK.Read()

                    ' A NULL in TUKI or NENDO fails this conversion. The error then surfaces
                    ' through the Catch below as a wrapped exception.
                    Dim wTUKI As Date = RecsetWK("tb1_TUKI")
                    Dim wNEDNO As Date = RecsetWK("tb1_NENDO")

                    Dim oldHCD As String

                    ' The 保険者マスタ lookup returns an older insurer code. "0" is treated as no older
                    ' code, so saveHCD falls back to the row's own HCD. Either way, saveHCD goes
                    ' into the record and keys4 in place of HCD.
                    oldHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & RecsetWK("tb1_TCD") & " and " & "HCD=" & RecsetWK("tb1_HCD"))
                    If oldHCD = "0" Then
                        oldHCD = ""
                    End If

                    Dim saveHCD As String = IIf(oldHCD <> "", oldHCD, RecsetWK("tb1_HCD"))

                    ' The counter is raised before every array is resized, so each new row is
                    ' written at index DCNT. The seven arrays must stay the same length. keys0 is
                    ' resized here but not assigned in this function.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    csvKEY = ""
                    ' The record starts with fixed-position slices of the era-formatted fiscal
                    ' year and month. Then come TCD padded to two digits (7 → "07") and saveHCD
                    ' padded to three (12 → "012"). A non-numeric code makes Int32.Parse throw.
                    csvKEY = csvKEY & GetWareki(RecsetWK("tb1_NENDO")).Substring(5, 2)
                    csvKEY = csvKEY & GetWarekiYM(RecsetWK("tb1_TUKI")).Substring(5, 4)
                    csvKEY = csvKEY & Int32.Parse(RecsetWK("tb1_TCD")).ToString("00").ToString()
                    csvKEY = csvKEY & Int32.Parse(saveHCD).ToString("000").ToString()
                    csvKEY = csvKEY & "F "
                    csvKEY = csvKEY & "04"
                    csvKEY = csvKEY & "1"
                    ' The run date is embedded as yyMMdd, so the same data gives a different
                    ' record on a different day.
                    csvKEY = csvKEY & Date.Today.ToString("yyMMdd").ToString()
                    ' A fixed-width yyyyMMdd string compares correctly as text. TUKI on or after
                    ' 2002-06-01 takes the month shifted by −3 through HIdukeWA; earlier months
                    ' take −2. For example, "20020601" >= "20020601" picks the −3 branch.
                    csvKEY = csvKEY & IIf(wTUKI.ToString("yyyyMMdd").ToString() >= "20020601", GetWarekiYM(HIdukeWA(RecsetWK("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(RecsetWK("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Only insurer codes in the "001"–"887" range get their DIV value from 保険者マスタ.
                    ' Every other code, including 888 and 999, gets a single space, which keeps
                    ' the field one character wide.
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_HCD") >= "001" And RecsetWK("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RecsetWK("tb1_TCD") & " and " & "HCD" & "=" & RecsetWK("tb1_HCD")), " ")
                    ' Three blank filler blocks of 13, 13 and 8 spaces keep the amount fields at
                    ' fixed offsets.
                    csvKEY = csvKEY & "             "
                    csvKEY = csvKEY & "             "
                    csvKEY = csvKEY & "        "


                    ''維持以上の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F046") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F046"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F046"))).ToString("000000000000").ToString())

                    ''集合以上の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F047") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F047"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F047"))).ToString("000000000000").ToString())


                    ''支生その他の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F048") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F048"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F048"))).ToString("000000000000").ToString())

                    ''療養費の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F049") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F049"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F049"))).ToString("000000000000").ToString())

                    ''費用の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F050") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F050"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F050"))).ToString("000000000000").ToString())

                    ''補装具の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F051") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F051"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F051"))).ToString("000000000000").ToString())

                    ''生活訓練事業費熊の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F052") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F052"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F052"))).ToString("000000000000").ToString())

                    ''コルセット療養の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F053") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F053"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F053"))).ToString("000000000000").ToString())

                    ''訪問看護療養の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F054") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F054"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F054"))).ToString("000000000000").ToString())

                    ''産科医療補償療養の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F055") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F055"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F055"))).ToString("000000000000").ToString())

                    ''療養費+介護療養費の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F056") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F056"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F056"))).ToString("000000000000").ToString())

                    ''手数料療養費の金額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F057") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F057"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F057"))).ToString("000000000000").ToString())

                    ''高額療養費等還付額（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F058") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F058"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F058"))).ToString("000000000000").ToString())


                    ''結核対策給付（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F059") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F059"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F059"))).ToString("000000000000").ToString())

                    ''その他の合計（給付決定額）
                    csvKEY = csvKEY & IIf(RecsetWK("tb1_G0F060") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F060"))).ToString("000000000000").ToString(),
                                    "-" & Math.Abs(Decimal.Parse(RecsetWK("tb1_G0F060"))).ToString("000000000000").ToString())

                    ' keys1 holds the four-digit year of TUKI, with NENDO as the fallback branch.
                    If IsDBNull(wTUKI) Then
                        keys1(DCNT) = wNEDNO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' keys2 classifies the raw HCD rather than saveHCD: 0 gives "2F1", 999 gives
                    ' "2F2", 888 gives "2F3", and all other codes give "2F4".
                    keys2(DCNT) = IIf(RecsetWK("tb1_HCD") = 0, "2F1", IIf(RecsetWK("tb1_HCD") = 999, "2F2", IIf(RecsetWK("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Int32.Parse(RecsetWK("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(saveHCD).ToString("000").ToString()
                    keys5(DCNT) = "04"

                    ' Each of the 15 amounts G0F046–G0F060 above adds 13 characters: a sign
                    ' character ("0" for zero or more, "-" for negative) and the absolute value
                    ' padded to 12 digits. For example, −1234 becomes "-000000001234".
                    ary(DCNT) = csvKEY
                End While

            End If

        Catch RASTS As Exception
            ' Any failure, whether in the query, a lookup, a parse or a cast, is rethrown with the
            ' function name prefixed and the original kept as the inner exception. Rows appended
            ' before the failure stay in the arrays.
            Throw New Exception("DGFOS04 " & RASTS.Message, RASTS)
        Finally
            ' The reader is disposed on both success and failure, so a thrown row does not leave
            ' the ODBC reader open.
            If RecsetWK IsNot Nothing Then RecsetWK.Dispose()
            RecsetWK = Nothing
        End Try

        ' True is reached only after every row has been read and appended.
        DGFOS04 = True

    End Function

End Class
End Namespace
