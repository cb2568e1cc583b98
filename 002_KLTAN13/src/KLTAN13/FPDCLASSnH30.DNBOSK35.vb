' Reads yearly rows for one prefecture, and optionally one insurer, and turns each row into a
' fixed-width text record plus a set of sort keys. The SQL keeps only rows whose insurer exists in
' 保険者マスタ and whose 報告マスタ entry has N_FPD = 1. Each row is appended to the class's shared arrays
' ary and keys0–keys5 at index DCNT, so records from earlier calls stay in place and new ones are
' added after them.
Imports KLTAN13
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True once all matching rows are appended; a query or conversion error is rethrown
    ''' with the prefix "DNBOSK35 ".
    ''' </summary>
    Function DNBOSK35(ByVal g開始年度 As String, _
                     ByVal g終了年度 As String, _
                     ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                     ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                     ) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim DNB As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        ' An empty insurer number drops the HCD filter, so all reporting insurers of the
        ' prefecture are read.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled, and Val keeps only a numeric value
            ' from the codes. A non-numeric code becomes 0 and then matches only TCD/HCD 0.
            sql &= " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                " and   HCD=tb1.HCD)=1"
        Else
            sql &= " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                " and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK35 = False
        Try
            reader = db.ExecuteSql2(sql, -1)
            ' With no matching rows nothing is appended and DCNT is unchanged.
            If reader.HasRows Then
                Do While reader.Read()
                    ' A new Date equals midnight of the minimum date, which marks a null TUKI in
                    ' the check further down.
                    Dim t As Date = New Date
                    If IsDBNull(reader("tb1_TUKI")) = False Then
                        t = CDate(reader("tb1_TUKI"))
                    End If
                    Dim d1 As Date = CDate(reader("tb1_NENDO"))

                    Dim 高額番号1 As String = "777"
                    ' DCNT is raised first and all seven arrays are grown to that size, so this
                    ' row's values go into slot DCNT.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    DNB = ""
                    ' Takes the two characters at index 5 of GetWareki's text for the NENDO value.
                    DNB &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    DNB &= "0000"
                    ' Example: TCD 7 becomes "07".
                    DNB &= Int32.Parse(reader("tb1_TCD")).ToString("00").ToString
                    DNB &= "777"
                    DNB &= "B "
                    DNB &= "35"
                    DNB &= "2"
                    ' Today's date, for example "240315", stamps every record built in this run.
                    DNB &= Date.Today.ToString("yyMMdd").ToString
                    DNB &= "0000"
                    DNB &= "0"
                    DNB &= "             "
                    DNB &= "             "
                    DNB &= "        "
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"
                    DNB &= "0000000000000"

                    ' TUKI was null, so the key year falls back to NENDO's year.
                    If t = #12:00:00 AM# Then
                        keys1(DCNT) = d1.ToString("yyyy")
                    Else
                        keys1(DCNT) = t.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Int32.Parse(reader("tb1_TCD")).ToString("00").ToString
                    ' Example: "777" parses to 777 and formats back to "777".
                    keys4(DCNT) = Int32.Parse(高額番号1).ToString("000").ToString
                    keys5(DCNT) = "35"
                    ary(DCNT) = DNB
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("DNBOSK35 " + ex.Message, ex)
        Finally
            ' Runs after success or failure, so the reader is always released before the result or
            ' the exception leaves.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            reader = Nothing
        End Try
        DNBOSK35 = True
    End Function

    
End Class
End Namespace
