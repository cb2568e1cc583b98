' Builds and runs SQL for two print jobs on the page class. Each function concatenates one SELECT
' over a single data table, adds era-label literals and era lookups derived from the shared
' globals gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ, and filters by gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ. The finished text goes
' to PrintExec under a job key. Those globals and the cm helper must be set before either function
' is called, because every literal and filter is read from them at build time.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlTypes
Imports System.Security.AccessControl
Imports Microsoft.Reporting.WebForms
Imports System.Security.Cryptography
Imports System.Web.SessionState
Imports System.Drawing.Drawing2D

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    '減免短期入所療養介護費(TBU5,TBU5)
    Public Function 別U印刷01_Print() As Boolean
        ' Stays False unless PrintExec reports success, so a False return means the print call ran
        ' but did not succeed.
        Dim bRtn As Boolean = False
        Dim strSQL As String = ""

        ' Every table column is given a tb1_ alias so it cannot collide with the hm1, tm1 and gm
        ' columns joined below; the aliases are the names the result set carries into PrintExec.
        strSQL = "select "
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.U_21 as tb1_U_21"
        strSQL = strSQL & ",tb1.U_26 as tb1_U_26"
        strSQL = strSQL & ",tb1.U_27 as tb1_U_27"
        strSQL = strSQL & ",tb1.U_28 as tb1_U_28"
        strSQL = strSQL & ",tb1.U_29 as tb1_U_29"
        strSQL = strSQL & ",tb1.U_30 as tb1_U_30"
        strSQL = strSQL & ",tb1.U_31 as tb1_U_31"
        strSQL = strSQL & ",tb1.U_32 as tb1_U_32"
        strSQL = strSQL & ",tb1.U_33 as tb1_U_33"
        strSQL = strSQL & ",tb1.U_34 as tb1_U_34"
        strSQL = strSQL & ",tb1.U_35 as tb1_U_35"
        strSQL = strSQL & ",tb1.U_36 as tb1_U_36"
        strSQL = strSQL & ",tb1.U_37 as tb1_U_37"
        strSQL = strSQL & ",tb1.U_38 as tb1_U_38"
        strSQL = strSQL & ",tb1.U_39 as tb1_U_39"
        strSQL = strSQL & ",tb1.U_40 as tb1_U_40"
        strSQL = strSQL & ",tb1.U_41 as tb1_U_41"
        strSQL = strSQL & ",tb1.U_42 as tb1_U_42"
        strSQL = strSQL & ",tb1.U_43 as tb1_U_43"
        strSQL = strSQL & ",tb1.U_48 as tb1_U_48"
        strSQL = strSQL & ",tb1.U_49 as tb1_U_49"
        strSQL = strSQL & ",tb1.U_50 as tb1_U_50"
        strSQL = strSQL & ",tb1.U_51 as tb1_U_51"
        strSQL = strSQL & ",tb1.U_55 as tb1_U_55"
        strSQL = strSQL & ",tb1.U_56 as tb1_U_56"
        strSQL = strSQL & ",tb1.U_60 as tb1_U_60"
        strSQL = strSQL & ",tb1.U_61 as tb1_U_61"
        strSQL = strSQL & ",tb1.U_66 as tb1_U_66"
        strSQL = strSQL & ",tb1.U_75 as tb1_U_75"
        strSQL = strSQL & ",tb1.U_91 as tb1_U_91"
        strSQL = strSQL & ",tb1.U_900 as tb1_U_900"
        strSQL = strSQL & ",tb1.U_901 as tb1_U_901"
        strSQL = strSQL & ",tb1.U_902 as tb1_U_902"
        strSQL = strSQL & ",tb1.U_903 as tb1_U_903"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.U_44 as tb1_U_44"
        strSQL = strSQL & ",tb1.U_45 as tb1_U_45"
        strSQL = strSQL & ",tb1.U_46 as tb1_U_46"
        strSQL = strSQL & ",tb1.U_47 as tb1_U_47"
        strSQL = strSQL & ",tb1.U_1 as tb1_U_1"
        strSQL = strSQL & ",tb1.U_2 as tb1_U_2"
        strSQL = strSQL & ",tb1.U_3 as tb1_U_3"
        strSQL = strSQL & ",tb1.U_4 as tb1_U_4"
        strSQL = strSQL & ",tb1.U_5 as tb1_U_5"
        strSQL = strSQL & ",tb1.U_92 as tb1_U_92"
        strSQL = strSQL & ",tb1.U_93 as tb1_U_93"
        strSQL = strSQL & ",tb1.U_94 as tb1_U_94"
        strSQL = strSQL & ",tb1.U_95 as tb1_U_95"
        strSQL = strSQL & ",tb1.U_71 as tb1_U_71"
        strSQL = strSQL & ",tb1.U_72 as tb1_U_72"
        strSQL = strSQL & ",tb1.U_73 as tb1_U_73"
        strSQL = strSQL & ",tb1.U_74 as tb1_U_74"
        strSQL = strSQL & ",tb1.U_81 as tb1_U_81"
        strSQL = strSQL & ",tb1.U_82 as tb1_U_82"
        strSQL = strSQL & ",tb1.U_83 as tb1_U_83"
        strSQL = strSQL & ",tb1.U_84 as tb1_U_84"
        strSQL = strSQL & ",tb1.U_85 as tb1_U_85"

        ' Eleven era labels are embedded as quoted constants, so every row carries the same
        ' values: the base year from GetWareki, and the years one to five before and after it from
        ' GetWarekiR, with all spaces stripped.
        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer number when it is positive and otherwise uses the current one,
        ' zero-padded to three digits (oldhcd 12 gives "012"). When oldhcd is 0 or null the
        ' comparison is not true, so hcd is used instead.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        '追加20140808
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        ' Era name and start date are returned for three dates: the fiscal year (gm1), the target
        ' month (gm2) and the start month (gm3).
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"
        '追加20170704
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The start month depends on the insurer number. For 1–299, 0 or 999 it is three months
        ' before gﾈﾝｹﾞﾂ; otherwise it is two months before. With gﾈﾝｹﾞﾂ = 2021/4/1, insurer 150
        ' gives 2021/1/1 and insurer 400 gives 2021/2/1. The literal uses CStr, so its text
        ' follows the current culture's date format. The era join below uses yyyyMMdd instead.
        strSQL = strSQL & ",'" & CStr(stuki) & "' as stuki"

        ' The left joins keep the data row even when no insurer, prefecture or era row matches;
        ' the joined columns are then null. Each era join matches a GENGO row whose SDATE..EDATE
        ' range contains the date. The dates are compared as yyyyMMdd strings, so string order
        ' equals date order.
        strSQL = strSQL & " from 別表U as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        '追加20140808
        '年度の月日(例：2014/4/1)にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        '年月(例：2021/4/1)にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        '集計開始月にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        '追加20140808
        strSQL = strSQL & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' The TUKI filter above compares against gﾈﾝｹﾞﾂ in its default string form, not yyyyMMdd,
        ' so stored TUKI values must match that form. With TCD and HCD fixed, at most one
        ' insurer's rows for that month are returned.
        strSQL = strSQL & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' Because HCD is already fixed to gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, this range means rows are returned only
        ' when that number lies between 1 and 887. For 0 or 999 the query returns nothing,
        ' although stuki still takes its three-month branch for them.
        strSQL = strSQL & "  and   tb1.HCD between 001 and 887"

        '保険者用
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        ' Only an exception is wrapped here; a False result from PrintExec passes through as a
        ' False return.
        Try
            If PrintExec("別U印刷01", strSQL) Then
                bRtn = True
            End If
        Catch ex As Exception
            ' The job key is prefixed directly to the message with no separator, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("別U印刷01" & ex.Message, ex)
        End Try
        Return bRtn
    End Function

    '施設入所台帳印刷(V)
    Public Function 入老印刷3_Print() As Boolean
        ' Same flow as the function above, but it reads the 入所老人 table and prints under the key
        ' 入老印刷3.
        Dim bRtn As Boolean = False
        Dim strSQL As String = ""

        ' The W columns are aliased with the same tb1_ prefix so the era, insurer and prefecture
        ' columns appended below keep distinct names.
        strSQL = "select "
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.W901 as tb1_W901"
        strSQL = strSQL & ",tb1.W902 as tb1_W902"
        strSQL = strSQL & ",tb1.W903 as tb1_W903"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.W1 as tb1_W1"
        strSQL = strSQL & ",tb1.W51 as tb1_W51"
        strSQL = strSQL & ",tb1.W4 as tb1_W4"
        strSQL = strSQL & ",tb1.W5 as tb1_W5"
        strSQL = strSQL & ",tb1.W52 as tb1_W52"
        strSQL = strSQL & ",tb1.W6 as tb1_W6"
        strSQL = strSQL & ",tb1.W97 as tb1_W97"
        strSQL = strSQL & ",tb1.W7 as tb1_W7"
        strSQL = strSQL & ",tb1.W8 as tb1_W8"
        strSQL = strSQL & ",tb1.W53 as tb1_W53"
        strSQL = strSQL & ",tb1.W54 as tb1_W54"
        strSQL = strSQL & ",tb1.W55 as tb1_W55"
        strSQL = strSQL & ",tb1.W56 as tb1_W56"
        strSQL = strSQL & ",tb1.W57 as tb1_W57"
        strSQL = strSQL & ",tb1.W59 as tb1_W59"
        strSQL = strSQL & ",tb1.W60 as tb1_W60"
        strSQL = strSQL & ",tb1.W61 as tb1_W61"
        strSQL = strSQL & ",tb1.W62 as tb1_W62"
        strSQL = strSQL & ",tb1.W63 as tb1_W63"
        strSQL = strSQL & ",tb1.W65 as tb1_W65"
        strSQL = strSQL & ",tb1.W25 as tb1_W25"
        strSQL = strSQL & ",tb1.W26 as tb1_W26"
        strSQL = strSQL & ",tb1.W27 as tb1_W27"
        strSQL = strSQL & ",tb1.W28 as tb1_W28"
        strSQL = strSQL & ",tb1.W30 as tb1_W30"
        strSQL = strSQL & ",tb1.W32 as tb1_W32"
        strSQL = strSQL & ",tb1.W33 as tb1_W33"
        strSQL = strSQL & ",tb1.W34 as tb1_W34"
        strSQL = strSQL & ",tb1.W35 as tb1_W35"
        strSQL = strSQL & ",tb1.W37 as tb1_W37"

        ' The era labels, the insurer formatting and the GENGO columns are built exactly as in
        ' 別U印刷01, so a change to one function's label set usually needs the same change here.
        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        '追加20140808
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"
        '追加20170704
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Uses the same start-month rule: three months back for insurer 1–299, 0 or 999, and two
        ' months back otherwise.
        strSQL = strSQL & ",'" & CStr(stuki) & "' as stuki"

        ' The same three GENGO left joins follow, keyed on the fiscal-year date, the target month
        ' and stuki.
        strSQL = strSQL & " from 入所老人 as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        '追加20140808
        '年度の月日(例：2014/4/1)にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        '年月(例：2021/4/1)にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        '集計開始月にて一致する元号を取得
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        '追加20140808
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        ' Unlike 別U印刷01, there is no 1–887 range check, so insurer numbers 0 and 999 can return
        ' rows from this table.
        strSQL = strSQL & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' NENDO is matched as well as TUKI, so a row is returned only when its stored month and
        ' fiscal year both equal the globals' default string forms.
        strSQL = strSQL & "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        '保険者用
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        Try
            ' A True result from PrintExec is the only way bRtn becomes True.
            If PrintExec("入老印刷3", strSQL) Then
                bRtn = True
            End If
        Catch ex As Exception
            ' Rethrown with the 入老印刷3 key prefixed, so callers can tell which job failed.
            Throw New Exception("入老印刷3" & ex.Message, ex)
        End Try
        ' False means PrintExec returned False without throwing.
        Return bRtn
    End Function

End Class
End Namespace
