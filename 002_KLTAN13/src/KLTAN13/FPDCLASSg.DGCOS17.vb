' Builds fixed-width data-type 17 records from monthly GETUC03 totals for one prefecture over a
' range of months, optionally narrowed to a single insurer. DGCOS17 assembles and runs one SQL
' query, then turns each returned row into a text record appended to the class-level array ary,
' with sort keys in keys1 through keys5, all indexed by the class-level counter DCNT. Since DCNT
' and the arrays are only grown here, each call appends after whatever earlier calls left. Refer,
' GetWareki, GetWarekiYM and HIdukeWA supply master-table values and date text.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.io
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Math
Imports System.Globalization
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The start and end months are compared with TUKI as text, so both must use the same format as
    ''' the stored TUKI values. The prefecture number must parse as an integer. An empty insurer
    ''' number selects every eligible insurer in the prefecture.
    ''' </summary>
    Public Function DGCOS17(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim G1 As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0C241 as tb1_G0C241"

        SQL = SQL & ",tb1.G0C242 as tb1_G0C242"
        SQL = SQL & ",tb1.G0C243 as tb1_G0C243"
        SQL = SQL & ",tb1.G0C244 as tb1_G0C244"
        SQL = SQL & ",tb1.G0C245 as tb1_G0C245"
        SQL = SQL & ",tb1.G0C246 as tb1_G0C246"
        SQL = SQL & ",tb1.G0C247 as tb1_G0C247"
        SQL = SQL & ",tb1.G0C248 as tb1_G0C248"
        SQL = SQL & ",tb1.G0C249 as tb1_G0C249"
        SQL = SQL & ",tb1.G0C250 as tb1_G0C250"
        SQL = SQL & ",tb1.G0C251 as tb1_G0C251"
        SQL = SQL & ",tb1.G0C252 as tb1_G0C252"
        SQL = SQL & ",tb1.G0C253 as tb1_G0C253"
        SQL = SQL & ",tb1.G0C254 as tb1_G0C254"
        SQL = SQL & ",tb1.G0C255 as tb1_G0C255"
        SQL = SQL & " from GETUC03 as tb1 "
        ' Both branches share the same filters; the Else branch adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where  tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "'"
            ' Long.Parse with the invariant culture throws FormatException for non-numeric input.
            ' That number is written into the SQL unquoted, as a plain integer literal.
            SQL = SQL & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            ' Rows whose insurer has no 保険者マスタ entry for the same prefecture are dropped.
            SQL = SQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' A missing 報告マスタ row makes this subquery NULL, which never equals 1, so such insurers
            ' are excluded as well.
            SQL = SQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' Insurer codes 901 through 914 are excluded by comparing HCD with quoted text values.
            SQL = SQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where  tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "'"
            SQL = SQL & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            SQL = SQL & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            SQL = SQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL = SQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Any exception is rethrown below, so a caller that gets a result always sees True.
        DGCOS17 = False

        Try

            dr = db.ExecuteSql2(SQL)

            If dr.HasRows = True Then
                ' Reads until Read returns False, one record per row.
                Do Until dr.Read <> True

                    Dim r_G_DATE As Date
                    Dim r_G_TUKI As Date

                    ' Both TUKI and NENDO must be convertible by CDate, or the row throws and
                    ' aborts the whole call.
                    r_G_DATE = CDate(dr("tb1_TUKI")) '請求年月の抽出用
                    r_G_TUKI = CDate(dr("tb1_NENDO"))

                    ' OLDHCD is looked up per row, and a value of "0" counts as no previous
                    ' number.
                    Dim oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD"))
                    If oldhcd = "0" Then
                        oldhcd = ""
                    End If
                    ' When an old number exists, it replaces HCD in the record and in keys4. The
                    ' query filters and keys2 still use the current HCD.
                    Dim newHCD As String = IIf(oldhcd <> "", oldhcd, dr("tb1_HCD"))

                    'データ数カウント
                    DCNT = DCNT + 1
                    ' Each row grows every array by one and writes at index DCNT, so earlier
                    ' entries are kept. keys0 is resized but never assigned here.
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' G1 is reused across rows, so it must be cleared before each record is built.
                    G1 = ""
                    ' Substring(5, 2) takes two characters starting at index 5. A shorter result
                    ' would throw ArgumentOutOfRangeException.
                    G1 = G1 + GetWareki(dr("tb1_NENDO")).Substring(5, 2)    '年度
                    G1 = G1 + GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)   '年月
                    G1 = G1 + Integer.Parse(dr("tb1_TCD")).ToString("00").ToString      '都道府県番号
                    G1 = G1 + Integer.Parse(newHCD).ToString("000").ToString      '保険者番号

                    G1 = G1 + "C "                                          '作成区分
                    G1 = G1 + "17"                                          'データ種別 2桁
                    G1 = G1 + "1"                                           '原始作成年 1桁
                    ' The creation date is the server's current date, so rerunning on another day
                    ' changes these six characters.
                    G1 = G1 + Date.Today.ToString("yyMMdd").ToString        '原始作成年月日 6桁

                    ' yyyyMMdd strings compare correctly as text. A month from June 2002 onward
                    ' with HCD 1–299 or 999 steps back three months; any other case steps back
                    ' two. For example, a later month with HCD 150 shifts by -3, while HCD 300
                    ' shifts by -2. IIf evaluates both HIdukeWA calls regardless of which one is
                    ' used.
                    G1 = G1 & IIf(r_G_DATE.ToString("yyyyMMdd").ToString >= "20020601" And ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '請求年月　4桁

                    ''介護支払機関区分　1桁　保険者マスタのDIV参照
                    G1 = G1 & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' These three literals add 34 blanks before the amount fields. Each of the
                    ' fifteen amounts that follow is written as "0" or "-" plus the absolute value
                    ' padded to twelve digits, so -1500 becomes "-000000001500".
                    G1 = G1 + "             "
                    G1 = G1 + "             "
                    G1 = G1 + "        "
                    '③繰越金支給額　（4）摘要計*　12桁
                    G1 = G1 & IIf(dr("tb1_G0C241") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C241") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C241") + 0)).ToString("000000000000").ToString)
                    ''④入院時食事療養費（７）被保険者負担額　12桁
                    G1 = G1 & IIf(dr("tb1_G0C242") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C242") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C242") + 0)).ToString("000000000000").ToString)
                    ''⑤訪問看護療養費（Ｈ）　被保険者負担額　12桁
                    G1 = G1 & IIf(dr("tb1_G0C243") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C243") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C243") + 0)).ToString("000000000000").ToString)
                    ''⑥高額療養費支給額　12桁
                    G1 = G1 & IIf(dr("tb1_G0C244") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C244") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C244") + 0)).ToString("000000000000").ToString)
                    ''⑦高額介護（介護予防）サービス費等 支給額　12桁
                    G1 = G1 & IIf(dr("tb1_G0C245") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C245") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C245") + 0)).ToString("000000000000").ToString)
                    ''⑧特定入所者介護（介護予防）サービス費 支給額（Ｋ）　12桁
                    G1 = G1 & IIf(dr("tb1_G0C246") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C246") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C246") + 0)).ToString("000000000000").ToString)
                    ''⑨出産育児一時金　12桁
                    G1 = G1 & IIf(dr("tb1_G0C247") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C247") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C247") + 0)).ToString("000000000000").ToString)
                    ''⑩葬祭費　12桁
                    G1 = G1 & IIf(dr("tb1_G0C248") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C248") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C248") + 0)).ToString("000000000000").ToString)
                    ''⑪当月分療養費　12桁
                    G1 = G1 & IIf(dr("tb1_G0C249") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C249") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C249") + 0)).ToString("000000000000").ToString)
                    ''⑫前月分療養費　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C250") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C250") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C250") + 0)).ToString("000000000000").ToString)

                    ''⑬当月分その他　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C251") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C251") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C251") + 0)).ToString("000000000000").ToString)
                    ''⑭前月分その他　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C252") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C252") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C252") + 0)).ToString("000000000000").ToString)
                    ''⑮国保連合会拠出金　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C253") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C253") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C253") + 0)).ToString("000000000000").ToString)

                    ''⑯支払調整額　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C254") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C254") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C254") + 0)).ToString("000000000000").ToString)
                    ''⑰返納金　1２桁
                    G1 = G1 & IIf(dr("tb1_G0C255") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0C255") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0C255") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds the four-digit year as text, taken from TUKI here or from NENDO
                    ' in the other branch.
                    If IsDBNull(r_G_DATE) = True Then
                        keys1(DCNT) = r_G_TUKI.ToString("yyyy")     '発生年月
                    Else
                        keys1(DCNT) = r_G_DATE.ToString("yyyy")     '発生年月
                    End If

                    ' HCD 0 gives "2C1", 999 gives "2C2", 888 gives "2C3", and every other code
                    ' gives "2C4". For example, HCD 150 is "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))     '審査支払機関の種別
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString  '都道府県番号
                    ' This key is built from newHCD, so a renumbered insurer sorts under its old
                    ' number.
                    keys4(DCNT) = Integer.Parse(newHCD).ToString("000").ToString    '保険者番号の先頭３桁
                    keys5(DCNT) = "17"                            '電算コード

                    ' The record is stored only after every field has been built. A row that
                    ' throws partway still leaves the arrays already enlarged for it.
                    ary(DCNT) = G1

                Loop

            End If

        Catch ex As Exception
            ' The wrapped message starts with "DGCOS17 ", and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGCOS17 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' This is reached only when every row has been processed without error.
        DGCOS17 = True

    End Function

End Class
End Namespace
