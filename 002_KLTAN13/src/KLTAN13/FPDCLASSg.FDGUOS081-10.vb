' Turns 別表U rows into fixed-width text records of three record types, "08", "09" and "10", and
' appends each record and its key values to arrays the three methods share. Each method builds the
' same filtered query and reads rows one by one. For each row it grows ary and keys0 to keys5
' together with the shared counter DCNT, then writes the record into ary(DCNT) and its key parts
' into keys1 to keys5. These methods only ever increment DCNT, so each call appends after the
' entries already in the arrays. Only the tail of each record differs: type "08" carries the
' signed U_111 total among zero fields, while "09" and "10" carry zeros alone.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '2019/05/23 タスク】No.274

    '2019/05/23 介護給付費明細書データ作成(OS)(レコード種類8 1-2/2)
    Public Function FDGUOS081(g開始年月 As String, g終了年月 As String,
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Builds type "08" records for months between g開始年月 and g終了年月, and an empty insurer or
        ' prefecture argument drops that filter. It returns True whenever it finishes, including
        ' when no row matches, and otherwise throws with its own name prefixed to the message.
        Dim dataReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim INS As String = ""


        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.U_111 as tb1_U_111"
        SQL += " from 別表U as tb1 "

        ' Both branches keep only rows whose HCD exists in 保険者マスタ and drop HCD 901 to 914; the
        ' second branch also pins HCD to one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Doubling each single quote keeps a quote inside a month argument from ending the SQL
            ' string literal early.
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     " " & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Val turns the argument into a number before it is spliced in unquoted, so "012"
            ' becomes 12 and text with no leading digits becomes 0.
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     "   " & " and " & " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' The prefecture filter is appended after either WHERE branch, so it always joins the
        ' condition with "and", and Val converts it the same way as the insurer number.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGUOS081 = False

        Try
            dataReader = db.ExecuteSql2(SQL)
            ' With no rows nothing is appended and DCNT is left unchanged.
            If dataReader.HasRows Then
                Do While dataReader.Read

                    ' CDate throws on a NULL or non-date TUKI or NENDO, which ends the call
                    ' through the catch block below.
                    Dim TUKI = CDate(dataReader("tb1_TUKI"))
                    Dim NENDO = CDate(dataReader("tb1_NENDO"))


                    ' The counter goes up before the record is built, so if a later step throws,
                    ' the arrays already hold an extra slot whose ary entry is left unset.
                    DCNT += 1

                    ' All seven arrays are resized to the same upper bound so that one index,
                    ' DCNT, addresses a record and its keys together; Preserve keeps the entries
                    ' added by earlier rows and earlier calls.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '2019/05/23   タスク】No.274 ②_04_全角削除

                    INS = ""

                    ' Substring(5, 2) here and Substring(5, 4) below read from position 5 of
                    ' GetWarekiYM's result, so that result must be at least 7 and 9 characters
                    ' long or Substring throws.
                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_NENDO"))).Substring(5, 2)  '年度 2
                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_TUKI"))).Substring(5, 4)   '処理年月 4

                    ' Formatting pads to width, so TCD 7 gives "07" and HCD 5 gives "005", but a
                    ' value of 100 or more keeps all its digits and widens the record.
                    INS += Integer.Parse(dataReader("tb1_TCD")).ToString("00")       ''都道府県番号 2
                    INS += Integer.Parse(dataReader("tb1_HCD")).ToString("000")        '保険者番号 3

                    INS += "U "
                    INS += "08"     'レコード種類
                    INS += "1"           'データ識別番号

                    ' The creation date is the day the method runs, written as two digits each for
                    ' year, month and day.
                    INS += System.DateTime.Today.ToString("yyMMdd")          '作成年月日 6

                    ' HIdukeWA receives the raw TUKI value with -2 and "M", and four characters of
                    ' the formatted result fill this field.
                    INS += GetWarekiYM(HIdukeWA(dataReader("tb1_TUKI"), -2, "M")).Substring(5, 4)     '請求年月 

                    '給付率 2
                    INS += If((dataReader("tb1_HCD") >= "001" And dataReader("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD")), " ")

                    '旧措置穴埋め　13
                    INS += "             "
                    '先月くり越し　13
                    INS += "             "

                    '新措置穴埋め　8
                    INS += "        "

                    INS += "0000000000000"  ''特定入所者介護サービス費等数1		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数2		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数3		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数4		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数5		13

                    '【A】福祉用具貸与・介護予防福祉用具貸与	TOTAL単位数
                    INS += If(dataReader("tb1_U_111") >= 0, "0" & (Math.Abs(Decimal.Parse(dataReader("tb1_U_111")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dataReader("tb1_U_111")))).ToString("000000000000"))   '13

                    ' Adding up the fields, with TCD under 100, HCD under 1000 and U_111 within
                    ' twelve digits, the record comes to 60 + 65 + 13 + 117 = 255 characters plus
                    ' the length of the 給付率 field.
                    INS += "0000000000000"  ''特定入所者介護サービス費等数16		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数17		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数18		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数19		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数20		13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数16	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数17	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数18	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数19	13


                    ' keys1 receives a four-digit year taken from one of the two date values
                    ' converted at the top of the loop.
                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")  '年度
                    End If

                    ' keys2 to keys4 hold a constant "8U0", the two-digit TCD and the three-digit
                    ' HCD, matching the padded fields in the record. keys5 repeats the record
                    ' type, so the three records built from one 別表U row differ in their keys only
                    ' there.
                    keys2(DCNT) = "8U0"    '並び順１ 3
                    keys3(DCNT) = Integer.Parse(dataReader("tb1_TCD")).ToString("00")    '並び順２ 2
                    keys4(DCNT) = Integer.Parse(dataReader("tb1_HCD")).ToString("000")   '並び順３ 3
                    keys5(DCNT) = "08"

                    ' The record is stored last, so ary(DCNT) is set only after every field has
                    ' been built without error.
                    ary(DCNT) = INS
                Loop
            End If

        Catch ex As Exception
            ' Wrapping keeps the original exception as InnerException and prefixes the method
            ' name, so the caller can tell which record type failed.
            Throw New Exception("FDGUOS081 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

        Return True
    End Function


    '2019/05/23 介護給付費明細書データ作成(OS)(レコード種類9 2-1/3)
    Public Function FDGUOS09(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Builds type "09" records with the same query, filters and header fields as FDGUOS081. It
        ' differs in the record type "09", in keys5, and in ending with fifteen zero-filled
        ' 13-character fields and no U_111 amount.
        Dim dataReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim INS As String = ""


        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' Unlike the type "08" query, U_111 is not selected, because no field of this record uses
        ' it.
        SQL += " from 別表U as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     " " & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     "   " & " and " & " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGUOS09 = False

        Try
            ' Rows are appended from DCNT + 1 onward, after whatever FDGUOS081 or other callers
            ' have already placed in the shared arrays.
            dataReader = db.ExecuteSql2(SQL)
            If dataReader.HasRows Then
                Do While dataReader.Read

                    Dim TUKI = CDate(dataReader("tb1_TUKI"))
                    Dim NENDO = CDate(dataReader("tb1_NENDO"))


                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '2019/05/23   タスク】No.274 ②_04_全角削除

                    INS = ""

                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_NENDO"))).Substring(5, 2)  '年度 2
                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_TUKI"))).Substring(5, 4)   '処理年月 4

                    INS += Integer.Parse(dataReader("tb1_TCD")).ToString("00")       ''都道府県番号 2
                    INS += Integer.Parse(dataReader("tb1_HCD")).ToString("000")        '保険者番号 3

                    INS += "U "
                    ' This literal and keys5 below must stay equal so that the record and its key
                    ' describe the same type.
                    INS += "09"     'レコード種類
                    INS += "1"           'データ識別番号

                    INS += System.DateTime.Today.ToString("yyMMdd")          '作成年月日 6

                    INS += GetWarekiYM(HIdukeWA(dataReader("tb1_TUKI"), -2, "M")).Substring(5, 4)     '請求年月 

                    '給付率 2
                    INS += If((dataReader("tb1_HCD") >= "001" And dataReader("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD")), " ")

                    '旧措置穴埋め　13
                    INS += "             "
                    '先月くり越し　13
                    INS += "             "

                    '新措置穴埋め　8
                    INS += "        "

                    ' The fifteen zero fields bring the record to 60 + 195 = 255 characters plus
                    ' the 給付率 field, the same total as type "08" under the same limits.
                    INS += "0000000000000"  ''特定入所者介護サービス費等数1		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数2		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数3		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数4		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数5		13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数1	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数2	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数3	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数4	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数5	13
                    INS += "0000000000000"  '特定入所者介護サービス費等数6		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数7		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数8		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数9		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数10	13


                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")  '年度
                    End If

                    keys2(DCNT) = "8U0"    '並び順１ 3
                    keys3(DCNT) = Integer.Parse(dataReader("tb1_TCD")).ToString("00")    '並び順２ 2
                    keys4(DCNT) = Integer.Parse(dataReader("tb1_HCD")).ToString("000")   '並び順３ 3
                    keys5(DCNT) = "09"

                    ary(DCNT) = INS
                Loop
            End If

        Catch ex As Exception
            ' The "FDGUOS09" prefix tells a caller that the failure came from the type "09" pass;
            ' the original exception stays available as InnerException.
            Throw New Exception("FDGUOS09 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

        Return True
    End Function


    '2019/05/23 介護給付費明細書データ作成(OS)(レコード種類10 2-1/3)
    Public Function FDGUOS10(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Produces type "10" records and matches FDGUOS09 field for field, except for the record
        ' type "10" written into the record and into keys5.
        Dim dataReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim INS As String = ""


        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += " from 別表U as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     " " & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where " & " tb1.TUKI between " & "'" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & " and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" &
                     "   " & " and " & " " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGUOS10 = False

        Try
            dataReader = db.ExecuteSql2(SQL)
            ' As in the other two methods, an empty result appends nothing and the method still
            ' returns True.
            If dataReader.HasRows Then
                Do While dataReader.Read

                    Dim TUKI = CDate(dataReader("tb1_TUKI"))
                    Dim NENDO = CDate(dataReader("tb1_NENDO"))


                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '2019/05/23   タスク】No.274 ②_04_全角削除

                    INS = ""

                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_NENDO"))).Substring(5, 2)  '年度 2
                    INS += GetWarekiYM(Date.Parse(dataReader("tb1_TUKI"))).Substring(5, 4)   '処理年月 4

                    INS += Integer.Parse(dataReader("tb1_TCD")).ToString("00")       ''都道府県番号 2
                    INS += Integer.Parse(dataReader("tb1_HCD")).ToString("000")        '保険者番号 3

                    INS += "U "
                    ' This literal and keys5 below must stay equal so that the record and its key
                    ' describe the same type.
                    INS += "10"     'レコード種類
                    INS += "1"           'データ識別番号

                    INS += System.DateTime.Today.ToString("yyMMdd")          '作成年月日 6

                    INS += GetWarekiYM(HIdukeWA(dataReader("tb1_TUKI"), -2, "M")).Substring(5, 4)     '請求年月 

                    '給付率 2
                    INS += If((dataReader("tb1_HCD") >= "001" And dataReader("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD")), " ")

                    '旧措置穴埋め　13
                    INS += "             "
                    '先月くり越し　13
                    INS += "             "

                    '新措置穴埋め　8
                    INS += "        "

                    ' These fifteen zero fields give the same 255-character total plus the 給付率
                    ' field as the other two record types.
                    INS += "0000000000000"  ''特定入所者介護サービス費等数1		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数2		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数3		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数4		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数5		13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数1	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数2	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数3	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数4	13
                    INS += "0000000000000"  '特定入所者介護サービス費等単位数5	13
                    INS += "0000000000000"  '特定入所者介護サービス費等数6		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数7		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数8		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数9		13
                    INS += "0000000000000"  '特定入所者介護サービス費等数10	13


                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")  '年度
                    End If

                    keys2(DCNT) = "8U0"    '並び順１ 3
                    keys3(DCNT) = Integer.Parse(dataReader("tb1_TCD")).ToString("00")    '並び順２ 2
                    keys4(DCNT) = Integer.Parse(dataReader("tb1_HCD")).ToString("000")   '並び順３ 3
                    ' The type in keys5 is the only key value that separates this record from the
                    ' "08" and "09" records of the same row.
                    keys5(DCNT) = "10"

                    ary(DCNT) = INS
                Loop
            End If

        Catch ex As Exception
            ' The "FDGUOS10" prefix identifies this record type in a wrapped error.
            Throw New Exception("FDGUOS10 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

        Return True
    End Function

End Class
End Namespace
