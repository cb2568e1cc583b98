' Builds fixed-width report lines from the monthly GETUF0 rows of one prefecture code, and
' optionally one insurer code, for a range of months. A parameterised-by-text SQL query selects
' the rows, and each row that is read becomes one record string. That record goes into the shared
' ary array, and sort/group keys for it go into keys1 to keys5 at the same index. DCNT is shared
' with the rest of the class and is only ever incremented here, so each call appends after
' whatever earlier calls left. NumericCode validates the two code arguments before they are
' spliced into the query text.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when every row has been written; any failure surfaces as an exception prefixed
    ''' "DGFOS11 " rather than as False.
    ''' </summary>
    Public Function DGFOS11(ByVal g開始年月 As String, ByVal g終了年月 As String,
                                ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim s As String
        Dim strOUT As String
        s = ""
        strOUT = ""

        s = "select "
        s = s + " tb1.NENDO as tb1_NENDO"
        s = s + ",tb1.TUKI as tb1_TUKI"
        s = s + ",tb1.TCD as tb1_TCD"
        s = s + ",tb1.HCD as tb1_HCD"
        s = s + ",tb1.G0F151 as tb1_G0F151"
        s = s + ",tb1.G0F152 as tb1_G0F152"
        s = s + ",tb1.G0F153 as tb1_G0F153"
        s = s + ",tb1.G0F154 as tb1_G0F154"
        s = s + ",tb1.G0F155 as tb1_G0F155"
        s = s + ",tb1.G0F156 as tb1_G0F156"
        s = s + ",tb1.G0F157 as tb1_G0F157"
        s = s + ",tb1.G0F158 as tb1_G0F158"
        s = s + ",tb1.G0F159 as tb1_G0F159"
        s = s + ",tb1.G0F160 as tb1_G0F160"
        s = s + ",tb1.G0F161 as tb1_G0F161"
        s = s + ",tb1.G0F162 as tb1_G0F162"
        s = s + ",tb1.G0F163 as tb1_G0F163"
        s = s + ",tb1.G0F164 as tb1_G0F164"
        s = s + ",tb1.G0F165 as tb1_G0F165"
        s = s + " from GETUF0 as tb1 "
        ' An empty insurer code drops the HCD equality, so every insurer of the prefecture is
        ' selected; the two branches otherwise share the same filters.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Doubling single quotes keeps the month bounds inside their SQL string literals.
            s = s + " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            ' Codes are inserted unquoted as plain integers, so a value like " 07" becomes 7, and
            ' anything that is not an integer throws before the query runs.
            s = s + "   and   tb1.TCD=" & NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            s = s + " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' A row is kept only when its 報告マスタ entry has G_FPD = 1; if there is no entry, the
            ' subquery yields NULL and the row is dropped.
            s = s + " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' Insurer codes 901 through 914 are always excluded.
            s = s + " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            s = s + " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            s = s + "   and   tb1.TCD=" & NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            s = s + "   and   tb1.HCD=" & NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            s = s + " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            s = s + " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            s = s + " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS11 = False
        Try
            dr = db.ExecuteSql2(s)
            If dr.HasRows Then
                Dim G_TUKI As Date
                Dim G_NENDO As Date
                Dim G_HCD As String
                Dim sHoken As String
                While dr.Read
                    G_TUKI = dr("tb1_TUKI")
                    G_NENDO = dr("tb1_NENDO")

                    ' Looks up OLDHCD for this insurer; a value of "0" is treated the same as no
                    ' value.
                    G_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If G_HCD = "0" Then G_HCD = ""
                    ' The record and keys4 use OLDHCD when it exists, otherwise the row's own HCD.
                    sHoken = IIf(G_HCD <> "", G_HCD, dr("tb1_HCD"))

                    ' Growing every array to the new DCNT keeps ary and each keys array aligned
                    ' index for index; keys0 is resized but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strOUT = ""
                    ' Record layout starts with two characters from position 5 of the fiscal-year
                    ' era text, then four from the month's era year-month, then a 2-digit
                    ' prefecture and a 3-digit insurer code.
                    strOUT += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    strOUT += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    strOUT += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    strOUT += Integer.Parse(sHoken).ToString("000").ToString()
                    strOUT += "F "
                    strOUT += "11"
                    strOUT += "1"
                    ' Today's date as yyMMdd, so the same data produces different records on
                    ' different days.
                    strOUT += Date.Today.ToString("yyMMdd").ToString()
                    ' Comparing fixed-width yyyyMMdd strings orders dates correctly; months from
                    ' June 2002 on step back 3 months, earlier months step back 2, before the 4
                    ' era year-month characters are taken.
                    strOUT += IIf(G_TUKI.ToString("yyyyMMdd").ToString() >= "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' DIV from the insurer master is used only for HCD "001" through "887"; any
                    ' other code gets a single space.
                    strOUT += IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' 34 blank characters of padding follow before the amount fields.
                    strOUT += Space(13)
                    strOUT += Space(13)
                    strOUT += Space(8)
                    ' Each of the fifteen amount fields is 13 characters: a sign character, "0" or
                    ' "-", and then 12 digits of the absolute value, e.g. -1234 gives
                    ' "-000000001234". From December 2002 on, all fifteen are written as zeros.
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F151") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F151"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F151"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F152") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F152"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F152"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F153") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F153"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F153"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F154") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F154"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F154"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F155") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F155"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F155"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F156") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F156"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F156"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F157") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F157"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F157"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F158") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F158"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F158"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F159") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F159"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F159"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F160") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F160"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F160"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F161") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F161"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F161"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F162") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F162"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F162"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F163") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F163"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F163"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F164") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F164"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F164"))).ToString("000000000000").ToString()))
                    strOUT += If(G_TUKI.ToString("yyyyMMdd").ToString() >= "20021201", "0000000000000", IIf(dr("tb1_G0F165") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F165"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F165"))).ToString("000000000000").ToString()))

                    ' keys1 carries the year of the row's month and falls back to the fiscal-year
                    ' column.
                    If IsDBNull(G_TUKI) Then
                        keys1(DCNT) = G_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = G_TUKI.ToString("yyyy")
                    End If

                    ' Group key from HCD: 0 gives "2F1", 999 gives "2F2", 888 gives "2F3", and any
                    ' other value gives "2F4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(sHoken).ToString("000").ToString()
                    keys5(DCNT) = "11"

                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = strOUT

                End While
            End If
        Catch e As Exception
            ' Wraps the error but keeps the original exception as the inner exception.
            Throw New Exception("DGFOS11 " & e.Message, e)
        Finally
            ' The reader is disposed whether or not reading succeeded.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        DGFOS11 = True
    End Function

    ''' <summary>
    ''' Accepts optional surrounding whitespace and a leading sign, then returns the canonical
    ''' invariant-culture digits, so only an integer can reach the SQL text.
    ''' </summary>
    Private Shared Function NumericCode(ByVal value As String) As String
        Dim n As Long
        If Not Long.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("DGFOS11 invalid code: " & value)
        End If
        Return n.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
