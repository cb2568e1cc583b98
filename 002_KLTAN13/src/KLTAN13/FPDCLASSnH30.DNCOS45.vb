' Builds fixed-width text records of file class "45" from rows of table NENC05 for a range of
' fiscal years and one prefecture, optionally narrowed to one insurer, and appends each record and
' its sort keys to class-level arrays. DNCOS45 builds the SQL, reads it through db.ExecuteSql2 and
' looks up further insurer fields with Refer. For each row it grows ary and keys0 to keys5
' together, using the shared counter DCNT as the index. It returns True once all rows are stored
' and otherwise throws.
Imports System.IO.Compression

Imports System.Data.OleDb
Imports System.Data.Odbc

Imports KLTAN13.Utilities
Imports KLTAN13.FileIf

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNCOS45(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim sWork As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENC05 as tb1 "

        ' Parsing through Long normalises the prefecture code, so "013" becomes "13", and
        ' non-numeric text throws here, outside the Try. The result is placed unquoted into the
        ' query.
        Dim sTCD As String = Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)

        ' An empty insurer number selects every insurer of the prefecture, while the other branch
        ' limits the query to one. Both branches require a matching row in 保険者マスタ and N_FPD = 1 in
        ' 報告マスタ, and they exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are compared as quoted strings, and any single quote is doubled so
            ' the literal stays closed.
            strSQL += " where " _
                & " tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " _
                & "  and " _
                & "  tb1.TCD=" & sTCD + " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                & "  and " _
                & "  HCD=tb1.HCD)=1 " _
                & "and  (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ")"
        Else
            ' The insurer code is normalised the same way as the prefecture code, so "005" becomes
            ' "5".
            Dim sHCD As String = Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
            strSQL += " where " _
                & " tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " _
                & "  and " _
                & "  tb1.TCD=" & sTCD + " " _
                & "  and " _
                & "  tb1.HCD=" & sHCD + " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                & "  and " _
                & "  HCD=tb1.HCD)=1 " _
                & "and  (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ") "
        End If

        DNCOS45 = False

        Try

            dr = db.ExecuteSql2(strSQL, -1)

            If dr.HasRows Then
                While dr.Read

                    Dim ki0 As Date = New Date
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        ki0 = CDate(dr("tb1_TUKI"))
                    End If
                    Dim ki1 As Date = CDate(dr("tb1_NENDO"))

                    ' An OLDHCD of "0" means there is no old code, so shno falls back to the
                    ' current HCD.
                    Dim sNWk As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If sNWk = "0" Then
                        sNWk = ""
                    End If

                    Dim shno As String = IIf(sNWk <> "", sNWk, dr("tb1_HCD"))

                    ' DCNT is raised before it is used, so each row lands at the next index. ReDim
                    ' Preserve keeps the entries that earlier rows and calls already stored.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sWork = ""
                    'レコード番号
                    sWork += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sWork += "0000"
                    ' The codes are zero-padded, so TCD 1 becomes "01" and shno 12 becomes "012".
                    sWork += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    sWork += Integer.Parse(shno).ToString("000").ToString
                    sWork += "C "
                    sWork += "45"
                    sWork += "2"

                    'データ作成日
                    sWork += Date.Today.ToString("yyMMdd").ToString
                    sWork += "0000"
                    Dim Div As String = "0"
                    ' Adding 0 forces the looked-up DIV value to a number. IIf evaluates both
                    ' branches, so this lookup runs even for HCD 0, 888 and 999, which take "0"
                    ' instead.
                    Dim Work As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    sWork &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, Div, Work.ToString("0").ToString)
                    ' Blank padding is followed by fifteen zero-filled fields of 13 digits each,
                    ' which completes the fixed-width record.
                    sWork += "             "
                    sWork += "             "
                    sWork += "        "
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"
                    sWork += "0000000000000"


                    If ki0 = Nothing Then
                        keys1(DCNT) = ki1.ToString("yyyy")
                    Else
                        keys1(DCNT) = ki0.ToString("yyyy")
                    End If

                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131", IIf(dr("tb1_HCD") = 999, "132", IIf(dr("tb1_HCD") = 888, "133", "231")))

                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString  '都道府県コード
                    keys4(DCNT) = Integer.Parse(shno).ToString("000").ToString   '保険者コード
                    keys5(DCNT) = "45"                  'ファイル区分

                    ary(DCNT) = sWork

                End While

            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNCOS45 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        DNCOS45 = True

    End Function

End Class
End Namespace
