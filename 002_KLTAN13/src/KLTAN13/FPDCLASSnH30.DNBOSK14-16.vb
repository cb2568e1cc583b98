' Turns rows of the NENB県 table into fixed-width text records for survey types 14, 15 and 16, one
' function per type, and stores each record with its key values in class-level arrays. Each
' function builds a SELECT filtered by a year range, a prefecture code and an optional insurer
' code, and runs it through db.ExecuteSql2. For every row it adds one slot at index DCNT to ary
' and to keys0 through keys5. DCNT and the arrays are shared and never reset here, so calling the
' functions one after another collects all their records in one set of parallel arrays.
' DigitsForSql checks the numeric codes before they are put into the SQL text.
Imports System.Math
Imports Microsoft.AspNet.Identity
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Data.Odbc


Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports KLTAN13.FileClass
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Writes one type-14 record per matching row. N0B203 and N0B204 go into signed 13-character
    ''' fields, and every other numeric slot is filled with zeros. It returns True when it finishes;
    ''' any failure reaches the caller as an exception.
    ''' </summary>
    Function DNBOSK14(g開始年度 As String,
                      g終了年度 As String,
                      gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim Rec As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.N0B203 as tb1_N0B203"
        sql &= ",tb1.N0B204 as tb1_N0B204"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        ' An empty insurer code covers every insurer in the prefecture. Any other value adds a
        ' tb1.HCD condition that limits the query to that one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year bounds are quoted literals, with any single quotes doubled. The codes are
            ' inserted unquoted once DigitsForSql confirms they are digits only. DigitsForSql runs
            ' here, before the Try, so a bad code raises its ArgumentException directly, without
            ' the DNBOSK14 prefix. A row is kept only when its insurer exists in 保険者マスタ under the
            ' same TCD and its 報告マスタ row has N_FPD = 1. If no 報告マスタ row exists, the subquery
            ' yields NULL, the comparison is not true, and the row is dropped.
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & "   and   tb1.HCD=" & DigitsForSql(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        ' The Catch always rethrows, so a normal return always comes through the final assignment
        ' of True.
        DNBOSK14 = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            ' When no rows match, nothing is appended and the function still returns True.
            If rs.HasRows Then
                While rs.Read = True

                    Dim tukidate As New Date
                    ' tukidate starts at Date's default value. It therefore stays equal to Nothing
                    ' when TUKI is NULL, and that selects the NENDO branch for keys1 below.
                    If IsDBNull(rs("tb1_TUKI")) = False Then tukidate = rs("tb1_TUKI")

                    Dim nendo As Date = rs("tb1_NENDO")

                    Dim bkNO As String = "777"

                    ' Each row takes the next index: DCNT goes up first, then every array is
                    ' enlarged with Preserve. Earlier entries, including those written by the
                    ' other DNBOSK functions, keep their places, and all seven arrays end with the
                    ' same upper bound.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '01 識別番号
                    '02 基準年（和暦）
                    '03 基準年
                    '04 更新年月日（作成時点）
                    '05 データ区分

                    Rec = ""
                    ' Takes the two characters at index 5 and 6 of GetWareki's result. A shorter
                    ' result throws ArgumentOutOfRangeException, which the Catch rewraps. The TCD
                    ' below is parsed and padded to two digits, so 1 becomes 01; a value of 100 or
                    ' more would take three characters and shift every later field. The update
                    ' date is the day the record is built. For a two-digit TCD the header is
                    ' 2+4+2+3+2+2+1+6+4+1 = 27 characters, and the 13, 13 and 8 spaces bring it to
                    ' 61.
                    Rec &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    '001-002 基準年（和暦）
                    Rec &= "0000"
                    '003-006 事業所番号 0000はマスタから取得していない
                    Rec &= Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '007-008 事業主体-1　固定値
                    Rec &= "777"
                    '009-011 事業主体-2　固定値
                    Rec &= "B "
                    '012-013 調査票種　14は人口集約表（老人医療受給者数）
                    Rec &= "14"
                    '014-015 調査票様式 様式2は008市区町村
                    Rec &= "2"
                    '016-021 更新年月日（作成時点）
                    Rec &= Date.Today.ToString("yyMMdd").ToString
                    '022-026 該当者数 0000固定
                    Rec &= "0000"
                    '027-027 データ区分
                    Rec &= "0"
                    '028-040 拡張領域-1 13桁スペース
                    Rec &= "             "
                    '041-053 拡張領域-2 13桁スペース
                    Rec &= "             "
                    '054-061 拡張領域-3 8桁スペース
                    Rec &= "        "
                    '062-192 010（006）（013）（023）（033）（043）の順
                    '全てを0で補完

                    '任意様式項目
                    '062-074  010
                    '075-087  006
                    '088-100  013
                    '101-113  023
                    '114-126  033
                    '127-139  043

                    Rec &= "0000000000000" '010
                    Rec &= "0000000000000" '006
                    Rec &= "0000000000000" '013
                    Rec &= "0000000000000" '023
                    Rec &= "0000000000000" '033
                    Rec &= "0000000000000" '043

                    ' With this seventh zero field the record reaches 61 + 7 × 13 = 152
                    ' characters.
                    Rec &= "0000000000000" '044

                    '140-179 n_b20(*)の順
                    '全てを0で補完
                    '注意！負を正としている
                    Rec &= IIf(rs("tb1_N0B203") >= 0, "0" & Abs(Decimal.Parse(rs("tb1_N0B203"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(rs("tb1_N0B203"))).ToString("000000000000"))
                    ' This field and the N0B203 field above are 13 characters each. A non-negative
                    ' value gets a leading 0 and a negative one a leading minus, and either is
                    ' followed by the absolute value padded to 12 digits. For example, 1234
                    ' becomes 0000000001234 and -56 becomes -000000000056. An absolute value over
                    ' 12 digits would widen the field.
                    Rec &= IIf(rs("tb1_N0B204") >= 0, "0" & Abs(Decimal.Parse(rs("tb1_N0B204"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(rs("tb1_N0B204"))).ToString("000000000000"))
                    Rec &= "0000000000000" '20_03
                    Rec &= "0000000000000" '20_04
                    Rec &= "0000000000000"
                    Rec &= "0000000000000"
                    Rec &= "0000000000000"
                    ' The two signed fields and six zero fields add 8 × 13 = 104 characters, so a
                    ' type-14 record is 256 characters long for a two-digit TCD.
                    Rec &= "0000000000000"

                    '012 様式項目
                    '014 調査票様式
                    '年度
                    If tukidate = Nothing Then
                        ' When TUKI is NULL, keys1 uses the four-digit year of NENDO; otherwise it
                        ' takes the year of TUKI.
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        '調査票種
                        keys1(DCNT) = tukidate.ToString("yyyy")
                        '調査票様式
                    End If

                    ' keys2 is always 124. keys4 always comes out as 777, because bkNO is fixed at
                    ' 777 and formatted back to three digits. keys3 repeats the two-digit TCD, and
                    ' keys5 repeats the survey type written into the record.
                    keys2(DCNT) = "124"
                    '都道府県番号
                    keys3(DCNT) = Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '報告年月
                    keys4(DCNT) = Int32.Parse(bkNO).ToString("000").ToString
                    '報告区分
                    '001:老人医療受給者数/20
                    keys5(DCNT) = "14"
                    ' The record sits at the same index as its key values, so readers of these
                    ' arrays must match ary to keys1 through keys5 by that shared index.
                    ary(DCNT) = Rec

                End While
            End If
        Catch ex As Exception
            ' The new exception keeps the original as InnerException and adds the function name. A
            ' failure on any row ends the whole call, and records appended earlier in the call
            ' stay in the arrays. A row that fails after the arrays were enlarged leaves its slot
            ' unset.
            Throw New Exception("DNBOSK14 " + ex.Message, ex)
        Finally
            ' The Nothing check covers a failure inside ExecuteSql2 before rs is assigned.
            ' Otherwise the reader is disposed on both the success path and the error path.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DNBOSK14 = True
    End Function
    ''' <summary>
    ''' Uses the same filters, keys and layout as DNBOSK14 but selects no measure columns. Every
    ''' numeric field is zero-filled, so only the era year, the TCD, the key year and the run date
    ''' vary from row to row, and survey type 15 is written in place of 14.
    ''' </summary>
    Function DNBOSK15(g開始年度 As String,
                      g終了年度 As String,
                      gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim Rec As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        ' These conditions repeat those in DNBOSK14 and DNBOSK16. A filter change must be made in
        ' all three functions if their row sets are to stay the same.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & "   and   tb1.HCD=" & DigitsForSql(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK15 = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                While rs.Read = True

                    Dim tukidate As New Date
                    If IsDBNull(rs("tb1_TUKI")) = False Then tukidate = rs("tb1_TUKI")

                    Dim nendo As Date = rs("tb1_NENDO")

                    Dim bkNO As String = "777"

                    ' DCNT is shared with DNBOSK14 and DNBOSK16, so these records follow whatever
                    ' those functions appended earlier.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '01 識別番号
                    '02 基準年（和暦）
                    '03 基準年
                    '04 更新年月日（作成時点）
                    '05 データ区分

                    Rec = ""
                    ' The header is built exactly as in DNBOSK14 except that the survey type is
                    ' 15.
                    Rec &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    '001-002 基準年（和暦）
                    Rec &= "0000"
                    '003-006 事業所番号 0000はマスタから取得していない
                    Rec &= Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '007-008 事業主体-1　固定値
                    Rec &= "777"
                    '009-011 事業主体-2　固定値
                    Rec &= "B "
                    '012-013 調査票種　14は人口集約表（老人医療受給者数）
                    Rec &= "15"
                    '014-015 調査票様式 様式2は008市区町村
                    Rec &= "2"
                    '016-021 更新年月日（作成時点）
                    Rec &= Date.Today.ToString("yyMMdd").ToString
                    '022-026 該当者数 0000固定
                    Rec &= "0000"
                    '027-027 データ区分
                    Rec &= "0"
                    '028-040 拡張領域-1 13桁スペース
                    Rec &= "             "
                    '041-053 拡張領域-2 13桁スペース
                    Rec &= "             "
                    '054-061 拡張領域-3 8桁スペース
                    Rec &= "        "
                    '062-192 010（006）（013）（023）（033）（043）の順
                    '全てを0で補完

                    '任意様式項目
                    '062-074  010
                    '075-087  006
                    '088-100  013
                    '101-113  023
                    '114-126  033
                    '127-139  043

                    Rec &= "0000000000000" '010
                    Rec &= "0000000000000" '006
                    Rec &= "0000000000000" '013
                    Rec &= "0000000000000" '023
                    Rec &= "0000000000000" '033
                    Rec &= "0000000000000" '043

                    Rec &= "0000000000000" '044

                    '140-179 n_b20(*)の順
                    '全てを0で補完
                    Rec &= "0000000000000" '20_02
                    ' These eight zero fields plus the seven above make fifteen fields, so the
                    ' record is 61 + 15 × 13 = 256 characters, as in DNBOSK14.
                    Rec &= "0000000000000" '20_05
                    Rec &= "0000000000000" '20_06
                    Rec &= "0000000000000" '20_07
                    Rec &= "0000000000000"
                    Rec &= "0000000000000"
                    Rec &= "0000000000000"
                    Rec &= "0000000000000"

                    '012 様式項目
                    '014 調査票様式
                    '年度
                    If tukidate = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        '調査票種
                        keys1(DCNT) = tukidate.ToString("yyyy")
                        '調査票様式
                    End If

                    ' keys5 below is set to 15 to match the survey type written into the record.
                    keys2(DCNT) = "124"
                    '都道府県番号
                    keys3(DCNT) = Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '報告年月
                    keys4(DCNT) = Int32.Parse(bkNO).ToString("000").ToString
                    '報告区分
                    '001:老人医療受給者数/20
                    keys5(DCNT) = "15"
                    ary(DCNT) = Rec

                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNBOSK15 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DNBOSK15 = True
    End Function
    ''' <summary>
    ''' The type-16 variant puts N0B226, N0B227, N0B229 and N0B230 into signed fields. It has no
    ''' block of seven leading zero fields; the measures and their zero fields follow the
    ''' 61-character header directly.
    ''' </summary>
    Function DNBOSK16(g開始年度 As String,
                      g終了年度 As String,
                      gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim Rec As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.N0B226 as tb1_N0B226"
        sql &= ",tb1.N0B227 as tb1_N0B227"
        sql &= ",tb1.N0B229 as tb1_N0B229"
        sql &= ",tb1.N0B230 as tb1_N0B230"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sql &= " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and   tb1.TCD=" & DigitsForSql(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & "   and   tb1.HCD=" & DigitsForSql(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK16 = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                While rs.Read = True

                    Dim tukidate As New Date
                    If IsDBNull(rs("tb1_TUKI")) = False Then tukidate = rs("tb1_TUKI")

                    Dim nendo As Date = rs("tb1_NENDO")

                    Dim bkNO As String = "777"

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '01 識別番号
                    '02 基準年（和暦）
                    '03 基準年
                    '04 更新年月日（作成時点）
                    '05 データ区分

                    Rec = ""
                    Rec &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    '001-002 基準年（和暦）
                    Rec &= "0000"
                    '003-006 事業所番号 0000はマスタから取得していない
                    Rec &= Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '007-008 事業主体-1　固定値
                    Rec &= "777"
                    '009-011 事業主体-2　固定値
                    Rec &= "B "
                    '012-013 調査票種　14は人口集約表（老人医療受給者数）
                    Rec &= "16"
                    '014-015 調査票様式 様式2は008市区町村
                    Rec &= "2"
                    '016-021 更新年月日（作成時点）
                    Rec &= Date.Today.ToString("yyMMdd").ToString
                    '022-026 該当者数 0000固定
                    Rec &= "0000"
                    '027-027 データ区分
                    Rec &= "0"
                    '028-040 拡張領域-1 13桁スペース
                    Rec &= "             "
                    '041-053 拡張領域-2 13桁スペース
                    Rec &= "             "
                    '054-061 拡張領域-3 8桁スペース
                    Rec &= "        "
                    '062-192 010（006）（013）（023）（033）（043）の順
                    '全てを0で補完

                    '任意様式項目
                    '062-074  010
                    '075-087  006
                    '088-100  013
                    '101-113  023
                    '114-126  033
                    '127-139  043

                    '像度の記載者
                    Rec &= IIf(rs("tb1_N0B226") >= 0, Abs(Decimal.Parse(rs("tb1_N0B226"))).ToString("0000000000000").ToString, "-" & Abs(Decimal.Parse(rs("tb1_N0B226"))).ToString("000000000000"))
                    ' The N0B226 field above takes a different path for non-negative values: it
                    ' pads straight to 13 digits instead of writing 0 plus 12 digits. The text is
                    ' the same either way, so 42 becomes 0000000000042 in both forms.
                    Rec &= IIf(rs("tb1_N0B227") >= 0, "0" & Abs(Decimal.Parse(rs("tb1_N0B227"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(rs("tb1_N0B227"))).ToString("000000000000"))
                    ' This zero field sits between N0B227 and N0B229. Where each value lands
                    ' depends on the order of the appends, not on the column order in the SELECT.
                    Rec &= "0000000000000" '21_02
                    Rec &= IIf(rs("tb1_N0B229") >= 0, "0" & Abs(Decimal.Parse(rs("tb1_N0B229"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(rs("tb1_N0B229"))).ToString("000000000000"))
                    Rec &= IIf(rs("tb1_N0B230") >= 0, "0" & Abs(Decimal.Parse(rs("tb1_N0B230"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(rs("tb1_N0B230"))).ToString("000000000000"))
                    Rec &= "0000000000000" '21_04
                    Rec &= "0000000000000" '21_05
                    Rec &= "0000000000000" '21_06
                    Rec &= "0000000000000" '21_07
                    Rec &= "0000000000000" '21_08
                    Rec &= "0000000000000" '21_09
                    Rec &= "0000000000000" '21_11
                    Rec &= "0000000000000" '21_12
                    Rec &= "0000000000000" '21_13
                    ' That makes fifteen 13-character numeric fields, giving 61 + 15 × 13 = 256
                    ' characters, the same length as types 14 and 15.
                    Rec &= "0000000000000" '21_14
                    '012 様式項目
                    '014 調査票様式
                    '年度
                    If tukidate = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        '調査票種
                        keys1(DCNT) = tukidate.ToString("yyyy")
                        '調査票様式
                    End If

                    keys2(DCNT) = "124"
                    '都道府県番号
                    keys3(DCNT) = Int32.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '報告年月
                    keys4(DCNT) = Int32.Parse(bkNO).ToString("000").ToString
                    '報告区分
                    '001:老人医療受給者数/20
                    keys5(DCNT) = "16"
                    ary(DCNT) = Rec

                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNBOSK16 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DNBOSK16 = True
    End Function
    ''' <summary>
    ''' Returns the trimmed code only if it is non-empty and made up of ASCII digits, so it can be
    ''' placed unquoted in SQL. Nothing is treated as empty. For example, " 13 " returns 13, while
    ''' "1a" or an empty string throws ArgumentException naming the value parameter. Leading zeros
    ''' are kept, so 05 goes into the SQL as 05.
    ''' </summary>
    Private Shared Function DigitsForSql(value As String) As String
        Dim s As String = If(value, "").Trim()
        If s.Length = 0 Then Throw New ArgumentException("Numeric code expected.", "value")
        For Each c As Char In s
            ' Characters are compared by code, so only 0 through 9 pass. A sign, a decimal point,
            ' an inner space or a full-width digit is rejected.
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("Numeric code expected.", "value")
        Next
        Return s
    End Function
End Class
End Namespace
