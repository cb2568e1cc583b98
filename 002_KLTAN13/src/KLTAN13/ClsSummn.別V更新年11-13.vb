' Sums the monthly rows of 別表V for the current prefecture number, insurer number and fiscal year
' over a month range, then writes those sums into the matching rows of 別表V年. Each function runs
' one grouped SELECT through db.ExecuteSql2. For each result group it builds an UPDATE and runs it
' through db.ExecuteSql, keyed on NENDO, TCD, HCD and 区分. 別V更新年11 writes eleven column sums plus
' their total, while 別V更新年13 writes only V_97A and V_98A for 区分 0. Nothing is inserted, so a group
' with no existing 別表V年 row changes nothing.
Option Strict Off
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Web
Imports System.Math
Imports Microsoft.Reporting
Imports KLTAN13.Constants
Namespace KLTAN13
Partial Public Class ClsSummn
    '****************************************************************
    '*　関 数 名  ：別V更新年11
    '*　機能概要  ：別表Vを集計し、別表V年を更新
    '****************************************************************
    Public Function 別V更新年11(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim SQL As String
        strSQL = "select "
        strSQL = strSQL & " NENDO as tb1_NENDO"
        strSQL = strSQL & ",TCD   as tb1_TCD"
        strSQL = strSQL & ",HCD   as tb1_HCD"
        strSQL = strSQL & ",区分  as tb1_区分"
        strSQL = strSQL & ", sum(V_1) as tb1_V_1"
        strSQL = strSQL & ", sum(V_12) as tb1_V_12"
        strSQL = strSQL & ", sum(V_23) as tb1_V_23"
        strSQL = strSQL & ", sum(V_34) as tb1_V_34"
        strSQL = strSQL & ", sum(V_45) as tb1_V_45"
        strSQL = strSQL & ", sum(V_300) as tb1_V_300"
        strSQL = strSQL & ", sum(V_56) as tb1_V_56"
        strSQL = strSQL & ", sum(V_67) as tb1_V_67"
        strSQL = strSQL & ", sum(V_51A) as tb1_V_51A"
        strSQL = strSQL & ", sum(V_56A) as tb1_V_56A"
        strSQL = strSQL & ", sum(V_89) as tb1_V_89"
        strSQL = strSQL & " from 別表V as tb1 "
        ' TUKI is compared as text between gSYM and gEYM, both bounds included, with single quotes
        ' doubled. The other filter values go in as they stand. HCD must equal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and
        ' also lie between 1 and 887, so an insurer number outside that range selects no rows.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and tb1.NENDO = '" & Me.gﾈﾝﾄﾞ & "' and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "' and tb1.HCD between 001 and 887 "
        strSQL = strSQL & " group by nendo, tcd, hcd, 区分;"

        Try
            RS = db.ExecuteSql2(strSQL)
            ' When no rows match, no UPDATE runs and the function still returns True.
            If RS.HasRows = True Then
                Do Until RS.Read() = False
                    SQL = "UPDATE 別表V年 SET "
                    SQL += " V_1 =  " & RS("tb1_V_1")
                    SQL += ",V_12 =  " & RS("tb1_V_12")
                    SQL += ",V_23 =  " & RS("tb1_V_23")
                    SQL += ",V_34 =  " & RS("tb1_V_34")
                    SQL += ",V_45 =  " & RS("tb1_V_45")
                    SQL += ",V_300 =  " & RS("tb1_V_300")
                    SQL += ",V_56 =  " & RS("tb1_V_56")
                    SQL += ",V_67 =  " & RS("tb1_V_67")
                    SQL += ",V_51A =  " & RS("tb1_V_51A")
                    SQL += ",V_56A =  " & RS("tb1_V_56A")
                    SQL += ",V_89 =  " & RS("tb1_V_89")
                    ' In VB, + binds tighter than &, so the eleven sums are added first and the
                    ' total is appended as text. For example, sums of 10 and 20 with nine zeros
                    ' give V_91A = 30. Option Strict Off allows this late-bound addition of the
                    ' reader's Object values.
                    SQL += ",V_91A =  " & RS("tb1_V_1") + RS("tb1_V_12") + RS("tb1_V_23") + RS("tb1_V_34") + RS("tb1_V_45") + RS("tb1_V_300") + RS("tb1_V_56") + RS("tb1_V_67") + RS("tb1_V_51A") + RS("tb1_V_56A") + RS("tb1_V_89")
                    ' NENDO is quoted as text, while TCD, HCD and 区分 are written unquoted as
                    ' numbers. Each grouped row therefore targets exactly its own key in 別表V年.
                    SQL += " where NENDO = '" & RS("tb1_NENDO") & "'" & " and TCD = " & RS("tb1_TCD") & " and HCD = " & RS("tb1_HCD") & " and 区分 = " & RS("tb1_区分") & ";"
                    db.ExecuteSql(SQL)
                Loop
            End If
            Return True
        Catch e As Exception
            ' The function name is added to the message, and the original error is kept as the
            ' inner exception. Updates that already ran before the failure are not undone here.
            Throw New Exception("別V更新年11 " & e.Message, e)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If RS IsNot Nothing Then RS.Dispose()
        End Try
    End Function
    '****************************************************************
    '*　関 数 名  ：別V更新年13
    '*　機能概要  ：別表Vを集計し、別表V年を更新
    '****************************************************************
    Public Function 別V更新年13(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim SQL As String
        strSQL = "select "
        strSQL = strSQL & " NENDO as tb1_NENDO"
        strSQL = strSQL & ",TCD   as tb1_TCD"
        strSQL = strSQL & ",HCD   as tb1_HCD"
        strSQL = strSQL & ",区分  as tb1_区分"
        strSQL = strSQL & ", sum(V_97A) as tb1_V_97A"
        strSQL = strSQL & ", sum(V_98A) as tb1_V_98A"
        strSQL = strSQL & " from 別表V as tb1 "
        ' Same filter as 別V更新年11 plus 区分 = 0, so each NENDO/TCD/HCD yields at most one group.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and tb1.NENDO = '" & Me.gﾈﾝﾄﾞ & "' and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "' and tb1.HCD between 001 and 887 and tb1.区分 = 0 "
        strSQL = strSQL & " group by nendo, tcd, hcd, 区分;"

        Try
            RS = db.ExecuteSql2(strSQL)
            If RS.HasRows = True Then
                Do Until RS.Read() = False

                    SQL = "UPDATE 別表V年 SET "
                    SQL += " V_97A =  " & RS("tb1_V_97A")
                    SQL += ",V_98A =  " & RS("tb1_V_98A")
                    ' Uses the same key as 別V更新年11, so only V_97A and V_98A of the 区分 0 row are
                    ' overwritten.
                    SQL += " where NENDO = '" & RS("tb1_NENDO") & "'" & " and TCD = " & RS("tb1_TCD") & " and HCD = " & RS("tb1_HCD") & " and 区分 = " & RS("tb1_区分") & ";"
                    db.ExecuteSql(SQL)
                Loop
            End If
            Return True
        Catch e As Exception
            Throw New Exception("別V更新年13 " & e.Message, e)
        Finally
            If RS IsNot Nothing Then RS.Dispose()
        End Try
    End Function
End Class
End Namespace
