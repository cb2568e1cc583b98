' Builds fixed-width report lines from NENF0 rows for a span of years and one prefecture code,
' and, when an insurer number is given, for that insurer only. The query keeps only rows whose
' insurer is in 保険者マスタ, whose 報告マスタ N_FPD is 1, and whose HCD is not one of the listed 901–914
' codes. Each row becomes one line: header fields, then fifteen signed 13-character amounts. The
' line is stored in the class-level ary array, and its grouping keys go into keys1 to keys5 at the
' same DCNT index, so these arrays grow in step.
Option Strict Off
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30   '総括表作成用クラス
#Region "FPD(OUTPUT)"  '【出力】一般はり（様式第１２－６号）
    ''' <summary>
    ''' The caller sees either True or an exception: any failure is rethrown from the Catch, so the
    ''' False set before the Try never comes back.
    ''' </summary>
    Public Function DNFOS12(ByVal g開始年度 As String, ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose whatever reader was opened.
        Dim dbc As System.Data.Odbc.OdbcDataReader = Nothing
        Dim s文 As String = ""
        Dim ss As String = ""

        s文 = "select "
        s文 += " tb1.NENDO as tb1_NENDO"
        s文 += ",tb1.TCD as tb1_TCD"
        s文 += ",tb1.HCD as tb1_HCD"
        s文 += ",tb1.N0F166 as tb1_N0F166"
        s文 += ",tb1.N0F167 as tb1_N0F167"
        s文 += ",tb1.N0F168 as tb1_N0F168"
        s文 += ",tb1.N0F169 as tb1_N0F169"
        s文 += ",tb1.N0F170 as tb1_N0F170"
        s文 += ",tb1.N0F171 as tb1_N0F171"
        s文 += ",tb1.N0F172 as tb1_N0F172"
        s文 += ",tb1.N0F173 as tb1_N0F173"
        s文 += ",tb1.N0F174 as tb1_N0F174"
        s文 += ",tb1.N0F175 as tb1_N0F175"
        s文 += ",tb1.N0F176 as tb1_N0F176"
        s文 += ",tb1.N0F177 as tb1_N0F177"
        s文 += ",tb1.N0F178 as tb1_N0F178"
        s文 += ",tb1.N0F179 as tb1_N0F179"
        s文 += ",tb1.N0F180 as tb1_N0F180"
        s文 += ",tb1.TUKI As tb1_TUKI"
        s文 += " from NENF0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture that passes the
        ' remaining filters.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled before quoting. The prefecture code
            ' goes through Val, so "13" gives 13 and non-numeric text gives 0.
            s文 += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                   "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
                   "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter, plus HCD equal to Val of the insurer number, so "022" matches HCD 22.
            s文 += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & _
                   "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                   "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
                   "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNFOS12 = False
        Try
            '実行
            dbc = db.ExecuteSql2(s文, -1)
            '該当データがある場合
            If dbc.HasRows Then
                ' Runs once per returned row until Read reports no more rows.
                Do Until dbc.Read = False
                    ' DateTime(0) equals Nothing for a Date, so the check before the keys1
                    ' assignment can tell that TUKI was null.
                    Dim old年度 As New DateTime(0)
                    If IsDBNull(dbc("tb1_TUKI")) = False Then
                        old年度 = CDate(dbc("tb1_TUKI"))
                    End If
                    Dim ws年度 As New Date
                    ' Option Strict Off allows the implicit conversion of NENDO to Date here; text
                    ' that cannot convert throws into the Catch.
                    ws年度 = dbc("tb1_NENDO")

                    '特別処理▼▼▼2016/4/7CHG▼▼▼▼▼▼

                    Dim Ws古HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbc("tb1_TCD") & " and " & "HCD=" & dbc("tb1_HCD"))
                    ' An OLDHCD of "0" counts as having no older code.
                    If Ws古HCD = "0" Then   ''新HCD22002で入力されているレコードの処理
                        Ws古HCD = ""
                    End If
                    ' WsHCD is the older code when one exists, otherwise the row's own HCD. It is
                    ' used for the output line and keys4, while the Refer lookups still use the
                    ' row's own HCD.
                    Dim WsHCD As String = IIf(Ws古HCD <> "", Ws古HCD, dbc("tb1_HCD"))

                    ' DCNT is incremented before the ReDim, so the new row always lands at index
                    ' DCNT. keys0 is resized here but never assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'OUTPUT(ファイル出力用）
                    ss = ""

                    ''一般区分(1)'2/2                              '①入院外+歯科 ②レセデータより算出
                    ss += GetWareki(dbc("tb1_NENDO")).Substring(5, 2)
                    ss += "0000"
                    ' Pads the prefecture code to two digits, so 7 becomes "07". Non-integer text
                    ' makes Int32.Parse throw.
                    ss += Int32.Parse(dbc("tb1_TCD")).ToString("00").ToString                 '①入院外+歯科 ②レセデータより算出
                    ' Pads to three digits, so 22 becomes "022".
                    ss += Int32.Parse(WsHCD).ToString("000").ToString      '①入院外+歯科 ②レセデータより算出
                    ss += "F "                              '①入院外+歯科 ②レセデータより算出
                    ss += "12"

                    ''表番号
                    ss += "2"                               ''規定値
                    ' Uses the run date as yyMMdd, so the same data gives different lines on
                    ' different days.
                    ss += Date.Today.ToString("yyMMdd").ToString                     '③システム時刻より作成
                    ss += "0000"                            ''規定値

                    '保険者番号(8)'
                    ss += IIf(dbc("tb1_HCD") = 0 Or dbc("tb1_HCD") = 888 Or dbc("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dbc("tb1_TCD") & " And " & "HCD" & "=" & dbc("tb1_HCD")) + 0).ToString("0").ToString())

                    '増減点(1)'1/1
                    ss += "             "       ''配列にそろえる
                    ss += "             "       ''配列にそろえる
                    ss += "        "
                    'Ⅰ(表彰患者等を除く患者に係る件数) (58)'12/12
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F166") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F166"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F166"))).ToString("000000000000")),
                                "0000000000000")                 'tb1_N0F166
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F167") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F167"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F167"))).ToString("000000000000")),
                                "0000000000000")
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F168") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F168"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F168"))).ToString("000000000000")),
                                "0000000000000")
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F169") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F169"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F169"))).ToString("000000000000")),
                                "0000000000000")
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F170") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F170"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F170"))).ToString("000000000000")),
                                "0000000000000")
                    ss += If(ws年度.ToString("yyyyMMdd") <= "20010101",
                              IIf(dbc("tb1_N0F171") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F171"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F171"))).ToString("000000000000")),
                                "0000000000000")
                    ' The remaining nine fields are always written in the same signed format. IIf
                    ' evaluates both of its arms, so Decimal.Parse runs on the value either way.
                    ss += IIf(dbc("tb1_N0F172") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F172"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F172"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F173") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F173"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F173"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F174") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F174"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F174"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F175") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F175"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F175"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F176") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F176"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F176"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F177") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F177"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F177"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F178") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F178"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F178"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F179") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F179"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F179"))).ToString("000000000000"))
                    ss += IIf(dbc("tb1_N0F180") >= 0, "0" + Abs(Decimal.Parse(dbc("tb1_N0F180"))).ToString("000000000000"), "-" + Abs(Decimal.Parse(dbc("tb1_N0F180"))).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when TUKI was present, otherwise from NENDO;
                    ' a TUKI in 2015 gives "2015".
                    If old年度 = Nothing Then
                        keys1(DCNT) = ws年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = old年度.ToString("yyyy")
                    End If

                    ' keys2 is "161" for HCD 0, "162" for 999, "163" for 888, and "261" for every
                    ' other HCD.
                    keys2(DCNT) = IIf(dbc("tb1_HCD") = 0, "161", IIf(dbc("tb1_HCD") = 999, "162", IIf(dbc("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Int32.Parse(dbc("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(WsHCD).ToString("000").ToString
                    ' This constant matches the "12" written into the line header.
                    keys5(DCNT) = "12"
                    ' Stores the line at the same index as its keys, so ary(i) and keys1(i) to
                    ' keys5(i) describe the same row.
                    ary(DCNT) = ss
                Loop

            End If

            'エラー処理
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("DNFOS12 " & ex.Message, ex)

        Finally
            '   データリーダーがnull出ない場合データリーダーを閉じる
            If dbc IsNot Nothing Then
                ' Runs on both success and failure, so the reader is released before the function
                ' exits.
                dbc.Dispose()
            End If

        End Try

        ' Also reached when the query returns no rows, in which case DCNT and the arrays are left
        ' unchanged.
        DNFOS12 = True
    End Function

#End Region
End Class

End Namespace
