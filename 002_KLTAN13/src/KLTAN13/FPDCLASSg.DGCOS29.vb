' Builds one fixed-width text record, of record type "C" and data code "29", for each qualifying
' row of GETUC04. The rows come from one prefecture over a month range, optionally narrowed to one
' insurer. The SQL is built first and run through db.ExecuteSql2. Each row is then turned into a
' record: the insurer number is remapped through 保険者マスタ.OLDHCD, dates are rendered with
' GetWareki/GetWarekiYM, and fifteen signed counts are appended. Every record goes into the
' class-level array ary, with sort keys in keys1–keys5, at the index given by the shared counter
' DCNT. The function returns True when the rows are done and rethrows any failure.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports Owin
Imports KLTAN13
Imports System.Math
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg


    '---------------------



    '2)データラインテーブル

    Public Function DGCOS29(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'つじつまマーク作成

        Dim rs As Odbc.OdbcDataReader = Nothing
        ' mySQL holds the query text; mySQLNC is rebuilt from empty for each row and becomes that
        ' row's finished record.
        Dim mySQL As String = ""
        Dim mySQLNC As String = ""

        ' w1 receives the TUKI month and w2 the NENDO value of the current row; int1 only serves
        ' to call Int32.Parse.
        Dim w1 As DateTime
        Dim w2 As DateTime
        Dim wHCD As String
        Dim int1 As Int32


        '取得金額　県市を取得


        'SQL文作成
        mySQL = "select "
        mySQL &= " tb1.NENDO as tb1_NENDO"
        mySQL &= ",tb1.TUKI as tb1_TUKI"
        mySQL &= ",tb1.TCD as tb1_TCD"
        mySQL &= ",tb1.HCD as tb1_HCD"

        mySQL &= ",tb1.G0C421 as tb1_G0C421"
        mySQL &= ",tb1.G0C422 as tb1_G0C422"
        mySQL &= ",tb1.G0C423 as tb1_G0C423"
        mySQL &= ",tb1.G0C424 as tb1_G0C424"
        mySQL &= ",tb1.G0C425 as tb1_G0C425"
        mySQL &= ",tb1.G0C426 as tb1_G0C426"
        mySQL &= ",tb1.G0C427 as tb1_G0C427"
        mySQL &= ",tb1.G0C428 as tb1_G0C428"
        mySQL &= ",tb1.G0C429 as tb1_G0C429"
        mySQL &= ",tb1.G0C430 as tb1_G0C430"
        mySQL &= ",tb1.G0C431 as tb1_G0C431"
        mySQL &= ",tb1.G0C432 as tb1_G0C432"
        mySQL &= ",tb1.G0C433 as tb1_G0C433"
        mySQL &= ",tb1.G0C434 as tb1_G0C434"
        mySQL &= ",tb1.G0C435 as tb1_G0C435"


        mySQL &= " from GETUC04 as tb1 "

        ' With an empty insurer number, every insurer in the prefecture is selected; otherwise
        ' only that one. Both branches require the insurer to exist in 保険者マスタ and to have
        ' 報告マスタ.G_FPD = 1, and both exclude HCD 901–914. The month bounds are quoted with single
        ' quotes doubled. TCD and HCD pass through CInt, so "013" becomes 13, and a non-numeric
        ' value throws here, before the Try.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            mySQL &= " where " _
        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
        & "   and   tb1.TCD=" & CInt(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the branch above, plus an exact HCD match.
            mySQL &= " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & CInt(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & "   and   tb1.HCD=" & CInt(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Failures leave through the rethrow in Catch, so a normal exit returns True.
        DGCOS29 = False
        Try


            '明細作成
            rs = db.ExecuteSql2(mySQL)

            ' With no matching rows, DCNT and the arrays are left unchanged and the result is
            ' still True.
            If rs.HasRows Then

                Do Until rs.Read = False

                    '年月日取得
                    w1 = rs.Item("tb1_TUKI")
                    w2 = rs.Item("tb1_NENDO")
                    ' An OLDHCD of "0" is treated as "no old number", so the row's own HCD is used
                    ' instead. For example, OLDHCD "0" and HCD 45 give wHCD 45, which is written
                    ' as "045".
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD=" & rs.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If

                    ' IIf evaluates both arguments, so rs.Item("tb1_HCD") is read even when wHCD
                    ' is kept.
                    wHCD = IIf(wHCD <> "", wHCD, rs.Item("tb1_HCD"))

                    'レコード区分
                    DCNT = DCNT + 1
                    ' DCNT is incremented before use, so records fill index DCNT onward after
                    ' whatever the caller already stored. All six arrays are resized together so
                    ' that one index addresses a record and its keys.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record starts with fixed slices: characters 5–6 of GetWareki(NENDO) and
                    ' 5–8 of GetWarekiYM(TUKI), then TCD padded to two digits, the insurer to
                    ' three, "C ", "29", "1" and today's date as yyMMdd. Next comes a shifted
                    ' month. If TUKI is on or after 20020601 (compared as a fixed-width yyyyMMdd
                    ' string) and HCD is 1–299 or 999, TUKI is shifted by -3 months; otherwise by
                    ' -2. The 保険者マスタ.DIV code is added only when HCD lies between "001" and "887",
                    ' and a single space is added otherwise.
                    mySQLNC = ""
                    '提供年月２
                    mySQLNC &= GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)
                    '処理年月

                    mySQLNC &= GetWarekiYM(rs.Item("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号
                    mySQLNC &= int1.Parse(rs.Item("tb1_TCD")).ToString("00").ToString

                    '保険者番号
                    mySQLNC &= int1.Parse(wHCD).ToString("000").ToString

                    'レコード区分（データレコード　”Ｃ”）
                    mySQLNC &= "C "
                    'データ識別コード（”２９”）
                    mySQLNC &= "29"
                    '改行 '型
                    mySQLNC &= "1"

                    '提供年月
                    mySQLNC &= CDate(Date.Today).ToString("yyMMdd").ToString
                    'S140408↓
                    mySQLNC &= IIf(w1.ToString("yyyyMMdd").ToString >= "20020601" And (rs.Item("tb1_HCD") >= 1 And rs.Item("tb1_HCD") <= 299 Or rs.Item("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(rs.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    'S140408↑
                    '２重統計支払基金保険区分
                    mySQLNC &= IIf(rs.Item("tb1_HCD") >= "001" And rs.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD" & "=" & rs.Item("tb1_HCD")), " ")

                    ' This adds 34 characters of blank filler. After it come the fifteen counts
                    ' G0C421–G0C435, each exactly 13 characters wide: a sign character ("0" for
                    ' zero or more, "-" for negative) followed by the absolute value padded to 12
                    ' digits. For example, 7 becomes "0000000000007" and -45 becomes
                    ' "-000000000045".
                    mySQLNC &= "             "
                    mySQLNC &= "             "
                    mySQLNC &= "        "

                    '１号数（支払基金）
                    mySQLNC &= IIf(rs.Item("tb1_G0C421") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C421") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C421") + 0)).ToString("000000000000").ToString)
                    '１号数（その他）
                    mySQLNC &= IIf(rs.Item("tb1_G0C422") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C422") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C422") + 0)).ToString("000000000000").ToString)
                    '１号数　計
                    mySQLNC &= IIf(rs.Item("tb1_G0C423") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C423") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C423") + 0)).ToString("000000000000").ToString)

                    '３号数（支払基金）
                    mySQLNC &= IIf(rs.Item("tb1_G0C424") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C424") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C424") + 0)).ToString("000000000000").ToString)
                    '３号数（その他）
                    mySQLNC &= IIf(rs.Item("tb1_G0C425") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C425") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C425") + 0)).ToString("000000000000").ToString)
                    '３号数　計
                    mySQLNC &= IIf(rs.Item("tb1_G0C426") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C426") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C426") + 0)).ToString("000000000000").ToString)

                    '４号数（支払基金）
                    mySQLNC &= IIf(rs.Item("tb1_G0C427") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C427") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C427") + 0)).ToString("000000000000").ToString)
                    '４号数（その他）
                    mySQLNC &= IIf(rs.Item("tb1_G0C428") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C428") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C428") + 0)).ToString("000000000000").ToString)
                    '４号数　計
                    mySQLNC &= IIf(rs.Item("tb1_G0C429") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C429") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C429") + 0)).ToString("000000000000").ToString)

                    'あんまマッサージ(旧)施術件数等（支払基金）
                    mySQLNC &= IIf(rs.Item("tb1_G0C430") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C430") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C430") + 0)).ToString("000000000000").ToString)
                    'あんまマッサージ(旧)施術件数等（その他）
                    mySQLNC &= IIf(rs.Item("tb1_G0C431") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C431") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C431") + 0)).ToString("000000000000").ToString)
                    'あんまマッサージ(旧)施術件数等　計
                    mySQLNC &= IIf(rs.Item("tb1_G0C432") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C432") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C432") + 0)).ToString("000000000000").ToString)


                    'あんまマッサージ新規(2科目)施術件数等（支払基金）
                    mySQLNC &= IIf(rs.Item("tb1_G0C433") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C433") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C433") + 0)).ToString("000000000000").ToString)
                    'あんまマッサージ新規(2科目)施術件数等（その他）
                    mySQLNC &= IIf(rs.Item("tb1_G0C434") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C434") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C434") + 0)).ToString("000000000000").ToString)
                    'あんまマッサージ新規(2科目)施術件数等　計
                    mySQLNC &= IIf(rs.Item("tb1_G0C435") + 0 >= 0, "0" & Abs(Decimal.Parse(rs.Item("tb1_G0C435") + 0)).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(rs.Item("tb1_G0C435") + 0)).ToString("000000000000").ToString)

                    ' keys1 is the four-digit year of the row's date; w1 holds a DateTime value
                    ' here.
                    If IsDBNull(w1) Then
                        keys1(DCNT) = w2.ToString("yyyy")
                    Else
                        keys1(DCNT) = w1.ToString("yyyy")
                    End If
                    ' The insurer class key is taken from the row's own HCD, not from the remapped
                    ' wHCD: 0 gives "2C1", 999 gives "2C2", 888 gives "2C3", and anything else
                    ' gives "2C4".
                    keys2(DCNT) = IIf(rs.Item("tb1_HCD") = 0, "2C1", IIf(rs.Item("tb1_HCD") = 999, "2C2", IIf(rs.Item("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers used in the
                    ' record itself, with keys4 taken from the remapped wHCD.
                    keys3(DCNT) = int1.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = int1.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "29"

                    ' The record is stored at the same index as its keys, so the arrays stay
                    ' aligned.
                    ary(DCNT) = mySQLNC
                Loop

            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, with the method name added to
            ' the message; Finally disposes the reader on both the success and the failure path.
            Throw New Exception("DGCOS29 " & ex.Message, ex)
        Finally
            'ＤＢクローズ
            If rs IsNot Nothing Then
                rs.Dispose()
            End If

        End Try

        ' This is reached only after every row has been appended.
        DGCOS29 = True


    End Function
End Class
End Namespace
