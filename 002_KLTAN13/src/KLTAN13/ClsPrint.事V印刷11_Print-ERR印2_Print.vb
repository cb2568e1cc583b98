' Builds one SQL SELECT per report from shared page-level settings and passes it, with the
' report's name, to PrintExec, which produces the printed output. The settings gikbn1, gikbn2,
' gskbn3, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ must be set before any of these functions
' is called. Five functions share one shape: a summary table left-joined to the insurer master,
' the prefecture master, the GENGO row covering gﾈﾝｹﾞﾂ and the category-name masters. ERR印2_Print
' instead filters the ERR table by insurer and by status flags. Each function returns True only
' when PrintExec does, and rethrows any failure with the report name prefixed to the message.
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

#Region "【印刷処理】"

#Region "査定内訳総括表（種類別）"
    ''' <summary>
    ''' Selects V1312–V1317 from V一覧表, keeping only rows that match both gikbn1 (区分) and gikbn2
    ''' (中区分).
    ''' </summary>
    Public Function 事V印刷11_Print() As Boolean
        事V印刷11_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.大区分 as tb1_大区分"
        SQL &= ",tb1.中区分 as tb1_中区分"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.年月 as tb1_年月"
        SQL &= ",tb1.V1312 as tb1_V1312"
        SQL &= ",tb1.V1313 as tb1_V1313"
        SQL &= ",tb1.V1314 as tb1_V1314"
        SQL &= ",tb1.V1315 as tb1_V1315"
        SQL &= ",tb1.V1316 as tb1_V1316"
        SQL &= ",tb1.V1317 as tb1_V1317"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", dkb.名称 as 大区分名"
        SQL &= ", ckb.名称 as 中区分名"
        ' The category label is computed in application code and embedded as a quoted literal, so
        ' every row carries the same 区分名.
        SQL &= (",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名")

        ' If the insurer number is 0, 1–299 or 999, stuki is three months before gﾈﾝｹﾞﾂ; otherwise
        ' it is two. For example, gﾈﾝｹﾞﾂ in month 6 gives month 3 for insurer 150 and month 4 for
        ' insurer 300. DateAdd clamps the day, so the 31st moves to the last day of a shorter
        ' month.
        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is written with the Date's default string conversion, so the report receives text
        ' whose format follows the current culture.
        SQL &= (",'" & stuki & "' as stuki")

        SQL &= " from V一覧表 as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' yyyyMMdd strings are fixed width, so comparing them as text matches date order; this
        ' picks the era row whose SDATE–EDATE range covers gﾈﾝｹﾞﾂ. The join has no link to tb1, so
        ' every row gets the same era, or null when none matches.
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        SQL &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        ' Both values are numeric settings concatenated straight into the SQL text.
        SQL &= " where tb1.区分 = " & gikbn1 & " and tb1.中区分 = " & gikbn2
        ' Sorting by category and then month gives the report its grouping, with months in order
        ' inside each group.
        SQL &= " ORDER BY  tb1.区分 ASC,tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        SQL &= ";"

        Try
            ' PrintExec gets the report name and the finished SQL; its Boolean result becomes this
            ' function's result.
            If PrintExec("事V印刷11", SQL) Then
                事V印刷11_Print = True
            End If
        Catch ex As Exception
            ' The report name is prepended to the message with no separator, and the original
            ' exception is kept as InnerException.
            Throw New Exception("事V印刷11" & ex.Message, ex)
        End Try

    End Function
#End Region

