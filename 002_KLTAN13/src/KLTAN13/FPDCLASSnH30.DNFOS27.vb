' Builds fixed-width export records from yearly rows of NENF0 joined with NENF02, for a range of
' years and one prefecture, and optionally one insurer. Each matching row becomes one text record
' plus five key strings. These are appended to the class-level arrays ary and keys0–keys5, which
' grow in step with the shared counter DCNT. Calling the method again keeps appending after the
' existing entries, so DCNT and the arrays must be in a consistent state beforehand. The caller
' reads them afterwards.
Imports System.Web
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "DNFOSデータ作成 27"
    ''' <summary>
    ''' The year bounds are compared as quoted strings in BETWEEN. The prefecture number, and the
    ''' insurer number when given, must parse as Integer. That parse runs before the Try block, so
    ''' bad input raises a plain FormatException without the method-name prefix. An empty insurer
    ''' number selects every insurer in the prefecture.
    ''' </summary>
    Function DNFOS27(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                         ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try block so that the Finally block can dispose the reader even
        ' when the query or a row fails.
        Dim dr_NENF0 As OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim str As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0F391 as tb1_N0F391"
        sql &= ",tb1.N0F392 as tb1_N0F392"
        sql &= ",tb1.N0F39301 as tb1_N0F39301"
        sql &= ",tb1.N0F39302 as tb1_N0F39302"
        sql &= ",tb1.N0F39303 as tb1_N0F39303"
        sql &= ",tb1.N0F39601 as tb1_N0F39601"
        sql &= ",tb1.N0F39602 as tb1_N0F39602"
        sql &= ",tb1.N0F39603 as tb1_N0F39603"
        sql &= ",tb1.N0F39901 as tb1_N0F39901"
        sql &= ",tb1.N0F39902 as tb1_N0F39902"
        sql &= ",tb1.N0F39903 as tb1_N0F39903"
        sql &= ",tb2.N0F402 as tb2_N0F402"
        sql &= ",tb2.N0F403 as tb2_N0F403"
        sql &= ",tb2.N0F404 as tb2_N0F404"
        sql &= ",tb2.N0F405 as tb2_N0F405"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENF0 as tb1 "
        sql &= " inner join NENF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' Both branches apply the same filters: the insurer must exist in 保険者マスタ, 報告マスタ.N_FPD must
        ' be 1, and HCD values 901 to 914 are excluded. Single quotes in the year text are
        ' doubled, so an input of 2019 and 2021 yields "between '2019' and '2021'".
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is embedded as a parsed integer, so an input of "007" becomes
            ' HCD=7.
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The Catch block rethrows, so a failure reaches the caller as an exception rather than as
        ' a False result.
        DNFOS27 = False


        Try
            dr_NENF0 = db.ExecuteSql2(sql, -1)

            ' With no rows, the arrays and DCNT are left untouched and the method still returns
            ' True.
            If dr_NENF0.HasRows Then

                Do Until dr_NENF0.Read() = False

                    ' New Date() is DateTime.MinValue, shown in VB as #12:00:00 AM#. It is kept
                    ' when TUKI is null, and the key-year choice further down tests for that
                    ' value.
                    Dim wukagen As Date = New Date()

                    If IsDBNull(dr_NENF0.Item("tb1_TUKI")) = False Then
                        wukagen = dr_NENF0.Item("tb1_TUKI")
                    End If

                    ' NENDO must convert implicitly to Date. It supplies the key year when TUKI is
                    ' missing.
                    Dim wnendo As Date = dr_NENF0.Item("tb1_NENDO")

                    Dim CHKOLDHCD As String = ""
                    Dim CHKOLDHCD1 As String = ""

                    ' Refer returns the insurer's OLDHCD as text, and "0" is treated as no old
                    ' number. CHKOLDHCD1 then uses the old number if one exists, otherwise the
                    ' current HCD. For example, OLDHCD "0" with HCD 123 gives "123", while OLDHCD
                    ' "45" gives "45", which is later padded to "045".
                    CHKOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr_NENF0.Item("tb1_TCD") & " and " & "HCD=" & dr_NENF0.Item("tb1_HCD"))

                    If CHKOLDHCD = "0" Then
                        CHKOLDHCD = ""
                    End If

                    CHKOLDHCD1 = IIf(CHKOLDHCD <> "", CHKOLDHCD, dr_NENF0.Item("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized. The new row is therefore
                    ' written at index DCNT, so starting from 0 the first record lands at index 1.
                    DCNT = DCNT + 1

                    ' Each array grows by one slot per row and keeps its earlier entries, so all
                    ' seven arrays stay the same length. keys0 is resized here but never assigned
                    ' by this method.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '表題レコード
                    str = ""
                    '年号(1)
                    str &= GetWareki(dr_NENF0.Item("tb1_NENDO")).Substring(5, 2)
                    '事業所番号(10)
                    str &= "0000"
                    '都道府県番号(2)
                    str &= Integer.Parse(dr_NENF0.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号(3)
                    str &= Integer.Parse(CHKOLDHCD1).ToString("000").ToString

                    'ﾌｧｲﾙヘッダーレコード"F "(2)
                    str &= "F "
                    '表彰様式番号(2)
                    str &= "27"
                    '客体種別(1)
                    str &= "2"
                    '調査年月日(6)
                    str &= DateTime.Today.ToString("yyMMdd").ToString
                    'タイムスタンプ(4)
                    str &= "0000"

                    'データ項目レコード
                    '区分(1)
                    str &= IIf(dr_NENF0.Item("tb1_HCD") = 0 Or dr_NENF0.Item("tb1_HCD") = 888 Or dr_NENF0.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr_NENF0.Item("tb1_TCD") & " And " & "HCD" & "=" & dr_NENF0.Item("tb1_HCD")) + 0).ToString("0").ToString)

                    '対象者数
                    str &= Space(13)  '保全用
                    '受診者数
                    str &= Space(13)  '保全用
                    '支払件数 
                    str &= Space(8)   '保全用

                    'CD301：（項16） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F391") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F391") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F391") + 0)).ToString("000000000000"))
                    'CD302：（項17） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F392") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F392") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F392") + 0)).ToString("000000000000"))
                    'CD30301：（項18） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39301") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39301") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39301") + 0)).ToString("000000000000"))
                    'CD30302：（項19） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39302") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39302") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39302") + 0)).ToString("000000000000"))
                    'CD30303：（項20） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39303") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39303") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39303") + 0)).ToString("000000000000"))
                    'CD306：（項21） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39601") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39601") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39601") + 0)).ToString("000000000000"))
                    'CD30602：（項22） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39602") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39602") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39602") + 0)).ToString("000000000000"))
                    'CD30603：（項23） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39603") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39603") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39603") + 0)).ToString("000000000000"))
                    'CD309：（項24） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39901") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39901") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39901") + 0)).ToString("000000000000"))

                    'CD30902：（項25） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39902") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39902") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39902") + 0)).ToString("000000000000"))
                    'CD30903：（項26） 
                    str &= IIf((dr_NENF0.Item("tb1_N0F39903") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39903") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb1_N0F39903") + 0)).ToString("000000000000"))

                    'CD402：（項27） 
                    str &= IIf((dr_NENF0.Item("tb2_N0F402") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F402") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F402") + 0)).ToString("000000000000"))
                    'CD403：（項28） 
                    str &= IIf((dr_NENF0.Item("tb2_N0F403") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F403") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F403") + 0)).ToString("000000000000"))
                    'CD404：（項29） 
                    str &= IIf((dr_NENF0.Item("tb2_N0F404") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F404") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F404") + 0)).ToString("000000000000"))
                    'CD405：（項30） 
                    str &= IIf((dr_NENF0.Item("tb2_N0F405") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F405") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr_NENF0.Item("tb2_N0F405") + 0)).ToString("000000000000"))

                    ' The key year comes from TUKI when it was present, and otherwise from NENDO.
                    If wukagen = #12:00:00 AM# Then
                        keys1(DCNT) = wnendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wukagen.ToString("yyyy")
                    End If
                    ' These are the same three special HCD values that force the division digit to
                    ' "0" in the record. HCD 0 maps to "161", 999 to "162", 888 to "163", and any
                    ' other insurer to "261".
                    keys2(DCNT) = IIf(dr_NENF0.Item("tb1_HCD") = 0, "161", _
                                      IIf(dr_NENF0.Item("tb1_HCD") = 999, "162", _
                                          IIf(dr_NENF0.Item("tb1_HCD") = 888, "163", "261")))
                    ' keys3 and keys4 repeat the zero-padded prefecture and insurer segments of
                    ' the record header. For example, TCD 5 gives "05", and insurer 45 gives
                    ' "045".
                    keys3(DCNT) = Integer.Parse(dr_NENF0.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(CHKOLDHCD1).ToString("000").ToString
                    keys5(DCNT) = "27"

                    ' The record is built as follows. It starts with two characters from GetWareki
                    ' at offset 5, then "0000", the 2-digit prefecture, the 3-digit insurer (old
                    ' number if any), "F ", "27", "2", today's date as yyMMdd, and "0000". Next
                    ' come one division digit and 34 spaces, then 15 numeric fields of 13
                    ' characters each. Each numeric field is a sign character ("0" or "-")
                    ' followed by the 12-digit absolute value, so -1234 becomes "-000000001234"
                    ' and 56 becomes "0000000000056". Because today's date is embedded, the same
                    ' data exported on different days yields different records.
                    ary(DCNT) = str

                Loop

            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New Exception("DNFOS27 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released once it has been
            ' opened.
            If dr_NENF0 IsNot Nothing Then
                dr_NENF0.Dispose()
            End If
        End Try

        ' Reached only after every row has been appended without error.
        DNFOS27 = True

    End Function
#End Region

End Class
End Namespace
