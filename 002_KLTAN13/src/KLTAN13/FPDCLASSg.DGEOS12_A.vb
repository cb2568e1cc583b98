Option Explicit On
Imports System
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Appends one record of kind "12" to the shared ary and keys arrays for each matching GETUE0
    ''' row. Only E166 and E167 carry values, and both are zeroed when NENDO formats on or after the
    ''' cutoff literal; thirteen zero fields follow them. The row filter, the header and the keys
    ''' follow DGEOS12, and TCD and HCD must contain only digits.
    ''' </summary>
    Public Function DGEOS12_A(ByVal g開始年月 As String, _
                              ByVal g終了年月 As String, _
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim READSTR As String = ""
        Dim W_INPUT As String = ""
        ' The columns are aliased with a tb1_ prefix, and the loop reads them back by those
        ' aliases.
        READSTR = "select "
        READSTR = READSTR & " tb1.NENDO as tb1_NENDO"
        READSTR = READSTR & ",tb1.TUKI as tb1_TUKI"
        READSTR = READSTR & ",tb1.TCD as tb1_TCD"
        READSTR = READSTR & ",tb1.HCD as tb1_HCD"
        READSTR = READSTR & ",tb1.G0E166 as tb1_G0E166"
        READSTR = READSTR & ",tb1.G0E167 as tb1_G0E167"
        READSTR = READSTR & " from GETUE0 as tb1 "
        ' TCD goes into the SQL without quotes, so any character other than 0-9 makes the call
        ' throw ArgumentException before the query runs. For example, "13" passes and "1 3"
        ' throws. This check sits outside the Try, so its message does not get the Catch prefix.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString Like "*[!0-9]*" Then
            Throw New ArgumentException("DGEOS12_A gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        End If
        ' With no HCD, the query covers every HCD of the TCD. Replace doubles single quotes so
        ' that each month bound stays one literal. Rows must exist in 保険者マスタ, have G_FPD = 1 in
        ' 報告マスタ and have an HCD outside 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            READSTR = READSTR & " where " & _
                                 " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" & _
                                 " and '" & Replace(g終了年月, "'", "''") & "'" & _
                                 "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" & _
                                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                                 " tb1.HCD and TCD=tb1.TCD) " & _
                                 " and   (select G_FPD from 報告マスタ where " & _
                                 " TCD=tb1.TCD  " & _
                                 " and   HCD=tb1.HCD)=1" & _
                                 " and  (tb1.HCD<>'901'" & _
                                 " and tb1.HCD<>'902'" & _
                                 " and tb1.HCD<>'903'" & _
                                 " and tb1.HCD<>'904'" & _
                                 " and tb1.HCD<>'905'" & _
                                 " and tb1.HCD<>'906'" & _
                                 " and tb1.HCD<>'907'" & _
                                 " and tb1.HCD<>'908'" & _
                                 " and tb1.HCD<>'909'" & _
                                 " and tb1.HCD<>'910'" & _
                                 " and tb1.HCD<>'911'" & _
                                 " and tb1.HCD<>'912'" & _
                                 " and tb1.HCD<>'913'" & _
                                 " and tb1.HCD<>'914')"
        Else
            ' The HCD gets the same digits-only check, but only when an HCD was passed.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString Like "*[!0-9]*" Then
                Throw New ArgumentException("DGEOS12_A gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
            End If
            READSTR = READSTR & " where " & _
                                 " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" & _
                                 " and '" & Replace(g終了年月, "'", "''") & "'" & _
                                 "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" & _
                                 "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                                 " tb1.HCD and TCD=tb1.TCD) " & _
                                 " and   (select G_FPD from 報告マスタ where " & _
                                 " TCD=tb1.TCD  " & _
                                 " and   HCD=tb1.HCD)=1" & _
                                 " and  (tb1.HCD<>'901'" & _
                                 " and tb1.HCD<>'902'" & _
                                 " and tb1.HCD<>'903'" & _
                                 " and tb1.HCD<>'904'" & _
                                 " and tb1.HCD<>'905'" & _
                                 " and tb1.HCD<>'906'" & _
                                 " and tb1.HCD<>'907'" & _
                                 " and tb1.HCD<>'908'" & _
                                 " and tb1.HCD<>'909'" & _
                                 " and tb1.HCD<>'910'" & _
                                 " and tb1.HCD<>'911'" & _
                                 " and tb1.HCD<>'912'" & _
                                 " and tb1.HCD<>'913'" & _
                                 " and tb1.HCD<>'914') "
        End If
        ' The result stays False until the loop completes. Failures surface as exceptions from the
        ' Catch block, not as a False return.
        DGEOS12_A = False
        Try
            ' The reader is disposed in Finally on both the normal path and the error path.
            dr = db.ExecuteSql2(READSTR)
            If dr.HasRows Then
                While dr.Read()
                    Dim OYMD As String
                    Dim OYMD2 As Date
                    Dim YMD As Date
                    ' YMD holds TUKI and OYMD2 holds NENDO as dates. They drive the NENDO cutoff
                    ' on the amounts and the keys1 and keys2 values.
                    YMD = CDate(dr("tb1_TUKI"))
                    OYMD2 = CDate(dr("tb1_NENDO"))

                    ' OYMD receives the OLDHCD column from 保険者マスタ. Any value other than "0"
                    ' replaces the row's HCD as CHCD; for example, OYMD "45" with HCD "120" makes
                    ' CHCD "45", which is written as "045".
                    OYMD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If OYMD = "0" Then
                        OYMD = ""
                    End If
                    Dim CHCD As String
                    CHCD = IIf(OYMD <> "", OYMD, dr("tb1_HCD"))

                    ' DCNT and the seven arrays are shared with DGEOS11_A and DGEOS12. Each row
                    ' grows all of them by one, and earlier entries are preserved.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    W_INPUT = ""
                    ' The header takes two characters from GetWareki(NENDO) and four from
                    ' GetWarekiYM(TUKI), each starting at position 5. TCD is padded to 2 digits
                    ' and CHCD to 3.
                    W_INPUT = W_INPUT & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    W_INPUT = W_INPUT & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    W_INPUT = W_INPUT & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '交換情報識別番号１～６
                    W_INPUT = W_INPUT & Integer.Parse(CHCD).ToString("000").ToString
                    ' The header continues with the "E " marker, the kind "12", a literal "1",
                    ' today's yyMMdd and the TUKI year-month. Records built on different days
                    ' therefore differ.
                    W_INPUT = W_INPUT & "E "
                    W_INPUT = W_INPUT & "12"
                    W_INPUT = W_INPUT & "1"
                    W_INPUT = W_INPUT & Date.Today.ToString("yyMMdd").ToString
                    W_INPUT = W_INPUT & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' DIV is looked up only for HCD 001 through 887, else a space is written. Both
                    ' branches of IIf are evaluated, so Refer runs on every row.
                    W_INPUT = W_INPUT & _
                        IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", _
                           Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), _
                           " ")

                    ' These three literals add 34 spaces of fill between the header and the
                    ' amounts.
                    W_INPUT = W_INPUT & "             "
                    W_INPUT = W_INPUT & "             "
                    W_INPUT = W_INPUT & "        "
                    ' A NENDO whose yyyyMMdd string sorts at or above the cutoff literal writes
                    ' zeros; an earlier NENDO writes the value. Fixed-width yyyyMMdd strings
                    ' compare in date order. A written value gets a sign character and 12 digits,
                    ' so -75 becomes "-000000000075".
                    W_INPUT = W_INPUT & If(OYMD2.ToString("yyyyMMdd") >= "20080101", "0000000000000", _
                             IIf(dr("tb1_G0E166") + 0 >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0E166") + 0)).ToString("000000000000").ToString), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0E166") + 0)).ToString("000000000000").ToString))
                    W_INPUT = W_INPUT & If(OYMD2.ToString("yyyyMMdd") >= "20080101", "0000000000000", _
                             IIf(dr("tb1_G0E167") + 0 >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0E167") + 0)).ToString("000000000000").ToString), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0E167") + 0)).ToString("000000000000").ToString))
                    ' These thirteen zero fields follow the two amounts. With no oversized value,
                    ' the amount area is 15 fields of 13 characters, 195 characters in all.
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    W_INPUT = W_INPUT & "0000000000000"
                    ' keys1 takes TUKI's calendar year. The keys2 line that follows gives "1" for
                    ' April or May when NENDO's year differs from TUKI's year, else "2". Its
                    ' suffix is E1 for HCD 0, E2 for 999, E3 for 888 and E4 otherwise.
                    If IsDBNull(YMD) Then
                        keys1(DCNT) = OYMD2.ToString("yyyy")
                    Else
                        keys1(DCNT) = YMD.ToString("yyyy")
                    End If
                    'keys2追加
                    keys2(DCNT) = IIf(((YMD.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (YMD.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (OYMD2.ToString("yyyyMMdd").ToString.Substring(0, 4) <> YMD.ToString("yyyyMMdd").ToString.Substring(0, 4)), _
                                                     IIf(dr("tb1_HCD") = 0, "1E1", _
                                                     IIf(dr("tb1_HCD") = 999, "1E2", _
                                                     IIf(dr("tb1_HCD") = 888, "1E3", "1E4"))), _
                                                     IIf(dr("tb1_HCD") = 0, "2E1", _
                                                     IIf(dr("tb1_HCD") = 999, "2E2", _
                                                     IIf(dr("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 to keys5 hold the padded TCD, the padded CHCD and the kind "12", all
                    ' at the same DCNT index as the record in ary.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(CHCD).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ary(DCNT) = W_INPUT
                End While
            End If
        Catch ex As Exception
            ' An error on any row ends the call. It is rethrown with the method name prefixed and
            ' the original exception kept as InnerException. Records already appended remain in
            ' the shared arrays.
            Throw New Exception("DGEOS12_A " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' True is returned after the loop, including when no rows matched.
        DGEOS12_A = True
    End Function
End Class
End Namespace