#Region "査定内訳総括表（診療行為種類別）"
    ''' <summary>
    ''' Same shape as 事V印刷11_Print, but only V1312 and V1313 are selected.
    ''' </summary>
    Public Function 事V印刷4_Print() As Boolean
        事V印刷4_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.大区分 as tb1_大区分"
        SQL &= ",tb1.中区分 as tb1_中区分"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.年月 as tb1_年月"
        SQL &= ",tb1.V1312 as tb1_V1312"
        SQL &= ",tb1.V1313 as tb1_V1313"

        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", dkb.名称 as 大区分名"
        SQL &= ", ckb.名称 as 中区分名"
        SQL &= (",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名")

        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQL &= (",'" & stuki & "' as stuki")

        SQL &= " from V一覧表 as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        SQL &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        ' Only 中区分 is filtered here, so rows of every 区分 are included; the ORDER BY keeps each 区分
        ' together.
        SQL &= "  where tb1.中区分 =  " & gikbn2
        SQL &= " ORDER BY  tb1.区分 ASC,tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        SQL &= ";"

        Try
            If PrintExec("事V印刷4", SQL) Then
                事V印刷4_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("事V印刷4" & ex.Message, ex)
        End Try

    End Function
#End Region

#Region "査定内訳総括表（診療科別）"
    ''' <summary>
    ''' Same query shape against N一覧表, selecting N2313–N2316, filtered by both 区分 and 中区分.
    ''' </summary>
    Public Function 事N印刷01_Print() As Boolean
        事N印刷01_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.大区分 as tb1_大区分"
        SQL &= ",tb1.中区分 as tb1_中区分"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.年月 as tb1_年月"
        SQL &= ",tb1.N2313 as tb1_N2313"
        SQL &= ",tb1.N2314 as tb1_N2314"
        SQL &= ",tb1.N2315 as tb1_N2315"
        SQL &= ",tb1.N2316 as tb1_N2316"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", dkb.名称 as 大区分名"
        SQL &= ", ckb.名称 as 中区分名"
        SQL &= (",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名")

        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQL &= (",'" & stuki & "' as stuki")

        SQL &= " from N一覧表 as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        SQL &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        SQL &= " where tb1.区分 = " & gikbn1 & " and tb1.中区分 = " & gikbn2
        SQL &= " ORDER BY  tb1.区分 ASC,tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        SQL &= ";"

        Try
            If PrintExec("事N印刷01", SQL) Then
                事N印刷01_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("事N印刷01" & ex.Message, ex)
        End Try

    End Function
#End Region

#Region "査定内訳（訪問）"
    ''' <summary>
    ''' Same query shape against X3一覧表, selecting X3812–X3815 and X3817, filtered by both 区分 and
    ''' 中区分.
    ''' </summary>
    Public Function 事N印刷訪11_Print() As Boolean
        事N印刷訪11_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.中区分 as tb1_中区分"
        SQL &= ",tb1.大区分 as tb1_大区分"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.年月 as tb1_年月"
        SQL &= ",tb1.X3812 as tb1_X3812"
        SQL &= ",tb1.X3813 as tb1_X3813"
        SQL &= ",tb1.X3814 as tb1_X3814"
        SQL &= ",tb1.X3815 as tb1_X3815"
        SQL &= ",tb1.X3817 as tb1_X3817"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", dkb.名称 as 大区分名"
        SQL &= ", ckb.名称 as 中区分名"
        SQL &= (",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名")

        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQL &= (",'" & stuki & "' as stuki")

        SQL &= " from X3一覧表 as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        SQL &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        SQL &= " where tb1.区分 = " & gikbn1 & " and tb1.中区分 = " & gikbn2
        SQL &= " ORDER BY  tb1.区分 ASC,tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        SQL &= ";"

        Try
            If PrintExec("事N印刷訪11", SQL) Then
                事N印刷訪11_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("事N印刷訪11" & ex.Message, ex)
        End Try

    End Function
#End Region

#Region "支払割合(計画)及び実績集計表"
    ''' <summary>
    ''' Selects X3312–X3317 and X3322 from X1一覧表. No 区分 column is selected, and only 中区分 is
    ''' filtered.
    ''' </summary>
    Public Function 事N印刷減免_Print() As Boolean
        事N印刷減免_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.中区分 as tb1_中区分"
        SQL &= ",tb1.大区分 as tb1_大区分"
        SQL &= ",tb1.年月 as tb1_年月"
        SQL &= ",tb1.X3312 as tb1_X3312"
        SQL &= ",tb1.X3313 as tb1_X3313"
        SQL &= ",tb1.X3314 as tb1_X3314"
        SQL &= ",tb1.X3315 as tb1_X3315"
        SQL &= ",tb1.X3316 as tb1_X3316"
        SQL &= ",tb1.X3317 as tb1_X3317"
        SQL &= ",tb1.X3322 as tb1_X3322"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", dkb.名称 as 大区分名"
        SQL &= ", ckb.名称 as 中区分名"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= (",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名")

        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQL &= (",'" & stuki & "' as stuki")

        SQL &= " from X1一覧表 as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        SQL &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        SQL &= " where tb1.中区分 = " & gikbn2
        ' 区分 is left out of the sort because it is neither selected nor filtered for this table.
        SQL &= " ORDER BY tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        SQL &= ";"

        Try
            If PrintExec("事N印刷減免", SQL) Then
                事N印刷減免_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("事N印刷減免" & ex.Message, ex)
        End Try

    End Function
