' Builds one fixed-width text record per row of GETUC0 for a range of months and a prefecture
' code, optionally narrowed to one insurer code, and keeps only insurers listed in 保険者マスタ, flagged
' G_FPD=1 in 報告マスタ and outside codes 901 to 914. The SQL is assembled as text and read through
' db.ExecuteSql2. Each row is formatted field by field and stored at index DCNT of the class-level
' arrays ary and keys1 to keys5, next to its sort keys. DCNT and these arrays are not reset here,
' so repeated calls append to what earlier calls left. The function returns False only when a code
' argument fails the numeric check, and True once the query has been read. Any error is rethrown
' with a "DGCOS10" prefix.
Option Explicit On
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Math
Imports System.IO.Directory
Imports System.IO.Path


Namespace KLTAN13
Partial Public Class FPDCLASSg

    '   請求額通知書  F
    Public Function DGCOS10(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        '-------------------------------------------
        '   請求額通知書データ出力の抽出
        '-------------------------------------------
        Dim myData As OdbcDataReader = Nothing
        ' The query text grows piece by piece below and runs once in the Try block.
        Dim mySQL As String = ""
        Dim myStr As String = ""

        ' The prefecture code and a non-empty insurer code are spliced into the SQL unquoted as
        ' numbers, so anything non-numeric is rejected here before any query runs. An empty
        ' insurer code passes and selects every insurer of the prefecture.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) Or (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" And Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Return False
        End If

        ' Each column is aliased with a tb1_ prefix, and the loop reads the values back by these
        ' aliases, not by the raw column names.
        mySQL = "select "
        mySQL = mySQL & " tb1.NENDO as tb1_NENDO"
        mySQL = mySQL & ",tb1.TUKI as tb1_TUKI"
        mySQL = mySQL & ",tb1.TCD as tb1_TCD"
        mySQL = mySQL & ",tb1.HCD as tb1_HCD"
        ' G0C136 to G0C150 are fifteen amounts, and the record writes them in this same order as
        ' fifteen 13-character fields.
        mySQL = mySQL & ",tb1.G0C136 as tb1_G0C136"           '  総額公費
        mySQL = mySQL & ",tb1.G0C137 as tb1_G0C137"           '  総額本人
        mySQL = mySQL & ",tb1.G0C138 as tb1_G0C138"           '  一部負担
        mySQL = mySQL & ",tb1.G0C139 as tb1_G0C139"           '  食事負担
        mySQL = mySQL & ",tb1.G0C140 as tb1_G0C140"           '  入院時負担額
        mySQL = mySQL & ",tb1.G0C141 as tb1_G0C141"           '  訪問看護負担額
        mySQL = mySQL & ",tb1.G0C142 as tb1_G0C142"           '  療養費請求額
        mySQL = mySQL & ",tb1.G0C143 as tb1_G0C143"           '  調整額
        mySQL = mySQL & ",tb1.G0C144 as tb1_G0C144"           '  精神入院時負担額
        mySQL = mySQL & ",tb1.G0C145 as tb1_G0C145"           '  結核入院時負担額
        mySQL = mySQL & ",tb1.G0C146 as tb1_G0C146"           '  公害入院時負担額
        mySQL = mySQL & ",tb1.G0C147 as tb1_G0C147"           '  死産入院時負担額
        mySQL = mySQL & ",tb1.G0C148 as tb1_G0C148"           '  食事負担・入院時食事負担額の本人負担部分
        mySQL = mySQL & ",tb1.G0C149 as tb1_G0C149"           '  特定器材・患者申出療養費
        mySQL = mySQL & ",tb1.G0C150 as tb1_G0C150"           '  返納額
        mySQL = mySQL & " from GETUC0 as tb1 "

        ' Prefecture-wide branch: the month bounds are quoted, with any single quote doubled, and
        ' compared as text by BETWEEN. The excluded codes 901 to 914 are compared as quoted
        ' strings.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then                                                      '   空白時（都道府県）
            mySQL = mySQL & " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                  & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                  & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Single-insurer branch: the same filter with an added tb1.HCD equality on the numeric
            ' insurer code.
            mySQL = mySQL & " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                  & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                  & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                  & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the whole read loop has finished without an exception.
        DGCOS10 = False

        Try
            ' The reader stays open across the loop and is disposed in Finally.
            myData = db.ExecuteSql2(mySQL)            '   ﾜｲﾔｰｾｯﾄ
            ' With no matching rows nothing is appended, but the function still returns True.
            If myData.HasRows = True Then

                While myData.Read
                    '-----------------------------------------------------------------------
                    '   月分
                    Dim idate As Date = CDate(myData.Item("tb1_TUKI"))
                    ' yy is only the fallback source for the year key further down.
                    Dim yy As Date = CDate(myData.Item("tb1_NENDO"))

                    ' OLDHCD is looked up per row for the same prefecture and insurer pair. A
                    ' value of "0" is treated the same as no old code.
                    Dim myOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myData.Item("tb1_TCD") & " and " & "HCD=" & myData.Item("tb1_HCD"))
                    If myOLDHCD = "0" Then
                        myOLDHCD = ""
                    End If
                    ' Where an old code exists, it replaces the insurer code in the record and in
                    ' keys4. The raw tb1_HCD still drives the range tests, the DIV lookup and
                    ' keys2. Example: HCD 5 with OLDHCD 123 writes "123".
                    Dim myHCD As String = IIf(myOLDHCD <> "", myOLDHCD, myData.Item("tb1_HCD"))
                    '   総データ件数

                    DCNT += 1
                    ' DCNT is incremented before use, so this method fills indexes from 1 upward.
                    ' ReDim Preserve grows each array to DCNT+1 elements and keeps the entries
                    ' already stored.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    myStr = ""
                    ' Fixed substrings are cut from the era-formatted year and year-month. Those
                    ' strings must be at least 7 and 9 characters long, or Substring throws and
                    ' the Catch block rethrows.
                    myStr = myStr & GetWareki(myData.Item("tb1_NENDO")).Substring(5, 2)
                    myStr = myStr & GetWarekiYM(myData.Item("tb1_TUKI")).Substring(5, 4)
                    ' The prefecture code is padded to two digits and the insurer code to three.
                    ' For example, 13 and 5 give "13005".
                    myStr = myStr & Integer.Parse(myData.Item("tb1_TCD")).ToString("00").ToString

                    myStr = myStr & Integer.Parse(myHCD).ToString("000").ToString


                    ' After the codes come the literal "C " (with a trailing space), the
                    ' identifier "10", the status "1" and today's date as yyMMdd. The same data
                    ' therefore yields different records on different run days.
                    myStr = myStr & "C "
                    myStr = myStr & "10"                '   診療識別
                    myStr = myStr & "1"                 '   データステータス
                    ' The next field is an era year-month shifted back from the service month. The
                    ' shift is three months when the month is on or after 2002-06-01 and the
                    ' insurer code is 1 to 299 or 999, and two months otherwise.
                    myStr = myStr & Date.Today.ToString("yyMMdd").ToString                     '   作成年月日

                    '   諸率条件

                    myStr = myStr & IIf(idate.ToString("yyyyMMdd").ToString >= "20020601" _
                                        And ((myData.Item("tb1_HCD") >= 1 And myData.Item("tb1_HCD") <= 299) Or myData.Item("tb1_HCD") = 999) _
                                        , GetWarekiYM(HIdukeWA(myData.Item("tb1_TUKI"), -3, "M")).Substring(5, 4) _
                                        , GetWarekiYM(HIdukeWA(myData.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))


                    '-----------------------------------------------------------------------
                    '   国保
                    myStr = myStr & IIf(myData.Item("tb1_HCD") >= "001" And myData.Item("tb1_HCD") <= "887" _
                                        , Refer("保険者マスタ", "DIV", "TCD=" & myData.Item("tb1_TCD") & " and " & "HCD" & "=" & myData.Item("tb1_HCD")) _
                                        , " ")
                    ' The preceding field holds DIV from 保険者マスタ for insurer codes "001" to "887",
                    ' or a single space otherwise. Then 34 fixed blanks follow (13+13+8).
                    myStr = myStr & Space(13)                                                   '   空白（13桁）
                    myStr = myStr & Space(13)                                                   '   空白（13桁）
                    ' Each amount field is a sign character ("0" for zero or positive, "-" for
                    ' negative) followed by the absolute value as twelve digits. For example,
                    ' -1500 becomes "-000000001500". For service months from 2002-12-01 onward,
                    ' the first four amounts are written as thirteen zeros whatever the column
                    ' holds. A value beyond twelve digits lengthens the field, because the format
                    ' pads but does not cut.
                    myStr = myStr & Space(8)                                                    '   空白（ 8桁）
                    '-----------------------------------------------------------------------
                    '   総額公費
                    myStr = myStr & If(idate.ToString("yyyyMMdd").ToString >= "20021201" _
                                        , "0000000000000" _
                                        , IIf(myData.Item("tb1_G0C136") >= 0 _
                                            , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C136"))).ToString("000000000000").ToString _
                                            , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C136"))).ToString("000000000000").ToString))

                    '   総額本人
                    myStr = myStr & If(idate.ToString("yyyyMMdd").ToString >= "20021201" _
                                        , "0000000000000" _
                                        , IIf(myData.Item("tb1_G0C137") >= 0 _
                                            , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C137"))).ToString("000000000000").ToString _
                                            , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C137"))).ToString("000000000000").ToString))
                    '   一部負担
                    myStr = myStr & If(idate.ToString("yyyyMMdd").ToString >= "20021201" _
                                           , "0000000000000" _
                                           , IIf(myData.Item("tb1_G0C138") >= 0 _
                                               , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C138"))).ToString("000000000000").ToString _
                                               , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C138"))).ToString("000000000000").ToString))

                    '   食事負担
                    myStr = myStr & If(idate.ToString("yyyyMMdd").ToString >= "20021201" _
                                           , "0000000000000" _
                                           , IIf(myData.Item("tb1_G0C139") >= 0 _
                                               , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C139"))).ToString("000000000000").ToString _
                                               , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C139"))).ToString("000000000000").ToString))

                    '   入院時負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C140") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C140"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C140"))).ToString("000000000000").ToString)

                    '   訪問看護負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C141") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C141"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C141"))).ToString("000000000000").ToString)

                    '-----------------------------------------------------------------------
                    '   療養費請求額
                    myStr = myStr & IIf(myData.Item("tb1_G0C142") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C142"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C142"))).ToString("000000000000").ToString)

                    '   調整額
                    myStr = myStr & IIf(myData.Item("tb1_G0C143") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C143"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C143"))).ToString("000000000000").ToString)

                    '   精神入院時負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C144") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C144"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C144"))).ToString("000000000000").ToString)

                    '   結核入院時負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C145") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C145"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C145"))).ToString("000000000000").ToString)

                    '   公害入院時負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C146") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C146"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C146"))).ToString("000000000000").ToString)

                    '   死産入院時負担額
                    myStr = myStr & IIf(myData.Item("tb1_G0C147") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C147"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C147"))).ToString("000000000000").ToString)

                    '   食事負担・入院時食事負担額の本人負担部分
                    myStr = myStr & IIf(myData.Item("tb1_G0C148") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C148"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C148"))).ToString("000000000000").ToString)

                    '   特定器材・患者申出療養費
                    myStr = myStr & IIf(myData.Item("tb1_G0C149") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C149"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C149"))).ToString("000000000000").ToString)

                    '   返納額
                    myStr = myStr & IIf(myData.Item("tb1_G0C150") >= 0 _
                                           , "0" & Abs(Decimal.Parse(myData.Item("tb1_G0C150"))).ToString("000000000000").ToString _
                                           , "-" & Abs(Decimal.Parse(myData.Item("tb1_G0C150"))).ToString("000000000000").ToString)

                    '-----------------------------------------------------------------------
                    If IsDBNull(idate) Then
                        keys1(DCNT) = yy.ToString("yyyy")
                    Else
                        ' keys1 is the Gregorian year of the service month, for example "2003".
                        keys1(DCNT) = idate.ToString("yyyy")
                    End If

                    ' 第三者行為求償区分
                    keys2(DCNT) = IIf(myData.Item("tb1_HCD") = 0 _
                                   , "2C1" _
                                   , IIf(myData.Item("tb1_HCD") = 999 _
                                       , "2C2" _
                                       , IIf(myData.Item("tb1_HCD") = 888 _
                                           , "2C3" _
                                           , "2C4")))

                    ' keys2 above sorts the raw insurer code into 0 → "2C1", 999 → "2C2", 888 →
                    ' "2C3" and any other value → "2C4". keys3 and keys4 repeat the padded codes
                    ' written into the record, and keys4 follows the old code when one is set.
                    keys3(DCNT) = Integer.Parse(myData.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(myHCD).ToString("000").ToString
                    ' 診療識別 
                    keys5(DCNT) = "10"
                    '-----------------------------------------------------------------------

                    ary(DCNT) = myStr
                    '-----------------------------------------------------------------------
                End While
            End If

        Catch ex As Exception

            ' Wrapping keeps the original exception as InnerException while the message names this
            ' routine.
            Throw New Exception("DGCOS10 " & ex.Message, ex)

        Finally

            ' The reader is disposed both after a normal loop and after an exception, but it is
            ' skipped when ExecuteSql2 never returned one.
            If myData IsNot Nothing Then
                myData.Dispose()
            End If
        End Try
        ' This line is reached only when no exception escaped, including the zero-row case.
        DGCOS10 = True

    End Function


End Class
End Namespace
