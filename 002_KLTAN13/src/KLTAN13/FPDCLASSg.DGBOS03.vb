' Turns GETUB0 rows into fixed-width text records, one per matching row, and appends each record
' with its sort keys to class-level arrays for later output. DGBOS03 first validates the code
' arguments and reads rows in the month range for one TCD, optionally narrowed to one HCD. For
' each row it picks the HCD to write, builds the record and keys, and stores them at index DCNT.
' DCNT and the arrays ary and keys0 through keys5 are shared state, and each row grows every array
' by one so they stay index-aligned. Database reads go through db.ExecuteSql2 and Refer.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the query and loop finish, including when no rows match; any failure
    ''' reaches the caller as an exception, never as False.
    ''' </summary>
    Public Function DGBOS03(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing

        Dim strSQL As String = ""
        Dim wstr As String = ""

        ' Both codes are concatenated unquoted into the WHERE clause, so they must be numeric. An
        ' empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is allowed and selects every HCD under the TCD.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Throw New ArgumentException("DGBOS03 invalid code")
        End If

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.GYB3_1 as tb1_GYB3_1"
        strSQL &= ",tb1.GYB3_2 as tb1_GYB3_2"
        strSQL &= ",tb1.G0B031 as tb1_G0B031"
        strSQL &= ",tb1.G0B032 as tb1_G0B032"
        strSQL &= ",tb1.G0B033 as tb1_G0B033"
        strSQL &= ",tb1.G0B034 as tb1_G0B034"
        strSQL &= ",tb1.G0B035 as tb1_G0B035"
        strSQL &= ",tb1.G0B036 as tb1_G0B036"
        strSQL &= ",tb1.G0B037 as tb1_G0B037"
        strSQL &= ",tb1.G0B038 as tb1_G0B038"
        strSQL &= ",tb1.G0B039 as tb1_G0B039"
        strSQL &= ",tb1.G0B040 as tb1_G0B040"
        strSQL &= ",tb1.G0B041 as tb1_G0B041"
        strSQL &= ",tb1.G0B042 as tb1_G0B042"
        strSQL &= ",tb1.G0B043 as tb1_G0B043"
        strSQL &= ",tb1.G0B044 as tb1_G0B044"
        strSQL &= ",tb1.G0B045 as tb1_G0B045"

        strSQL &= " from GETUB0 as tb1 "
        ' Both branches apply the same filters: TUKI in the inclusive range, a matching 保険者マスタ
        ' row, G_FPD = 1 in 報告マスタ, and HCD outside '901' to '914'. Only the second branch adds an
        ' HCD match. In both, the month bounds are quoted and any embedded apostrophes are
        ' doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGBOS03 = False
        Try

            '副群(５は公費レコードを使用)
            dr = db.ExecuteSql2(strSQL)
            If (dr.HasRows = True) Then
                Do Until Not dr.Read

                    ' TUKI and NENDO are read as Date values; both feed the era strings and the
                    ' keys2 year comparison.
                    Dim wDT0 As Date = dr("tb1_TUKI")
                    Dim wDT1 As Date = dr("tb1_NENDO")

                    ' An OLDHCD of "0" or empty counts as no old code, so gHCD falls back to the
                    ' row's own HCD. gHCD is then written into the record and into keys4.
                    wstr = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD")) '旧保険者番号
                    If wstr = "0" Then
                        wstr = ""
                    End If

                    Dim gHCD As String = IIf(wstr <> "", wstr, dr("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so the new entry lands at
                    ' index DCNT and all seven arrays keep the same length.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'R1.09.10 経過措置（H30.07のファイルを読み込む)修正
                    strSQL = ""
                    ' The record starts with two characters of era year from NENDO, four of era
                    ' year-month from TUKI, a two-digit TCD and a three-digit gHCD (TCD 5 and HCD
                    ' 12 give "05012"), then the fixed "B ", "03" and "1".
                    strSQL &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    strSQL &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    strSQL &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    strSQL &= Integer.Parse(gHCD).ToString("000").ToString
                    strSQL &= "B " 'タイプ
                    strSQL &= "03" '記録種別	
                    strSQL &= "1"  '標準/試行

                    'R1.10.01
                    strSQL &= Date.Today.ToString("yyMMdd").ToString  '作成日付

                    ' The era year-month from TUKI is written a second time, after the creation
                    ' date.
                    strSQL &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    'R1.09.10 経過措置（H30.07のファイルを読み込む)修正して対応
                    strSQL &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    ' Each amount takes 13 characters: a sign character ("0" when non-negative,
                    ' "-" when negative) followed by the absolute value padded to 12 digits. For
                    ' example, 1234 gives "0000000001234" and -1234 gives "-000000001234".
                    strSQL &= IIf(dr("tb1_GYB3_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_GYB3_1"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_GYB3_1"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_GYB3_2") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_GYB3_2"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_GYB3_2"))).ToString("000000000000").ToString)
                    ' Eight spaces of filler separate the first two amounts from the G0B031 to
                    ' G0B045 block.
                    strSQL &= "        " '8
                    strSQL &= IIf(dr("tb1_G0B031") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B031"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B031"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B032") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B032"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B032"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B033") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B033"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B033"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B034") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B034"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B034"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B035") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B035"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B035"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B036") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B036"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B036"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B037") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B037"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B037"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B038") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B038"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B038"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B039") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B039"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B039"))).ToString("000000000000").ToString)
                    ' For a non-negative value, the 13-digit pattern without the "0" prefix gives
                    ' the same 13 characters as the other fields.
                    strSQL &= IIf(dr("tb1_G0B040") >= 0, Math.Abs(Decimal.Parse(dr("tb1_G0B040"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B040"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B041") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B041"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B041"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B042") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B042"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B042"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B043") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B043"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B043"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B044") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B044"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B044"))).ToString("000000000000").ToString)
                    strSQL &= IIf(dr("tb1_G0B045") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B045"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B045"))).ToString("000000000000").ToString)

                    ' keys1 receives a four-digit year string.
                    If IsDBNull(wDT0) = True Then
                        keys1(DCNT) = wDT1.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDT0.ToString("yyyy")
                    End If
                    ' The prefix is "1B" when TUKI's month is April or May and NENDO's year
                    ' differs from TUKI's year, otherwise "2B". The suffix is 1 for HCD 0, 2 for
                    ' 999, 3 for 888 and 4 for any other HCD. For example, NENDO in 2018, TUKI
                    ' 2019-04 and HCD 999 give "1B2".
                    keys2(DCNT) = IIf(((wDT0.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (wDT0.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (wDT1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wDT0.ToString("yyyyMMdd").ToString.Substring(0, 4)), IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))), IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))  '経過措置12
                    ' keys3 and keys4 use the same padding as the record, and keys4 holds gHCD
                    ' rather than the row's HCD.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHCD).ToString("000").ToString
                    keys5(DCNT) = "03"
                    ' ary holds the finished record at the same index as its keys.
                    ary(DCNT) = strSQL

                Loop
            End If

        Catch ex As Exception
            ' Wraps any failure with the method name prefixed and keeps the original as the inner
            ' exception.
            Throw New Exception("DGBOS03 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return True
    End Function

End Class
End Namespace