#End Region

#Region "事務点検エラーリスト2(抜粋)"
    ''' <summary>
    ''' Lists check results from the ERR table for one prefecture and insurer, with optional filters
    ''' on KBN and on the 正誤 value.
    ''' </summary>
    Public Function ERR印2_Print() As Boolean
        ERR印2_Print = False

        Dim SQL As String = ""
        SQL = "select "
        SQL &= " tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.ERRCD as tb1_ERRCD"
        SQL &= ",tb1.様式 as tb1_様式"
        SQL &= ",tb1.ﾁｪｯｸ内容 as tb1_ﾁｪｯｸ内容"
        SQL &= ",tb1.左辺 as tb1_左辺"
        SQL &= ",tb1.右辺 as tb1_右辺"
        SQL &= ",tb1.正誤 as tb1_正誤"

        '区分によって処理を分岐
        SQL &= ("," & gikbn1.ToString & " as tb1_GNKBN")

        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive, otherwise the current one, zero-padded to
        ' three digits with to_char 'FM000'. For example, oldhcd 0 and hcd 7 give "007", and
        ' oldhcd 12 gives "012".
        SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQL &= ", gm1.GENGO as gm1_GENGO"
        SQL &= ", gm1.SDATE as gm1_SDATE"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= (" from ERR as tb1")
        SQL &= (" left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD")
        SQL &= (" left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD")
        ' gm1 resolves the era for the fiscal-year date gﾈﾝﾄﾞ, and gm2 resolves the era for the
        ' month gﾈﾝｹﾞﾂ, so the report can show both in era form.
        SQL &= (" left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'")
        SQL &= (" left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'")

        ' For insurer numbers 0, 888 and 999, no status-flag check is applied; rows are selected
        ' by prefecture and insurer only.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 888 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 Then
            SQL &= ("  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  And  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString)
        Else
            ' With gikbn1 = 1, a row is kept only when the DIV 2 status row for the same TUKI has
            ' ﾁｪｯｸF = 1. With gikbn1 = 2, the DIV 3 row for the same NENDO must have ﾁｪｯｸF = 1.
            ' Any other gikbn1 value, or a missing status row, excludes the row.
            SQL &= ("  where (( " & gikbn1.ToString & " = 1 and (select ﾁｪｯｸF from 東単状況F where TUKI = tb1.TUKI and TCD = tb1.TCD and HCD = tb1.HCD and  DIV = 2) = 1)  or  (" &
                gikbn1.ToString & " = 2  And (Select ﾁｪｯｸF from 東単状況F where  NENDO = tb1.NENDO  And  TCD = tb1.TCD  And  HCD = tb1.HCD  And  DIV =  3)  = 1))  And  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  And  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString)
        End If

        ' A gikbn2 of 0 means no KBN filter, so all KBN values are listed.
        If gikbn2 <> 0 Then SQL &= ("  And  tb1.KBN =  " & gikbn2.ToString)
        ' An empty gskbn3 means no 正誤 filter. Otherwise single quotes are doubled so the value
        ' stays inside one SQL string literal.
        If gskbn3 <> "" Then SQL &= ("  And  tb1.正誤 =  '" & gskbn3.Replace("'", "''") & "'")

        ' Sorting by prefecture, insurer, KBN and error code groups the list per insurer and
        ' category.
        SQL &= ("  order by tb1.tcd,tb1.hcd,tb1.kbn,tb1.errcd")
        SQL &= (";")

        Try
            If PrintExec("ERR印2", SQL) Then
                ERR印2_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("ERR印2" & ex.Message, ex)
        End Try

    End Function
#End Region

#End Region

End Class
End Namespace
