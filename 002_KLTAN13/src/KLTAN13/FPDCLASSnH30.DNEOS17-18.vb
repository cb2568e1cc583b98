' Builds fixed-width text records for form types 17 and 18 from NENE0 rows and appends them to
' arrays shared by the partial class. Each method selects rows for a year range and a prefecture
' code, and can be narrowed to one insurer code. It keeps only rows whose insurer exists in
' 保険者マスタ, whose 報告マスタ N_FPD equals 1, and whose HCD is not 901 through 914. For each row it
' resolves an old insurer code, builds one record in pstr1, and stores it in ary together with key
' values in keys1 to keys5. DCNT is the shared cursor, so calling DNEOS17 and then DNEOS18 puts
' both sets of records into the same arrays, in call order.
Imports System.Web
Imports System.Web.Security
Imports System.Security.Cryptography
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSnH30



    ''' <summary>
    ''' Builds the form-17 records for the given range. The year strings go into the SQL as quoted
    ''' literals with any single quote doubled, while the prefecture and insurer codes go in as bare
    ''' numbers.
    ''' </summary>
    Public Function DNEOS17(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim pstr1 As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENE0 as tb1 "
        ' An empty insurer code selects every qualifying insurer under the prefecture. Both
        ' branches run the codes through Long.Parse, so non-numeric text throws FormatException
        ' here, outside the Try below, and reaches the caller without the "DNEOS17" prefix. Both
        ' "13" and "013" become 13.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '所属選択の場合
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
            & "   and  " _
            & " tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & " and  " _
            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
            & " and  " _
            & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This branch differs only by the added tb1.HCD equality. In both branches, a row with
            ' no 報告マスタ match makes the subquery NULL, the comparison with 1 is not true, and the
            ' row is dropped.
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
            & "   and  " _
            & " tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & "   and  " _
            & " tb1.HCD=" + Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
            & " and  " _
            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
            & " and  " _
            & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'パラメータ取得
        Dim retBln As Boolean = False
        Try
            dr = db.ExecuteSql2(sql, -1)

            ' With no matching rows nothing is appended, DCNT is unchanged, and the method still
            ' returns True.
            If dr.HasRows Then
                Do While dr.Read
                    '月
                    Dim W_STUKI1 As New Date
                    ' A NULL TUKI leaves W_STUKI1 at the Date default (midnight, year 1). The
                    ' keys1 step near the end reads that value as "no month".
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        W_STUKI1 = dr("tb1_TUKI")
                    End If
                    '年度
                    Dim W_SNDO As Date = dr("tb1_NENDO")

                    '-------------------------------------------------
                    Dim OldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' A "0" from the lookup is treated the same as an empty result. In both cases
                    ' the current HCD is used instead.
                    If (OldHCD = "0") Then
                        OldHCD = ""
                    End If
                    ' For example, OLDHCD "0" with HCD 5 gives "5", which later prints as "005".
                    ' OLDHCD "12" gives "012" whatever HCD is.
                    Dim w_O_HCD As String = IIf(OldHCD <> "", OldHCD, dr("tb1_HCD"))
                    '-------------------------------------------------
                    'レコードCを保存用変数に格納
                    DCNT = DCNT + 1
                    ' DCNT is incremented first, so the new row lives at index DCNT. Preserve
                    ' keeps every entry appended by earlier rows and earlier calls. keys0 is
                    ' resized to match the other arrays but is not written here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '1   A	レコード区分	0	9（1）
                    pstr1 = ""

                    '2-4	Ｂ	被保険者番号	一般	X（16）
                    pstr1 += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    ' The first field is 11 characters: two characters from index 5 of the
                    ' GetWareki text for NENDO, then four zeros, the prefecture code and the
                    ' insurer code. The Substring throws if that text is shorter than 7
                    ' characters.
                    pstr1 += "0000"
                    pstr1 += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse needs numeric text in w_O_HCD. With TCD 13 and a resolved code
                    ' of 7, this field ends in "13007".
                    pstr1 += Integer.Parse(w_O_HCD).ToString("000").ToString

                    '5-6	Ｃ	履歴区分	任意	9（2）
                    pstr1 += "E "

                    '7-8 Ｄ	様式種別	任意	9（2）
                    pstr1 += "17"
                    '----------------------------------------------
                    '<-2->
                    '9	Ｅ	様式番号	任意	9（1）
                    pstr1 += "2"

                    '10-15	Ｆ	処理年月日	任意	9（6）
                    pstr1 += Date.Today.ToString("yyMMdd").ToString
                    '----------------------------------------------
                    '<-3->
                    '16-19	Ｇ	連番	任意	9（4）
                    pstr1 += "0000"

                    '20-22	Ｈ	保険者（県市町村）番号	一般	9（3）
                    Dim strw As String = "0"
                    ' IIf evaluates both branches, so the DIV lookup runs even when HCD is 0, 888
                    ' or 999; its result is then discarded in favour of "0". Adding 0 turns the
                    ' lookup result into a number. ToString("0") writes that number without
                    ' padding, so a DIV of 10 or more makes the record longer.
                    pstr1 &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, strw, (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    '----------------------------------------------
                    '<-4->
                    '23-35	J	空白	固定	X(13)
                    pstr1 += "             "
                    ' Before these pieces the record holds 27 characters when DIV is one digit.
                    ' The three pieces add 13 + 13 + 8 = 34 spaces, bringing it to 61.
                    pstr1 += "             "
                    pstr1 += "        "

                    '36-48	K	１　高血圧性疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '49-61	L	２　虚血性心疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '62-74	M	３　糖尿病	任意	9(13)
                    pstr1 += "0000000000000"

                    '75-87	N	４　脳血管疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '88-100	O	５　高脂血症	任意	9(13)
                    pstr1 += "0000000000000"

                    '101-113	P	６　腎臓病	任意	9(13)
                    pstr1 += "0000000000000"

                    '114-126	Q	７　肝臓病	任意	9(13)
                    pstr1 += "0000000000000"

                    '127-139	R	８　筋骨格系疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '140-152	S	９　　精神疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '153-165	T	10  　悪性新生物	任意	9(13)
                    pstr1 += "0000000000000"

                    '166-178	U	11　　その他	任意	9(13)
                    pstr1 += "0000000000000"

                    '179-191	V	12　　介護認定者数	任意	9(13)
                    pstr1 += "0000000000000"

                    '192-204	W	13　　　介護認定率	任意	9(13)
                    pstr1 += "0000000000000"

                    '205-217	X(13)
                    pstr1 += "0000000000000"

                    '218-230	X(13)
                    pstr1 += "0000000000000"

                    ' The check compares against the Date default. A NULL TUKI, or a stored value
                    ' equal to that default, falls back to the NENDO year.
                    If W_STUKI1 = #12:00:00 AM# Then
                        Me.keys1(Me.DCNT) = W_SNDO.ToString("yyyy") '年度
                    Else
                        Me.keys1(Me.DCNT) = W_STUKI1.ToString("yyyy") '年度
                    End If

                    'ＦＵ　$1:非継続(=0)　$2:即報(=999)　$3:確報(=888)　$9:その他
                    Me.keys2(Me.DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251")))

                    ' keys3 and keys4 repeat the prefecture and resolved insurer codes from the
                    ' first field, padded to 2 and 3 digits. keys2 above maps HCD 0, 999 and 888
                    ' to 151, 152 and 153, and every other code to 251.
                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(Me.DCNT) = Integer.Parse(w_O_HCD).ToString("000").ToString

                    Me.keys5(Me.DCNT) = "17" '様式種別
                    ' With a one-digit DIV the record is 256 characters: 27 leading characters, 34
                    ' blanks, and 15 zero fields of 13 characters each.
                    Me.ary(Me.DCNT) = pstr1
                    '-------------------------------------------------
                Loop
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to the message, and the
            ' original exception becomes the InnerException. Rows appended before the failure
            ' remain in the arrays and in DCNT.
            Throw New Exception("DNEOS17 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure. The Nothing check covers a failure in
            ' ExecuteSql2 before dr is assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Every completed run returns True, so callers learn of failures only through exceptions.
        Return True
    End Function


    ''' <summary>
    ''' Builds form-18 records exactly as DNEOS17 builds form-17 records. The only differences are
    ''' "18" in the form-type field and in keys5, and the "DNEOS18" exception prefix.
    ''' </summary>
    Public Function DNEOS18(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim pstr1 As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENE0 as tb1 "
        ' As in DNEOS17, both branches call Long.Parse on the codes before the Try, so non-numeric
        ' codes throw an unwrapped FormatException.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '所属選択の場合
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
            & "   and  " _
            & " tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & " and  " _
            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
            & " and  " _
            & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This branch adds the tb1.HCD equality. All other filters match the branch above.
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
            & "   and  " _
            & " tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & "   and  " _
            & " tb1.HCD=" + Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
            & " and  " _
            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
            & " and  " _
            & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'パラメータ取得
        Dim retBln As Boolean = False
        Try
            dr = db.ExecuteSql2(sql, -1)

            ' No matching rows leaves DCNT and every shared array untouched.
            If dr.HasRows Then
                Do While dr.Read
                    '月
                    Dim W_STUKI1 As New Date
                    ' A NULL TUKI keeps the Date default, which the keys1 step treats as "no
                    ' month".
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        W_STUKI1 = dr("tb1_TUKI")
                    End If
                    '年度
                    Dim W_SNDO As Date = dr("tb1_NENDO")

                    '-------------------------------------------------
                    Dim OldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' "0" and empty both mean no old code, so the current HCD is used instead.
                    If (OldHCD = "0") Then
                        OldHCD = ""
                    End If
                    Dim w_O_HCD As String = IIf(OldHCD <> "", OldHCD, dr("tb1_HCD"))
                    '-------------------------------------------------
                    'レコードCを保存用変数に格納
                    DCNT = DCNT + 1
                    ' The new row goes at the incremented DCNT, after any form-17 rows already
                    ' appended.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '1   A	レコード区分	0	9（1）
                    pstr1 = ""

                    '2-4	Ｂ	被保険者番号	一般	X（16）
                    pstr1 += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    ' These lines complete the 11-character leading field: year characters,
                    ' "0000", the 2-digit prefecture code and the 3-digit resolved insurer code.
                    pstr1 += "0000"
                    pstr1 += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    pstr1 += Integer.Parse(w_O_HCD).ToString("000").ToString

                    '5-6	Ｃ	履歴区分	任意	9（2）
                    pstr1 += "E "

                    '7-8 Ｄ	様式種別	任意	9（2）
                    pstr1 += "18"
                    '----------------------------------------------
                    '<-2->
                    '9	Ｅ	様式番号	任意	9（1）
                    pstr1 += "2"

                    '10-15	Ｆ	処理年月日	任意	9（6）
                    pstr1 += Date.Today.ToString("yyMMdd").ToString
                    '----------------------------------------------
                    '<-3->
                    '16-19	Ｇ	連番	任意	9（4）
                    pstr1 += "0000"

                    '20-22	Ｈ	保険者（県市町村）番号	一般	9（3）
                    Dim strw As String = "0"
                    ' Because IIf evaluates both branches, the DIV lookup runs for every row. HCD
                    ' 0, 888 or 999 still writes "0".
                    pstr1 &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, strw, (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    '----------------------------------------------
                    '<-4->
                    '23-35	J	空白	固定	X(13)
                    pstr1 += "             "
                    pstr1 += "             "
                    ' Together with the two pieces above, this adds 34 blanks. The record is 61
                    ' characters long before the zero fields.
                    pstr1 += "        "

                    '36-48	K	１　高血圧性疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '49-61	L	２　虚血性心疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '62-74	M	３　糖尿病	任意	9(13)
                    pstr1 += "0000000000000"

                    '75-87	N	４　脳血管疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '88-100	O	５　高脂血症	任意	9(13)
                    pstr1 += "0000000000000"

                    '101-113	P	６　腎臓病	任意	9(13)
                    pstr1 += "0000000000000"

                    '114-126	Q	７　肝臓病	任意	9(13)
                    pstr1 += "0000000000000"

                    '127-139	R	８　筋骨格系疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '140-152	S	９　　精神疾患	任意	9(13)
                    pstr1 += "0000000000000"

                    '153-165	T	10  　悪性新生物	任意	9(13)
                    pstr1 += "0000000000000"

                    '166-178	U	11　　その他	任意	9(13)
                    pstr1 += "0000000000000"

                    '179-191	V	12　　介護認定者数	任意	9(13)
                    pstr1 += "0000000000000"

                    '192-204	W	13　　　介護認定率	任意	9(13)
                    pstr1 += "0000000000000"

                    '205-217	X(13)
                    pstr1 += "0000000000000"

                    '218-230	X(13)
                    pstr1 += "0000000000000"

                    ' A default-valued W_STUKI1 takes the keys1 year from NENDO. Otherwise the
                    ' year comes from TUKI.
                    If W_STUKI1 = #12:00:00 AM# Then
                        Me.keys1(Me.DCNT) = W_SNDO.ToString("yyyy") '年度
                    Else
                        Me.keys1(Me.DCNT) = W_STUKI1.ToString("yyyy") '年度
                    End If

                    'ＦＵ　$1:非継続(=0)　$2:即報(=999)　$3:確報(=888)　$9:その他
                    Me.keys2(Me.DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251")))

                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the resolved old code, not tb1_HCD. A row that has an old code 12
                    ' is keyed "012" even if its current HCD differs.
                    Me.keys4(Me.DCNT) = Integer.Parse(w_O_HCD).ToString("000").ToString

                    ' "18" is the only value that tells these entries apart from DNEOS17's entries
                    ' in the shared arrays.
                    Me.keys5(Me.DCNT) = "18" '様式種別
                    Me.ary(Me.DCNT) = pstr1
                    '-------------------------------------------------
                Loop
            End If
        Catch ex As Exception
            ' Adds the "DNEOS18" prefix and keeps the original exception as InnerException.
            ' Earlier rows stay appended.
            Throw New Exception("DNEOS18 " & ex.Message, ex)
        Finally
            ' This runs on every exit from the Try, so the reader is released even when a row
            ' fails.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reaching here always yields True. Failures arrive only as exceptions.
        Return True
    End Function

End Class
End Namespace
