' Totals monthly rows of 別表V into yearly figures and writes them into matching rows of 別表V年. A
' grouped select sums each V column per NENDO, TCD, HCD and 区分 for one fiscal year, one TCD, one
' HCD and a month range. Each result row drives one UPDATE, sent through db.ExecuteSql while the
' reader returned by db.ExecuteSql2 is still open. The same row fills the copied columns, several
' columns reset to zero, and five cross-column totals. Rows of 別表V年 with no matching group are
' left unchanged, and no rows are inserted.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSummn

#Region "16.別表V年更新"

#Region "別V更新年22"
    ''' <summary>
    ''' gSYM and gEYM bound TUKI with an inclusive BETWEEN on quoted strings, with single quotes
    ''' doubled. Returns True after every update has run, including when nothing matched; any
    ''' failure is rethrown, so False is never returned normally.
    ''' </summary>
    Public Function 別V更新年22(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim strSQL As String

        strSQL = "select "


        ' The grouping keys get tb1_ aliases so the loop can read them back by name for the
        ' UPDATE's WHERE clause.
        strSQL &= " NENDO as tb1_NENDO"
        strSQL &= ",TCD   as tb1_TCD"
        strSQL &= ",HCD   as tb1_HCD"
        strSQL &= ",区分  as tb1_区分"

        ' Every summed column here is read by name in the SET list below, and most also feed one
        ' of the V_92A to V_96A totals, so adding or removing a column means changing all three
        ' places.
        strSQL &= ", sum(V_3) as tb1_V_3"
        strSQL &= ", sum(V_4) as tb1_V_4"
        strSQL &= ", sum(V_5) as tb1_V_5"
        strSQL &= ", sum(V_111) as tb1_V_111"
        strSQL &= ", sum(V_6) as tb1_V_6"
        strSQL &= ", sum(V_14) as tb1_V_14"
        strSQL &= ", sum(V_15) as tb1_V_15"
        strSQL &= ", sum(V_16) as tb1_V_16"
        strSQL &= ", sum(V_113) as tb1_V_113"
        strSQL &= ", sum(V_17) as tb1_V_17"
        strSQL &= ", sum(V_25) as tb1_V_25"
        strSQL &= ", sum(V_26) as tb1_V_26"
        strSQL &= ", sum(V_27) as tb1_V_27"
        strSQL &= ", sum(V_115) as tb1_V_115"
        strSQL &= ", sum(V_28) as tb1_V_28"
        strSQL &= ", sum(V_36) as tb1_V_36"
        strSQL &= ", sum(V_37) as tb1_V_37"
        strSQL &= ", sum(V_38) as tb1_V_38"
        strSQL &= ", sum(V_117) as tb1_V_117"
        strSQL &= ", sum(V_39) as tb1_V_39"
        strSQL &= ", sum(V_47) as tb1_V_47"
        strSQL &= ", sum(V_48) as tb1_V_48"
        strSQL &= ", sum(V_49) as tb1_V_49"
        strSQL &= ", sum(V_119) as tb1_V_119"
        strSQL &= ", sum(V_50) as tb1_V_50"
        strSQL &= ", sum(V_301) as tb1_V_301"
        strSQL &= ", sum(V_302) as tb1_V_302"
        strSQL &= ", sum(V_303) as tb1_V_303"
        strSQL &= ", sum(V_304) as tb1_V_304"
        strSQL &= ", sum(V_305) as tb1_V_305"
        strSQL &= ", sum(V_58) as tb1_V_58"
        strSQL &= ", sum(V_59) as tb1_V_59"
        strSQL &= ", sum(V_60) as tb1_V_60"
        strSQL &= ", sum(V_121) as tb1_V_121"
        strSQL &= ", sum(V_61) as tb1_V_61"
        strSQL &= ", sum(V_69) as tb1_V_69"
        strSQL &= ", sum(V_70) as tb1_V_70"
        strSQL &= ", sum(V_71) as tb1_V_71"
        strSQL &= ", sum(V_123) as tb1_V_123"
        strSQL &= ", sum(V_72) as tb1_V_72"
        strSQL &= ", sum(V_52A) as tb1_V_52A"
        strSQL &= ", sum(V_53A) as tb1_V_53A"
        strSQL &= ", sum(V_54A) as tb1_V_54A"
        strSQL &= ", sum(V_55A) as tb1_V_55A"
        strSQL &= ", sum(V_57A) as tb1_V_57A"
        strSQL &= ", sum(V_58A) as tb1_V_58A"
        strSQL &= ", sum(V_59A) as tb1_V_59A"
        strSQL &= ", sum(V_60A) as tb1_V_60A"
        strSQL &= ", sum(V_91) as tb1_V_91"
        strSQL &= ", sum(V_92) as tb1_V_92"
        strSQL &= ", sum(V_93) as tb1_V_93"
        strSQL &= ", sum(V_127) as tb1_V_127"
        strSQL &= ", sum(V_94) as tb1_V_94"

        strSQL &= " from 別表V as tb1 "
        ' The TCD and HCD filters come from the class fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and
        ' are written unquoted, so they compare as numbers; NENDO is compared as a quoted string
        ' from gﾈﾝﾄﾞ.
        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL &= " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL &= " and tb1.NENDO = '" & gﾈﾝﾄﾞ & "'"
        ' HCD must also fall in 001 to 887, numeric literals whose leading zeros are ignored. For
        ' example, if gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 900, the two HCD conditions exclude every row and nothing is
        ' updated.
        strSQL &= " and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "' and tb1.HCD between 001 and 887 "
        ' Because 区分 is a grouping key, each category gets its own totals row and its own UPDATE.
        strSQL &= " group by nendo, tcd, hcd, 区分;"

        Try
            'ﾃﾞｰﾀ取得
            dbReader = db.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dbReader.HasRows Then
                While dbReader.Read

                    'UPDATE文作成
                    strSQL = "UPDATE 別表V年 SET "
                    ' Each summed value is concatenated straight into the SQL text, so it appears
                    ' in the statement as its string form.
                    strSQL &= " V_3 =  " & dbReader.Item("tb1_V_3")
                    strSQL &= ",V_4 =  " & dbReader.Item("tb1_V_4")
                    strSQL &= ",V_5 =  " & dbReader.Item("tb1_V_5")
                    strSQL &= ",V_111 =  " & dbReader.Item("tb1_V_111")
                    strSQL &= ",V_6 =  " & dbReader.Item("tb1_V_6")
                    strSQL &= ",V_14 =  " & dbReader.Item("tb1_V_14")
                    strSQL &= ",V_15 =  " & dbReader.Item("tb1_V_15")
                    strSQL &= ",V_16 =  " & dbReader.Item("tb1_V_16")
                    strSQL &= ",V_113 =  " & dbReader.Item("tb1_V_113")
                    strSQL &= ",V_17 =  " & dbReader.Item("tb1_V_17")
                    ' V_111A through V_117A and V_100A are set to 0 on every update rather than
                    ' filled from 別表V.
                    strSQL &= ",V_111A = 0"
                    strSQL &= ",V_25 =  " & dbReader.Item("tb1_V_25")
                    strSQL &= ",V_26 =  " & dbReader.Item("tb1_V_26")
                    strSQL &= ",V_27 =  " & dbReader.Item("tb1_V_27")
                    strSQL &= ",V_115 =  " & dbReader.Item("tb1_V_115")
                    strSQL &= ",V_28 =  " & dbReader.Item("tb1_V_28")
                    strSQL &= ",V_112A = 0"
                    strSQL &= ",V_36 =  " & dbReader.Item("tb1_V_36")
                    strSQL &= ",V_37 =  " & dbReader.Item("tb1_V_37")
                    strSQL &= ",V_38 =  " & dbReader.Item("tb1_V_38")
                    strSQL &= ",V_117 =  " & dbReader.Item("tb1_V_117")
                    strSQL &= ",V_39 =  " & dbReader.Item("tb1_V_39")
                    strSQL &= ",V_113A = 0"
                    strSQL &= ",V_47 =  " & dbReader.Item("tb1_V_47")
                    strSQL &= ",V_48 =  " & dbReader.Item("tb1_V_48")
                    strSQL &= ",V_49 =  " & dbReader.Item("tb1_V_49")
                    strSQL &= ",V_119 =  " & dbReader.Item("tb1_V_119")
                    strSQL &= ",V_50 =  " & dbReader.Item("tb1_V_50")
                    strSQL &= ",V_114A = 0"
                    strSQL &= ",V_301 =  " & dbReader.Item("tb1_V_301")
                    strSQL &= ",V_302 =  " & dbReader.Item("tb1_V_302")
                    strSQL &= ",V_303 =  " & dbReader.Item("tb1_V_303")
                    strSQL &= ",V_304 =  " & dbReader.Item("tb1_V_304")
                    strSQL &= ",V_305 =  " & dbReader.Item("tb1_V_305")
                    strSQL &= ",V_115A = 0"
                    strSQL &= ",V_58 =  " & dbReader.Item("tb1_V_58")
                    strSQL &= ",V_59 =  " & dbReader.Item("tb1_V_59")
                    strSQL &= ",V_60 =  " & dbReader.Item("tb1_V_60")
                    strSQL &= ",V_121 =  " & dbReader.Item("tb1_V_121")
                    strSQL &= ",V_61 =  " & dbReader.Item("tb1_V_61")
                    strSQL &= ",V_69 =  " & dbReader.Item("tb1_V_69")
                    strSQL &= ",V_70 =  " & dbReader.Item("tb1_V_70")
                    strSQL &= ",V_71 =  " & dbReader.Item("tb1_V_71")
                    strSQL &= ",V_123 =  " & dbReader.Item("tb1_V_123")
                    strSQL &= ",V_72 =  " & dbReader.Item("tb1_V_72")
                    strSQL &= ",V_52A =  " & dbReader.Item("tb1_V_52A")
                    strSQL &= ",V_53A =  " & dbReader.Item("tb1_V_53A")
                    strSQL &= ",V_54A =  " & dbReader.Item("tb1_V_54A")
                    strSQL &= ",V_55A =  " & dbReader.Item("tb1_V_55A")
                    strSQL &= ",V_57A =  " & dbReader.Item("tb1_V_57A")
                    strSQL &= ",V_58A =  " & dbReader.Item("tb1_V_58A")
                    strSQL &= ",V_59A =  " & dbReader.Item("tb1_V_59A")
                    strSQL &= ",V_60A =  " & dbReader.Item("tb1_V_60A")
                    strSQL &= ",V_91 =  " & dbReader.Item("tb1_V_91")
                    strSQL &= ",V_92 =  " & dbReader.Item("tb1_V_92")
                    strSQL &= ",V_93 =  " & dbReader.Item("tb1_V_93")
                    strSQL &= ",V_127 =  " & dbReader.Item("tb1_V_127")
                    strSQL &= ",V_94 =  " & dbReader.Item("tb1_V_94")

                    strSQL &= ",V_116A = 0"
                    ' V_92A adds the first column of each of the eleven blocks (V_3, V_14, V_25,
                    ' V_36, V_47, V_301, V_58, V_69, V_52A, V_57A, V_91); for example, if each of
                    ' those sums is 10, V_92A becomes 110. The additions are done on the reader's
                    ' object values before concatenation.
                    strSQL &= ",V_92A =  " & (dbReader.Item("tb1_V_3") + dbReader.Item("tb1_V_14") + dbReader.Item("tb1_V_25") + dbReader.Item("tb1_V_36") + dbReader.Item("tb1_V_47") + dbReader.Item("tb1_V_301") + dbReader.Item("tb1_V_58") + dbReader.Item("tb1_V_69") + dbReader.Item("tb1_V_52A") + dbReader.Item("tb1_V_57A") + dbReader.Item("tb1_V_91"))
                    ' V_93A adds the second column of each block, from V_4 through V_92, in the
                    ' same eleven-term pattern.
                    strSQL &= ",V_93A =  " & (dbReader.Item("tb1_V_4") + dbReader.Item("tb1_V_15") + dbReader.Item("tb1_V_26") + dbReader.Item("tb1_V_37") + dbReader.Item("tb1_V_48") + dbReader.Item("tb1_V_302") + dbReader.Item("tb1_V_59") + dbReader.Item("tb1_V_70") + dbReader.Item("tb1_V_53A") + dbReader.Item("tb1_V_58A") + dbReader.Item("tb1_V_92"))
                    ' V_94A adds the third column of each block, from V_5 through V_93.
                    strSQL &= ",V_94A =  " & (dbReader.Item("tb1_V_5") + dbReader.Item("tb1_V_16") + dbReader.Item("tb1_V_27") + dbReader.Item("tb1_V_38") + dbReader.Item("tb1_V_49") + dbReader.Item("tb1_V_303") + dbReader.Item("tb1_V_60") + dbReader.Item("tb1_V_71") + dbReader.Item("tb1_V_54A") + dbReader.Item("tb1_V_59A") + dbReader.Item("tb1_V_93"))
                    ' V_95A has only nine terms: the V_111 to V_127 group plus V_304, with no term
                    ' from the V_52A or V_57A blocks.
                    strSQL &= ",V_95A =  " & (dbReader.Item("tb1_V_111") + dbReader.Item("tb1_V_113") + dbReader.Item("tb1_V_115") + dbReader.Item("tb1_V_117") + dbReader.Item("tb1_V_119") + dbReader.Item("tb1_V_304") + dbReader.Item("tb1_V_121") + dbReader.Item("tb1_V_123") + dbReader.Item("tb1_V_127"))
                    ' V_96A adds the last column of each block, from V_6 through V_94, eleven
                    ' terms.
                    strSQL &= ",V_96A =  " & (dbReader.Item("tb1_V_6") + dbReader.Item("tb1_V_17") + dbReader.Item("tb1_V_28") + dbReader.Item("tb1_V_39") + dbReader.Item("tb1_V_50") + dbReader.Item("tb1_V_305") + dbReader.Item("tb1_V_61") + dbReader.Item("tb1_V_72") + dbReader.Item("tb1_V_55A") + dbReader.Item("tb1_V_60A") + dbReader.Item("tb1_V_94"))

                    strSQL &= ",V_117A = 0"
                    strSQL &= ",V_100A = 0"

                    ' The WHERE clause reuses the grouped keys, so only the 別表V年 row with the same
                    ' NENDO, TCD, HCD and 区分 changes; NENDO is quoted, the other three are written
                    ' as numbers.
                    strSQL &= " where NENDO = '" & dbReader.Item("tb1_NENDO") & "'"
                    strSQL &= " and TCD = " & dbReader.Item("tb1_TCD")
                    strSQL &= " and HCD = " & dbReader.Item("tb1_HCD")
                    strSQL &= " and 区分 = " & dbReader.Item("tb1_区分") & ";"

                    ' Updates are issued one per group inside the read loop, and this method opens
                    ' no transaction, so a failure partway leaves the earlier groups already
                    ' written.
                    db.ExecuteSql(strSQL)

                End While
            End If

            ' Reached only after every group has been processed without an exception.
            rtn = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so callers see where the failure came from.
            Throw New Exception("別V更新年22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure; it stays Nothing if ExecuteSql2
            ' threw before returning.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try
        Return rtn
    End Function
#End Region
#End Region


End Class
End Namespace
