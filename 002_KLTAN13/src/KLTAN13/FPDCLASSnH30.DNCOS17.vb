' Builds fixed-width text records from NENC03 rows for a fiscal-year range and one prefecture
' code, optionally narrowed to one insurer, and appends each record with its sort keys to arrays
' shared by the class. The query keeps only rows whose insurer exists in 保険者マスタ, whose 報告マスタ N_FPD
' flag is 1, and whose HCD is outside 901 to 914. The DCNT counter grows by one per row, and every
' array is resized to match it. Each call therefore appends after entries left by earlier calls.
' DNCOS17ToNumericLiteral validates the numeric codes while the SQL is being built, before any
' query runs.
Option Explicit On
Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

	Public Function DNCOS17(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
		Dim rs As OdbcDataReader = Nothing
		Dim Sql As String = ""
		Dim S As String = ""
		'振替結果の読込
		Sql = "select "
		Sql = Sql & " tb1.NENDO as tb1_NENDO"
		Sql = Sql & ",tb1.TCD as tb1_TCD"
		Sql = Sql & ",tb1.HCD as tb1_HCD"
		Sql = Sql & ",tb1.N0C241 as tb1_N0C241"
		Sql = Sql & ",tb1.N0C242 as tb1_N0C242"
		Sql = Sql & ",tb1.N0C243 as tb1_N0C243"
		Sql = Sql & ",tb1.N0C244 as tb1_N0C244"
		Sql = Sql & ",tb1.N0C245 as tb1_N0C245"
		Sql = Sql & ",tb1.N0C246 as tb1_N0C246"
		Sql = Sql & ",tb1.N0C247 as tb1_N0C247"
		Sql = Sql & ",tb1.N0C248 as tb1_N0C248"
		Sql = Sql & ",tb1.N0C249 as tb1_N0C249"
		Sql = Sql & ",tb1.N0C250 as tb1_N0C250"
		Sql = Sql & ",tb1.N0C251 as tb1_N0C251"
		Sql = Sql & ",tb1.N0C252 as tb1_N0C252"
		Sql = Sql & ",tb1.N0C253 as tb1_N0C253"
		Sql = Sql & ",tb1.N0C254 as tb1_N0C254"
		Sql = Sql & ",tb1.N0C255 as tb1_N0C255"
		Sql = Sql & ",tb1.TUKI As tb1_TUKI"
		Sql = Sql & " from NENC03 as tb1 "
		' An empty insurer code selects every insurer of the prefecture. Otherwise the row set is
		' further restricted to that single HCD.
		If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
			' Year bounds go in as quoted strings with single quotes doubled. The prefecture code
			' is inserted as a bare number after validation.
			Sql = Sql & " where " & _
				" tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
				"  and " & _
				"  tb1.TCD=" & DNCOS17ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
				" and " & _
				"  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
				" and " & _
				"  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
				"  and " & _
				"  HCD=tb1.HCD)=1" & _
				" and " & _
				" (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
		Else
			Sql = Sql & " where " & _
				" tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
				"  and " & _
				"  tb1.TCD=" & DNCOS17ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
				"  and " & _
				"  tb1.HCD=" & DNCOS17ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
				" and " & _
				"  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
				" and " & _
				"  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
				"  and " & _
				"  HCD=tb1.HCD)=1" & _
				" and " & _
				" (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
		End If
		DNCOS17 = False
		Try

			rs = db.ExecuteSql2(Sql, -1)
			If rs.HasRows Then
				While rs.Read
					' The default Date value marks a null TUKI. The check further down then falls
					' back to the NENDO year for keys1.
					Dim wTUKI As Date = New Date
					If IsDBNull(rs.Item("tb1_TUKI")) = False Then
						wTUKI = CDate(rs.Item("tb1_TUKI"))
					End If
					Dim nendo As Date = CDate(rs.Item("tb1_NENDO"))
					Dim hcd As String
					' A non-zero OLDHCD from 保険者マスタ replaces the row's HCD as the insurer number
					' in the record and in keys4. A result of "0" is treated as having no old
					' code.
					hcd = Refer("保険者マスタ",
											"OLDHCD", "TCD=" & rs!tb1_TCD & " and " & "HCD=" & rs!tb1_HCD)
					If hcd = "0" Then
						hcd = ""
					End If
					Dim s保険者番号 As String
					s保険者番号 = IIf(hcd <> "", hcd, rs!tb1_HCD)
					' The counter is incremented before the ReDim Preserve calls. The new entry
					' therefore goes at index DCNT, and earlier entries are kept.
					DCNT += 1
					ReDim Preserve ary(DCNT)
					ReDim Preserve keys0(DCNT)
					ReDim Preserve keys1(DCNT)
					ReDim Preserve keys2(DCNT)
					ReDim Preserve keys3(DCNT)
					ReDim Preserve keys4(DCNT)
					ReDim Preserve keys5(DCNT)
					' Record layout: two characters from the GetWareki text, "0000", the
					' prefecture as 2 digits, the insurer as 3 digits, "C ", "17", "2", today's
					' date as yyMMdd, "0000", one DIV digit, 34 spaces, and then 15 amount fields.
					' For example, TCD 1 with insurer 5 yields "01005".
					S = ""
					S = S & GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)
					S = S & "0000"
					S = S & Int32.Parse(rs.Item("tb1_TCD")).ToString("00").ToString()
					S = S & Int32.Parse(s保険者番号).ToString("000").ToString()
					S = S & "C "
					S = S & "17"
					S = S & "2"
					S = S & Date.Today.ToString("yyMMdd").ToString()
					S = S & "0000"
					' HCD values 0, 888 and 999 always get "0". Any other HCD takes DIV from
					' 保険者マスタ; adding 0 makes it numeric so it can be formatted as one digit.
					S = S & IIf(rs.Item("tb1_HCD") = 0 Or rs!tb1_HCD = 888 Or rs!tb1_HCD = 999, "0", (Refer("保険者マスタ",
											"DIV", "TCD=" & rs!tb1_TCD & " And " & "HCD" & "=" & rs!tb1_HCD) + 0).ToString("0").ToString())
					S = S & "             "
					S = S & "             "
					S = S & "        "
					' Each amount becomes 13 characters: a sign character ("0" if non-negative,
					' "-" if negative) followed by the absolute value padded to 12 digits. For
					' example, 56 gives "0000000000056" and -1234 gives "-000000001234".
					S = S & IIf(rs.Item("tb1_N0C241") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C241") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C241") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C242") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C242") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C242") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C243") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C243") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C243") + 0)).ToString("000000000000"))

					S = S & IIf(rs.Item("tb1_N0C244") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C244") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C244") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C245") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C245") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C245") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C246") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C246") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C246") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C247") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C247") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C247") + 0)).ToString("000000000000"))

					S = S & IIf(rs.Item("tb1_N0C248") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C248") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C248") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C249") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C249") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C249") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C250") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C250") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C250") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C251") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C251") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C251") + 0)).ToString("000000000000"))

					S = S & IIf(rs.Item("tb1_N0C252") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C252") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C252") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C253") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C253") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C253") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C254") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C254") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C254") + 0)).ToString("000000000000"))
					S = S & IIf(rs.Item("tb1_N0C255") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C255") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C255") + 0)).ToString("000000000000"))

					' Taking the year from TUKI when present, and from NENDO otherwise, lets keys1
					' carry the row's own year.
					If wTUKI = Nothing Then
						keys1(DCNT) = nendo.ToString("yyyy")
					Else
						keys1(DCNT) = wTUKI.ToString("yyyy")
					End If
					' keys2 classifies the row: HCD 0 gives "131", 999 gives "132", 888 gives
					' "133", and any other value gives "231".
					keys2(DCNT) = IIf(rs!tb1_HCD = 0, "131", IIf(rs!tb1_HCD = 999, "132", IIf(rs!tb1_HCD = 888, "133", "231")))
					keys3(DCNT) = Int32.Parse(rs.Item("tb1_TCD")).ToString("00").ToString()
					keys4(DCNT) = Int32.Parse(s保険者番号).ToString("000").ToString()
					keys5(DCNT) = "17"
					ary(DCNT) = S
				End While

			End If
			GoTo EexitH
		Catch ex As Exception
			' The message is prefixed with "DNCOS17" and the original exception is kept as the
			' inner exception. A validation error from building the SQL is raised before this Try
			' and is not wrapped.
			Throw New Exception("DNCOS17 " & ex.Message, ex)
		Finally
			' The reader is disposed whether the loop finished or threw.
			If rs IsNot Nothing Then rs.Dispose()
		End Try
EexitH:
		' This point is reached only after the loop completes. An exception leaves the function
		' without returning a value.
		DNCOS17 = True
	End Function

	''' <summary>
	''' Parses with the invariant culture and NumberStyles.Integer, so surrounding whitespace and a
	''' leading sign are accepted. It then re-emits the plain digits, so only a number reaches the
	''' SQL text. For example, " +07" becomes "7". Empty or non-integer input throws an
	''' ArgumentException naming the value.
	''' </summary>
	Private Shared Function DNCOS17ToNumericLiteral(ByVal value As String) As String
		Dim n As Long
		If Not Long.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, n) Then
			Throw New ArgumentException("DNCOS17 invalid numeric code: " & value)
		End If
		Return n.ToString(System.Globalization.CultureInfo.InvariantCulture)
	End Function

End Class
End Namespace
