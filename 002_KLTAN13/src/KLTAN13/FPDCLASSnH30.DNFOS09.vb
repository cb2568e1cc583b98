' Reads one prefecture's yearly rows from NENF0, optionally for a single insurer, and turns each
' row into a fixed-width text record. The query keeps only insurers that have a 保険者マスタ row and an
' 報告マスタ row with N_FPD = 1, and it leaves out HCD 901 to 914. Each record is appended to the
' class-level array ary, and its sort keys go into keys1 to keys5 at the same index, DCNT, which
' is incremented for each row. The method also depends on the class members db, Refer and
' GetWareki.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are compared as strings by SQL BETWEEN. Both code arguments go through
    ''' Integer.Parse while the SQL is built, which happens before the Try, so a non-numeric value
    ''' throws an unwrapped FormatException.
    ''' </summary>
    Function DNFOS09(ByVal g開始年度 As String, ByVal g終了年度 As String,
                  ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim tReader As OdbcDataReader = Nothing
        Dim mySql As String = ""

        ' Holds the record for the current row; it is cleared at the start of each loop pass.
        Dim g出力データ As String = ""

        '１－調整対象_事業所別年度月別実績テーブルから８措置分の対象データを取り出す
        mySql = "select "

        mySql &= " tb1.NENDO as tb1_NENDO"
        mySql &= ",tb1.TCD as tb1_TCD"
        mySql &= ",tb1.HCD as tb1_HCD"
        mySql &= ",tb1.N0F121 as tb1_N0F121"
        mySql &= ",tb1.N0F122 as tb1_N0F122"
        mySql &= ",tb1.N0F123 as tb1_N0F123"
        mySql &= ",tb1.N0F124 as tb1_N0F124"
        mySql &= ",tb1.N0F125 as tb1_N0F125"
        mySql &= ",tb1.N0F126 as tb1_N0F126"
        mySql &= ",tb1.N0F127 as tb1_N0F127"
        mySql &= ",tb1.N0F128 as tb1_N0F128"
        mySql &= ",tb1.N0F129 as tb1_N0F129"
        mySql &= ",tb1.N0F130 as tb1_N0F130"
        mySql &= ",tb1.N0F131 as tb1_N0F131"
        mySql &= ",tb1.N0F132 as tb1_N0F132"
        mySql &= ",tb1.N0F133 as tb1_N0F133"
        mySql &= ",tb1.N0F134 as tb1_N0F134"
        mySql &= ",tb1.N0F135 as tb1_N0F135"
        mySql &= ",tb1.TUKI As tb1_TUKI"
        mySql &= " from NENF0 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture, and any
        ' other value adds an HCD filter. Single quotes in the years are doubled, and the codes
        ' are re-rendered from integers, so only digits reach those parts of the SQL.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            mySql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " &
                     " and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
                    " tb1.HCD and TCD=tb1.TCD) " &
                     " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                     " and   HCD=tb1.HCD)=1 and " &
                     " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            mySql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                    "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                       "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " &
           " tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
            " and   HCD=tb1.HCD)=1 and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNFOS09 = False
        Try

            ' Each column is read later by its tb1_ alias, so the aliases in the select list must
            ' stay in step with these reads.
            tReader = db.ExecuteSql2(mySql, -1)

            ' With no rows, nothing is appended and the method still returns True.
            If tReader.HasRows Then

                Dim wHCD As String
                Dim wCD As String
                While tReader.Read()
                    ' New DateTime (DateTime.MinValue) marks a null TUKI, and the key choice
                    ' further down tests for that value.
                    Dim wTUKI As Date = New DateTime
                    If Not IsDBNull(tReader("tb1_TUKI")) Then
                        wTUKI = tReader("tb1_TUKI")
                    End If

                    ' NENDO must convert to Date; a null value throws here and the exception is
                    ' wrapped by the Catch.
                    Dim wNENDO As Date = tReader("tb1_NENDO")

                    ' OLDHCD replaces HCD in the record when it is set, and "0" counts as unset.
                    ' For example, HCD 12 with OLDHCD "305" gives wCD "305", while OLDHCD "0"
                    ' gives wCD 12, written below as "012".
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & tReader("tb1_TCD") & " and " & "HCD=" & tReader("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    wCD = IIf(wHCD <> "", wHCD, tReader("tb1_HCD"))

                    '配列に対象の保険者情報を保管する
                    DCNT = DCNT + 1
                    ' ReDim Preserve keeps earlier entries, so all seven arrays grow together to
                    ' length DCNT+1 and their entries stay aligned by index.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '1 データ識別＆旧統計局コード
                    g出力データ = ""
                    ' The two characters at positions 5 and 6 of GetWareki's result come first in
                    ' the record. A result shorter than 7 characters throws
                    ' ArgumentOutOfRangeException.
                    g出力データ &= GetWareki(tReader("tb1_NENDO")).Substring(5, 2)
                    g出力データ &= "0000"
                    ' The prefecture code is padded to two digits, so 1 becomes "01".
                    g出力データ &= Integer.Parse(tReader("tb1_TCD")).ToString("00").ToString
                    g出力データ &= Integer.Parse(wCD).ToString("000").ToString
                    g出力データ &= "F "
                    g出力データ &= "09"
                    g出力データ &= "2"


                    '2 更新日付＆枝番
                    g出力データ &= DateTime.Today.ToString("yyMMdd").ToString
                    g出力データ &= "0000"


                    '3 保険者番号＆事業所番号
                    g出力データ &= IIf(tReader("tb1_HCD") = 0 Or tReader("tb1_HCD") = 888 Or tReader("tb1_HCD") = 999,
                                   "0",
                                   (Refer("保険者マスタ", "DIV", "TCD=" & tReader("tb1_TCD") & " And " &
                                                                "HCD" & "=" & tReader("tb1_HCD")) + 0).ToString("0").ToString)
                    ' The three blank runs add 13+13+8 = 34 spaces.
                    g出力データ &= "             "
                    g出力データ &= "             "
                    g出力データ &= "        "

                    '6－1 調定都道府県分【本人+家族】
                    g出力データ &= IIf(tReader("tb1_N0F121") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F121"))).ToString("000000000000"),
                                  "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F121"))).ToString("000000000000"))

                    '6－2 調定保険者分【本人】
                    g出力データ &= IIf(tReader("tb1_N0F122") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F122"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F122"))).ToString("000000000000"))

                    '6－3 調定保険者分【家族】
                    g出力データ &= IIf(tReader("tb1_N0F123") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F123"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F123"))).ToString("000000000000"))

                    '6－4 収納済額都道府県分【本人+家族】
                    g出力データ &= IIf(tReader("tb1_N0F124") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F124"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F124"))).ToString("000000000000"))

                    '6－5 収納済額保険者分【本人】
                    g出力データ &= IIf(tReader("tb1_N0F125") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F125"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F125"))).ToString("000000000000"))

                    '6－6 収納済額保険者分【家族】
                    g出力データ &= IIf(tReader("tb1_N0F126") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F126"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F126"))).ToString("000000000000"))


                    '7－1 調定都道府県分【本人+家族】
                    g出力データ &= IIf(tReader("tb1_N0F127") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F127"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F127"))).ToString("000000000000"))

                    '7－2 調定保険者分【本人】
                    g出力データ &= IIf(tReader("tb1_N0F128") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F128"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F128"))).ToString("000000000000"))

                    '7－3 調定保険者分【家族】
                    g出力データ &= IIf(tReader("tb1_N0F129") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F129"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F129"))).ToString("000000000000"))

                    '7－4 収納済額都道府県分【本人+家族】
                    g出力データ &= IIf(tReader("tb1_N0F130") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F130"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F130"))).ToString("000000000000"))

                    '7－5 収納済額保険者分【本人】
                    g出力データ &= IIf(tReader("tb1_N0F131") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F131"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F131"))).ToString("000000000000"))

                    '7－6 収納済額保険者分【家族】
                    g出力データ &= If(wNENDO.ToString("yyyyMMdd") <= "20010101",
                                        IIf(tReader("tb1_N0F132") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F132"))).ToString("000000000000"),
                                               "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F132"))).ToString("000000000000")),
                                        "0000000000000")

                    ' Each amount field takes 13 characters: "0" or "-" followed by the absolute
                    ' value padded to 12 digits, so -1234 becomes "-000000001234". Comparing
                    ' yyyyMMdd strings follows date order, so only NENDO up to 2001-01-01 writes
                    ' N0F132 to N0F135; later years get "0000000000000".
                    g出力データ &= If(wNENDO.ToString("yyyyMMdd") <= "20010101",
                                        IIf(tReader("tb1_N0F133") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F133"))).ToString("000000000000"),
                                               "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F133"))).ToString("000000000000")),
                                        "0000000000000")


                    ' The same date gate and 13-character format apply to N0F134.
                    g出力データ &= If(wNENDO.ToString("yyyyMMdd") <= "20010101",
                                        IIf(tReader("tb1_N0F134") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F134"))).ToString("000000000000"),
                                               "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F134"))).ToString("000000000000")),
                                        "0000000000000")


                    ' The same date gate and 13-character format apply to N0F135.
                    g出力データ &= If(wNENDO.ToString("yyyyMMdd") <= "20010101",
                                        IIf(tReader("tb1_N0F135") >= 0, "0" & Math.Abs(Decimal.Parse(tReader("tb1_N0F135"))).ToString("000000000000"),
                                               "-" & Math.Abs(Decimal.Parse(tReader("tb1_N0F135"))).ToString("000000000000")),
                                        "0000000000000")

                    ' When TUKI was null, the year key falls back to NENDO; otherwise it uses
                    ' TUKI's year.
                    If wTUKI = New DateTime Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    ' The type key maps HCD 0 to "161", 999 to "162", 888 to "163", and every
                    ' other HCD to "261".
                    keys2(DCNT) = IIf(tReader("tb1_HCD") = 0, "161",
                                    IIf(tReader("tb1_HCD") = 999, "162",
                                        IIf(tReader("tb1_HCD") = 888, "163", "261")))

                    ' keys3 and keys4 repeat the prefecture and insurer codes written in the
                    ' record, formatted the same way.
                    keys3(DCNT) = Integer.Parse(tReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wCD).ToString("000").ToString
                    ' "09" matches the code written into the record's first section.
                    keys5(DCNT) = "09"
                    ' The record is stored at the same index as its keys so that later code can
                    ' pair them.
                    ary(DCNT) = g出力データ

                End While
            End If

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNFOS09 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure, so the reader is disposed even when the loop
            ' throws.
            If tReader IsNot Nothing Then
                tReader.Dispose()
            End If
        End Try


        ' This line is reached only when no exception was raised, so any normal return gives True.
        DNFOS09 = True
    End Function


End Class
End Namespace
