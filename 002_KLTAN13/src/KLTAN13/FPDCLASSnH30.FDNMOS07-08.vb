' Reads rows of the annual table 別表M年 for a range of years, optionally narrowed to one prefecture
' and one insurer, and turns each row into a fixed-layout text record. Each record is appended to
' the class's shared arrays ary and keys1–keys5 at a new index taken from the shared counter DCNT.
' DCNT and the arrays are never reset here, so results build on whatever a caller already stored.
' FDNMOS07 writes record type "07" from columns M_91 to M_105, while FDNMOS08 writes type "08"
' from M_106 followed by zero fields, so both records carry fifteen 13-character amount fields.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function FDNMOS07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr1 As OdbcDataReader = Nothing
        Dim s0 As String = ""
        Dim s As String = ""
        'D
        s0 = "select "
        s0 = s0 & " tb1.NENDO as tb1_NENDO"
        s0 = s0 & ",tb1.TCD as tb1_TCD"
        s0 = s0 & ",tb1.HCD as tb1_HCD"
        s0 = s0 & ",tb1.M_91 as tb1_M_91"
        s0 = s0 & ",tb1.M_92 as tb1_M_92"
        s0 = s0 & ",tb1.M_93 as tb1_M_93"
        s0 = s0 & ",tb1.M_94 as tb1_M_94"
        s0 = s0 & ",tb1.M_95 as tb1_M_95"
        s0 = s0 & ",tb1.M_96 as tb1_M_96"
        s0 = s0 & ",tb1.M_97 as tb1_M_97"
        s0 = s0 & ",tb1.M_98 as tb1_M_98"
        s0 = s0 & ",tb1.M_99 as tb1_M_99"
        s0 = s0 & ",tb1.M_100 as tb1_M_100"
        s0 = s0 & ",tb1.M_101 as tb1_M_101"
        s0 = s0 & ",tb1.M_102 as tb1_M_102"
        s0 = s0 & ",tb1.M_103 as tb1_M_103"
        s0 = s0 & ",tb1.M_104 as tb1_M_104"
        s0 = s0 & ",tb1.M_105 as tb1_M_105"
        s0 = s0 & " from 別表M年 as tb1 "
        ' With no insurer number, the filter keeps rows in the year range whose HCD exists in
        ' 保険者マスタ, excluding HCD 901 to 914. With an insurer number, the same filter is applied
        ' plus an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            s0 = s0 & " where "
            ' Doubling single quotes keeps the year text inside the SQL literal, so a value such
            ' as 20'24 becomes 20''24.
            s0 = s0 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  "
            s0 = s0 & " EXISTS(SELECT "
            s0 = s0 & " HCD "
            s0 = s0 & " FROM "
            s0 = s0 & " 保険者マスタ "
            s0 = s0 & " WHERE "
            s0 = s0 & " HCD  =   tb1.HCD) and "
            s0 = s0 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            s0 = s0 & " where "
            s0 = s0 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  "
            s0 = s0 & " EXISTS(SELECT "
            s0 = s0 & " HCD "
            s0 = s0 & " FROM "
            s0 = s0 & " 保険者マスタ "
            s0 = s0 & " WHERE "
            s0 = s0 & " HCD  =   tb1.HCD)   and  "
            ' Integer.Parse runs before the Try block, so non-numeric input throws FormatException
            ' without the "FDNMOS07" prefix. Leading zeros are dropped: "012" is sent as 12.
            s0 = s0 & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and "
            s0 = s0 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads leading digits and yields 0 for text with none, so "13x" filters TCD=13
            ' and "abc" filters TCD=0.
            s0 = s0 & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' The Catch always rethrows, so the caller gets either True or an exception, never False.
        FDNMOS07 = False
        Try
            'データリーダーオープン
            dr1 = db.ExecuteSql2(s0, -1)
            ' An empty result leaves DCNT and every array unchanged, yet the function still
            ' returns True.
            If dr1.HasRows Then
                'データリーダー読込
                Do While dr1.Read
                    Dim w年度 As Date = dr1("tb1_NENDO")

                    'レコード数カウント
                    DCNT = DCNT + 1
                    ' All seven arrays grow together to upper bound DCNT, so one index ties a
                    ' record to its keys. keys0 is resized but never given a value here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s = ""
                    ' Takes two characters starting at zero-based position 5 of the GetWarekiYM
                    ' result. A result shorter than 7 characters throws
                    ' ArgumentOutOfRangeException, which is rethrown below.
                    s = s & GetWarekiYM(Date.Parse(dr1("tb1_NENDO"))).Substring(5, 2)
                    s = s & "0000"
                    ' TCD is padded to two digits and HCD to three, so TCD 7 and HCD 12 give
                    ' "07012".
                    s = s & Integer.Parse(dr1("tb1_TCD")).ToString("00")
                    s = s & Integer.Parse(dr1("tb1_HCD")).ToString("000")
                    s = s & "M "
                    s = s & "07"
                    s = s & "2"
                    s = s & Date.Today.ToString("yyMMdd")
                    s = s & "0000"
                    ' The bounds "001" to "887" are compared as strings. Inside that range the DIV
                    ' value is looked up in 保険者マスタ by TCD and HCD; outside it a single space is
                    ' written.
                    s = s & If(dr1("tb1_HCD") >= "001" And dr1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr1("tb1_TCD") & " and " & "HCD" & "=" & dr1("tb1_HCD")), " ")

                    ' 13 + 13 + 8 spaces add a 34-character blank block ahead of the amounts.
                    s = s & "             "
                    s = s & "             "
                    s = s & "        "
                    ' Each amount becomes a sign character ('0' when zero or positive, '-' when
                    ' negative) followed by 12 zero-padded digits of its absolute value. For
                    ' example, 1234 gives "0000000001234" and -56 gives "-000000000056". A value
                    ' with more than 12 integer digits is not cut, so its field grows wider.
                    s = s & If(dr1("tb1_M_91") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_91"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_91"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_92") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_92"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_92"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_93") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_93"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_93"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_94") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_94"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_94"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_95") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_95"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_95"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_96") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_96"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_96"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_97") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_97"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_97"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_98") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_98"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_98"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_99") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_99"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_99"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_100") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_100"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_100"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_101") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_101"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_101"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_102") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_102"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_102"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_103") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_103"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_103"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_104") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_104"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_104"))).ToString("000000000000"))
                    s = s & If(dr1("tb1_M_105") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_105"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_105"))).ToString("000000000000"))
                    ' The sort keys are the calendar year of NENDO, the fixed "6M0", the padded
                    ' TCD and HCD, and the record type.
                    keys1(DCNT) = w年度.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(dr1("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr1("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "07"
                    ' The record is stored at the same index as its keys only after every field is
                    ' built. An exception partway through leaves that slot empty while DCNT is
                    ' already incremented.
                    ary(DCNT) = s
                Loop
            End If

        Catch ex As Exception
            ' Adds the function name to the message and keeps the original exception as
            ' InnerException. Finally then disposes the reader on both success and failure.
            Throw New Exception("FDNMOS07 " + ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        FDNMOS07 = True
    End Function

    ''' <summary>
    ''' Uses the same filters, key layout and header fields as FDNMOS07 but reads only M_106. It
    ''' writes record type "08" and fills the other fourteen amount fields with zeros, so its
    ''' records are as long as FDNMOS07's.
    ''' </summary>
    Public Function FDNMOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr1 As OdbcDataReader = Nothing
        Dim s0 As String = ""
        Dim s As String = ""
        'D
        s0 = "select "
        s0 = s0 & " tb1.NENDO as tb1_NENDO"
        s0 = s0 & ",tb1.TCD as tb1_TCD"
        s0 = s0 & ",tb1.HCD as tb1_HCD"
        s0 = s0 & ",tb1.M_106 as tb1_M_106"
        s0 = s0 & " from 別表M年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            s0 = s0 & " where "
            s0 = s0 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  "
            s0 = s0 & " EXISTS(SELECT "
            s0 = s0 & " HCD "
            s0 = s0 & " FROM "
            s0 = s0 & " 保険者マスタ "
            s0 = s0 & " WHERE "
            s0 = s0 & " HCD  =   tb1.HCD) and "
            s0 = s0 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            s0 = s0 & " where "
            s0 = s0 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  "
            s0 = s0 & " EXISTS(SELECT "
            s0 = s0 & " HCD "
            s0 = s0 & " FROM "
            s0 = s0 & " 保険者マスタ "
            s0 = s0 & " WHERE "
            s0 = s0 & " HCD  =   tb1.HCD)   and  "
            ' As in FDNMOS07, a non-numeric insurer number throws here outside the Try block, and
            ' a value such as "012" becomes 12.
            s0 = s0 & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and "
            s0 = s0 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            s0 = s0 & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNMOS08 = False
        Try
            'データリーダーオープン
            dr1 = db.ExecuteSql2(s0, -1)
            ' No matching rows means nothing is appended, and True is still returned.
            If dr1.HasRows Then
                'データリーダー読込
                Do While dr1.Read
                    Dim w年度 As Date = dr1("tb1_NENDO")

                    'レコード数カウント
                    DCNT = DCNT + 1
                    ' Resizing all arrays to the same bound keeps ary and keys1–keys5 aligned for
                    ' the new record. keys0 only grows.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s = ""
                    ' Needs a GetWarekiYM result of at least 7 characters. The two characters at
                    ' position 5 start the record, as in type 07.
                    s = s & GetWarekiYM(Date.Parse(dr1("tb1_NENDO"))).Substring(5, 2)
                    s = s & "0000"
                    s = s & Integer.Parse(dr1("tb1_TCD")).ToString("00")
                    s = s & Integer.Parse(dr1("tb1_HCD")).ToString("000")
                    s = s & "M "
                    s = s & "08"
                    s = s & "2"
                    s = s & Date.Today.ToString("yyMMdd")
                    s = s & "0000"
                    ' The DIV lookup applies only to HCD strings from "001" to "887". Any other
                    ' HCD gets one space, which keeps the position of the blank block that
                    ' follows.
                    s = s & If(dr1("tb1_HCD") >= "001" And dr1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr1("tb1_TCD") & " and " & "HCD" & "=" & dr1("tb1_HCD")), " ")

                    s = s & "             "
                    s = s & "             "
                    s = s & "        "
                    ' The single real amount uses the same sign-plus-12-digit form, for example -3
                    ' gives "-000000000003".
                    s = s & If(dr1("tb1_M_106") >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_M_106"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_M_106"))).ToString("000000000000"))
                    ' Each constant is 13 zeros, the width of a positive amount. The trailing
                    ' numbers count the field positions that stay empty for this record type.
                    s = s & "0000000000000"     '18
                    s = s & "0000000000000"     '19
                    s = s & "0000000000000"     '20
                    s = s & "0000000000000"     '21
                    s = s & "0000000000000"     '22
                    s = s & "0000000000000"     '23
                    s = s & "0000000000000"     '24
                    s = s & "0000000000000"     '25
                    s = s & "0000000000000"     '26
                    s = s & "0000000000000"     '27
                    s = s & "0000000000000"     '28
                    s = s & "0000000000000"     '29
                    s = s & "0000000000000"     '30
                    s = s & "0000000000000"     '31
                    keys1(DCNT) = w年度.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(dr1("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr1("tb1_HCD")).ToString("000")
                    ' Record type "08" in keys5 separates these entries from type 07 entries that
                    ' share year, TCD and HCD.
                    keys5(DCNT) = "08"
                    ary(DCNT) = s
                Loop
            End If

        Catch ex As Exception
            ' The prefix names this function, so errors from both functions can be told apart in
            ' the combined output.
            Throw New Exception("FDNMOS08 " + ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        FDNMOS08 = True
    End Function

End Class
End Namespace
