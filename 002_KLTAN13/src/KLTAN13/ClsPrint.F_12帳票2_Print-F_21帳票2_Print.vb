' Prints two reports, each by building one SQL select over a per-report table (FC_01 or FC_02) and
' passing it with a report name to PrintExec. Both functions filter on the same shared selection
' values: gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and gikbn1. Era labels and shifted dates are worked
' out in VB and written into the SQL as literal columns, so every row carries the same values.
' Insurer, prefecture and GENGO data come in through left joins. The two functions differ only in
' the table, the FC1_/FC2_ column prefix, the DIV range (5–8 versus 1–4) and the report name.
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient
Imports KLTAN13.Login

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when PrintExec reports success for "F_12帳票2". A PrintExec return of False
    ''' gives False, and any exception is rethrown with the report name prefixed.
    ''' </summary>
    Public Function F_12帳票2_Print() As Boolean

        ' Starts the result as False, so every path except a successful PrintExec returns False.
        F_12帳票2_Print = False
        Dim sql As String = ""
        ' Each source column is aliased with a tb1_ prefix, which keeps it distinct from
        ' same-named joined columns: TCD exists in tb1, hm1 and tm1, and TNM exists in both hm1
        ' and tm1.
        sql = "select "
        sql &= " tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.FC1_011 as tb1_FC1_011"
        sql &= ",tb1.FC1_012 as tb1_FC1_012"
        sql &= ",tb1.FC1_013 as tb1_FC1_013"
        sql &= ",tb1.FC1_014 as tb1_FC1_014"
        sql &= ",tb1.FC1_015 as tb1_FC1_015"
        sql &= ",tb1.FC1_016 as tb1_FC1_016"
        sql &= ",tb1.FC1_018 as tb1_FC1_018"
        sql &= ",tb1.FC1_020 as tb1_FC1_020"
        sql &= ",tb1.FC1_021 as tb1_FC1_021"
        sql &= ",tb1.FC1_022 as tb1_FC1_022"
        sql &= ",tb1.FC1_023 as tb1_FC1_023"
        sql &= ",tb1.FC1_024 as tb1_FC1_024"
        sql &= ",tb1.FC1_025 as tb1_FC1_025"
        sql &= ",tb1.FC1_026 as tb1_FC1_026"
        sql &= ",tb1.FC1_028 as tb1_FC1_028"
        sql &= ",tb1.FC1_030 as tb1_FC1_030"
        sql &= ",tb1.FC1_031 as tb1_FC1_031"
        sql &= ",tb1.FC1_032 as tb1_FC1_032"
        sql &= ",tb1.FC1_033 as tb1_FC1_033"
        sql &= ",tb1.FC1_034 as tb1_FC1_034"
        sql &= ",tb1.FC1_035 as tb1_FC1_035"
        sql &= ",tb1.FC1_036 as tb1_FC1_036"
        sql &= ",tb1.FC1_038 as tb1_FC1_038"
        sql &= ",tb1.FC1_040 as tb1_FC1_040"
        sql &= ",tb1.FC1_041 as tb1_FC1_041"
        sql &= ",tb1.FC1_042 as tb1_FC1_042"
        sql &= ",tb1.FC1_043 as tb1_FC1_043"
        sql &= ",tb1.FC1_044 as tb1_FC1_044"
        sql &= ",tb1.FC1_045 as tb1_FC1_045"
        sql &= ",tb1.FC1_046 as tb1_FC1_046"
        sql &= ",tb1.FC1_048 as tb1_FC1_048"
        sql &= ",tb1.FC1_050 as tb1_FC1_050"
        sql &= ",tb1.FC1_051 as tb1_FC1_051"
        sql &= ",tb1.FC1_052 as tb1_FC1_052"
        sql &= ",tb1.FC1_053 as tb1_FC1_053"
        sql &= ",tb1.FC1_054 as tb1_FC1_054"
        sql &= ",tb1.FC1_055 as tb1_FC1_055"
        sql &= ",tb1.FC1_056 as tb1_FC1_056"
        sql &= ",tb1.FC1_058 as tb1_FC1_058"
        sql &= ",tb1.FC1_060 as tb1_FC1_060"
        sql &= ",tb1.FC1_061 as tb1_FC1_061"
        sql &= ",tb1.FC1_062 as tb1_FC1_062"
        sql &= ",tb1.FC1_063 as tb1_FC1_063"
        sql &= ",tb1.FC1_064 as tb1_FC1_064"
        sql &= ",tb1.FC1_065 as tb1_FC1_065"
        sql &= ",tb1.FC1_066 as tb1_FC1_066"
        sql &= ",tb1.FC1_068 as tb1_FC1_068"
        sql &= ",tb1.FC1_070 as tb1_FC1_070"
        sql &= ",tb1.FC1_071 as tb1_FC1_071"
        sql &= ",tb1.FC1_072 as tb1_FC1_072"
        sql &= ",tb1.FC1_073 as tb1_FC1_073"
        sql &= ",tb1.FC1_074 as tb1_FC1_074"
        sql &= ",tb1.FC1_075 as tb1_FC1_075"
        sql &= ",tb1.FC1_076 as tb1_FC1_076"
        sql &= ",tb1.FC1_078 as tb1_FC1_078"
        sql &= ",tb1.FC1_080 as tb1_FC1_080"
        sql &= ",tb1.FC1_081 as tb1_FC1_081"
        sql &= ",tb1.FC1_082 as tb1_FC1_082"
        sql &= ",tb1.FC1_083 as tb1_FC1_083"
        sql &= ",tb1.FC1_084 as tb1_FC1_084"
        sql &= ",tb1.FC1_085 as tb1_FC1_085"
        sql &= ",tb1.FC1_086 as tb1_FC1_086"
        sql &= ",tb1.FC1_088 as tb1_FC1_088"
        sql &= ",tb1.FC1_090 as tb1_FC1_090"
        sql &= ",tb1.FC1_091 as tb1_FC1_091"
        sql &= ",tb1.FC1_092 as tb1_FC1_092"
        sql &= ",tb1.FC1_093 as tb1_FC1_093"
        sql &= ",tb1.FC1_094 as tb1_FC1_094"
        sql &= ",tb1.FC1_095 as tb1_FC1_095"
        sql &= ",tb1.FC1_096 as tb1_FC1_096"
        sql &= ",tb1.FC1_098 as tb1_FC1_098"
        sql &= ",tb1.FC1_101 as tb1_FC1_101"
        sql &= ",tb1.FC1_102 as tb1_FC1_102"
        sql &= ",tb1.FC1_103 as tb1_FC1_103"
        sql &= ",tb1.FC1_104 as tb1_FC1_104"
        sql &= ",tb1.FC1_105 as tb1_FC1_105"
        sql &= ",tb1.FC1_106 as tb1_FC1_106"
        sql &= ",tb1.FC1_108 as tb1_FC1_108"
        ' The result columns are not in numeric order: DIV comes between the _x8 columns and the
        ' _x9 columns (FC1_019 … FC1_109), which are selected last.
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.FC1_019 as tb1_FC1_019"
        sql &= ",tb1.FC1_029 as tb1_FC1_029"
        sql &= ",tb1.FC1_039 as tb1_FC1_039"
        sql &= ",tb1.FC1_049 as tb1_FC1_049"
        sql &= ",tb1.FC1_059 as tb1_FC1_059"
        sql &= ",tb1.FC1_069 as tb1_FC1_069"
        sql &= ",tb1.FC1_079 as tb1_FC1_079"
        sql &= ",tb1.FC1_089 as tb1_FC1_089"
        sql &= ",tb1.FC1_099 as tb1_FC1_099"
        sql &= ",tb1.FC1_109 as tb1_FC1_109"
        ' Wareki uses GetWareki on gﾈﾝﾄﾞ, while Wareki1–5 and Wareki01–05 use GetWarekiR on gﾈﾝﾄﾞ
        ' shifted by +1…+5 and −1…−5 years. For example, Wareki3 is for gﾈﾝﾄﾞ plus three years.
        ' Spaces are stripped before the text is quoted into the SQL.
        sql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"
        ' The zero-padded insurer code uses oldhcd when it is greater than zero and hcd otherwise.
        ' For example, oldhcd 7 gives '007', while oldhcd 0 or NULL falls to hcd, and hcd 42 gives
        ' '042'. FM suppresses the sign padding that to_char would otherwise add.
        sql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 give the era name and era start date for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki
        ' respectively. Because they are left joins, a date with no matching era yields NULLs
        ' rather than dropping the row.
        sql &= ", gm1.GENGO as gm1_GENGO"
        sql &= ", gm1.SDATE as gm1_SDATE"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"
        sql &= ", gm3.GENGO as gm3_GENGO"
        sql &= ", gm3.SDATE as gm3_SDATE"
        ' The Date gﾈﾝｹﾞﾂ is compared with the string "2002/06/01", which VB converts to a date.
        ' Months before June 2002 go back two months, and later months go back three. Worked
        ' example: 2002/05/01 becomes 2002/03/01, and 2002/06/01 also becomes 2002/03/01. The
        ' resulting Date is written with the default Date-to-string conversion.
        sql &= ",'" & If(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"

        ' The category label comes from cm.区分名表示2 using the same gikbn1 and gﾈﾝｹﾞﾂ that filter the
        ' rows, so the label matches the selected data.
        sql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' stuki goes back three months when the insurer number is 0, 1–299 or 999, and two months
        ' otherwise. For example, with gﾈﾝｹﾞﾂ 2020/04/01, insurer 150 gives 2020/01/01 and insurer
        ' 300 gives 2020/02/01. IIf evaluates both DateAdd calls and returns an Object that is
        ' converted to Date.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The same stuki feeds both this column and the gm3 join, so the era shown always belongs
        ' to the date shown. Here it is written with the default Date format, while the join below
        ' uses yyyyMMdd.
        sql &= ",'" & stuki & "' as stuki"

        ' FC_01 supplies the FC1_ columns; the F_21 report reads the same layout with FC2_ names
        ' from FC_02.
        sql &= " from FC_01 as tb1"

        ' The insurer master is matched on both prefecture and insurer code, and the prefecture
        ' master on prefecture code alone. Because these are left joins, a missing master row
        ' leaves NULL names but keeps the data row.
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era whose SDATE–EDATE range contains the given date, written
        ' as an eight-digit yyyyMMdd string. With that fixed-width form, string comparison follows
        ' calendar order.
        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The numeric keys are concatenated unquoted and TUKI is quoted. The inclusive DIV range
        ' 5–8 gives this report at most the rows for those four divisions.
        sql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 5 and 8"
        ' Rows come out ordered by DIV (5, 6, 7, 8), and this query sets no other order.
        sql &= " ORDER BY  tb1.DIV ASC"
        sql &= ";"

        Try
            ' PrintExec receives the report name together with the finished SQL, and its Boolean
            ' result decides this function's return value.
            If PrintExec("F_12帳票2", sql) Then
                F_12帳票2_Print = True
            End If
        Catch ex As Exception
            ' The report name is prepended to the message with no separator, and the original
            ' exception is kept as InnerException so its stack trace survives.
            Throw New Exception("F_12帳票2" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Has the same structure and return rules as F_12帳票2_Print but reads FC_02 with DIV 1–4 and
    ''' prints "F_21帳票2". Any change to the shared parts, such as the era columns, stuki or the
    ''' joins, has to be made in both functions to keep the reports consistent.
    ''' </summary>
    Public Function F_21帳票2_Print() As Boolean
        ' False stays the result unless PrintExec succeeds.
        F_21帳票2_Print = False
        Dim sql As String = ""
        sql = "select "
        sql &= " tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.区分 as tb1_区分"
        ' The FC2_ columns follow the same numbering and order as the FC1_ list, including the _x9
        ' group placed after DIV.
        sql &= ",tb1.FC2_011 as tb1_FC2_011"
        sql &= ",tb1.FC2_012 as tb1_FC2_012"
        sql &= ",tb1.FC2_013 as tb1_FC2_013"
        sql &= ",tb1.FC2_014 as tb1_FC2_014"
        sql &= ",tb1.FC2_015 as tb1_FC2_015"
        sql &= ",tb1.FC2_016 as tb1_FC2_016"
        sql &= ",tb1.FC2_018 as tb1_FC2_018"
        sql &= ",tb1.FC2_020 as tb1_FC2_020"
        sql &= ",tb1.FC2_021 as tb1_FC2_021"
        sql &= ",tb1.FC2_022 as tb1_FC2_022"
        sql &= ",tb1.FC2_023 as tb1_FC2_023"
        sql &= ",tb1.FC2_024 as tb1_FC2_024"
        sql &= ",tb1.FC2_025 as tb1_FC2_025"
        sql &= ",tb1.FC2_026 as tb1_FC2_026"
        sql &= ",tb1.FC2_028 as tb1_FC2_028"
        sql &= ",tb1.FC2_030 as tb1_FC2_030"
        sql &= ",tb1.FC2_031 as tb1_FC2_031"
        sql &= ",tb1.FC2_032 as tb1_FC2_032"
        sql &= ",tb1.FC2_033 as tb1_FC2_033"
        sql &= ",tb1.FC2_034 as tb1_FC2_034"
        sql &= ",tb1.FC2_035 as tb1_FC2_035"
        sql &= ",tb1.FC2_036 as tb1_FC2_036"
        sql &= ",tb1.FC2_038 as tb1_FC2_038"
        sql &= ",tb1.FC2_040 as tb1_FC2_040"
        sql &= ",tb1.FC2_041 as tb1_FC2_041"
        sql &= ",tb1.FC2_042 as tb1_FC2_042"
        sql &= ",tb1.FC2_043 as tb1_FC2_043"
        sql &= ",tb1.FC2_044 as tb1_FC2_044"
        sql &= ",tb1.FC2_045 as tb1_FC2_045"
        sql &= ",tb1.FC2_046 as tb1_FC2_046"
        sql &= ",tb1.FC2_048 as tb1_FC2_048"
        sql &= ",tb1.FC2_050 as tb1_FC2_050"
        sql &= ",tb1.FC2_051 as tb1_FC2_051"
        sql &= ",tb1.FC2_052 as tb1_FC2_052"
        sql &= ",tb1.FC2_053 as tb1_FC2_053"
        sql &= ",tb1.FC2_054 as tb1_FC2_054"
        sql &= ",tb1.FC2_055 as tb1_FC2_055"
        sql &= ",tb1.FC2_056 as tb1_FC2_056"
        sql &= ",tb1.FC2_058 as tb1_FC2_058"
        sql &= ",tb1.FC2_060 as tb1_FC2_060"
        sql &= ",tb1.FC2_061 as tb1_FC2_061"
        sql &= ",tb1.FC2_062 as tb1_FC2_062"
        sql &= ",tb1.FC2_063 as tb1_FC2_063"
        sql &= ",tb1.FC2_064 as tb1_FC2_064"
        sql &= ",tb1.FC2_065 as tb1_FC2_065"
        sql &= ",tb1.FC2_066 as tb1_FC2_066"
        sql &= ",tb1.FC2_068 as tb1_FC2_068"
        sql &= ",tb1.FC2_070 as tb1_FC2_070"
        sql &= ",tb1.FC2_071 as tb1_FC2_071"
        sql &= ",tb1.FC2_072 as tb1_FC2_072"
        sql &= ",tb1.FC2_073 as tb1_FC2_073"
        sql &= ",tb1.FC2_074 as tb1_FC2_074"
        sql &= ",tb1.FC2_075 as tb1_FC2_075"
        sql &= ",tb1.FC2_076 as tb1_FC2_076"
        sql &= ",tb1.FC2_078 as tb1_FC2_078"
        sql &= ",tb1.FC2_080 as tb1_FC2_080"
        sql &= ",tb1.FC2_081 as tb1_FC2_081"
        sql &= ",tb1.FC2_082 as tb1_FC2_082"
        sql &= ",tb1.FC2_083 as tb1_FC2_083"
        sql &= ",tb1.FC2_084 as tb1_FC2_084"
        sql &= ",tb1.FC2_085 as tb1_FC2_085"
        sql &= ",tb1.FC2_086 as tb1_FC2_086"
        sql &= ",tb1.FC2_088 as tb1_FC2_088"
        sql &= ",tb1.FC2_090 as tb1_FC2_090"
        sql &= ",tb1.FC2_091 as tb1_FC2_091"
        sql &= ",tb1.FC2_092 as tb1_FC2_092"
        sql &= ",tb1.FC2_093 as tb1_FC2_093"
        sql &= ",tb1.FC2_094 as tb1_FC2_094"
        sql &= ",tb1.FC2_095 as tb1_FC2_095"
        sql &= ",tb1.FC2_096 as tb1_FC2_096"
        sql &= ",tb1.FC2_098 as tb1_FC2_098"
        sql &= ",tb1.FC2_101 as tb1_FC2_101"
        sql &= ",tb1.FC2_102 as tb1_FC2_102"
        sql &= ",tb1.FC2_103 as tb1_FC2_103"
        sql &= ",tb1.FC2_104 as tb1_FC2_104"
        sql &= ",tb1.FC2_105 as tb1_FC2_105"
        sql &= ",tb1.FC2_106 as tb1_FC2_106"
        sql &= ",tb1.FC2_108 as tb1_FC2_108"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.FC2_019 as tb1_FC2_019"
        sql &= ",tb1.FC2_029 as tb1_FC2_029"
        sql &= ",tb1.FC2_039 as tb1_FC2_039"
        sql &= ",tb1.FC2_049 as tb1_FC2_049"
        sql &= ",tb1.FC2_059 as tb1_FC2_059"
        sql &= ",tb1.FC2_069 as tb1_FC2_069"
        sql &= ",tb1.FC2_079 as tb1_FC2_079"
        sql &= ",tb1.FC2_089 as tb1_FC2_089"
        sql &= ",tb1.FC2_099 as tb1_FC2_099"
        sql &= ",tb1.FC2_109 as tb1_FC2_109"
        sql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"
        ' Uses the same rule as the other report: oldhcd when it is positive, otherwise hcd,
        ' padded to three digits.
        sql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql &= ", gm1.GENGO as gm1_GENGO"
        sql &= ", gm1.SDATE as gm1_SDATE"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"
        sql &= ", gm3.GENGO as gm3_GENGO"
        sql &= ", gm3.SDATE as gm3_SDATE"
        ' Uses the June 2002 cutover again: two months back before it, three months back from it
        ' onward.
        sql &= ",'" & If(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"

        sql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' Uses the same insurer-number rule for stuki: 0, 1–299 and 999 go back three months, and
        ' all other numbers go back two.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql &= ",'" & stuki & "' as stuki"

        ' FC_02 is this report's only data table; everything else comes through the joins.
        sql &= " from FC_02 as tb1"

        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' DIV 1–4 here complements the 5–8 range of the other report, so each report takes half of
        ' the division values from the same key filter.
        sql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 1 and 4"
        sql &= " ORDER BY  tb1.DIV ASC"
        sql &= ";"

        Try
            ' Only the report name differs from the other PrintExec call; the call passes the SQL
            ' built above.
            If PrintExec("F_21帳票2", sql) Then
                F_21帳票2_Print = True
            End If
        Catch ex As Exception
            ' Prefixes "F_21帳票2" to the message so the caller can tell which report failed.
            Throw New Exception("F_21帳票2" & ex.Message, ex)
        End Try
    End Function
End Class
End Namespace
