' Totals the month-level figures of 別表V into the yearly table 別表V年 for the current prefecture,
' insurer and fiscal year. One grouped query sums twelve V_ columns over the months gSYM to gEYM.
' Each result row then drives one UPDATE of the matching yearly row, which also gets V_91A as the
' total of the twelve sums. Returns True when the pass finishes and raises a wrapped exception
' otherwise.
Imports Microsoft.VisualBasic

Imports KLTAN13

Namespace KLTAN13
Partial Public Class ClsSummn

#Region "申告書各表集計およびチェック処理"

    Public Function 別V更新年31(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim wCDR As Odbc.OdbcDataReader = Nothing
        Dim wSQL As String
        Dim wUPD As String
        Dim wFLG As Boolean

        wFLG = False

        ' Rows are grouped by year, prefecture, insurer and 区分, so each group maps to exactly one
        ' yearly row key.
        wSQL = "select "
        wSQL &= " NENDO as tb1_NENDO"
        wSQL &= ",TCD   as tb1_TCD"
        wSQL &= ",HCD   as tb1_HCD"
        wSQL &= ",区分  as tb1_区分"
        wSQL &= ", sum(V_1) as tb1_V_1"
        wSQL &= ", sum(V_12) as tb1_V_12"
        wSQL &= ", sum(V_23) as tb1_V_23"
        wSQL &= ", sum(V_34) as tb1_V_34"
        wSQL &= ", sum(V_45) as tb1_V_45"
        wSQL &= ", sum(V_61A) as tb1_V_61A"
        wSQL &= ", sum(V_300) as tb1_V_300"
        wSQL &= ", sum(V_56) as tb1_V_56"
        wSQL &= ", sum(V_67) as tb1_V_67"
        wSQL &= ", sum(V_51A) as tb1_V_51A"
        wSQL &= ", sum(V_56A) as tb1_V_56A"
        wSQL &= ", sum(V_89) as tb1_V_89"

        wSQL &= " from 別表V as tb1 "
        ' Quotes in the month bounds are doubled so each stays one string literal. BETWEEN
        ' includes both end months. HCD must also equal the current insurer number, so a number
        ' outside 1–887 returns no rows.
        wSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
            & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
            & " and tb1.NENDO = '" & gﾈﾝﾄﾞ & "'" _
            & " and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "'" _
            & " and tb1.HCD between 001 and 887 "

        wSQL &= " group by nendo, tcd, hcd, 区分;"

        Try
            wCDR = db.ExecuteSql2(wSQL)

            If wCDR.HasRows Then
                Do While wCDR.Read
                    wUPD = "UPDATE 別表V年 SET "
                    wUPD &= " V_1 =  " & wCDR.Item("tb1_V_1")
                    wUPD &= ",V_12 =  " & wCDR.Item("tb1_V_12")
                    wUPD &= ",V_23 =  " & wCDR.Item("tb1_V_23")
                    wUPD &= ",V_34 =  " & wCDR.Item("tb1_V_34")
                    wUPD &= ",V_45 =  " & wCDR.Item("tb1_V_45")
                    wUPD &= ",V_61A =  " & wCDR.Item("tb1_V_61A")
                    wUPD &= ",V_300 =  " & wCDR.Item("tb1_V_300")
                    wUPD &= ",V_56 =  " & wCDR.Item("tb1_V_56")
                    wUPD &= ",V_67 =  " & wCDR.Item("tb1_V_67")
                    wUPD &= ",V_51A =  " & wCDR.Item("tb1_V_51A")
                    wUPD &= ",V_56A =  " & wCDR.Item("tb1_V_56A")
                    wUPD &= ",V_89 =  " & wCDR.Item("tb1_V_89")
                    ' In VB, + binds tighter than &, so the twelve sums are added numerically
                    ' before being appended. For example, 100 and 50 with the rest zero gives
                    ' V_91A = 150.
                    wUPD &= ",V_91A =  " & wCDR.Item("tb1_V_1") + wCDR.Item("tb1_V_12") _
                        + wCDR.Item("tb1_V_23") + wCDR.Item("tb1_V_34") + wCDR.Item("tb1_V_45") _
                        + wCDR.Item("tb1_V_61A") + wCDR.Item("tb1_V_300") + wCDR.Item("tb1_V_56") _
                        + wCDR.Item("tb1_V_67") + wCDR.Item("tb1_V_51A") + wCDR.Item("tb1_V_56A") _
                        + wCDR.Item("tb1_V_89")
                    ' Only existing 別表V年 rows with this key are changed, and missing rows are not
                    ' inserted.
                    wUPD &= " where NENDO = '" & wCDR.Item("tb1_NENDO") & "'"
                    wUPD &= " and TCD = " & wCDR.Item("tb1_TCD")
                    wUPD &= " and HCD = " & wCDR.Item("tb1_HCD")
                    wUPD &= " and 区分 = " & wCDR.Item("tb1_区分") & ";"
                    db.ExecuteSql(wUPD)
                Loop
            End If

            ' Also reached when the query returns no rows, so an empty month range still counts as
            ' success.
            wFLG = True
        Catch ex As Exception
            ' Prefixes the function name and keeps the original exception as the inner one.
            Throw New Exception("別V更新年31 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure.
            If wCDR IsNot Nothing Then
                wCDR.Dispose()
            End If
        End Try

        Return wFLG
    End Function
#End Region


End Class
End Namespace
