' Totals a fixed set of U columns of 別表U per TCD, HCD and 区分 over a range of months, then writes
' each group's totals onto the matching row of 別表集U. One aggregate query is streamed through a
' reader, and while it is open each row drives its own UPDATE statement through the shared db
' helper. Rows of 別表集U are only overwritten, never inserted.
Imports Owin
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.AspNet.Identity.Owin

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms
Imports System.IO.Compression

Imports System.Drawing

Imports System.Net.HttpListener

Namespace KLTAN13
Partial Public Class ClsSumm


#Region "集U集計02"

    ''' <summary>
    ''' Returns True once every group has been written. Any failure is rethrown instead of returned,
    ''' so a caller sees either True or an exception, and never False.
    ''' </summary>
    Function 集U集計02(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean

        ' Declared outside the Try so that the Finally block can dispose it even when the query
        ' itself fails.
        Dim rdr As OdbcDataReader = Nothing
        集U集計02 = False

        ' The select list and the SET list below name the same columns in the same order. Adding a
        ' column means adding a sum here and an assignment below, or the UPDATE will read an alias
        ' that does not exist.
        Dim sql As String = "select "
        sql = sql & " TCD   as tb1_TCD"
        sql = sql & ",HCD   as tb1_HCD"
        sql = sql & ",区分  as tb1_区分"
        sql = sql & ", sum(U_1) as tb1_U_1"
        sql = sql & ", sum(U_2) as tb1_U_2"
        sql = sql & ", sum(U_3) as tb1_U_3"
        sql = sql & ", sum(U_4) as tb1_U_4"
        sql = sql & ", sum(U_5) as tb1_U_5"
        sql = sql & ", sum(U_21) as tb1_U_21"
        sql = sql & ", sum(U_26) as tb1_U_26"
        sql = sql & ", sum(U_27) as tb1_U_27"
        sql = sql & ", sum(U_28) as tb1_U_28"
        sql = sql & ", sum(U_29) as tb1_U_29"
        sql = sql & ", sum(U_30) as tb1_U_30"
        sql = sql & ", sum(U_31) as tb1_U_31"
        sql = sql & ", sum(U_32) as tb1_U_32"
        sql = sql & ", sum(U_33) as tb1_U_33"
        sql = sql & ", sum(U_34) as tb1_U_34"
        sql = sql & ", sum(U_35) as tb1_U_35"
        sql = sql & ", sum(U_36) as tb1_U_36"
        sql = sql & ", sum(U_37) as tb1_U_37"
        sql = sql & ", sum(U_38) as tb1_U_38"
        sql = sql & ", sum(U_39) as tb1_U_39"
        sql = sql & ", sum(U_40) as tb1_U_40"
        sql = sql & ", sum(U_41) as tb1_U_41"
        sql = sql & ", sum(U_42) as tb1_U_42"
        sql = sql & ", sum(U_43) as tb1_U_43"
        sql = sql & ", sum(U_44) as tb1_U_44"
        sql = sql & ", sum(U_45) as tb1_U_45"
        sql = sql & ", sum(U_81) as tb1_U_81"
        sql = sql & ", sum(U_82) as tb1_U_82"
        sql = sql & ", sum(U_83) as tb1_U_83"
        sql = sql & ", sum(U_84) as tb1_U_84"
        sql = sql & ", sum(U_85) as tb1_U_85"
        sql = sql & ", sum(U_46) as tb1_U_46"
        sql = sql & ", sum(U_47) as tb1_U_47"
        sql = sql & ", sum(U_48) as tb1_U_48"
        sql = sql & ", sum(U_49) as tb1_U_49"
        sql = sql & ", sum(U_50) as tb1_U_50"
        sql = sql & ", sum(U_51) as tb1_U_51"
        sql = sql & ", sum(U_55) as tb1_U_55"
        sql = sql & ", sum(U_56) as tb1_U_56"
        sql = sql & ", sum(U_60) as tb1_U_60"
        sql = sql & ", sum(U_61) as tb1_U_61"
        sql = sql & ", sum(U_66) as tb1_U_66"
        sql = sql & ", sum(U_96) as tb1_U_96"
        sql = sql & ", sum(U_111) as tb1_U_111"
        sql = sql & ", sum(U_71) as tb1_U_71"
        sql = sql & ", sum(U_72) as tb1_U_72"
        sql = sql & ", sum(U_73) as tb1_U_73"
        sql = sql & ", sum(U_74) as tb1_U_74"
        sql = sql & ", sum(U_75) as tb1_U_75"
        sql = sql & ", sum(U_91) as tb1_U_91"
        sql = sql & ", sum(U_92) as tb1_U_92"
        sql = sql & ", sum(U_93) as tb1_U_93"
        sql = sql & ", sum(U_94) as tb1_U_94"
        sql = sql & ", sum(U_95) as tb1_U_95"
        sql = sql & " from 別表U as tb1 "
        ' BETWEEN is inclusive at both ends and compares in TUKI's own type. With text months of
        ' equal width such as '202304' and '202306', the rows for 202304, 202305 and 202306 are
        ' summed. Doubling each single quote keeps a quote in either argument inside its literal.
        sql = sql & "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "'"
        ' Grouping on the three codes yields one total row per target row key. That key is exactly
        ' the WHERE clause of the UPDATE.
        sql = sql & " group by tcd, hcd, 区分;"

        Try

            ' The -1 is passed through to the db helper unchanged, as it is for the UPDATE.
            rdr = db.ExecuteSql2(sql, -1)
            ' An empty month range gives no rows, so nothing in 別表集U is touched. Existing totals
            ' from an earlier run then stay as they were rather than being reset.
            If rdr.HasRows Then
                While rdr.Read = True

                    ' Rebuilt for each group so that every statement carries only that group's
                    ' totals.
                    Dim updatesql As String = "UPDATE 別表集U SET "
                    updatesql += " U_1 =  " & rdr("tb1_U_1")
                    updatesql += ",U_2 =  " & rdr("tb1_U_2")
                    updatesql += ",U_3 =  " & rdr("tb1_U_3")
                    updatesql += ",U_4 =  " & rdr("tb1_U_4")
                    updatesql += ",U_5 =  " & rdr("tb1_U_5")
                    updatesql += ",U_21 =  " & rdr("tb1_U_21")
                    updatesql += ",U_26 =  " & rdr("tb1_U_26")
                    updatesql += ",U_27 =  " & rdr("tb1_U_27")
                    updatesql += ",U_28 =  " & rdr("tb1_U_28")
                    updatesql += ",U_29 =  " & rdr("tb1_U_29")
                    updatesql += ",U_30 =  " & rdr("tb1_U_30")
                    updatesql += ",U_31 =  " & rdr("tb1_U_31")
                    updatesql += ",U_32 =  " & rdr("tb1_U_32")
                    updatesql += ",U_33 =  " & rdr("tb1_U_33")
                    updatesql += ",U_34 =  " & rdr("tb1_U_34")
                    updatesql += ",U_35 =  " & rdr("tb1_U_35")
                    updatesql += ",U_36 =  " & rdr("tb1_U_36")
                    updatesql += ",U_37 =  " & rdr("tb1_U_37")
                    updatesql += ",U_38 =  " & rdr("tb1_U_38")
                    updatesql += ",U_39 =  " & rdr("tb1_U_39")
                    updatesql += ",U_40 =  " & rdr("tb1_U_40")
                    updatesql += ",U_41 =  " & rdr("tb1_U_41")
                    updatesql += ",U_42 =  " & rdr("tb1_U_42")
                    updatesql += ",U_43 =  " & rdr("tb1_U_43")
                    updatesql += ",U_44 =  " & rdr("tb1_U_44")
                    updatesql += ",U_45 =  " & rdr("tb1_U_45")
                    updatesql += ",U_81 =  " & rdr("tb1_U_81")
                    updatesql += ",U_82 =  " & rdr("tb1_U_82")
                    updatesql += ",U_83 =  " & rdr("tb1_U_83")
                    updatesql += ",U_84 =  " & rdr("tb1_U_84")
                    updatesql += ",U_85 =  " & rdr("tb1_U_85")
                    updatesql += ",U_46 =  " & rdr("tb1_U_46")
                    updatesql += ",U_47 =  " & rdr("tb1_U_47")
                    updatesql += ",U_48 =  " & rdr("tb1_U_48")
                    updatesql += ",U_49 =  " & rdr("tb1_U_49")
                    updatesql += ",U_50 =  " & rdr("tb1_U_50")
                    updatesql += ",U_51 =  " & rdr("tb1_U_51")
                    updatesql += ",U_55 =  " & rdr("tb1_U_55")
                    updatesql += ",U_56 =  " & rdr("tb1_U_56")
                    updatesql += ",U_60 =  " & rdr("tb1_U_60")
                    updatesql += ",U_61 =  " & rdr("tb1_U_61")
                    updatesql += ",U_66 =  " & rdr("tb1_U_66")
                    updatesql += ",U_96 =  " & rdr("tb1_U_96")
                    updatesql += ",U_111 =  " & rdr("tb1_U_111")
                    updatesql += ",U_71 =  " & rdr("tb1_U_71")
                    updatesql += ",U_72 =  " & rdr("tb1_U_72")
                    updatesql += ",U_73 =  " & rdr("tb1_U_73")
                    updatesql += ",U_74 =  " & rdr("tb1_U_74")
                    updatesql += ",U_75 =  " & rdr("tb1_U_75")
                    updatesql += ",U_91 =  " & rdr("tb1_U_91")
                    updatesql += ",U_92 =  " & rdr("tb1_U_92")
                    updatesql += ",U_93 =  " & rdr("tb1_U_93")
                    updatesql += ",U_94 =  " & rdr("tb1_U_94")
                    updatesql += ",U_95 =  " & rdr("tb1_U_95")
                    ' The summed values and the three codes are appended to the statement as unquoted
                    ' text.
                    updatesql += " where TCD = " & rdr("tb1_TCD") & " and HCD = " & rdr("tb1_HCD") & " and 区分 = " & rdr("tb1_区分") & ";"
                    ' Runs while the reader is still positioned on its row, one statement per
                    ' group. If no 別表集U row has the same TCD, HCD and 区分, the UPDATE matches
                    ' nothing and that group's totals are dropped without an error.
                    db.ExecuteSql(updatesql, -1)

                End While

            End If
            集U集計02 = True

        Catch ex As Exception
            ' The method name is prefixed to the message so the failing step can be identified,
            ' and the original exception is kept as InnerException. Groups already updated before
            ' the failure stay written, because nothing here rolls them back.
            Throw New Exception("集U集計02 " & ex.Message, ex)
        Finally
            ' The reader is Nothing only if ExecuteSql2 threw before returning. Otherwise it is
            ' closed on both success and failure.
            If rdr IsNot Nothing Then
                rdr.Dispose()
            End If

        End Try

    End Function

#End Region

End Class
End Namespace
