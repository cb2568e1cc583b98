' Builds fixed-width records from GETUC02 rows for one prefecture over a month range, optionally
' limited to one insurer. DGCOS15 assembles the query, using DGCOS15SqlText and DGCOS15SqlNumber
' to format the range and codes. It then reads each row and stores one record in ary and matching
' key values in keys1 through keys5, all at index DCNT. DCNT and these arrays are shared class
' state that nothing here resets, so each call appends after entries already present. Refer,
' GetWareki, GetWarekiYM and HIdukeWA supply master lookups and date text.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Linq
Imports System.Web
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '
    '       ＣＳＶファイル作成（出産育児一時金）
    '************************************************************************************************
    '* 処理概要 : CSVデータファイル作成
    '* 引き数 : g開始年月  処理年月 From
    '          g終了年月  処理年月 To
    '*----------------------------------------------------------------------------------------------*
    Public Function DGCOS15(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is declared outside Try so the Finally block can dispose it even when reading
        ' fails partway.
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strCSV As String = ""
        '
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"

        ' The fifteen amount columns G0C211 through G0C225 each become a 13-character signed field
        ' in the record, in this order.
        strSQL = strSQL & ",tb1.G0C211 as tb1_G0C211"
        strSQL = strSQL & ",tb1.G0C212 as tb1_G0C212"
        strSQL = strSQL & ",tb1.G0C213 as tb1_G0C213"
        strSQL = strSQL & ",tb1.G0C214 as tb1_G0C214"
        strSQL = strSQL & ",tb1.G0C215 as tb1_G0C215"
        strSQL = strSQL & ",tb1.G0C216 as tb1_G0C216"
        strSQL = strSQL & ",tb1.G0C217 as tb1_G0C217"
        strSQL = strSQL & ",tb1.G0C218 as tb1_G0C218"
        strSQL = strSQL & ",tb1.G0C219 as tb1_G0C219"
        strSQL = strSQL & ",tb1.G0C220 as tb1_G0C220"
        strSQL = strSQL & ",tb1.G0C221 as tb1_G0C221"
        strSQL = strSQL & ",tb1.G0C222 as tb1_G0C222"
        strSQL = strSQL & ",tb1.G0C223 as tb1_G0C223"
        strSQL = strSQL & ",tb1.G0C224 as tb1_G0C224"
        strSQL = strSQL & ",tb1.G0C225 as tb1_G0C225"

        strSQL = strSQL & " from GETUC02 as tb1 "

        ' An empty insurer number drops the HCD filter, so every qualifying insurer in the
        ' prefecture is read. Both branches require the row's TCD/HCD pair to exist in 保険者マスタ and
        ' its 報告マスタ G_FPD flag to equal 1, and they exclude codes '901' through '914'. The query
        ' is built before Try, so an empty or non-numeric prefecture or insurer number makes
        ' DGCOS15SqlNumber throw without the DGCOS15 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where  tb1.TUKI between " & DGCOS15SqlText(g開始年月) & " and " & DGCOS15SqlText(g終了年月) & "   and   tb1.TCD=" & DGCOS15SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
            "and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
            "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
            "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
            "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where  tb1.TUKI between " & DGCOS15SqlText(g開始年月) & " and " & DGCOS15SqlText(g終了年月) & "   and   tb1.TCD=" & DGCOS15SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & DGCOS15SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
            "and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
            "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
            "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
            "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' A failure rethrows instead of returning False, so callers see an exception. A query with
        ' no rows still returns True and leaves DCNT unchanged.
        DGCOS15 = False
        Try
            '
            myReader = db.ExecuteSql2(strSQL)
            If myReader.HasRows = True Then
                Do Until myReader.Read = False
                    ' TUKI and NENDO must hold values convertible to Date, or the conversion
                    ' throws and is wrapped below.
                    Dim 出力日付 As Date = myReader("tb1_TUKI")
                    Dim 作成年月日 As Date = myReader("tb1_NENDO")
                    ' Looks up an older insurer code for this TCD/HCD pair, and a result of "0"
                    ' counts as none. NEWHCD then takes the old code when one exists and the row's
                    ' HCD otherwise. It feeds both the record's insurer field and keys4.
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    If HCD = "0" Then
                        HCD = ""
                    End If
                    Dim NEWHCD As String = IIf(HCD <> "", HCD, myReader("tb1_HCD"))

                    ' DCNT is incremented before resizing, so each row lands at the new last index
                    ' and ary and keys0 through keys5 keep the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strCSV = ""
                    ' These header fields are cut from fixed positions of the era-formatted date
                    ' strings, so they depend on GetWareki and GetWarekiYM keeping that layout.
                    strCSV = strCSV & GetWareki(myReader("tb1_NENDO")).Substring(5, 2) '7-8 YY
                    strCSV = strCSV & GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4) '9-12、MM
                    ' Codes are zero-padded: TCD 1 becomes "01" and NEWHCD 7 becomes "007". A
                    ' non-numeric old code from the master makes Integer.Parse throw.
                    strCSV = strCSV & Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString()
                    strCSV = strCSV & Integer.Parse(NEWHCD).ToString("000").ToString()
                    ' Literal fields follow: "C ", then "15" (the same value stored in keys5),
                    ' then "1", then today's date as yyMMdd.
                    strCSV = strCSV & "C "
                    strCSV = strCSV & "15"
                    strCSV = strCSV & "1"

                    'データ区分   1   1（固定）
                    strCSV = strCSV & DateTime.Today.ToString("yyMMdd").ToString()
                    ' Chooses how far back TUKI is shifted before formatting. Rows from June 2002
                    ' onward whose HCD is 1–299 or 999 go back three months, and all others go
                    ' back two. The yyyyMMdd strings compare correctly as text because both have
                    ' fixed width. For example, TUKI in July 2002 with HCD 150 yields April 2002,
                    ' and with HCD 500 it yields May 2002.
                    strCSV = strCSV & IIf(出力日付.ToString("yyyyMMdd").ToString() >= "20020601" And (myReader("tb1_HCD") >= 1 And myReader("tb1_HCD") <= 299 Or myReader("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Only HCD values from 001 to 887 take DIV from 保険者マスタ. Codes such as 888 and
                    ' 999 get a single space.
                    strCSV = strCSV & IIf(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ")        '支払基金符号 3

                    ' These blank fields keep the following amount data at fixed offsets in every
                    ' record.
                    strCSV = strCSV & "             "       '印刷エラービットマップ      13
                    strCSV = strCSV & "             "       '入力エラービットマップ      13
                    strCSV = strCSV & "        "      'NULL 8

                    '保険者単位情報（データ部）
                    strCSV = strCSV & IIf(myReader("tb1_G0C211") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C211") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C211") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C212") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C212") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C212") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C213") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C213") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C213") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C214") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C214") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C214") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C215") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C215") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C215") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C216") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C216") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C216") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C217") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C217") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C217") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C218") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C218") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C218") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C219") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C219") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C219") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C220") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C220") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C220") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C221") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C221") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C221") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C222") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C222") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C222") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C223") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C223") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C223") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C224") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C224") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C224") + 0)).ToString("000000000000").ToString())
                    strCSV = strCSV & IIf(myReader("tb1_G0C225") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_G0C225") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(myReader("tb1_G0C225") + 0)).ToString("000000000000").ToString())

                    ' keys1 takes the four-digit year of TUKI as text, with NENDO's year as the
                    ' alternative branch. In the key assignments that follow, keys2 maps HCD 0 to
                    ' "2C1", 999 to "2C2", 888 to "2C3" and any other code to "2C4". keys3 and
                    ' keys4 reuse the padded TCD and NEWHCD from the record header.
                    If IsDBNull(出力日付) = True Then
                        keys1(DCNT) = 作成年月日.ToString("yyyy")
                    Else
                        keys1(DCNT) = 出力日付.ToString("yyyy")
                    End If

                    '対象保険者区分      ' 3 
                    keys2(DCNT) = IIf(myReader("tb1_HCD") = 0, "2C1", IIf(myReader("tb1_HCD") = 999, "2C2", IIf(myReader("tb1_HCD") = 888, "2C3", "2C4")))

                    '都道府県番号 2
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString()
                    '保険者単位号表番号 3
                    keys4(DCNT) = Integer.Parse(NEWHCD).ToString("000").ToString()
                    'キー データタイプ 2
                    keys5(DCNT) = "15"

                    '
                    ary(DCNT) = strCSV
                Loop
            End If
        Catch ex As Exception
            ' Keeps the original exception as the inner exception. Rows added before the failure
            ' remain in ary and the key arrays, with DCNT already advanced.
            Throw New Exception("DGCOS15 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released either way.
            If myReader Is Nothing = False Then
                myReader.Dispose()
            End If
        End Try
        '
        DGCOS15 = True
    End Function

    ''' <summary>
    ''' Quotes a string for SQL text: Nothing becomes '' and each single quote is doubled, so O'K
    ''' becomes 'O''K'.
    ''' </summary>
    Private Function DGCOS15SqlText(ByVal value As String) As String
        If value Is Nothing Then
            value = ""
        End If
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Long.Parse accepts only integer text, so "013" becomes 13 and an empty or non-numeric value
    ''' throws before any SQL runs.
    ''' </summary>
    Private Function DGCOS15SqlNumber(ByVal value As String) As String
        Return Long.Parse(value).ToString()
    End Function
End Class
End Namespace
