' Reads rows of 別表M年 for a NENDO range, optionally narrowed to one HCD and one TCD, and turns each
' row into a fixed-width text record stored in the shared ary array, with matching sort keys in
' keys1 to keys5. It depends on members held elsewhere in the class: db, DCNT, ary, keys0 to
' keys5, GetWarekiYM and Refer. DCNT is raised before each store and is not reset here, so records
' from repeated calls pile up and index 0 is never written by this method. It returns True once
' the query has been read, and any failure is rethrown with the method name in front.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math


Namespace KLTAN13
Partial Public Class FPDCLASSnH30




  Public Function FDNMOS02(ByVal g開始年度 As String,
                           ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

    Dim ObjDR As OdbcDataReader = Nothing
    Dim Sql As String = ""
    Dim buf As String = ""

    Dim nendo_mmdd As Date
    Sql = "select "
    Sql &= " tb1.NENDO as tb1_NENDO"               ' 1行目
    Sql &= ",tb1.TCD as tb1_TCD"               ' 1行目
    Sql &= ",tb1.HCD as tb1_HCD"               ' 1行目
    Sql &= ",tb1.M_16 as tb1_M_16"               ' 1行目
    Sql &= ",tb1.M_17 as tb1_M_17"               ' 1行目
    Sql &= ",tb1.M_18 as tb1_M_18"               ' 1行目
    Sql &= ",tb1.M_19 as tb1_M_19"               ' 1行目
    Sql &= ",tb1.M_20 as tb1_M_20"               ' 1行目
    Sql &= ",tb1.M_21 as tb1_M_21"               ' 1行目
    Sql &= ",tb1.M_22 as tb1_M_22"               ' 1行目
    Sql &= ",tb1.M_23 as tb1_M_23"               ' 1行目
    Sql &= ",tb1.M_24 as tb1_M_24"               ' 1行目
    Sql &= ",tb1.M_25 as tb1_M_25"               ' 1行目
    Sql &= ",tb1.M_26 as tb1_M_26"               ' 1行目
    Sql &= ",tb1.M_27 as tb1_M_27"               ' 1行目
    Sql &= ",tb1.M_28 as tb1_M_28"               ' 1行目
    Sql &= ",tb1.M_29 as tb1_M_29"               ' 1行目
    Sql &= ",tb1.M_30 as tb1_M_30"               ' 1行目
    Sql &= " from 別表M年 as tb1 "


    '----明細を選択-----------

    If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
      ' Only HCDs present in 保険者マスタ are kept, and codes 901 to 914 are excluded; the year bounds
      ' have single quotes doubled before they go into the SQL literal.
      Sql &= " where " _
  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) AND (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
    Else
      Dim hcdText As String = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
      ' The HCD goes into the SQL unquoted, so any text that is not all digits becomes NULL;
      ' tb1.HCD=NULL matches no row, which gives an empty result instead of a SQL error.
      If Not System.Text.RegularExpressions.Regex.IsMatch(hcdText, "^[0-9]+\z") Then
        hcdText = "NULL"
      End If
      Sql &= " where " _
  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
  & "AND tb1.HCD=" & hcdText & " and " _
  & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
    End If
    If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
      ' Val keeps only the leading number, so "13abc" gives 13 and text with no leading digits
      ' gives 0.
      Sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
    End If

    ''----カウント------------------------
    Dim myCount As Boolean = False
    Try
      ObjDR = db.ExecuteSql2(Sql, -1)


      If ObjDR.HasRows Then

        While ObjDR.Read

          nendo_mmdd = ObjDR("tb1_NENDO")
          DCNT = DCNT + 1
          ' Each row grows every array by one while keeping earlier entries; keys0 is resized but
          ' not filled here.
          ReDim Preserve ary(DCNT)
          ReDim Preserve keys0(DCNT)
          ReDim Preserve keys1(DCNT)
          ReDim Preserve keys2(DCNT)
          ReDim Preserve keys3(DCNT)
          ReDim Preserve keys4(DCNT)
          ReDim Preserve keys5(DCNT)

          buf = ""
          ' Takes the two characters at positions 5 and 6 of the GetWarekiYM result for the NENDO
          ' date.
          buf &= GetWarekiYM(DateTime.Parse(ObjDR!tb1_NENDO)).Substring(5, 2)
          buf &= "0000"
          buf &= Integer.Parse(ObjDR!tb1_TCD).ToString("00")
          buf &= Integer.Parse(ObjDR!tb1_HCD).ToString("000")
          buf &= "M "
          buf &= "02"
          buf &= "2"
          buf &= DateTime.Today.ToString("yyMMdd").ToString()
          buf &= "0000"
          ' HCDs from "001" to "887", compared as strings, get the DIV value looked up by TCD and
          ' HCD; any other HCD gets one space. IIf evaluates both branches, so Refer runs even
          ' when the code is out of range.
          buf &= IIf(ObjDR!tb1_HCD >= "001" And ObjDR!tb1_HCD <= "887", Refer("保険者マスタ", "DIV", "TCD=" & ObjDR!tb1_TCD & " and " & "HCD" & "=" & ObjDR!tb1_HCD), " ")
          buf &= "             "
          buf &= "             "
          buf &= "        "

          ' Each of M_16 to M_30 adds 13 characters: '0' for zero or positive, '-' for negative,
          ' then the absolute value padded to 12 digits; for example, -45 becomes "-000000000045".
          For j As Integer = 16 To 30
            If ObjDR("tb1_M_" & j) >= 0 Then
              buf &= ("0" & System.Math.Abs(Decimal.Parse(ObjDR("tb1_M_" & j))).ToString("000000000000"))
            Else
              buf &= ("-" & System.Math.Abs(Decimal.Parse(ObjDR("tb1_M_" & j))).ToString("000000000000"))
            End If
          Next


          ' The four-digit year of NENDO is the first sort key, alongside the fixed "6M0" and "02"
          ' keys.
          keys1(DCNT) = nendo_mmdd.ToString("yyyy")
          keys2(DCNT) = "6M0"
          keys3(DCNT) = Integer.Parse(ObjDR!tb1_TCD).ToString("00")
          keys4(DCNT) = Integer.Parse(ObjDR!tb1_HCD).ToString("000")
          keys5(DCNT) = "02"

          ary(DCNT) = buf
        End While
      End If
    Catch ex As Exception
      ' The original exception is kept as the inner exception, so its stack trace survives the
      ' rethrow.
      Throw New Exception("FDNMOS02 " & ex.Message, ex)
    Finally

      ' The reader is disposed on both success and failure; it stays Nothing if ExecuteSql2 threw.
      If ObjDR IsNot Nothing Then
        ObjDR.Dispose()
      End If

    End Try


    myCount = True
    Return myCount
  End Function


End Class
End Namespace
