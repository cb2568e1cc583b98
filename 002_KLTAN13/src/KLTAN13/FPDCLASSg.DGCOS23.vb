' Builds fixed-width text records for form type 23 from GETUC04 rows for one prefecture and one
' month range, optionally narrowed to one insurer. DGCOS23 assembles a SQL query and reads it
' through db.ExecuteSql2. For each row it appends one record to ary and its sort keys to keys1
' through keys5 at index DCNT, growing every array by one. DCNT and these arrays are not local, so
' each call appends after whatever earlier calls left there. Code lookups go through Refer, and
' era-style dates through GetWareki, GetWarekiYM and HIdukeWA.
Option Explicit On

Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '----------------------------------------------------------------------
    '　概　要：帳票23データ作成
    '　機　能：GETUC04 から帳票種類23の出力データを作成する
    '----------------------------------------------------------------------
    Public Function DGCOS23(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr1 As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wky As String = ""

        '抽出
        strSQL = "select "
        ' Every column is aliased with a tb1_ prefix because the reader loop reads fields by these
        ' alias names.
        strSQL &= " tb1.NENDO as tb1_NENDO"          '年度
        strSQL &= ",tb1.TUKI as tb1_TUKI"            '進捗年月
        strSQL &= ",tb1.TCD as tb1_TCD"              '都道府県コード
        strSQL &= ",tb1.HCD as tb1_HCD"              '保険者コード
        ' Each of the fifteen columns G0C331 through G0C345 becomes one 13-character amount field,
        ' in this same order.
        strSQL &= ",tb1.G0C331 as tb1_G0C331"        '85歳以上男性20000単位以上
        strSQL &= ",tb1.G0C332 as tb1_G0C332"        '85歳以上男性100000単位以上
        strSQL &= ",tb1.G0C333 as tb1_G0C333"        '85歳以上女性20000単位以上
        strSQL &= ",tb1.G0C334 as tb1_G0C334"        '85歳以上女性200000単位以上
        strSQL &= ",tb1.G0C335 as tb1_G0C335"        '被保険者20000単位以上
        strSQL &= ",tb1.G0C336 as tb1_G0C336"        '認定を受けていない者の給付額30000単位以上
        strSQL &= ",tb1.G0C337 as tb1_G0C337"        '認定を受けた被保険者300000単位以上
        strSQL &= ",tb1.G0C338 as tb1_G0C338"        '認定を受けていない者の給付額55000単位以上
        strSQL &= ",tb1.G0C339 as tb1_G0C339"        '認定を受けた被保険者550000単位以上
        strSQL &= ",tb1.G0C340 as tb1_G0C340"        '認定を受けていない者の給付額を控除額88000単位以上
        strSQL &= ",tb1.G0C341 as tb1_G0C341"        '認定を受けた被保険者880000単位以上
        strSQL &= ",tb1.G0C342 as tb1_G0C342"        '認定を受けたした者の給付額を控除額88000単位以上
        strSQL &= ",tb1.G0C343 as tb1_G0C343"        '認定を受けていない者の給付額を控除額305000単位以上
        strSQL &= ",tb1.G0C344 as tb1_G0C344"        '69歳以下の認定を受けた被保険者の給付費用額を限度額控除前の金額のうち101000単位以上
        strSQL &= ",tb1.G0C345 as tb1_G0C345"        '70歳以上の認定を受けた被保険者の給付費用額を限度額控除前の金額のうち167000単位以上
        strSQL &= " from GETUC04 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture; otherwise the query is
        ' also filtered to that single HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            ' Val turns the prefecture number into a bare numeric literal, so "01" becomes 1 and
            ' non-numeric text becomes 0. Month bounds are quoted, with any single quote doubled.
            strSQL &= "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   "
            strSQL &= "(select G_FPD from 報告マスタ where  TCD=tb1.TCD "
            ' A row is kept only if the insurer exists in 保険者マスタ, 報告マスタ has G_FPD = 1 for it, and
            ' HCD is not one of 901 through 914.
            strSQL &= "  and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            strSQL &= "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   "
            strSQL &= "(select G_FPD from 報告マスタ where  TCD=tb1.TCD "
            strSQL &= "  and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function stays False unless the whole loop finishes; any error is rethrown instead
        ' of returning a value.
        DGCOS23 = False

        Try
            dr1 = db.ExecuteSql2(strSQL)
            If dr1.HasRows Then

                While dr1.Read

                    ' wnendo1 holds TUKI and wtuki1 holds NENDO, the reverse of their names; the
                    ' later date tests and keys1 use wnendo1.
                    Dim wnendo1 As Date = dr1.Item("tb1_TUKI")
                    Dim wtuki1 As Date = dr1.Item("tb1_NENDO")

                    ' Refer looks up OLDHCD in 保険者マスタ for this TCD and HCD. A result of "0" means
                    ' there is no older code.
                    Dim NewHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr1.Item("tb1_TCD") & " and " & "HCD=" & dr1.Item("tb1_HCD"))
                    If NewHCD = "0" Then
                        NewHCD = ""
                    End If
                    ' STRHCD is the older insurer code when one exists, otherwise the row's own
                    ' HCD. It feeds both the record and keys4.
                    Dim STRHCD As String = CStr(IIf(NewHCD <> "", NewHCD, dr1.Item("tb1_HCD")))

                    ' DCNT is incremented before the arrays grow, so this row's record and keys
                    ' all land at the new upper bound DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '年月の和暦
                    wky = ""
                    ' The record starts with two characters taken from position 5 of the NENDO era
                    ' string, then four from position 5 of the TUKI era string.
                    wky &= GetWareki(dr1.Item("tb1_NENDO")).Substring(5, 2)    '年度
                    wky &= GetWarekiYM(dr1.Item("tb1_TUKI")).Substring(5, 4)    '進捗年月

                    ' The prefecture code is padded to two digits and the insurer code to three,
                    ' e.g. TCD 1 gives "01" and STRHCD "5" gives "005".
                    wky &= Integer.Parse(dr1.Item("tb1_TCD")).ToString("00").ToString     '都道府県コード
                    wky &= Integer.Parse(STRHCD).ToString("000").ToString     '保険者コード
                    ' After the fixed text "C ", "23", "1" and today's yyMMdd comes the target
                    ' month. If TUKI is on or after 2002-06-01 and HCD is 1–299 or 999, it is TUKI
                    ' shifted by -3 months, otherwise by -2. For example, TUKI 2010-07 with HCD
                    ' 100 gives 2010-04, and with HCD 500 gives 2010-05. The yyyyMMdd strings
                    ' compare correctly because they have a fixed width.
                    wky &= "C "
                    '帳票種類
                    wky &= "23"
                    '提出区分
                    wky &= "1"
                    '作成年月日
                    wky &= Date.Today.ToString("yyMMdd").ToString

                    '対象年月
                    wky &= IIf(wnendo1.ToString("yyyyMMdd").ToString >= "20020601" And ((dr1.Item("tb1_HCD") >= 1 And dr1.Item("tb1_HCD") <= 299) Or (dr1.Item("tb1_HCD") = 999)), GetWarekiYM(HIdukeWA(dr1.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr1.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '保険者補助金区分
                    wky &= IIf(dr1.Item("tb1_HCD") >= "001" And dr1.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr1.Item("tb1_TCD") & " and " & "HCD" & "=" & dr1.Item("tb1_HCD")), " ")

                    '予備
                    wky &= "             "
                    ' The subsidy field is DIV from 保険者マスタ when HCD lies in "001"–"887", otherwise
                    ' one space. IIf evaluates both branches, so Refer runs for every row. The
                    ' three filler strings here add 34 spaces.
                    wky &= "             "
                    ' Each amount field is a sign character, "0" for zero or positive and "-" for
                    ' negative, followed by the absolute value in twelve digits. For example, 1234
                    ' gives "0000000001234" and -5 gives "-000000000005". For G0C342 through
                    ' G0C345, when TUKI is exactly 2008-06-01 and HCD is 1–299 or 999, thirteen
                    ' zeros are written instead of the value.
                    wky &= "        "

                    '85歳以上男性20000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C331") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C331") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C331") + 0)).ToString("000000000000").ToString)
                    '85歳以上男性100000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C332") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C332") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C332") + 0)).ToString("000000000000").ToString)
                    '85歳以上女性20000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C333") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C333") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C333") + 0)).ToString("000000000000").ToString)
                    '85歳以上女性100000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C334") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C334") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C334") + 0)).ToString("000000000000").ToString)
                    '被保険者20000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C335") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C335") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C335") + 0)).ToString("000000000000").ToString)
                    '認定を受けていない者の給付額30000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C336") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C336") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C336") + 0)).ToString("000000000000").ToString)
                    '認定を受けた被保険者300000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C337") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C337") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C337") + 0)).ToString("000000000000").ToString)
                    '認定を受けていない者の給付額55000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C338") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C338") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C338") + 0)).ToString("000000000000").ToString)
                    '認定を受けた被保険者550000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C339") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C339") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C339") + 0)).ToString("000000000000").ToString)
                    '認定を受けていない者の給付額を控除額88000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C340") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C340") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C340") + 0)).ToString("000000000000").ToString)
                    '認定を受けた被保険者880000単位以上
                    wky &= IIf(dr1.Item("tb1_G0C341") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C341") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C341") + 0)).ToString("000000000000").ToString)

                    '認定を受けたした者の給付額を控除額88000単位以上
                    wky &= IIf(wnendo1.ToString("yyyyMMdd").ToString = "20080601" And ((dr1.Item("tb1_HCD") >= 1 And dr1.Item("tb1_HCD") <= 299) Or (dr1.Item("tb1_HCD") = 999)), "0000000000000", IIf(dr1.Item("tb1_G0C342") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C342") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C342") + 0)).ToString("000000000000").ToString))
                    '認定を受けていない者の給付額を控除額305000単位以上
                    wky &= IIf(wnendo1.ToString("yyyyMMdd").ToString = "20080601" And ((dr1.Item("tb1_HCD") >= 1 And dr1.Item("tb1_HCD") <= 299) Or (dr1.Item("tb1_HCD") = 999)), "0000000000000", IIf(dr1.Item("tb1_G0C343") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C343") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C343") + 0)).ToString("000000000000").ToString))

                    '69歳以下の認定を受けた被保険者の給付費用額を限度額控除前の金額のうち101000単位以上
                    wky &= IIf(wnendo1.ToString("yyyyMMdd").ToString = "20080601" And ((dr1.Item("tb1_HCD") >= 1 And dr1.Item("tb1_HCD") <= 299) Or (dr1.Item("tb1_HCD") = 999)), "0000000000000", IIf(dr1.Item("tb1_G0C344") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C344") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C344") + 0)).ToString("000000000000").ToString))

                    '70歳以上の認定を受けた被保険者の給付費用額を限度額控除前の金額のうち167000単位以上
                    wky &= IIf(wnendo1.ToString("yyyyMMdd").ToString = "20080601" And ((dr1.Item("tb1_HCD") >= 1 And dr1.Item("tb1_HCD") <= 299) Or (dr1.Item("tb1_HCD") = 999)), "0000000000000", IIf(dr1.Item("tb1_G0C345") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C345") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_G0C345") + 0)).ToString("000000000000").ToString))

                    'キー項目
                    If IsDBNull(wnendo1) Then
                        keys1(DCNT) = wtuki1.ToString("yyyy")
                    Else
                        ' keys1 receives the four-digit year of TUKI, e.g. 2010-07-01 gives
                        ' "2010".
                        keys1(DCNT) = wnendo1.ToString("yyyy")
                    End If

                    ' The class code depends on the raw HCD, not STRHCD: 0 gives "2C1", 999 gives
                    ' "2C2", 888 gives "2C3", and anything else gives "2C4".
                    keys2(DCNT) = CStr(IIf(dr1.Item("tb1_HCD") = 0, "2C1", IIf(dr1.Item("tb1_HCD") = 999, "2C2", IIf(dr1.Item("tb1_HCD") = 888, "2C3", "2C4"))))  '識別区分
                    ' keys3 and keys4 use the same padding as the record, so the keys match the
                    ' codes embedded in ary.
                    keys3(DCNT) = Integer.Parse(dr1.Item("tb1_TCD")).ToString("00").ToString  '都道府県番号
                    keys4(DCNT) = Integer.Parse(STRHCD).ToString("000").ToString  '保険者番号
                    keys5(DCNT) = "23"  '帳票種類

                    ' ary(DCNT) stores the finished record at the same index as its keys, pairing
                    ' each record with its sort keys.
                    ary(DCNT) = wky

                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the message is prefixed
            ' with "DGCOS23 " so callers can tell which form failed.
            Throw New Exception("DGCOS23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the error path. The check skips
            ' disposal when ExecuteSql2 failed before returning a reader.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try

        ' This is reached only when every row was appended without error, including when the query
        ' returned no rows.
        DGCOS23 = True

    End Function

End Class
End Namespace
