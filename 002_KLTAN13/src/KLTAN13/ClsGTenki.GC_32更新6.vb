' Recalculates summary columns in GETUC03 for the rows that match the current TCD, HCD and month
' set in the class-level values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ. A SELECT first reads the
' matching rows. For each row, one UPDATE statement is built whose column values come from Refer2
' lookups against CC_01. Those lookups are filtered by that row's TUKI, TCD and HCD, by 区分 = 3,
' and by a DIV value or range. Each UPDATE runs inside the read loop, so the reader stays open
' while db.ExecuteSql runs.
Namespace KLTAN13
Partial Public Class ClsGTenki
	'---　地方コード番号'
	'---　保健者番号'
	'--　年月'

	'''--------------------------------------
	''' <summary>
	''' GC_32更新6
	''' </summary>
	''' <returns>True:更新</returns>
	'''--------------------------------------
	Public Function GC_32更新6() As Boolean
		' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
		' reader before disposing it.
		Dim dbreader As System.Data.Odbc.OdbcDataReader = Nothing
		' Stays False unless the whole loop completes without an exception.
		Dim Success As Boolean = False
		Dim str_sql As String
		Dim x As String

		' Each selected column is aliased with a tb1_ prefix, and the loop below reads the values
		' back by those alias names, so the two must be renamed together.
		str_sql = "select "
		str_sql += " tb1.PKSEQ as tb1_PKSEQ"
		str_sql += ",tb1.NENDO as tb1_NENDO"
		str_sql += ",tb1.TUKI as tb1_TUKI"
		str_sql += ",tb1.TCD as tb1_TCD"
		str_sql += ",tb1.HCD as tb1_HCD"
		str_sql += ",tb1.DIV as tb1_DIV"
		str_sql += ",tb1.CHKKEY as tb1_CHKKEY"
		str_sql += ",tb1.G0C241 as tb1_G0C241"
		str_sql += ",tb1.G0C242 as tb1_G0C242"
		str_sql += ",tb1.G0C243 as tb1_G0C243"
		str_sql += ",tb1.G0C247 as tb1_G0C247"
		str_sql += ",tb1.G0C248 as tb1_G0C248"
		str_sql += ",tb1.G0C249 as tb1_G0C249"
		str_sql += ",tb1.G0C462 as tb1_G0C462"
		str_sql += ",tb1.G0C463 as tb1_G0C463"
		str_sql += ",tb1.G0C464 as tb1_G0C464"
		str_sql += ",tb1.G0C465 as tb1_G0C465"
		str_sql += ",tb1.G0C466 as tb1_G0C466"
		str_sql += ",tb1.G0C467 as tb1_G0C467"
		str_sql += ",tb1.G0C468 as tb1_G0C468"
		str_sql += ",tb1.G0C469 as tb1_G0C469"
		str_sql += ",tb1.G0C470 as tb1_G0C470"
		str_sql += ",tb1.G0C474 as tb1_G0C474"
		str_sql += ",tb1.G0C475 as tb1_G0C475"
		str_sql += ",tb1.G0C476 as tb1_G0C476"
		str_sql += ",tb1.G0C477 as tb1_G0C477"
		str_sql += ",tb1.G0C478 as tb1_G0C478"
		str_sql += ",tb1.G0C479 as tb1_G0C479"
		str_sql += ",tb1.G0C480 as tb1_G0C480"
		str_sql += ",tb1.G0C481 as tb1_G0C481"
		str_sql += ",tb1.G0C482 as tb1_G0C482"
		str_sql += " from GETUC03 as tb1"
		' TCD and HCD are appended as bare numbers, while TUKI is wrapped in single quotes and
		' compared as text, so all rows of GETUC03 for that month and insurer pair are selected.
		str_sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
		str_sql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
		str_sql += "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"


		' Any failure in the select, in a Refer2 lookup or in an update stops the remaining rows
		' from being processed; updates already executed for earlier rows are not undone here.
		Try
			dbreader = db.ExecuteSql2(str_sql)
			' When no rows match, nothing is updated and the method still reports success.
			If dbreader.HasRows Then
				While dbreader.Read
					' The casts from dbreader.Item assume non-null values of compatible types; a
					' DBNull in any of these four columns raises an exception that is caught and
					' rethrown below.
					Dim datval_tb1_NENDO As Date = dbreader.Item("tb1_NENDO")	'年度
					Dim datval_tb1_TUKI As Date = dbreader.Item("tb1_TUKI")	'処理月
					Dim decnum_tb1_TCD As Decimal = dbreader.Item("tb1_TCD")	'都道府県番号
					Dim decnum_tb1_HCD As Decimal = dbreader.Item("tb1_HCD")	'保険者番号
					' The DIV filters split CC_01 into overlapping groups. Some lookups use a
					' single DIV value and some use ranges. G0C241 covers DIV 1 to 6, while G0C242
					' and G0C243 cover DIV 1 to 8. G0C247 to G0C249 cover DIV 7 to 8. For example,
					' a CC_01 row with DIV 7 contributes to G0C242 and G0C247 but not to G0C241.
					' G0C468 to G0C470 and G0C477 to G0C479 each combine two lookups, with DIV 3
					' and 4 or DIV 7 and 8, using the + operator.
					x = "UPDATE GETUC03 SET "
					'１－１.契約数の当月人員
					x += " G0C241 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 1 And DIV <= 6 And 区分 = 3", "")
					'１－２.契約数の月延べ人員
					x += ",G0C242 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 1 And DIV <= 8 And 区分 = 3", "")
					'１－３.契約数の給付費の額
					x += ",G0C243 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 1 And DIV <= 8 And 区分 = 3", "")
					'２－１.実績数の当月人員
					x += ",G0C247 =  " & Refer2("CC_01", "sum(CC_101)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 3", "")
					'２－２.実績数の月延べ人員
					x += ",G0C248 =  " & Refer2("CC_01", "sum(CC_103)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 3", "")
					'２－３.実績数の給付費の額
					x += ",G0C249 =  " & Refer2("CC_01", "sum(CC_104)", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV >= 7 And DIV <= 8 And 区分 = 3", "")

					'３－１.種類支給限度基準額を超えない（その1）の要支援契約分
					x += ",G0C462 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 1 And 区分 = 3", "")
					'３－２.種類支給限度基準額を超えない（その1）の要支援契約分人員
					x += ",G0C463 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 1 And 区分 = 3", "")
					'３－３.種類支給限度基準額を超えない（その1）の要支援契約分給付費
					x += ",G0C464 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 1 And 区分 = 3", "")
					'３－４.種類支給限度基準額を超えない（その1）の要支援契約分人員
					x += ",G0C465 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 2 And 区分 = 3", "")
					'３－５.種類支給限度基準額を超えない（その1）の要支援契約分人員
					x += ",G0C466 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 2 And 区分 = 3", "")
					'３－６.種類支給限度基準額を超えない（その1）の要支援契約分給付費
					x += ",G0C467 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 2 And 区分 = 3", "")

					'３－７.種類支給限度基準額を超えない（その1）の要支援契約分総数
					x += ",G0C468 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 3 And 区分 = 3", "") + Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 4 And 区分 = 3", "")
					'３－８.種類支給限度基準額を超えない（その1）の要支援契約分総数
					x += ",G0C469 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 3 And 区分 = 3", "") + Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 4 And 区分 = 3", "")
					'３－９.種類支給限度基準額を超えない（その1）の要支援契約分総数
					x += ",G0C470 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 3 And 区分 = 3", "") + Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 4 And 区分 = 3", "")
					'３－１０.種類支給限度基準額を超えない（その2）の要支援契約分
					x += ",G0C474 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 5 And 区分 = 3", "")
					'３－１１.種類支給限度基準額を超えない（その2）の要支援契約分人員
					x += ",G0C475 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 5 And 区分 = 3", "")
					'３－１２.種類支給限度基準額を超えない（その2）の要支援契約分給付費
					x += ",G0C476 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 5 And 区分 = 3", "")

					'３－１３.種類支給限度基準額を超えない（その2）の要支援契約分総数
					x += ",G0C477 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 7 And 区分 = 3", "") + Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 8 And 区分 = 3", "")
					'３－１４.種類支給限度基準額を超えない（その2）の要支援契約分総数
					x += ",G0C478 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 7 And 区分 = 3", "") + Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 8 And 区分 = 3", "")
					'３－１５.種類支給限度基準額を超えない（その2）の要支援契約分総数
					x += ",G0C479 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 7 And 区分 = 3", "") + Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 8 And 区分 = 3", "")


					'３－１６.種類支給限度基準額を超えている（その1）の要支援契約分
					x += ",G0C480 =  " & Refer2("CC_01", "CC_101", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 6 And 区分 = 3", "")
					'３－１５.種類支給限度基準額を超えている（その1）の要支援契約分人員
					x += ",G0C481 =  " & Refer2("CC_01", "CC_102", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 6 And 区分 = 3", "")
					'３－１６.種類支給限度基準額を超えている（その1）の要支援契約分給付費
					x += ",G0C482 =  " & Refer2("CC_01", "CC_103", "TUKI = '" & datval_tb1_TUKI & "' And TCD = " & decnum_tb1_TCD & " And HCD = " & decnum_tb1_HCD & " And DIV = 6 And 区分 = 3", "")

					' The key is taken from the current reader row, so each UPDATE touches only
					' the GETUC03 row whose values were used to build its filters.
					x += " where PKSEQ = " & dbreader.Item("tb1_PKSEQ") & ";"
					' This runs once per selected row, so the number of statements executed equals
					' the number of matching GETUC03 rows.
					db.ExecuteSql(x)	'SQL実行
				End While
			End If
			' This is reached only after every row has been updated. Because the Catch always
			' rethrows, a normal return from this function always returns True.
			Success = True
		Catch ex As Exception
			' The function name is prefixed to the message, and the original exception is kept as
			' the inner exception, so callers can see which step failed.
			Throw New Exception("GC_32更新6 " & ex.Message, ex)
		Finally
			' The reader is released whether the loop finished or threw an exception.
			If dbreader IsNot Nothing Then
				dbreader.Dispose()
			End If
		End Try
		' Returns True to the caller after a normal run; on any failure the caller receives the
		' wrapped exception rather than a False result.
		Return Success
	End Function
End Class
End Namespace
