' Builds fixed-width data-kind "36" text records from monthly figures for one prefecture over a
' range of billing months, optionally for a single insurer. DGFOS36 joins GETUF04 with GETUF05 on
' prefecture, insurer and month, then keeps only insurers present in 保険者マスタ whose 報告マスタ G_FPD is
' 1, and drops codes 901 to 914. For each row it assembles one record string and its sort keys. It
' appends them to the class-level arrays ary and keys0 to keys5 at the shared counter DCNT, so
' repeated calls accumulate records. Helper members db, Refer, GetWareki, GetWarekiYM and HIdukeWA
' come from elsewhere in the partial class.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic.FileIO


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are embedded as quoted literals and compared with TUKI by BETWEEN,
    ''' inclusive at both ends. The prefecture code, and the insurer code when given, go through
    ''' Integer.Parse while the SQL is built, outside the Try. A non-numeric value therefore throws
    ''' without the "DGFOS36" prefix.
    ''' </summary>
    Function DGFOS36(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim R_dr As System.Data.Odbc.OdbcDataReader = Nothing       'データリーダーオブジェクト

        Dim SS As String = ""               'SQL文
        Dim DDATA As String = ""            'データ

        'SQL文の作成
        SS = "select "
        ' NENDO and TUKI are later assigned to Date variables and fed to the calendar helpers, so
        ' these columns must convert to dates.
        SS = SS & " tb1.NENDO as tb1_NENDO"
        SS = SS & ",tb1.TUKI as tb1_TUKI"
        SS = SS & ",tb1.TCD as tb1_TCD"          '都道府県コード
        SS = SS & ",tb1.HCD as tb1_HCD"          '保険者(所属)コード
        SS = SS & ",tb1.G0F526 as tb1_G0F526"
        SS = SS & ",tb1.G0F527 as tb1_G0F527"
        SS = SS & ",tb1.G0F528 as tb1_G0F528"
        SS = SS & ",tb1.G0F529 as tb1_G0F529"
        SS = SS & ",tb1.G0F530 as tb1_G0F530"
        SS = SS & ",tb1.G0F531 as tb1_G0F531"
        SS = SS & ",tb1.G0F532 as tb1_G0F532"
        SS = SS & ",tb1.G0F533 as tb1_G0F533"
        SS = SS & ",tb1.G0F534 as tb1_G0F534"
        SS = SS & ",tb1.G0F535 as tb1_G0F535"
        SS = SS & ",tb1.G0F536 as tb1_G0F536"
        SS = SS & ",tb1.G0F537 as tb1_G0F537"
        SS = SS & ",tb1.G0F538 as tb1_G0F538"
        SS = SS & ",tb1.G0F539 as tb1_G0F539"
        ' G0F540 is the only column taken from GETUF05; the other thirteen amounts come from
        ' GETUF04.
        SS = SS & ",tb2.G0F540 as tb2_G0F540"

        SS = SS & " from GETUF04 as tb1 "
        ' Inner join: a GETUF04 month with no matching GETUF05 row produces no record.
        SS = SS & " inner join GETUF05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        '2019/04/17 保険者マスタ存在チェックを追加
        '2020/06/03 条件にG_FPD=1を追加
        Dim s開始年月 As String = If(g開始年月, "").Replace("'", "''")
        ' If() turns Nothing into an empty string, and doubling single quotes keeps the value
        ' inside its SQL literal.
        Dim s終了年月 As String = If(g終了年月, "").Replace("'", "''")
        ' An empty or Nothing insurer code selects every qualifying insurer in the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The prefecture code is written unquoted as an integer, so "01" becomes 1. If 報告マスタ
            ' has no row for the pair, the subquery yields NULL and the row is excluded.
            SS = SS & " where " _
            & " tb1.TUKI between '" & s開始年月 & "' and '" & s終了年月 & "' " _
            & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
            & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            & " and  (" _
            & "tb1.HCD<>'901' " _
            & "and tb1.HCD<>'902' " _
            & "and tb1.HCD<>'903' " _
            & "and tb1.HCD<>'904' " _
            & "and tb1.HCD<>'905' " _
            & "and tb1.HCD<>'906' " _
            & "and tb1.HCD<>'907' " _
            & "and tb1.HCD<>'908' " _
            & "and tb1.HCD<>'909' " _
            & "and tb1.HCD<>'910' " _
            & "and tb1.HCD<>'911' " _
            & "and tb1.HCD<>'912' " _
            & "and tb1.HCD<>'913' " _
            & "and tb1.HCD<>'914'" _
            & ")"
        Else
            ' Same filter as above plus one insurer; "012" is written as 12.
            SS = SS & " where " _
                & " tb1.TUKI between '" & s開始年月 & "' and '" & s終了年月 & "' " _
                & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                & "  and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
                & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (" _
                & "tb1.HCD<>'901' " _
                & "and tb1.HCD<>'902' " _
                & "and tb1.HCD<>'903' " _
                & "and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' " _
                & "and tb1.HCD<>'906' " _
                & "and tb1.HCD<>'907' " _
                & "and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' " _
                & "and tb1.HCD<>'910' " _
                & "and tb1.HCD<>'911' " _
                & "and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' " _
                & "and tb1.HCD<>'914'" _
                & ") "
        End If

        ' Success ends with Return True below; any failure leaves by exception.
        DGFOS36 = False         'リターン値initialize

        Try
            R_dr = db.ExecuteSql2(SS)
            If R_dr.HasRows Then
                ' Loops while Read returns True, one record per result row.
                Do Until R_dr.Read <> True
                    Dim dw_SEIKYU As Date
                    dw_SEIKYU = R_dr.Item("tb1_TUKI")
                    Dim dw_NENDO As Date
                    dw_NENDO = R_dr.Item("tb1_NENDO")
                    ' A stored OLDHCD of "0" counts as no old code.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & R_dr.Item("tb1_TCD") & " and " & "HCD" & "=" & R_dr.Item("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    ' When an old code exists it replaces HCD in the record and in keys4, e.g. HCD
                    ' 123 with OLDHCD "045" gives "045".
                    Dim tb1_HCD As String = IIf(OLDHCD <> "", OLDHCD, R_dr.Item("tb1_HCD"))

                    'カウントアップ
                    DCNT = DCNT + 1

                    'データ領域確保
                    ReDim Preserve ary(DCNT)
                    ' ReDim Preserve keeps earlier entries and sets the upper bound to DCNT. The
                    ' new record and its keys therefore share index DCNT, after anything earlier
                    ' calls stored.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '初期化
                    DDATA = ""
                    ' Fixed slices of the helpers' output; a shorter string raises
                    ' ArgumentOutOfRangeException.
                    DDATA = DDATA & GetWareki(R_dr.Item("tb1_NENDO")).Substring(5, 2)           '和暦年度
                    DDATA = DDATA & GetWarekiYM(R_dr.Item("tb1_TUKI")).Substring(5, 4)       '請求年月(和暦)
                    ' Zero-padded to two digits, e.g. 1 gives "01"; the insurer code below pads to
                    ' three, e.g. 45 gives "045".
                    DDATA = DDATA & Integer.Parse(R_dr.Item("tb1_TCD")).ToString("00").ToString           '都道府県コード
                    DDATA = DDATA & Integer.Parse(tb1_HCD).ToString("000").ToString                       '保険者(所属)コード
                    ' The trailing space is part of the two-character field.
                    DDATA = DDATA & "F "                                                      'サービス内容コード
                    DDATA = DDATA & "36"                                          'データ種別
                    DDATA = DDATA & "1"                                           'データ識別
                    ' Today's date makes output differ by run day. The next field is TUKI passed
                    ' to HIdukeWA with -3 and "M" when the billing date text is on or after
                    ' "20020601", otherwise with -2. The yyyyMMdd text compares in date order.
                    DDATA = DDATA & System.DateTime.Today.ToString("yyMMdd").ToString                                            '作成年月日
                    'ただし審査年月が2002年6月から
                    DDATA = DDATA & IIf(dw_SEIKYU.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(R_dr.Item("tb1_TUKI"), CInt(-3), "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(R_dr.Item("tb1_TUKI"), CInt(-2), "M")).Substring(5, 4))       '審査年月(和暦)
                    ' Uses the original HCD, not the old code. Codes "001" to "887" take DIV from
                    ' 保険者マスタ, others a single space. IIf evaluates both branches, so Refer runs
                    ' for every row.
                    DDATA = DDATA & IIf(R_dr.Item("tb1_HCD") >= "001" And R_dr.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & R_dr.Item("tb1_TCD") & " and " & "HCD" & "=" & R_dr.Item("tb1_HCD")), " ")  '地番区分(03低減等をセット)
                    ' Blank filler fields of 13, 13 and 8 characters.
                    DDATA = DDATA & "             "                                          '予備１
                    DDATA = DDATA & "             "                                          '予備２
                    DDATA = DDATA & "        "                                               'レセプト番号１～８桁

                    ' Each amount is a sign character, "0" when non-negative and "-" when
                    ' negative, then twelve zero-padded digits of the absolute value. For example,
                    ' -1234 gives "-000000001234" and 5 gives "0000000000005". The format rounds
                    ' away any fraction, and a value above twelve digits widens the field and
                    ' shifts every later field.
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F526") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F526") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F526") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F527") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F527") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F527") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F528") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F528") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F528") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F529") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F529") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F529") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F530") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F530") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F530") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F531") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F531") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F531") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F532") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F532") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F532") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F533") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F533") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F533") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F534") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F534") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F534") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F535") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F535") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F535") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F536") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F536") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F536") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F537") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F537") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F537") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F538") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F538") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F538") + 0)).ToString("000000000000").ToString)
                    DDATA = DDATA & IIf(R_dr.Item("tb1_G0F539") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F539") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb1_G0F539") + 0)).ToString("000000000000").ToString)
                    ' Same encoding for the GETUF05 amount, which closes the record.
                    DDATA = DDATA & IIf(R_dr.Item("tb2_G0F540") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb2_G0F540") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(R_dr.Item("tb2_G0F540") + 0)).ToString("000000000000").ToString)


                    ' keys1 holds a four-digit year, e.g. a TUKI of 2019-05-01 gives "2019".
                    If IsDBNull(dw_SEIKYU) Then
                        keys1(DCNT) = dw_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = dw_SEIKYU.ToString("yyyy")
                    End If

                    ' Classifies by the original HCD: 0 gives "2F1", 999 "2F2", 888 "2F3", and
                    ' anything else "2F4".
                    keys2(DCNT) = IIf(R_dr.Item("tb1_HCD") = 0, "2F1", IIf(R_dr.Item("tb1_HCD") = 999, "2F2", IIf(R_dr.Item("tb1_HCD") = 888, "2F3", "2F4")))
                    ' Same two-digit prefecture text as in the record.
                    keys3(DCNT) = Integer.Parse(R_dr.Item("tb1_TCD")).ToString("00").ToString                           '交換情報識別番号
                    ' Uses the possibly substituted code, so keys4 matches the record's insurer
                    ' field.
                    keys4(DCNT) = Integer.Parse(tb1_HCD).ToString("000").ToString
                    ' Matches the data-kind field written into the record.
                    keys5(DCNT) = "36"                                            'データ内容


                    ' Stored at the same index as its keys so callers can order records by them.
                    ary(DCNT) = DDATA                           'データセット

                Loop
            End If

        Catch ex As Exception
            '2020/03/18 古いログ出力削除
            Throw New Exception("DGFOS36 " + ex.Message, ex)

        Finally
            ' Runs after normal completion and after an exception; the reader is still Nothing if
            ' ExecuteSql2 failed.
            If R_dr IsNot Nothing Then
                R_dr.Dispose()
            End If

        End Try

        ' Reached when the query ran, even if it returned no rows and DCNT did not change.
        Return True
    End Function


End Class
End Namespace
