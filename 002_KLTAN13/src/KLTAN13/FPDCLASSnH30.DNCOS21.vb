' Builds fixed-width report records from the yearly NENC04 rows of one prefecture, for all of its
' insurers or just one, and adds each record with its sort keys to arrays the class shares. A
' filtered SQL query is run through db.ExecuteSql2 and the rows are read in turn. For each row,
' Refer looks up the insurer's old number and division in 保険者マスタ. GetWareki supplies the two-digit
' year prefix. Records and keys are appended at index DCNT of ary and keys0–keys5, so they pile up
' across calls onto whatever earlier calls left there.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are compared as quoted text by BETWEEN. The prefecture number must convert
    ''' with CLng. An empty insurer number means every insurer in the prefecture.
    ''' </summary>
    Function DNCOS21(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim sqlRs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim str As String = ""
        Dim wrec As String = ""

        str = "select "
        str = str + " tb1.NENDO as tb1_NENDO"
        str = str + ",tb1.TCD as tb1_TCD"
        str = str + ",tb1.HCD as tb1_HCD"
        str = str + ",tb1.N0C301 as tb1_N0C301"
        str = str + ",tb1.N0C302 as tb1_N0C302"
        str = str + ",tb1.N0C303 as tb1_N0C303"
        str = str + ",tb1.N0C304 as tb1_N0C304"
        str = str + ",tb1.N0C305 as tb1_N0C305"
        str = str + ",tb1.N0C306 as tb1_N0C306"
        str = str + ",tb1.N0C307 as tb1_N0C307"
        str = str + ",tb1.N0C308 as tb1_N0C308"
        str = str + ",tb1.N0C309 as tb1_N0C309"
        str = str + ",tb1.N0C310 as tb1_N0C310"
        str = str + ",tb1.N0C311 as tb1_N0C311"
        str = str + ",tb1.N0C312 as tb1_N0C312"
        str = str + ",tb1.N0C313 as tb1_N0C313"
        str = str + ",tb1.N0C314 as tb1_N0C314"
        str = str + ",tb1.N0C315 as tb1_N0C315"
        str = str + ",tb1.TUKI As tb1_TUKI"
        str = str + " from NENC04 as tb1 "
        ' Both branches apply the same filters: the insurer must exist in 保険者マスタ, its 報告マスタ N_FPD
        ' must be 1, and HCD 901–914 are excluded. CLng runs here, before the Try, so non-numeric
        ' input throws without the "DNCOS21" prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            str = str & " where " &
                            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                            "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                            " and   HCD=tb1.HCD)=1" &
                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            str = str & " where " &
                            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                            "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                            "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
                            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                            " and   HCD=tb1.HCD)=1" &
                            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS21 = False
        Try

            sqlRs = db.ExecuteSql2(str, -1)

            If sqlRs.HasRows = True Then

                Do Until sqlRs.Read = False
                    Dim w異動日 As Date = New Date()
                    ' A null TUKI leaves w異動日 at the default Date, which later acts as the "no
                    ' date" marker when keys1 is chosen.
                    If Not IsDBNull(sqlRs("tb1_TUKI")) Then
                        w異動日 = CDate(sqlRs("tb1_TUKI"))
                    End If
                    Dim dateDate1 As Date
                    dateDate1 = CDate(sqlRs("tb1_NENDO"))

                    Dim W旧保険者番号 As String

                    ' An OLDHCD of "0" is treated as no old number. When an old number exists, it
                    ' replaces HCD in both the record and keys4.
                    W旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & sqlRs("tb1_TCD") & " and " & "HCD=" & sqlRs("tb1_HCD"))
                    If W旧保険者番号 = "0" Then
                        W旧保険者番号 = ""
                    End If

                    Dim W保険者番号 As String
                    If W旧保険者番号 <> "" Then
                        W保険者番号 = W旧保険者番号
                    Else
                        W保険者番号 = sqlRs("tb1_HCD")
                    End If

                    ' DCNT is incremented first, so the new row goes at the new last index and all
                    ' seven arrays stay the same length. keys0 is resized but not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wrec = ""

                    ' Takes the two characters that start at index 5 of the GetWareki text for
                    ' NENDO.
                    wrec = wrec + GetWareki(sqlRs("tb1_NENDO")).Substring(5, 2)
                    wrec = wrec + "0000"
                    wrec = wrec + Integer.Parse(sqlRs("tb1_TCD")).ToString("00").ToString()
                    wrec = wrec + Integer.Parse(W保険者番号).ToString("000").ToString()
                    wrec = wrec + "C "
                    wrec = wrec + "21"
                    wrec = wrec + "2"       '旧保険者番号で報告のためダミー
                    ' Stamps the date the record was built, not a date from the row.
                    wrec = wrec + Date.Today.ToString("yyMMdd").ToString
                    wrec = wrec + "0000"           '給付年月
                    ' HCD 0, 888 and 999 get division "0", and other insurers get their DIV from
                    ' 保険者マスタ. IIf evaluates both arguments, so Refer runs for every row even when
                    ' its result is discarded.
                    wrec = wrec & IIf(sqlRs("tb1_HCD") = 0 Or sqlRs("tb1_HCD") = 888 Or sqlRs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & sqlRs("tb1_TCD") & " And " & "HCD" & "=" & sqlRs("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These three fillers give 34 blanks in total, placed before the amount
                    ' fields.
                    wrec = wrec + "             "       'ブランク
                    wrec = wrec + "             "       'ブランク
                    wrec = wrec + "        "            'ブランク
                    ' Each of the fifteen amounts is 13 characters: a sign character ("0" for zero
                    ' or positive, "-" for negative) followed by the absolute value padded to 12
                    ' digits. For example, -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500". With single-digit DIV and codes within their widths, a
                    ' record is 256 characters long.
                    wrec = wrec & IIf(sqlRs("tb1_N0C301") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C301") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C301") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C302") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C302") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C302") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C303") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C303") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C303") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C304") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C304") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C304") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C305") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C305") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C305") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C306") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C306") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C306") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C307") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C307") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C307") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C308") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C308") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C308") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C309") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C309") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C309") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C310") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C310") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C310") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C311") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C311") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C311") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C312") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C312") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C312") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C313") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C313") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C313") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C314") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C314") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C314") + 0)).ToString("000000000000"))
                    wrec = wrec & IIf(sqlRs("tb1_N0C315") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C315") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(sqlRs("tb1_N0C315") + 0)).ToString("000000000000"))

                    ' keys1 uses the year of TUKI when one was read, and falls back to the year of
                    ' NENDO otherwise.
                    If w異動日 = New Date Then
                        keys1(DCNT) = dateDate1.ToString("yyyy")
                    Else
                        keys1(DCNT) = w異動日.ToString("yyyy")
                    End If
                    ' The category key is "131" for HCD 0, "132" for 999, "133" for 888, and "231"
                    ' for every other insurer.
                    keys2(DCNT) = IIf(sqlRs("tb1_HCD") = 0, "131", IIf(sqlRs("tb1_HCD") = 999, "132", IIf(sqlRs("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(sqlRs("tb1_TCD")).ToString("00").ToString
                    ' keys4 matches the insurer field written into the record, so it may hold the
                    ' old number rather than HCD.
                    keys4(DCNT) = Integer.Parse(W保険者番号).ToString("000").ToString
                    keys5(DCNT) = "21"

                    ' The record is stored under the same index as its keys, so ary(i) and
                    ' keys1–keys5(i) describe one row.
                    ary(DCNT) = wrec

                Loop


            End If
        Catch ex As Exception
            ' Any failure inside the Try is rethrown with "DNCOS21" in front of its message and
            ' the original kept as the inner exception. Records already appended for earlier rows
            ' remain in the arrays.
            Throw New Exception("DNCOS21 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If sqlRs IsNot Nothing Then
                sqlRs.Dispose()
            End If
        End Try

        ' True is returned whenever the function completes, including when no rows matched.
        ' Failures come back as exceptions, never as False.
        DNCOS21 = True

    End Function


End Class
End Namespace
