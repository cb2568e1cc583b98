' Builds and sends three yearly print jobs, 別N印刷年11, 別N印刷年12 and 別N印刷年21. Each method assembles
' one SELECT over 別表N年 and hands it, with its report ID, to PrintExec. The three queries share the
' same joins, filter and computed columns, and differ only in which tb1 columns they list. They
' all read gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gikbn1 and cm, and none of them changes
' these, so they must be set before any call. Each method returns True only when PrintExec reports
' success, and rewraps any exception from it with the report ID.
Option Explicit On 
Option Strict Off

Imports System.Web
Imports System.Data.SqlClient

Imports System.Drawing.Printing

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 別N印刷年11
    ''' </summary>
    Public Function 別N印刷年11_Print() As Boolean
        別N印刷年11_Print = False
        ' The result stays False unless PrintExec succeeds. The SQL is built by appending
        ' fragments, so each fragment after the first carries its own leading comma or space.
        Dim strSQL As String = ""
        ' dt1 is computed once and used twice, as the stuki literal and as the date the gm3 join
        ' looks up, so both refer to the same day.
        Dim dt1 As DateTime

        strSQL = "select "

        ' Column groups are separated by blank lines. This method's list has no N_5 but does
        ' include N_101A to N_107A, which sets it apart from 別N印刷年12.
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.N_2 as tb1_N_2"
        strSQL = strSQL & ",tb1.N_3 as tb1_N_3"
        strSQL = strSQL & ",tb1.N_4 as tb1_N_4"
        strSQL = strSQL & ",tb1.N_12 as tb1_N_12"
        strSQL = strSQL & ",tb1.N_13 as tb1_N_13"
        strSQL = strSQL & ",tb1.N_14 as tb1_N_14"
        strSQL = strSQL & ",tb1.N_15 as tb1_N_15"
        strSQL = strSQL & ",tb1.N_22 as tb1_N_22"
        strSQL = strSQL & ",tb1.N_23 as tb1_N_23"
        strSQL = strSQL & ",tb1.N_24 as tb1_N_24"
        strSQL = strSQL & ",tb1.N_25 as tb1_N_25"
        strSQL = strSQL & ",tb1.N_32 as tb1_N_32"
        strSQL = strSQL & ",tb1.N_33 as tb1_N_33"
        strSQL = strSQL & ",tb1.N_34 as tb1_N_34"
        strSQL = strSQL & ",tb1.N_35 as tb1_N_35"
        strSQL = strSQL & ",tb1.N_42 as tb1_N_42"
        strSQL = strSQL & ",tb1.N_43 as tb1_N_43"
        strSQL = strSQL & ",tb1.N_44 as tb1_N_44"
        strSQL = strSQL & ",tb1.N_45 as tb1_N_45"
        strSQL = strSQL & ",tb1.N_52 as tb1_N_52"
        strSQL = strSQL & ",tb1.N_53 as tb1_N_53"
        strSQL = strSQL & ",tb1.N_54 as tb1_N_54"
        strSQL = strSQL & ",tb1.N_55 as tb1_N_55"
        strSQL = strSQL & ",tb1.N_62 as tb1_N_62"
        strSQL = strSQL & ",tb1.N_63 as tb1_N_63"
        strSQL = strSQL & ",tb1.N_64 as tb1_N_64"
        strSQL = strSQL & ",tb1.N_65 as tb1_N_65"
        strSQL = strSQL & ",tb1.N_41A as tb1_N_41A"
        strSQL = strSQL & ",tb1.N_42A as tb1_N_42A"
        strSQL = strSQL & ",tb1.N_43A as tb1_N_43A"
        strSQL = strSQL & ",tb1.N_44A as tb1_N_44A"
        strSQL = strSQL & ",tb1.N_82 as tb1_N_82"
        strSQL = strSQL & ",tb1.N_83 as tb1_N_83"
        strSQL = strSQL & ",tb1.N_84 as tb1_N_84"
        strSQL = strSQL & ",tb1.N_85 as tb1_N_85"
        strSQL = strSQL & ",tb1.N_901 as tb1_N_901"
        strSQL = strSQL & ",tb1.N_902 as tb1_N_902"
        strSQL = strSQL & ",tb1.N_903 as tb1_N_903"
        ' NENDO, TCD, HCD and 区分 are also the WHERE filter columns, so in each returned row they
        ' hold the filter values.
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"

        strSQL = strSQL & ",tb1.N_102 as tb1_N_102"
        strSQL = strSQL & ",tb1.N_103 as tb1_N_103"
        strSQL = strSQL & ",tb1.N_104 as tb1_N_104"
        strSQL = strSQL & ",tb1.N_105 as tb1_N_105"
        strSQL = strSQL & ",tb1.N_111 as tb1_N_111"
        strSQL = strSQL & ",tb1.N_112 as tb1_N_112"
        strSQL = strSQL & ",tb1.N_113 as tb1_N_113"
        strSQL = strSQL & ",tb1.N_114 as tb1_N_114"
        strSQL = strSQL & ",tb1.N_115 as tb1_N_115"

        strSQL = strSQL & ",tb1.N_91A as tb1_N_91A"
        strSQL = strSQL & ",tb1.N_92A as tb1_N_92A"
        strSQL = strSQL & ",tb1.N_93A as tb1_N_93A"
        strSQL = strSQL & ",tb1.N_94A as tb1_N_94A"

        strSQL = strSQL & ",tb1.N_45A as tb1_N_45A"
        strSQL = strSQL & ",tb1.N_46A as tb1_N_46A"
        strSQL = strSQL & ",tb1.N_47A as tb1_N_47A"
        strSQL = strSQL & ",tb1.N_48A as tb1_N_48A"

        ' This group is selected here and in 別N印刷年21, but not in 別N印刷年12.
        strSQL = strSQL & ",tb1.N_101A as tb1_N_101A"
        strSQL = strSQL & ",tb1.N_102A as tb1_N_102A"
        strSQL = strSQL & ",tb1.N_103A as tb1_N_103A"
        strSQL = strSQL & ",tb1.N_104A as tb1_N_104A"
        strSQL = strSQL & ",tb1.N_105A as tb1_N_105A"
        strSQL = strSQL & ",tb1.N_106A as tb1_N_106A"
        strSQL = strSQL & ",tb1.N_107A as tb1_N_107A"

        ' The eleven era labels are computed in VB, not SQL, and sent as constant string columns,
        ' so every row carries the same values. Wareki comes from cm.GetWareki for gﾈﾝﾄﾞ, and the
        ' rest from cm.GetWarekiR for gﾈﾝﾄﾞ shifted by whole years. Spaces are stripped from each
        ' result before it is quoted.
        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The digit suffix gives the year offset after gﾈﾝﾄﾞ; for example, Wareki3 is gﾈﾝﾄﾞ plus
        ' three years.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        ' A leading zero in the alias marks a negative offset; for example, Wareki03 is gﾈﾝﾄﾞ
        ' three years earlier.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        ' hm1.TNM and tm1.TNM share a column name, so the hm1_ and tm1_ aliases keep them apart in
        ' the result. Both come from left joins and are null when no matching master row exists.
        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' hm1_hcd uses oldhcd when it is positive and hcd otherwise, padded to three digits by
        ' to_char with 'FM000'. For example, oldhcd 12 gives "012", and oldhcd 0 with hcd 7 gives
        ' "007". A null oldhcd fails the > 0 test and falls through to hcd. With no hm1 row both
        ' values are null, and so is the result.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' These are era name and start date for three dates: gm1 for gﾈﾝﾄﾞ, gm2 for gﾈﾝｹﾞﾂ and gm3
        ' for dt1, matching the three GENGO joins below.
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        ' The 区分 label is computed once by cm.区分名表示2 from gikbn1 and gﾈﾝｹﾞﾂ, and sent as a
        ' constant column.
        strSQL = strSQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' dt1 is gﾈﾝｹﾞﾂ moved back three months when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 0, 1 to 299 or 999, and two
        ' months otherwise. With gﾈﾝｹﾞﾂ in month 6, a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ of 150 gives month 3, and 300
        ' gives month 4. DateAdd clamps a day past the target month's end to its last day. IIf
        ' evaluates both DateAdd calls and returns Object, hence the CDate.
        dt1 = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' stuki receives dt1 through the default culture-dependent date-to-string conversion, not
        ' the yyyyMMdd form used in the gm3 join, so its text follows the current culture.
        strSQL = strSQL & ",'" & dt1 & "' as stuki"

        ' Every join is a left join, so a 別表N年 row is returned even when no 保険者マスタ, 都道府県ﾏｽﾀ or
        ' GENGO row matches; the joined columns are then null.
        strSQL = strSQL & " from 別表N年 as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join matches rows whose SDATE to EDATE range contains the date. The date is
        ' written as eight-digit yyyyMMdd text, so text order equals date order. If several ranges
        ' contain the date, each tb1 row repeats once per match.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        ' gm2 looks up gﾈﾝｹﾞﾂ, which can fall in a different era from gﾈﾝﾄﾞ.
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' gm3 uses dt1, so its era follows the two- or three-month shift computed above.
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & dt1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt1.ToString("yyyyMMdd") & "'"

        ' TCD, HCD and 区分 are compared as bare numbers, while NENDO below is quoted.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        strSQL = strSQL & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' The literal 001 is read as the number 1. Combined with the HCD equality above, the query
        ' returns rows only for a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ from 1 to 887, and none for 0 or 999.
        strSQL = strSQL & " and   tb1.HCD between 001 and 887  "
        ' NENDO is compared with gﾈﾝﾄﾞ in its default string form, not the yyyyMMdd form used in
        ' the joins.
        strSQL = strSQL & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        strSQL = strSQL & " and   tb1.区分 =  " & gikbn1.ToString
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        ' Only PrintExec runs inside the Try. Exceptions raised earlier while building the SQL,
        ' such as from the cm calls, propagate without the report ID prefix.
        Try
            '---PrintExec(帳票ID, SQL文, 表題, 組織名, subreport1のSQL) 
            If PrintExec("別N印刷年11", strSQL) Then
                別N印刷年11_Print = True
            End If

        Catch ex As Exception
            ' The report ID is prefixed to the message with no separator, and the original
            ' exception is kept as InnerException so its stack trace survives.
            Throw New Exception("別N印刷年11" & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' 別N印刷年12
    ''' </summary>
    Public Function 別N印刷年12_Print() As Boolean
        別N印刷年12_Print = False
        ' This method follows the same flow as 別N印刷年11_Print; only its column list and report ID
        ' differ.
        Dim strSQL As String = ""
        Dim dt1 As DateTime

        strSQL = "select "

        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.N_2 as tb1_N_2"
        strSQL = strSQL & ",tb1.N_3 as tb1_N_3"
        strSQL = strSQL & ",tb1.N_4 as tb1_N_4"
        ' N_5 is selected only by this method among the three.
        strSQL = strSQL & ",tb1.N_5 as tb1_N_5"
        strSQL = strSQL & ",tb1.N_12 as tb1_N_12"
        strSQL = strSQL & ",tb1.N_13 as tb1_N_13"
        strSQL = strSQL & ",tb1.N_14 as tb1_N_14"
        strSQL = strSQL & ",tb1.N_15 as tb1_N_15"
        strSQL = strSQL & ",tb1.N_22 as tb1_N_22"
        strSQL = strSQL & ",tb1.N_23 as tb1_N_23"
        strSQL = strSQL & ",tb1.N_24 as tb1_N_24"
        strSQL = strSQL & ",tb1.N_25 as tb1_N_25"
        strSQL = strSQL & ",tb1.N_32 as tb1_N_32"
        strSQL = strSQL & ",tb1.N_33 as tb1_N_33"
        strSQL = strSQL & ",tb1.N_34 as tb1_N_34"
        strSQL = strSQL & ",tb1.N_35 as tb1_N_35"
        strSQL = strSQL & ",tb1.N_42 as tb1_N_42"
        strSQL = strSQL & ",tb1.N_43 as tb1_N_43"
        strSQL = strSQL & ",tb1.N_44 as tb1_N_44"
        strSQL = strSQL & ",tb1.N_45 as tb1_N_45"
        strSQL = strSQL & ",tb1.N_52 as tb1_N_52"
        strSQL = strSQL & ",tb1.N_53 as tb1_N_53"
        strSQL = strSQL & ",tb1.N_54 as tb1_N_54"
        strSQL = strSQL & ",tb1.N_55 as tb1_N_55"
        strSQL = strSQL & ",tb1.N_62 as tb1_N_62"
        strSQL = strSQL & ",tb1.N_63 as tb1_N_63"
        strSQL = strSQL & ",tb1.N_64 as tb1_N_64"
        strSQL = strSQL & ",tb1.N_65 as tb1_N_65"
        strSQL = strSQL & ",tb1.N_41A as tb1_N_41A"
        strSQL = strSQL & ",tb1.N_42A as tb1_N_42A"
        strSQL = strSQL & ",tb1.N_43A as tb1_N_43A"
        strSQL = strSQL & ",tb1.N_44A as tb1_N_44A"
        strSQL = strSQL & ",tb1.N_82 as tb1_N_82"
        strSQL = strSQL & ",tb1.N_83 as tb1_N_83"
        strSQL = strSQL & ",tb1.N_84 as tb1_N_84"
        strSQL = strSQL & ",tb1.N_85 as tb1_N_85"
        strSQL = strSQL & ",tb1.N_901 as tb1_N_901"
        strSQL = strSQL & ",tb1.N_902 as tb1_N_902"
        strSQL = strSQL & ",tb1.N_903 as tb1_N_903"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"

        strSQL = strSQL & ",tb1.N_102 as tb1_N_102"
        strSQL = strSQL & ",tb1.N_103 as tb1_N_103"
        strSQL = strSQL & ",tb1.N_104 as tb1_N_104"
        strSQL = strSQL & ",tb1.N_105 as tb1_N_105"
        strSQL = strSQL & ",tb1.N_111 as tb1_N_111"
        strSQL = strSQL & ",tb1.N_112 as tb1_N_112"
        strSQL = strSQL & ",tb1.N_113 as tb1_N_113"
        strSQL = strSQL & ",tb1.N_114 as tb1_N_114"
        strSQL = strSQL & ",tb1.N_115 as tb1_N_115"

        strSQL = strSQL & ",tb1.N_91A as tb1_N_91A"
        strSQL = strSQL & ",tb1.N_92A as tb1_N_92A"
        strSQL = strSQL & ",tb1.N_93A as tb1_N_93A"
        strSQL = strSQL & ",tb1.N_94A as tb1_N_94A"

        strSQL = strSQL & ",tb1.N_45A as tb1_N_45A"
        strSQL = strSQL & ",tb1.N_46A as tb1_N_46A"
        strSQL = strSQL & ",tb1.N_47A as tb1_N_47A"
        ' Unlike the other two methods, no N_101A to N_107A group follows, so the query sent as
        ' 別N印刷年12 has none of those columns.
        strSQL = strSQL & ",tb1.N_48A as tb1_N_48A"

        ' The era labels use the same offsets as in 別N印刷年11_Print: Wareki for gﾈﾝﾄﾞ itself, and
        ' one to five years either side.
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
        ' The three-digit code falls back from oldhcd to hcd exactly as in 別N印刷年11_Print.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        strSQL = strSQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' The shift rule is the same as in the other methods: three months back for a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' of 0, 1 to 299 or 999, and two months otherwise.
        dt1 = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        strSQL = strSQL & ",'" & dt1 & "' as stuki"

        strSQL = strSQL & " from 別表N年 as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' This join must use the same dt1 as the stuki column above, so that both describe one
        ' date.
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & dt1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt1.ToString("yyyyMMdd") & "'"

        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        strSQL = strSQL & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' Together with the HCD equality, this bound yields no rows for a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ outside 1
        ' to 887.
        strSQL = strSQL & " and   tb1.HCD between 001 and 887  "
        strSQL = strSQL & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        strSQL = strSQL & " and   tb1.区分 =  " & gikbn1.ToString
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        ' Errors thrown by cm while the SQL was being built have already escaped before this
        ' point.
        Try
            '---PrintExec(帳票ID, SQL文, 表題, 組織名, subreport1のSQL) 
            If PrintExec("別N印刷年12", strSQL) Then
                別N印刷年12_Print = True
            End If

        Catch ex As Exception
            ' As in the other methods, the report ID 別N印刷年12 is prepended to the message and the
            ' original exception is kept as the inner exception.
            Throw New Exception("別N印刷年12" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 別N印刷年21
    ''' </summary>
    Public Function 別N印刷年21_Print() As Boolean
        別N印刷年21_Print = False
        ' This query is the 別N印刷年11 column list plus N_61A to N_64A, sent under the report ID
        ' 別N印刷年21.
        Dim strSQL As String = ""
        Dim dt1 As DateTime

        strSQL = "select "

        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.N_2 as tb1_N_2"
        strSQL = strSQL & ",tb1.N_3 as tb1_N_3"
        strSQL = strSQL & ",tb1.N_4 as tb1_N_4"
        strSQL = strSQL & ",tb1.N_12 as tb1_N_12"
        strSQL = strSQL & ",tb1.N_13 as tb1_N_13"
        strSQL = strSQL & ",tb1.N_14 as tb1_N_14"
        strSQL = strSQL & ",tb1.N_15 as tb1_N_15"
        strSQL = strSQL & ",tb1.N_22 as tb1_N_22"
        strSQL = strSQL & ",tb1.N_23 as tb1_N_23"
        strSQL = strSQL & ",tb1.N_24 as tb1_N_24"
        strSQL = strSQL & ",tb1.N_25 as tb1_N_25"
        strSQL = strSQL & ",tb1.N_32 as tb1_N_32"
        strSQL = strSQL & ",tb1.N_33 as tb1_N_33"
        strSQL = strSQL & ",tb1.N_34 as tb1_N_34"
        strSQL = strSQL & ",tb1.N_35 as tb1_N_35"
        strSQL = strSQL & ",tb1.N_42 as tb1_N_42"
        strSQL = strSQL & ",tb1.N_43 as tb1_N_43"
        strSQL = strSQL & ",tb1.N_44 as tb1_N_44"
        strSQL = strSQL & ",tb1.N_45 as tb1_N_45"
        strSQL = strSQL & ",tb1.N_52 as tb1_N_52"
        strSQL = strSQL & ",tb1.N_53 as tb1_N_53"
        strSQL = strSQL & ",tb1.N_54 as tb1_N_54"
        strSQL = strSQL & ",tb1.N_55 as tb1_N_55"
        strSQL = strSQL & ",tb1.N_62 as tb1_N_62"
        strSQL = strSQL & ",tb1.N_63 as tb1_N_63"
        strSQL = strSQL & ",tb1.N_64 as tb1_N_64"
        strSQL = strSQL & ",tb1.N_65 as tb1_N_65"
        strSQL = strSQL & ",tb1.N_41A as tb1_N_41A"
        strSQL = strSQL & ",tb1.N_42A as tb1_N_42A"
        strSQL = strSQL & ",tb1.N_43A as tb1_N_43A"
        strSQL = strSQL & ",tb1.N_44A as tb1_N_44A"
        strSQL = strSQL & ",tb1.N_82 as tb1_N_82"
        strSQL = strSQL & ",tb1.N_83 as tb1_N_83"
        strSQL = strSQL & ",tb1.N_84 as tb1_N_84"
        strSQL = strSQL & ",tb1.N_85 as tb1_N_85"
        strSQL = strSQL & ",tb1.N_901 as tb1_N_901"
        strSQL = strSQL & ",tb1.N_902 as tb1_N_902"
        strSQL = strSQL & ",tb1.N_903 as tb1_N_903"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"

        strSQL = strSQL & ",tb1.N_102 as tb1_N_102"
        strSQL = strSQL & ",tb1.N_103 as tb1_N_103"
        strSQL = strSQL & ",tb1.N_104 as tb1_N_104"
        strSQL = strSQL & ",tb1.N_105 as tb1_N_105"
        strSQL = strSQL & ",tb1.N_111 as tb1_N_111"
        strSQL = strSQL & ",tb1.N_112 as tb1_N_112"
        strSQL = strSQL & ",tb1.N_113 as tb1_N_113"
        strSQL = strSQL & ",tb1.N_114 as tb1_N_114"
        strSQL = strSQL & ",tb1.N_115 as tb1_N_115"

        strSQL = strSQL & ",tb1.N_91A as tb1_N_91A"
        strSQL = strSQL & ",tb1.N_92A as tb1_N_92A"
        strSQL = strSQL & ",tb1.N_93A as tb1_N_93A"
        strSQL = strSQL & ",tb1.N_94A as tb1_N_94A"

        strSQL = strSQL & ",tb1.N_45A as tb1_N_45A"
        strSQL = strSQL & ",tb1.N_46A as tb1_N_46A"
        strSQL = strSQL & ",tb1.N_47A as tb1_N_47A"
        strSQL = strSQL & ",tb1.N_48A as tb1_N_48A"

        strSQL = strSQL & ",tb1.N_101A as tb1_N_101A"
        strSQL = strSQL & ",tb1.N_102A as tb1_N_102A"
        strSQL = strSQL & ",tb1.N_103A as tb1_N_103A"
        strSQL = strSQL & ",tb1.N_104A as tb1_N_104A"
        strSQL = strSQL & ",tb1.N_105A as tb1_N_105A"
        strSQL = strSQL & ",tb1.N_106A as tb1_N_106A"
        strSQL = strSQL & ",tb1.N_107A as tb1_N_107A"

        ' N_61A to N_64A appear only in this method's query.
        strSQL = strSQL & ",tb1.N_61A as tb1_N_61A"
        strSQL = strSQL & ",tb1.N_62A as tb1_N_62A"
        strSQL = strSQL & ",tb1.N_63A as tb1_N_63A"
        strSQL = strSQL & ",tb1.N_64A as tb1_N_64A"

        ' These are constant label columns, repeated on every row, as in the other two methods.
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
        ' oldhcd wins when positive, and hcd is used otherwise, both padded to three digits.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        strSQL = strSQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' dt1 depends on gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ only, so all three methods give the same dt1 for
        ' the same inputs.
        dt1 = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        strSQL = strSQL & ",'" & dt1 & "' as stuki"

        strSQL = strSQL & " from 別表N年 as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' If no GENGO range contains dt1, the gm3 columns come back null while the row is still
        ' returned.
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & dt1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt1.ToString("yyyyMMdd") & "'"

        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        strSQL = strSQL & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' A gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ outside 1 to 887 makes this query return nothing.
        strSQL = strSQL & " and   tb1.HCD between 001 and 887  "
        strSQL = strSQL & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        strSQL = strSQL & " and   tb1.区分 =  " & gikbn1.ToString
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        ' The result becomes True only on a True return from PrintExec; a False return leaves it
        ' False without an exception.
        Try
            '---PrintExec(帳票ID, SQL文, 表題, 組織名, subreport1のSQL) 
            If PrintExec("別N印刷年21", strSQL) Then
                別N印刷年21_Print = True
            End If

        Catch ex As Exception
            ' The rethrown exception carries the report ID 別N印刷年21 before the original message,
            ' with the original as its inner exception.
            Throw New Exception("別N印刷年21" & ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
