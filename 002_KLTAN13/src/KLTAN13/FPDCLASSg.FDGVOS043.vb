' Builds one fixed-width text record for each row of table 別表V in a month range, optionally
' narrowed to one insurer number and one prefecture code, and appends it to the class's shared
' arrays. FDGVOS043 assembles the SQL, reads rows through db.ExecuteSql2, and turns each row into
' a record: header codes, a shifted month, an insurer division, blank padding and fifteen signed
' amounts. Each record goes into ary, and key values for the same row go into keys1 to keys5 at
' the same index. The shared counter DCNT grows by one per row, so repeated calls append after
' rows already collected rather than replacing them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg


    '出力プログラム
    Public Function FDGVOS043(ByVal g開始年月 As String,
                               ByVal g終了年月 As String,
                               ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                               ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        Dim DR As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim ans1 As String = ""

        ' Every column gets a tb1_ alias, and the read loop fetches values by those alias names,
        ' so a renamed alias must be changed in both places.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.区分 as tb1_区分"

        SQL += ",tb1.V_89 as tb1_V_89"
        SQL += ",tb1.V_91 as tb1_V_91"
        SQL += ",tb1.V_92 as tb1_V_92"
        SQL += ",tb1.V_93 as tb1_V_93"
        SQL += ",tb1.V_94 as tb1_V_94"
        SQL += ",tb1.V_51A as tb1_V_51A"
        SQL += ",tb1.V_52A as tb1_V_52A"
        SQL += ",tb1.V_53A as tb1_V_53A"
        SQL += ",tb1.V_54A as tb1_V_54A"
        SQL += ",tb1.V_55A as tb1_V_55A"
        SQL += ",tb1.V_56A as tb1_V_56A"
        SQL += ",tb1.V_57A as tb1_V_57A"
        SQL += ",tb1.V_58A as tb1_V_58A"
        SQL += ",tb1.V_59A as tb1_V_59A"
        SQL += ",tb1.V_60A as tb1_V_60A"

        SQL += " from 別表V as tb1 "

        ' Both branches keep rows whose TUKI lies in the inclusive month range, whose HCD exists
        ' in 保険者マスタ, and whose HCD is not one of the codes 901 to 914; an empty insurer number
        ' selects every other insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month strings are doubled so the text stays inside its SQL
            ' literal.
            SQL = SQL & " where " _
                      & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                      & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            ' CLng runs before the Try block, so a non-numeric insurer number raises a conversion
            ' error here, without the " FDGVOS043 " message prefix.
            SQL = SQL & " where " _
                      & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                      & "   " _
                      & " and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " _
                      & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' Val yields 0 for text with no leading digits, so "13" filters on TCD=13 but "ab" filters
        ' on TCD=0 instead of failing.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' The result becomes True only after every row has been read; an error leaves the method
        ' by the rethrow in Catch.
        FDGVOS043 = False

        Try

            DR = db.ExecuteSql2(SQL)
            ' With no matching rows nothing is appended, and the method still returns True.
            If DR.HasRows Then

                Do Until DR.Read = False

                    Dim tukilast As Date = DR("tb1_TUKI")
                    Dim toulast As Date = DR("tb1_NENDO")

                    ' DCNT is incremented first, and then all seven arrays are resized with
                    ' Preserve to that upper bound, so earlier entries survive and every array
                    ' keeps the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve Me.ary(DCNT)
                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)

                    ans1 = ""
                    ' The record starts with fixed slices of GetWarekiYM output: two characters
                    ' from position 5 for NENDO, then four characters from position 5 for TUKI.
                    ans1 = ans1 & GetWarekiYM(DR("tb1_NENDO")).Substring(5, 2)   '認定等情報\月次処理年度年
                    ans1 = ans1 & GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4)   '認定等情報\月次処理月月

                    ' Codes are zero-padded to fixed width, e.g. TCD 1 gives "01" and HCD 7 gives
                    ' "007".
                    ans1 = ans1 & Integer.Parse(DR("tb1_TCD")).ToString("00")      '県コード
                    ans1 = ans1 & Integer.Parse(DR("tb1_HCD")).ToString("000")   '保険者記号

                    ' 区分 values 2 to 5 give "V2" to "V5"; any other value gives "V " with a
                    ' trailing space, which keeps the field two characters wide.
                    ans1 = ans1 & If(DR("tb1_区分") = 2, "V2",
                                     If(DR("tb1_区分") = 3, "V3",
                                        If(DR("tb1_区分") = 4, "V4",
                                           If(DR("tb1_区分") = 5, "V5", "V "))))

                    ans1 = ans1 & "04"                                                      '介護機能集計区分
                    ans1 = ans1 & "1"                                                       '介護機能区分

                    ' This field holds the date of the run, not a value from the row, so running
                    ' on different days gives different records.
                    ans1 = ans1 & Date.Today.ToString("yyMMdd")                     '審査年月


                    ' Comparing the two 8-digit yyyyMMdd strings orders them like dates, e.g. a
                    ' TUKI of 2002-05-01 is shifted back 2 months and a TUKI of 2002-06-01 is
                    ' shifted back 3 months before formatting.
                    If tukilast.ToString("yyyyMMdd") < "20020601" Then
                        ans1 = ans1 & GetWarekiYM(HIdukeWA(DR("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        ans1 = ans1 & GetWarekiYM(HIdukeWA(DR("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If


                    ' Only HCD values from 001 to 887 get a DIV lookup in 保険者マスタ by TCD and HCD;
                    ' any other HCD gets a single blank in that position.
                    If (DR("tb1_HCD") >= "001") And (DR("tb1_HCD") <= "887") Then
                        ans1 = ans1 & Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " and " & "HCD" & "=" & DR("tb1_HCD")) '保険者区分
                    Else
                        ans1 = ans1 & " "       '保険者区分
                    End If

                    ' These three appends add 34 blanks in total and keep the amount fields at
                    ' fixed offsets.
                    ans1 = ans1 & "             "                   '事業所
                    ans1 = ans1 & "             "                   '空白
                    ans1 = ans1 & "        "


                    ' Each of the fifteen amounts takes 13 characters: "0" or "-" followed by the
                    ' absolute value padded to 12 digits, e.g. -1234 gives "-000000001234" and 56
                    ' gives "0000000000056". The format has no decimal places, so fractions are
                    ' rounded, and a value longer than 12 digits prints in full and widens the
                    ' record.
                    If DR("tb1_V_89") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_89"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_89"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_91") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_91"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_91"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_92") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_92"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_92"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_93") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_93"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_93"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_94") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_94"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_94"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_51A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_51A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_51A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_52A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_52A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_52A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_53A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_53A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_53A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_54A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_54A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_54A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_55A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_55A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_55A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_56A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_56A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_56A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_57A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_57A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_57A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_58A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_58A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_58A"))).ToString("000000000000")

                    End If
                    If DR("tb1_V_59A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_59A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_59A"))).ToString("000000000000")

                    End If


                    ' This is the last amount, so the record is complete after this block.
                    If DR("tb1_V_60A") >= 0 Then
                        ans1 = ans1 & "0" & Math.Abs(Decimal.Parse(DR("tb1_V_60A"))).ToString("000000000000")
                    Else
                        ans1 = ans1 & "-" & Math.Abs(Decimal.Parse(DR("tb1_V_60A"))).ToString("000000000000")

                    End If

                    ' keys1 receives the four-digit year of TUKI.
                    If IsDBNull(tukilast) Then
                        Me.keys1(DCNT) = toulast.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = tukilast.ToString("yyyy")
                    End If

                    ' The prefix is "3" when TUKI falls in April or May and its year differs from
                    ' the year of NENDO, and "5" otherwise. For example, NENDO 2019 with TUKI
                    ' 2020-04 and 区分 2 gives "3V2", while the same row with TUKI 2020-06 gives
                    ' "5V2". 区分 values outside 2 to 5 end in "0".
                    If (tukilast.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tukilast.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (toulast.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tukilast.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then

                        Me.keys2(DCNT) = IIf(DR("tb1_区分") = 2, "3V2",
                                            If(DR("tb1_区分") = 3, "3V3",
                                               If(DR("tb1_区分") = 4, "3V4",
                                                  If(DR("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        Me.keys2(DCNT) = IIf(DR("tb1_区分") = 2, "5V2",
                                            If(DR("tb1_区分") = 3, "5V3",
                                               If(DR("tb1_区分") = 4, "5V4",
                                                  If(DR("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    ' keys3 and keys4 repeat the padded prefecture and insurer codes used in the
                    ' record, and keys5 repeats the fixed "04" code.
                    Me.keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00")
                    Me.keys4(DCNT) = Integer.Parse(DR("tb1_HCD")).ToString("000")
                    Me.keys5(DCNT) = "04"
                    ' ary(DCNT) holds the finished record, and its keys share the same index.
                    Me.ary(DCNT) = ans1


                Loop
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception(" FDGVOS043 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

        ' This line is reached only after every row has been formatted and stored.
        FDGVOS043 = True

    End Function



End Class
End Namespace
