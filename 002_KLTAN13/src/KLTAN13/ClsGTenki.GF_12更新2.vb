Option Strict Off

Namespace KLTAN13
Partial Public Class ClsGTenki

    ''' <summary>
    ''' Recomputes summary columns in GETUF0 for one TCD, HCD and TUKI combination, taken from the
    ''' class-level values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ, which must be set before the
    ''' call. It reads the matching GETUF0 rows through db.ExecuteSql2. For each row it builds one
    ''' UPDATE in which every assigned value comes from Refer2 lookups against FC_01 and FC_02,
    ''' filtered by the row's own TUKI, TCD and HCD, a DIV range and 区分 = 0. Each UPDATE is sent
    ''' with db.ExecuteSql while the reader is still open, and is keyed on the row's PKSEQ. The
    ''' function either returns True or throws, and an empty result set still returns True.
    ''' </summary>
    Public Function GF_12更新2() As Boolean
        ' Declared outside the Try so the Finally block can dispose it whether or not the query
        ' succeeds.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Stays False only on paths that throw, so a caller never actually receives False from
        ' this method.
        Dim blnRtn As Boolean = False
        Dim sql As String
        Dim L_Sql As String

        ' Every column is aliased with a tb1_ prefix, and the reader below looks values up by
        ' those alias names, so renaming an alias means changing the matching dr.Item key.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.G0F001 as tb1_G0F001"
        sql = sql & ",tb1.G0F002 as tb1_G0F002"
        sql = sql & ",tb1.G0F003 as tb1_G0F003"
        sql = sql & ",tb1.G0F211 as tb1_G0F211"
        sql = sql & ",tb1.G0F212 as tb1_G0F212"
        sql = sql & ",tb1.G0F213 as tb1_G0F213"
        sql = sql & ",tb1.G0F065 as tb1_G0F065"
        sql = sql & ",tb1.G0F071 as tb1_G0F071"
        sql = sql & ",tb1.G0F077 as tb1_G0F077"
        sql = sql & ",tb1.G0F066 as tb1_G0F066"
        sql = sql & ",tb1.G0F072 as tb1_G0F072"
        sql = sql & ",tb1.G0F078 as tb1_G0F078"
        sql = sql & ",tb1.G0F067 as tb1_G0F067"
        sql = sql & ",tb1.G0F073 as tb1_G0F073"
        sql = sql & ",tb1.G0F079 as tb1_G0F079"
        sql = sql & ",tb1.G0F069 as tb1_G0F069"
        sql = sql & ",tb1.G0F075 as tb1_G0F075"
        sql = sql & ",tb1.G0F081 as tb1_G0F081"
        sql = sql & ",tb1.G0F120 as tb1_G0F120"
        sql = sql & ",tb1.G0F121 as tb1_G0F121"
        sql = sql & ",tb1.G0F122 as tb1_G0F122"
        sql = sql & ",tb1.G0F126 as tb1_G0F126"
        sql = sql & ",tb1.G0F127 as tb1_G0F127"
        sql = sql & ",tb1.G0F128 as tb1_G0F128"
        sql = sql & ",tb1.G0F083 as tb1_G0F083"
        sql = sql & ",tb1.G0F090 as tb1_G0F090"
        sql = sql & ",tb1.G0F097 as tb1_G0F097"
        sql = sql & ",tb1.G0F084 as tb1_G0F084"
        sql = sql & ",tb1.G0F091 as tb1_G0F091"
        sql = sql & ",tb1.G0F098 as tb1_G0F098"
        sql = sql & ",tb1.G0F085 as tb1_G0F085"
        sql = sql & ",tb1.G0F092 as tb1_G0F092"
        sql = sql & ",tb1.G0F099 as tb1_G0F099"
        sql = sql & ",tb1.G0F087 as tb1_G0F087"
        sql = sql & ",tb1.G0F094 as tb1_G0F094"
        sql = sql & ",tb1.G0F101 as tb1_G0F101"
        sql = sql & ",tb1.G0F123 as tb1_G0F123"
        sql = sql & ",tb1.G0F124 as tb1_G0F124"
        sql = sql & ",tb1.G0F125 as tb1_G0F125"
        sql = sql & ",tb1.G0F129 as tb1_G0F129"
        sql = sql & ",tb1.G0F130 as tb1_G0F130"
        sql = sql & ",tb1.G0F131 as tb1_G0F131"
        sql = sql & " from GETUF0 as tb1"
        ' TCD and HCD are appended as bare numbers, while TUKI is wrapped in single quotes as a
        ' text literal. The SELECT therefore targets exactly one TCD/HCD/TUKI combination, which
        ' may still match several rows.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        sql = sql & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        sql = sql & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"

        Try
            ' ExecuteSql2 returns a data reader that stays open for the whole loop, so each UPDATE
            ' below runs while rows are still being read.
            dr = db.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped, nothing is updated and the method still
            ' reports True.
            If dr.HasRows Then

                While dr.Read

                    ' Under Option Strict Off these assignments convert the column values
                    ' implicitly; a value that cannot convert to Date or Decimal, such as a
                    ' database null, raises an exception that the Catch below wraps.
                    Dim TM_Nendo As Date = dr.Item("tb1_NENDO")
                    ' TUKI is held as a Date and later concatenated into the filter text, so the
                    ' text used there is the Date's implicit string conversion rather than the raw
                    ' column text.
                    Dim TM_Tuki As Date = dr.Item("tb1_TUKI")
                    ' Because the SELECT filtered on the same class-level values, TM_Tcd and
                    ' TM_Hcd equal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ numerically; re-reading them
                    ' per row makes every lookup use the row's own keys.
                    Dim TM_Tcd As Decimal = dr.Item("tb1_TCD")
                    Dim TM_Hcd As Decimal = dr.Item("tb1_HCD")

                    ' L_Sql is reassigned here, so each row's UPDATE is built from scratch and
                    ' nothing carries over from the previous row.
                    L_Sql = "UPDATE GETUF0 SET "
                    ' The + binds tighter than &, so the FC_01 and FC_02 lookups are combined
                    ' first and that result is appended after the column name. G0F001 uses DIV 1
                    ' through 6, unlike G0F002 and G0F003, which use 1 through 8; for example,
                    ' rows with DIV 7 count toward G0F002 but not toward G0F001.
                    L_Sql = L_Sql & " G0F001 =  " & Refer2("FC_01", "sum(FC1_101)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 6 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_101)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 6 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F002 =  " & Refer2("FC_01", "sum(FC1_103)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_103)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F003 =  " & Refer2("FC_01", "sum(FC1_104)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_104)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 1 And DIV <= 8 And 区分 = 0", "")
                    ' G0F211 to G0F213 repeat the three totals above restricted to DIV 7 and 8,
                    ' the range that G0F002 and G0F003 include but G0F001 leaves out.
                    L_Sql = L_Sql & ",G0F211 =  " & Refer2("FC_01", "sum(FC1_101)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_101)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F212 =  " & Refer2("FC_01", "sum(FC1_103)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_103)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F213 =  " & Refer2("FC_01", "sum(FC1_104)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "") +
                                                   Refer2("FC_02", "sum(FC2_104)", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV >= 7 And DIV <= 8 And 区分 = 0", "")
                    ' From here each target takes a single FC_01 column for one DIV group instead
                    ' of a sum() expression. FC1_101, FC1_102 and FC1_103 feed three targets per
                    ' group; for example, DIV 1 fills G0F065, G0F071 and G0F077.
                    L_Sql = L_Sql & ",G0F065 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F071 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F077 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F066 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F072 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F078 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    ' DIV 3 and DIV 4 are looked up separately and combined into one target, so
                    ' G0F067 receives both groups together; G0F073 and G0F079 follow the same
                    ' pairing.
                    L_Sql = L_Sql & ",G0F067 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F073 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F079 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    ' DIV 5 maps one-to-one into G0F069, G0F075 and G0F081.
                    L_Sql = L_Sql & ",G0F069 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F075 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F081 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    ' DIV 7 and 8 are combined into G0F120 to G0F122, parallel to the DIV 3 and 4
                    ' pairing above.
                    L_Sql = L_Sql & ",G0F120 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                               Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F121 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                                   Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F122 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                                   Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    ' DIV 6 lands in G0F126 to G0F128 even though it is listed after the DIV 7 and
                    ' 8 columns; the order of assignments in a SET list does not change the
                    ' result.
                    L_Sql = L_Sql & ",G0F126 =  " & Refer2("FC_01", "FC1_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F127 =  " & Refer2("FC_01", "FC1_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F128 =  " & Refer2("FC_01", "FC1_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")
                    ' The FC_02 block mirrors the FC_01 block column for column. FC2_101, FC2_102
                    ' and FC2_103 go into G0F083, G0F090 and G0F097 for DIV 1, and the pattern
                    ' continues through DIV 6 in G0F129 to G0F131.
                    L_Sql = L_Sql & ",G0F083 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F090 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F097 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 1 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F084 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F091 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F098 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 2 And 区分 = 0", "")
                    ' As in FC_01, DIV 3 and 4 are combined, here into G0F085, G0F092 and G0F099.
                    L_Sql = L_Sql & ",G0F085 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F092 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F099 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 3 And 区分 = 0", "") +
                                               Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 4 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F087 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F094 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F101 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 5 And 区分 = 0", "")
                    ' DIV 7 and 8 combine into G0F123 to G0F125, matching G0F120 to G0F122 on the
                    ' FC_01 side.
                    L_Sql = L_Sql & ",G0F123 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                               Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F124 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                                   Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F125 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 7 And 区分 = 0", "") +
                                                   Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 8 And 区分 = 0", "")
                    ' Every SET item after the first starts with a comma, so a new column must be
                    ' added as a line in the same comma-first form before the WHERE clause.
                    L_Sql = L_Sql & ",G0F129 =  " & Refer2("FC_02", "FC2_101", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F130 =  " & Refer2("FC_02", "FC2_102", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")
                    L_Sql = L_Sql & ",G0F131 =  " & Refer2("FC_02", "FC2_103", "TUKI = '" & TM_Tuki & "' And TCD = " & TM_Tcd & " And HCD = " & TM_Hcd & " And DIV = 6 And 区分 = 0", "")


                    ' Keying on PKSEQ limits each UPDATE to the one GETUF0 row just read, even
                    ' when several rows share the same TCD, HCD and TUKI.
                    L_Sql += (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")
                    ' Each statement runs immediately, one per row. If one fails, the loop stops,
                    ' and this method does not revert updates already run by earlier iterations.
                    db.ExecuteSql(L_Sql)
                End While

            End If
            ' Reached only after all rows have been processed without an exception.
            blnRtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers see which step failed and still have the full stack.
            Throw New Exception("GF_12更新2 " + ex.Message, ex)
        Finally
            ' Runs on success and failure alike to close the reader from ExecuteSql2; the Nothing
            ' check covers a failure before ExecuteSql2 returned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return blnRtn
    End Function
End Class
End Namespace
