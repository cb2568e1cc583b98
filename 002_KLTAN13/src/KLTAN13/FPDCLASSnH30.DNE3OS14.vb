' Turns rows of NENE3 for a year range and a prefecture code into fixed-width text records, one
' per row, and stores them in the class-level arrays ary and keys0–keys5 under the counter DCNT.
' DNE3OS14 builds the query, reads each row, uses the insurer code from 保険者マスタ, and appends the
' record and its key values. ToNumericLiteral turns the code parameters into integer literals for
' the SQL text. The arrays are grown with Preserve, so each call appends after rows already
' stored.
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds one record per matching row and returns True once all rows are stored; a failure is
    ''' rethrown instead. Each N0R196–N0R209 amount becomes a sign character ("0" for zero or more,
    ''' "-" for negative) followed by its absolute value zero-padded to twelve digits. N0R198–N0R201
    ''' are first multiplied by 100, so -12.5 becomes "-" &amp; "000000001250". Any fraction left
    ''' after that is rounded away by the integer format. The record ends with thirteen zeros.
    ''' </summary>
    Function DNE3OS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql = ""
        Dim tmp As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0R196 as tb1_N0R196"
        sql &= ",tb1.N0R197 as tb1_N0R197"
        sql &= ",tb1.N0R198 as tb1_N0R198"
        sql &= ",tb1.N0R199 as tb1_N0R199"
        sql &= ",tb1.N0R200 as tb1_N0R200"
        sql &= ",tb1.N0R201 as tb1_N0R201"
        sql &= ",tb1.N0R202 as tb1_N0R202"
        sql &= ",tb1.N0R203 as tb1_N0R203"
        sql &= ",tb1.N0R204 as tb1_N0R204"
        sql &= ",tb1.N0R205 as tb1_N0R205"
        sql &= ",tb1.N0R206 as tb1_N0R206"
        sql &= ",tb1.N0R207 as tb1_N0R207"
        sql &= ",tb1.N0R208 as tb1_N0R208"
        sql &= ",tb1.N0R209 as tb1_N0R209"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENE3 as tb1 "

        ' The two branches differ only in the HCD filter: an empty insurer code selects every
        ' insurer in the prefecture. Both keep only rows with a 保険者マスタ entry and 報告マスタ.N_FPD = 1,
        ' and both drop codes 901–914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and  " & " tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and " & "tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and  " & " tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
                    "  and  " & " tb1.HCD=" & ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and " & "tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Errors are rethrown below, so callers see either True or an exception, never False.
        DNE3OS14 = False

        Try
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then
                While dr.Read()

                    ' A fresh DateTime equals DateTime.MinValue, which the key step below reads as
                    ' "no TUKI".
                    Dim Tuki As DateTime = New DateTime()
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        Tuki = dr("tb1_TUKI")
                    End If
                    Dim Neta As DateTime
                    ' The NENDO value is converted to DateTime here; a row whose value cannot be
                    ' converted raises an error, which is wrapped below.
                    Neta = dr("tb1_NENDO")

                    ' When 保険者マスタ holds an OLDHCD for this prefecture and insurer, that code is
                    ' used instead of HCD in both the record and keys4.
                    tmp = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' A stored "0" means no old code.
                    If tmp = "0" Then tmp = ""

                    ' IIf returns Object, so the chosen value is converted to String here.
                    Dim HCD As String = IIf(tmp <> "", tmp, dr("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so the new row's index is the
                    ' new DCNT and every array then holds DCNT + 1 slots. keys0 is resized but not
                    ' assigned in this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '                         1         2         3         4         5         6         7
                    '               12345678901234567890123456789012345678901234567890123456789012345678901234567890
                    sql = ""
                    'レコード共通部 20 + 36 + 13
                    sql &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)           '   2  2
                    ' After the two-character slice of GetWareki's result, fixed parts follow:
                    ' "0000", the codes, the constants "E3", "14" and "2", today's date as yyMMdd,
                    ' then "0000". For insurer codes 0, 888 and 999 the DIV field is "0"; IIf
                    ' evaluates both branches, so Refer for DIV still runs for those codes.
                    sql &= "0000"                                               '   4  6
                    ' Integer.Parse normalises the codes: prefecture 1 becomes "01" and insurer 7
                    ' becomes "007"; a non-numeric old code makes Parse throw.
                    sql &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '   2  8
                    sql &= Integer.Parse(HCD).ToString("000").ToString          '   3 11
                    sql &= "E3"                                                 '   2 13
                    sql &= "14"                                                 '   2 15
                    sql &= "2"                                                  '   1 16
                    sql &= DateTime.Today.ToString("yyMMdd").ToString           '   6 22
                    sql &= "0000"                                               '   4 26
                    ''  1  1
                    ' ３（１）２ 被保険者記号・番号　必須　※

                    sql &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999,
                               "0",
                               (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())

                    ''     65 品名名称コード
                    sql &= "             "                                      ' 13 39    1
                    ''     78 銘柄記載コード
                    sql &= "             "                                      ' 13 52    1
                    ''     91 規格
                    sql &= "        "                                           '  8 60    1

                    ' ３（４）②

                    sql &= IIf(dr("tb1_N0R196") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R196") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R196") + 0)).ToString("000000000000"))             ' 14 74    1

                    ' ３（４）④

                    sql &= IIf(dr("tb1_N0R197") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R197") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R197") + 0)).ToString("000000000000"))             ' 14 88    1

                    ' ３（４）⑦

                    sql &= IIf(dr("tb1_N0R198") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R198") * 100 + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R198") * 100 + 0)).ToString("000000000000"))       ' 14 102   1

                    ' ３（４）⑨

                    sql &= IIf(dr("tb1_N0R199") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R199") * 100 + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R199") * 100 + 0)).ToString("000000000000"))       ' 14 116   1

                    ' ３（４）10

                    sql &= IIf(dr("tb1_N0R200") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R200") * 100 + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R200") * 100 + 0)).ToString("000000000000"))       ' 14 130   1

                    ' ３（４）11

                    sql &= IIf(dr("tb1_N0R201") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R201") * 100 + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R201") * 100 + 0)).ToString("000000000000"))       ' 14 144   1

                    ' ３（４）14

                    sql &= IIf(dr("tb1_N0R202") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R202") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R202") + 0)).ToString("000000000000"))             ' 14 158   1

                    ' ３（４）16

                    sql &= IIf(dr("tb1_N0R203") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R203") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R203") + 0)).ToString("000000000000"))             ' 14 172   1

                    ' ３（４）17

                    sql &= IIf(dr("tb1_N0R204") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R204") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R204") + 0)).ToString("000000000000"))             ' 14 186   1

                    ' ３（４）18

                    sql &= IIf(dr("tb1_N0R205") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R205") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R205") + 0)).ToString("000000000000"))             ' 14 200   1

                    ' ３（４）19

                    sql &= IIf(dr("tb1_N0R206") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R206") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R206") + 0)).ToString("000000000000"))             ' 14 214   1

                    ' ３（４）20

                    sql &= IIf(dr("tb1_N0R207") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R207") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R207") + 0)).ToString("000000000000"))             ' 14 228   1

                    ' ３（４）21

                    sql &= IIf(dr("tb1_N0R208") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R208") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R208") + 0)).ToString("000000000000"))             ' 14 242   1

                    ' ３（４）22

                    sql &= IIf(dr("tb1_N0R209") + 0 >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0R209") + 0)).ToString("000000000000"),
                                  "-" & Abs(Decimal.Parse(dr("tb1_N0R209") + 0)).ToString("000000000000"))             ' 14 256   1

                    ' １６予備                                      ' 13 269   1

                    sql &= "0000000000000"

                    ' キー
                    If Tuki = DateTime.MinValue Then
                        ' Without TUKI the key year comes from NENDO; e.g. a NENDO date in 2019
                        ' gives "2019".
                        keys1(DCNT) = Neta.ToString("yyyy")
                    Else
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    End If

                    ' keys2 and keys5 are constants; keys5 repeats the "14" written into the
                    ' record header.
                    keys2(DCNT) = "253"
                    ' keys3 and keys4 use the same padding as the record, so they match the
                    ' record's codes.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString()
                    keys5(DCNT) = "14"

                    ' The record is stored at the same index as its keys, so ary(i) and keysN(i)
                    ' describe the same row.
                    ary(DCNT) = sql

                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNE3OS14 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a row fails to
            ' format.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only after every row has been read and stored.
        DNE3OS14 = True

    End Function

    ''' <summary>
    ''' Parses the value as a 64-bit integer with invariant culture and writes it back as digits
    ''' only. Leading zeros and a plus sign are dropped, so "013" gives "13". Empty or non-integer
    ''' text throws FormatException, and values outside the Long range throw OverflowException,
    ''' before any SQL is run.
    ''' </summary>
    Private Shared Function ToNumericLiteral(ByVal value As String) As String
        Return Long.Parse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
