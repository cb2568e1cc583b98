' Turns NENF03 rows for a range of fiscal years and one prefecture code into fixed-width text
' records, optionally narrowed to one insurer code. Each row yields one record string in the
' class-level array ary plus sort keys in keys1 to keys5, all stored at the index given by the
' shared counter DCNT. Rows from earlier calls stay in place, and each call appends after the last
' used index. Option Strict Off is needed because reader values are compared and added to numbers
' through late binding.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever the query and loop finish, even with no rows. Any failure is rethrown
    ''' with the method name in front instead of returning False.
    ''' </summary>
    Public Function DNFOS21(ByVal g開始年度 As String, ByVal g終了年度 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim objReader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim mj As String
        Dim HCD1 As String
        Dim Wno As String = ""
        Dim wrkDate As DateTime
        Dim nendo As DateTime
        Dim tuki As DateTime

        '振り替えられた保険者コードも取得する
        sqlstr = "select "
        sqlstr &= " tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.N0F301 as tb1_N0F301"
        sqlstr &= ",tb1.N0F302 as tb1_N0F302"
        sqlstr &= ",tb1.N0F303 as tb1_N0F303"
        sqlstr &= ",tb1.N0F304 as tb1_N0F304"
        sqlstr &= ",tb1.N0F305 as tb1_N0F305"
        sqlstr &= ",tb1.N0F306 as tb1_N0F306"
        sqlstr &= ",tb1.N0F307 as tb1_N0F307"
        sqlstr &= ",tb1.N0F308 as tb1_N0F308"
        sqlstr &= ",tb1.N0F309 as tb1_N0F309"
        sqlstr &= ",tb1.N0F310 as tb1_N0F310"
        sqlstr &= ",tb1.N0F311 as tb1_N0F311"
        sqlstr &= ",tb1.N0F312 as tb1_N0F312"
        sqlstr &= ",tb1.N0F313 as tb1_N0F313"
        sqlstr &= ",tb1.N0F314 as tb1_N0F314"
        sqlstr &= ",tb1.N0F315 as tb1_N0F315"
        sqlstr &= ",tb1.TUKI As tb1_TUKI"
        sqlstr &= " from NENF03 as tb1 "
        ' With no insurer code, every insurer of the prefecture is selected. Both branches keep
        ' only insurers found in 保険者マスタ whose 報告マスタ N_FPD flag is 1, and both exclude HCD 901 to
        ' 914. The year bounds are compared as quoted strings with quotes doubled, while TCD and
        ' HCD go through Val, so non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr &= " where " _
              & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
              & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
              & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
              & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
              & "  and   HCD=tb1.HCD)=1 " _
              & "and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
              & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
              & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
              & " and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Adds the single insurer filter. Because HCD is put in unquoted after Val, an input
            ' like "012" matches 12.
            sqlstr &= " where " _
              & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
              & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
              & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
              & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
              & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
              & "  and   HCD=tb1.HCD)=1 " _
              & "and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
              & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
              & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
              & " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNFOS21 = False
        Try
            objReader = db.ExecuteSql2(sqlstr, -1)
            If objReader.HasRows = True Then

                Do While (objReader.Read = True)

                    ' A null TUKI leaves tuki at DateTime's default value, which is what the later
                    ' tuki = Nothing test detects.
                    If Not IsDBNull(objReader("tb1_TUKI")) Then
                        tuki = CDate(objReader("tb1_TUKI"))
                    Else
                        tuki = Nothing
                    End If

                    nendo = CDate(objReader("tb1_NENDO"))

                    ' When the insurer master gives an old code, it replaces the current HCD in
                    ' the record and in keys4. A result of "0" is treated as "no old code".
                    HCD1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & objReader("tb1_TCD") & " and " & "HCD=" & objReader("tb1_HCD"))
                    If HCD1 = "0" Then
                        HCD1 = ""
                    End If

                    mj = IIf(HCD1 <> "", HCD1, objReader("tb1_HCD"))

                    ' DCNT is incremented before use, so if it starts at 0 the first record goes
                    ' to index 1. All seven arrays are grown together so that one index refers to
                    ' the same record in each of them. keys0 is resized here but never assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード種別 ＆ 保険者番号
                    Wno = ""
                    ' The record begins with two characters taken at offset 5 of GetWareki's
                    ' result for NENDO. Next come four zeros, the prefecture code padded to two
                    ' digits and the (possibly old) insurer code padded to three digits.
                    Wno &= GetWareki(objReader("tb1_NENDO")).Substring(5, 2)
                    Wno &= "0000"
                    Wno &= Integer.Parse(objReader("tb1_TCD")).ToString("00").ToString
                    Wno &= Integer.Parse(mj).ToString("000").ToString

                    Wno &= "F "
                    Wno &= "21"
                    Wno &= "2"
                    'データ作成年月日
                    wrkDate = DateTime.Today
                    ' The creation date is today's date, not a value from the row, so running on
                    ' different days gives different records.
                    Wno &= wrkDate.ToString("yyMMdd").ToString
                    Wno &= "0000"  '区分

                    ' HCD 0, 888 and 999 always get division "0"; every other code gets DIV from
                    ' the insurer master, rounded to an integer. IIf evaluates both branches, so
                    ' the DIV lookup runs even for those three codes.
                    Wno &= IIf(objReader("tb1_HCD") = 0 Or objReader("tb1_HCD") = 888 Or objReader("tb1_HCD") = 999, "0", _
                           (Refer("保険者マスタ", "DIV", "TCD=" & objReader("tb1_TCD") & " And " & "HCD" & "=" & objReader("tb1_HCD")) + 0.0).ToString("0").ToString)

                    '計　年度内月数(費用額)
                    Wno &= "             "
                    Wno &= "             "
                    '計　年度内月数(件数)
                    Wno &= "        "

                    ' Each of the 15 amounts takes 13 characters: a sign character ("0" when zero
                    ' or positive, "-" when negative) followed by the absolute value padded to 12
                    ' digits. For example, -1234 becomes "-000000001234" and 56 becomes
                    ' "0000000000056".
                    Wno &= IIf(objReader("tb1_N0F301") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F301") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F301") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F302") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F302") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F302") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F303") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F303") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F303") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F304") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F304") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F304") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F305") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F305") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F305") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F306") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F306") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F306") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F307") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F307") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F307") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F308") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F308") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F308") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F309") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F309") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F309") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F310") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F310") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F310") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F311") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F311") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F311") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F312") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F312") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F312") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F313") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F313") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F313") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F314") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F314") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F314") + 0)).ToString("000000000000"))
                    Wno &= IIf(objReader("tb1_N0F315") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0F315") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0F315") + 0)).ToString("000000000000"))

                    ' keys1 holds the year of TUKI when it is present, otherwise the year of
                    ' NENDO.
                    If tuki = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' keys2 maps HCD 0 to "161", 999 to "162" and 888 to "163". Every other
                    ' insurer gets "261". The test uses the current HCD, not the old code.
                    keys2(DCNT) = IIf(objReader("tb1_HCD") = 0, "161", IIf(objReader("tb1_HCD") = 999, "162", IIf(objReader("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(objReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(mj).ToString("000").ToString
                    keys5(DCNT) = "21"

                    ary(DCNT) = Wno

                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so callers can still inspect
            ' the root cause.
            Throw New Exception("DNFOS21 " & ex.Message, ex)

        Finally

            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try
        ' This is reached only when no exception was thrown, because the Catch always rethrows.
        DNFOS21 = True
    End Function


End Class
End Namespace
