' Runs monthly consistency checks on accounting table data for one prefecture number and insurer
' number, appending one result row per matched record to the shared two-dimensional ERRCHK array,
' with OUTCNT as the shared running row count. Each function selects KB_01 rows joined to KB_03 on
' year, month, TCD, HCD and DIV, classifies each row as current or prior year from its month, and
' writes header fields into slots 0 to 5. Checks sit in parallel columns: the check ID at 6+k, the
' shown value at 70+k, the comparison value at 134+k and the ○/× verdict at 198+k. 経別CHK1 and
' 経別CHK3 test divisibility on DIV 01 and 02 rows, and 経別CHK2 compares sums on DIV 01 rows against
' figures from a left-joined GETUB0 row. Each call grows ERRCHK from the current OUTCNT, so
' successive calls add rows rather than replace them.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports KLTAN13.ClsShiwakeTouroku

Namespace KLTAN13
Partial Public Class ClsCheckTan

    '伝票ヘッダー

    '---------------------------------------------------
    '会計チェック用
    '   0:年度
    '　 1:年月
    '　 2:都道府県番号
    '   3:保険者番号

#Region "経別CHK1"
    ''' <summary>
    ''' Appends one ERRCHK row per DIV 01 record for the given month, TCD and HCD, with four
    ''' divisibility checks, E_KB001 to E_KB004. Returns True whenever it finishes; any error
    ''' reaches the caller as an exception carrying the function name, never as False.
    ''' </summary>
    Public Function 経別CHK1(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim sql As String
        Dim myReader As OdbcDataReader = Nothing
        Dim WNENDO As Date
        Dim WTUKI As Date
        Dim QKI As Decimal

        sql = ""
        sql = "SELECT "
        sql = sql & " tb1.NENDO As tb1_NENDO"
        sql = sql & ", tb1.TUKI As tb1_TUKI"
        sql = sql & ", tb1.TCD As tb1_TCD"
        sql = sql & ", tb1.HCD As tb1_HCD"
        sql = sql & ", tb1.KB_146 As tb1_KB_146"
        sql = sql & ", tb1.KB_156 As tb1_KB_156"
        sql = sql & ", tb1.KB_166 As tb1_KB_166"
        sql = sql & ", tb1.KB_176 As tb1_KB_176"
        sql = sql & " FROM KB_01 As tb1 "
        sql = sql & " INNER JOIN KB_03 As tb2 On tb1.NENDO=tb2.NENDO AND tb1.TUKI=tb2.TUKI AND tb1.TCD=tb2.TCD AND tb1.HCD=tb2.HCD AND tb1.DIV=tb2.DIV"
        ' The month value is embedded as a quoted literal with single quotes doubled, so an
        ' apostrophe in it cannot end the literal early; TCD and HCD are Integers and are
        ' concatenated unquoted.
        sql = sql & " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "'"
        sql = sql & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        sql = sql & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' DIV 01 selects the rows this function labels 一般; 経別CHK3 runs the same query with 02.
        sql = sql & " AND tb1.DIV=01 "

        経別CHK1 = False

        Try

            myReader = dbj.ExecuteSql2(sql)

            ' With no matching rows nothing is appended and OUTCNT stays unchanged.
            If (myReader.HasRows) Then
                Do Until Not myReader.Read
                    ' Round-tripping through a yyyy/MM/dd string drops any time part, leaving only
                    ' the calendar day.
                    WNENDO = DateTime.Parse(DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    WTUKI = DateTime.Parse(DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd"))
                    ' QKI is 0 for any month other than April or May; for those two months it is 1
                    ' when the NENDO and TUKI years match and 2 when they differ. For example, a
                    ' May TUKI whose year is one past the NENDO year gives 2 and marks the row as
                    ' prior year, while a July TUKI always gives 0.
                    QKI = If(WTUKI.ToString("MM") = "04" Or WTUKI.ToString("MM") = "05", If(WNENDO.ToString("yyyy") = WTUKI.ToString("yyyy"), 1, 2), 0)

                    ' OUTCNT is shared with the other checks, so this row lands after whatever
                    ' earlier calls already wrote.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only grow the last dimension, so the first bound stays at
                    ' 400 and the row index is the second subscript; rows already written are
                    ' kept.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ERRCHK(0, OUTCNT) = DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ' A null month is written to the output slot as an empty string.
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ERRCHK(2, OUTCNT) = myReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = myReader("tb1_HCD")
                    ' QKI 0 and 1 share the current-year label and code 30; only QKI 2 gets the
                    ' 前年度 label and code 31.
                    ERRCHK(4, OUTCNT) = If(QKI = 0 Or QKI = 1, "経理別表（一般）", "経理別表（一般）［前年度］")
                    ERRCHK(5, OUTCNT) = If(QKI = 0 Or QKI = 1, 30, 31)
                    ' Each check k (0 to 3 here) uses column 6+k for its ID, 70+k for the shown
                    ' value, 134+k for a comparison value and 198+k for the verdict, so the four
                    ' columns must move together.
                    ERRCHK(6, OUTCNT) = "E_KB001"
                    ' Val turns the field into a number and the #,0 format adds thousands
                    ' separators with no decimals, so 12345 becomes 12,345.
                    ERRCHK(70, OUTCNT) = Val(myReader("tb1_KB_146")).ToString("#,0")
                    ' These checks have no comparison figure, so the comparison slot is blank.
                    ERRCHK(134, OUTCNT) = ""
                    ' ○ when KB_146 is a multiple of 6, × otherwise; 18 leaves remainder 0 and
                    ' gives ○, 20 leaves remainder 2 and gives ×.
                    ERRCHK(198, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_146") Mod 6) = 0, "○", "×")

                    ERRCHK(7, OUTCNT) = "E_KB002"
                    ERRCHK(71, OUTCNT) = Val(myReader("tb1_KB_156")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = ""
                    ERRCHK(199, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_156") Mod 6) = 0, "○", "×")

                    ERRCHK(8, OUTCNT) = "E_KB003"
                    ERRCHK(72, OUTCNT) = Val(myReader("tb1_KB_166")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = ""
                    ' The last two checks use 4 instead of 6, so 20 passes here while 18 fails.
                    ERRCHK(200, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_166") Mod 4) = 0, "○", "×")

                    ERRCHK(9, OUTCNT) = "E_KB004"
                    ERRCHK(73, OUTCNT) = Val(myReader("tb1_KB_176")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = ""
                    ERRCHK(201, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_176") Mod 4) = 0, "○", "×")

                Loop
            End If
            ' Setting the reference to Nothing after disposing keeps the Finally block from
            ' disposing it a second time on the normal path.
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            ' The caught exception stays as InnerException, and the message is prefixed with the
            ' function name to show which check failed.
            Throw New Exception("経別CHK1 " & ex.Message, ex)
        Finally
            ' 閉じる
            If Not myReader Is Nothing Then
                ' Reached with a live reader only when an exception was thrown before the normal
                ' disposal.
                myReader.Dispose()
            End If
        End Try

        経別CHK1 = True

    End Function
#End Region

#Region "経別CHK3"
    ''' <summary>
    ''' Same query, loop and column layout as 経別CHK1, but for DIV 02 rows, labelled 退職, with codes
    ''' 32 and 33 and check IDs E_KB501 to E_KB504.
    ''' </summary>
    Public Function 経別CHK3(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim sql As String
        Dim myReader As OdbcDataReader = Nothing
        Dim WNENDO As Date
        Dim WTUKI As Date
        Dim QKI As Decimal

        sql = ""
        sql = "SELECT "
        sql = sql & " tb1.NENDO As tb1_NENDO"
        sql = sql & ", tb1.TUKI As tb1_TUKI"
        sql = sql & ", tb1.TCD As tb1_TCD"
        sql = sql & ", tb1.HCD As tb1_HCD"
        sql = sql & ", tb1.KB_146 As tb1_KB_146"
        sql = sql & ", tb1.KB_156 As tb1_KB_156"
        sql = sql & ", tb1.KB_166 As tb1_KB_166"
        sql = sql & ", tb1.KB_176 As tb1_KB_176"
        sql = sql & " FROM KB_01 As tb1 "
        sql = sql & " INNER JOIN KB_03 As tb2 On tb1.NENDO=tb2.NENDO AND tb1.TUKI=tb2.TUKI AND tb1.TCD=tb2.TCD AND tb1.HCD=tb2.HCD AND tb1.DIV=tb2.DIV"
        sql = sql & " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "'"
        sql = sql & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        sql = sql & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        sql = sql & " AND tb1.DIV=02 "

        経別CHK3 = False

        Try

            myReader = dbj.ExecuteSql2(sql)

            If (myReader.HasRows) Then
                Do Until Not myReader.Read
                    WNENDO = DateTime.Parse(DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    WTUKI = DateTime.Parse(DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd"))
                    QKI = If(WTUKI.ToString("MM") = "04" Or WTUKI.ToString("MM") = "05", If(WNENDO.ToString("yyyy") = WTUKI.ToString("yyyy"), 1, 2), 0)

                    OUTCNT = OUTCNT + 1
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ERRCHK(0, OUTCNT) = DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ERRCHK(2, OUTCNT) = myReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = myReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = If(QKI = 0 Or QKI = 1, "経理別表（退職）", "経理別表（退職）［前年度］")
                    ' QKI 2 gives 33; QKI 0 and 1 give 32.
                    ERRCHK(5, OUTCNT) = If(QKI = 0 Or QKI = 1, 32, 33)
                    ERRCHK(6, OUTCNT) = "E_KB501"
                    ERRCHK(70, OUTCNT) = Val(myReader("tb1_KB_146")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = ""
                    ERRCHK(198, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_146") Mod 6) = 0, "○", "×")

                    ERRCHK(7, OUTCNT) = "E_KB502"
                    ERRCHK(71, OUTCNT) = Val(myReader("tb1_KB_156")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = ""
                    ERRCHK(199, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_156") Mod 6) = 0, "○", "×")

                    ERRCHK(8, OUTCNT) = "E_KB503"
                    ERRCHK(72, OUTCNT) = Val(myReader("tb1_KB_166")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = ""
                    ERRCHK(200, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_166") Mod 4) = 0, "○", "×")

                    ERRCHK(9, OUTCNT) = "E_KB504"
                    ERRCHK(73, OUTCNT) = Val(myReader("tb1_KB_176")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = ""
                    ERRCHK(201, OUTCNT) = If(Decimal.Parse(myReader("tb1_KB_176") Mod 4) = 0, "○", "×")

                Loop
            End If
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            Throw New Exception("経別CHK3 " & ex.Message, ex)
        Finally
            ' 閉じる
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try

        経別CHK3 = True

    End Function
#End Region

#Region "経別CHK2"

    ''' <summary>
    ''' Appends one row per DIV 01 record with two sum checks, E_KB005 and E_KB006, each comparing a
    ''' total of four KB_03 fields against figures from the GETUB0 row for the same year, month, TCD
    ''' and HCD. Output codes are 2 and 3 rather than 30 and 31.
    ''' </summary>
    Public Function 経別CHK2(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim sql As String
        Dim myReader As OdbcDataReader = Nothing
        Dim WNENDO As Date
        Dim WTUKI As Date
        Dim QKI As Decimal

        sql = ""
        sql = "SELECT "
        sql = sql & " tb1.NENDO As tb1_NENDO"
        sql = sql & ", tb1.TUKI As tb1_TUKI"
        sql = sql & ", tb1.TCD As tb1_TCD"
        sql = sql & ", tb1.HCD As tb1_HCD"
        sql = sql & ", tb2.KB_246 As tb2_KB_246"
        sql = sql & ", tb2.KB_256 As tb2_KB_256"
        sql = sql & ", tb2.KB_266 As tb2_KB_266"
        sql = sql & ", tb2.KB_276 As tb2_KB_276"
        sql = sql & ", tb2.KB_286 As tb2_KB_286"
        sql = sql & ", tb2.KB_296 As tb2_KB_296"
        sql = sql & ", tb2.KB_306 As tb2_KB_306"
        sql = sql & ", tb2.KB_316 As tb2_KB_316"
        sql = sql & ", tb3.G0B116 As tb3_G0B116"
        sql = sql & ", tb3.G0B126 As tb3_G0B126"
        sql = sql & ", tb3.G0B136 As tb3_G0B136"
        sql = sql & ", tb3.G0B141 As tb3_G0B141"
        sql = sql & ", tb3.G0B161 As tb3_G0B161"
        sql = sql & " FROM KB_01 As tb1 "
        sql = sql & " INNER JOIN KB_03 As tb2 On tb1.NENDO=tb2.NENDO AND tb1.TUKI=tb2.TUKI AND tb1.TCD=tb2.TCD AND tb1.HCD=tb2.HCD AND tb1.DIV=tb2.DIV"
        ' A LEFT JOIN keeps the KB_01 row when no GETUB0 row exists; its G0B columns then come
        ' back null.
        sql = sql & " LEFT JOIN GETUB0 As tb3 On tb1.NENDO=tb3.NENDO AND tb1.TUKI=tb3.TUKI AND tb1.TCD=tb3.TCD AND tb1.HCD=tb3.HCD"
        sql = sql & " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "'"
        sql = sql & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        sql = sql & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        sql = sql & " AND tb1.DIV=01 "

        経別CHK2 = False

        Try

            myReader = dbj.ExecuteSql2(sql)

            If (myReader.HasRows) Then
                Do Until Not myReader.Read

                    ' Five slots hold G0B116, G0B126, G0B136, G0B141 and G0B161 in that order;
                    ' each starts at 0, so a missing GETUB0 row yields 0 instead of null.
                    Dim gﾚｼ対象明細 = New String(4) {}
                    '------------------------------------------
                    Dim i As Integer
                    For i = 0 To 4 Step 1
                        gﾚｼ対象明細(i) = 0
                    Next

                    ' Inside the Read loop a row is current, so this test always passes.
                    If myReader.HasRows Then

                        If Not IsDBNull(myReader("tb3_G0B116")) Then
                            gﾚｼ対象明細(0) = myReader("tb3_G0B116")
                        End If

                        If Not IsDBNull(myReader("tb3_G0B126")) Then
                            gﾚｼ対象明細(1) = myReader("tb3_G0B126")
                        End If

                        If Not IsDBNull(myReader("tb3_G0B136")) Then
                            gﾚｼ対象明細(2) = myReader("tb3_G0B136")
                        End If

                        If Not IsDBNull(myReader("tb3_G0B141")) Then
                            gﾚｼ対象明細(3) = myReader("tb3_G0B141")
                        End If

                        If Not IsDBNull(myReader("tb3_G0B161")) Then
                            gﾚｼ対象明細(4) = myReader("tb3_G0B161")
                        End If

                    End If
                    '------------------------------------------

                    WNENDO = DateTime.Parse(DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    WTUKI = DateTime.Parse(DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd"))
                    QKI = If(WTUKI.ToString("MM") = "04" Or WTUKI.ToString("MM") = "05", If(WNENDO.ToString("yyyy") = WTUKI.ToString("yyyy"), 1, 2), 0)
                    ' G0B136 alone is the comparison figure for the first check.
                    Dim WSYUURYO As Decimal = CDec(gﾚｼ対象明細(2))
                    ' The second comparison figure is G0B116 + G0B126 + G0B161 + G0B141; Val reads
                    ' each slot as a number, so a slot left at 0 adds nothing. For instance 100,
                    ' 200, 0 and 50 give 350.
                    Dim A63 As Decimal = CDec(Val(CStr(gﾚｼ対象明細(0))) + Val(CStr(gﾚｼ対象明細(1))) + Val(CStr(gﾚｼ対象明細(4))) + Val(CStr(gﾚｼ対象明細(3))))

                    OUTCNT = OUTCNT + 1
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ERRCHK(0, OUTCNT) = DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ERRCHK(2, OUTCNT) = myReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = myReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = If(QKI = 0 Or QKI = 1, "経理別表（一般）", "経理別表（一般）［前年度］")
                    ERRCHK(5, OUTCNT) = If(QKI = 0 Or QKI = 1, 2, 3)
                    ERRCHK(6, OUTCNT) = "E_KB005"
                    ' The first check totals KB_246, KB_266, KB_286 and KB_306.
                    ERRCHK(70, OUTCNT) = Val(myReader("tb2_KB_246") + myReader("tb2_KB_266") + myReader("tb2_KB_286") + myReader("tb2_KB_306")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = Val(WSYUURYO).ToString("#,0")
                    ' ○ only when that total equals G0B136 exactly; 10+20+30+40 = 100 passes
                    ' against 100 and fails against 99.
                    ERRCHK(198, OUTCNT) = If(myReader("tb2_KB_246") + myReader("tb2_KB_266") + myReader("tb2_KB_286") + myReader("tb2_KB_306") = WSYUURYO, "○", "×")

                    ERRCHK(7, OUTCNT) = "E_KB006"
                    ' The second check totals the other four fields, KB_256, KB_276, KB_296 and
                    ' KB_316, and its result lands one column to the right of the first.
                    ERRCHK(71, OUTCNT) = Val(myReader("tb2_KB_256") + myReader("tb2_KB_276") + myReader("tb2_KB_296") + myReader("tb2_KB_316")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(A63).ToString("#,0")
                    ' ○ only when that total equals A63 exactly.
                    ERRCHK(199, OUTCNT) = If(myReader("tb2_KB_256") + myReader("tb2_KB_276") + myReader("tb2_KB_296") + myReader("tb2_KB_316") = A63, "○", "×")

                Loop
            End If
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            Throw New Exception("経別CHK2 " & ex.Message, ex)
        Finally
            ' 閉じる
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try

        経別CHK2 = True

    End Function
#End Region

End Class
End Namespace
