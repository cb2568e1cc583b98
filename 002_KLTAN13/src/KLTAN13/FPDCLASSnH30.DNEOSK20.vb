' Collects yearly records for one prefecture code, and optionally one insurer code, from the NENE県
' table and appends each one as a fixed-width text line to the class's shared arrays. DNEOSK20
' builds the SQL and uses DNEOSK20NumericLiteral to turn the code arguments into integer literals.
' It then reads the rows and, for each one, grows ary and keys0 through keys5 by one slot at index
' DCNT, so later calls keep adding after earlier results.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True whenever the query and row loop finish. Any failure inside the Try is rethrown
    ''' with the method name prefixed, while a non-numeric code argument fails earlier, during SQL
    ''' building, without that prefix.
    ''' </summary>
    Function DNEOSK20(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ss As String = ""
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENE県 as tb1 "
        ' An empty insurer number drops the HCD filter so every insurer under the prefecture
        ' qualifies. Both branches also require the insurer to exist in 保険者マスタ and its 報告マスタ N_FPD
        ' value to be 1. Year bounds are quoted with single quotes doubled, and codes go in
        ' unquoted as parsed integers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & DNEOSK20NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1"
        Else
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & DNEOSK20NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & "  " & " and  " & " tb1.HCD=" & DNEOSK20NumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 "
        End If
        Dim r As Boolean = False
        Try
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows Then
                While dr.Read
                    ' New DateTime(0) equals DateTime.MinValue, which the year-key choice below
                    ' treats as a null TUKI.
                    Dim dt1 As DateTime = New DateTime(0)
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        dt1 = CType(dr("tb1_TUKI"), Date)
                    End If
                    Dim dt3 As DateTime = CType(dr("tb1_NENDO"), Date)
                    Dim xHCD As String = "777"

                    ' DCNT is advanced first, so this row lands at the new upper bound of each
                    ' array while ReDim Preserve keeps the earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    ss = ""
                    ' The line starts with two characters taken from position 5 of the GetWareki
                    ' result for NENDO, followed by the prefecture code padded to two digits (7
                    ' becomes 07) and the fixed insurer field 777.
                    ss += GetWareki(dr("tb1_NENDO")).ToString.Substring(5, 2)
                    ss += "0000"
                    ss += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ss += "777"
                    ss += "E "
                    ss += "20"
                    ss += "2"
                    ' Today's date goes in as six digits yyMMdd, so the same data yields different
                    ' lines on different days.
                    ss += Date.Today.ToString("yyMMdd").ToString
                    ss += "0000"
                    ss += "0"
                    ss += "             "
                    ss += "             "
                    ss += "        "
                    ' Fifteen thirteen-digit zero fields close the line.
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ss += "0000000000000"
                    ' The year key comes from TUKI when present, otherwise from NENDO.
                    If dt1 = DateTime.MinValue Then
                        keys1(DCNT) = dt3.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt1.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Parsing 777 and padding it to three digits leaves 777.
                    keys4(DCNT) = Integer.Parse(xHCD).ToString("000").ToString
                    keys5(DCNT) = "20"
                    ary(DCNT) = ss
                End While
            End If
            ' Jumping to over still runs the Finally first, which disposes the reader.
            GoTo over
        Catch ex As Exception
            Throw New Exception("DNEOSK20 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
over:
        r = True
        Return r
    End Function

    Private Shared Function DNEOSK20NumericLiteral(value As String) As String
        ' NumberStyles.Integer accepts surrounding whitespace and a leading sign, so " 07" yields
        ' "7". Non-numeric text throws FormatException and values beyond Long range throw
        ' OverflowException, so only digits and an optional minus sign reach the SQL text.
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
