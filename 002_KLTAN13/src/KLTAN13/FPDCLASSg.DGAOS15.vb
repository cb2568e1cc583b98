' Reads GETUA0 rows for one district code and a month range, optionally for one insurer, and turns
' each row into a fixed-width text record for report 15. The SQL is built by concatenating strings
' and run through db.ExecuteSql2. Each row is appended to the class-level ary array, and its sort
' keys go into keys1 to keys5 at the same index, DCNT. DCNT is incremented and the arrays are
' grown with ReDim Preserve, so new records land after any entries already held.
Option Explicit On
Imports System.Data.Common
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '**********************************************
    'ＤＧ45.A　地区別入院患者延日数保険者番号付および年齢別理由別再審査申立却下及び一部却下件数一覧表
    '**********************************************
    Public Function DGAOS15(ByVal g開始年月 As String,
                        ByVal g終了年月 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wCOLUMN1 As String = ""
        Dim wNENDO As Date
        Dim wTuki As Date
        Dim ret_HCD As String
        Dim wHCD As String


        ' The columns are aliased with a tb1_ prefix, and the loop below reads them only by those
        ' aliases.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        ' The months are embedded as quoted literals, so single quotes are doubled, and a Nothing
        ' argument becomes an empty string.
        Dim w開始年月 As String = If(g開始年月, "").Replace("'", "''")
        Dim w終了年月 As String = If(g終了年月, "").Replace("'", "''")
        ' This runs outside the Try, so a non-numeric or empty code throws before any query is
        ' sent. Parsing also drops leading zeros, so "013" becomes "13".
        Dim wTCD As String = Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString

        strSQL += " from GETUA0 as tb1 "
        ' An empty insurer argument takes every insurer of the district. Both branches keep only
        ' insurers listed in 保険者マスタ whose 報告マスタ G_FPD is 1, and both drop codes 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                & " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' " _
                & "  and  " _
                & " tb1.TCD=" & wTCD _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                & "  and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is parsed the same way, so "005" is compared as 5.
            strSQL += " where " _
                & " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' " _
                & "  and  " _
                & " tb1.TCD=" & wTCD _
                & "   and  " _
                & " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                & "  and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' False never reaches a caller, because every failure is rethrown; a query with no rows
        ' still reaches True.
        DGAOS15 = False
        Try
            reader = db.ExecuteSql2(strSQL)
            If reader.HasRows Then
                Do Until reader.Read = False
                    wTuki = reader("tb1_TUKI")
                    wNENDO = reader("tb1_NENDO")
                    ' A nonzero OLDHCD from the master replaces the current code in the record and
                    ' in keys4, and "0" counts as no old code.
                    ret_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If ret_HCD = "0" Then
                        ret_HCD = ""
                    End If
                    wHCD = IIf(ret_HCD <> "", ret_HCD, reader("tb1_HCD"))
                    ' DCNT goes up before the resize, so each array grows by one and the new
                    ' record sits at index DCNT.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)                            '補正項目配列
                    ReDim Preserve keys0(DCNT)                          '並替用　地区番号
                    ReDim Preserve keys1(DCNT)                          '並替用　診療年
                    ReDim Preserve keys2(DCNT)                          '並替用　審査区分
                    ReDim Preserve keys3(DCNT)                          '並替用　取扱
                    ReDim Preserve keys4(DCNT)                          '並替用　種別
                    ReDim Preserve keys5(DCNT)                          '並替用　業務区分
                    wCOLUMN1 = ""

                    '集計単位内容整理番号1～6
                    wCOLUMN1 += GetWareki(reader("tb1_NENDO")).Substring(5, 2)                 '診療年
                    wCOLUMN1 += GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)                '診療月
                    wCOLUMN1 += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString       '地区番号
                    ' For example, TCD 13 with wHCD "5" appends "13005" here.
                    wCOLUMN1 += Integer.Parse(wHCD).ToString("000").ToString                   '保険者番号
                    wCOLUMN1 += "A "                                                          'データ識別
                    wCOLUMN1 += "15"                                                          '帳票コード
                    wCOLUMN1 += "1"                                                           '期首振分
                    '提供年月日
                    wCOLUMN1 += Date.Today.ToString("yyMMdd").ToString
                    wCOLUMN1 += GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)                '処理年月

                    ' IIf evaluates both branches, so Refer runs for every row. The range test
                    ' compares the code as text, so codes from "001" to "887" get the DIV value
                    ' and all other codes get a single space.
                    wCOLUMN1 += IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")                       '証区分
                    ' Blank fillers and fifteen 13-digit zero fields pad the record to its fixed
                    ' width.
                    wCOLUMN1 += "             "
                    wCOLUMN1 += "             "
                    wCOLUMN1 += "        "
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"
                    wCOLUMN1 += "0000000000000"

                    If IsDBNull(wTuki) = True Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTuki.ToString("yyyy")
                    End If
                    ' The sort group uses the current code, not the old one: 0 gives 2A1, 999
                    ' gives 2A2, 888 gives 2A3, and any other code gives 2A4.
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "2A1", IIf(reader("tb1_HCD") = 999, "2A2", IIf(reader("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "15"
                    ary(DCNT) = wCOLUMN1
                Loop
            End If
            DGAOS15 = True

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGAOS15 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If

        End Try
    End Function

End Class
End Namespace
