Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsGTenki

#Region "外部処理"

    '四半期ﾃﾞｰﾀ合計
    Public Function GC0更新43() As Boolean
        ' The reader is declared before the Try so that the Finally block can dispose it. It stays
        ' Nothing if the query call throws before returning.
        Dim dr As OdbcDataReader = Nothing
        ' Result flag. It starts False and becomes True only after every joined row has been read
        ' and its updates sent.
        Dim flgSeigyo As Boolean = False
        Dim strSQL As String = ""
        Dim sql As String
        ' Builds one SELECT that pulls the input columns and PKSEQ from five tables for a single
        ' month and key. Each column is aliased with its table prefix (tb1_ to tb5_) so that
        ' same-named columns, such as PKSEQ, stay distinct in the reader.
        strSQL = "select "
        strSQL += " tb1.PKSEQ  as tb1_PKSEQ"
        strSQL += ",tb1.NENDO  as tb1_NENDO"
        strSQL += ",tb1.TUKI   as tb1_TUKI"
        strSQL += ",tb1.TCD    as tb1_TCD"
        strSQL += ",tb1.HCD    as tb1_HCD"
        strSQL += ",tb1.DIV    as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' These are the tb1 inputs. G0C075 to G0C083 are nine columns read as three sets of three,
        ' plus the extra addends G0C087, G0C089 and G0C109 to G0C112. The totals written back
        ' (G0C084 to G0C086 and G0C090 to G0C092) are not selected, so running this again on
        ' unchanged inputs gives the same totals.
        strSQL += ",tb1.G0C075 as tb1_G0C075"
        strSQL += ",tb1.G0C076 as tb1_G0C076"
        strSQL += ",tb1.G0C077 as tb1_G0C077"
        strSQL += ",tb1.G0C078 as tb1_G0C078"
        strSQL += ",tb1.G0C079 as tb1_G0C079"
        strSQL += ",tb1.G0C080 as tb1_G0C080"
        strSQL += ",tb1.G0C081 as tb1_G0C081"
        strSQL += ",tb1.G0C082 as tb1_G0C082"
        strSQL += ",tb1.G0C083 as tb1_G0C083"
        strSQL += ",tb1.G0C087 as tb1_G0C087"
        strSQL += ",tb1.G0C089 as tb1_G0C089"
        strSQL += ",tb1.G0C109 as tb1_G0C109"
        strSQL += ",tb1.G0C110 as tb1_G0C110"
        strSQL += ",tb1.G0C111 as tb1_G0C111"
        strSQL += ",tb1.G0C112 as tb1_G0C112"
        ' The tb2 PKSEQ is selected so that the GETUC02 update can target the exact joined row.
        ' The input columns repeat the tb1 pattern: nine interleaved columns and then the extra
        ' addends.
        strSQL += ",tb2.PKSEQ  as tb2_PKSEQ"
        strSQL += ",tb2.G0C438 as tb2_G0C438"
        strSQL += ",tb2.G0C439 as tb2_G0C439"
        strSQL += ",tb2.G0C440 as tb2_G0C440"
        strSQL += ",tb2.G0C441 as tb2_G0C441"
        strSQL += ",tb2.G0C442 as tb2_G0C442"
        strSQL += ",tb2.G0C443 as tb2_G0C443"
        strSQL += ",tb2.G0C444 as tb2_G0C444"
        strSQL += ",tb2.G0C445 as tb2_G0C445"
        strSQL += ",tb2.G0C446 as tb2_G0C446"
        strSQL += ",tb2.G0C450 as tb2_G0C450"
        strSQL += ",tb2.G0C452 as tb2_G0C452"
        strSQL += ",tb2.G0C455 as tb2_G0C455"
        strSQL += ",tb2.G0C456 as tb2_G0C456"
        strSQL += ",tb2.G0C457 as tb2_G0C457"
        strSQL += ",tb2.G0C458 as tb2_G0C458"
        ' The tb3 inputs follow the same layout, with nine interleaved columns (G0C462 to G0C470)
        ' and then the extra addends.
        strSQL += ",tb3.PKSEQ  as tb3_PKSEQ"
        strSQL += ",tb3.G0C462 as tb3_G0C462"
        strSQL += ",tb3.G0C463 as tb3_G0C463"
        strSQL += ",tb3.G0C464 as tb3_G0C464"
        strSQL += ",tb3.G0C465 as tb3_G0C465"
        strSQL += ",tb3.G0C466 as tb3_G0C466"
        strSQL += ",tb3.G0C467 as tb3_G0C467"
        strSQL += ",tb3.G0C468 as tb3_G0C468"
        strSQL += ",tb3.G0C469 as tb3_G0C469"
        strSQL += ",tb3.G0C470 as tb3_G0C470"
        strSQL += ",tb3.G0C474 as tb3_G0C474"
        strSQL += ",tb3.G0C476 as tb3_G0C476"
        strSQL += ",tb3.G0C479 as tb3_G0C479"
        strSQL += ",tb3.G0C480 as tb3_G0C480"
        strSQL += ",tb3.G0C481 as tb3_G0C481"
        strSQL += ",tb3.G0C482 as tb3_G0C482"
        ' The tb4 inputs follow the same layout, with G0C486 to G0C494 and then the extra addends.
        strSQL += ",tb4.PKSEQ  as tb4_PKSEQ"
        strSQL += ",tb4.G0C486 as tb4_G0C486"
        strSQL += ",tb4.G0C487 as tb4_G0C487"
        strSQL += ",tb4.G0C488 as tb4_G0C488"
        strSQL += ",tb4.G0C489 as tb4_G0C489"
        strSQL += ",tb4.G0C490 as tb4_G0C490"
        strSQL += ",tb4.G0C491 as tb4_G0C491"
        strSQL += ",tb4.G0C492 as tb4_G0C492"
        strSQL += ",tb4.G0C493 as tb4_G0C493"
        strSQL += ",tb4.G0C494 as tb4_G0C494"
        strSQL += ",tb4.G0C498 as tb4_G0C498"
        strSQL += ",tb4.G0C500 as tb4_G0C500"
        strSQL += ",tb4.G0C503 as tb4_G0C503"
        strSQL += ",tb4.G0C504 as tb4_G0C504"
        strSQL += ",tb4.G0C505 as tb4_G0C505"
        strSQL += ",tb4.G0C506 as tb4_G0C506"
        ' The tb5 inputs follow the same layout, with G0C603 to G0C611 and then the extra addends.
        strSQL += ",tb5.PKSEQ  as tb5_PKSEQ"
        strSQL += ",tb5.G0C603 as tb5_G0C603"
        strSQL += ",tb5.G0C604 as tb5_G0C604"
        strSQL += ",tb5.G0C605 as tb5_G0C605"
        strSQL += ",tb5.G0C606 as tb5_G0C606"
        strSQL += ",tb5.G0C607 as tb5_G0C607"
        strSQL += ",tb5.G0C608 as tb5_G0C608"
        strSQL += ",tb5.G0C609 as tb5_G0C609"
        strSQL += ",tb5.G0C610 as tb5_G0C610"
        strSQL += ",tb5.G0C611 as tb5_G0C611"
        strSQL += ",tb5.G0C615 as tb5_G0C615"
        strSQL += ",tb5.G0C617 as tb5_G0C617"
        strSQL += ",tb5.G0C620 as tb5_G0C620"
        strSQL += ",tb5.G0C621 as tb5_G0C621"
        strSQL += ",tb5.G0C622 as tb5_G0C622"
        strSQL += ",tb5.G0C623 as tb5_G0C623"
        ' The inner joins on TUKI, TCD and HCD mean a month missing from any one of the five
        ' tables returns no row. Nothing is then updated, and the function still returns True.
        strSQL += " from GETUC0 as tb1"
        strSQL += " inner join GETUC02 as tb2 on tb1.TUKI = tb2.TUKI and tb1.TCD = tb2.TCD and tb1.HCD = tb2.HCD"
        strSQL += " inner join GETUC03 as tb3 on tb1.TUKI = tb3.TUKI and tb1.TCD = tb3.TCD and tb1.HCD = tb3.HCD"
        strSQL += " inner join GETUC04 as tb4 on tb1.TUKI = tb4.TUKI and tb1.TCD = tb4.TCD and tb1.HCD = tb4.HCD"
        strSQL += " inner join GETUC05 as tb5 on tb1.TUKI = tb5.TUKI and tb1.TCD = tb5.TCD and tb1.HCD = tb5.HCD"
        ' The month value is wrapped in quotes as a literal, while the two codes are placed
        ' unquoted as numbers. The filter is applied to tb1, and the join conditions carry it to
        ' the other four tables.
        strSQL += " where tb1.TUKI = '" & gﾈﾝｹﾞﾂ & "' and tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        Try
            ' The reader is kept open while the loop sends updates through db.ExecuteSql. The
            ' select therefore has to finish, row by row, alongside those writes.
            dr = db.ExecuteSql2(strSQL)
            '更新処理
            If dr.HasRows = True Then
                ' There is one pass per joined row. If a table holds several rows for the same
                ' key, the join yields every combination and each of those rows is recomputed.
                While dr.Read
                    ' These four values are converted from the reader on assignment.
                    Dim W_NENDO As Date = dr("tb1_NENDO")
                    Dim W_TUKI As Date = dr("tb1_TUKI")
                    Dim W_TCD As Decimal = dr("tb1_TCD")
                    Dim W_HCD As Decimal = dr("tb1_HCD")
                    '集計処理
                    Dim tmp0 As Decimal = dr("tb1_G0C075") + dr("tb1_G0C078") + dr("tb1_G0C081")
                    Dim tmp1 As Decimal = dr("tb1_G0C076") + dr("tb1_G0C079") + dr("tb1_G0C082")
                    Dim tmp2 As Decimal = dr("tb1_G0C077") + dr("tb1_G0C080") + dr("tb1_G0C083")
                    ' tmp3 to tmp5 build on tmp0 to tmp2, so those must be computed first. The
                    ' same order applies in each later block of six.
                    Dim tmp3 As Decimal = tmp0 + dr("tb1_G0C087") + dr("tb1_G0C110")
                    ' The extra addends differ by position. With tmp0 = 60, and G0C087 = 5 and
                    ' G0C110 = 7, tmp3 is 72. tmp4 adds only G0C111. tmp5 adds three columns.
                    Dim tmp4 As Decimal = tmp1 + dr("tb1_G0C111")
                    Dim tmp5 As Decimal = tmp2 + dr("tb1_G0C089") + dr("tb1_G0C109") + dr("tb1_G0C112")

                    '数量計
                    Dim cnt0 As Decimal = dr("tb2_G0C438") + dr("tb2_G0C441") + dr("tb2_G0C444")
                    Dim cnt1 As Decimal = dr("tb2_G0C439") + dr("tb2_G0C442") + dr("tb2_G0C445")
                    Dim cnt2 As Decimal = dr("tb2_G0C440") + dr("tb2_G0C443") + dr("tb2_G0C446")
                    Dim cnt3 As Decimal = cnt0 + dr("tb2_G0C450") + dr("tb2_G0C456")
                    Dim cnt4 As Decimal = cnt1 + dr("tb2_G0C457")
                    Dim cnt5 As Decimal = cnt2 + dr("tb2_G0C452") + dr("tb2_G0C455") + dr("tb2_G0C458")
                    '四半期(計)
                    Dim cnt6 As Decimal = dr("tb3_G0C462") + dr("tb3_G0C465") + dr("tb3_G0C468")
                    Dim cnt7 As Decimal = dr("tb3_G0C463") + dr("tb3_G0C466") + dr("tb3_G0C469")
                    Dim cnt8 As Decimal = dr("tb3_G0C464") + dr("tb3_G0C467") + dr("tb3_G0C470")
                    Dim cnt9 As Decimal = cnt6 + dr("tb3_G0C474") + dr("tb3_G0C480")
                    Dim cnt10 As Decimal = cnt7 + dr("tb3_G0C481")
                    Dim cnt11 As Decimal = cnt8 + dr("tb3_G0C476") + dr("tb3_G0C479") + dr("tb3_G0C482")
                    '四半期(数量)
                    Dim cnt12 As Decimal = dr("tb4_G0C486") + dr("tb4_G0C489") + dr("tb4_G0C492")
                    Dim cnt13 As Decimal = dr("tb4_G0C487") + dr("tb4_G0C490") + dr("tb4_G0C493")
                    Dim cnt14 As Decimal = dr("tb4_G0C488") + dr("tb4_G0C491") + dr("tb4_G0C494")
                    Dim cnt15 As Decimal = cnt12 + dr("tb4_G0C498") + dr("tb4_G0C504")
                    Dim cnt16 As Decimal = cnt13 + dr("tb4_G0C505")
                    Dim cnt17 As Decimal = cnt14 + dr("tb4_G0C500") + dr("tb4_G0C503") + dr("tb4_G0C506")
                    '月別(計)
                    Dim cnt18 As Decimal = dr("tb5_G0C603") + dr("tb5_G0C606") + dr("tb5_G0C609")
                    Dim cnt19 As Decimal = dr("tb5_G0C604") + dr("tb5_G0C607") + dr("tb5_G0C610")
                    Dim cnt20 As Decimal = dr("tb5_G0C605") + dr("tb5_G0C608") + dr("tb5_G0C611")
                    Dim cnt21 As Decimal = cnt18 + dr("tb5_G0C615") + dr("tb5_G0C621")
                    Dim cnt22 As Decimal = cnt19 + dr("tb5_G0C622")
                    Dim cnt23 As Decimal = cnt20 + dr("tb5_G0C617") + dr("tb5_G0C620") + dr("tb5_G0C623")

                    ''''更新処理'''''''
                    sql = "update GETUC0 set"
                    sql += " G0C084 = " & tmp0
                    sql += ",G0C085 = " & tmp1
                    sql += ",G0C086 = " & tmp2
                    sql += ",G0C090 = " & tmp3
                    sql += ",G0C091 = " & tmp4
                    sql += ",G0C092 = " & tmp5
                    ' Each update is pinned to the PKSEQ of its own table's row in the joined
                    ' result, so only that one row changes. It relies on PKSEQ identifying a
                    ' single row.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The GETUC02 totals cnt0 to cnt5 go to G0C447 to G0C449 and G0C459 to G0C461,
                    ' the same slots relative to the inputs as in GETUC0.
                    sql += "update GETUC02 set"
                    sql += " G0C447 = " & cnt0
                    sql += ",G0C448 = " & cnt1
                    sql += ",G0C449 = " & cnt2
                    sql += ",G0C459 = " & cnt3
                    sql += ",G0C460 = " & cnt4
                    sql += ",G0C461 = " & cnt5
                    sql += " where PKSEQ = " & dr("tb2_PKSEQ") & ";"

                    ' The GETUC03 totals cnt6 to cnt11 go to G0C471 to G0C473 and G0C483 to
                    ' G0C485.
                    sql += "update GETUC03 set"
                    sql += " G0C471 = " & cnt6
                    sql += ",G0C472 = " & cnt7
                    sql += ",G0C473 = " & cnt8
                    sql += ",G0C483 = " & cnt9
                    sql += ",G0C484 = " & cnt10
                    sql += ",G0C485 = " & cnt11
                    sql += " where PKSEQ = " & dr("tb3_PKSEQ") & ";"

                    ' The GETUC04 totals cnt12 to cnt17 go to G0C495 to G0C497 and G0C507 to
                    ' G0C509.
                    sql += "update GETUC04 set"
                    sql += " G0C495 = " & cnt12
                    sql += ",G0C496 = " & cnt13
                    sql += ",G0C497 = " & cnt14
                    sql += ",G0C507 = " & cnt15
                    sql += ",G0C508 = " & cnt16
                    sql += ",G0C509 = " & cnt17
                    sql += " where PKSEQ = " & dr("tb4_PKSEQ") & ";"

                    ' The GETUC05 totals cnt18 to cnt23 go to G0C612 to G0C614 and G0C624 to
                    ' G0C626.
                    sql += "update GETUC05 set"
                    sql += " G0C612 = " & cnt18
                    sql += ",G0C613 = " & cnt19
                    sql += ",G0C614 = " & cnt20
                    sql += ",G0C624 = " & cnt21
                    sql += ",G0C625 = " & cnt22
                    sql += ",G0C626 = " & cnt23
                    ' Every statement, including this last one, ends in a semicolon so that the
                    ' five can be concatenated into a single command string.
                    sql += " where PKSEQ = " & dr("tb5_PKSEQ") & ";"

                    ' The five updates go out as one semicolon-separated batch for each joined
                    ' row.
                    db.ExecuteSql(sql)

                End While

            End If

            ' This is only reached once every row is processed. Any failure is rethrown, so a
            ' caller never receives False.
            flgSeigyo = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("GC0更新43 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' The value is True when the Try completes. This includes the case where no joined row
        ' matched and nothing was written.
        Return flgSeigyo

    End Function

#End Region

End Class

End Namespace
