' Reads yearly rows from NENF02 for one prefecture, and optionally one insurer, and turns each row
' into a fixed-width text record. DNFOS17 builds a filtered query and reads it row by row, looking
' up a replacement insurer code and a division digit through Refer. It appends each record to the
' class-level array ary, with sort or grouping keys in keys1 to keys5, all at the same index DCNT.
' DNFOS17NumericCode checks the prefecture and insurer codes before they go into the SQL text.
' DCNT and the arrays are shared class state, so repeated calls keep adding entries after the ones
' already there.
Option Explicit On
Imports System.Web
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever it returns normally. Any database or conversion failure is raised as
    ''' an exception instead of giving False. Results are not returned; they are appended to ary and
    ''' keys1 to keys5.
    ''' </summary>
    Public Function DNFOS17(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rc As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim stSql As String = ""
        Dim stROW As String = ""
        ' This is the insurer code written into the record. It comes from OLDHCD when a mapping
        ' exists, otherwise from the row's own HCD.
        Dim W保険者番号 As String

        '振替データ（年度、都道府県番号、保険者番号、国庫金額ー国保)
        stSql = "select "
        stSql += " tb1.NENDO as tb1_NENDO"
        stSql += ",tb1.TCD as tb1_TCD"
        stSql += ",tb1.HCD as tb1_HCD"
        ' N0F241 to N0F255 are the fifteen amount columns. Each becomes one 13-character signed
        ' field in the record, in this order.
        stSql += ",tb1.N0F241 as tb1_N0F241"
        stSql += ",tb1.N0F242 as tb1_N0F242"
        stSql += ",tb1.N0F243 as tb1_N0F243"
        stSql += ",tb1.N0F244 as tb1_N0F244"
        stSql += ",tb1.N0F245 as tb1_N0F245"
        stSql += ",tb1.N0F246 as tb1_N0F246"
        stSql += ",tb1.N0F247 as tb1_N0F247"
        stSql += ",tb1.N0F248 as tb1_N0F248"
        stSql += ",tb1.N0F249 as tb1_N0F249"
        stSql += ",tb1.N0F250 as tb1_N0F250"
        stSql += ",tb1.N0F251 as tb1_N0F251"
        stSql += ",tb1.N0F252 as tb1_N0F252"
        stSql += ",tb1.N0F253 as tb1_N0F253"
        stSql += ",tb1.N0F254 as tb1_N0F254"
        stSql += ",tb1.N0F255 as tb1_N0F255"
        ' TUKI is optional per row. When it is present, its year replaces the NENDO year in keys1.
        stSql += ",tb1.TUKI As tb1_TUKI"

        stSql += " from NENF02 as tb1 "

        ' Both branches share the same filters; the second only adds an exact HCD match. The 報告マスタ
        ' subquery must give N_FPD = 1. If it finds no row, the comparison is NULL and the row is
        ' dropped. HCD values 901 to 914 are always excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted literals with single quotes doubled. The prefecture code
            ' goes in unquoted, so it must pass the digit check first.
            stSql += " where " &
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                        "  and   tb1.TCD=" & DNFOS17NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & " " &
                        "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
                        "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " &
                        "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                        "and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            stSql += " where " &
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                        "  and   tb1.TCD=" & DNFOS17NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & " " &
                        "  and   tb1.HCD=" & DNFOS17NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") & " " &
                        "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
                        "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " &
                        "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                        "and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        rc = False

        Try
            ' The reader is opened before the loop and closed in Finally, even when building a
            ' record throws.
            dr = db.ExecuteSql2(stSql, -1)
            'データが取得できた場合
            If dr.HasRows = True Then
                While dr.Read = True
                    Dim W1日 As Date = Nothing
                    '連月の「年度」から「処理年月」のセット
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        W1日 = CDate(dr("tb1_TUKI"))
                    End If

                    ' NENDO must convert to a Date. A NULL or unparseable value throws, and the
                    ' whole call fails with the DNFOS17 prefix.
                    Dim W年度 As Date = CDate(dr("tb1_NENDO"))

                    '振替時の保険者番号対応ＭＡＰ
                    Dim w保険者No As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as no mapping. For example, OLDHCD "45"
                    ' gives insurer code "045", while "0" or empty falls back to HCD.
                    If w保険者No = "0" Then
                        w保険者No = ""
                    End If
                    W保険者番号 = IIf(w保険者No <> "", w保険者No, dr("tb1_HCD"))

                    ' Every array grows by one, and the new row goes at the incremented DCNT
                    ' index. This keeps ary and the key arrays aligned by index. keys0 is resized
                    ' here but not filled.
                    DCNT = DCNT + 1
                    ReDim Preserve ary( DCNT )
                    ReDim Preserve keys0( DCNT )
                    ReDim Preserve keys1( DCNT )
                    ReDim Preserve keys2( DCNT )
                    ReDim Preserve keys3( DCNT )
                    ReDim Preserve keys4( DCNT )
                    ReDim Preserve keys5( DCNT )

                    stROW = ""
                    ' The record begins with two characters taken from position 5 of the GetWareki
                    ' result for NENDO.
                    stROW += GetWareki(dr("tb1_NENDO")).Substring(5, 2)  '事業年度

                    stROW += "0000"    '報告者符号

                    stROW += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString  '都道府県コード

                    ' W保険者番号 must parse as an integer. It is zero-padded to three digits, so 7
                    ' becomes "007". A value of 1000 or more widens the field.
                    stROW += Integer.Parse(W保険者番号).ToString("000").ToString  '保険者コー

                    stROW += "F "     'データ識別

                    stROW += "17"     'データ種別

                    stROW += "2"     'データ区分

                    ' The creation date is the run date, not a date from the data. Output from the
                    ' same data differs between days.
                    stROW += Date.Today.ToString("yyMMdd").ToString()  '作成年月日

                    stROW += "0000"

                    ' HCD 0, 888 and 999 get division "0". Every other insurer gets the DIV value
                    ' from 保険者マスタ via Refer, formatted as a single digit.
                    stROW &= IIf((dr("tb1_HCD") = 0) Or (dr("tb1_HCD") = 888) Or (dr("tb1_HCD") = 999),
                                 "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())

                    '空白１３バイト
                    stROW += "             "

                    '空白１３バイト
                    stROW += "             "

                    '空白８バイト
                    stROW += "        "

                    ' Each amount field is a sign character followed by 12 zero-padded digits of
                    ' the absolute value. For example, -1234 becomes "-000000001234" and 500
                    ' becomes "0000000000500". A value over 12 digits makes the field, and the
                    ' record, longer.
                    stROW &= IIf((dr("tb1_N0F241") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F241") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F241") + 0)).ToString("000000000000")
                     )
                    stROW &= IIf((dr("tb1_N0F242") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F242") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F242") + 0)).ToString("000000000000")
                     )
                    stROW &= IIf((dr("tb1_N0F243") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F243") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F243") + 0)).ToString("000000000000")
                     )
                    stROW &= IIf((dr("tb1_N0F244") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F244") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F244") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F245") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F245") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F245") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F246") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F246") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F246") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F247") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F247") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F247") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F248") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F248") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F248") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F249") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F249") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F249") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F250") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F250") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F250") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F251") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F251") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F251") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F252") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F252") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F252") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F253") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F253") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F253") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F254") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F254") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F254") + 0)).ToString("000000000000")
                     )

                    stROW &= IIf((dr("tb1_N0F255") + 0) >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F255") + 0)).ToString("000000000000"),
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F255") + 0)).ToString("000000000000")
                     )

                    ' W1日 is still Nothing only when TUKI was NULL, so the year then falls back to
                    ' NENDO.
                    If W1日 = Nothing Then
                        keys1(DCNT) = W年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = W1日.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "161", 999 to "162" and 888 to "163". Every other insurer maps
                    ' to "261".
                    keys2(DCNT) = CStr(IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162",
                                 IIf(dr("tb1_HCD") = 888, "163", "261"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString                         '都道府県番号
                    ' This uses the same mapped insurer code as the record, so keys4 matches
                    ' characters 7 to 9 of the record text.
                    keys4(DCNT) = Integer.Parse(W保険者番号).ToString("000").ToString '保険者コー
                    keys5(DCNT) = "17" 'データ種別
                    ' The record is stored last, after all keys at the same index are set.
                    ary( DCNT ) = stROW

                End While

            End If
        Catch ex As Exception
            ' The original exception stays as InnerException. Its message is prefixed so callers
            ' can tell which record type failed.
            Throw New Exception("DNFOS17 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        rc = True

        Return (rc)

    End Function

    ''' <summary>
    ''' Trims the input and rejects null, empty or any non-digit character, including a sign or a
    ''' space inside the value. For example, " 13 " returns "13" and "1a" throws ArgumentException.
    ''' Only digits reach the SQL text, which is why the codes can be inserted without quotes.
    ''' </summary>
    Private Shared Function DNFOS17NumericCode(ByVal value As String, ByVal paramName As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 Then
            Throw New ArgumentException("DNFOS17 " & paramName, paramName)
        End If
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DNFOS17 " & paramName, paramName)
            End If
        Next
        Return s
    End Function

End Class
End Namespace
