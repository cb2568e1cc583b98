' Turns yearly rows of table NENC05 into fixed-width text records, one per row, for form types 43
' and 44. Each method builds one SQL query, reads the result through db.ExecuteSql2, and appends
' each record to the shared array ary. It also fills the parallel key arrays keys1 to keys5 at the
' same index, using the class-level counter DCNT. Both methods rely on DCNT and these arrays
' keeping the same upper bound, so calls can be chained to gather records into one set. DNCOS43
' writes the N0C631 amount into its record; DNCOS44 writes the same layout with that amount as
' zeros.
Imports System.IO.Compression
Imports System.Web
Imports System.Web.HttpContext
Imports KLTAN13.FPDCLASS

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Start and end years are quoted as text, with single quotes doubled. The prefecture and
    ''' insurer numbers go through Val, so "13" and "13abc" both become 13, and non-numeric text
    ''' becomes 0.
    ''' </summary>
    Public Function DNCOS43(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim r As System.Data.Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""

        Dim sDATA As String = ""

        sql = "select "
        sql += " tb1.NENDO" &
            " as tb1_NENDO"
        sql += ",tb1.TCD" &
            " as tb1_TCD"
        sql += ",tb1.HCD" &
            " as tb1_HCD"

        sql += ",tb1.N0C631" &
            " as tb1_N0C631"

        sql += ",tb1.TUKI" &
           " As tb1_TUKI"

        sql += " from NENC05 as tb1 "
        ' With an empty insurer number, every insurer of the prefecture is read. Either way, a row
        ' is kept only if its insurer exists in 保険者マスタ, its 報告マスタ N_FPD equals 1, and its HCD is
        ' not one of the codes 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " &
                               " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                               "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
              "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                    " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
                    " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " &
                               " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                               "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                               "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
                               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
              "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                               " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                    " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
                    " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' This is False before the query runs. Any exception is rethrown below, so a call that
        ' returns normally has appended all rows and returns True.
        DNCOS43 = False
        Try
            r = db.ExecuteSql2(sql, -1)

            If r.HasRows = True Then
                Do Until r.Read() = False


                    ' The default DateTime acts as a marker for "no TUKI value"; the check further
                    ' down relies on it.
                    Dim oDate1 As DateTime = New DateTime()
                    If IsDBNull(r("tb1_TUKI")) = False Then
                        oDate1 = r("tb1_TUKI")
                    End If

                    Dim odt1 As DateTime = r("tb1_NENDO")




                    ' If the insurer has a former number in OLDHCD, that number is used in the
                    ' record. A value of "0" counts as none.
                    Dim OLDHCD As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If

                    ' For example, OLDHCD "27" makes HCD "27", while OLDHCD "0" or "" keeps the
                    ' row's own HCD.
                    Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, r("tb1_HCD"))
                    ' DCNT goes up before the arrays grow, so the new row lands at index DCNT.
                    ' ReDim Preserve keeps earlier entries. All seven arrays grow together, but
                    ' keys0 is not assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ' The record is built field by field at fixed widths, so any change in a
                    ' field's length moves every later field.
                    sDATA = ""
                    sDATA += GetWareki(r("tb1_NENDO")).Substring(5, 2) '診療年月
                    sDATA += "0000" '都道府県番号 
                    sDATA += Int32.Parse(r("tb1_TCD")).ToString("00").ToString() '都道府県番号 
                    ' For example, TCD 5 becomes "05" and HCD 12 becomes "012". A non-numeric HCD
                    ' makes Int32.Parse throw, which the Catch below wraps.
                    sDATA += Int32.Parse(HCD).ToString("000").ToString() '保険者番号 
                    sDATA += "C " 'アルファベット＋スペース
                    sDATA += "43" '帳票種別 
                    sDATA += "2" 'データ区分 
                    sDATA += Date.Today.ToString("yyMMdd").ToString() 'データ作成年月日
                    sDATA += "0000" '処理年月日
                    ' For HCD 0, 888 or 999 the division digit is always "0". Otherwise the
                    ' insurer's DIV value is read, made numeric by adding 0, and formatted with no
                    ' decimals.
                    sDATA += IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Me.Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString())
                    ' These three strings add 34 spaces in all: 13, 13 and 8.
                    sDATA += "             " '元号（2）＋年月日（6）＋震災  =13桁
                    sDATA += "             "
                    sDATA += "        "


                    ' The sign goes in front, followed by 12 zero-padded digits of the absolute
                    ' value, so the field is always 13 characters wide. For example, 1234 gives
                    ' "0000000001234" and -50 gives "-000000000050".
                    sDATA += IIf(r("tb1_N0C631") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0C631") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0C631") + 0)).ToString("000000000000"))  '処方箋保険=12桁

                    sDATA += "0000000000000" '処方せん公費
                    sDATA += "0000000000000" '処方せん保険 薬剤以外
                    sDATA += "0000000000000" '医科調剤無  保険1 国保73
                    sDATA += "0000000000000" '医科調剤無  保険2 組合6
                    sDATA += "0000000000000" '医科調剤無  保険3 共済15
                    sDATA += "0000000000000" '医科調剤無  保険4 船員16
                    sDATA += "0000000000000" '医科公費 
                    sDATA += "0000000000000" '歯科調剤有  保険
                    sDATA += "0000000000000" '歯科調剤有  公費
                    sDATA += "0000000000000" '歯科調剤無  保険
                    sDATA += "0000000000000" '歯科調剤無  公費
                    sDATA += "0000000000000" '歯科 保険 薬剤以外
                    sDATA += "0000000000000" '組合所掌分保険外
                    sDATA += "0000000000000"


                    ' When TUKI was null, or held the default DateTime, the key year falls back to
                    ' the year of NENDO.
                    If oDate1 = New DateTime() Then


                        keys1(DCNT) = odt1.ToString("yyyy")

                    Else

                        keys1(DCNT) = oDate1.ToString("yyyy")
                    End If
                    ' This maps HCD to a category key: 0 gives "131", 999 gives "132", 888 gives
                    ' "133", and every other code gives "231".
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "131", IIf(r("tb1_HCD") = 999, "132", IIf(r("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Int32.Parse(r("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString()
                    keys5(DCNT) = "43"
                    ary(DCNT) = sDATA

                Loop
            End If
        Catch ex As Exception
            ' The exception is rethrown with the method name in front of the message, and the
            ' original is kept as the inner exception.
            Throw New Exception("DNCOS43 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or throws.
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try
        DNCOS43 = True
    End Function
    ''' <summary>
    ''' This uses the same query and record layout as DNCOS43, except that N0C631 is not selected.
    ''' The form type is "44" and the amount field is all zeros.
    ''' </summary>
    Public Function DNCOS44(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As System.Data.Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""

        Dim sDATA As String = ""

        sql = "select "
        sql += " tb1.NENDO" &
            " as tb1_NENDO"
        sql += ",tb1.TCD" &
            " as tb1_TCD"
        sql += ",tb1.HCD" &
            " as tb1_HCD"
        sql += ",tb1.TUKI" &
           " As tb1_TUKI"

        sql += " from NENC05 as tb1 "
        ' This filter is identical to DNCOS43's, so both forms cover the same insurers for the
        ' same inputs.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " &
                               " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                               "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
              "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                    " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
                    " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " &
                               " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                               "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
                               "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
                               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
              "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                               " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
                    " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
                    " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNCOS44 = False
        Try
            r = db.ExecuteSql2(sql, -1)

            If r.HasRows = True Then
                Do Until r.Read() = False


                    Dim oDate1 As DateTime = New DateTime()
                    If IsDBNull(r("tb1_TUKI")) = False Then
                        oDate1 = r("tb1_TUKI")
                    End If

                    Dim odt1 As DateTime = r("tb1_NENDO")




                    Dim OLDHCD As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If

                    ' As in DNCOS43, a former insurer number replaces the row's HCD in the record
                    ' and in keys4, but not in keys2 or the DIV lookup.
                    Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, r("tb1_HCD"))
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    sDATA = ""

                    sDATA += GetWareki(r("tb1_NENDO")).Substring(5, 2) '診療年月
                    sDATA += "0000" '都道府県番号 
                    sDATA += Int32.Parse(r("tb1_TCD")).ToString("00").ToString() '都道府県番号 
                    sDATA += Int32.Parse(HCD).ToString("000").ToString() '保険者番号 
                    sDATA += "C " 'アルファベット＋スペース
                    sDATA += "44" '帳票種別 
                    sDATA += "2" 'データ区分 
                    sDATA += Date.Today.ToString("yyMMdd").ToString() 'データ作成年月日
                    sDATA += "0000" '処理年月日
                    sDATA += IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Me.Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString())
                    sDATA += "             " '元号（2）＋年月日（6）＋震災  =13桁
                    sDATA += "             "
                    sDATA += "        "

                    ' This is a constant 13 zeros instead of a signed amount, so the record length
                    ' matches DNCOS43's.
                    sDATA += "0000000000000" '処方箋保険=12桁

                    sDATA += "0000000000000" '処方せん公費
                    sDATA += "0000000000000" '処方せん保険 薬剤以外
                    sDATA += "0000000000000" '医科調剤無  保険1 国保73
                    sDATA += "0000000000000" '医科調剤無  保険2 組合6
                    sDATA += "0000000000000" '医科調剤無  保険3 共済15
                    sDATA += "0000000000000" '医科調剤無  保険4 船員16
                    sDATA += "0000000000000" '医科公費 
                    sDATA += "0000000000000" '歯科調剤有  保険
                    sDATA += "0000000000000" '歯科調剤有  公費
                    sDATA += "0000000000000" '歯科調剤無  保険
                    sDATA += "0000000000000" '歯科調剤無  公費
                    sDATA += "0000000000000" '歯科 保険 薬剤以外
                    sDATA += "0000000000000" '組合所掌分保険外
                    sDATA += "0000000000000"

                    ' The key year comes from TUKI when present, and from NENDO otherwise, as in
                    ' DNCOS43.
                    If oDate1 = New DateTime() Then


                        keys1(DCNT) = odt1.ToString("yyyy")

                    Else

                        keys1(DCNT) = oDate1.ToString("yyyy")
                    End If
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "131", IIf(r("tb1_HCD") = 999, "132", IIf(r("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Int32.Parse(r("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString()
                    ' keys5 holds the form type, so records from the two methods can be told apart
                    ' within the shared arrays.
                    keys5(DCNT) = "44"
                    ary(DCNT) = sDATA

                Loop
            End If
        Catch ex As Exception
            ' The method-name prefix shows which of the two builders failed.
            Throw New Exception("DNCOS44 " + ex.Message, ex)
        Finally
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try
        ' This is reached only when no exception escaped, after every row has been added at DCNT.
        DNCOS44 = True
    End Function

End Class
End Namespace
