' Builds fixed-width report records for one prefecture code over a month range. It runs a single
' joined query and turns each returned row into a record string in ary, with matching sort and
' grouping keys in the keys arrays at the same index. The shared counter DCNT is advanced once per
' row and never reset here, so repeated calls append after earlier results. The code relies on
' members not declared here: DCNT, Refer, GetWareki, GetWarekiYM and HIdukeWA.
Imports System.Data.Odbc
Imports System.Net.Mime.MediaTypeNames
Imports Microsoft.Ajax.Utilities
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Late-bound connection object; its ExecuteSql2 must return an OdbcDataReader for the built
    ''' SQL text.
    ''' </summary>
    Public db As Object
    ''' <summary>
    ''' One record string per row, indexed by DCNT. Its entries line up with keys1 to keys5 at the
    ''' same index.
    ''' </summary>
    Public ary() As String
    ''' <summary>
    ''' keys0 is resized in step with the other arrays but is never assigned here, so its new slots
    ''' stay Nothing.
    ''' </summary>
    Public keys0() As String
    Public keys1() As String
    Public keys2() As String
    Public keys3() As String
    Public keys4() As String
    Public keys5() As String

    '---------------------------------------------------------------------
    Function DGFOS38(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rR As OdbcDataReader = Nothing
        Dim mKey1, wkKey As String
        Dim wMONTH As String
        Dim cmd As String = ""
        Dim wMsg As String = ""

        ' The columns are aliased with a table prefix because tb1 and tb2 are read as separate
        ' fields. Amount columns 556 to 565 and 570 come from GETUF05, while 566 to 569 come from
        ' GETUF04 on the same TCD, HCD and TUKI.
        cmd = "select "
        cmd = cmd & " tb1.NENDO as tb1_NENDO"
        cmd = cmd & ",tb1.TUKI as tb1_TUKI"
        cmd = cmd & ",tb1.TCD as tb1_TCD"
        cmd = cmd & ",tb1.HCD as tb1_HCD"
        cmd = cmd & ",tb1.G0F556 as tb1_G0F556"
        cmd = cmd & ",tb1.G0F557 as tb1_G0F557"
        cmd = cmd & ",tb1.G0F558 as tb1_G0F558"
        cmd = cmd & ",tb1.G0F559 as tb1_G0F559"
        cmd = cmd & ",tb1.G0F560 as tb1_G0F560"
        cmd = cmd & ",tb1.G0F561 as tb1_G0F561"
        cmd = cmd & ",tb1.G0F562 as tb1_G0F562"
        cmd = cmd & ",tb1.G0F563 as tb1_G0F563"
        cmd = cmd & ",tb1.G0F564 as tb1_G0F564"
        cmd = cmd & ",tb1.G0F565 as tb1_G0F565"
        cmd = cmd & ",tb1.G0F570 as tb1_G0F570"
        cmd = cmd & ",tb2.G0F566 as tb2_G0F566"
        cmd = cmd & ",tb2.G0F567 as tb2_G0F567"
        cmd = cmd & ",tb2.G0F568 as tb2_G0F568"
        cmd = cmd & ",tb2.G0F569 as tb2_G0F569"
        cmd = cmd & " from GETUF05 as tb1 "
        cmd = cmd & " inner join GETUF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer number selects every eligible insurer in the prefecture. Otherwise only
        ' that HCD is kept. Both branches keep rows that exist in 保険者マスタ, whose 報告マスタ G_FPD flag
        ' is 1, and whose HCD is not 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            cmd = cmd & " where "
            ' The month bounds are quoted with apostrophes doubled. The prefecture code goes
            ' through Long.Parse, so a non-numeric value throws before any query runs, and it is
            ' emitted unquoted.
            cmd = cmd & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            cmd = cmd & " and  " & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            cmd = cmd & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " '保険者マスタに存在するデータ
            cmd = cmd & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" 'FPD保険者
            cmd = cmd & " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'"
            cmd = cmd & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            cmd = cmd & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            cmd = cmd & " where "
            cmd = cmd & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            cmd = cmd & " and  " & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            cmd = cmd & "   and  " & " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & ""
            cmd = cmd & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " '保険者マスタに存在するデータ
            cmd = cmd & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" 'FPD保険者
            cmd = cmd & " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'"
            cmd = cmd & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            cmd = cmd & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' The function returns True once all rows are appended. Failures surface as the rethrown
        ' exception, not as a False result.
        DGFOS38 = False
        Try
            rR = db.ExecuteSql2(cmd)

            If rR.HasRows Then
                Do Until rR.Read = False
                    Dim wTUKIb As Date
                    Dim w対象年 As Date
                    wTUKIb = rR("tb1_TUKI")
                    Dim WNEND As Date
                    WNEND = rR("tb1_NENDO")

                    '保険者コード
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rR("tb1_TCD") & " and " & "HCD=" & rR("tb1_HCD"))
                    ' A registered OLDHCD replaces the current insurer code in the record and in
                    ' keys4. A value of "0" counts as having no old code.
                    If wHCD = "0" Then wHCD = ""
                    Dim HCD As String = IIf(wHCD <> "", wHCD, rR("tb1_HCD"))
                    ' DCNT is raised before the arrays are redimmed to it, so each new row lands
                    ' at the new upper bound and earlier entries are preserved.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wkKey = ""
                    ' The record is built from positional fields. Two characters from index 5 of
                    ' the fiscal-year wareki text come first, then four characters of the month's
                    ' wareki text, the two-digit prefecture code, the three-digit insurer code,
                    ' and the constants "F ", "38" and "1". Today's date follows as yyMMdd.
                    wkKey = wkKey & GetWareki(rR("tb1_NENDO")).Substring(5, 2)
                    wkKey = wkKey & GetWarekiYM(rR("tb1_TUKI")).Substring(5, 4)
                    wkKey = wkKey & Integer.Parse(rR("tb1_TCD")).ToString("00").ToString
                    wkKey = wkKey & Integer.Parse(HCD).ToString("000").ToString
                    wkKey = wkKey & "F "
                    wkKey = wkKey & "38"
                    wkKey = wkKey & "1"
                    wkKey = wkKey & Date.Today.ToString("yyMMdd").ToString
                    ' Months on or after June 2002 use the month passed to HIdukeWA with -3.
                    ' Earlier months use -2. The yyyyMMdd text compares correctly as a string
                    ' because it is fixed width.
                    wkKey = wkKey & IIf(wTUKIb.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rR("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rR("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' The division from 保険者マスタ is appended only for codes from "001" to "887",
                    ' using string comparison. Any other code gets a single space. IIf evaluates
                    ' both branches, so Refer runs for every row.
                    wkKey = wkKey & IIf(rR("tb1_HCD") >= "001" And rR("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rR("tb1_TCD") & " and " & "HCD" & "=" & rR("tb1_HCD")), " ")
                    ' These three literals pad the record with 34 blank characters before the
                    ' amount fields.
                    wkKey = wkKey & "             "
                    wkKey = wkKey & "             "
                    wkKey = wkKey & "        "
                    ' Each amount becomes 13 characters: a sign character, "0" or "-", then twelve
                    ' zero-padded digits of the absolute value. For example, -1234 gives
                    ' "-000000001234" and 567 gives "0000000000567". Adding 0 forces a numeric
                    ' comparison on the reader value.
                    wkKey = wkKey & IIf(rR("tb1_G0F556") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F556") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F556") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F557") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F557") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F557") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F558") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F558") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F558") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F559") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F559") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F559") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F560") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F560") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F560") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F561") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F561") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F561") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F562") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F562") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F562") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F563") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F563") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F563") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F564") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F564") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F564") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F565") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F565") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F565") + 0))).ToString("000000000000").ToString)
                    ' The four GETUF04 amounts sit between GETUF05 field 565 and field 570, so the
                    ' output order is not purely by table.
                    wkKey = wkKey & IIf(rR("tb2_G0F566") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F566") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F566") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb2_G0F567") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F567") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F567") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb2_G0F568") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F568") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F568") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb2_G0F569") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F569") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb2_G0F569") + 0))).ToString("000000000000").ToString)
                    wkKey = wkKey & IIf(rR("tb1_G0F570") + 0 >= 0, "0" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F570") + 0))).ToString("000000000000").ToString, "-" & CDec(Math.Abs(Decimal.Parse(rR("tb1_G0F570") + 0))).ToString("000000000000").ToString)

                    If IsDBNull(wTUKIb) = True Then
                        keys1(DCNT) = WNEND.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKIb.ToString("yyyy")
                    End If
                    ' Insurer code 0 maps to "2F1", 999 to "2F2", 888 to "2F3", and any other code
                    ' to "2F4". This uses the raw tb1 code, not the OLDHCD substitute.
                    keys2(DCNT) = IIf(rR("tb1_HCD") = 0, "2F1", IIf(rR("tb1_HCD") = 999, "2F2", IIf(rR("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(rR("tb1_TCD")).ToString("00").ToString
                    ' keys4 repeats the insurer code used inside the record, including any OLDHCD
                    ' substitution, so it stays consistent with ary.
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "38"

                    ary(DCNT) = wkKey
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGFOS38 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. A reader that was never assigned
            ' is skipped.
            If rR IsNot Nothing Then rR.Dispose()
        End Try
        DGFOS38 = True
    End Function

End Class
End Namespace
