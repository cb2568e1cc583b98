' Recomputes the stored figures of each 別表N row that matches gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ
' and a caller-chosen 区分, one row at a time. For each matching row it fetches source values
' through Refer2 from N02_01, N03_01, N04_01, N01_01 and N01_05. Each lookup is keyed by the row's
' own TCD, HCD and TUKI, plus a DIV value and the same 区分. It writes them back with one UPDATE per
' row, together with four totals and three text columns copied from the previous month through
' Refer. The g-prefixed values and the class's db object must be ready before the call, since they
' choose the rows and run every statement.
Option Explicit On
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class ClsKousing
    ''' <summary>
    ''' Returns True once every matching row has been rewritten, including when no row matches. Any
    ''' failure is rethrown rather than reported as False. gikbn1 does two jobs: it is the 区分 filter
    ''' for the rows updated, and it is the switch that decides which source blocks are looked up
    ''' and which are forced to zero.
    ''' </summary>
    Public Function 別N転記4(gikbn1 As Integer) As Boolean
        ' Declared outside the Try and set to Nothing so the Finally block can test it and dispose
        ' it even when ExecuteSql2 throws before assigning it.
        Dim OdbcReader As OdbcDataReader = Nothing
        ' Stays False until the whole loop has finished; it becomes True only on the last line of
        ' the Try block.
        Dim flg As Boolean = False
        Dim SQL As String

        ' The loop below reads PKSEQ, TUKI, TCD and HCD back through their tb1_ aliases, so those
        ' aliases must stay in step with the Item names used there.
        SQL = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N_2 as tb1_N_2"
        SQL &= ",tb1.N_3 as tb1_N_3"
        SQL &= ",tb1.N_4 as tb1_N_4"
        SQL &= ",tb1.N_5 as tb1_N_5"
        SQL &= ",tb1.N_12 as tb1_N_12"
        SQL &= ",tb1.N_13 as tb1_N_13"
        SQL &= ",tb1.N_14 as tb1_N_14"
        SQL &= ",tb1.N_15 as tb1_N_15"
        SQL &= ",tb1.N_22 as tb1_N_22"
        SQL &= ",tb1.N_23 as tb1_N_23"
        SQL &= ",tb1.N_24 as tb1_N_24"
        SQL &= ",tb1.N_25 as tb1_N_25"
        SQL &= ",tb1.N_32 as tb1_N_32"
        SQL &= ",tb1.N_33 as tb1_N_33"
        SQL &= ",tb1.N_34 as tb1_N_34"
        SQL &= ",tb1.N_35 as tb1_N_35"
        SQL &= ",tb1.N_42 as tb1_N_42"
        SQL &= ",tb1.N_43 as tb1_N_43"
        SQL &= ",tb1.N_44 as tb1_N_44"
        SQL &= ",tb1.N_45 as tb1_N_45"
        SQL &= ",tb1.N_102 as tb1_N_102"
        SQL &= ",tb1.N_103 as tb1_N_103"
        SQL &= ",tb1.N_104 as tb1_N_104"
        SQL &= ",tb1.N_105 as tb1_N_105"
        SQL &= ",tb1.N_52 as tb1_N_52"
        SQL &= ",tb1.N_53 as tb1_N_53"
        SQL &= ",tb1.N_54 as tb1_N_54"
        SQL &= ",tb1.N_55 as tb1_N_55"
        SQL &= ",tb1.N_62 as tb1_N_62"
        SQL &= ",tb1.N_63 as tb1_N_63"
        SQL &= ",tb1.N_64 as tb1_N_64"
        SQL &= ",tb1.N_65 as tb1_N_65"
        SQL &= ",tb1.N_41A as tb1_N_41A"
        SQL &= ",tb1.N_42A as tb1_N_42A"
        SQL &= ",tb1.N_43A as tb1_N_43A"
        SQL &= ",tb1.N_44A as tb1_N_44A"
        SQL &= ",tb1.N_45A as tb1_N_45A"
        SQL &= ",tb1.N_46A as tb1_N_46A"
        SQL &= ",tb1.N_47A as tb1_N_47A"
        SQL &= ",tb1.N_48A as tb1_N_48A"
        SQL &= ",tb1.N_82 as tb1_N_82"
        SQL &= ",tb1.N_83 as tb1_N_83"
        SQL &= ",tb1.N_84 as tb1_N_84"
        SQL &= ",tb1.N_85 as tb1_N_85"
        SQL &= ",tb1.N_91A as tb1_N_91A"
        SQL &= ",tb1.N_92A as tb1_N_92A"
        SQL &= ",tb1.N_93A as tb1_N_93A"
        SQL &= ",tb1.N_94A as tb1_N_94A"
        SQL &= ",tb1.N_901 as tb1_N_901"
        SQL &= ",tb1.N_902 as tb1_N_902"
        SQL &= ",tb1.N_903 as tb1_N_903"
        SQL &= " from 別表N as tb1"
        ' The filter values are concatenated straight into the SQL text. The two numbers and
        ' gikbn1 become bare literals, and gﾈﾝｹﾞﾂ goes inside single quotes in its default string
        ' form. For example, gikbn1 = 4 ends the clause with "tb1.区分 = 4".
        SQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
             "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
             "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & _
             "   and   tb1.区分 =  " & gikbn1.ToString
        Try
            ' The reader returned here stays open for the whole loop while the per-row UPDATEs run
            ' through db.ExecuteSql. It is released only in the Finally block.
            OdbcReader = db.ExecuteSql2(SQL)

            ' With no matching rows nothing is written, and the method still returns True.
            If OdbcReader.HasRows() = True Then

                ' These hold the current row's keys, which are reused in every lookup condition
                ' for that row. Each row is therefore matched against its own stored TUKI, TCD and
                ' HCD rather than the g-prefixed filters. Being a Date, strTUKI is concatenated in
                ' its default Date-to-String form.
                Dim strTUKI As Date
                Dim strTCD As Decimal
                Dim strHCD As Decimal


                ' Each pass handles one 別表N row: up to forty lookups, followed by a single UPDATE
                ' addressed by that row's PKSEQ.
                While OdbcReader.Read

                    ' Item returns Object, and these assignments rely on implicit conversion to
                    ' Date and Decimal. A DBNull in any of the three columns makes the conversion
                    ' throw, and that ends in the Catch below.
                    strTUKI = OdbcReader.Item("tb1_TUKI")
                    strTCD = OdbcReader.Item("tb1_TCD")
                    strHCD = OdbcReader.Item("tb1_HCD")


                    ' N02_01 with DIV = 1 is read only when gikbn1 is 0; for any other 区分 these
                    ' columns become 0. VB's If operator evaluates only the chosen branch, so no
                    ' lookup runs in the zero case. NN2_192 to NN2_194 feed N_2 to N_4. In these
                    ' conditions 区分 is written inside quotes, unlike the outer SELECT.
                    Dim tb1_N_2 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_3 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_4 As Decimal = If(gikbn1 = 0, Refer2("N02_01", "NN2_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    ' N_5 has no source column and is zero for every 区分, so it adds nothing to the
                    ' N_94A total.
                    Dim tb1_N_5 As Decimal
                    tb1_N_5 = 0

                    ' N02_01 with DIV = 2 is read for every 区分, with NN2_192 to NN2_195 mapping in
                    ' order to N_12 to N_15. Every block keeps the same suffix order (192, 193,
                    ' 194, 195), and the four totals depend on that order.
                    Dim tb1_N_12 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_13 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_14 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_15 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' Same N02_01 columns with DIV = 3, feeding N_22 to N_25 for every 区分.
                    Dim tb1_N_22 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_23 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_24 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_25 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' Same N02_01 columns with DIV = 4, feeding N_32 to N_35. DIV 1 to 4 of N02_01
                    ' thus fill the N columns in steps of ten, from N_2 up to N_35.
                    Dim tb1_N_32 As Decimal = Refer2("N02_01", "NN2_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_33 As Decimal = Refer2("N02_01", "NN2_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                    & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_34 As Decimal = Refer2("N02_01", "NN2_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_35 As Decimal = Refer2("N02_01", "NN2_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' N03_01 with DIV = 1 is read for every 区分, with NN3_192 to NN3_195 feeding
                    ' N_42 to N_45.
                    Dim tb1_N_42 As Decimal = Refer2("N03_01", "NN3_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                      & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_43 As Decimal = Refer2("N03_01", "NN3_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                     & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_44 As Decimal = Refer2("N03_01", "NN3_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                      & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_45 As Decimal = Refer2("N03_01", "NN3_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                    & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' N03_01 with DIV = 2 lands in N_102 to N_105 rather than the next group of
                    ' ten, and is read for every 区分.
                    Dim tb1_N_102 As Decimal = Refer2("N03_01", "NN3_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_103 As Decimal = Refer2("N03_01", "NN3_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_104 As Decimal = Refer2("N03_01", "NN3_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_105 As Decimal = Refer2("N03_01", "NN3_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 2" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' N03_01 with DIV = 3 is read only when gikbn1 is 0 or 4; otherwise N_52 to
                    ' N_55 are 0 and N03_01 is not queried for them. Or evaluates both
                    ' comparisons, which only compare numbers. Example: gikbn1 = 2 gives zeros
                    ' here, while gikbn1 = 4 performs the four lookups.
                    Dim tb1_N_52 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_53 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_54 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_55 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N03_01", "NN3_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    ' N04_01 with DIV = 1 follows the same 0-or-4 rule and feeds N_62 to N_65 from
                    ' NN4_192 to NN4_195.
                    Dim tb1_N_62 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_63 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_64 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_65 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Refer2("N04_01", "NN4_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 1" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    ' N01_01 with DIV = 3 is read only when gikbn1 is 0, and feeds N_41A to N_44A
                    ' from NN1_192 to NN1_195.
                    Dim tb1_N_41A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_42A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_43A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_44A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 3" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)


                    ' N01_01 with DIV = 4 is also limited to gikbn1 = 0. Its suffixes restart at
                    ' 192, so N_45A pairs with N_41A in the first total instead of continuing the
                    ' N_41A to N_44A run.
                    Dim tb1_N_45A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_192", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_46A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_193", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_47A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_194", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    Dim tb1_N_48A As Decimal = If(gikbn1 = 0, Refer2("N01_01", "NN1_195", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                        & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And DIV = 4" _
                                                                        & " And 区分 = '" & gikbn1 & "'", ""), 0)

                    ' The N01_05 lookups carry no DIV condition, only TCD, HCD, TUKI and 区分. They
                    ' read NN1_502 to NN1_505 into N_82 to N_85 for every 区分.
                    Dim tb1_N_82 As Decimal = Refer2("N01_05", "NN1_502", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_83 As Decimal = Refer2("N01_05", "NN1_503", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_84 As Decimal = Refer2("N01_05", "NN1_504", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    Dim tb1_N_85 As Decimal = Refer2("N01_05", "NN1_505", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                            & " And TUKI = '" & strTUKI & "'" _
                                                                        & " And 区分 = '" & gikbn1 & "'", "")

                    ' The statement is plain concatenated text, so each Decimal is written in its
                    ' default string form.
                    Dim SQLupd As String
                    ' The SET list follows the order of the lookups above. The four totals and the
                    ' three text columns are appended after N_85.
                    SQLupd = "UPDATE 別表N SET "
                    SQLupd &= " N_2 =  " & tb1_N_2
                    SQLupd &= ",N_3 =  " & tb1_N_3
                    SQLupd &= ",N_4 =  " & tb1_N_4
                    SQLupd &= ",N_5 =  " & tb1_N_5
                    SQLupd &= ",N_12 =  " & tb1_N_12
                    SQLupd &= ",N_13 =  " & tb1_N_13
                    SQLupd &= ",N_14 =  " & tb1_N_14
                    SQLupd &= ",N_15 =  " & tb1_N_15
                    SQLupd &= ",N_22 =  " & tb1_N_22
                    SQLupd &= ",N_23 =  " & tb1_N_23
                    SQLupd &= ",N_24 =  " & tb1_N_24
                    SQLupd &= ",N_25 =  " & tb1_N_25
                    SQLupd &= ",N_32 =  " & tb1_N_32
                    SQLupd &= ",N_33 =  " & tb1_N_33
                    SQLupd &= ",N_34 =  " & tb1_N_34
                    SQLupd &= ",N_35 =  " & tb1_N_35
                    SQLupd &= ",N_42 =  " & tb1_N_42
                    SQLupd &= ",N_43 =  " & tb1_N_43
                    SQLupd &= ",N_44 =  " & tb1_N_44
                    SQLupd &= ",N_45 =  " & tb1_N_45
                    SQLupd &= ",N_102 =  " & tb1_N_102
                    SQLupd &= ",N_103 =  " & tb1_N_103
                    SQLupd &= ",N_104 =  " & tb1_N_104
                    SQLupd &= ",N_105 =  " & tb1_N_105
                    SQLupd &= ",N_52 =  " & tb1_N_52
                    SQLupd &= ",N_53 =  " & tb1_N_53
                    SQLupd &= ",N_54 =  " & tb1_N_54
                    SQLupd &= ",N_55 =  " & tb1_N_55
                    SQLupd &= ",N_62 =  " & tb1_N_62
                    SQLupd &= ",N_63 =  " & tb1_N_63
                    SQLupd &= ",N_64 =  " & tb1_N_64
                    SQLupd &= ",N_65 =  " & tb1_N_65
                    SQLupd &= ",N_41A =  " & tb1_N_41A
                    SQLupd &= ",N_42A =  " & tb1_N_42A
                    SQLupd &= ",N_43A =  " & tb1_N_43A
                    SQLupd &= ",N_44A =  " & tb1_N_44A
                    SQLupd &= ",N_45A =  " & tb1_N_45A
                    SQLupd &= ",N_46A =  " & tb1_N_46A
                    SQLupd &= ",N_47A =  " & tb1_N_47A
                    SQLupd &= ",N_48A =  " & tb1_N_48A
                    SQLupd &= ",N_82 =  " & tb1_N_82
                    SQLupd &= ",N_83 =  " & tb1_N_83
                    SQLupd &= ",N_84 =  " & tb1_N_84
                    SQLupd &= ",N_85 =  " & tb1_N_85

                    '計算
                    SQLupd &= ",N_91A =  " & tb1_N_2 + tb1_N_12 + tb1_N_22 + tb1_N_32 + tb1_N_42 + tb1_N_102 + tb1_N_52 + tb1_N_62 + tb1_N_41A + tb1_N_45A + tb1_N_82
                    ' N_91A above and N_92A to N_94A each sum the eleven values sharing one source
                    ' position: N_91A takes every ..._192 value plus NN1_502, N_92A the 193/503
                    ' values, and so on. Because + binds tighter than &, each sum is computed as a
                    ' Decimal before it is appended. Example with gikbn1 = 4: N_2, N_41A and N_45A
                    ' are 0, so N_91A adds N_12, N_22, N_32, N_42, N_102, N_52, N_62 and N_82. If
                    ' those are 5, 0, 3, 10, 2, 1, 4 and 6, the value written is 31.
                    SQLupd &= ",N_92A =  " & tb1_N_3 + tb1_N_13 + tb1_N_23 + tb1_N_33 + tb1_N_43 + tb1_N_103 + tb1_N_53 + tb1_N_63 + tb1_N_42A + tb1_N_46A + tb1_N_83
                    SQLupd &= ",N_93A =  " & tb1_N_4 + tb1_N_14 + tb1_N_24 + tb1_N_34 + tb1_N_44 + tb1_N_104 + tb1_N_54 + tb1_N_64 + tb1_N_43A + tb1_N_47A + tb1_N_84
                    SQLupd &= ",N_94A =  " & tb1_N_5 + tb1_N_15 + tb1_N_25 + tb1_N_35 + tb1_N_45 + tb1_N_105 + tb1_N_55 + tb1_N_65 + tb1_N_44A + tb1_N_48A + tb1_N_85


                    ' The three note columns are copied from the previous month's 別表N row for the
                    ' same prefecture, insurer and 区分. When the processing month is June they are set
                    ' to empty text instead. In the "yyyyMMdd" form, characters 4 and 5 are the
                    ' month digits, so "06" means June whatever the year or day. DateAdd with "m"
                    ' and -1 steps back one calendar month and clamps the day to the end of a
                    ' shorter month.
                    SQLupd &= ",N_901 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_901", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                       & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' N_902 and N_903 follow the same rule as N_901. Each makes its own Refer call
                    ' against the same previous-month row, and each is reset to empty text when
                    ' gﾈﾝｹﾞﾂ falls in June.
                    SQLupd &= ",N_902 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_902", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                       & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    SQLupd &= ",N_903 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表N", "N_903", "TCD = " & strTCD & " And HCD = " & strHCD _
                                                                       & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' The UPDATE targets the row just read through its PKSEQ. None of the lookup
                    ' conditions involve PKSEQ, so rows sharing TCD, HCD, TUKI and 区分 receive
                    ' identical values. The trailing semicolon is part of the text passed to
                    ' ExecuteSql.
                    SQLupd += " where PKSEQ = " & OdbcReader.Item("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as its values are computed. No transaction is
                    ' opened in this method, so rows already updated stay as written if a later
                    ' row throws.
                    db.ExecuteSql(SQLupd)

                End While
            End If

            ' Reached only when the SELECT, every lookup and every UPDATE completed without an
            ' exception.
            flg = True
        Catch ex As Exception
            ' Any failure, whether in the SELECT, a lookup, a conversion or an UPDATE, is rethrown
            ' with the method name prefixed to its message. The original exception is kept as
            ' InnerException, so callers can trace where the error came from.
            Throw New Exception("別N転記4 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure to release the reader from ExecuteSql2. The Nothing
            ' check covers a failure that happens before the reader was assigned.
            If OdbcReader IsNot Nothing Then
                OdbcReader.Dispose()
            End If
        End Try
        ' The Catch block always throws, so whenever this line is reached it returns True.
        Return flg
    End Function

End Class
End Namespace
