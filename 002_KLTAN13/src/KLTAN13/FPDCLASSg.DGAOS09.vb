' Builds fixed-width text records for a treatment statistics report from table GETUA0, one record
' per matching row, and appends them to arrays held by the class. DGAOS09 composes a query
' filtered by month range, prefecture and, when given, insurer. It keeps only insurers present in
' the insurer master and flagged for reporting, then turns each row into a key area followed by
' signed amount fields. Each record goes into ary at the newly grown DCNT index, with its keys in
' keys1 through keys5 at the same index, so callers must read the counter and these arrays
' together. DigitCode guards the numeric codes that are spliced into the SQL without quotes.
Imports System.Web.HttpContext
Imports KLTAN13.FPDCLASS
Imports System.IO.Compression
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Security.Principal
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '/* 施術患者統計（報告書用改ページ版） */
    Public Function DGAOS09(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim objDr As OdbcDataReader = Nothing

        Dim strSQL As String = ""

        Dim VB_OUT As String = ""

        ''中繰り出し
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"          '都道府県コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"          '保険コード
        strSQL = strSQL & ",tb1.G0A121 as tb1_G0A121"     '一般_往療距離
        strSQL = strSQL & ",tb1.G0A122 as tb1_G0A122"     '一般_往療料
        strSQL = strSQL & ",tb1.G0A123 as tb1_G0A123"     '一般_超過保険
        strSQL = strSQL & ",tb1.G0A124 as tb1_G0A124"     '一般_超過利用者負担額
        strSQL = strSQL & ",tb1.G0A125 as tb1_G0A125"     '一般_新規施術機関
        strSQL = strSQL & ",tb1.G0A126 as tb1_G0A126"     '一般_区分支給支分(照会中)
        strSQL = strSQL & ",tb1.G0A127 as tb1_G0A127"     '一般_区分支給(調査対象外)
        strSQL = strSQL & ",tb1.G0A128 as tb1_G0A128"     '一般_追加施設基準療養費
        strSQL = strSQL & ",tb1.G0A129 as tb1_G0A129"     '一般_支払差額
        strSQL = strSQL & ",tb1.G0A130 as tb1_G0A130"     '一般_超過保険外併用
        strSQL = strSQL & ",tb1.G0A131 as tb1_G0A131"     '一般_超過移送軽費
        strSQL = strSQL & ",tb1.G0A132 as tb1_G0A132"     '一般_支払差額（移送）
        strSQL = strSQL & " from GETUA0 as tb1 "


        ' An empty insurer code selects every insurer of the prefecture. Both branches also
        ' require G_FPD=1 in 報告マスタ and exclude HCD codes 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted, with any single quote doubled. The prefecture code goes
            ' in unquoted, so DigitCode must reject anything but digits.
            strSQL = strSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and   tb1.TCD=" & DigitCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
                            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                            & " and   HCD=tb1.HCD)=1" _
                            & "" _
                            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else

            ' This is the same filter as the other branch, plus an exact match on the insurer
            ' code, which is also checked by DigitCode.
            strSQL = strSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and   tb1.TCD=" & DigitCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
                            & "   and   tb1.HCD=" & DigitCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") _
                            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                            & " and   HCD=tb1.HCD)=1" _
                            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGAOS09 = False

        Try
            objDr = db.ExecuteSql2(strSQL)
            ' When no rows match, DCNT and the arrays stay unchanged and the function still
            ' returns True.
            If objDr.HasRows Then
                While (objDr.Read)
                    Dim FMK_TUKI As Date = objDr("tb1_TUKI")
                    Dim FMK_NENDO As Date = objDr("tb1_NENDO")

                    ' OLDHCD is looked up for this row's TCD and HCD, and "0" counts as no old
                    ' code. For example, OLDHCD "0" with HCD "12" gives HCDL "12", written later
                    ' as "012".
                    Dim HCDS As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & objDr("tb1_TCD") & " and " & "HCD=" & objDr("tb1_HCD"))

                    If HCDS = "0" Then
                        HCDS = ""
                    End If
                    Dim HCDL As String = IIf(HCDS <> "", HCDS, objDr("tb1_HCD"))

                    ' DCNT grows by one and every array is resized to it, so index DCNT is the new
                    ' slot. keys0 is resized but not written here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The key area is built at fixed widths: era year 2, month 4, prefecture 2,
                    ' insurer 3, "A " 2, "09" 2, "1" 1, today's yyMMdd 6, month 4, and DIV 1.
                    VB_OUT = ""
                    '                          年号
                    VB_OUT = VB_OUT & GetWareki(objDr("tb1_NENDO")).Substring(5, 2)
                    '                          年月
                    VB_OUT = VB_OUT & GetWarekiYM(objDr("tb1_TUKI")).Substring(5, 4)
                    '																都道府県
                    VB_OUT = VB_OUT & Int32.Parse(objDr("tb1_TCD")).ToString("00").ToString
                    '																保険者
                    VB_OUT = VB_OUT & Int32.Parse(HCDL).ToString("000").ToString
                    '                          Ａ
                    VB_OUT = VB_OUT & "A "
                    '                          施術主体
                    VB_OUT = VB_OUT & "09"
                    '                          数字
                    VB_OUT = VB_OUT & "1"

                    '                          処理区分
                    VB_OUT = VB_OUT & Date.Today.ToString("yyMMdd").ToString
                    '                          和暦年度
                    VB_OUT = VB_OUT & GetWarekiYM(objDr("tb1_TUKI")).Substring(5, 4)
                    '                          追加区分

                    VB_OUT = VB_OUT & IIf(objDr("tb1_HCD") >= "001" And objDr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & objDr("tb1_TCD") & " and " & "HCD" & "=" & objDr("tb1_HCD")), " ")

                    '/* ここまでKEYエリア
                    VB_OUT = VB_OUT & "             "
                    ' Together with the run just above, these literals add 34 blanks (13+13+8)
                    ' after the key area, so the amounts start at a fixed offset.
                    VB_OUT = VB_OUT & "             "
                    VB_OUT = VB_OUT & "        "

                    ' Each amount field is 13 characters: "0" for zero or positive or "-" for
                    ' negative, then the absolute value padded to 12 digits. For example, -1500
                    ' gives "-000000001500" and 350 gives "0000000000350". Adding 0 forces a
                    ' numeric comparison. A value over 12 digits widens the field and shifts every
                    ' later field.
                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A121") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A121") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A121") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A122") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A122") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A122") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A123") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A123") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A123") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A124") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A124") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A124") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A125") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A125") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A125") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A126") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A126") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A126") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A127") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A127") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A127") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A128") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A128") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A128") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A129") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A129") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A129") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A130") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A130") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A130") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A131") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A131") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A131") + 0)).ToString("000000000000").ToString)

                    VB_OUT = VB_OUT & IIf(objDr("tb1_G0A132") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(objDr("tb1_G0A132") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(objDr("tb1_G0A132") + 0)).ToString("000000000000").ToString)

                    ' Three zero-filled 13-character fields follow the twelve amounts, so every
                    ' record has the same length when the amounts fit in 12 digits.
                    VB_OUT = VB_OUT & "0000000000000"
                    VB_OUT = VB_OUT & "0000000000000"
                    VB_OUT = VB_OUT & "0000000000000"

                    If IsDBNull(FMK_TUKI) Then
                        keys1(DCNT) = FMK_NENDO.ToString("yyyy")
                    Else
                        ' keys1 takes the four-digit calendar year of the month column.
                        keys1(DCNT) = FMK_TUKI.ToString("yyyy")
                    End If
                    ' HCD is compared as a number here: 0 gives "2A1", 999 gives "2A2", 888 gives
                    ' "2A3", and any other code gives "2A4".
                    keys2(DCNT) = IIf(objDr("tb1_HCD") = 0, "2A1", IIf(objDr("tb1_HCD") = 999, "2A2", IIf(objDr("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Int32.Parse(objDr("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the prefecture and insurer parts of the key area,
                    ' including the old-code substitution.
                    keys4(DCNT) = Int32.Parse(HCDL).ToString("000").ToString
                    keys5(DCNT) = "09"


                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = VB_OUT
                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGAOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If objDr IsNot Nothing Then
                objDr.Dispose()
            End If
        End Try
        ' This is reached only when no exception occurred, after every row has been appended.
        DGAOS09 = True
    End Function

    ''' <summary>
    ''' Returns the code unchanged when it is a non-empty run of ASCII digits and throws
    ''' ArgumentException otherwise, naming the offending parameter.
    ''' </summary>
    Private Shared Function DigitCode(ByVal value As String, ByVal paramName As String) As String
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentException("数値コードではありません。", paramName)
        End If
        For Each c As Char In value
            ' Only the characters '0' to '9' pass, so signs, spaces and full-width digits are
            ' rejected. For example, "13" passes and "1 3" throws.
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値コードではありません。", paramName)
            End If
        Next
        ' Leading zeros are kept, so "013" goes into the SQL as written.
        Return value
    End Function
End Class
End Namespace
