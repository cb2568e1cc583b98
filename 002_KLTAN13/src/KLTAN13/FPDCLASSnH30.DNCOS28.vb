' Reads year-level records from NENC03, inner-joined to NENC04, for a fiscal-year range within one
' prefecture, and narrows them to one insurer when an insurer code is given. Each row becomes a
' fixed-width text record: a header, then 15 signed 13-character amounts. Each record is appended
' to the class-level array ary, and its sort keys go into keys1 to keys5, all at the index given
' by the shared counter DCNT, which grows by one per row. keys0 is resized in step with the others
' but is never filled here. The method returns True once every row has been read; any failure
' inside the read loop is rethrown with the method name prepended.
Imports KLTAN13.Const_ClassAll

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    'キーが5個ある時                        

    Function DNCOS28(ByVal g開始年度 As String, ByVal g終了年度 As String,
                     ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is owned by this method and disposed in the Finally block on every path.
        Dim DBDR1 As Odbc.OdbcDataReader = Nothing 'odbc
        Dim spSQL As String = ""
        Dim sData As String = ""

        ' The tb1_/tb2_ aliases are the names the loop below reads columns by, so renaming one
        ' here breaks the matching lookup.
        spSQL = "select "
        spSQL &= " tb1.NENDO as tb1_NENDO"
        spSQL &= ",tb1.TCD as tb1_TCD"
        spSQL &= ",tb1.HCD as tb1_HCD"
        spSQL &= ",tb1.N0C406 as tb1_N0C406"
        spSQL &= ",tb1.N0C407 as tb1_N0C407"
        spSQL &= ",tb1.N0C408 as tb1_N0C408"
        spSQL &= ",tb1.N0C409 as tb1_N0C409"
        spSQL &= ",tb1.N0C410 as tb1_N0C410"
        spSQL &= ",tb1.N0C411 as tb1_N0C411"
        spSQL &= ",tb1.N0C412 as tb1_N0C412"
        spSQL &= ",tb1.N0C413 as tb1_N0C413"
        spSQL &= ",tb1.N0C414 as tb1_N0C414"
        spSQL &= ",tb1.N0C415 as tb1_N0C415"
        spSQL &= ",tb1.N0C416 as tb1_N0C416"
        spSQL &= ",tb1.N0C417 as tb1_N0C417"
        spSQL &= ",tb1.N0C418 as tb1_N0C418"
        spSQL &= ",tb1.N0C419 as tb1_N0C419"
        spSQL &= ",tb2.N0C420 as tb2_N0C420"
        spSQL &= ",tb1.TUKI As tb1_TUKI"
        spSQL &= " from NENC03 as tb1 "
        ' Because this is an inner join, a NENC03 row without a NENC04 row with the same TCD, HCD
        ' and NENDO is dropped entirely.
        spSQL &= " inner join NENC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer code selects every insurer in the prefecture. Both branches also
        ' require that the insurer exists in 保険者マスタ, that its N_FPD in 報告マスタ is 1, and that HCD is
        ' not one of 901 to 914. Single quotes in the year bounds are doubled. The prefecture code
        ' goes through Long.Parse, so "013" becomes 13 and non-numeric input throws before the Try
        ' block, unwrapped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            spSQL &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) & " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                "  and " & "  HCD=tb1.HCD)=1 " &
                "and " & " (tb1.HCD<>'901' " &
                "and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " &
                "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
                "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The same filter, plus an exact insurer match parsed the same way, so "005" becomes
            ' 5.
            spSQL &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) & " " &
                "  and " & "  tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) & " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
                "  and " & "  HCD=tb1.HCD)=1 " &
                "and " & " (tb1.HCD<>'901' " &
                "and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " &
                "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
                "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Every failure below is rethrown, so a call that completes always returns True.
        DNCOS28 = False

        Try

            ' Rows are consumed forward-only, one at a time.
            DBDR1 = Me.db.ExecuteSql2(spSQL, -1)
            With DBDR1
                If .HasRows = True Then
                    Do Until .Read = False
                        ' 作成年月 keeps the default Date value unless TUKI is non-null, and that
                        ' default is what the year-key choice tests later.
                        Dim 作成年月 As Date = New Date
                        Dim NENDO As Date

                        If IsDBNull(DBDR1("tb1_TUKI")) = False Then
                            作成年月 = DBDR1("tb1_TUKI")
                        End If

                        NENDO = DBDR1("tb1_NENDO")

                        ' An old insurer number of "0" counts as none. When an old number exists,
                        ' it replaces HCD in both the header and keys4. For example, OLDHCD "0"
                        ' with HCD 12 gives "012", while OLDHCD "7" gives "007".
                        Dim 旧保険者ﾊﾞﾝｺﾞｳ As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & DBDR1("tb1_TCD") & " and " & "HCD=" & DBDR1("tb1_HCD"))
                        If 旧保険者ﾊﾞﾝｺﾞｳ = "0" Then
                            旧保険者ﾊﾞﾝｺﾞｳ = ""
                        End If
                        Dim 保険者ﾊﾞﾝｺﾞｳ As String = IIf(旧保険者ﾊﾞﾝｺﾞｳ <> "", 旧保険者ﾊﾞﾝｺﾞｳ, DBDR1("tb1_HCD"))

                        'データ数をカウント
                        Me.DCNT += 1
                        ' DCNT is incremented before use, so this method never writes index 0;
                        ' every array is resized to DCNT+1 entries, keeping existing contents.
                        ReDim Preserve ary(Me.DCNT)
                        'キーが5個ある時
                        ReDim Preserve Me.keys0(Me.DCNT)
                        ReDim Preserve Me.keys1(Me.DCNT)
                        ReDim Preserve Me.keys2(Me.DCNT)
                        ReDim Preserve Me.keys3(Me.DCNT)
                        ReDim Preserve Me.keys4(Me.DCNT)
                        ReDim Preserve Me.keys5(Me.DCNT)

                        'データ初期化
                        sData = ""
                        'ヘッダー部
                        sData &= GetWareki(DBDR1("tb1_NENDO")).Substring(5, 2)                                   '処理年月 
                        sData &= "0000"                                                                         '処理年月（月部）
                        ' Pads to two digits, so a TCD of 1 becomes "01".
                        sData &= Int32.Parse(DBDR1("tb1_TCD")).ToString("00").ToString                          '都道府県番号
                        sData &= Int32.Parse(保険者ﾊﾞﾝｺﾞｳ).ToString("000").ToString                           '保険者番号
                        sData &= "C "                                                                           '点検レコード番号
                        sData &= "28"                                                                           '様式番号
                        sData &= "2"                                                                            '版番号
                        sData &= System.DateTime.Today.ToString("yyMMdd").ToString                              '作成年月日
                        sData &= "0000"                                                                         '作成時分
                        ' HCD values 0, 888 and 999 output "0", and any other HCD outputs its DIV
                        ' from the master with no decimals, so 2.0 becomes "2". IIf evaluates both
                        ' arguments, so the DIV lookup and CDbl run for every row, including those
                        ' three codes.
                        sData &= IIf(DBDR1("tb1_HCD") = 0 Or DBDR1("tb1_HCD") = 888 Or DBDR1("tb1_HCD") = 999,
                                                          "0",
                                                            (CDbl(Me.Refer("保険者マスタ", "DIV", "TCD=" & DBDR1("tb1_TCD") & " And " & "HCD" & "=" & DBDR1("tb1_HCD"))) + 0).ToString("0").ToString)
                        ' Three blank fields of 13, 13 and 8 spaces, 34 characters in total.
                        sData &= "             "                                                                '点検識別（3）
                        sData &= "             "                                                                '点検識別（4）
                        sData &= "        "                                                                     '点検識別（5）
                        '明細
                        sData &= IIf(DBDR1("tb1_N0C406") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C406") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C406") + 0)).ToString("000000000000")) '医科入院外費用の算定件数                        
                        sData &= IIf(DBDR1("tb1_N0C407") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C407") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C407") + 0)).ToString("000000000000")) '医科入院外費用の決定点数                       
                        sData &= IIf(DBDR1("tb1_N0C408") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C408") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C408") + 0)).ToString("000000000000")) '医科入院費用の算定件数                         
                        sData &= IIf(DBDR1("tb1_N0C409") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C409") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C409") + 0)).ToString("000000000000")) '医科入院費用の決定点数                        
                        sData &= IIf(DBDR1("tb1_N0C410") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C410") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C410") + 0)).ToString("000000000000")) '医科在宅費用の算定件数                          
                        sData &= IIf(DBDR1("tb1_N0C411") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C411") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C411") + 0)).ToString("000000000000")) '医科在宅費用の決定点数                         
                        sData &= IIf(DBDR1("tb1_N0C412") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C412") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C412") + 0)).ToString("000000000000")) '入院外費用の算定件数（（１）+（２）+（３）+ （５））                        
                        sData &= IIf(DBDR1("tb1_N0C413") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C413") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C413") + 0)).ToString("000000000000")) '入院外費用の決定点数                  
                        sData &= IIf(DBDR1("tb1_N0C414") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C414") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C414") + 0)).ToString("000000000000")) '入院費用の算定件数（（６） + （７））            
                        sData &= IIf(DBDR1("tb1_N0C415") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C415") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C415") + 0)).ToString("000000000000")) '入院費用の決定点数                  
                        sData &= IIf(DBDR1("tb1_N0C416") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C416") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C416") + 0)).ToString("000000000000")) '在宅費用の算定件数（（８） + （９））      
                        sData &= IIf(DBDR1("tb1_N0C417") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C417") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C417") + 0)).ToString("000000000000")) '在宅費用の決定点数                                
                        sData &= IIf(DBDR1("tb1_N0C418") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C418") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C418") + 0)).ToString("000000000000")) '精神・結核・感染②入院外の算定件数                       
                        sData &= IIf(DBDR1("tb1_N0C419") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C419") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb1_N0C419") + 0)).ToString("000000000000")) '精神・結核・感染②入院外の決定点数               
                        ' This is the only amount taken from the joined NENC04 row, not from
                        ' NENC03.
                        sData &= IIf(DBDR1("tb2_N0C420") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DBDR1("tb2_N0C420") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DBDR1("tb2_N0C420") + 0)).ToString("000000000000")) '精神入院の決定点数                
                        'キーをセット
                        If 作成年月 = Nothing Then
                            ' 作成年月 and NENDO are read from each row, so every record from
                            ' one call gets its own row's year key.
                            Me.keys1(Me.DCNT) = NENDO.ToString("yyyy")
                        Else
                            Me.keys1(Me.DCNT) = 作成年月.ToString("yyyy")
                        End If
                        ' HCD 0 maps to "131", 999 to "132", 888 to "133", and every other HCD to
                        ' "231".
                        Me.keys2(Me.DCNT) = IIf(DBDR1("tb1_HCD") = 0, "131", IIf(DBDR1("tb1_HCD") = 999, "132", IIf(DBDR1("tb1_HCD") = 888, "133", "231")))
                        Me.keys3(Me.DCNT) = Int32.Parse(DBDR1("tb1_TCD")).ToString("00").ToString
                        ' Uses the same old-or-current insurer number as the header, so the key
                        ' and the record agree.
                        Me.keys4(Me.DCNT) = Int32.Parse(保険者ﾊﾞﾝｺﾞｳ).ToString("000").ToString
                        ' Matches the 様式番号 written into the header.
                        Me.keys5(Me.DCNT) = "28"

                        'データセット
                        Me.ary(Me.DCNT) = sData

                    Loop
                End If
            End With

        Catch ex As Exception
            ' The original exception is kept as the inner exception. DCNT and the arrays still
            ' hold any rows added before the failure.
            Throw New Exception("DNCOS28 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a row throws.
            If DBDR1 IsNot Nothing Then
                DBDR1.Dispose()
            End If

        End Try

        ' Reached only when no exception escaped the Try block.
        DNCOS28 = True

    End Function

End Class
End Namespace
