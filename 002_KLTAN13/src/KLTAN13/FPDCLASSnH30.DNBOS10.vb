' Builds fixed-width text records for statistical form B10 (medical cost status per prefecture)
' from rows of NENB0. DNBOS10 reads the rows for a fiscal-year range and one prefecture, or for
' one insurer when an insurer code is given, and turns each row into one record string. Each
' record goes into the array ary at index DCNT, and matching key values go into keys1 to keys5 at
' the same index, so the arrays stay parallel and keep entries from earlier calls. For each row,
' Refer supplies the old insurer code and the insurer division from the insurer master, and
' GetWareki supplies the era year. The method returns True once every row is stored and throws
' when any step fails.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Namespace KLTAN13
     Partial Public Class FPDCLASSnH30

#Region "宣言"

#End Region

#Region "FPD作成-様式B10"
        ''' <summary>
        ''' 医療費の状況（都道府県）
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DNBOS10(ByVal g開始年度 As String,
                                ByVal g終了年度 As String,
                                ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                                ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            ' The function result starts as False and is set to True only at the end; any failure
            ' inside the Try is rethrown rather than returned as False.
            DNBOS10 = False

            ' The reader stays Nothing until the query runs, so the Finally block can tell whether
            ' there is anything to dispose.
            Dim DR As OdbcDataReader = Nothing

            Dim SQLSTR As String = ""
            Dim IO_STR As String = ""

            '　データー取得
            SQLSTR = "select "
            ' Every column gets an tb1_ alias, and the loop below reads columns only by these
            ' aliases, so renaming one here means renaming its reads too.
            SQLSTR &= " tb1.NENDO as tb1_NENDO"
            SQLSTR &= ",tb1.TCD as tb1_TCD"
            SQLSTR &= ",tb1.HCD as tb1_HCD"
            SQLSTR &= ",tb1.N0B136 as tb1_N0B136"
            SQLSTR &= ",tb1.N0B137 as tb1_N0B137"
            SQLSTR &= ",tb1.N0B138 as tb1_N0B138"
            SQLSTR &= ",tb1.N0B139 as tb1_N0B139"
            SQLSTR &= ",tb1.N0B140 as tb1_N0B140"
            SQLSTR &= ",tb1.N0B141 as tb1_N0B141"
            SQLSTR &= ",tb1.N0B142 as tb1_N0B142"
            SQLSTR &= ",tb1.N0B143 as tb1_N0B143"
            SQLSTR &= ",tb1.N0B144 as tb1_N0B144"
            SQLSTR &= ",tb1.N0B145 as tb1_N0B145"
            SQLSTR &= ",tb1.N0B146 as tb1_N0B146"
            SQLSTR &= ",tb1.N0B147 as tb1_N0B147"
            SQLSTR &= ",tb1.N0B148 as tb1_N0B148"
            SQLSTR &= ",tb1.TUKI As tb1_TUKI"
            SQLSTR &= " from NENB0 as tb1 "
            ' With an empty insurer code, every insurer in the prefecture is selected; otherwise
            ' only the one insurer is selected. Both branches keep an insurer only if it exists in
            ' 保険者マスタ for the same prefecture and has N_FPD = 1 in 報告マスタ, and both exclude HCD 901
            ' to 914.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                ' Single quotes in the year strings are doubled so they stay inside the SQL
                ' literals. The prefecture code goes through Integer.Parse, so "01" becomes 1. A
                ' non-numeric code throws before the Try, so that error does not get the "DNBOS10"
                ' prefix.
                SQLSTR &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                                      "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                      " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                                      " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            Else
                ' The insurer code is parsed to an integer in the same way as the prefecture code,
                ' so "005" is matched as 5 and non-numeric input throws before the query runs.
                SQLSTR &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                                      "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                                      "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                      " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                                      " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If

            ' Only the query and the row loop are inside the Try, so only their errors are wrapped
            ' and only the reader is cleaned up here.
            Try
                DR = db.ExecuteSql2(SQLSTR, -1)

                ' With no matching rows, nothing is appended, DCNT is unchanged and the method
                ' still returns True.
                If DR.HasRows Then

                    '　ＤＢ→データー保存（ワーク）
                    Do Until DR.Read = False
                        ' New Date(0) is 0001-01-01 at midnight, which is the same value as the
                        ' #12:00:00 AM# literal tested further down. A NULL TUKI therefore keeps
                        ' this default, and the year key then comes from NENDO.
                        Dim TUKI As New Date(0) '保険者マスタの実施開始月
                        If Not IsDBNull(DR("tb1_TUKI")) Then
                            TUKI = DR("tb1_TUKI")
                        End If
                        ' NENDO is read as a Date. It is used both for the year key and for the
                        ' date-gated amount fields.
                        Dim NENDO As Date = DR("tb1_NENDO")

                        '新保険者番号
                        Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))

                        ' An OLDHCD of "0" is treated the same as no old code.
                        If OLDHCD = "0" Then OLDHCD = ""

                        ' The old insurer code, when present, replaces the current one in the
                        ' record and in keys4, so a renumbered insurer keeps reporting under its
                        ' earlier number.
                        Dim INI_HCD As String = IIf(OLDHCD <> "", OLDHCD, DR("tb1_HCD"))

                        ' DCNT is incremented before the arrays are grown, so this row's slot is
                        ' the new upper bound. Each ReDim Preserve keeps all earlier entries and
                        ' keeps all seven arrays the same length.
                        DCNT = DCNT + 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        ' IO_STR is cleared for each row. Fields are then appended strictly in
                        ' record order, so inserting or reordering a field shifts every later
                        ' column.
                        IO_STR = ""

                        '１．年度次                                         ５Ｃ   00万　　 2010年度  10年度
                        IO_STR = IO_STR & GetWareki(DR("tb1_NENDO")).Substring(5, 2)

                        '２．都道府県番号                                   ６Ｃ　　　（後３ケタを使う）
                        IO_STR = IO_STR & "0000"
                        ' The prefecture field is six characters: "0000" plus the code padded to
                        ' two digits. For example, TCD 13 gives "000013".
                        IO_STR = IO_STR & Integer.Parse(DR("tb1_TCD")).ToString("00").ToString

                        '３．保険者番号                                     ７Ｃ　　　保険者マスタ
                        IO_STR = IO_STR & Integer.Parse(INI_HCD).ToString("000").ToString

                        '４．対象ファイル区分                               ２Ｃ　　　「B 」
                        IO_STR = IO_STR & "B "

                        '５．統計票様式番号                                 ３Ｃ　　　10
                        IO_STR = IO_STR & "10"

                        '６．電算処理番号                                   ３Ｃ　　　2
                        IO_STR = IO_STR & "2"

                        '７．データー基準日                                 ６Ｙ　　　YYMMDD
                        IO_STR = IO_STR & Date.Today.ToString("yyMMdd").ToString

                        '８．２バイト空白                                   ４Ｃ　　　全半角スペース

                        IO_STR = IO_STR & "0000"

                        '保険者区分（保険者マスタ）
                        Dim vDiv As Boolean = (DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999)
                        ' HCD 0, 888 and 999 get division "0"; any other insurer gets DIV from the
                        ' insurer master, made numeric by adding 0 and written without decimals.
                        ' IIf evaluates both branches, so the DIV lookup and its conversion run,
                        ' and can throw, even for 0, 888 and 999.
                        IO_STR = IO_STR & IIf(vDiv, "0", (Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD")) + 0).ToString("0").ToString)

                        ' These three literals add 34 spaces of filler: 13, 13 and 8.
                        IO_STR = IO_STR & "             "
                        IO_STR = IO_STR & "             "
                        IO_STR = IO_STR & "        "

                        '  ９．総数                                           １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                合計＝(一般 + 高齢者 + 退職者 + 居宅サービス)        
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）計

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        '１０．一般                                         １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B136 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）計

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v1 As Boolean = (DR("tb1_N0B136") >= 0)
                        ' Each amount field is 13 characters: a sign character ("0" for zero or
                        ' positive, "-" for negative) followed by the absolute value padded to 12
                        ' digits. For example, -1234 becomes "-000000001234" and 5678 becomes
                        ' "0000000005678". An absolute value of 10^12 or more writes more digits
                        ' and widens the record. A NULL column throws in Decimal.Parse.
                        Dim v2 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B136")))).ToString("000000000000")
                        Dim v3 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B136")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v1, v2, v3)

                        '１１．高齢者                                       １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B137 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）計

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v4 As Boolean = (DR("tb1_N0B137") >= 0)
                        ' This field is built with the same sign-plus-12-digit layout, from
                        ' N0B137.
                        Dim v5 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B137")))).ToString("000000000000")
                        Dim v6 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B137")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v4, v5, v6)

                        '１２．退職者                                       １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B138 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）計

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v7 As Boolean = (DR("tb1_N0B138") >= 0)
                        ' This field is built with the same layout, from N0B138.
                        Dim v8 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B138")))).ToString("000000000000")
                        Dim v9 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B138")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v7, v8, v9)


                        '１３．居宅サービス                                 １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B139 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）計

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v10 As Boolean = (DR("tb1_N0B139") >= 0)
                        ' This field is built with the same layout, from N0B139.
                        Dim v11 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B139")))).ToString("000000000000")
                        Dim v12 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B139")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v10, v11, v12)

                        '１４．居宅サービス（訪問看護療養費）               １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B140 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_訪問看護療養費

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v13 As Boolean = (DR("tb1_N0B140") >= 0)
                        ' This field is built with the same layout, from N0B140.
                        Dim v14 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B140")))).ToString("000000000000")
                        Dim v15 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B140")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v13, v14, v15)

                        '１５．出産育児一時金等                             １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B141 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_出産育児一時金等

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v16 As Boolean = (DR("tb1_N0B141") >= 0)
                        ' This field is built with the same layout, from N0B141.
                        Dim v17 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B141")))).ToString("000000000000")
                        Dim v18 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B141")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v16, v17, v18)

                        '１６．葬祭費                                       １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        ' 　　　　　　　計算式     
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B142 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_葬祭費

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v19 As Boolean = (DR("tb1_N0B142") >= 0)
                        ' This field is built with the same layout, from N0B142.
                        Dim v20 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B142")))).ToString("000000000000")
                        Dim v21 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B142")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v19, v20, v21)

                        '１７．医療分                                       １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B143 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_医療分

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v22 As Boolean = (DR("tb1_N0B143") >= 0)
                        ' This field is built with the same layout, from N0B143.
                        Dim v23 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B143")))).ToString("000000000000")
                        Dim v24 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B143")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v22, v23, v24)

                        '１８．後期高齢者支援金分（平成２９年以降）         １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B144 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_後期高齢者支援金分（平成２９年以降）

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v25 As Boolean = (NENDO.ToString("yyyyMMdd") >= "20170101") '平成２９年以降 
                        ' NENDO is compared as a yyyyMMdd string. Because both sides are
                        ' fixed-width digits, string order matches date order. For example,
                        ' 2016-04-01 gives "20160401", which is less than "20170101", so the field
                        ' is written as 13 zeros.
                        Dim v26 As Boolean = (DR("tb1_N0B144") >= 0)
                        Dim v27 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B144")))).ToString("000000000000")
                        Dim v28 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B144")))).ToString("000000000000")
                        ' The nested IIf writes the signed amount only when the year gate holds.
                        ' The column is still parsed before the test, so a NULL value throws even
                        ' for gated-out years.
                        IO_STR = IO_STR & IIf(v25, IIf(v26, v27, v28), "0000000000000")

                        '１９．前期高齢者納付金等分（平成２５年以降）         １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式 
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B145 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_前期高齢者納付金等分（平成２５年以降）

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v191 As Boolean = (NENDO.ToString("yyyyMMdd") >= "20130101") '平成２５年以降
                        ' The same year gating applies, with a cutoff of 2013-01-01 for N0B145.
                        Dim v192 As Boolean = (DR("tb1_N0B145") >= 0)
                        Dim v193 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B145")))).ToString("000000000000")
                        Dim v194 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B145")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v191, IIf(v192, v193, v194), "0000000000000")

                        '２０．老人保健医療費拠出金分（平成２０年以降）       １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        ' 　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B146 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_老人保健医療費拠出金分（平成２０年以降）

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v29 As Boolean = (NENDO.ToString("yyyyMMdd") >= "20080101") '平成２０年以降
                        ' The same year gating applies, with a cutoff of 2008-01-01 for N0B146.
                        Dim v30 As Boolean = (DR("tb1_N0B146") >= 0)
                        Dim v31 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B146")))).ToString("000000000000")
                        Dim v32 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B146")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v29, IIf(v30, v31, v32), "0000000000000")

                        '２１．介護納付金（平成１２年以降）           １３Ｎ　　右詰・先行０
                        '                                                                （-999,999,999,999～999,999,999,999）
                        '  　　　　　　　計算式
                        '                （都道府県・市町村）              ※市町村は00日のデーターを含む
                        '                　　⇒　N0B147 合計
                        '                関連ページ：医療費の状況
                        '                項目　 　：(1)当年度の実績：（A）_内訳_介護納付金（平成１２年以降）

                        '     ・データーは千円単位
                        '     ・末尾が ５００ 以上はあげる、４９９以下はさげる

                        Dim v33 As Boolean = (NENDO.ToString("yyyyMMdd") >= "20000101") '平成１２年以降
                        ' The same year gating applies, with a cutoff of 2000-01-01 for N0B147.
                        Dim v34 As Boolean = (DR("tb1_N0B147") >= 0)
                        Dim v35 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B147")))).ToString("000000000000")
                        Dim v36 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B147")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v33, IIf(v34, v35, v36), "0000000000000")

                        '２２．令和元年度の新型コロナウイルス感染症に伴う
                        '      医療費の減少による納付金減額分　　　　　　　 １３Ｎ　　右詰・先行０
                        '                                              （-999,999,999,999～999,999,999,999）
                        '①	KLGOH04~40の出力処理において、減額ありの場合、N0B148に保険料他（介護分を除く）と加入者数の全てを足した金額が入ります。
                        '	A）のKLGOHxxは対象外です。

                        Dim v37 As Boolean = (DR("tb1_N0B148") >= 0)
                        ' N0B148 has no year gate, so it is written for every row, using the same
                        ' signed layout as the other amounts.
                        Dim v38 As String = "0" & CDec(Abs(Decimal.Parse(DR("tb1_N0B148")))).ToString("000000000000")
                        Dim v39 As String = "-" & CDec(Abs(Decimal.Parse(DR("tb1_N0B148")))).ToString("000000000000")
                        IO_STR = IO_STR & IIf(v37, v38, v39)

                        '２３．予備                                         １３Ｃ　　「0000000000000」
                        '２４．予備                                         １３Ｃ　　「0000000000000」

                        IO_STR = IO_STR & "0000000000000"
                        ' These two reserved fields complete the record. If every field is at its
                        ' nominal width (2 + 6 + 3 + 2 + 2 + 1 + 6 + 4 + 1 + 34 filler + 13 × 13
                        ' amounts + 2 × 13 reserved), each record is 256 characters.
                        IO_STR = IO_STR & "0000000000000"

                        ' The year key uses the start month from TUKI when it is present, and
                        ' falls back to the fiscal-year date when TUKI was NULL and kept the
                        ' Date(0) default.
                        If TUKI = #12:00:00 AM# Then
                            ' Only the four-digit year is kept, for example "2019".
                            keys1(DCNT) = NENDO.ToString("yyyy")
                        Else
                            keys1(DCNT) = TUKI.ToString("yyyy")
                        End If
                        ' The type key maps HCD 0 to "121", 999 to "122", 888 to "123", and every
                        ' other insurer to "221".
                        keys2(DCNT) = IIf(DR("tb1_HCD") = 0, "121", IIf(DR("tb1_HCD") = 999, "122", IIf(DR("tb1_HCD") = 888, "123", "221")))
                        ' The prefecture key uses the same two-digit padding as the record's
                        ' prefecture field.
                        keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                        ' The insurer key uses INI_HCD, so it matches the insurer number written
                        ' into the record.
                        keys4(DCNT) = Integer.Parse(INI_HCD).ToString("000").ToString
                        ' Every entry from this method is keyed with form number "10", matching
                        ' the form number written into the record.
                        keys5(DCNT) = "10"
                        ' The finished record is stored last, at the same index as its keys.
                        ary(DCNT) = IO_STR
                    Loop

                End If


            Catch ex As Exception
                ' The error is rethrown with the method name added to the message, and the
                ' original exception is kept as the inner exception.
                Throw New Exception("DNBOS10 " & ex.Message, ex)
            Finally
                ' The reader is disposed whether the loop finishes or throws.
                If DR IsNot Nothing Then DR.Dispose()
            End Try

            ' This line is reached only when the query and every row have succeeded.
            DNBOS10 = True

        End Function

#End Region

    End Class

End Namespace
