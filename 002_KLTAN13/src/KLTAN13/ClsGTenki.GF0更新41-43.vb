' Recalculates derived total and difference columns of GETUF0 and its companion table GETUF04 for
' the single key held in the class fields gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ. Each of the two
' methods reads the joined rows through db.ExecuteSql2 and computes Decimal sums from the columns
' it read. It then writes them back with one pair of UPDATE statements per row via db.ExecuteSql.
' Neither method reads a column the other writes, so they can run in either order. Failures are
' rethrown with the method name prefixed, and the reader is disposed in every case.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports KLTAN13.ClsComFnc

Namespace KLTAN13
    Partial Public Class ClsGTenki
        'KLGT010

        Public Function GF0更新41() As Boolean
            ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
            ' returned one.
            Dim dr As OdbcDataReader = Nothing
            Dim stro As String
            ' This stays False only when an exception occurs, and every exception is rethrown, so
            ' callers see either True or an exception, never False.
            Dim retBool As Boolean = False

            ' The select returns the PKSEQ of both joined rows so the updates can target exactly
            ' those rows, plus every input column that the sums below read.
            Dim sql As String = "select "
            sql += " tb1.PKSEQ  as tb1_PKSEQ"
            sql += ",tb1.NENDO  as tb1_NENDO"
            sql += ",tb1.TUKI   as tb1_TUKI"
            sql += ",tb1.TCD    as tb1_TCD"
            sql += ",tb1.HCD    as tb1_HCD"
            sql += ",tb1.DIV    as tb1_DIV"
            sql += ",tb1.CHKKEY as tb1_CHKKEY"
            sql += ",tb1.G0F001 as tb1_G0F001"
            sql += ",tb1.G0F002 as tb1_G0F002"
            sql += ",tb1.G0F003 as tb1_G0F003"
            sql += ",tb1.G0F006 as tb1_G0F006"
            sql += ",tb1.G0F212 as tb1_G0F212"
            sql += ",tb1.G0F213 as tb1_G0F213"
            sql += ",tb1.G0F216 as tb1_G0F216"
            sql += ",tb1.G0F109 as tb1_G0F109"
            sql += ",tb1.G0F110 as tb1_G0F110"
            sql += ",tb1.G0F111 as tb1_G0F111"
            sql += ",tb1.G0F113 as tb1_G0F113"
            sql += ",tb1.G0F019 as tb1_G0F019"
            sql += ",tb1.G0F020 as tb1_G0F020"
            sql += ",tb1.G0F021 as tb1_G0F021"
            sql += ",tb1.G0F022 as tb1_G0F022"
            sql += ",tb1.G0F024 as tb1_G0F024"
            sql += ",tb1.G0F114 as tb1_G0F114"
            sql += ",tb1.G0F115 as tb1_G0F115"
            sql += ",tb1.G0F116 as tb1_G0F116"
            sql += ",tb1.G0F117 as tb1_G0F117"
            sql += ",tb1.G0F119 as tb1_G0F119"
            sql += ",tb4.PKSEQ  as tb4_PKSEQ"
            sql += ",tb4.G0F325 as tb4_G0F325"
            sql += ",tb4.G0F326 as tb4_G0F326"
            sql += ",tb4.G0F327 as tb4_G0F327"
            sql += ",tb4.G0F330 as tb4_G0F330"
            sql += ",tb4.G0F332 as tb4_G0F332"
            sql += ",tb4.G0F333 as tb4_G0F333"
            sql += ",tb4.G0F336 as tb4_G0F336"
            sql += ",tb4.G0F337 as tb4_G0F337"
            sql += ",tb4.G0F338 as tb4_G0F338"
            sql += ",tb4.G0F339 as tb4_G0F339"
            sql += ",tb4.G0F341 as tb4_G0F341"
            sql += ",tb4.G0F354 as tb4_G0F354"
            sql += ",tb4.G0F355 as tb4_G0F355"
            sql += ",tb4.G0F356 as tb4_G0F356"
            sql += ",tb4.G0F357 as tb4_G0F357"
            sql += ",tb4.G0F359 as tb4_G0F359"
            sql += ",tb4.G0F366 as tb4_G0F366"
            sql += ",tb4.G0F367 as tb4_G0F367"
            sql += ",tb4.G0F368 as tb4_G0F368"
            sql += ",tb4.G0F369 as tb4_G0F369"
            sql += ",tb4.G0F371 as tb4_G0F371"
            sql += " from GETUF0 as tb1"
            ' Because of the inner join, a GETUF0 row with no GETUF04 partner is not updated at
            ' all. If several GETUF04 rows match, the GETUF0 row appears once per partner and is
            ' rewritten with the same values each time.
            sql += " inner join GETUF04 as tb4 on tb1.TUKI = tb4.TUKI and tb1.TCD = tb4.TCD and tb1.HCD = tb4.HCD"
            ' TUKI is compared as a quoted string, while TCD and HCD are spliced in unquoted, so
            ' those two fields must render as plain numeric literals.
            sql += " where tb1.TUKI = '" & gﾈﾝｹﾞﾂ & "' and tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            Try
                dr = db.ExecuteSql2(sql)
                If dr.HasRows Then
                    While dr.Read()
                        ' Fields come back as Object and are converted by late binding. A NULL
                        ' arrives as DBNull, fails the conversion, and surfaces through the Catch
                        ' below.
                        Dim nendo As DateTime = dr("tb1_NENDO")
                        Dim tuki As DateTime = dr("tb1_TUKI")
                        Dim dcd As Decimal = dr("tb1_TCD")
                        Dim hcd As Decimal = dr("tb1_HCD")
                        ' This is a difference of three inputs: for example, G0F002 1000, G0F003
                        ' 200 and G0F006 50 give 750. It must be computed before g0f028, which
                        ' builds on this fresh value rather than on the stored G0F004.
                        Dim g0f004 As Decimal = dr("tb1_G0F002") - dr("tb1_G0F003") - dr("tb1_G0F006")
                        Dim g0f214 As Decimal = dr("tb1_G0F212") - dr("tb1_G0F213") - dr("tb1_G0F216")
                        Dim g0f025 As Decimal = dr("tb1_G0F001") + dr("tb1_G0F109") + dr("tb1_G0F019") + dr("tb1_G0F114") '本年度支出金（国）
                        ' Unlike the neighbouring totals, this one has only three terms; G0F002
                        ' also feeds g0f004, so changing it moves both results.
                        Dim g0f026 As Decimal = dr("tb1_G0F002") + dr("tb1_G0F020") + dr("tb1_G0F115") '本年度収入済額（国）
                        Dim g0f027 As Decimal = dr("tb1_G0F003") + dr("tb1_G0F110") + dr("tb1_G0F021") + dr("tb1_G0F116") '本年度未収額（国）
                        Dim g0f028 As Decimal = g0f004 + dr("tb1_G0F111") + dr("tb1_G0F022") + dr("tb1_G0F117") '本年度収入合計額（国）
                        Dim g0f030 As Decimal = dr("tb1_G0F006") + dr("tb1_G0F113") + dr("tb1_G0F024") + dr("tb1_G0F119") '本年度不納欠損額（国）
                        ' The same pattern applies to GETUF04: g0f328 feeds g0f375 further down,
                        ' so this line has to stay ahead of it.
                        Dim g0f328 As Decimal = dr("tb4_G0F326") - dr("tb4_G0F327") - dr("tb4_G0F330")
                        Dim g0f334 As Decimal = dr("tb4_G0F332") - dr("tb4_G0F333") - dr("tb4_G0F336")
                        Dim g0f372 As Decimal = dr("tb4_G0F325") + dr("tb4_G0F337") + dr("tb4_G0F354") + dr("tb4_G0F366") '本年度支出金
                        ' Like g0f026 above, this total takes three terms, and G0F326 also enters
                        ' g0f328, so it affects two written columns.
                        Dim g0f373 As Decimal = dr("tb4_G0F326") + dr("tb4_G0F355") + dr("tb4_G0F367") '本年度収入金
                        Dim g0f374 As Decimal = dr("tb4_G0F327") + dr("tb4_G0F338") + dr("tb4_G0F356") + dr("tb4_G0F368") '本年度未収額（事務費）
                        Dim g0f375 As Decimal = g0f328 + dr("tb4_G0F339") + dr("tb4_G0F357") + dr("tb4_G0F369") '本年度収入合計（事務費）
                        Dim g0f377 As Decimal = dr("tb4_G0F330") + dr("tb4_G0F341") + dr("tb4_G0F359") + dr("tb4_G0F371") '本年度不納欠損額（事務費）

                        stro = "update GETUF0 set"
                        ' Each Decimal is turned into SQL text by & using the current culture's
                        ' number format, so fractional values assume a period as the decimal
                        ' separator.
                        stro += " G0F004 = " & g0f004
                        stro += ",G0F214 = " & g0f214
                        stro += ",G0F025 = " & g0f025
                        stro += ",G0F026 = " & g0f026
                        stro += ",G0F027 = " & g0f027
                        stro += ",G0F028 = " & g0f028
                        stro += ",G0F030 = " & g0f030
                        ' Targeting by the PKSEQ read from the same row keeps the update on
                        ' exactly that row. The semicolon lets the GETUF04 update follow in the
                        ' same command text.
                        stro += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                        stro &= "update GETUF04 set"
                        stro += " G0F328 = " & g0f328
                        stro += ",G0F334 = " & g0f334
                        stro += ",G0F372 = " & g0f372
                        stro += ",G0F373 = " & g0f373
                        stro += ",G0F374 = " & g0f374
                        stro += ",G0F375 = " & g0f375
                        stro += ",G0F377 = " & g0f377
                        stro += " where PKSEQ = " & dr("tb4_PKSEQ") & ";"

                        ' This call is issued once per joined row while the select reader is still
                        ' open and positioned on that row.
                        db.ExecuteSql(stro)
                    End While
                End If
                ' This line is also reached when no rows matched, so an empty match still reports
                ' success.
                retBool = True
            Catch ex As Exception
                ' The original exception is kept as InnerException, and the prefix tells which of
                ' the two update routines failed.
                Throw New Exception("GF0更新41 " & ex.Message, ex)
            Finally
                ' dr stays Nothing when ExecuteSql2 itself throws, hence the check before Dispose.
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
            Return retBool
        End Function

        ''' <summary>
        ''' Recomputes subtotal and total columns of GETUF0 and GETUF04 for the same key and join as
        ''' GF0更新41. It follows the same read, compute and update-per-row flow, with the same error
        ''' and disposal handling.
        ''' </summary>
        Public Function GF0更新43() As Boolean
            Dim dr As OdbcDataReader = Nothing
            Dim stro As String
            Dim retBool As Boolean = False

            ' Input columns are listed in groups that mirror the sums below. Every value is
            ' fetched by its alias, so the order of this list has no effect on the results.
            Dim sql As String = "select "
            sql += " tb1.PKSEQ  as tb1_PKSEQ"
            sql += ",tb1.NENDO  as tb1_NENDO"
            sql += ",tb1.TUKI   as tb1_TUKI"
            sql += ",tb1.TCD    as tb1_TCD"
            sql += ",tb1.HCD    as tb1_HCD"
            sql += ",tb1.DIV    as tb1_DIV"
            sql += ",tb1.CHKKEY as tb1_CHKKEY"
            sql += ",tb1.G0F065 as tb1_G0F065"
            sql += ",tb1.G0F071 as tb1_G0F071"
            sql += ",tb1.G0F077 as tb1_G0F077"
            sql += ",tb1.G0F066 as tb1_G0F066"
            sql += ",tb1.G0F072 as tb1_G0F072"
            sql += ",tb1.G0F078 as tb1_G0F078"
            sql += ",tb1.G0F067 as tb1_G0F067"
            sql += ",tb1.G0F073 as tb1_G0F073"
            sql += ",tb1.G0F079 as tb1_G0F079"
            sql += ",tb1.G0F069 as tb1_G0F069"
            sql += ",tb1.G0F081 as tb1_G0F081"
            sql += ",tb1.G0F122 as tb1_G0F122"
            sql += ",tb1.G0F126 as tb1_G0F126"
            sql += ",tb1.G0F127 as tb1_G0F127"
            sql += ",tb1.G0F128 as tb1_G0F128"
            sql += ",tb1.G0F083 as tb1_G0F083"
            sql += ",tb1.G0F090 as tb1_G0F090"
            sql += ",tb1.G0F097 as tb1_G0F097"
            sql += ",tb1.G0F084 as tb1_G0F084"
            sql += ",tb1.G0F091 as tb1_G0F091"
            sql += ",tb1.G0F098 as tb1_G0F098"
            sql += ",tb1.G0F085 as tb1_G0F085"
            sql += ",tb1.G0F092 as tb1_G0F092"
            sql += ",tb1.G0F099 as tb1_G0F099"
            sql += ",tb1.G0F087 as tb1_G0F087"
            sql += ",tb1.G0F101 as tb1_G0F101"
            sql += ",tb1.G0F125 as tb1_G0F125"
            sql += ",tb1.G0F129 as tb1_G0F129"
            sql += ",tb1.G0F130 as tb1_G0F130"
            sql += ",tb1.G0F131 as tb1_G0F131"
            sql += ",tb4.PKSEQ  as tb4_PKSEQ"
            sql += ",tb4.G0F516 as tb4_G0F516"
            sql += ",tb4.G0F524 as tb4_G0F524"
            sql += ",tb4.G0F532 as tb4_G0F532"
            sql += ",tb4.G0F517 as tb4_G0F517"
            sql += ",tb4.G0F525 as tb4_G0F525"
            sql += ",tb4.G0F533 as tb4_G0F533"
            sql += ",tb4.G0F518 as tb4_G0F518"
            sql += ",tb4.G0F526 as tb4_G0F526"
            sql += ",tb4.G0F534 as tb4_G0F534"
            sql += ",tb4.G0F520 as tb4_G0F520"
            sql += ",tb4.G0F536 as tb4_G0F536"
            sql += ",tb4.G0F537 as tb4_G0F537"
            sql += ",tb4.G0F522 as tb4_G0F522"
            sql += ",tb4.G0F530 as tb4_G0F530"
            sql += ",tb4.G0F538 as tb4_G0F538"
            sql += " from GETUF0 as tb1"
            sql += " inner join GETUF04 as tb4 on tb1.TUKI = tb4.TUKI and tb1.TCD = tb4.TCD and tb1.HCD = tb4.HCD"
            sql += " where tb1.TUKI = '" & gﾈﾝｹﾞﾂ & "' and tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            Try
                dr = db.ExecuteSql2(sql)
                If dr.HasRows Then
                    While dr.Read()
                        Dim nendo As DateTime = dr("tb1_NENDO")
                        Dim tuki As DateTime = dr("tb1_TUKI")
                        Dim dcd As Decimal = dr("tb1_TCD")
                        Dim hcd As Decimal = dr("tb1_HCD")
                        ' This is a three-column subtotal: for example, G0F065 10, G0F066 20 and
                        ' G0F067 30 give 60. With G0F069 5 and G0F126 1, g0f070 below then becomes
                        ' 66.
                        Dim g0f068 As Decimal = dr("tb1_G0F065") + dr("tb1_G0F066") + dr("tb1_G0F067")
                        Dim g0f074 As Decimal = dr("tb1_G0F071") + dr("tb1_G0F072") + dr("tb1_G0F073")
                        Dim g0f080 As Decimal = dr("tb1_G0F077") + dr("tb1_G0F078") + dr("tb1_G0F079")
                        ' Totals build on the freshly computed subtotals, so each subtotal line
                        ' must come before the total that uses it. The number of extra terms
                        ' differs: two here, one for g0f076 and three for g0f082.
                        Dim g0f070 As Decimal = g0f068 + dr("tb1_G0F069") + dr("tb1_G0F126")
                        Dim g0f076 As Decimal = g0f074 + dr("tb1_G0F127")
                        Dim g0f082 As Decimal = g0f080 + dr("tb1_G0F081") + dr("tb1_G0F122") + dr("tb1_G0F128")
                        Dim g0f086 As Decimal = dr("tb1_G0F083") + dr("tb1_G0F084") + dr("tb1_G0F085")
                        Dim g0f093 As Decimal = dr("tb1_G0F090") + dr("tb1_G0F091") + dr("tb1_G0F092")
                        Dim g0f100 As Decimal = dr("tb1_G0F097") + dr("tb1_G0F098") + dr("tb1_G0F099")
                        ' The second block repeats the pattern: g0f086, g0f093 and g0f100 are
                        ' three-column subtotals, and g0f088, g0f095 and g0f102 extend them with
                        ' two, one and three extra columns.
                        Dim g0f088 As Decimal = g0f086 + dr("tb1_G0F087") + dr("tb1_G0F129")
                        Dim g0f095 As Decimal = g0f093 + dr("tb1_G0F130")
                        Dim g0f102 As Decimal = g0f100 + dr("tb1_G0F101") + dr("tb1_G0F125") + dr("tb1_G0F131")
                        ' The GETUF04 block follows the same shape, with g0f523, g0f531 and g0f539
                        ' adding two, one and three columns to their subtotals.
                        Dim g0f519 As Decimal = dr("tb4_G0F516") + dr("tb4_G0F517") + dr("tb4_G0F518")
                        Dim g0f527 As Decimal = dr("tb4_G0F524") + dr("tb4_G0F525") + dr("tb4_G0F526")
                        Dim g0f535 As Decimal = dr("tb4_G0F532") + dr("tb4_G0F533") + dr("tb4_G0F534")
                        Dim g0f523 As Decimal = g0f519 + dr("tb4_G0F520") + dr("tb4_G0F522")
                        Dim g0f531 As Decimal = g0f527 + dr("tb4_G0F530")
                        Dim g0f539 As Decimal = g0f535 + dr("tb4_G0F536") + dr("tb4_G0F537") + dr("tb4_G0F538")

                        ' The SET order need not match the computation order, since all values are
                        ' already fixed in locals; only the order of the calculations above
                        ' matters.
                        stro = "update GETUF0 set"
                        stro += " G0F068 = " & g0f068
                        stro += ",G0F074 = " & g0f074
                        stro += ",G0F080 = " & g0f080
                        stro += ",G0F070 = " & g0f070
                        stro += ",G0F076 = " & g0f076
                        stro += ",G0F082 = " & g0f082
                        stro += ",G0F086 = " & g0f086
                        stro += ",G0F093 = " & g0f093
                        stro += ",G0F100 = " & g0f100
                        stro += ",G0F088 = " & g0f088
                        stro += ",G0F095 = " & g0f095
                        stro += ",G0F102 = " & g0f102
                        stro += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                        stro &= "update GETUF04 set"
                        stro += " G0F519 = " & g0f519
                        stro += ",G0F527 = " & g0f527
                        stro += ",G0F535 = " & g0f535
                        stro += ",G0F523 = " & g0f523
                        stro += ",G0F531 = " & g0f531
                        stro += ",G0F539 = " & g0f539
                        stro += " where PKSEQ = " & dr("tb4_PKSEQ") & ";"

                        ' Both updates for this joined row go out in one call while the select
                        ' reader remains open.
                        db.ExecuteSql(stro)
                    End While
                End If
                ' True is returned even when the key matched no rows.
                retBool = True
            Catch ex As Exception
                Throw New Exception("GF0更新43 " & ex.Message, ex)
            Finally
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try
            Return retBool
        End Function

    End Class
End Namespace
