' Turns rows of GETUB0 into fixed-width text records, one per row, for a TUKI range and one TCD,
' optionally narrowed to one HCD. The method builds a SQL string, runs it through db.ExecuteSql2,
' and reads each row. For every row it grows the class arrays ary and keys0 to keys5 and
' increments the shared counter DCNT, so the record and its keys always share one index. It
' depends on Refer, GetWareki and GetWarekiYM for lookups and for pieces of the record text.
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSg


  ''' <summary>
  ''' The two 年月 arguments are bounds of a string BETWEEN on TUKI, with quotes doubled.
  ''' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ goes through Int32.Parse before the Try block, so non-numeric input throws a
  ''' plain FormatException without the DGBOS01 prefix.
  ''' </summary>
  Function DGBOS01(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
    Dim rs As Odbc.OdbcDataReader = Nothing
    Dim s As String = ""
    Dim d As String = ""
    ' The tb1_ aliases are the names the read loop uses to fetch each column.
    s = "select "                    '抽出フィールド
    s += " tb1.NENDO as tb1_NENDO"
    s += ",tb1.TUKI as tb1_TUKI"
    s += ",tb1.TCD as tb1_TCD"
    s += ",tb1.HCD as tb1_HCD"
    s += ",tb1.G0B001 as tb1_G0B001"
    s += ",tb1.G0B002 as tb1_G0B002"
    s += ",tb1.G0B003 as tb1_G0B003"
    s += ",tb1.G0B004 as tb1_G0B004"
    s += ",tb1.G0B005 as tb1_G0B005"
    s += ",tb1.G0B006 as tb1_G0B006"
    s += ",tb1.G0B007 as tb1_G0B007"
    s += ",tb1.G0B008 as tb1_G0B008"
    s += ",tb1.G0B009 as tb1_G0B009"
    s += ",tb1.G0B010 as tb1_G0B010"
    s += ",tb1.G0B011 as tb1_G0B011"
    s += ",tb1.G0B012 as tb1_G0B012"
    s += ",tb1.G0B013 as tb1_G0B013"
    s += ",tb1.G0B014 as tb1_G0B014"
    s += ",tb1.G0B015 as tb1_G0B015"
    s += " from GETUB0 as tb1 " '抽出テーブル
    ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every HCD. Both branches also require a matching 保険者マスタ row,
    ' 報告マスタ.G_FPD = 1 for the same TCD and HCD, and an HCD outside '901' to '914'.
    If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
      s += " where " _
        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
        & "  and " _
        & "  tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
        & "and " _
        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
        & " tb1.HCD and TCD=tb1.TCD) " _
        & " and " _
        & "  (select G_FPD from 報告マスタ where " _
        & " TCD=tb1.TCD " _
        & "  and " _
        & "  HCD=tb1.HCD)=1 and " _
        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
      & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


    Else
      ' HCD is compared as an unquoted parsed integer, so an input of "027" becomes 27.
      s += " where " _
        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
        & "  and " _
        & "  tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
        & "  and " _
        & "  tb1.HCD=" & Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
        & "and " _
        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
        & " tb1.HCD and TCD=tb1.TCD) " _
      & " and " _
      & "  (select G_FPD from 報告マスタ where " _
      & " TCD=tb1.TCD " _
      & "  and " _
      & "  HCD=tb1.HCD)=1 and " _
      & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " _
      & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "


    End If


    DGBOS01 = False
    Try
      rs = db.ExecuteSql2(s)
      ' With no rows nothing is appended, and the method still returns True.
      If rs.HasRows = True Then
        While rs.Read
          Dim t As Date = CDate(rs("tb1_TUKI"))
          Dim n As Date = CDate(rs("tb1_NENDO"))
          ' A non-empty OLDHCD other than "0" replaces the row's HCD in both the record and keys4.
          Dim OLDHCD As String = Refer(
              "保険者マスタ",
              "OLDHCD",
              "TCD=" & rs("tb1_TCD") & " and HCD=" & rs("tb1_HCD"))
          If OLDHCD = "0" Then
            OLDHCD = ""
          End If
          Dim HCD As String = IIf(OLDHCD <> "", OLDHCD, rs("tb1_HCD"))
          ' Preserve keeps every earlier record. keys0 is grown here but is not written in this
          ' method.
          DCNT = DCNT + 1
          ReDim Preserve ary(DCNT)
          ReDim Preserve keys0(DCNT)
          ReDim Preserve keys1(DCNT)
          ReDim Preserve keys2(DCNT)
          ReDim Preserve keys3(DCNT)
          ReDim Preserve keys4(DCNT)
          ReDim Preserve keys5(DCNT)
          d = ""
          ' Each Substring throws if the returned text is shorter than its offset plus its length.
          d += GetWareki(CStr(rs("tb1_NENDO"))).Substring(5, 2)
          d += GetWarekiYM(CStr(rs("tb1_TUKI"))).Substring(5, 4)
          ' TCD is padded to two digits, so 3 becomes "03". HCD is padded to three digits, so 27
          ' becomes "027".
          d += Int32.Parse(CStr(rs("tb1_TCD"))).ToString("00").ToString
          d += Int32.Parse(HCD).ToString("000").ToString
          d += "B "
          d += "01"
          d += "1"
          ' Today's date goes into every record, so the same data gives different output on
          ' different days.
          d += DateTime.Today.ToString("yyMMdd").ToString
          d += GetWarekiYM(CStr(rs("tb1_TUKI"))).Substring(5, 4)
          ' This is a string range test. "001" to "887" looks up DIV; "888" and above get a single
          ' space.
          d &= IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887",
              Refer("保険者マスタ",
                    "DIV",
                   "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")),
           " ")
          ' Fixed blank runs keep each later field at the same column.
          d += "             " '保険者等の名称
          d += "             " '保険者等の名称
          d += "        " ' 未使用欄
          ' Each of the fifteen amounts becomes a sign character plus a 12-digit magnitude. For
          ' example, -1234 gives "-000000001234" and 56 gives "0000000000056". A magnitude over 12
          ' digits widens the field and shifts everything after it.
          d &= IIf((rs("tb1_G0B001") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B001")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B001")))).ToString("000000000000").ToString)

          d &= IIf((rs("tb1_G0B002") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B002")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B002")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B003") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B003")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B003")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B004") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B004")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B004")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B005") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B005")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B005")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B006") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B006")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B006")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B007") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B007")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B007")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B008") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B008")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B008")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B009") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B009")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B009")))).ToString("000000000000").ToString)

          d &= IIf((rs("tb1_G0B010") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B010")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B010")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B011") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B011")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B011")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B012") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B012")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B012")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B013") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B013")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B013")))).ToString("000000000000").ToString)

          d &= IIf((rs("tb1_G0B014") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B014")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B014")))).ToString("000000000000").ToString)
          d &= IIf((rs("tb1_G0B015") >= 0), "0" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B015")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(rs("tb1_G0B015")))).ToString("000000000000").ToString)

          ' keys1 is the calendar year of TUKI, for example "2006". keys2 just below starts with
          ' "1" when TUKI's month is 04 or 05 and NENDO's year differs from TUKI's year; otherwise
          ' it starts with "2". It ends in B1 for HCD 0, B2 for 999, B3 for 888, and B4 for any
          ' other value. These tests are numeric, so "000" counts as 0. For example, TUKI 2006-04
          ' with NENDO in 2005 and HCD 888 gives "1B3".
          If IsDBNull(t) Then

            keys1(DCNT) = n.ToString("yyyy")


          Else
            keys1(DCNT) = t.ToString("yyyy")
          End If
          '平成18年7月7日
          'データが平成18年7月次～にて4月のデータの一部が前年度データとして反映されているため、補正して下さい。
          keys2(DCNT) = IIf((t.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or t.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                            (n.ToString("yyyyMMdd").ToString.Substring(0, 4) <> t.ToString("yyyyMMdd").ToString.Substring(0, 4)),
                                              IIf(rs("tb1_HCD") = 0, "1B1",
                                              IIf(rs("tb1_HCD") = 999, "1B2",
                                              IIf(rs("tb1_HCD") = 888, "1B3", "1B4"))),
                               IIf(rs("tb1_HCD") = 0, "2B1",
                                              IIf(rs("tb1_HCD") = 999, "2B2",
                                              IIf(rs("tb1_HCD") = 888, "2B3", "2B4")))
                         )


          ' keys3 and keys4 repeat the padded TCD and the possibly substituted HCD from the
          ' record. keys5 matches the constant "01" inside d.
          keys3(DCNT) = Int32.Parse(CStr(rs("tb1_TCD"))).ToString("00").ToString
          keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString
          keys5(DCNT) = "01"

          ' Storing the record at DCNT keeps ary parallel to the key arrays written above.
          ary(DCNT) = d
        End While
      End If

    Catch ex As Exception
      ' The original exception is kept as InnerException, and the message is prefixed with the
      ' method name.
      Throw New Exception("DGBOS01 " & ex.Message, ex)
    Finally
      ' The reader is disposed on both the success path and the failure path.
      If rs IsNot Nothing Then
        rs.Dispose()
      End If

    End Try
    ' Reached only after every row has been appended. Any failure leaves through the rethrown
    ' exception instead.
    DGBOS01 = True

  End Function

End Class

End Namespace
