' Recomputes the five total columns U_91 to U_95 of table 別表U for every row matching the selection
' held in gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ. Both functions follow the same path: build one
' SELECT, open a reader through db.ExecuteSql2, convert each row's amounts to Decimal, add them
' into five sums, and write the sums back to that row by PKSEQ with db.ExecuteSql while the reader
' is still being walked. 別U更新01 differs only in also adding U_81 to U_85, one into each sum.
' Failures are rethrown with the function name prefixed, and the reader is disposed in every case.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing

#Region "別U"
    '**************************************************************************
    '　機能：別U更新
    '**************************************************************************
    Function 別U更新() As Boolean
        ' The reader is declared outside the Try and starts as Nothing so the Finally block can
        ' tell whether ExecuteSql2 ever returned one before disposing it.
        Dim myData As OdbcDataReader = Nothing
        Dim Result As Boolean = False
        Dim mySql As String = Nothing
        Dim mySql2 As String = Nothing

        ' Each selected column gets a tb1_ alias, and the row loop reads values only by those
        ' aliases, so renaming or dropping an alias here means changing the matching
        ' myData("tb1_...") lookup below, or that lookup fails at run time.
        mySql = "select "
        mySql += " tb1.PKSEQ as tb1_PKSEQ"
        mySql += ",tb1.NENDO as tb1_NENDO"
        mySql += ",tb1.TUKI as tb1_TUKI"
        mySql += ",tb1.TCD as tb1_TCD"
        mySql += ",tb1.HCD as tb1_HCD"
        mySql += ",tb1.DIV as tb1_DIV"
        mySql += ",tb1.区分 as tb1_区分"
        mySql += ",tb1.CHKKEY as tb1_CHKKEY"
        mySql += ",tb1.U_1 as tb1_U_1"
        mySql += ",tb1.U_2 as tb1_U_2"
        mySql += ",tb1.U_3 as tb1_U_3"
        mySql += ",tb1.U_4 as tb1_U_4"
        mySql += ",tb1.U_5 as tb1_U_5"
        mySql += ",tb1.U_21 as tb1_U_21"
        mySql += ",tb1.U_26 as tb1_U_26"
        mySql += ",tb1.U_27 as tb1_U_27"
        mySql += ",tb1.U_28 as tb1_U_28"
        mySql += ",tb1.U_29 as tb1_U_29"
        mySql += ",tb1.U_30 as tb1_U_30"
        mySql += ",tb1.U_31 as tb1_U_31"
        mySql += ",tb1.U_32 as tb1_U_32"
        mySql += ",tb1.U_33 as tb1_U_33"
        mySql += ",tb1.U_34 as tb1_U_34"
        mySql += ",tb1.U_35 as tb1_U_35"
        mySql += ",tb1.U_36 as tb1_U_36"
        mySql += ",tb1.U_37 as tb1_U_37"
        mySql += ",tb1.U_38 as tb1_U_38"
        mySql += ",tb1.U_39 as tb1_U_39"
        mySql += ",tb1.U_40 as tb1_U_40"
        mySql += ",tb1.U_41 as tb1_U_41"
        mySql += ",tb1.U_42 as tb1_U_42"
        mySql += ",tb1.U_43 as tb1_U_43"
        mySql += ",tb1.U_44 as tb1_U_44"
        mySql += ",tb1.U_45 as tb1_U_45"
        mySql += ",tb1.U_46 as tb1_U_46"
        mySql += ",tb1.U_47 as tb1_U_47"
        mySql += ",tb1.U_48 as tb1_U_48"
        mySql += ",tb1.U_49 as tb1_U_49"
        mySql += ",tb1.U_50 as tb1_U_50"
        mySql += ",tb1.U_51 as tb1_U_51"
        mySql += ",tb1.U_55 as tb1_U_55"
        mySql += ",tb1.U_56 as tb1_U_56"
        mySql += ",tb1.U_60 as tb1_U_60"
        mySql += ",tb1.U_61 as tb1_U_61"
        mySql += ",tb1.U_66 as tb1_U_66"
        mySql += ",tb1.U_71 as tb1_U_71"
        mySql += ",tb1.U_72 as tb1_U_72"
        mySql += ",tb1.U_73 as tb1_U_73"
        mySql += ",tb1.U_74 as tb1_U_74"
        mySql += ",tb1.U_75 as tb1_U_75"
        mySql += ",tb1.U_91 as tb1_U_91"
        mySql += ",tb1.U_92 as tb1_U_92"
        mySql += ",tb1.U_93 as tb1_U_93"
        mySql += ",tb1.U_94 as tb1_U_94"
        mySql += ",tb1.U_95 as tb1_U_95"
        mySql += ",tb1.U_900 as tb1_U_900"
        mySql += ",tb1.U_901 as tb1_U_901"
        mySql += ",tb1.U_902 as tb1_U_902"
        mySql += ",tb1.U_903 as tb1_U_903"
        mySql += ",tb1.SEL as tb1_SEL"
        mySql += " from 別表U as tb1"
        ' TUKI is compared as quoted text, while TCD and HCD are inserted unquoted through
        ' ToString, so those two are matched as numeric literals. Every row sharing these three
        ' values is recalculated, not just one.
        mySql += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and " & " tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                                                              " and " & " tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        'SQL実行
        Try
            ' ExecuteSql2 supplies the forward-only reader walked below; the updates in the loop
            ' are issued through db.ExecuteSql while this reader is still open.
            myData = db.ExecuteSql2(mySql)

            ' With no matching rows the loop never runs, nothing is updated, and the function
            ' still returns True.
            If myData.HasRows Then
                Do While myData.Read() = True

                    ' CDec converts each column value to Decimal, so a NULL column makes CDec
                    ' throw; the Catch block then rewraps the error and the function does not
                    ' finish the remaining rows.
                    Dim U_2 As Decimal = CDec(myData("tb1_U_2")) '分配前 金額
                    Dim U_3 As Decimal = CDec(myData("tb1_U_3")) '二 入場料金に対する消費税額
                    Dim U_4 As Decimal = CDec(myData("tb1_U_4")) '複合文化施設施設における入場料金に対する消費税額 (2､3の内書き)
                    Dim U_5 As Decimal = CDec(myData("tb1_U_5")) '三 飲食物の販売による収入金額 (1の内書き)
                    Dim U_21 As Decimal = CDec(myData("tb1_U_21")) '一 入場料金 (16､30､31､32､33の内書き)
                    Dim U_26 As Decimal = CDec(myData("tb1_U_26")) '二 催物場使用料 (17､34の内書き)
                    Dim U_27 As Decimal = CDec(myData("tb1_U_27")) '三 会議室使用料等 (18､35の内書き)
                    Dim U_28 As Decimal = CDec(myData("tb1_U_28")) '四 駐車場使用料 (20､36の内書き)
                    Dim U_29 As Decimal = CDec(myData("tb1_U_29")) '五 その他収入金額(家賃､飲食物の販売による収入金額を除く｡) (19、21～24、37～40の内書き)
                    Dim U_30 As Decimal = CDec(myData("tb1_U_30")) '六 別表Ｕ／三の収入金額 (26、41の内書き)
                    Dim U_31 As Decimal = CDec(myData("tb1_U_31")) '七 別表Ｕ／合算所得者等の収入金額に含まれている金額 (27、42の内書き)
                    Dim U_32 As Decimal = CDec(myData("tb1_U_32")) '　 　　⑴　入場料金
                    Dim U_33 As Decimal = CDec(myData("tb1_U_33")) '　 　　⑵　催物場使用料
                    Dim U_34 As Decimal = CDec(myData("tb1_U_34")) '　 　　⑶　会議室使用料等
                    Dim U_35 As Decimal = CDec(myData("tb1_U_35")) '　 　　⑷　駐車場使用料
                    Dim U_36 As Decimal = CDec(myData("tb1_U_36")) '　 　　⑸　その他収入金額
                    Dim U_37 As Decimal = CDec(myData("tb1_U_37")) '　 　　⑹　別表Ｕ／三の収入金額
                    Dim U_38 As Decimal = CDec(myData("tb1_U_38")) '　 　　⑺　被合算者等の合計所得金額及び分離課税の長期譲渡所得の額並びに山林所得額
                    Dim U_39 As Decimal = CDec(myData("tb1_U_39")) '八 当該法人の負担する固定資産税、都市計画税及び特別土地保有税課税額 (28、43の内書き)
                    Dim U_40 As Decimal = CDec(myData("tb1_U_40")) '九 分譲土地の販売事業に係る損益 (29の内書き)
                    Dim U_41 As Decimal = CDec(myData("tb1_U_41")) '一 収入金額
                    Dim U_42 As Decimal = CDec(myData("tb1_U_42")) '二 売上原価等
                    Dim U_43 As Decimal = CDec(myData("tb1_U_43")) '三 あ 販売費及び一般管理費
                    Dim U_44 As Decimal = CDec(myData("tb1_U_44")) '　 い 別表Ｕ／五の損に係る金額
                    Dim U_45 As Decimal = CDec(myData("tb1_U_45")) '　 う 損金算入対象基本経費
                    Dim U_46 As Decimal = CDec(myData("tb1_U_46")) '　 え 被合算者等の有する販売費及び一般管理費
                    Dim U_47 As Decimal = CDec(myData("tb1_U_47")) '十 支出寄附金 (44)
                    Dim U_48 As Decimal = CDec(myData("tb1_U_48")) '　 　　⑴　別表Ｕ／六の二によるＡ・Ｂ・Ｃ・Ｄ法人寄附金 (45の内書き)
                    Dim U_49 As Decimal = CDec(myData("tb1_U_49")) '　 　　⑵　租税特別措置法第六十六条の四 の適用にかかる法人寄附金 (46の内書き)
                    Dim U_50 As Decimal = CDec(myData("tb1_U_50"))
                    Dim U_51 As Decimal = CDec(myData("tb1_U_51"))
                    Dim U_55 As Decimal = CDec(myData("tb1_U_55")) '　 　　⑸　当該法人が被合併法人の税務上の繰越欠損金等を引き継いだ場合における文化芸術団体  (47の内書き)
                    Dim U_56 As Decimal = CDec(myData("tb1_U_56")) '　 　　⑹　当該法人が被合併法人のみなし寄附金額を引き継いだ場合における文化芸術団体への寄附金に (48の内書き)
                    Dim U_60 As Decimal = CDec(myData("tb1_U_60")) '　 　　(11)　租税特別措置法第六十八条の十三 の適用に係る特定公益信託に対する寄附金等 (49)
                    Dim U_61 As Decimal = CDec(myData("tb1_U_61")) '　 　　(12)　租税特別措置法施行規則第二十二条の二十七及び第二十二条の二十八 に規定する文化芸術 (50の内書き)
                    Dim U_66 As Decimal = CDec(myData("tb1_U_66")) '　 　　(13)　国立大学法人等及び大学共同利用機関法人に対する特定寄附金 (50の内書き)
                    Dim U_71 As Decimal = CDec(myData("tb1_U_71")) '　 　　(17)　被合算者等の支出寄附金 (50の内書き)
                    Dim U_72 As Decimal = CDec(myData("tb1_U_72")) '　 　　⑴　別表Ｕ／六の二によるＡ・Ｂ・Ｃ・Ｄ法人寄附金（45の内書き）
                    Dim U_73 As Decimal = CDec(myData("tb1_U_73")) '　 　　⑵　租税特別措置法第六十六条の四の適用に係る法人寄附金額（46の内書き）
                    Dim U_74 As Decimal = CDec(myData("tb1_U_74"))
                    Dim U_75 As Decimal = CDec(myData("tb1_U_75"))

                    ' A fresh UPDATE string is built for every row, so each statement carries only
                    ' that row's own sums.
                    mySql2 = "UPDATE 別表U SET "

                    ' VB evaluates + before &, so the Decimal sum is computed first and only the
                    ' result is appended as text. The five sums split the detail columns by their
                    ' last digit: U_91 takes columns ending in 1 or 6, U_92 in 2 or 7, U_93 in 3
                    ' or 8, U_94 in 4 or 9, U_95 in 0 or 5. For example, U_21 = 100, U_26 = 50 and
                    ' every other term 0 gives "U_91 = 150".
                    mySql2 += " U_91" & " =  " & U_21 + U_26 + U_31 + U_36 + U_41 + U_46 + U_51 + U_56 + U_61 + U_66 + U_71

                    ' Same pattern for the columns ending in 2 or 7; for example, U_27 = 30 and
                    ' U_72 = 5 with the others 0 gives U_92 = 35.
                    mySql2 += ",U_92" & " =  " & U_27 + U_32 + U_37 + U_42 + U_47 + U_72

                    mySql2 += ",U_93" & " =  " & U_28 + U_33 + U_38 + U_43 + U_48 + U_73

                    ' Columns ending in 4 or 9.
                    mySql2 += ",U_94" & " =  " & U_29 + U_34 + U_39 + U_44 + U_49 + U_74

                    ' Columns ending in 0 or 5. This is the longest sum, with eight terms, because
                    ' it also takes U_50, U_55 and U_60.
                    mySql2 += ",U_95" & " =  " & U_30 + U_35 + U_40 + U_45 + U_50 + U_55 + U_60 + U_75

                    ' The key is taken from the row currently under the reader and appended
                    ' unquoted, so each UPDATE changes only the row just read, located by its
                    ' PKSEQ.
                    mySql2 += " where PKSEQ = " & myData("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per row as it is read. The loop does not batch the
                    ' statements, so N matching rows cost N round trips.
                    db.ExecuteSql(mySql2)

                Loop
            End If


            ' Reached only after every row has been processed, so the function returns True
            ' whenever it returns normally; any failure reaches the caller as an exception instead
            ' of a False result.
            Result = True

        Catch ex As Exception
            ' The function name is put in front of the message so the caller can tell which
            ' recalculation failed, and the original exception is kept as InnerException.
            Throw New Exception("別U更新 " & ex.Message, ex)

        Finally
            ' Runs on success and on the rethrow path alike, so the reader is always released; it
            ' is still Nothing only if ExecuteSql2 itself threw.
            If myData IsNot Nothing Then
                myData.Dispose()
            End If


        End Try

        ' Always True at this point, since every failure has already left through the Throw above.
        Return Result

    End Function

    '**************************************************************************
    '　機能：別U更新01
    '**************************************************************************
    Function 別U更新01() As Boolean
        ' Same flow as 別U更新, but it also selects U_81 to U_85 and adds one of them into each of
        ' the five sums, following the same last-digit grouping. Both functions overwrite U_91 to
        ' U_95 for the same rows, so whichever runs last decides the stored totals.
        Dim myData As OdbcDataReader = Nothing
        Dim Result As Boolean = False
        Dim mySql As String = Nothing
        Dim mySql2 As String = Nothing

        mySql = "select "
        mySql += " tb1.PKSEQ as tb1_PKSEQ"
        mySql += ",tb1.NENDO as tb1_NENDO"
        mySql += ",tb1.TUKI as tb1_TUKI"
        mySql += ",tb1.TCD as tb1_TCD"
        mySql += ",tb1.HCD as tb1_HCD"
        mySql += ",tb1.DIV as tb1_DIV"
        mySql += ",tb1.区分 as tb1_区分"
        mySql += ",tb1.CHKKEY as tb1_CHKKEY"
        mySql += ",tb1.U_1 as tb1_U_1"
        mySql += ",tb1.U_2 as tb1_U_2"
        mySql += ",tb1.U_3 as tb1_U_3"
        mySql += ",tb1.U_4 as tb1_U_4"
        mySql += ",tb1.U_5 as tb1_U_5"
        mySql += ",tb1.U_21 as tb1_U_21"
        mySql += ",tb1.U_26 as tb1_U_26"
        mySql += ",tb1.U_27 as tb1_U_27"
        mySql += ",tb1.U_28 as tb1_U_28"
        mySql += ",tb1.U_29 as tb1_U_29"
        mySql += ",tb1.U_30 as tb1_U_30"
        mySql += ",tb1.U_31 as tb1_U_31"
        mySql += ",tb1.U_32 as tb1_U_32"
        mySql += ",tb1.U_33 as tb1_U_33"
        mySql += ",tb1.U_34 as tb1_U_34"
        mySql += ",tb1.U_35 as tb1_U_35"
        mySql += ",tb1.U_36 as tb1_U_36"
        mySql += ",tb1.U_37 as tb1_U_37"
        mySql += ",tb1.U_38 as tb1_U_38"
        mySql += ",tb1.U_39 as tb1_U_39"
        mySql += ",tb1.U_40 as tb1_U_40"
        mySql += ",tb1.U_41 as tb1_U_41"
        mySql += ",tb1.U_42 as tb1_U_42"
        mySql += ",tb1.U_43 as tb1_U_43"
        mySql += ",tb1.U_44 as tb1_U_44"
        mySql += ",tb1.U_45 as tb1_U_45"
        ' U_81 to U_85 are selected here in addition to the columns 別U更新 reads; the rest of the
        ' list is the same.
        mySql += ",tb1.U_81 as tb1_U_81"
        mySql += ",tb1.U_82 as tb1_U_82"
        mySql += ",tb1.U_83 as tb1_U_83"
        mySql += ",tb1.U_84 as tb1_U_84"
        mySql += ",tb1.U_85 as tb1_U_85"
        mySql += ",tb1.U_46 as tb1_U_46"
        mySql += ",tb1.U_47 as tb1_U_47"
        mySql += ",tb1.U_48 as tb1_U_48"
        mySql += ",tb1.U_49 as tb1_U_49"
        mySql += ",tb1.U_50 as tb1_U_50"
        mySql += ",tb1.U_51 as tb1_U_51"
        mySql += ",tb1.U_55 as tb1_U_55"
        mySql += ",tb1.U_56 as tb1_U_56"
        mySql += ",tb1.U_60 as tb1_U_60"
        mySql += ",tb1.U_61 as tb1_U_61"
        mySql += ",tb1.U_66 as tb1_U_66"
        mySql += ",tb1.U_71 as tb1_U_71"
        mySql += ",tb1.U_72 as tb1_U_72"
        mySql += ",tb1.U_73 as tb1_U_73"
        mySql += ",tb1.U_74 as tb1_U_74"
        mySql += ",tb1.U_75 as tb1_U_75"
        mySql += ",tb1.U_91 as tb1_U_91"
        mySql += ",tb1.U_92 as tb1_U_92"
        mySql += ",tb1.U_93 as tb1_U_93"
        mySql += ",tb1.U_94 as tb1_U_94"
        mySql += ",tb1.U_95 as tb1_U_95"
        mySql += ",tb1.U_900 as tb1_U_900"
        mySql += ",tb1.U_901 as tb1_U_901"
        mySql += ",tb1.U_902 as tb1_U_902"
        mySql += ",tb1.U_903 as tb1_U_903"
        mySql += ",tb1.SEL as tb1_SEL"
        mySql += " from 別表U as tb1"
        ' Same filter as 別U更新, so both functions work on exactly the same set of rows.
        mySql += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and " & " tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                                                              " and " & " tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        'SQL実行
        Try
            ' The reader comes from ExecuteSql2 in the same way as in 別U更新.
            myData = db.ExecuteSql2(mySql)

            ' An empty result leaves every row untouched and still returns True.
            If myData.HasRows Then
                Do While myData.Read() = True

                    Dim U_2 As Decimal = CDec(myData("tb1_U_2")) '分配前 金額
                    Dim U_3 As Decimal = CDec(myData("tb1_U_3")) '二 入場料金に対する消費税額
                    Dim U_4 As Decimal = CDec(myData("tb1_U_4")) '複合文化施設施設における入場料金に対する消費税額 (2､3の内書き)
                    Dim U_5 As Decimal = CDec(myData("tb1_U_5")) '三 飲食物の販売による収入金額 (1の内書き)
                    Dim U_21 As Decimal = CDec(myData("tb1_U_21")) '一 入場料金 (16､30､31､32､33の内書き)
                    Dim U_26 As Decimal = CDec(myData("tb1_U_26")) '二 催物場使用料 (17､34の内書き)
                    Dim U_27 As Decimal = CDec(myData("tb1_U_27")) '三 会議室使用料等 (18､35の内書き)
                    Dim U_28 As Decimal = CDec(myData("tb1_U_28")) '四 駐車場使用料 (20､36の内書き)
                    Dim U_29 As Decimal = CDec(myData("tb1_U_29")) '五 その他収入金額(家賃､飲食物の販売による収入金額を除く｡) (19、21～24、37～40の内書き)
                    Dim U_30 As Decimal = CDec(myData("tb1_U_30")) '六 別表Ｕ／三の収入金額 (26、41の内書き)
                    Dim U_31 As Decimal = CDec(myData("tb1_U_31")) '七 別表Ｕ／合算所得者等の収入金額に含まれている金額 (27、42の内書き)
                    Dim U_32 As Decimal = CDec(myData("tb1_U_32")) '　 　　⑴　入場料金
                    Dim U_33 As Decimal = CDec(myData("tb1_U_33")) '　 　　⑵　催物場使用料
                    Dim U_34 As Decimal = CDec(myData("tb1_U_34")) '　 　　⑶　会議室使用料等
                    Dim U_35 As Decimal = CDec(myData("tb1_U_35")) '　 　　⑷　駐車場使用料
                    Dim U_36 As Decimal = CDec(myData("tb1_U_36")) '　 　　⑸　その他収入金額
                    Dim U_37 As Decimal = CDec(myData("tb1_U_37")) '　 　　⑹　別表Ｕ／三の収入金額
                    Dim U_38 As Decimal = CDec(myData("tb1_U_38")) '　 　　⑺　被合算者等の合計所得金額及び分離課税の長期譲渡所得の額並びに山林所得額
                    Dim U_39 As Decimal = CDec(myData("tb1_U_39")) '八 当該法人の負担する固定資産税、都市計画税及び特別土地保有税課税額 (28、43の内書き)
                    Dim U_40 As Decimal = CDec(myData("tb1_U_40")) '九 分譲土地の販売事業に係る損益 (29の内書き)
                    Dim U_41 As Decimal = CDec(myData("tb1_U_41")) '一 収入金額
                    Dim U_42 As Decimal = CDec(myData("tb1_U_42")) '二 売上原価等
                    Dim U_43 As Decimal = CDec(myData("tb1_U_43")) '三 あ 販売費及び一般管理費
                    Dim U_44 As Decimal = CDec(myData("tb1_U_44")) '　 い 別表Ｕ／五の損に係る金額
                    Dim U_45 As Decimal = CDec(myData("tb1_U_45")) '　 う 損金算入対象基本経費
                    ' These five values are read like the others and each is added into one total
                    ' below: U_81 into U_91, U_82 into U_92, up to U_85 into U_95.
                    Dim U_81 As Decimal = CDec(myData("tb1_U_81"))
                    Dim U_82 As Decimal = CDec(myData("tb1_U_82"))
                    Dim U_83 As Decimal = CDec(myData("tb1_U_83"))
                    Dim U_84 As Decimal = CDec(myData("tb1_U_84"))
                    Dim U_85 As Decimal = CDec(myData("tb1_U_85"))


                    Dim U_46 As Decimal = CDec(myData("tb1_U_46")) '　 え 被合算者等の有する販売費及び一般管理費
                    Dim U_47 As Decimal = CDec(myData("tb1_U_47")) '十 支出寄附金 (44)
                    Dim U_48 As Decimal = CDec(myData("tb1_U_48")) '　 　　⑴　別表Ｕ／六の二によるＡ・Ｂ・Ｃ・Ｄ法人寄附金 (45の内書き)
                    Dim U_49 As Decimal = CDec(myData("tb1_U_49")) '　 　　⑵　租税特別措置法第六十六条の四 の適用にかかる法人寄附金 (46の内書き)
                    Dim U_50 As Decimal = CDec(myData("tb1_U_50"))
                    Dim U_51 As Decimal = CDec(myData("tb1_U_51"))
                    Dim U_55 As Decimal = CDec(myData("tb1_U_55")) '　 　　⑸　当該法人が被合併法人の税務上の繰越欠損金等を引き継いだ場合における文化芸術団体  (47の内書き)
                    Dim U_56 As Decimal = CDec(myData("tb1_U_56")) '　 　　⑹　当該法人が被合併法人のみなし寄附金額を引き継いだ場合における文化芸術団体への寄附金に (48の内書き)
                    Dim U_60 As Decimal = CDec(myData("tb1_U_60")) '　 　　(11)　租税特別措置法第六十八条の十三 の適用に係る特定公益信託に対する寄附金等 (49の内書き)
                    Dim U_61 As Decimal = CDec(myData("tb1_U_61")) '　 　　(12)　租税特別措置法施行規則第二十二条の二十七及び第二十二条の二十八 に規定する文化芸術 (50の内書き)
                    Dim U_66 As Decimal = CDec(myData("tb1_U_66")) '　 　　(13)　国立大学法人等及び大学共同利用機関法人に対する特定寄附金 (51の内書き)
                    Dim U_71 As Decimal = CDec(myData("tb1_U_71")) '　 　　(17)　被合算者等の支出寄附金 (52の内書き)
                    Dim U_72 As Decimal = CDec(myData("tb1_U_72")) '　 　　⑴　別表Ｕ／六の二によるＡ・Ｂ・Ｃ・Ｄ法人寄附金（45の内書き）
                    Dim U_73 As Decimal = CDec(myData("tb1_U_73")) '　 　　⑵　租税特別措置法第六十六条の四の適用に係る法人寄附金額（46の内書き）
                    Dim U_74 As Decimal = CDec(myData("tb1_U_74"))
                    Dim U_75 As Decimal = CDec(myData("tb1_U_75"))

                    ' A new statement is started for each row, exactly as in 別U更新.
                    mySql2 = "UPDATE 別表U SET "

                    ' U_81 is added alongside the columns ending in 1 or 6. For example, U_21 =
                    ' 100, U_81 = 20 and U_46 = 5 with the rest 0 gives U_91 = 125, where 別U更新
                    ' would have stored 105.
                    mySql2 += " U_91" & " =  " & U_21 + U_26 + U_31 + U_36 + U_41 + U_81 + U_46 + U_51 + U_56 + U_61 + U_66 + U_71

                    ' U_82 is added to the columns ending in 2 or 7.
                    mySql2 += ",U_92" & " =  " & U_27 + U_32 + U_37 + U_42 + U_82 + U_47 + U_72

                    ' U_83 is added to the columns ending in 3 or 8.
                    mySql2 += ",U_93" & " =  " & U_28 + U_33 + U_38 + U_43 + U_83 + U_48 + U_73

                    ' U_84 is added to the columns ending in 4 or 9.
                    mySql2 += ",U_94" & " =  " & U_29 + U_34 + U_39 + U_44 + U_84 + U_49 + U_74

                    ' U_85 is added to the columns ending in 0 or 5. For example, U_30 = 10, U_85
                    ' = 3 and U_60 = 7 with the rest 0 gives U_95 = 20.
                    mySql2 += ",U_95" & " =  " & U_30 + U_35 + U_40 + U_45 + U_85 + U_50 + U_55 + U_60 + U_75

                    ' As in 別U更新, only the row just read is changed, matched by its own PKSEQ.
                    mySql2 += " where PKSEQ = " & myData("tb1_PKSEQ") & ";"

                    ' One statement per row, sent while the reader is still open on the SELECT.
                    db.ExecuteSql(mySql2)

                Loop
            End If


            Result = True

        Catch ex As Exception
            ' The message prefix names this function, so errors from the two otherwise identical
            ' functions can be told apart.
            Throw New Exception("別U更新01 " & ex.Message, ex)

        Finally
            ' The reader is disposed on success and on failure alike.
            If myData IsNot Nothing Then
                myData.Dispose()
            End If


        End Try

        ' As in 別U更新, this value is True whenever execution gets here.
        Return Result

    End Function

#End Region

End Class
End Namespace
