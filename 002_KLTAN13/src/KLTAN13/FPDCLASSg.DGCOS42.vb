' Extracts monthly short-stay care counts from GETUC05 for one prefecture and, optionally, one
' insurer within a month range, and turns each row into a fixed-width record with matching sort
' keys. DGCOS42 builds the SQL text, reads rows through db.ExecuteSql2 and resolves each insurer
' code through Refer on 保険者マスタ. It appends its results to the class-shared counter DCNT and the
' arrays ary and keys0 to keys5. It only grows those arrays, so rows from earlier calls keep their
' places and one index ties a record to its keys.
Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Function DGCOS42(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim SqlString As String = ""
        Dim wF As String = ""
        Dim TOU As String = ""
        Dim rtn As Boolean = False

        SqlString = "select "
        SqlString &= " tb1.NENDO as tb1_NENDO" '年度
        SqlString &= ",tb1.TUKI as tb1_TUKI" '利用月
        SqlString &= ",tb1.TCD as tb1_TCD" '都道府県番号
        SqlString &= ",tb1.HCD as tb1_HCD" '保険者番号
        SqlString &= ",tb1.G0C616 as tb1_G0C616" '宿泊数
        SqlString &= ",tb1.G0C617 as tb1_G0C617" '一日から五日まで
        SqlString &= ",tb1.G0C618 as tb1_G0C618" '六日から十日まで
        SqlString &= ",tb1.G0C619 as tb1_G0C619" '十一日から十五日まで
        SqlString &= ",tb1.G0C620 as tb1_G0C620" '十六日から二十日まで
        SqlString &= ",tb1.G0C621 as tb1_G0C621" '二十一日から二十五日まで
        SqlString &= ",tb1.G0C622 as tb1_G0C622" '二十六日から晦日まで
        SqlString &= ",tb1.G0C623 as tb1_G0C623" '短期入所生活介護　入所者数
        SqlString &= ",tb1.G0C624 as tb1_G0C624" '小規模多機能型居宅介護型短期入所生活介護（日数・本数）　一
        SqlString &= ",tb1.G0C625 as tb1_G0C625" '　　小規模多機能型居宅介護型短期入所生活介護（日数・本数）　二
        SqlString &= ",tb1.G0C626 as tb1_G0C626" '　　訪問看護及び通所リハビリテーションの減
        SqlString &= ",tb1.G0C627 as tb1_G0C627" '　　短期入所生活介護（全日）費用が基本報酬の二十％相当額を超え
        SqlString &= ",tb1.G0C628 as tb1_G0C628" '　　短期入所生活介護（空床利用）費用算定回数
        SqlString &= ",tb1.G0C629 as tb1_G0C629" '　　共生型短期入所生活介護（全日）費用が基本報酬の二十％相当額を
        SqlString &= ",tb1.G0C630 as tb1_G0C630" '　　共生型短期入所生活介護（空床利用）費用算定回数
        SqlString &= " from GETUC05 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Otherwise both codes
        ' are cut down to their digits and compared as unquoted numbers, so "13a" becomes 13.
        ' Month bounds are quoted, with single quotes doubled. Both branches keep only insurers
        ' listed in 保険者マスタ whose 報告マスタ G_FPD is 1, and both leave out codes 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlString &= " where " & _
                     " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                     "  and  " & _
                     " tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & " " & _
                     "and  " & _
                     " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                     " and  " & _
                   " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                     " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlString &= " where " & _
                     " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                     "  and  " & _
                     " tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & " " & _
                     "  and  " & _
                     " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & " " & _
                     "and  " & _
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " and  " & _
                   " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                      " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        rtn = False

        Try
            reader = db.ExecuteSql2(SqlString)
            If reader.HasRows Then
                Do While reader.Read()

                    ' TUKI and NENDO are read straight into Date, so both columns must convert to
                    ' dates or the row fails.
                    Dim I月 As Date = reader("tb1_TUKI")
                    Dim I年度 As Date = reader("tb1_NENDO")

                    ' An OLDHCD of "0" counts as none. When an old code exists, it replaces HCD in
                    ' the record and in keys4, while the range tests below still use the current
                    ' HCD.
                    Dim hno = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If hno = "0" Then
                        hno = ""
                    End If
                    Dim gHcd As String = IIf(hno <> "", hno, reader("tb1_HCD"))
                    ' DCNT is raised before resizing, so the new row sits at index DCNT in ary and
                    ' in every keys array, and ReDim Preserve keeps the entries from earlier rows.
                    DCNT = DCNT + 1 'カウンタ

                    ReDim Preserve ary(0 To DCNT)

                    ReDim Preserve keys0(0 To DCNT)
                    ReDim Preserve keys1(0 To DCNT)
                    ReDim Preserve keys2(0 To DCNT)
                    ReDim Preserve keys3(0 To DCNT)
                    ReDim Preserve keys4(0 To DCNT)
                    ReDim Preserve keys5(0 To DCNT)


                    ' The header is built from fixed slices: two characters of the fiscal-year era
                    ' text, four of the month era text, TCD padded to two digits and the code
                    ' padded to three, then the literals "C ", "42" and "1", and today's date as
                    ' yyMMdd. For example, TCD 5 and code 12 give "05" and "012".
                    TOU = ""
                    TOU &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    TOU &= GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    TOU &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    TOU &= Integer.Parse(gHcd).ToString("000").ToString
                    TOU &= "C "
                    TOU &= "42"
                    TOU &= "1"
                    TOU &= DateTime.Today.ToString("yyMMdd").ToString
                    ' The fixed-width "yyyyMMdd" text compares correctly as a string. From June
                    ' 2002 on, codes 1 to 299 and 999 move the month back three months, and other
                    ' codes move it back two. For example, April 2005 with code 100 gives January
                    ' 2005. IIf evaluates both branches, so both shifted months are computed on
                    ' every row.
                    TOU &= IIf(I月.ToString("yyyyMMdd").ToString >= "20020601" And (reader("tb1_HCD") >= 1 And reader("tb1_HCD") <= 299 Or reader("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Codes from "001" to "887", compared as text, take DIV from 保険者マスタ, and all
                    ' other codes get a single space. The lookup runs on every row because IIf
                    ' evaluates both arguments.
                    TOU &= IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    ' These three literals add 34 spaces of padding to the header.
                    TOU &= "             "
                    TOU &= "             "
                    TOU &= "        "

                    ' Each of the fifteen counts becomes 13 characters: "0" or "-" for the sign,
                    ' then the absolute value as twelve digits. For example, 42 gives
                    ' "0000000000042" and -5 gives "-000000000005". The + 0 makes the late-bound
                    ' column value numeric before the sign test.
                    wF = TOU & IIf(reader("tb1_G0C616") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C616") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C616") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C617") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C617") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C617") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C618") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C618") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C618") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C619") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C619") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C619") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C620") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C620") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C620") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C621") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C621") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C621") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C622") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C622") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C622") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C623") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C623") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C623") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C624") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C624") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C624") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C625") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C625") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C625") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C626") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C626") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C626") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C627") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C627") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C627") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C628") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C628") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C628") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C629") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C629") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C629") + 0))).ToString("000000000000").ToString())
                    wF = wF & IIf(reader("tb1_G0C630") + 0 >= 0, ("0") & (Math.Abs(Decimal.Parse(reader("tb1_G0C630") + 0))).ToString("000000000000").ToString(), ("-") & (Math.Abs(Decimal.Parse(reader("tb1_G0C630") + 0))).ToString("000000000000").ToString())

                    ' keys1 holds the four-digit year of the month.
                    If IsDBNull(I月) Then
                        keys1(DCNT) = I年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = I月.ToString("yyyy")
                    End If
                    ' keys2 groups by the current HCD: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3" and any other code gives "2C4".
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "2C1", IIf(reader("tb1_HCD") = 999, "2C2", IIf(reader("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHcd).ToString("000").ToString
                    keys5(DCNT) = "42"
                    ' ary holds the full record at the same index as its keys.
                    ary(DCNT) = wF

                Loop
            End If

        Catch ex As Exception
            ' Any failure, including a parse error on one row, is rethrown with the prefix
            ' "DGCOS42 " and the original exception as inner exception. Rows appended before the
            ' failure stay in the arrays.
            Throw New Exception("DGCOS42 " & ex.Message, ex)

        Finally

            ' The reader is disposed on both success and failure. It is still Nothing if
            ' ExecuteSql2 threw.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If

        End Try

        ' This line is reached only when no exception occurred, so the result is True even when no
        ' row matched.
        rtn = True

        Return rtn

    End Function

End Class
End Namespace
