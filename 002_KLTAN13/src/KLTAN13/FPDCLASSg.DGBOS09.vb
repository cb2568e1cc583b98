Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ' 配列

    Function DGBOS09(g開始年月 As String, g終了年月 As String,
                    gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Builds one fixed-width record of type "09" per matching GETUB0 row, in the same layout
        ' as the "08" records of DGBOS08, and appends it to the shared ary array with its sort
        ' keys in keys1 to keys5.
        Dim dc As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strData As String = ""
        '----------------------------------------------
        '1)ｿｰｽ
        '----------------------------------------------
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.GYB9_1 as tb1_GYB9_1"
        strSQL += ",tb1.G0B121 as tb1_G0B121"
        strSQL += ",tb1.G0B122 as tb1_G0B122"
        strSQL += ",tb1.G0B123 as tb1_G0B123"
        strSQL += ",tb1.G0B124 as tb1_G0B124"
        strSQL += ",tb1.G0B125 as tb1_G0B125"
        strSQL += ",tb1.G0B126 as tb1_G0B126"
        strSQL += ",tb1.G0B127 as tb1_G0B127"
        strSQL += ",tb1.G0B128 as tb1_G0B128"
        strSQL += ",tb1.G0B129 as tb1_G0B129"
        strSQL += ",tb1.G0B130 as tb1_G0B130"
        strSQL += ",tb1.G0B131 as tb1_G0B131"
        strSQL += ",tb1.G0B132 as tb1_G0B132"
        strSQL += ",tb1.G0B133 as tb1_G0B133"
        strSQL += ",tb1.G0B134 as tb1_G0B134"
        strSQL += ",tb1.G0B135 as tb1_G0B135"
        strSQL += " from GETUB0 as tb1 "
        ' Quotes are doubled so the two months can sit inside the quoted BETWEEN literals; a
        ' Nothing month is left as it is.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")
        ' An empty insurer number selects every insurer in the prefecture. The two WHERE clauses
        ' differ only by the tb1.HCD filter, so any other filter change must be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where " _
                   & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                   & "  and " _
                   & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" _
                   & " and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and " _
                   & "  (select G_FPD from 報告マスタ where " _
                   & " TCD=tb1.TCD  " _
                   & " and " _
                   & "  HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where " _
                   & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                   & "  and " _
                   & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" _
                   & "  and " _
                   & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "" _
                   & " and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and " _
                   & "  (select G_FPD from 報告マスタ where " _
                   & " TCD=tb1.TCD  " _
                   & " and " _
                   & "  HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' result becomes True only after the Try completes, so the method either returns True or
        ' throws.
        Dim result As Boolean = False
        Try
            dc = db.ExecuteSql2(strSQL)

            ' With no matching rows nothing is appended and DCNT is unchanged, yet the method
            ' still returns True.
            If dc.HasRows = True Then
                While dc.Read()
                    ' A NULL TUKI or NENDO cannot be converted to Date, and the error leaves the
                    ' method as the wrapped exception thrown in the Catch.
                    Dim ohidukeYM As Date = dc("tb1_TUKI")    ''診療年月
                    Dim ohidukeNEN As Date = dc("tb1_NENDO")    ''年度

                    ' A result of "0" is treated as no old code. In that case the row's own HCD is
                    ' used for the printed code and keys4, while the DIV lookup and keys2 always
                    ' use the row's HCD.
                    Dim moto_Hcode As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dc("tb1_TCD") & " and " & "HCD=" & dc("tb1_HCD"))
                    If moto_Hcode = "0" Then
                        moto_Hcode = ""
                    End If
                    Dim ShoriHcode As String = IIf(moto_Hcode <> "", moto_Hcode, dc("tb1_HCD"))

                    ' DCNT is shared and not reset here, so this call's first row goes one past
                    ' the last index written by earlier calls, such as DGBOS08.
                    DCNT = DCNT + 1

                    ' ary and keys0 to keys5 are resized together so one index means the same row
                    ' in each. keys0 is not assigned here but still grows in step.
                    ReDim Preserve ary(DCNT)
                    Dim min As Integer
                    Dim MyDate As Date
                    Dim TukijiMnt As Decimal

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strData = ""

                    '  レコード
                    strData &= GetWareki(dc("tb1_NENDO")).Substring(5, 2)
                    strData &= GetWarekiYM(dc("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to two digits, so 5 gives "05". A value of three or more
                    ' digits widens the field and shifts every later column.
                    min = Int32.Parse(dc("tb1_TCD"))
                    strData &= min.ToString("00").ToString()
                    ' The insurer code is padded to three digits, so an old code "7" gives "007".
                    min = Int32.Parse(ShoriHcode)
                    strData &= min.ToString("000").ToString()
                    strData &= "B "
                    strData &= "09"
                    strData &= "1"
                    ' The creation date is the day the method runs, as two-digit year, month and
                    ' day, so the same data gives different records on different days.
                    MyDate = System.DateTime.Today()
                    strData &= MyDate.ToString("yyMMdd").ToString()

                    ' The same four characters of the target month written at the start of the
                    ' record are repeated here as the statistics month.
                    strData &= GetWarekiYM(dc("tb1_TUKI")).Substring(5, 4)

                    ' The range 001 to 887 is inclusive. IIf evaluates both arguments, so Refer
                    ' runs for every row even when the single blank is chosen.
                    strData &= IIf(dc("tb1_HCD") >= "001" And dc("tb1_HCD") <= "887",
                                    Refer("保険者マスタ", "DIV", "TCD=" & dc("tb1_TCD") & " and " & "HCD" & "=" & dc("tb1_HCD")), " ")


                    ' An amount takes 13 characters: "0" or "-", then the absolute value as 12
                    ' digits. For example, -50 gives "-000000000050" and 50 gives "0000000000050".
                    strData &= IIf(dc("tb1_GYB9_1") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_GYB9_1"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_GYB9_1"))).ToString("000000000000").ToString())
                    ' These 13 blanks are the width of one amount field. Record 08 holds a second
                    ' amount at this position, so they keep the later columns aligned with it.
                    strData += "             "
                    ' The eight blanks match the filler in record 08, so the 15 amounts that
                    ' follow start at the same column in both record types.
                    strData += "        "
                    strData &= IIf(dc("tb1_G0B121") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B121"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B121"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B122") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B122"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B122"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B123") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B123"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B123"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B124") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B124"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B124"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B125") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B125"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B125"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B126") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B126"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B126"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B127") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B127"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B127"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B128") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B128"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B128"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B129") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B129"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B129"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B130") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B130"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B130"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B131") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B131"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B131"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B132") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B132"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B132"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B133") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B133"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B133"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B134") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B134"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B134"))).ToString("000000000000").ToString())
                    strData &= IIf(dc("tb1_G0B135") >= 0, "0" & Math.Abs(Decimal.Parse(dc("tb1_G0B135"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dc("tb1_G0B135"))).ToString("000000000000").ToString())

                    ''診療年月
                    If IsDBNull(ohidukeYM) Then
                        keys1(DCNT) = ohidukeNEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = ohidukeYM.ToString("yyyy")
                    End If
                    ' The first character is "1" when the target month is April or May and its
                    ' year differs from the year of NENDO, otherwise "2". The suffix is B1, B2 or
                    ' B3 for HCD 0, 999 or 888, and B4 otherwise. For example, NENDO 2024, TUKI
                    ' 2024-05 and HCD 888 give "2B3".
                    keys2(DCNT) = IIf((ohidukeYM.ToString("yyyyMMdd").ToString().Substring(4, 2) = "04" Or
                                       ohidukeYM.ToString("yyyyMMdd").ToString().Substring(4, 2) = "05") _
                                      And ohidukeNEN.ToString("yyyyMMdd").ToString().Substring(0, 4) <>
                                         ohidukeYM.ToString("yyyyMMdd").ToString().Substring(0, 4),
                                IIf(dc("tb1_HCD") = 0, "1B1",
                                    IIf(dc("tb1_HCD") = 999, "1B2",
                                        IIf(dc("tb1_HCD") = 888, "1B3", "1B4"))),
                                IIf(dc("tb1_HCD") = 0, "2B1",
                            IIf(dc("tb1_HCD") = 999, "2B2",
                                IIf(dc("tb1_HCD") = 888, "2B3", "2B4"))))

                    ''県番号
                    min = Int32.Parse(dc("tb1_TCD"))
                    ' Formatted like the record's prefecture field, so sorting by this key follows
                    ' the printed codes.
                    keys3(DCNT) = min.ToString("00").ToString()


                    '保険者番号
                    min = Int32.Parse(ShoriHcode)
                    ' Uses the old code when one exists, matching the printed insurer field rather
                    ' than the row's own HCD.
                    keys4(DCNT) = min.ToString("000").ToString()

                    'システム
                    keys5(DCNT) = "09"

                    '  セット
                    ary(DCNT) = strData
                End While
            End If

        Catch ex As Exception
            ' The method name is put in front of the message and the original error is kept as the
            ' inner exception.
            Throw New Exception("DGBOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If dc IsNot Nothing Then
                dc.Dispose()
            End If
        End Try

        result = True
        ' Rows appended before a failure stay in the arrays, because the Catch only rethrows and
        ' does not undo them.
        Return result
    End Function

End Class
End Namespace
