' Builds the fixed-width records of form 1-8 of the FPD benefit-status file from the monthly
' totals table GETUC03, for a month range and prefecture and optionally one insurer. For each
' matching row it assembles one record string: era-based year and month, prefecture and insurer
' codes, fixed markers, today's date, a block month, a division number, blank padding and fifteen
' signed 13-character amounts. Each record goes into ary at index DCNT, and key values go into
' keys1 to keys5 at the same index. DCNT and these arrays are not local, so each call extends
' whatever earlier calls stored. The method returns True after reading every row, or throws with
' "DGCOS18" prefixed to the message.
Imports System.Management
Imports System.Data.Odbc
Imports System.IO.Compression
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ' *****************************************************************************************
    '   FPD給付状況提供ファイル作成（様式１－８」
    '
    ' *****************************************************************************************
    Public Function DGCOS18(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim WHCD As String
        ' Reader for the query result; declared outside the Try so the Finally block can dispose
        ' it.
        Dim s As OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim WKEY As String = ""

        ' Selects the year, month, prefecture and insurer codes plus the fifteen amount columns
        ' G0C256 to G0C270, which fill the fifteen amount fields of each record in the same order.
        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.G0C256 as tb1_G0C256"
        sSQL &= ",tb1.G0C257 as tb1_G0C257"
        sSQL &= ",tb1.G0C258 as tb1_G0C258"
        sSQL &= ",tb1.G0C259 as tb1_G0C259"
        sSQL &= ",tb1.G0C260 as tb1_G0C260"
        sSQL &= ",tb1.G0C261 as tb1_G0C261"
        sSQL &= ",tb1.G0C262 as tb1_G0C262"
        sSQL &= ",tb1.G0C263 as tb1_G0C263"
        sSQL &= ",tb1.G0C264 as tb1_G0C264"
        sSQL &= ",tb1.G0C265 as tb1_G0C265"
        sSQL &= ",tb1.G0C266 as tb1_G0C266"
        sSQL &= ",tb1.G0C267 as tb1_G0C267"
        sSQL &= ",tb1.G0C268 as tb1_G0C268"
        sSQL &= ",tb1.G0C269 as tb1_G0C269"
        sSQL &= ",tb1.G0C270 as tb1_G0C270"

        sSQL &= " from GETUC03 as tb1 "
        ' An empty insurer number selects every reporting insurer in the prefecture; otherwise the
        ' Else branch adds an HCD filter. In both cases the insurer must exist in 保険者マスタ for that
        ' prefecture, must have G_FPD = 1 in 報告マスタ, and codes 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' 都道府県で出力
            sSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
            "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
    " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Single quotes in the month strings are doubled so they stay inside the SQL literals.
            ' Val turns the codes into numbers, so "013" becomes 13 and non-numeric text becomes
            ' 0.
            sSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
            "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
            "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
    " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS18 = False

        Try
            ' The returned reader is disposed in the Finally block even if a later step throws.
            s = db.ExecuteSql2(sSQL)
            ' With no matching rows nothing is appended and the method still returns True.
            If s.HasRows Then
                While s.Read
                    Dim g対象年月 As Date = s("tb1_TUKI")  '対象年月
                    Dim g年度 As Date = s("tb1_NENDO")  '年度

                    ' Looks up an old insurer number in 保険者マスタ for this prefecture and insurer.
                    WHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & s("tb1_TCD") & " and " & "HCD=" & s("tb1_HCD"))
                    ' "0" counts as no old number.
                    If WHCD = "0" Then
                        WHCD = ""
                    End If
                    ' An old number replaces the current code in the record and in keys4. For
                    ' example, OLDHCD "45" gives "045" in both places.
                    Dim w保険者番号 As String = IIf(WHCD <> "", WHCD, s("tb1_HCD"))

                    ' Grows every array by one slot so that index DCNT exists before it is written
                    ' below.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WKEY = ""
                    WKEY &= GetWareki(s("tb1_NENDO")).Substring(5, 2)     '            '年度は和暦で２桁
                    WKEY &= GetWarekiYM(s("tb1_TUKI")).Substring(5, 4)   ' 年月は和暦で４桁

                    WKEY &= Integer.Parse(s("tb1_TCD")).ToString("00").ToString          ' 都道府県番号は２桁
                    WKEY &= Integer.Parse(w保険者番号).ToString("000").ToString            ' 保険者番号は３桁

                    WKEY &= "C "          ' 「C」固定

                    WKEY &= "18"          ' 移送費給付状況提供ファイル 内番号

                    WKEY &= "1"           ' 1固定

                    ' Today's date as yyMMdd, so records built on different days differ in this
                    ' field.
                    WKEY &= Date.Today.ToString("yyMMdd").ToString               '  処理年月
                    ' 業務発生情報の開始ブロック
                    WKEY &= IIf((g対象年月.ToString("yyyyMMdd").ToString >= "20020601" And _
                    ((s("tb1_HCD") >= 1 And s("tb1_HCD") <= 299) Or s("tb1_HCD") = 999)), GetWarekiYM(HIdukeWA(s("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(s("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' 業務発生情報の終了ブロック
                    '退避要　2009.12.2 ②発見分-----------------------START
                    WKEY &= IIf((s("tb1_HCD") >= "001" And s("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & s("tb1_TCD") & " and " & "HCD" & "=" & s("tb1_HCD")), " ")          '  広域内部番号１
                    '退避要　2009.12.2 ②発見分-----------------------END

                    WKEY &= "             "   ' 保険者名２４桁
                    ' Blank fields keep the amount fields at fixed positions.
                    WKEY &= "             "   ' 適用事業者名２４桁
                    WKEY &= "        "        ' ブランク８桁

                    '1
                    WKEY &= IIf(s("tb1_G0C256") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C256") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C256") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（１総括のうち、１－（５）の人員の額
                    '2
                    WKEY &= IIf(s("tb1_G0C257") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C257") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C257") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（１総括のうち、１－（６）の費用の額
                    '3
                    WKEY &= IIf(s("tb1_G0C258") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C258") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C258") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（１総括のうち、１－（７）の計の額
                    '4
                    WKEY &= IIf(s("tb1_G0C259") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C259") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C259") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（８）の人員の額
                    '5
                    WKEY &= IIf(s("tb1_G0C260") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C260") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C260") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（９）の費用の額
                    '6
                    WKEY &= IIf(s("tb1_G0C261") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C261") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C261") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（１０）の計の額
                    '7
                    WKEY &= IIf(s("tb1_G0C262") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C262") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C262") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（１１）の人員の額
                    '8
                    WKEY &= IIf(s("tb1_G0C263") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C263") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C263") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（１２）の費用の額
                    '9
                    WKEY &= IIf(s("tb1_G0C264") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C264") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C264") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（２総括のうち、２－（１３）の計の額
                    '10
                    WKEY &= IIf(s("tb1_G0C265") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C265") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C265") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１４））の人員の額
                    '11
                    WKEY &= IIf(s("tb1_G0C266") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C266") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C266") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１５））の費用の額
                    '12
                    WKEY &= IIf(s("tb1_G0C267") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C267") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C267") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１６））の計の額
                    '13
                    WKEY &= IIf(s("tb1_G0C268") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C268") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C268") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１７））の人員の額
                    '14
                    WKEY &= IIf(s("tb1_G0C269") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C269") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C269") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１８））の費用の額
                    '15
                    WKEY &= IIf(s("tb1_G0C270") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_G0C270") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(s("tb1_G0C270") + 0)).ToString("000000000000").ToString) '  移送費（９９様式２－４（３総括のうち、３－（１９））の計の額

                    If IsDBNull(g対象年月) Then
                        ' keys1 holds a four-digit Western year taken from the date values read
                        ' above.
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = g対象年月.ToString("yyyy")
                    End If
                    ' Classifies the insurer code: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3", and any other code gives "2C4".
                    keys2(DCNT) = IIf(s("tb1_HCD") = 0, "2C1", IIf(s("tb1_HCD") = 999, "2C2", IIf(s("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 use the same two-digit and three-digit formatting as the
                    ' record, so the keys match the codes inside ary at the same index.
                    keys3(DCNT) = Integer.Parse(s("tb1_TCD")).ToString("00").ToString          ' 都道府県番号は２桁
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString            ' 保険者番号は３桁
                    keys5(DCNT) = "18"          ' 移送費給付状況提供ファイル 内番号
                    ' Stores the finished record at the same index as its keys.
                    ary(DCNT) = WKEY
                End While
            End If

        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original exception as the inner
            ' exception.
            Throw New Exception("DGCOS18 " & ex.Message, ex)
        Finally
            If s IsNot Nothing Then
                s.Dispose()
            End If
        End Try
        ' Reached only when no exception escaped, so a successful call returns True even when no
        ' rows matched.
        DGCOS18 = True

    End Function

End Class
End Namespace
