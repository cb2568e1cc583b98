' Reads yearly figures from the NENB県 table for one prefecture code, and optionally one insurer
' code, and appends one fixed-width text record per row to the class's shared ary array. The same
' index also gets sort or grouping keys in the keys1 to keys5 arrays. The class counter DCNT is
' advanced per row and is never reset here, so successive calls keep appending after earlier
' results. Only rows whose insurer exists in 保険者マスタ and whose 報告マスタ N_FPD is 1 are included.
Imports System.Data.Odbc
Imports KLTAN13.C１０１Connect.CCOM10

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every matching row has been appended, including when there are none; any
    ''' failure is rethrown rather than returned as False.
    ''' </summary>
    Public Function DNBOSK31(ByVal g開始年度 As String  _
                           , ByVal g終了年度 As String _
                           , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                           , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RR As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strDAT As String = ""

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.N0B452 as tb1_N0B452"
        strSQL = strSQL & ",tb1.N0B453 as tb1_N0B453"
        strSQL = strSQL & ",tb1.N0B454 as tb1_N0B454"
        strSQL = strSQL & ",tb1.N0B455 as tb1_N0B455"
        strSQL = strSQL & ",tb1.N0B456 as tb1_N0B456"
        strSQL = strSQL & ",tb1.N0B457 as tb1_N0B457"
        strSQL = strSQL & ",tb1.N0B458 as tb1_N0B458"
        strSQL = strSQL & ",tb1.N0B459 as tb1_N0B459"
        strSQL = strSQL & ",tb1.N0B460 as tb1_N0B460"
        strSQL = strSQL & ",tb1.N0B461 as tb1_N0B461"
        strSQL = strSQL & ",tb1.N0B462 as tb1_N0B462"
        strSQL = strSQL & ",tb1.N0B463 as tb1_N0B463"
        strSQL = strSQL & ",tb1.N0B464 as tb1_N0B464"
        strSQL = strSQL & ",tb1.N0B465 as tb1_N0B465"
        strSQL = strSQL & ",tb1.TUKI As tb1_TUKI"

        strSQL = strSQL & " from NENB県 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture; otherwise
        ' the extra tb1.HCD condition narrows it to one. The year bounds are compared as quoted
        ' strings with BETWEEN, so both ends are inclusive.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL &
            " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and " &
            "  tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
            " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
            " tb1.HCD and TCD=tb1.TCD) " &
            " and " &
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
            "  and " &
            "  HCD=tb1.HCD)=1"
        Else
            strSQL = strSQL &
            " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and " &
            "  tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
            "   and " &
            "  tb1.HCD=" & ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
            " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
            " tb1.HCD and TCD=tb1.TCD) " &
            " and " &
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " &
            "  and " &
            "  HCD=tb1.HCD)=1 "
        End If


        DNBOSK31 = False
        Dim dt As DateTime
        Dim gstyy As DateTime
        Dim cymd As DateTime
        Dim wkint As Integer
        Try
            ' The reader returned here is owned by this method and closed in Finally.
            RR = db.ExecuteSql2(strSQL, -1)

            If RR.HasRows = True Then
                While RR.Read
                    ' Reset per row so a null TUKI falls back to NENDO instead of reusing the
                    ' previous row's month; Nothing on a DateTime is DateTime.MinValue, which is
                    ' what the later test compares against.
                    gstyy = Nothing
                    If IsDBNull(RR("tb1_TUKI")) = False Then gstyy = RR("tb1_TUKI")
                    dt = RR("tb1_NENDO")

                    ' The insurer key is the fixed "777", matching the insurer field written into
                    ' the record, not the row's own HCD.
                    Dim HCD As String = "777"
                    '調書ファイル項目  整備

                    '1.印刷用
                    DCNT += 1
                    ' All seven arrays are grown together so index DCNT is valid in each; ReDim
                    ' Preserve copies the array on every row. Only TUKI is checked for DBNull,
                    ' while NENDO, TCD and the value columns are used directly.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strDAT = ""
                    'レコード種別
                    '西暦２桁
                    strDAT = strDAT & GetWareki(RR("tb1_NENDO")).Substring(5, 2)

                    strDAT = strDAT & "0000"
                    '登録団体コード
                    wkint = Integer.Parse(RR("tb1_TCD"))
                    ' "00" zero-pads single digits, e.g. 1 becomes "01"; a code of 100 or more
                    ' would widen the field to three characters.
                    strDAT = strDAT & wkint.ToString("00").ToString
                    '保険者コード
                    strDAT = strDAT & "777"
                    'データ識別コード
                    strDAT = strDAT & "B "
                    '調書番号
                    strDAT = strDAT & "31"
                    '調書枝番
                    strDAT = strDAT & "2"
                    '処理年月日
                    cymd = DateTime.Today
                    ' Today's date is read again for each row rather than once per call.
                    strDAT = strDAT & cymd.ToString("yyMMdd").ToString
                    '一連番号
                    strDAT = strDAT & "0000"
                    'データ区分
                    strDAT = strDAT & "0"
                    '空白
                    strDAT = strDAT & "             "
                    '空白
                    strDAT = strDAT & "             "
                    '空白
                    strDAT = strDAT & "        "
                    '値集計行１－１（ｆ４－０１）
                    strDAT = strDAT & "0000000000000"

                    ' Each value field is 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 5 becomes "0000000000005". With all 14 fields and the
                    ' preceding fixed parts, a record is 256 characters when TCD is below 100 and
                    ' every magnitude is below 10^12. IIf evaluates both branches, so
                    ' Decimal.Parse runs twice per field.
                    strDAT = strDAT & IIf(RR("tb1_N0B452") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B452"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B452"))).ToString("000000000000"))
                    '値集計行１－２（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B453") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B453"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B453"))).ToString("000000000000"))
                    '値集計行１－３（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B454") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B454"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B454"))).ToString("000000000000"))
                    '値集計行１－４（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B455") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B455"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B455"))).ToString("000000000000"))
                    '値集計行１－５（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B456") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B456"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B456"))).ToString("000000000000"))
                    '値集計行１－６（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B457") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B457"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B457"))).ToString("000000000000"))
                    '値集計行１－７（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B458") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B458"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B458"))).ToString("000000000000"))
                    '値集計行１－８（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B459") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B459"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B459"))).ToString("000000000000"))
                    '値集計行１－９（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B460") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B460"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B460"))).ToString("000000000000"))
                    '値集計行２－１（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B461") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B461"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B461"))).ToString("000000000000"))
                    '値集計行２－２（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B462") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B462"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B462"))).ToString("000000000000"))
                    '値集計行２－３（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B463") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B463"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B463"))).ToString("000000000000"))
                    '値集計行２－４（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B464") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B464"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B464"))).ToString("000000000000"))
                    '値集計行２－５（ｆ４－０１）
                    strDAT = strDAT & IIf(RR("tb1_N0B465") >= 0, "0" & Math.Abs(Decimal.Parse(RR("tb1_N0B465"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RR("tb1_N0B465"))).ToString("000000000000"))


                    ' gstyy and dt are read from each row, so every record from this call
                    ' gets its own row's year key. TUKI takes precedence when it is not null.
                    If gstyy = Nothing Then
                        keys1(DCNT) = dt.ToString("yyyy")
                    Else
                        keys1(DCNT) = gstyy.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are constants for this record type, while keys3 and keys4
                    ' use the same two- and three-digit padding as the record fields.
                    keys2(DCNT) = "124"

                    wkint = Integer.Parse(RR("tb1_TCD"))
                    keys3(DCNT) = wkint.ToString("00").ToString
                    wkint = Integer.Parse(HCD)
                    keys4(DCNT) = wkint.ToString("000").ToString
                    keys5(DCNT) = "31"

                    ary(DCNT) = strDAT

                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNBOSK31 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a row fails to
            ' format.
            If RR IsNot Nothing Then RR.Dispose()
        End Try

        ' Reached only when no exception occurred.
        DNBOSK31 = True

    End Function

    ''' <summary>
    ''' Parsing and reformatting with the invariant culture means only a plain integer reaches the
    ''' SQL text. For example, " 013" becomes "13", while an empty or non-numeric string throws
    ''' FormatException before the query runs.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
