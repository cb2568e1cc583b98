' Builds fixed-width records for the FPD link file from yearly income rows in NENB0, and appends
' each record with its sort keys to arrays held by the class. DNBOS03 selects rows for a year
' range and a prefecture, and optionally one insurer. It keeps only insurers that exist in 保険者マスタ,
' have N_FPD=1 in 報告マスタ, and are outside codes 901 to 914. Each row gets its output insurer code
' from OLDHCD, then a header, a DIV value and signed amount fields, and is stored at the
' incremented DCNT. DCNT and the arrays are not reset here, so successive calls accumulate
' records. Option Strict Off allows the late-bound comparisons on reader values below.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' fpd連携ファイル作成(NBOS03) 　→【平成30年仕様】
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>

    Function DNBOS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        ' The reader is declared outside the Try so that the Finally block can dispose it whether
        ' the query succeeds or fails.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Dim retDb As Boolean = False
        Dim sAllData As String = ""

        Dim workHCD As String

        Dim iwDBL As Double

        ' Holds the row's NENDO as a date. Its yyyyMMdd form is compared as a string against
        ' cut-off dates to decide whether an amount field is filled.
        Dim iwNENDO As System.DateTime
        ' Holds the row's TUKI. DateTime(0) marks it as absent, and keys1 then falls back to the
        ' NENDO year.
        Dim 確定年度 As System.DateTime

        SQLstr = "select "
        SQLstr &= " tb1.NENDO as tb1_NENDO"
        SQLstr &= ",tb1.TCD as tb1_TCD"
        SQLstr &= ",tb1.HCD as tb1_HCD"
        '一般会計繰入金　収入済額
        SQLstr &= ",tb1.NYB3_1 as tb1_NYB3_1"
        '一般会計繰入金　収入済額（子ども医療分）
        SQLstr &= ",tb1.NYB3_2 as tb1_NYB3_2"
        '繰越金
        SQLstr &= ",tb1.N0B031 as tb1_N0B031"
        '諸収入
        SQLstr &= ",tb1.N0B032 as tb1_N0B032"
        '国庫補助金
        SQLstr &= ",tb1.N0B033 as tb1_N0B033"
        '国保連合会特別調整交付金
        SQLstr &= ",tb1.N0B034 as tb1_N0B034"
        '県補助金
        SQLstr &= ",tb1.N0B035 as tb1_N0B035"
        '保険財政共同安定化事業負担金交付金
        SQLstr &= ",tb1.N0B036 as tb1_N0B036"
        '退職被保険者等医療給付費交付金
        SQLstr &= ",tb1.N0B037 as tb1_N0B037"
        '保険財政共同安定化事業拠出金交付金
        SQLstr &= ",tb1.N0B038 as tb1_N0B038"
        '退職被保険者等医療給付費拠出金交付金
        SQLstr &= ",tb1.N0B039 as tb1_N0B039"
        '共同事業交付金
        SQLstr &= ",tb1.N0B040 as tb1_N0B040"
        'その他
        SQLstr &= ",tb1.N0B041 as tb1_N0B041"
        'その他（災害臨時特例補助金）
        SQLstr &= ",tb1.N0B042 as tb1_N0B042"
        'その他（保健事業費等国庫補助金）
        SQLstr &= ",tb1.N0B043 as tb1_N0B043"
        '保険料等交付金
        SQLstr &= ",tb1.N0B045 as tb1_N0B045"

        SQLstr &= ",tb1.TUKI As tb1_TUKI"

        SQLstr &= " from NENB0 as tb1 "

        '指定の都道府県コード、保険者コード範囲 基本マスタを総て取得
        SQLstr &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString)
        ' With no insurer code, every insurer of the prefecture is selected. Otherwise only the
        ' one HCD, again passed through Val, is selected.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLstr &= ""
        Else
            SQLstr &= "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString)
        End If
        ' Rows are kept only if a matching insurer master row exists for the same TCD and HCD.
        SQLstr &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
        ' A scalar subquery requires the report master flag N_FPD for this insurer to equal 1.
        SQLstr &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        ' Insurer codes 901 through 914 are always excluded from the output.
        SQLstr &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLstr &= ""
        Else
            SQLstr &= " "
        End If

        retDb = False

        Try

            dr = db.ExecuteSql2(SQLstr, -1)

            ' With no matching rows nothing is appended and DCNT stays unchanged, yet the method
            ' still returns True.
            If dr.HasRows Then
                While dr.Read
                    確定年度 = New System.DateTime(0)
                    ' A null TUKI leaves the DateTime(0) sentinel in place.
                    If IsDBNull(dr("tb1_TUKI")) Then
                    Else
                        確定年度 = dr("tb1_TUKI")
                    End If
                    iwNENDO = dr("tb1_NENDO")

                    ' Looks up the insurer's old code. A result of "0" is treated the same as no
                    ' old code.
                    workHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If workHCD = "0" Then
                        workHCD = ""
                    End If

                    ' IIf keeps a non-blank OLDHCD. Otherwise it uses the row's own HCD, so the
                    ' output code can differ from the HCD used in the lookups.
                    workHCD = IIf(workHCD <> "", workHCD, dr("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so the new record sits at
                    ' index DCNT and ary(DCNT) pairs with keys1(DCNT) through keys5(DCNT).
                    DCNT += 1

                    ' ReDim Preserve reallocates and copies each array on every row. All of them
                    ' keep the same upper bound, DCNT.
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Cleared for each row because the record is built by appending fixed-width
                    ' fields in output order.
                    sAllData = ""


                    'データ年度(半角6)
                    sAllData &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                    'データ年月(半角4)
                    sAllData &= "0000"

                    '都道府県コード(半角2)
                    sAllData &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者コード(半角3)
                    sAllData &= Integer.Parse(workHCD).ToString("000").ToString

                    'データ区分(半角3)
                    sAllData &= "B "
                    ' The "03" segment matches the keys5 value set for every record at the end of
                    ' the loop.
                    sAllData &= "03"
                    sAllData &= "2"

                    'データ作成日(半角8) 
                    sAllData &= Date.Today.ToString("yyMMdd").ToString
                    'データ作成時刻(半角4) ※20120717追加
                    sAllData &= "0000"


                    '積立金積立金繰入金　(半角12)
                    Dim bb As Boolean
                    ' HCD values 0, 888 and 999 get "0" in the DIV field instead of the looked-up
                    ' value.
                    bb = ((dr("tb1_HCD") = 0) Or (dr("tb1_HCD") = 888) Or (dr("tb1_HCD") = 999))
                    Dim bbs As String = "0"
                    ' Adding 0 coerces the late-bound lookup result to a number. A non-numeric
                    ' result would throw and be rethrown with the DNBOS03 prefix.
                    iwDBL = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    ' Each amount field after this one is written as a sign character plus 12
                    ' zero-padded digits of the absolute value. For example, 1234 becomes
                    ' 0000000001234 and -1234 becomes -000000001234. Date-gated fields compare
                    ' yyyyMMdd strings, so NENDO 2018-04-01 gives 20180401, which is greater than
                    ' 20170101, and those fields get blanks or zeros instead.
                    sAllData &= IIf(bb = True, bbs, iwDBL.ToString("0").ToString)

                    '一般会計繰入金　収入済額(一般分)(半角12)
                    sAllData &= If(iwNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_NYB3_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB3_1"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB3_1"))).ToString("000000000000")), "             ")

                    '一般会計繰入金　収入済額　(子ども医療分)(半角12)
                    sAllData &= If(iwNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_NYB3_2") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB3_2"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB3_2"))).ToString("000000000000")), "             ")

                    '空白(半角8)
                    sAllData &= "        "

                    '繰越金(半角13)
                    sAllData &= If(iwNENDO.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0B031") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B031"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B031"))).ToString("000000000000")), "0000000000000")

                    '諸収入(半角12)
                    sAllData &= IIf(dr("tb1_N0B032") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B032"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B032"))).ToString("000000000000"))

                    '国庫補助金(半角12) (平成30年仕様 【国庫補助金を国庫支出金返納の箇所にセット】
                    sAllData &= IIf(dr("tb1_N0B033") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B033"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B033"))).ToString("000000000000"))

                    '国保連合会特別調整交付金(半角12)
                    sAllData &= IIf(dr("tb1_N0B034") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B034"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B034"))).ToString("000000000000"))

                    '県補助金(半角12)
                    sAllData &= IIf(dr("tb1_N0B035") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B035"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B035"))).ToString("000000000000"))

                    '保険財政共同安定化事業負担金交付金(半角12)
                    sAllData &= IIf(dr("tb1_N0B036") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B036"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B036"))).ToString("000000000000"))

                    '退職被保険者等医療給付費交付金(半角12) (平成30年仕様 【退職被保険者等医療給付費負担金交付金を国保財政共同安定化事業負担金交付金の箇所にセット】)
                    sAllData &= IIf(dr("tb1_N0B037") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B037"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B037"))).ToString("000000000000"))

                    '保険財政共同安定化事業拠出金交付金(半角12)
                    sAllData &= IIf(dr("tb1_N0B038") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B038"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B038"))).ToString("000000000000"))

                    '退職被保険者等医療給付費拠出金交付金(半角12)
                    sAllData &= IIf(dr("tb1_N0B039") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B039"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B039"))).ToString("000000000000"))

                    '共同事業交付金(半角13)
                    sAllData &= IIf(dr("tb1_N0B040") >= 0, Math.Abs(Decimal.Parse(dr("tb1_N0B040"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B040"))).ToString("000000000000"))

                    '保険者交付金(半角12)
                    sAllData &= IIf(dr("tb1_N0B041") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B041"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B041"))).ToString("000000000000"))

                    '災害臨時特例補助金(半角12)
                    sAllData &= IIf(dr("tb1_N0B042") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B042"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B042"))).ToString("000000000000"))

                    '保険財政共同安定化事業保健事業費等国庫補助金(半角12)
                    sAllData &= IIf(dr("tb1_N0B043") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B043"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B043"))).ToString("000000000000"))

                    '退職被保険者等医療給付費国庫負担金(半角13) 追加 20170524
                    sAllData &= "0000000000000"

                    '保険料等交付金(半角13)
                    sAllData &= If(iwNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B045") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B045"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B045"))).ToString("000000000000")), "0000000000000")

                    ' Without a TUKI date the sort key year comes from NENDO. Otherwise it comes
                    ' from TUKI.
                    If 確定年度 = New System.DateTime(0) Then
                        keys1(DCNT) = iwNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = 確定年度.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "121", 999 to "122", 888 to "123" and every other insurer to
                    ' "221". These values feed the record's sort keys.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    ' The prefecture and insurer keys use the same two- and three-digit padding as
                    ' the record header, so keys and record text agree. Insurer 5 becomes "005".
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse on workHCD throws for a non-numeric OLDHCD. The exception is
                    ' caught below and rethrown with context.
                    keys4(DCNT) = Integer.Parse(workHCD).ToString("000").ToString
                    keys5(DCNT) = "03"
                    ' The finished record is stored only after all of its keys are set.
                    ary(DCNT) = sAllData
                End While
            End If

        Catch ex As Exception

            ' Wraps any failure with the method name and keeps the original exception as the inner
            ' exception. Records already appended for earlier rows stay in the arrays.
            Throw New Exception("DNBOS03 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure. It is skipped only if execution
            ' failed before a reader was assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' The method reaches this line only when no exception occurred, so its result is True
        ' whether zero or many records were added.
        retDb = True
        Return retDb
    End Function


End Class
End Namespace
