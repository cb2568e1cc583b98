' Builds one fixed-width text record, plus a set of sort keys, for each NENB0 row that falls in a
' range of years for one prefecture number. It can be narrowed to one insurer number, and insurers
' missing from 保険者マスタ are skipped, as are those whose 報告マスタ.N_FPD is not 1 and those whose HCD is
' 901 to 914. DNBOS07 builds the SQL, reads the rows through db.ExecuteSql2, and appends each
' record to ary. It fills keys1 to keys5 at the same index, using the counter DCNT, which is kept
' outside the method. QuoteText protects the year values placed inside the SQL text.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been appended, and throws on any failure, so False is never
    ''' returned to a caller.
    ''' </summary>
    Public Function DNBOS07(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        DNBOS07 = False
        Dim reader As OdbcDataReader = Nothing

        '------------------------------------------------------

        Dim sql As String = ""
        ' Reused for each row to build that row's record before it is stored in ary.
        Dim wkstring As String = ""
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO" '年度
        sql = sql & ",tb1.TCD as tb1_TCD" '都道府県番号
        sql = sql & ",tb1.HCD as tb1_HCD" '保険者番号
        sql = sql & ",tb1.N0B091 as tb1_N0B091" 'N0B091----第１号被保険者数人数
        sql = sql & ",tb1.N0B092 as tb1_N0B092" 'N0B092----要支援介護認定者数人数
        sql = sql & ",tb1.N0B093 as tb1_N0B093" 'N0B093----居住系サービス受給者数人数
        sql = sql & ",tb1.N0B094 as tb1_N0B094" 'N0B094----その他の施設系サービス受給者数人数
        sql = sql & ",tb1.N0B095 as tb1_N0B095" 'N0B095----利用者負担額
        sql = sql & ",tb1.N0B096 as tb1_N0B096" 'N0B096----総事業費(1)総給付費人数
        sql = sql & ",tb1.N0B097 as tb1_N0B097" 'N0B097----総事業費(2)高額介護サービス費相当事業人数
        sql = sql & ",tb1.N0B098 as tb1_N0B098" 'N0B098----総事業費(3)特定入所者介護サービス費等給付人数
        sql = sql & ",tb1.N0B099 as tb1_N0B099" 'N0B099----総事業費(4)審査支払手数料人数
        sql = sql & ",tb1.N0B100 as tb1_N0B100" 'N0B100----総事業費合計人数
        sql = sql & ",tb1.N0B1012 as tb1_N0B1012" 'N0B1012----総事業費のうちサービス料日数
        sql = sql & ",tb1.N0B102 as tb1_N0B102" 'N0B102----総事業費のうち地域密着型サービス費日数
        sql = sql & ",tb1.N0B103 as tb1_N0B103" 'N0B103----総事業費のうち居住系サービス費日数
        sql = sql & ",tb1.N0B104 as tb1_N0B104" 'N0B104----総事業費のうちその他の施設系サービス費日数
        sql = sql & ",tb1.N0B105 as tb1_N0B105" 'N0B105----総事業費のうち特定入所者介護サービス費日数
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENB0 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; otherwise the second
        ' branch adds an equality test on HCD. The prefecture and insurer numbers are put into the
        ' SQL as parsed integers, so non-numeric input throws a FormatException before any query
        ' runs.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " & _
                   " tb1.NENDO between '" & QuoteText(g開始年度) & "' and '" & QuoteText(g終了年度) & "' " & _
                   "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                   " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " & _
           " tb1.NENDO between '" & QuoteText(g開始年度) & "' and '" & QuoteText(g終了年度) & "' " & _
           "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
           "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
           " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        Try
            ' The reader is released in Finally whether the loop finishes or throws.
            reader = db.ExecuteSql2(sql, -1)

            If reader.HasRows Then
                While reader.Read
                    ' This literal is the default Date value, and it marks a row whose TUKI is
                    ' null so that later code can tell it apart.
                    Dim tuki As Date = #12:00:00 AM#
                    If IsDBNull(reader("tb1_TUKI")) = False Then
                        tuki = CDate(reader("tb1_TUKI"))
                    End If
                    ' NENDO is converted to a Date here, and its year is used for keys1 when TUKI
                    ' is absent; a value that cannot convert throws and is wrapped below.
                    Dim rtuki As Date = reader("tb1_NENDO")

                    Dim OLDHCD As String
                    ' A stored OLDHCD of "0" is treated as no previous number, so the row keeps
                    ' its own HCD in the record and in keys4.
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If

                    Dim HCD As String
                    HCD = IIf(OLDHCD <> "", OLDHCD, reader("tb1_HCD"))

                    Dim ix As Integer
                    Dim ld As DateTime
                    Dim td As Double
                    Dim tnum As Decimal
                    ' DCNT is raised first and each array is then resized to that upper bound, so
                    ' index DCNT holds this row in every array. Earlier entries are kept, and new
                    ' rows are added after whatever count DCNT already held.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wkstring = ""
                    ' The record opens with two characters taken from index 5 of GetWareki's
                    ' result for the year. Then come "0000", the prefecture as two digits and the
                    ' insurer as three digits; for example, TCD 5 with HCD 12 gives "05012".
                    wkstring = wkstring & GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    wkstring = wkstring & "0000"
                    ix = Integer.Parse(reader("tb1_TCD"))
                    wkstring = wkstring & ix.ToString("00").ToString
                    ix = Integer.Parse(HCD)
                    wkstring = wkstring & ix.ToString("000").ToString
                    '32ｽﾍﾟｰｽ----未定（予備）
                    wkstring = wkstring & "B "
                    '15ｺｰﾄﾞ----07（厚生労働省）
                    wkstring = wkstring & "07"
                    '16ｺｰﾄﾞ----2(年報)
                    wkstring = wkstring & "2"
                    '17ｺｰﾄﾞ----作成年月日
                    ld = Date.Today
                    ' The creation date is the day the method runs, in yyMMdd form, so running it
                    ' again on another day changes the record.
                    wkstring = wkstring & ld.ToString("yyMMdd").ToString
                    '17ｽﾍﾟｰｽ----0000
                    wkstring = wkstring & "0000"
                    '21ｺｰﾄﾞ----報告書コード
                    wkstring = wkstring & IIf((reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString())

                    ' These three literals add 34 blanks, 13 + 13 + 8, before the numeric fields.
                    wkstring = wkstring & "             "
                    wkstring = wkstring & "             "
                    wkstring = wkstring & "        "
                    '----------------------------------------------------------------------------

                    wkstring = wkstring & IIf(reader("tb1_N0B091") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B091"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B091"))).ToString("000000000000")))
                    ' Each count is written as a sign character followed by 12 digits of its
                    ' absolute value, which gives 13 characters: 42 becomes "0000000000042" and
                    ' -42 becomes "-000000000042".
                    wkstring = wkstring & IIf(reader("tb1_N0B092") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B092"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B092"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B093") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B093"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B093"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B094") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B094"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B094"))).ToString("000000000000")))
                    ' Here a non-negative value is formatted straight to 13 digits rather than "0"
                    ' plus 12, so the width still matches the other fields: 42 gives
                    ' "0000000000042".
                    wkstring = wkstring & IIf(reader("tb1_N0B095") >= 0, (Math.Abs(Decimal.Parse(reader("tb1_N0B095"))).ToString("0000000000000").ToString), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B095"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B096") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B096"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B096"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B097") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B097"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B097"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B098") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B098"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B098"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B099") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B099"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B099"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B100") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B100"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B100"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B1012") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B1012"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B1012"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B102") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B102"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B102"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B103") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B103"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B103"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B104") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B104"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B104"))).ToString("000000000000")))
                    wkstring = wkstring & IIf(reader("tb1_N0B105") >= 0, "0" & (Math.Abs(Decimal.Parse(reader("tb1_N0B105"))).ToString("000000000000")), "-" & (Math.Abs(Decimal.Parse(reader("tb1_N0B105"))).ToString("000000000000")))
                    ' When TUKI was null, tuki still holds the default value, and keys1 falls back
                    ' to the year of NENDO.
                    If CDate(tuki) = #12:00:00 AM# Then
                        keys1(DCNT) = CStr(rtuki.ToString("yyyy"))
                    Else
                        keys1(DCNT) = CStr(tuki.ToString("yyyy"))
                    End If

                    '  8.  保険者集計区分
                    keys2(DCNT) = CStr(IIf(reader("tb1_HCD") = 0, "121", IIf(reader("tb1_HCD") = 999, "122", IIf(reader("tb1_HCD") = 888, "123", "221"))))
                    '  9.  都道府県番号
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    '10.  保険者番号
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    ' 11.  システム区分
                    keys5(DCNT) = "07"
                    ' The record is stored last, so a row that throws partway leaves ary at this
                    ' index empty even though DCNT has already advanced.
                    ary(DCNT) = wkstring


                End While
            End If

            '--------------------------------------------------------------------------------

        Catch ex As Exception

            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNBOS07 " & ex.Message, ex)

        Finally

            If reader IsNot Nothing Then reader.Dispose()

        End Try

        DNBOS07 = True 'サブルーチン終了

    End Function

    ''' <summary>
    ''' Doubles each single quote so that a year value stays inside its SQL string literal: "20'1"
    ''' becomes "20''1". Nothing gives an empty string.
    ''' </summary>
    Private Shared Function QuoteText(value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
    '
End Class
End Namespace
