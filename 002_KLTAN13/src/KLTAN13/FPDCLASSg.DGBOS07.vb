' Builds the fixed-width detail records for item 07 from GETUB0 rows of one prefecture within a
' month range, optionally narrowed to one insurer. A query is assembled, read row by row, and each
' row becomes one text record plus sort keys. The records and keys go into arrays shared with the
' rest of FPDCLASSg: DCNT grows by one per row, and ary and keys0 to keys5 are grown to the same
' upper bound. The record and its keys therefore share the index DCNT. The function returns True
' after every row is appended, and any failure is rethrown with the method name in front.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '------------------------------------------------------------------------------
    '   
    '   機能：明細書項目作成(07)
    '   参数：
    '       g開始年月 : 開始年月  'DTP.Value.ToString("yyyyMM") + "01"
    '       g終了年月 : 終了年月  'DTP.Value.ToString("yyyyMM") + "31"
    '------------------------------------------------------------------------------
    Public Function DGBOS07(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' SELECT
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim workstr As String = ""
        '----- メインサーチ --------------------------------------------------
        sql = "select "
        ' Each column gets a tb1_ alias, and the reader loop below fetches values by these
        ' aliases, so renaming one here means renaming it there too.
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.GYB7_1 as tb1_GYB7_1"
        sql = sql & ",tb1.GYB7_2 as tb1_GYB7_2"
        sql = sql & ",tb1.G0B091 as tb1_G0B091"
        sql = sql & ",tb1.G0B092 as tb1_G0B092"
        sql = sql & ",tb1.G0B093 as tb1_G0B093"
        sql = sql & ",tb1.G0B094 as tb1_G0B094"
        sql = sql & ",tb1.G0B095 as tb1_G0B095"
        sql = sql & ",tb1.G0B096 as tb1_G0B096"
        sql = sql & ",tb1.G0B097 as tb1_G0B097"
        sql = sql & ",tb1.G0B098 as tb1_G0B098"
        sql = sql & ",tb1.G0B099 as tb1_G0B099"
        sql = sql & ",tb1.G0B100 as tb1_G0B100"
        sql = sql & ",tb1.G0B101 as tb1_G0B101"
        sql = sql & ",tb1.G0B102 as tb1_G0B102"
        sql = sql & ",tb1.G0B103 as tb1_G0B103"
        sql = sql & ",tb1.G0B104 as tb1_G0B104"
        sql = sql & ",tb1.G0B105 as tb1_G0B105"
        sql = sql & " from GETUB0 as tb1 "
        ' With no insurer chosen, every insurer of the prefecture qualifies. Otherwise the same
        ' filters apply plus an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then  '保険者が選択されていない場合
            ' Single quotes in the month bounds are doubled so they stay inside the string
            ' literals. The prefecture number is pasted in unquoted, as a number. A row also needs
            ' its insurer to exist in 保険者マスタ under the same TCD and a G_FPD of 1 in 報告マスタ. HCD
            ' codes '901' through '914' are left out.
            sql = sql & " where  tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " & _
                        "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                        " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
                        "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the no-insurer branch, with the insurer number added unquoted as a
            ' further HCD condition.
            sql = sql & " where  tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " & _
                        "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                        "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                        " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
                        "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' False stays in place only until the loop finishes. Errors leave through the rethrow
        ' below rather than as a False result.
        DGBOS07 = False
        Try
            rs = db.ExecuteSql2(sql)
            If (rs.HasRows = True) Then
                While rs.Read()

                    Dim wTUKI As Date = CType(rs("tb1_TUKI"), Date)
                    Dim wNENDO As Date = CType(rs("tb1_NENDO"), Date)
                    ' The old insurer code from the master takes precedence for output. A stored
                    ' "0" counts as none, and the row's own HCD is used instead. For example,
                    ' OLDHCD "0" with tb1_HCD "012" gives wHCD "012".
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If HCD = "0" Then HCD = ""
                    Dim wHCD As String = IIf(HCD <> "", HCD, rs("tb1_HCD"))
                    'データをセットする。
                    DCNT = DCNT + 1 'データーのアーレーサイズ調整
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    workstr = ""
                    ' The record starts with fixed-position slices of the Japanese-era date
                    ' strings. A shorter string than the slice needs would throw here.
                    workstr = workstr & GetWareki(rs("tb1_NENDO")).Substring(5, 2)      '券面訂正年月
                    workstr = workstr & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)     '作成年月
                    ' The prefecture is padded to two digits and the insurer to three. For
                    ' example, 7 becomes "07" and 12 becomes "012", matching keys3 and keys4.
                    workstr = workstr & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString     '都道府県番号
                    workstr = workstr & Integer.Parse(wHCD).ToString("000").ToString             '保険者番号
                    workstr = workstr & "B "                                            '識別
                    workstr = workstr & "07"                                            '集計項目番号
                    workstr = workstr & "1"                                             '明細番号
                    ' The run date goes into the record, so identical data produces different
                    ' records on different days.
                    workstr = workstr & Date.Today.ToString("yyMMdd").ToString         '抽出事業年月日
                    workstr = workstr & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)     '対象年月
                    ' The insurer division is looked up only when the HCD string falls between
                    ' "001" and "887", compared as text. Any other code gets a single space.
                    workstr = workstr & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")      '保険者区分
                    ' Each amount takes 13 characters: a sign character ("0" for zero or positive,
                    ' "-" for negative) followed by the absolute value padded to 12 digits. For
                    ' example, -1234 gives "-000000001234" and 56 gives "0000000000056".
                    workstr = workstr & IIf(rs("tb1_GYB7_1") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_GYB7_1")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_GYB7_1")))).ToString("000000000000").ToString)   '費用額（総件数）
                    workstr = workstr & IIf(rs("tb1_GYB7_2") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_GYB7_2")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_GYB7_2")))).ToString("000000000000").ToString)   '費用額（点数）
                    ' Eight spaces fill a blank field so the following amounts keep their fixed
                    ' positions.
                    workstr = workstr & "        " 'Value10 費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B091") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B091")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B091")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B092") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B092")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B092")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B093") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B093")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B093")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B094") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B094")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B094")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    ' For non-negative values this field pads to 13 digits without the leading
                    ' "0". That gives the same 13 characters as the other amounts, so 56 again
                    ' gives "0000000000056".
                    workstr = workstr & IIf(rs("tb1_G0B095") >= 0, (Math.Abs(Decimal.Parse(rs("tb1_G0B095")))).ToString("0000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B095")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B096") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B096")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B096")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B097") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B097")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B097")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B098") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B098")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B098")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B099") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B099")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B099")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B100") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B100")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B100")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B101") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B101")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B101")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B102") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B102")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B102")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B103") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B103")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B103")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B104") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B104")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B104")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    workstr = workstr & IIf(rs("tb1_G0B105") >= 0, "0" + (Math.Abs(Decimal.Parse(rs("tb1_G0B105")))).ToString("000000000000").ToString, "-" + (Math.Abs(Decimal.Parse(rs("tb1_G0B105")))).ToString("000000000000").ToString)   '費用額（金額(円））
                    'キーをセットする。
                    If IsDBNull(wTUKI) Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")   'cobol(TOU03)へのソート用キー
                    Else
                        ' The first sort key is the four-digit year of the row's TUKI date. For
                        ' example, 2024-05-01 gives "2024".
                        keys1(DCNT) = wTUKI.ToString("yyyy")    'cobol(TOU03)へのソート用キー
                    End If
                    ' The prefix is "1" when the TUKI month is April or May and its year differs
                    ' from the NENDO year, and "2" otherwise. The suffix is B1 for HCD 0, B2 for
                    ' 999, B3 for 888 and B4 for any other code. For example, TUKI 2024-04-01 with
                    ' NENDO 2023-04-01 and HCD 012 gives "1B4".
                    keys2(DCNT) = IIf((wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" _
                                      Or wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") _
                                      And (wNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> _
                                       wTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)) _
                                       , IIf(rs("tb1_HCD") = 0, "1B1", _
                                        IIf(rs("tb1_HCD") = 999, "1B2", _
                                        IIf(rs("tb1_HCD") = 888, "1B3", "1B4"))) _
                                       , IIf(rs("tb1_HCD") = 0, "2B1", _
                                        IIf(rs("tb1_HCD") = 999, "2B2", _
                                        IIf(rs("tb1_HCD") = 888, "2B3", "2B4"))))    'cobol(TOU03)へのソート用キー
                    ' These keys reuse the padded prefecture and insurer codes from the record,
                    ' and keys5 carries this item's number, so sorting groups the records by item.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString       'cobol(TOU03)へのソート用キー
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString               'cobol(TOU03)へのソート用キー
                    keys5(DCNT) = "07"
                    ' The finished record sits at the same index as its keys, which keeps the
                    ' record and key arrays aligned for sorting.
                    ary(DCNT) = workstr
                End While
            End If
        Catch ex As Exception
            ' The exception is wrapped with the method name in front, and the original is kept as
            ' the inner exception.
            Throw New Exception("DGBOS07 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal path and the error path.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' This is reached only without an exception. It also returns True when no rows match,
        ' leaving the shared arrays unchanged.
        DGBOS07 = True
    End Function

End Class
End Namespace
