' Reads monthly rows from GETUC05 for one prefecture code and a month range, optionally narrowed
' to one insurer code, and turns each row into a fixed-width record string of kind "37". Only
' insurers that exist in 保険者マスタ, are flagged G_FPD = 1 in 報告マスタ and fall outside codes 901–914 are
' selected. Each record is appended to the class-level array ary, with its keys in keys1–keys5 at
' the same index. DCNT advances once per row and is not reset here, so repeated calls add to the
' same arrays. ToSqlCode checks the numeric codes spliced into the SQL.
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports KLTAN13.CaptionKeisan

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '--------------------------------
    Public Function DGCOS37(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The function either returns True after every row has been read or throws, because any
        ' failure is rethrown with the prefix "DGCOS37 ".
        Dim rtn As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim cntstr As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop reads fields only through these
        ' aliases, so renaming a column here needs the same change below.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.G0C541 as tb1_G0C541"
        sql &= ",tb1.G0C542 as tb1_G0C542"
        sql &= ",tb1.G0C543 as tb1_G0C543"
        sql &= ",tb1.G0C544 as tb1_G0C544"
        sql &= ",tb1.G0C545 as tb1_G0C545"
        sql &= ",tb1.G0C546 as tb1_G0C546"
        sql &= ",tb1.G0C547 as tb1_G0C547"
        sql &= ",tb1.G0C548 as tb1_G0C548"
        sql &= ",tb1.G0C549 as tb1_G0C549"
        sql &= ",tb1.G0C550 as tb1_G0C550"
        sql &= ",tb1.G0C551 as tb1_G0C551"
        sql &= ",tb1.G0C552 as tb1_G0C552"
        sql &= ",tb1.G0C553 as tb1_G0C553"
        sql &= ",tb1.G0C554 as tb1_G0C554"
        sql &= ",tb1.G0C555 as tb1_G0C555"
        sql &= " from GETUC05 as tb1 "

        ' An empty insurer code selects every qualifying insurer of the prefecture, while a given
        ' code adds an HCD condition for that one insurer. Month bounds are quoted with their
        ' single quotes doubled. TCD and HCD go through ToSqlCode, which accepts only digit
        ' strings, so an empty prefecture code throws before the query runs.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
            & " tb1.TUKI" _
                & " between '" & Replace(g開始年月, "'", "''") & "'" _
                & " and '" & Replace(g終了年月, "'", "''") & "' " _
            & "  and " _
            & "  tb1.TCD=" & ToSqlCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
            & " tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD  " _
            & " and " _
            & "  HCD=tb1.HCD)=1" _
            & " and " _
           & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
            & " tb1.TUKI" _
                & " between '" & Replace(g開始年月, "'", "''") & "'" _
                & " and '" & Replace(g終了年月, "'", "''") & "' " _
            & "  and " _
            & "  tb1.TCD=" & ToSqlCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()) _
            & "  and " _
            & "  tb1.HCD=" & ToSqlCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()) _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
            & " tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD  " _
            & " and " _
            & "  HCD=tb1.HCD)=1" _
            & " and " _
           & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        rtn = False
        Try
            ' The reader is disposed in Finally whether or not the loop completes.
            dr = db.ExecuteSql2(sql)
            If dr.HasRows Then
                While dr.Read
                    Dim d年月 As Date
                    d年月 = dr("tb1_TUKI")
                    Dim d年度 As Date
                    d年度 = dr("tb1_NENDO")
                    Dim strOLDHCD As String
                    ' Looks up the insurer's former code, and a stored "0" counts as no former
                    ' code. When a former code exists, it replaces HCD in the record's code field
                    ' and in keys4. Example: HCD 105 with OLDHCD 12 gives keyHCD "012".
                    strOLDHCD = Refer(
                        "保険者マスタ",
                        "OLDHCD",
                        "TCD=" & dr("tb1_TCD") & " and HCD=" & dr("tb1_HCD"))
                    If strOLDHCD = "0" Then
                        strOLDHCD = ""
                    End If
                    Dim keyHCD As String

                    keyHCD = IIf(strOLDHCD <> "",
                             strOLDHCD,
                             dr("tb1_HCD"))

                    ' DCNT is incremented before the resize, so the new entry lands at the last
                    ' index and all arrays stay the same length. Rows from earlier calls are kept.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built field by field in a fixed order. The header holds two
                    ' characters from the Wareki fiscal year, four from the Wareki month, the
                    ' two-digit prefecture, the three-digit insurer key, "C ", the kind "37", "1"
                    ' and today's date as yyMMdd.
                    cntstr = ""
                    cntstr &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    cntstr &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' Integer.Parse throws on non-numeric codes. The formats pad with zeros, so
                    ' TCD 7 becomes "07".
                    cntstr &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    cntstr &= Integer.Parse(keyHCD).ToString("000").ToString()
                    cntstr &= "C "
                    cntstr &= "37"
                    cntstr &= "1"
                    ' Because today's date is included, the output differs from run to run even
                    ' for the same data.
                    cntstr &= Date.Today.ToString("yyMMdd").ToString()

                    ' Appends a Wareki month taken back from TUKI. The offset is -3 when TUKI is
                    ' on or after 2002-06-01 and HCD is in 1–299 or is 999, and -2 otherwise. The
                    ' yyyyMMdd strings compare correctly as text because they have a fixed width.
                    ' Example: TUKI 2002-07 with HCD 150 uses -3, and with HCD 500 it uses -2. And
                    ' binds tighter than Or, so the condition reads (1–299) Or 999.
                    cntstr &= IIf(d年月.ToString("yyyyMMdd").ToString >= "20020601" _
                        And (dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299 _
                            Or dr("tb1_HCD") = 999 _
                            ),
                                  GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                  GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Appends DIV from 保険者マスタ when HCD is between "001" and "887", and one space
                    ' otherwise. IIf evaluates all of its arguments, so Refer runs for every row
                    ' even when its result is discarded.
                    cntstr &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer(
                        "保険者マスタ",
                        "DIV",
                        "TCD=" & dr("tb1_TCD") _
                        & " and " _
                        & "HCD" _
                        & "=" _
                        & dr("tb1_HCD")),
                               " ")

                    ' Thirty-four spaces of fixed padding come before the amounts.
                    cntstr &= "             "
                    cntstr &= "             "
                    cntstr &= "        "
                    ' Each amount field is 13 characters: "0" or "-" for the sign, then the
                    ' absolute value padded with zeros to 12 digits. For example, 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". Adding 0 makes the sign
                    ' test numeric. Fifteen such fields follow, G0C541 to G0C555. The last two are
                    ' written as thirteen zeros instead when TUKI is exactly 2008-06-01 and HCD is
                    ' in 1–299 or is 999.
                    cntstr &= IIf(dr("tb1_G0C541") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C541") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C541") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C542") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C542") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C542") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C543") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C543") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C543") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C544") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C544") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C544") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C545") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C545") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C545") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C546") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C546") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C546") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C547") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C547") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C547") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C548") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C548") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C548") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C549") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C549") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C549") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C550") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C550") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C550") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C551") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C551") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C551") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C552") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C552") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C552") + 0)).ToString("000000000000").ToString())

                    cntstr &= IIf(dr("tb1_G0C553") + 0 >= 0,
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C553") + 0)).ToString("000000000000").ToString(),
                                  "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C553") + 0)).ToString("000000000000").ToString())

                    ' 2008/4/1から区分22の欄追加
                    cntstr &= IIf(d年月.ToString("yyyyMMdd").ToString = "20080601" And _
                                  (dr("tb1_HCD") >= 1 And _
                                  dr("tb1_HCD") <= 299 Or _
                                  dr("tb1_HCD") = 999), "0000000000000", _
                              IIf(dr("tb1_G0C554") + 0 >= 0, _
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C554") + 0)).ToString("000000000000").ToString(), _
                                   "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C554") + 0)).ToString("000000000000").ToString()))
                    ' 2008/4/1から区分23の欄追加
                    cntstr &= IIf(d年月.ToString("yyyyMMdd").ToString = "20080601" And _
                                  (dr("tb1_HCD") >= 1 And _
                                  dr("tb1_HCD") <= 299 Or _
                                  dr("tb1_HCD") = 999), "0000000000000", _
                                IIf(dr("tb1_G0C555") + 0 >= 0, _
                                  "0" _
                                  & Math.Abs(Decimal.Parse(dr("tb1_G0C555") + 0)).ToString("000000000000").ToString(), _
                                   "-" _
                                   & Math.Abs(Decimal.Parse(dr("tb1_G0C555") + 0)).ToString("000000000000").ToString()))

                    ' keys1 holds the four-digit calendar year of TUKI, with the year of NENDO as
                    ' the other branch.
                    If IsDBNull(d年月) Then
                        keys1(DCNT) = d年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = d年月.ToString("yyyy")
                    End If

                    ' keys2 groups insurers: HCD 0 gives "2C1", 999 gives "2C2", 888 gives "2C3",
                    ' and any other code gives "2C4". keys3 to keys5 repeat the prefecture,
                    ' insurer key and record kind at index DCNT, alongside ary.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(keyHCD).ToString("000").ToString()
                    keys5(DCNT) = "37"
                    ary(DCNT) = cntstr

                End While
            End If
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception("DGCOS37 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' Accepts only non-empty strings of ASCII digits and returns them unchanged. The value is
    ''' inserted into the SQL without quotes, so anything else is rejected. Nothing, an empty string
    ''' or "12a" raises ArgumentException.
    ''' </summary>
    Private Shared Function ToSqlCode(ByVal value As String) As String
        If value Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(value, "^[0-9]+$") Then
            Throw New ArgumentException("Invalid code value.", "value")
        End If
        Return value
    End Function


End Class

End Namespace
