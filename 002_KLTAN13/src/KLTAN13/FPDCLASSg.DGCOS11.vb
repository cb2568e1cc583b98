' Builds fixed-width report lines from the monthly totals table GETUC0 for one prefecture and a
' month range, and optionally for one insurer. Rows are kept only when the insurer exists in
' 保険者マスタ and its G_FPD flag in 報告マスタ equals 1; insurer numbers 901 to 914 are left out. Each row
' becomes one text line, stored in ary together with key values in keys1 to keys5. The helpers
' Refer, GetWareki, GetWarekiYM and HIdukeWA supply lookups and date text. DCNT and the arrays are
' not declared here and are never reset, so new rows go after any entries already there.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.Win32

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' The months are compared to TUKI as quoted text with BETWEEN. The prefecture and insurer
    ''' numbers pass through Val, so text that is not numeric becomes 0. An empty insurer number
    ''' selects every insurer in the prefecture.
    ''' </summary>
    Public Function DGCOS11(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL1 As String = ""
        Dim wLINE As String = ""

        SQL1 = "select "
        SQL1 += " tb1.NENDO as tb1_NENDO"
        SQL1 += ",tb1.TUKI as tb1_TUKI"
        SQL1 += ",tb1.TCD as tb1_TCD"
        SQL1 += ",tb1.HCD as tb1_HCD"
        SQL1 += ",tb1.G0C151 as tb1_G0C151"
        SQL1 += ",tb1.G0C152 as tb1_G0C152"
        SQL1 += ",tb1.G0C153 as tb1_G0C153"
        SQL1 += ",tb1.G0C154 as tb1_G0C154"
        SQL1 += ",tb1.G0C155 as tb1_G0C155"
        SQL1 += ",tb1.G0C156 as tb1_G0C156"
        SQL1 += ",tb1.G0C157 as tb1_G0C157"
        SQL1 += ",tb1.G0C158 as tb1_G0C158"
        SQL1 += ",tb1.G0C159 as tb1_G0C159"
        SQL1 += ",tb1.G0C160 as tb1_G0C160"
        SQL1 += ",tb1.G0C161 as tb1_G0C161"
        SQL1 += ",tb1.G0C162 as tb1_G0C162"
        SQL1 += ",tb1.G0C163 as tb1_G0C163"
        SQL1 += ",tb1.G0C164 as tb1_G0C164"
        SQL1 += ",tb1.G0C165 as tb1_G0C165"
        SQL1 += " from GETUC0 as tb1 "
        ' The two branches build the same WHERE clause, except that the Else branch also fixes
        ' tb1.HCD. Single quotes in the month strings are doubled so they stay inside the SQL
        ' literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL1 += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                        "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                        " and   HCD=tb1.HCD)=1 and " &
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " &
                        "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " &
                        "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                        "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL1 += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                        "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                        "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " &
                        " and   HCD=tb1.HCD)=1 and " &
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " &
                        "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " &
                        "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                        "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' The function returns False only if an exception escapes, and then the caller gets the
        ' wrapped exception instead of a value.
        DGCOS11 = False
        Try
            rs = db.ExecuteSql2(SQL1)
            ' When the query returns no rows, the arrays and DCNT are left as they were, and the
            ' function still returns True.
            If rs.HasRows Then
                '明細を書き出す
                Do Until rs.Read() = False
                    Dim tukiw As Date = rs("tb1_TUKI")
                    Dim nendow As Date = rs("tb1_NENDO")

                    ' An OLDHCD of "0" counts as no old number. oldbng then falls back to the
                    ' current HCD. For example, OLDHCD "0" with HCD 123 gives oldbng 123.
                    Dim oldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If oldHCD = "0" Then oldHCD = ""
                    Dim oldbng As String = IIf(oldHCD <> "", oldHCD, rs("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized to it, so each row fills the
                    ' new top index. keys0 is resized with the others but is not assigned in this
                    ' method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wLINE = ""

                    ' Takes the two characters that start at position 5 of the era-year text. The
                    ' next line takes four characters for the report month.
                    wLINE += GetWareki(rs("tb1_NENDO")).Substring(5, 2) '年度
                    wLINE += GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) '報告年月日()
                    ' The prefecture is padded to two digits, so 7 becomes "07". The insurer
                    ' number is padded to three, so 12 becomes "012".
                    wLINE += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString '都道府県番号
                    wLINE += Integer.Parse(oldbng).ToString("000").ToString '保険者番号
                    ' "C ", "11" and "1" are fixed text that every line carries.
                    wLINE += "C "
                    wLINE += "11"
                    wLINE += "1"
                    ' This field comes from today's date, so the same data gives different lines
                    ' on different days.
                    wLINE += Date.Today.ToString("yyMMdd").ToString '文書管理番号日付
                    ' From June 2002 on, an insurer in 1 to 299 or equal to 999 gets the month
                    ' three months before TUKI; every other case gets two months before. For
                    ' example, HCD 150 with TUKI 2003-04 goes back three months, while HCD 500
                    ' goes back two. IIf evaluates both branches, so both date conversions always
                    ' run.
                    wLINE += IIf(tukiw.ToString("yyyyMMdd").ToString >= "20020601" And _
                        ((rs("tb1_HCD") >= 1 And rs("tb1_HCD") <= 299) Or rs("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Only insurer numbers from 001 to 887 get DIV from the insurer master. Any
                    ' other number gets a single space.
                    wLINE += IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")

                    ' The three blank fields are 13, 13 and 8 characters wide, which keeps the
                    ' later columns in place.
                    wLINE += "             " '医療機関コード
                    wLINE += "             " '診療実日数
                    wLINE += "        " '算定期間


                    ' Each amount field is 13 characters: "0" for zero or positive, or "-" for
                    ' negative, followed by the absolute value padded to 12 digits. For example,
                    ' -45 becomes "-000000000045". From December 2002 on, columns 151 to 156, 159
                    ' and 162 are written as thirteen zeros instead.
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C151") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C151"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C151"))).ToString("000000000000").ToString))
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C152") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C152"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C152"))).ToString("000000000000").ToString))
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C153") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C153"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C153"))).ToString("000000000000").ToString))
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C154") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C154"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C154"))).ToString("000000000000").ToString))
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C155") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C155"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C155"))).ToString("000000000000").ToString))
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C156") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C156"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C156"))).ToString("000000000000").ToString))
                    ' Columns 157, 158, 160, 161 and 163 to 165 always come from the data,
                    ' whatever the month.
                    wLINE += IIf(rs("tb1_G0C157") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C157"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C157"))).ToString("000000000000").ToString)
                    wLINE += IIf(rs("tb1_G0C158") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C158"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C158"))).ToString("000000000000").ToString)
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C159") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C159"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C159"))).ToString("000000000000").ToString))
                    wLINE += IIf(rs("tb1_G0C160") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C160"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C160"))).ToString("000000000000").ToString)
                    wLINE += IIf(rs("tb1_G0C161") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C161"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C161"))).ToString("000000000000").ToString)
                    wLINE += If(tukiw.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rs("tb1_G0C162") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C162"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C162"))).ToString("000000000000").ToString))
                    wLINE += IIf(rs("tb1_G0C163") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C163"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C163"))).ToString("000000000000").ToString)
                    wLINE += IIf(rs("tb1_G0C164") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C164"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C164"))).ToString("000000000000").ToString)
                    wLINE += IIf(rs("tb1_G0C165") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C165"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C165"))).ToString("000000000000").ToString)
                    ' keys1 stores a four-digit year taken from TUKI, or from NENDO on the other
                    ' branch.
                    If IsDBNull(tukiw) = True Then
                        keys1(DCNT) = nendow.ToString("yyyy")
                    Else
                        keys1(DCNT) = tukiw.ToString("yyyy")
                    End If
                    ' The insurer number is mapped to a class key: 0 gives "2C1", 999 gives "2C2",
                    ' 888 gives "2C3", and any other number gives "2C4".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2C1", IIf(rs("tb1_HCD") = 999, "2C2", IIf(rs("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers that were
                    ' written into the line.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(oldbng).ToString("000").ToString
                    keys5(DCNT) = "11"
                    ' The finished line is stored at the same index as its keys, which keeps ary
                    ' and keys1 to keys5 aligned.
                    ary(DCNT) = wLINE
                Loop
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name added to the message, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("DGCOS11 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the error path.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DGCOS11 = True
    End Function

End Class
End Namespace
