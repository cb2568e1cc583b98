' Reads 別表N rows in a month range, optionally narrowed to one insurer and one prefecture, and
' turns each row into a fixed-width text record plus key fields. Results go into the class-level
' arrays ary and keys1–keys5, grown in step under the shared counter DCNT, so repeated calls
' append after earlier entries rather than replacing them. A record and its keys share the same
' index. The reader is disposed in Finally, and any error is rethrown wrapped with the method
' name.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' The month bounds go into an inclusive string BETWEEN on TUKI; an empty insurer number
    ''' selects every insurer, and an empty prefecture number skips that filter.
    ''' </summary>
    Public Function FDGNOS033(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        'データ読込み
        Dim objRecReadCsv As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim Regstr As String = ""
        sqlstr = "select "
        sqlstr = sqlstr & " tb1.NENDO as tb1_NENDO"
        sqlstr = sqlstr & ",tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr & ",tb1.TCD as tb1_TCD"
        sqlstr = sqlstr & ",tb1.HCD as tb1_HCD"
        sqlstr = sqlstr & ",tb1.区分 as tb1_区分"
        sqlstr = sqlstr & ",tb1.N_64 as tb1_N_64"
        sqlstr = sqlstr & ",tb1.N_65 as tb1_N_65"
        sqlstr = sqlstr & ",tb1.N_82 as tb1_N_82"
        sqlstr = sqlstr & ",tb1.N_83 as tb1_N_83"
        sqlstr = sqlstr & ",tb1.N_84 as tb1_N_84"
        sqlstr = sqlstr & ",tb1.N_85 as tb1_N_85"
        sqlstr = sqlstr & ",tb1.N_41A as tb1_N_41A"
        sqlstr = sqlstr & ",tb1.N_42A as tb1_N_42A"
        sqlstr = sqlstr & ",tb1.N_43A as tb1_N_43A"
        sqlstr = sqlstr & ",tb1.N_44A as tb1_N_44A"
        sqlstr = sqlstr & ",tb1.N_45A as tb1_N_45A"
        sqlstr = sqlstr & " from 別表N as tb1 "
        ' Both branches require the HCD to exist in 保険者マスタ and exclude codes 901 to 914; only the
        ' second also restricts to one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr = sqlstr & " where  "
            ' Quotes are doubled so a bound containing an apostrophe stays inside its SQL literal.
            sqlstr = sqlstr & "tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sqlstr = sqlstr & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) "


            sqlstr = sqlstr & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            sqlstr = sqlstr & " where  "
            sqlstr = sqlstr & "tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sqlstr = sqlstr & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)   "

            ' Val turns the text into a number, so "012" yields tb1.HCD=12, unquoted; text with no
            ' leading digits yields 0.
            sqlstr = sqlstr & " and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

            sqlstr = sqlstr & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' This is appended after either branch, so it always joins the WHERE clause with "and";
        ' Val treats it the same way as the insurer number.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sqlstr = sqlstr & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        Dim Rtn As Boolean
        Rtn = False
        Try
            objRecReadCsv = db.ExecuteSql2(sqlstr)

            ' With no rows, the arrays and DCNT stay unchanged, and the method still returns True.
            If objRecReadCsv.HasRows Then

                Dim Dtmp As Date
                Dim Dtmp2 As Date
                Dim i As Integer

                Dim NEN As Date

                While objRecReadCsv.Read

                    Dtmp = (objRecReadCsv("tb1_TUKI"))
                    NEN = (objRecReadCsv("tb1_NENDO"))

                    ' DCNT is incremented before each resize, so index DCNT is a fresh last slot;
                    ' ReDim Preserve keeps all earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ' The record is built in the order given by the position comments. Each amount
                    ' field is a sign character, "0" for zero or positive and "-" for negative,
                    ' followed by the absolute value padded to 12 digits. For example, -1500
                    ' becomes "-000000001500". Unused amount slots are filled with thirteen zeros.
                    Regstr = ""
                    'Rec{1-4}(4) 
                    Regstr = Regstr & GetWarekiYM(Date.Parse(objRecReadCsv("tb1_NENDO"))).Substring(5, 2)
                    'Rec{5-12}(8) 
                    Regstr = Regstr & GetWarekiYM(Date.Parse(objRecReadCsv("tb1_TUKI"))).Substring(5, 4)

                    'Rec{13-14}(2)
                    i = Integer.Parse(objRecReadCsv("tb1_TCD"))
                    ' The "00" format pads the prefecture code, so 7 becomes "07"; HCD below uses
                    ' "000", so 12 becomes "012".
                    Regstr = Regstr & i.ToString("00")


                    'Rec{15-17}(3)
                    i = Integer.Parse(objRecReadCsv("tb1_HCD"))
                    Regstr = Regstr & i.ToString("000")

                    'Rec{18-19}(2)

                    Regstr = Regstr & If(objRecReadCsv("tb1_区分") = 2, "N2", If(objRecReadCsv("tb1_区分") = 3, "N3", If(objRecReadCsv("tb1_区分") = 4, "N4", If(objRecReadCsv("tb1_区分") = 5, "N5", "N "))))

                    'Rec{20-21}(2)

                    Regstr = Regstr & "03"

                    'Rec{22}(1)

                    Regstr = Regstr & "1"

                    'Rec{23-28}(6)

                    Dtmp2 = System.DateTime.Today
                    ' Today's date is written as yyMMdd, so the same data gives different records
                    ' on different days. For the next field, a TUKI earlier than 20020601 uses its
                    ' own wareki year-month. Otherwise TUKI is first passed to HIdukeWA with -3
                    ' and "M".
                    Regstr = Regstr & Dtmp2.ToString("yyMMdd")

                    'Rec{29-32}(4)

                    Regstr = Regstr & If(Dtmp.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(objRecReadCsv("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(objRecReadCsv("tb1_TUKI"), -3, "M")).Substring(5, 4))

                    'Rec{33-64}(32)
                    Regstr = Regstr & If(objRecReadCsv("tb1_HCD") >= "001" And objRecReadCsv("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & objRecReadCsv("tb1_TCD") & " and " & "HCD" & "=" & objRecReadCsv("tb1_HCD")), " ")

                    'Rec{65-76}(12)

                    Regstr = Regstr & "             "

                    'Rec{77-88}(12)

                    Regstr = Regstr & "             "

                    'Rec{89-96}(8)

                    Regstr = Regstr & "        "

                    'N_64 N25 N遺族年金・保険給付
                    'Rec{97-108}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_64") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_64"))).ToString("000000000000")
                    'N_65 N26 N遺族年金・保険給付
                    'Rec{109-120}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_65") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_65"))).ToString("000000000000")

                    'N_66 N27 N遺族年金・保険給付
                    'Rec{121-132}(12)
                    Regstr = Regstr & "0000000000000"
                    'Rec{133-144}(12)
                    Regstr = Regstr & "0000000000000"

                    'N64 N25 N遺族年金・保険給付
                    'Rec{145-156}(12)
                    Regstr = Regstr & "0000000000000"
                    'Rec{157-168}(12)
                    Regstr = Regstr & "0000000000000"

                    'N_82 N47 保健事業
                    'Rec{169-180}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_82") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_82"))).ToString("000000000000")
                    'N_83 N48 保健事業
                    'Rec{181-192}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_83") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_83"))).ToString("000000000000")
                    'N_84 N49 保健事業
                    'Rec{193-204}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_84") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_84"))).ToString("000000000000")
                    'N_85 N50 保健事業
                    'Rec{205-216}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_85") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_85"))).ToString("000000000000")

                    'N_86 N51 保健事業
                    'Rec{217-228}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_41A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_41A"))).ToString("000000000000")

                    'N_87 N52 保健事業
                    'Rec{229-260}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_42A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_42A"))).ToString("000000000000")

                    'N_88 N53 保健事業
                    'Rec{261-272}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_43A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_43A"))).ToString("000000000000")
                    'N_89 N54 保健事業
                    'Rec{273-284}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_44A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_44A"))).ToString("000000000000")
                    'N_90 N55 保健事業
                    'Rec{285-296}(12)
                    Regstr = Regstr & If(objRecReadCsv("tb1_N_45A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(objRecReadCsv("tb1_N_45A"))).ToString("000000000000")

                    ' keys1 takes the year from TUKI; NEN is used only on the other branch.
                    If IsDBNull(Dtmp) Then
                        keys1(DCNT) = NEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = Dtmp.ToString("yyyy")
                    End If


                    '取得したデータセグメント名を入れる領域を作る
                    keys2(DCNT) = If(objRecReadCsv("tb1_区分") = 2, "6N2", If(objRecReadCsv("tb1_区分") = 3, "6N3", If(objRecReadCsv("tb1_区分") = 4, "6N4", If(objRecReadCsv("tb1_区分") = 5, "6N5", "6N0"))))

                    ' keys2 above maps 区分 2–5 to "6N2"–"6N5" and any other value to "6N0", in
                    ' parallel with the "N2"–"N " code in the record. keys3 and keys4 repeat the
                    ' same padded TCD and HCD used there.
                    i = Integer.Parse(objRecReadCsv("tb1_TCD"))
                    keys3(DCNT) = i.ToString("00")
                    i = Integer.Parse(objRecReadCsv("tb1_HCD"))
                    keys4(DCNT) = i.ToString("000")

                    ' This matches the fixed "03" written at record positions 20–21.
                    keys5(DCNT) = "03"

                    ' The record is stored at the same index as its keys, so all the arrays stay
                    ' aligned.
                    ary(DCNT) = Regstr
                End While

            End If

            ' This is reached only after every row has been read, so True means the whole result
            ' set was appended.
            Rtn = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception; in this path nothing is
            ' returned and the caller receives the exception.
            Throw New Exception("FDGNOS033 " & ex.Message, ex)
        Finally
            ' This runs on success and on failure, so the reader is closed even when building a
            ' record throws.
            If objRecReadCsv IsNot Nothing Then
                objRecReadCsv.Dispose()
            End If
        End Try
        ' Whenever the method returns normally, the value is True.
        Return Rtn
    End Function


End Class
End Namespace
