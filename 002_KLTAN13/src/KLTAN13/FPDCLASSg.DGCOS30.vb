' Reads monthly rows for one prefecture code from GETUC04 joined to GETUC02, optionally limited to
' one insurer, and turns each row into a fixed-width text record. DGCOS30 builds the SQL, runs it
' through db.ExecuteSql2 and walks the reader. It appends each record and its sort keys to the
' class-level arrays ary and keys0 to keys5, indexed by the shared counter DCNT. Because that
' state lives on the class, rows from earlier calls stay in place and new rows go after them.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.io

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matched row has been appended, and also when nothing matches. Any
    ''' failure is thrown as an exception rather than returned as False.
    ''' </summary>
    Function DGCOS30(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim cmdText1 As String = ""

        ' The aliases such as tb1_TUKI let the reader fetch columns from both tables by name, even
        ' where the two tables share column names.
        strsql = "select "
        strsql = strsql & " " & "tb1.NENDO as tb1_NENDO"
        strsql = strsql & "," & "tb1.TUKI as tb1_TUKI"
        strsql = strsql & "," & "tb1.TCD as tb1_TCD"
        strsql = strsql & "," & "tb1.HCD as tb1_HCD"
        strsql = strsql & "," & "tb1.G0C436 as tb1_G0C436"
        strsql = strsql & "," & "tb1.G0C437 as tb1_G0C437"
        strsql = strsql & "," & "tb2.G0C438 as tb2_G0C438"
        strsql = strsql & "," & "tb2.G0C439 as tb2_G0C439"
        strsql = strsql & "," & "tb2.G0C440 as tb2_G0C440"
        strsql = strsql & "," & "tb2.G0C441 as tb2_G0C441"
        strsql = strsql & "," & "tb2.G0C442 as tb2_G0C442"
        strsql = strsql & "," & "tb2.G0C443 as tb2_G0C443"
        strsql = strsql & "," & "tb2.G0C444 as tb2_G0C444"
        strsql = strsql & "," & "tb2.G0C445 as tb2_G0C445"
        strsql = strsql & "," & "tb2.G0C446 as tb2_G0C446"
        strsql = strsql & "," & "tb2.G0C447 as tb2_G0C447"
        strsql = strsql & "," & "tb2.G0C448 as tb2_G0C448"
        strsql = strsql & "," & "tb2.G0C449 as tb2_G0C449"
        strsql = strsql & "," & "tb2.G0C450 as tb2_G0C450"
        strsql = strsql & " from GETUC04" & " as tb1 "
        ' Rows are paired only when TCD, HCD and TUKI all match, so a month present in only one
        ' table yields no record.
        strsql = strsql & " inner join GETUC02" & " as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' An empty insurer number selects every insurer of the prefecture, while any other value
        ' adds an HCD filter. Val turns text into a number before it is placed in the SQL, so
        ' "12a" becomes 12 and "abc" becomes 0. The month bounds are quoted instead, with
        ' apostrophes doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Rows must also exist in 保険者マスタ and have G_FPD = 1 in 報告マスタ, and HCD values 901 to
            ' 914 are excluded.
            strsql = strsql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strsql = strsql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' This is only the starting value. The True at the end is reached only when no exception
        ' escapes.
        DGCOS30 = False

        Try

            dr = db.ExecuteSql2(strsql)

            If dr.HasRows = True Then
                Dim wDate As DateTime
                Dim wYY As DateTime
                Dim wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String

                While dr.Read

                    wDate = dr("tb1_TUKI")
                    wYY = dr("tb1_NENDO")

                    ' The OLDHCD lookup replaces the row's HCD in the record and keys. A result of
                    ' "0" counts as empty, and empty falls back to the row's HCD, so OLDHCD "0"
                    ' with HCD 123 gives "123".
                    wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "0" Then
                        wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ""
                    End If
                    wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = IIf(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "", wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, dr("tb1_HCD"))

                    ' All seven arrays grow together to the new DCNT, so one index always
                    ' addresses one record and its keys. Preserve keeps the entries added earlier.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    cmdText1 = ""

                    ' The record opens with a two-character slice of the era text for NENDO and a
                    ' four-character slice for TUKI.
                    cmdText1 = cmdText1 & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    cmdText1 = cmdText1 & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' The prefecture code is zero-padded to two digits and the insurer to three,
                    ' so 7 becomes "07" and 12 becomes "012". Int32.Parse throws on non-numeric
                    ' text, and the Catch below reports it.
                    cmdText1 = cmdText1 & Int32.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    cmdText1 = cmdText1 & Int32.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString()
                    ' These fixed codes follow. The "30" here matches the value stored in keys5.
                    cmdText1 = cmdText1 & "C "
                    cmdText1 = cmdText1 & "30"
                    cmdText1 = cmdText1 & "1"
                    '7
                    cmdText1 = cmdText1 & DateTime.Today.ToString("yyMMdd").ToString
                    '開始年月及び装着年月
                    cmdText1 = cmdText1 & IIf(wDate.ToString("yyyyMMdd").ToString >= "20020601" And ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' IIf evaluates both branches, so Refer runs for every row even when a single
                    ' space is written.
                    cmdText1 = cmdText1 & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    '14
                    cmdText1 = cmdText1 & "             "
                    cmdText1 = cmdText1 & "             "
                    cmdText1 = cmdText1 & "        "
                    '92
                    '（付加給付＿入院＿宿日直）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb1_G0C436") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C436") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C436") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿入院外＿宿日直）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb1_G0C437") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C437") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C437") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿入院＿宿日直）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C438") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C438") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C438") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿入院外＿宿日直）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C439") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C439") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C439") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿歯科＿宿日直）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C440") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C440") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C440") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿薬局＿宿日直）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C441") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C441") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C441") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿入院＿宿日直を除く）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C442") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C442") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C442") + 0)).ToString("000000000000").ToString())
                    '（付加給付＿入院外＿宿日直を除く）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C443") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C443") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C443") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿入院＿宿日直を除く）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C444") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C444") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C444") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿入院外＿宿日直を除く）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C445") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C445") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C445") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿歯科＿宿日直を除く）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C446") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C446") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C446") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿薬局＿宿日直を除く）医療点数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C447") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C447") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C447") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿入院＿歯科訪問）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C448") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C448") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C448") + 0)).ToString("000000000000").ToString())
                    ' (附加給付＿入院外＿歯科訪問）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C449") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C449") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C449") + 0)).ToString("000000000000").ToString())
                    '（附加給付＿歯科＿歯科訪問）医療件数
                    cmdText1 = cmdText1 & IIf(dr("tb2_G0C450") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C450") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C450") + 0)).ToString("000000000000").ToString())

                    If IsDBNull(wDate) Then
                        ' keys1 holds the four-digit year of the row.
                        keys1(DCNT) = wYY.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDate.ToString("yyyy")
                    End If
                    ' The HCD is mapped to a group key: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3", and anything else gives "2C4". The nested IIf evaluates every branch
                    ' for each row.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' keys4 uses the same resolved insurer number as the record, so OLDHCD wins
                    ' over HCD here too.
                    keys4(DCNT) = Int32.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString()
                    keys5(DCNT) = "30"
                    ary(DCNT) = cmdText1

                End While

            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGCOS30 " & ex.Message, ex)

        Finally
            ' The reader is released on both the success path and the error path. The Nothing
            ' check covers a failure inside ExecuteSql2 before any reader was assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' After the loop, DCNT is the index of the last record written, which later code can use
        ' to read ary and the key arrays.
        DGCOS30 = True

    End Function

End Class 'FPDCLASSg partial
End Namespace
