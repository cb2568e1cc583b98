' Reads GETUF04 rows for a month range and a prefecture number, optionally narrowed to one insurer
' number, and turns each row into one fixed-width text record. Only rows whose insurer exists in
' 保険者マスタ, whose 報告マスタ G_FPD value is 1 and whose HCD is not '901' through '914' are read. Each
' record and its sort keys are appended to the non-local counter DCNT and arrays ary and
' keys0–keys5, so output from earlier rows and calls is kept. Non-numeric input returns False
' before any query; otherwise the method returns True after the loop, and any error is rethrown
' with the method name prefixed.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The two year-month strings are compared as text against TUKI with BETWEEN, so they must have
    ''' the same format as that column. An empty insurer number selects every insurer of the
    ''' prefecture.
    ''' </summary>
    Public Function DGFOS31(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim MyReader As OdbcDataReader = Nothing
        Dim SQLTEXT As String = ""
        Dim SqlTXT As String = ""
        ' Nendo is filled from the TUKI column and Tuki from the NENDO column; the later date
        ' logic depends on that assignment.
        Dim Nendo As Date
        Dim Tuki As Date
        Dim NHOKEN As String

        SQLTEXT = "select "
        SQLTEXT = SQLTEXT & " tb1.NENDO as tb1_NENDO"
        SQLTEXT = SQLTEXT & ",tb1.TUKI as tb1_TUKI"
        SQLTEXT = SQLTEXT & ",tb1.TCD as tb1_TCD"
        SQLTEXT = SQLTEXT & ",tb1.HCD as tb1_HCD"

        SQLTEXT = SQLTEXT & ",tb1.G0F451 as tb1_G0F451"
        SQLTEXT = SQLTEXT & ",tb1.G0F452 as tb1_G0F452"
        SQLTEXT = SQLTEXT & ",tb1.G0F453 as tb1_G0F453"
        SQLTEXT = SQLTEXT & ",tb1.G0F454 as tb1_G0F454"
        SQLTEXT = SQLTEXT & ",tb1.G0F455 as tb1_G0F455"
        SQLTEXT = SQLTEXT & ",tb1.G0F456 as tb1_G0F456"
        SQLTEXT = SQLTEXT & ",tb1.G0F457 as tb1_G0F457"
        SQLTEXT = SQLTEXT & ",tb1.G0F458 as tb1_G0F458"
        SQLTEXT = SQLTEXT & ",tb1.G0F459 as tb1_G0F459"
        SQLTEXT = SQLTEXT & ",tb1.G0F460 as tb1_G0F460"
        SQLTEXT = SQLTEXT & ",tb1.G0F461 as tb1_G0F461"
        SQLTEXT = SQLTEXT & ",tb1.G0F462 as tb1_G0F462"
        SQLTEXT = SQLTEXT & ",tb1.G0F463 as tb1_G0F463"
        SQLTEXT = SQLTEXT & ",tb1.G0F464 as tb1_G0F464"
        SQLTEXT = SQLTEXT & ",tb1.G0F465 as tb1_G0F465"
        SQLTEXT = SQLTEXT & " from GETUF04 as tb1 "

        '対象年月
        '都道府県番号
        '保険者番号
        '保険者マスタに存在するもの

        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            ' The prefecture and insurer numbers are placed unquoted into the SQL, so non-numeric
            ' values stop here. The result stays at the Boolean default, False.
            Exit Function
        End If

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Quotes in the month bounds are doubled so each bound stays one SQL string literal.
            ' The 報告マスタ subquery is compared to 1, so a row with no matching report entry fails
            ' that test and is not read.
            SQLTEXT = SQLTEXT & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, plus an equality test on tb1.HCD for the single
            ' requested insurer.
            SQLTEXT = SQLTEXT & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS31 = False

        Try
            ' If the reader has no rows, the arrays and DCNT stay unchanged and the method still
            ' returns True.
            MyReader = db.ExecuteSql2(SQLTEXT)

            If MyReader.HasRows Then

                Do While MyReader.Read

                    Nendo = MyReader("tb1_TUKI")
                    Tuki = MyReader("tb1_NENDO")

                    '保険者集約異動のため　20180402
                    NHOKEN = Refer("保険者マスタ", "OLDHCD", "TCD=" & MyReader("tb1_TCD") & " and " & "HCD=" & MyReader("tb1_HCD"))
                    ' An OLDHCD value of "0" is treated the same as having no old insurer code.
                    If NHOKEN = "0" Then
                        NHOKEN = ""
                    End If

                    ' NHOKEN2 is the old insurer code when one exists, else the row's own HCD. For
                    ' example, OLDHCD "123" gives "123", and "0" gives HCD. It feeds both the
                    ' record's insurer field and keys4.
                    Dim NHOKEN2 As String = IIf(NHOKEN <> "", NHOKEN, MyReader("tb1_HCD"))

                    ' DCNT is advanced before the resize, so each record lands at the new DCNT
                    ' index. ReDim Preserve keeps entries from earlier rows and calls. keys0 is
                    ' resized here but never assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード番号　9999999
                    SqlTXT = ""
                    ' The record number is 2 characters at offset 5 of the era form of NENDO,
                    ' followed by 4 characters at offset 5 of the era year-month of TUKI.
                    SqlTXT = SqlTXT & GetWareki(MyReader("tb1_NENDO")).Substring(5, 2)
                    SqlTXT = SqlTXT & GetWarekiYM(MyReader("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号
                    SqlTXT = SqlTXT & Integer.Parse(MyReader("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    SqlTXT = SqlTXT & Integer.Parse(NHOKEN2).ToString("000").ToString
                    'データ種別コード
                    SqlTXT = SqlTXT & "F "
                    ' After "F 31", the record continues with old-format code "1" and today's date
                    ' as yyMMdd. Next comes the treatment month: TUKI moved back 3 months if
                    ' Nendo's yyyyMMdd is at least "20020601", otherwise back 2 months. The branch
                    ' code is looked up only for HCD "001" to "887"; other HCD values get a single
                    ' space. Blank fillers of 13, 13 and 8 spaces follow. Last come fifteen
                    ' amounts, G0F451 to G0F465, each written as a sign character and 12
                    ' zero-padded digits of the absolute value. For example, 1234 becomes
                    ' "0000000001234" and -1234 becomes "-000000001234".
                    SqlTXT = SqlTXT & "31"
                    '旧様式コード
                    SqlTXT = SqlTXT & "1"
                    '処理実施日
                    SqlTXT = SqlTXT & Date.Today.ToString("yyMMdd").ToString

                    '診療年月
                    SqlTXT = SqlTXT & IIf(Nendo.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(MyReader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(MyReader("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '支部コード
                    SqlTXT = SqlTXT & IIf(MyReader("tb1_HCD") >= "001" And MyReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & MyReader("tb1_TCD") & " and " & "HCD" & "=" & MyReader("tb1_HCD")), " ")

                    '被保険者’
                    SqlTXT = SqlTXT & "             "

                    '1都道府県+2保険者’
                    SqlTXT = SqlTXT & "             "

                    '8
                    SqlTXT = SqlTXT & "        "

                    '9
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F451") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F451") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F451") + 0)).ToString("000000000000").ToString)
                    '10
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F452") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F452") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F452") + 0)).ToString("000000000000").ToString)
                    '11
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F453") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F453") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F453") + 0)).ToString("000000000000").ToString)
                    '12
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F454") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F454") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F454") + 0)).ToString("000000000000").ToString)
                    '13
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F455") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F455") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F455") + 0)).ToString("000000000000").ToString)

                    '14
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F456") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F456") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F456") + 0)).ToString("000000000000").ToString)
                    '15
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F457") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F457") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F457") + 0)).ToString("000000000000").ToString)
                    '16
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F458") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F458") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F458") + 0)).ToString("000000000000").ToString)
                    '17
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F459") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F459") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F459") + 0)).ToString("000000000000").ToString)
                    '18
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F460") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F460") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F460") + 0)).ToString("000000000000").ToString)
                    '19
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F461") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F461") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F461") + 0)).ToString("000000000000").ToString)
                    '20
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F462") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F462") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F462") + 0)).ToString("000000000000").ToString)
                    '21
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F463") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F463") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F463") + 0)).ToString("000000000000").ToString)
                    '22
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F464") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F464") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F464") + 0)).ToString("000000000000").ToString)
                    '23
                    SqlTXT = SqlTXT & IIf((MyReader("tb1_G0F465") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F465") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(MyReader("tb1_G0F465") + 0)).ToString("000000000000").ToString)

                    If IsDBNull(Nendo) Then
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    Else
                        ' keys1 is the four-digit year of the TUKI value held in Nendo.
                        keys1(DCNT) = Nendo.ToString("yyyy")
                    End If
                    'データ項目コード
                    keys2(DCNT) = IIf(MyReader("tb1_HCD") = 0, "2F1", IIf(MyReader("tb1_HCD") = 999, "2F2", IIf(MyReader("tb1_HCD") = 888, "2F3", "2F4")))
                    'レコード種類
                    keys3(DCNT) = Integer.Parse(MyReader("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same three-digit NHOKEN2 as the record text, so the key
                    ' matches the record. On the line above, keys2 maps HCD 0 to "2F1", 999 to
                    ' "2F2", 888 to "2F3" and any other value to "2F4".
                    keys4(DCNT) = Integer.Parse(NHOKEN2).ToString("000").ToString
                    ' keys5 repeats the "31" data type code written into the record.
                    keys5(DCNT) = "31"
                    ' ary holds the complete record at the same index as its keys, which keeps all
                    ' seven arrays aligned by DCNT.
                    ary(DCNT) = SqlTXT

                Loop

            End If

        Catch ex As Exception
            ' A parse failure in any row, such as a non-numeric NHOKEN2, ends the loop here.
            ' Records already appended stay in the arrays, and DCNT stays advanced. The original
            ' exception is kept as the inner exception.
            Throw New Exception("DGFOS31 " + ex.Message, ex)
        Finally
            ' Finally runs on both the success path and the error path, so the reader is disposed
            ' either way.
            If MyReader IsNot Nothing Then
                MyReader.Dispose()
            End If
        End Try
        ' This line is reached only without an exception, including when no rows matched.
        DGFOS31 = True

        Exit Function

    End Function


End Class
End Namespace
