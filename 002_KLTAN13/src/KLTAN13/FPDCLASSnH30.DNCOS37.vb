' Reads rows of NENC05 for a range of fiscal years and one prefecture code, optionally narrowed to
' one insurer code, and turns each row into a fixed-width text record with sort keys. State is
' shared with the rest of the partial class. Each row increments the counter DCNT and grows ary
' and keys0 to keys5 together, so every record and its keys sit at the same index after anything
' added earlier. Lookups against 保険者マスタ go through Refer, and the query runs through
' db.ExecuteSql2. SqlInteger parses numeric filter inputs as Int32 before they are placed in the
' SQL text.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "データ作成部分5"
#End Region

#Region "テーブル作成12 -- NENC05"
    ''' <summary>
    ''' Returns True whenever it gets past the query, whether or not rows were found. A read or
    ''' formatting failure comes out as an exception whose message starts with "DNCOS37 ". An empty
    ''' insurer number selects every insurer of the prefecture.
    ''' </summary>
    Function DNCOS37(ByVal g開始年度 As String,
                      ByVal g終了年度 As String,
                      ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWK As String = ""

        '県別データ読込み
        strSQL = "select "
        ' The fifteen columns N0C541 to N0C555 each become one 13-character signed field of the
        ' record, in this order. TUKI feeds the year key.
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0C541 as tb1_N0C541"
        strSQL &= ",tb1.N0C542 as tb1_N0C542"
        strSQL &= ",tb1.N0C543 as tb1_N0C543"
        strSQL &= ",tb1.N0C544 as tb1_N0C544"
        strSQL &= ",tb1.N0C545 as tb1_N0C545"
        strSQL &= ",tb1.N0C546 as tb1_N0C546"
        strSQL &= ",tb1.N0C547 as tb1_N0C547"
        strSQL &= ",tb1.N0C548 as tb1_N0C548"
        strSQL &= ",tb1.N0C549 as tb1_N0C549"
        strSQL &= ",tb1.N0C550 as tb1_N0C550"
        strSQL &= ",tb1.N0C551 as tb1_N0C551"
        strSQL &= ",tb1.N0C552 as tb1_N0C552"
        strSQL &= ",tb1.N0C553 as tb1_N0C553"
        strSQL &= ",tb1.N0C554 as tb1_N0C554"
        strSQL &= ",tb1.N0C555 as tb1_N0C555"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENC05 as tb1 "

        ' Both branches keep the same conditions. The insurer must exist in 保険者マスタ under the same
        ' TCD, its 報告マスタ row must have N_FPD equal to 1, and HCD must not be one of the string
        ' values 901 to 914. The else branch only adds the HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "'  "
            ' This runs before the Try, so a non-numeric prefecture value throws a FormatException
            ' from SqlInteger without the DNCOS37 prefix.
            strSQL = strSQL & " and   tb1.TCD=" & SqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            strSQL = strSQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  "
            strSQL = strSQL & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                                     " and   HCD=tb1.HCD)=1" &
                              " and  (tb1.HCD<>'901'" &
                              " and tb1.HCD<>'902'" &
                              " and tb1.HCD<>'903'" &
                              " and tb1.HCD<>'904'" &
                              " and tb1.HCD<>'905'" &
                              " and tb1.HCD<>'906'" &
                              " and tb1.HCD<>'907'" &
                              " and tb1.HCD<>'908'" &
                              " and tb1.HCD<>'909'" &
                              " and tb1.HCD<>'910'" &
                              " and tb1.HCD<>'911'" &
                              " and tb1.HCD<>'912'" &
                              " and tb1.HCD<>'913'" &
                              " and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "'  "
            strSQL = strSQL & " and   tb1.TCD=" & SqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  "
            strSQL = strSQL & " and   tb1.HCD=" & SqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            strSQL = strSQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  "
            strSQL = strSQL & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                                     " and   HCD=tb1.HCD)=1" &
                              " and  (tb1.HCD<>'901'" &
                              " and tb1.HCD<>'902'" &
                              " and tb1.HCD<>'903'" &
                              " and tb1.HCD<>'904'" &
                              " and tb1.HCD<>'905'" &
                              " and tb1.HCD<>'906'" &
                              " and tb1.HCD<>'907'" &
                              " and tb1.HCD<>'908'" &
                              " and tb1.HCD<>'909'" &
                              " and tb1.HCD<>'910'" &
                              " and tb1.HCD<>'911'" &
                              " and tb1.HCD<>'912'" &
                              " and tb1.HCD<>'913'" &
                              " and tb1.HCD<>'914') "
        End If

        Try
            myReader = db.ExecuteSql2(strSQL, -1)

            ' With no rows, nothing is appended and DCNT is left unchanged.
            If myReader.HasRows Then

                While myReader.Read
                    '前回作成年月Get
                    Dim s月1 As DateTime = New DateTime(0)
                    ' When TUKI is null, s月1 keeps DateTime(0), which equals Date.MinValue, and
                    ' the check further down then falls back to the fiscal year.
                    If IsDBNull(myReader("tb1_TUKI")) = False Then
                        s月1 = myReader("tb1_TUKI")  '[データ作成]記録
                    End If
                    Dim s年度Date As Date = myReader("tb1_NENDO")
                    '新保険者コード取得
                    Dim s新保険者C As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no replacement code. For example, OLDHCD "0" with
                    ' HCD 12 keeps 12 and writes "012".
                    If s新保険者C = "0" Then
                        s新保険者C = ""
                    End If
                    Dim s保険者c As String = CStr(IIf(s新保険者C <> "", s新保険者C, myReader("tb1_HCD")))
                    '件数取得
                    DCNT += 1
                    ' DCNT is incremented before the resize, so each record lands at the new upper
                    ' bound. All seven arrays are resized together to stay parallel.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '行データ作成
                    strWK = ""
                    ' Takes the two characters at index 5 of the GetWareki text, so its output
                    ' must be at least seven characters long.
                    strWK &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2) '和暦年度
                    strWK &= "0000"
                    ' The prefecture code is zero-padded to two digits and the insurer code to
                    ' three. For example, 7 becomes "07" and 12 becomes "012". A larger value
                    ' widens the field and shifts every later column.
                    strWK &= int32.parse(myReader("tb1_TCD")).tostring("00").tostring '都道府県番号
                    strWK &= int32.parse(s保険者c).tostring("000").tostring '保険者番号
                    strWK &= "C "
                    strWK &= "37"
                    strWK &= "2"
                    ' Today's date in yyMMdd form, so the same data produces different records on
                    ' different days.
                    strWK &= Date.Today.ToString("yyMMdd").ToString
                    strWK &= "0000"
                    ' HCD values 0, 888 and 999 write a fixed "0" in the next field instead of the
                    ' DIV value from the master.
                    Dim bﾌｯｸﾍﾟｰｼﾞ As Boolean = CBool(myReader("tb1_HCD") = 0 Or myReader("tb1_HCD") = 888 Or myReader("tb1_HCD") = 999)
                    Dim wk5 As String = "0"
                    ' DIV is looked up with the row's own HCD, not the replacement code. CDbl
                    ' throws if Refer returns text that is not numeric.
                    Dim intWkSYORI As Double = CDbl(Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " And " & "HCD" & "=" & myReader("tb1_HCD"))) + 0
                    strWK &= IIf(bﾌｯｸﾍﾟｰｼﾞ, wk5, intWkSYORI.ToString("0").ToString)

                    ' 13 + 13 + 8 spaces give a 34-character blank block before the amounts.
                    strWK &= "             "  '予約:  '13(半角13byte)
                    strWK &= "             "  '予約:  '13(半角13byte)
                    strWK &= "        "       '共通ﾃﾞｰﾀｴﾘｱ   '8(半角8byte)
                    ' Each amount is written as a sign character plus a 12-digit zero-padded
                    ' absolute value. "0" marks zero or positive and "-" marks negative. For
                    ' example, 1200 becomes "0000000001200" and -345 becomes "-000000000345". A
                    ' value with more than 12 digits widens the field.
                    strWK &= IIf(myReader("tb1_N0C541") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C541") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C541") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C542") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C542") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C542") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C543") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C543") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C543") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C544") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C544") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C544") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C545") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C545") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C545") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C546") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C546") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C546") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C547") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C547") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C547") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C548") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C548") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C548") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C549") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C549") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C549") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C550") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C550") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C550") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C551") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C551") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C551") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C552") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C552") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C552") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C553") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C553") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C553") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C554") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C554") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C554") + 0))).ToString("000000000000"))
                    strWK &= IIf(myReader("tb1_N0C555") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((myReader("tb1_N0C555") + 0))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse((myReader("tb1_N0C555") + 0))).ToString("000000000000"))
                    ' The year key comes from TUKI when it is present. Otherwise it comes from the
                    ' fiscal year date.
                    If s月1 = Date.MinValue Then
                        keys1(DCNT) = s年度Date.ToString("yyyy")
                    Else
                        keys1(DCNT) = s月1.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and every other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(myReader("tb1_HCD") = 0, "131", IIf(myReader("tb1_HCD") = 999, "132", IIf(myReader("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = int32.parse(myReader("tb1_TCD")).tostring("00").tostring
                    ' Uses the same padded insurer code as the record, so the keys match what the
                    ' text line carries.
                    keys4(DCNT) = int32.parse(s保険者c).tostring("000").tostring
                    ' Matches the "37" written into the record header above.
                    keys5(DCNT) = "37"
                    ary(DCNT) = strWK

                End While
            Else
                'テータナシ
            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException.
            Throw New Exception("DNCOS37 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Int32.Parse throws on empty, non-numeric or out-of-range text. Leading zeros are dropped, so
    ''' "013" becomes "13" and the SQL compares numerically.
    ''' </summary>
    Private Shared Function SqlInteger(ByVal value As String) As String
        Return Int32.Parse(value).ToString()
    End Function
#End Region

End Class
End Namespace
