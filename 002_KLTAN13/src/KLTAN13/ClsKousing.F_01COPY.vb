' Copies values within table FC_01 for the key held in gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ:
' each 区分 = 0 row receives the FC1_020 to FC1_090 values that Refer looks up from the 区分 = 1 row
' with the same DIV. F_01COPY reads the target rows with one query, then for each row fetches
' every column through Refer and issues one UPDATE keyed by PKSEQ. SqlLiteral escapes each fetched
' value before it is placed inside a quoted literal.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Web
Imports Microsoft.AspNet.Identity
Imports System.Security.Claims
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches; any
    ''' failure is rethrown rather than reported as False.
    ''' </summary>
    Public Function F_01COPY() As Boolean
        Dim dr As Data.Odbc.OdbcDataReader = Nothing
        Dim blnF_01COPY As Boolean = False

        Dim sql As String = "select "

        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.FC1_020 as tb1_FC1_020"
        sql &= ",tb1.FC1_030 as tb1_FC1_030"
        sql &= ",tb1.FC1_040 as tb1_FC1_040"
        sql &= ",tb1.FC1_050 as tb1_FC1_050"
        sql &= ",tb1.FC1_060 as tb1_FC1_060"
        sql &= ",tb1.FC1_070 as tb1_FC1_070"
        sql &= ",tb1.FC1_080 as tb1_FC1_080"
        sql &= ",tb1.FC1_090 as tb1_FC1_090"
        sql &= ",tb1.DIV as tb1_DIV"

        sql &= " from FC_01 as tb1"
        ' TCD and HCD are written unquoted and TUKI quoted, and only 区分 = 0 rows are selected, so
        ' these are the rows that get overwritten.
        sql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
            & " and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
            & " and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' and  tb1.区分 = 0 "

        Try

            dr = db.ExecuteSql2(sql)
            If dr.HasRows Then
                While dr.Read()

                    Dim s As String = "UPDATE FC_01 SET "

                    ' Each column is looked up separately with the same key plus this row's DIV,
                    ' so a target row with DIV 3 takes its values from the 区分 = 1 row with DIV 3.
                    s &= " FC1_020 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_020", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_030 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_030", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_040 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_040", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_050 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_050", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_060 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_060", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_070 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_070", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_080 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_080", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    s &= ",FC1_090 = " & " '" & SqlLiteral(Refer("FC_01", "FC1_090", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "'" _
                        & " And 区分 = 1 And DIV = " & dr("tb1_DIV"), "")) & "'"

                    ' PKSEQ pins the update to the single row currently being read.
                    s += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    db.ExecuteSql(s)

                End While
            End If

            blnF_01COPY = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("F_01COPY " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an update
            ' throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return blnF_01COPY

    End Function

    ''' <summary>
    ''' Doubling single quotes lets a value such as O'Neil be embedded as 'O''Neil';
    ''' Convert.ToString turns Nothing or DBNull into an empty string, so the column is then set to
    ''' ''.
    ''' </summary>
    Private Function SqlLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function



End Class
End Namespace
