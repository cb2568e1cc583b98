' Reads rows of the NENB県 table for a range of years and one prefecture code, optionally narrowed
' to one insurer code, and turns each row into a fixed-width text record. DNBOSK28 appends each
' record to the class-level array ary and fills matching sort keys in keys1 to keys5. All of these
' arrays grow together through the shared counter DCNT, so records added by earlier calls on the
' same instance are kept. Database access goes through the class member db, and any failure while
' reading is rethrown with the method name in front of the message.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '----------------------------------------------------
    '　保健事業
    '----------------------------------------------------
    Public Function DNBOSK28(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""
        '抽出
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.N0B406 as tb1_N0B406"
        sql += ",tb1.N0B407 as tb1_N0B407"
        sql += ",tb1.N0B408 as tb1_N0B408"
        sql += ",tb1.N0B409 as tb1_N0B409"
        sql += ",tb1.N0B410 as tb1_N0B410"
        sql += ",tb1.N0B411 as tb1_N0B411"
        sql += ",tb1.N0B412 as tb1_N0B412"
        sql += ",tb1.N0B413 as tb1_N0B413"
        sql += ",tb1.N0B414 as tb1_N0B414"
        sql += ",tb1.N0B415 as tb1_N0B415"
        sql += ",tb1.N0B416 as tb1_N0B416"
        sql += ",tb1.N0B417 as tb1_N0B417"
        sql += ",tb1.N0B418 as tb1_N0B418"
        sql += ",tb1.N0B419 as tb1_N0B419"
        sql += ",tb1.N0B420 as tb1_N0B420"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB県 as tb1 "

        ' The prefecture and insurer codes are pasted into the SQL without quotes, so they must be
        ' numeric. An empty insurer code is allowed and means all insurers of the prefecture. Only
        ' the year bounds are quoted, with embedded single quotes doubled.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Throw New ArgumentException("DNBOSK28 invalid code")
        End If

        ' Both branches keep only rows whose insurer exists in 保険者マスタ for the same prefecture and
        ' whose 報告マスタ row has N_FPD equal to 1; the second branch adds the insurer filter. The
        ' between test compares the year bounds as quoted text.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where  tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " + _
           "  and   tb1.TCD=" + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + _
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " + _
           " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " + _
           " and   HCD=tb1.HCD)=1"
        Else
            sql += " where  tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " + _
              "  and   tb1.TCD=" + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + _
              "   and   tb1.HCD=" + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + _
              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " + _
              " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " + _
              " and   HCD=tb1.HCD)=1 "
        End If

        Try

            '-----件数取得
            rs = db.ExecuteSql2(sql, -1)
            ' A result with no rows leaves the arrays and DCNT unchanged, and the method still
            ' returns True.
            If rs.HasRows Then
                Do Until rs.Read() = False
                    Dim dt As DateTime
                    dt = New DateTime
                    ' dt stays at the default DateTime when TUKI is null, and the key step below
                    ' detects that default to fall back to the year of NENDO.
                    If Not IsDBNull(rs("tb1_TUKI")) Then
                        dt = rs("tb1_TUKI")
                    End If
                    '生成データ日付（登録年月）
                    Dim wYMD As DateTime
                    wYMD = CDate(rs("tb1_NENDO"))
                    Dim sHead As String = "777"
                    '-----行列数設定
                    'キーのみ設定する。
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '-----レコードセット
                    buf = ""
                    'データ識別番号
                    buf += GetWareki(CStr(rs("tb1_NENDO"))).Substring(5, 2)
                    'レコード番号
                    buf += "0000"
                    'データ種別コード
                    buf += int32.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    'レコード種別コード
                    buf += sHead
                    buf += "B "
                    buf += "28"
                    buf += "2"
                    '生成年月日
                    buf += Date.Today.ToString("yyMMdd").ToString()
                    'データ識別番号
                    buf += "0000"
                    'データ様式番号
                    buf += "0"
                    '空白
                    buf += "             "
                    '空白
                    buf += "             "
                    '空白
                    buf += "        "
                    ' Each of the fifteen amounts N0B406 to N0B420 becomes 13 characters: a sign
                    ' character, 0 for zero or more and - for negatives, followed by the absolute
                    ' value padded to twelve digits. For example, -1234 gives -000000001234 and 56
                    ' gives 0000000000056.
                    buf &= IIf(rs("tb1_N0B406") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B406")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B406")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B407") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B407")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B407")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B408") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B408")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B408")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B409") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B409")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B409")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B410") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B410")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B410")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B411") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B411")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B411")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B412") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B412")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B412")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B413") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B413")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B413")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B414") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B414")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B414")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B415") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B415")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B415")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B416") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B416")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B416")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B417") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B417")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B417")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B418") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B418")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B418")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B419") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B419")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B419")))).ToString("000000000000"))
                    buf &= IIf(rs("tb1_N0B420") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B420")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(rs("tb1_N0B420")))).ToString("000000000000"))

                    '生成データ日付
                    If dt = Nothing Then
                        ' The year key comes from TUKI when it was set and from NENDO otherwise.
                        ' For instance, a null TUKI with NENDO 2019-04-01 gives 2019.
                        keys1(DCNT) = wYMD.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = int32.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    ' keys4 parses sHead and pads it to three digits, giving 777. keys2 and keys5
                    ' are fixed strings for every record this method adds.
                    keys4(DCNT) = int32.Parse(sHead).ToString("000").ToString()
                    keys5(DCNT) = "28"
                    ary(DCNT) = buf
                Loop
            End If
        Catch ex As Exception
            ' The caught exception is kept as InnerException, while the new message carries the
            ' method name as a prefix.
            Throw New Exception("DNBOSK28 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether reading succeeded or threw. rs can still be Nothing
            ' here when ExecuteSql2 throws before returning.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' True is the only value this method returns; failures reach the caller as exceptions
        ' instead.
        DNBOSK28 = True
    End Function

End Class
End Namespace
