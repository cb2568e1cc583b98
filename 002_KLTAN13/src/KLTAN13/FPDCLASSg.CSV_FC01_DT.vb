' Exports one filtered slice of the FC_01 table to a CSV file. CSV_FC01_DT selects the rows that
' match one month, prefecture number, insurer number and insurer category, builds a 96-field
' comma-separated line from each row, and appends the lines to pPATH in code page 932. The shared
' db object runs the query, and GetWareki, GetWarekiYM and CNM_CUT shape single values and whole
' lines. OUTCNT counts the lines written by this call, and TANCNT keeps a running total across
' calls. Option Strict Off lets each Object read from the reader be compared with numbers and
' concatenated without explicit casts.
Option Strict Off
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it returns normally. Once the writer is open, every failure is
    ''' rethrown wrapped with the method name. Rows are appended, so any content already at pPATH is
    ''' kept in front of them.
    ''' </summary>
    Public Function CSV_FC01_DT(ByVal pPATH As String,
                                ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        Dim WR_OCD_DT As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim WW_DATA As String = ""
        ' Captured before the writer opens, because opening in append mode creates a missing file.
        ' Finally uses this flag to tell whether the file existed before this call.
        Dim WW_EXISTS As Boolean = System.IO.File.Exists(pPATH)
        Dim sWriter As StreamWriter = Nothing
        ' Code page 932 is the Windows Japanese Shift_JIS encoding, so the kanji literals 実績 and 計
        ' and any text columns are written as Shift_JIS bytes.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' True only while sWriter is open and has not yet been closed on the normal path. It stops
        ' Finally from closing the writer a second time.
        Dim WW_WF As Boolean = False

        ' Values are read back by alias, so this list order is only for reading. The CSV field
        ' order is set by the row builder below, where each group runs _1, _2, _3, _9, _8, _4, _5,
        ' _6. No column ending in 7 is selected, and neither are 010 or 100.
        SQLSTR = "select "
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.区分 As tb1_区分"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        SQLSTR += ",tb1.FC1_011 As tb1_FC1_011"
        SQLSTR += ",tb1.FC1_012 As tb1_FC1_012"
        SQLSTR += ",tb1.FC1_013 As tb1_FC1_013"
        SQLSTR += ",tb1.FC1_019 As tb1_FC1_019"
        SQLSTR += ",tb1.FC1_018 As tb1_FC1_018"
        SQLSTR += ",tb1.FC1_014 As tb1_FC1_014"
        SQLSTR += ",tb1.FC1_015 As tb1_FC1_015"
        SQLSTR += ",tb1.FC1_016 As tb1_FC1_016"
        SQLSTR += ",tb1.FC1_020 As tb1_FC1_020"
        SQLSTR += ",tb1.FC1_021 As tb1_FC1_021"
        SQLSTR += ",tb1.FC1_022 As tb1_FC1_022"
        SQLSTR += ",tb1.FC1_023 As tb1_FC1_023"
        SQLSTR += ",tb1.FC1_029 As tb1_FC1_029"
        SQLSTR += ",tb1.FC1_028 As tb1_FC1_028"
        SQLSTR += ",tb1.FC1_024 As tb1_FC1_024"
        SQLSTR += ",tb1.FC1_025 As tb1_FC1_025"
        SQLSTR += ",tb1.FC1_026 As tb1_FC1_026"
        SQLSTR += ",tb1.FC1_030 As tb1_FC1_030"
        SQLSTR += ",tb1.FC1_031 As tb1_FC1_031"
        SQLSTR += ",tb1.FC1_032 As tb1_FC1_032"
        SQLSTR += ",tb1.FC1_033 As tb1_FC1_033"
        SQLSTR += ",tb1.FC1_039 As tb1_FC1_039"
        SQLSTR += ",tb1.FC1_038 As tb1_FC1_038"
        SQLSTR += ",tb1.FC1_034 As tb1_FC1_034"
        SQLSTR += ",tb1.FC1_035 As tb1_FC1_035"
        SQLSTR += ",tb1.FC1_036 As tb1_FC1_036"
        SQLSTR += ",tb1.FC1_040 As tb1_FC1_040"
        SQLSTR += ",tb1.FC1_041 As tb1_FC1_041"
        SQLSTR += ",tb1.FC1_042 As tb1_FC1_042"
        SQLSTR += ",tb1.FC1_043 As tb1_FC1_043"
        SQLSTR += ",tb1.FC1_049 As tb1_FC1_049"
        SQLSTR += ",tb1.FC1_048 As tb1_FC1_048"
        SQLSTR += ",tb1.FC1_044 As tb1_FC1_044"
        SQLSTR += ",tb1.FC1_045 As tb1_FC1_045"
        SQLSTR += ",tb1.FC1_046 As tb1_FC1_046"
        SQLSTR += ",tb1.FC1_050 As tb1_FC1_050"
        SQLSTR += ",tb1.FC1_051 As tb1_FC1_051"
        SQLSTR += ",tb1.FC1_052 As tb1_FC1_052"
        SQLSTR += ",tb1.FC1_053 As tb1_FC1_053"
        SQLSTR += ",tb1.FC1_059 As tb1_FC1_059"
        SQLSTR += ",tb1.FC1_058 As tb1_FC1_058"
        SQLSTR += ",tb1.FC1_054 As tb1_FC1_054"
        SQLSTR += ",tb1.FC1_055 As tb1_FC1_055"
        SQLSTR += ",tb1.FC1_056 As tb1_FC1_056"
        SQLSTR += ",tb1.FC1_060 As tb1_FC1_060"
        SQLSTR += ",tb1.FC1_061 As tb1_FC1_061"
        SQLSTR += ",tb1.FC1_062 As tb1_FC1_062"
        SQLSTR += ",tb1.FC1_063 As tb1_FC1_063"
        SQLSTR += ",tb1.FC1_069 As tb1_FC1_069"
        SQLSTR += ",tb1.FC1_068 As tb1_FC1_068"
        SQLSTR += ",tb1.FC1_064 As tb1_FC1_064"
        SQLSTR += ",tb1.FC1_065 As tb1_FC1_065"
        SQLSTR += ",tb1.FC1_066 As tb1_FC1_066"
        SQLSTR += ",tb1.FC1_070 As tb1_FC1_070"
        SQLSTR += ",tb1.FC1_071 As tb1_FC1_071"
        SQLSTR += ",tb1.FC1_072 As tb1_FC1_072"
        SQLSTR += ",tb1.FC1_073 As tb1_FC1_073"
        SQLSTR += ",tb1.FC1_079 As tb1_FC1_079"
        SQLSTR += ",tb1.FC1_078 As tb1_FC1_078"
        SQLSTR += ",tb1.FC1_074 As tb1_FC1_074"
        SQLSTR += ",tb1.FC1_075 As tb1_FC1_075"
        SQLSTR += ",tb1.FC1_076 As tb1_FC1_076"
        SQLSTR += ",tb1.FC1_080 As tb1_FC1_080"
        SQLSTR += ",tb1.FC1_081 As tb1_FC1_081"
        SQLSTR += ",tb1.FC1_082 As tb1_FC1_082"
        SQLSTR += ",tb1.FC1_083 As tb1_FC1_083"
        SQLSTR += ",tb1.FC1_089 As tb1_FC1_089"
        SQLSTR += ",tb1.FC1_088 As tb1_FC1_088"
        SQLSTR += ",tb1.FC1_084 As tb1_FC1_084"
        SQLSTR += ",tb1.FC1_085 As tb1_FC1_085"
        SQLSTR += ",tb1.FC1_086 As tb1_FC1_086"
        SQLSTR += ",tb1.FC1_090 As tb1_FC1_090"
        SQLSTR += ",tb1.FC1_091 As tb1_FC1_091"
        SQLSTR += ",tb1.FC1_092 As tb1_FC1_092"
        SQLSTR += ",tb1.FC1_093 As tb1_FC1_093"
        SQLSTR += ",tb1.FC1_099 As tb1_FC1_099"
        SQLSTR += ",tb1.FC1_098 As tb1_FC1_098"
        SQLSTR += ",tb1.FC1_094 As tb1_FC1_094"
        SQLSTR += ",tb1.FC1_095 As tb1_FC1_095"
        SQLSTR += ",tb1.FC1_096 As tb1_FC1_096"
        SQLSTR += ",tb1.FC1_101 As tb1_FC1_101"
        SQLSTR += ",tb1.FC1_102 As tb1_FC1_102"
        SQLSTR += ",tb1.FC1_103 As tb1_FC1_103"
        SQLSTR += ",tb1.FC1_109 As tb1_FC1_109"
        SQLSTR += ",tb1.FC1_108 As tb1_FC1_108"
        SQLSTR += ",tb1.FC1_104 As tb1_FC1_104"
        SQLSTR += ",tb1.FC1_105 As tb1_FC1_105"
        SQLSTR += ",tb1.FC1_106 As tb1_FC1_106"

        SQLSTR += " from FC_01 As tb1 "
        ' The month is embedded as a quoted string with each single quote doubled, so ab'c becomes
        ' 'ab''c'. The three integer keys are concatenated as plain numbers.
        SQLSTR += "  where tb1.TUKI= '" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.区分=" & g保険者区分
        ' TUKI and 区分 are fixed by the filter, so lines effectively come out ordered by NENDO and
        ' then by DIV.
        SQLSTR += " ORDER BY tb1.NENDO ASC , tb1.TUKI ASC , tb1.区分 ASC , tb1.DIV ASC "

        Dim End_Flg As Boolean = False

        ' Opened before Try, so if opening fails the exception leaves unwrapped and Finally does
        ' not run. Append mode (True) creates pPATH if it is missing.
        sWriter = New StreamWriter(pPATH, True, enc)
        WW_WF = True

        Try
            ' Reset per call so that Finally sees only the lines written by this call.
            OUTCNT = 0

            ' With no rows, the loop is skipped and OUTCNT stays 0. That leads Finally to delete a
            ' file this call just created.
            WR_OCD_DT = db.ExecuteSql2(SQLSTR)
            If WR_OCD_DT.HasRows Then
                Do While WR_OCD_DT.Read
                    Dim WW_NENDO As Date = WR_OCD_DT("tb1_NENDO")
                    Dim WW_区分 As String = If(WR_OCD_DT("tb1_区分") = 1, 6, WR_OCD_DT("tb1_区分"))
                    WW_DATA = ""
                    ' The first two fields are fixed-position slices of the converted year and
                    ' month strings: two characters from index 5, then four characters from index
                    ' 5. A shorter result throws ArgumentOutOfRangeException and aborts the
                    ' export.
                    WW_DATA += """" & GetWareki(WR_OCD_DT("tb1_NENDO")).Substring(5, 2) & """" 'レコードNo
                    WW_DATA += ",""" & GetWarekiYM(WR_OCD_DT("tb1_TUKI")).Substring(5, 4) & """"
                    ' ToString zero-pads the codes: a TCD of 3 gives 03 and an HCD of 7 gives 007.
                    ' Values longer than the pattern, such as 1234, are written whole, not cut.
                    WW_DATA += "," & Integer.Parse(WR_OCD_DT("tb1_TCD")).ToString("00")             '都道府県
                    WW_DATA += "," & Integer.Parse(WR_OCD_DT("tb1_HCD")).ToString("000")            '保険者番号
                    ' 区分 is mapped to a quoted code: 0 to F11, 1 to F16, 2 to F12 and 3 to F13.
                    ' Any other value gives an empty quoted field.
                    WW_DATA += ",""" & If(WR_OCD_DT("tb1_区分") = 0, "F11", If(WR_OCD_DT("tb1_区分") = 1, "F16",
                                        If(WR_OCD_DT("tb1_区分") = 2, "F12", If(WR_OCD_DT("tb1_区分") = 3, "F13", "")))) & """"
                    '区分
                    WW_DATA += "," & WR_OCD_DT("tb1_DIV")                                           '優先順位
                    ' Label field placed before the first group, which has no quoted _0 column of
                    ' its own. Groups two to nine begin with their quoted _0 value instead.
                    WW_DATA += ",""" & "実績" & """"     '現場職員
                    '                            4月                                                 5月                                      6月                     
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_011")
                    ' In every group, _1 and _2 are concatenated as they come. The remaining
                    ' numeric columns go through Format with 0.0, which gives one decimal place:
                    ' 12.34 becomes 12.3 and 5 becomes 5.0.
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_012")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_013"), "0.0")                  ''給与費（Ａ）
                    ' The _9 column is forced to 0.0 when DIV is 7 or 8. Because the If operator
                    ' evaluates only the chosen branch, the stored value is not formatted in that
                    ' case.
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_019"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_018"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_014"), "0.0")                  ''人件費（Ａ３）
                    ' The _5 column is printed only when DIV is 2, 4 or 5 and 区分 is 0 or 1. DIV 1,
                    ' 3, 6, 7 or 8, or any other combination, yields 0.0. For example, DIV 4 with
                    ' 区分 1 prints the stored value, DIV 4 with 区分 2 prints 0.0, and DIV 9 prints
                    ' 0.0.
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_015"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_016"), "0.0")                 ''人件費（Ａ３)・(Ａ４)合計値
                    ' From the second group on, each group opens with its _0 column wrapped in
                    ' double quotes, so that field is quoted text. The nine-field pattern then
                    ' repeats for groups 02 through 09.
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_020") & """" ''実数 給与費（Ａ）
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_021")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_022")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_023"), "0.0") ''給与費（Ａ）
                    ' Same DIV 7/8 override as in the first group. Each group repeats the _9 and
                    ' _5 rules with its own column numbers, so a rule change has to be made in all
                    ' ten places.
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_029"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_028"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_024"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_025"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_026"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_030") & """" ''人数 給与費（Ａ）
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_031")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_032")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_033"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_039"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_038"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_034"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_035"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    ' Closes group 03. Every group ends with its _6 column, which is formatted
                    ' without any DIV condition.
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_036"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_040") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_041")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_042")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_043"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_049"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_048"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_044"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_045"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_046"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_050") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_051")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_052")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_053"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_059"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_058"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_054"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_055"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    ' Group 05 ends here; its _5 field above follows the same DIV and 区分 rule as
                    ' the other groups.
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_056"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_060") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_061")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_062")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_063"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_069"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_068"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_064"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_065"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_066"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_070") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_071")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_072")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_073"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_079"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_078"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_074"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_075"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    ' Group 07 ends here; groups 08 and 09 follow with the same nine-field layout.
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_076"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_080") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_081")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_082")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_083"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_089"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_088"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_084"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_085"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_086"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    WW_DATA += ",""" & WR_OCD_DT("tb1_FC1_090") & """"
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_091")
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_092")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_093"), "0.0") ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_099"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_098"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_094"), "0.0") ''人件費（Ａ３)
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_095"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４)
                    ' Last field of group 09. It is followed by the 計 label and the final group.
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_096"), "0.0") ''人件費（Ａ３)・(Ａ４)合計値
                    ' Label field that separates the last group, whose _0 column is not selected,
                    ' from the figures before it. Counting 7 leading fields, 8 in group one, 9 in
                    ' each of groups two to nine, this label and 8 in the last group, every line
                    ' has 96 fields.
                    WW_DATA += ",""" & "計" & """"     '現場職員
                    '                                                                                                                                        1月                                                  2月                                               3月                     
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_101")
                    ' The last group reads columns 101 to 106 in the same order, and with the same
                    ' DIV and 区分 rules, as the first group.
                    WW_DATA += "," & WR_OCD_DT("tb1_FC1_102")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_103"), "0.0")                  ''給与費（Ａ）
                    WW_DATA += "," & If(WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8, "0.0", Format(WR_OCD_DT("tb1_FC1_109"), "0.0")) ''委託費（Ｂ）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_108"), "0.0")
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_104"), "0.0")                  ''人件費（Ａ３）
                    WW_DATA += "," & If((WR_OCD_DT("tb1_DIV") = 1 Or WR_OCD_DT("tb1_DIV") = 3 Or WR_OCD_DT("tb1_DIV") = 6 Or WR_OCD_DT("tb1_DIV") = 7 Or WR_OCD_DT("tb1_DIV") = 8), "0.0", If(((WR_OCD_DT("tb1_DIV") = 2 Or WR_OCD_DT("tb1_DIV") = 4 Or WR_OCD_DT("tb1_DIV") = 5) And (WR_OCD_DT("tb1_区分") = 0 Or WR_OCD_DT("tb1_区分") = 1)), Format(WR_OCD_DT("tb1_FC1_105"), "0.0"), "0.0"))  ''入所者予防人件費（Ａ４）
                    WW_DATA += "," & Format(WR_OCD_DT("tb1_FC1_106"), "0.0")                 ''人件費（Ａ３)・(Ａ４)合計値

                    ' Each finished line passes through CNM_CUT before WriteLine. OUTCNT counts
                    ' only lines that were actually handed to the writer.
                    sWriter.WriteLine(CNM_CUT(WW_DATA))
                    OUTCNT += 1
                Loop
            End If
            ' Closing on the normal path flushes the buffered lines. Clearing WW_WF afterwards
            ' keeps Finally from closing the writer again.
            sWriter.Close()
            WW_WF = False

        Catch ex As Exception
            ' Wraps any read, format or write failure with the method name prepended and the
            ' original kept as InnerException. Finally still runs before the new exception
            ' propagates.
            Throw New Exception("CSV_FC01_DT " & ex.Message, ex)
        Finally
            ' On the error path the writer is still open. It is closed here so the file handle is
            ' released before the delete below.
            If WW_WF = True Then sWriter.Close()
            ' Deletes pPATH only when this call wrote nothing and created the file itself. A file
            ' that existed before the call is left as it was, even if it got no rows.
            If OUTCNT = 0 And WW_EXISTS = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                ' Otherwise the lines from this call, including any written before an exception,
                ' are added to the running TANCNT total. When a file that already existed got no
                ' rows, this adds 0.
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last, after the file has been closed or deleted. It is still
            ' Nothing if ExecuteSql2 threw.
            If WR_OCD_DT IsNot Nothing Then WR_OCD_DT.Dispose()
        End Try
        ' End_Flg is set only here, so the result is always True and errors are reported only by
        ' exceptions.
        End_Flg = True
        Return End_Flg
    End Function
End Class
End Namespace
