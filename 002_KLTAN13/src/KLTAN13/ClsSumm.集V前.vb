' Adds one starting row to the 別表集V table for the current TCD/HCD pair and the 区分 passed by the
' caller, using a single INSERT that is built as text and sent through db.ExecuteSql. Most value
' columns start at 0 and the text columns CHKKEY and V_200 start as empty strings. V_901, V_902
' and V_903 are copied from the 別表V年 row of the same TCD/HCD whose NENDO is one year before gﾈﾝﾄﾞ.
' The shared values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝﾄﾞ, and the connection db, must be set
' before the call, because the SQL text is built from them at call time.
Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' Returns True only after ExecuteSql comes back without throwing; any failure leaves the
    ''' result False and is rethrown, so callers see an exception rather than a False return.
    ''' </summary>
    Public Function 集V前(ByVal g区分 As Integer) As Boolean
        集V前 = False
        Try

            Dim cmd As String
            ' The column list and the values list below are matched purely by position, so a
            ' column added, removed or moved here must be changed at the same place in the values
            ' list, or the insert will fail or put values in the wrong columns.
            cmd = "insert into 別表集V("
            cmd += "  NENDO"
            cmd += " ,TUKI"
            cmd += " ,TCD"
            cmd += " ,HCD"
            cmd += " ,DIV"
            cmd += " ,区分"
            cmd += " ,CHKKEY"
            cmd += " ,V_1"
            cmd += " ,V_3"
            cmd += " ,V_4"
            cmd += " ,V_5"
            cmd += " ,V_111"
            cmd += " ,V_6"
            cmd += " ,V_8"
            cmd += " ,V_9"
            cmd += " ,V_10"
            cmd += " ,V_112"
            cmd += " ,V_11"
            cmd += " ,V_12"
            cmd += " ,V_14"
            cmd += " ,V_15"
            cmd += " ,V_16"
            cmd += " ,V_113"
            cmd += " ,V_17"
            ' The V_ columns are not in numeric order: suffixed names such as V_111A sit between
            ' plain numbers, and the values list follows this same interleaved order, as its
            ' trailing comments show.
            cmd += " ,V_111A"
            cmd += " ,V_19"
            cmd += " ,V_20"
            cmd += " ,V_21"
            cmd += " ,V_114"
            cmd += " ,V_22"
            cmd += " ,V_23"
            cmd += " ,V_25"
            cmd += " ,V_26"
            cmd += " ,V_27"
            cmd += " ,V_115"
            cmd += " ,V_28"
            cmd += " ,V_112A"
            cmd += " ,V_30"
            cmd += " ,V_31"
            cmd += " ,V_32"
            cmd += " ,V_116"
            cmd += " ,V_33"
            cmd += " ,V_34"
            cmd += " ,V_36"
            cmd += " ,V_37"
            cmd += " ,V_38"
            cmd += " ,V_117"
            cmd += " ,V_39"
            cmd += " ,V_113A"
            cmd += " ,V_41"
            cmd += " ,V_42"
            cmd += " ,V_43"
            cmd += " ,V_118"
            cmd += " ,V_44"
            cmd += " ,V_45"
            cmd += " ,V_47"
            cmd += " ,V_48"
            cmd += " ,V_49"
            cmd += " ,V_119"
            cmd += " ,V_50"
            cmd += " ,V_114A"
            cmd += " ,V_52"
            cmd += " ,V_53"
            cmd += " ,V_54"
            cmd += " ,V_120"
            cmd += " ,V_55"
            cmd += " ,V_56"
            cmd += " ,V_58"
            cmd += " ,V_59"
            cmd += " ,V_60"
            cmd += " ,V_121"
            cmd += " ,V_61"
            cmd += " ,V_63"
            cmd += " ,V_64"
            cmd += " ,V_65"
            cmd += " ,V_122"
            cmd += " ,V_66"
            cmd += " ,V_67"
            cmd += " ,V_69"
            cmd += " ,V_70"
            cmd += " ,V_71"
            cmd += " ,V_123"
            cmd += " ,V_72"
            cmd += " ,V_74"
            cmd += " ,V_75"
            cmd += " ,V_76"
            cmd += " ,V_124"
            cmd += " ,V_77"
            cmd += " ,V_78"
            cmd += " ,V_80"
            cmd += " ,V_81"
            cmd += " ,V_82"
            cmd += " ,V_125"
            cmd += " ,V_83"
            cmd += " ,V_85"
            cmd += " ,V_86"
            cmd += " ,V_87"
            cmd += " ,V_126"
            cmd += " ,V_88"
            cmd += " ,V_89"
            cmd += " ,V_91"
            cmd += " ,V_92"
            cmd += " ,V_93"
            cmd += " ,V_127"
            cmd += " ,V_94"
            cmd += " ,V_116A"
            cmd += " ,V_96"
            cmd += " ,V_97"
            cmd += " ,V_98"
            cmd += " ,V_128"
            cmd += " ,V_99"
            cmd += " ,V_100"
            cmd += " ,V_102"
            cmd += " ,V_103"
            cmd += " ,V_104"
            cmd += " ,V_129"
            cmd += " ,V_105"
            cmd += " ,V_107"
            cmd += " ,V_108"
            cmd += " ,V_109"
            cmd += " ,V_130"
            cmd += " ,V_110"
            ' From here the names with an A suffix appear in their own run, and each one still
            ' needs a matching 0 at the same position in the values list.
            cmd += " ,V_91A"
            cmd += " ,V_92A"
            cmd += " ,V_93A"
            cmd += " ,V_94A"
            cmd += " ,V_95A"
            cmd += " ,V_96A"
            cmd += " ,V_117A"
            cmd += " ,V_97A"
            cmd += " ,V_98A"
            cmd += " ,V_100A"
            cmd += " ,V_51A"
            cmd += " ,V_52A"
            cmd += " ,V_53A"
            cmd += " ,V_54A"
            cmd += " ,V_55A"
            cmd += " ,V_56A"
            cmd += " ,V_57A"
            cmd += " ,V_58A"
            cmd += " ,V_59A"
            cmd += " ,V_60A"
            cmd += " ,V_61A"
            cmd += " ,V_62A"
            cmd += " ,V_63A"
            cmd += " ,V_64A"
            cmd += " ,V_118A"
            cmd += " ,V_65A"
            ' V_300 to V_305 and V_115A are also set to 0 in the values list, in this order.
            cmd += " ,V_300"
            cmd += " ,V_301"
            cmd += " ,V_302"
            cmd += " ,V_303"
            cmd += " ,V_304"
            cmd += " ,V_305"
            cmd += " ,V_115A"
            ' V_200 is inserted as an empty string and V_901 to V_903 as quoted text, unlike the
            ' numeric V_ columns around them.
            cmd += " ,V_200"
            cmd += " ,V_900"
            cmd += " ,V_901"
            cmd += " ,V_902"
            cmd += " ,V_903"
            ' SEL sits between V_903 and V_121A here, so its 0 must stay at the same position in
            ' the values list.
            cmd += " ,SEL"
            cmd += " ,V_121A"
            cmd += " ,V_122A"
            cmd += " ,V_123A"
            cmd += " ,V_124A"
            cmd += " ,V_125A"
            cmd += " ,V_126A"
            cmd += " ,V_127A"
            cmd += " ,V_128A"
            cmd += " ,V_129A"
            cmd += " ,V_130A"
            cmd += ")"

            ' Each value below starts with its own comma, except the first one, so the opening
            ' entry must stay " null" with no comma before it.
            cmd += " values("
            ' NENDO and TUKI are written as SQL null, not as gﾈﾝﾄﾞ or a month, so this row is not
            ' yet tied to a year or month when it is inserted.
            cmd += " null"
            cmd += ",null"
            ' TCD and HCD are concatenated without quotes, so the SQL compares them as numbers;
            ' the same unquoted values are reused in the WHERE text of the 別表V年 lookups further
            ' down.
            cmd += "," & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                            'TCD
            cmd += "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                              'HCD
            ' DIV is always written as 0 by this method, whatever 区分 is passed in.
            cmd += "," & 0                                         'DIV
            ' The caller's 区分 is written as a bare number, so one TCD/HCD pair can get separate
            ' starting rows for different 区分 values.
            cmd += "," & g区分                                     '区分
            ' CHKKEY starts as an empty SQL string literal ('') and not as null.
            cmd += ",''"                                           'CHKKEY
            ' From here on, every value is a literal 0 whose trailing comment names its column;
            ' the order must keep matching the column list above.
            cmd += "," & 0                                         'V_1
            cmd += "," & 0                                         'V_3
            cmd += "," & 0                                         'V_4
            cmd += "," & 0                                         'V_5
            cmd += "," & 0                                         'V_111
            cmd += "," & 0                                         'V_6
            cmd += "," & 0                                         'V_8
            cmd += "," & 0                                         'V_9
            cmd += "," & 0                                         'V_10
            cmd += "," & 0                                         'V_112
            cmd += "," & 0                                         'V_11
            cmd += "," & 0                                         'V_12
            cmd += "," & 0                                         'V_14
            cmd += "," & 0                                         'V_15
            cmd += "," & 0                                         'V_16
            cmd += "," & 0                                         'V_113
            cmd += "," & 0                                         'V_17
            cmd += "," & 0                                         'V_111A
            cmd += "," & 0                                         'V_19
            cmd += "," & 0                                         'V_20
            cmd += "," & 0                                         'V_21
            cmd += "," & 0                                         'V_114
            cmd += "," & 0                                         'V_22
            cmd += "," & 0                                         'V_23
            cmd += "," & 0                                         'V_25
            cmd += "," & 0                                         'V_26
            cmd += "," & 0                                         'V_27
            cmd += "," & 0                                         'V_115
            cmd += "," & 0                                         'V_28
            cmd += "," & 0                                         'V_112A
            cmd += "," & 0                                         'V_30
            cmd += "," & 0                                         'V_31
            cmd += "," & 0                                         'V_32
            cmd += "," & 0                                         'V_116
            cmd += "," & 0                                         'V_33
            cmd += "," & 0                                         'V_34
            cmd += "," & 0                                         'V_36
            cmd += "," & 0                                         'V_37
            cmd += "," & 0                                         'V_38
            cmd += "," & 0                                         'V_117
            cmd += "," & 0                                         'V_39
            cmd += "," & 0                                         'V_113A
            cmd += "," & 0                                         'V_41
            cmd += "," & 0                                         'V_42
            cmd += "," & 0                                         'V_43
            cmd += "," & 0                                         'V_118
            cmd += "," & 0                                         'V_44
            cmd += "," & 0                                         'V_45
            cmd += "," & 0                                         'V_47
            cmd += "," & 0                                         'V_48
            cmd += "," & 0                                         'V_49
            cmd += "," & 0                                         'V_119
            cmd += "," & 0                                         'V_50
            cmd += "," & 0                                         'V_114A
            cmd += "," & 0                                         'V_52
            cmd += "," & 0                                         'V_53
            cmd += "," & 0                                         'V_54
            cmd += "," & 0                                         'V_120
            cmd += "," & 0                                         'V_55
            cmd += "," & 0                                         'V_56
            cmd += "," & 0                                         'V_58
            cmd += "," & 0                                         'V_59
            cmd += "," & 0                                         'V_60
            cmd += "," & 0                                         'V_121
            cmd += "," & 0                                         'V_61
            cmd += "," & 0                                         'V_63
            cmd += "," & 0                                         'V_64
            cmd += "," & 0                                         'V_65
            cmd += "," & 0                                         'V_122
            cmd += "," & 0                                         'V_66
            cmd += "," & 0                                         'V_67
            cmd += "," & 0                                         'V_69
            cmd += "," & 0                                         'V_70
            cmd += "," & 0                                         'V_71
            cmd += "," & 0                                         'V_123
            cmd += "," & 0                                         'V_72
            cmd += "," & 0                                         'V_74
            cmd += "," & 0                                         'V_75
            cmd += "," & 0                                         'V_76
            cmd += "," & 0                                         'V_124
            cmd += "," & 0                                         'V_77
            cmd += "," & 0                                         'V_78
            cmd += "," & 0                                         'V_80
            cmd += "," & 0                                         'V_81
            cmd += "," & 0                                         'V_82
            cmd += "," & 0                                         'V_125
            cmd += "," & 0                                         'V_83
            cmd += "," & 0                                         'V_85
            cmd += "," & 0                                         'V_86
            cmd += "," & 0                                         'V_87
            cmd += "," & 0                                         'V_126
            cmd += "," & 0                                         'V_88
            cmd += "," & 0                                         'V_89
            cmd += "," & 0                                         'V_91
            cmd += "," & 0                                         'V_92
            cmd += "," & 0                                         'V_93
            cmd += "," & 0                                         'V_127
            cmd += "," & 0                                         'V_94
            cmd += "," & 0                                         'V_116A
            cmd += "," & 0                                         'V_96
            cmd += "," & 0                                         'V_97
            cmd += "," & 0                                         'V_98
            cmd += "," & 0                                         'V_128
            cmd += "," & 0                                         'V_99
            cmd += "," & 0                                         'V_100
            cmd += "," & 0                                         'V_102
            cmd += "," & 0                                         'V_103
            cmd += "," & 0                                         'V_104
            cmd += "," & 0                                         'V_129
            cmd += "," & 0                                         'V_105
            cmd += "," & 0                                         'V_107
            cmd += "," & 0                                         'V_108
            cmd += "," & 0                                         'V_109
            cmd += "," & 0                                         'V_130
            cmd += "," & 0                                         'V_110
            cmd += "," & 0                                         'V_91A
            cmd += "," & 0                                         'V_92A
            cmd += "," & 0                                         'V_93A
            cmd += "," & 0                                         'V_94A
            cmd += "," & 0                                         'V_95A
            cmd += "," & 0                                         'V_96A
            cmd += "," & 0                                         'V_117A
            cmd += "," & 0                                         'V_97A
            cmd += "," & 0                                         'V_98A
            cmd += "," & 0                                         'V_100A
            cmd += "," & 0                                         'V_51A
            cmd += "," & 0                                         'V_52A
            cmd += "," & 0                                         'V_53A
            cmd += "," & 0                                         'V_54A
            cmd += "," & 0                                         'V_55A
            cmd += "," & 0                                         'V_56A
            cmd += "," & 0                                         'V_57A
            cmd += "," & 0                                         'V_58A
            cmd += "," & 0                                         'V_59A
            cmd += "," & 0                                         'V_60A
            cmd += "," & 0                                         'V_61A
            cmd += "," & 0                                         'V_62A
            cmd += "," & 0                                         'V_63A
            cmd += "," & 0                                         'V_64A
            cmd += "," & 0                                         'V_118A
            cmd += "," & 0                                         'V_65A
            cmd += "," & 0                                         'V_300
            cmd += "," & 0                                         'V_301
            cmd += "," & 0                                         'V_302
            cmd += "," & 0                                         'V_303
            cmd += "," & 0                                         'V_304
            cmd += "," & 0                                         'V_305
            cmd += "," & 0                                         'V_115A
            ' V_200 gets an empty quoted string, matching the other text columns, instead of the
            ' numeric 0 used for its neighbours.
            cmd += ",''"                                           'V_200
            ' V_900 starts at 0, unlike the three columns after it, which are copied from the
            ' previous year.
            cmd += "," & 0                                         'V_900
            ' Reads V_901 from the 別表V年 row with the same TCD and HCD whose NENDO equals gﾈﾝﾄﾞ
            ' moved back one year by DateAdd("yyyy", -1, ...). For example, if gﾈﾝﾄﾞ falls in some
            ' year N, the lookup uses the same day in year N-1, turned into text inside quotes.
            ' Every single quote in the returned text is doubled by Replace, so a value such as
            ' O'X becomes O''X and stays one SQL string literal inside the wrapping quotes.
            cmd += ",'" & Replace(Refer("別表V年", "V_901", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And NENDO = '" & DateAdd("yyyy", -1, gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "'"
            ' Same lookup and quote doubling as V_901, but for the V_902 column of the
            ' previous-year 別表V年 row.
            cmd += ",'" & Replace(Refer("別表V年", "V_902", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And NENDO = '" & DateAdd("yyyy", -1, gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "'"
            ' Same lookup and quote doubling for V_903; the three lookups each run their own call
            ' to Refer with the same condition text.
            cmd += ",'" & Replace(Refer("別表V年", "V_903", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And NENDO = '" & DateAdd("yyyy", -1, gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "'"
            ' SEL starts at 0 and keeps its place between V_903 and V_121A, matching the column
            ' list.
            cmd += "," & 0                                         'SEL
            ' V_121A to V_130A close the list, each starting at 0, in the same order as the last
            ' entries of the column list.
            cmd += "," & 0                                         'V_121A
            cmd += "," & 0                                         'V_122A
            cmd += "," & 0                                         'V_123A
            cmd += "," & 0                                         'V_124A
            cmd += "," & 0                                         'V_125A
            cmd += "," & 0                                         'V_126A
            cmd += "," & 0                                         'V_127A
            cmd += "," & 0                                         'V_128A
            cmd += "," & 0                                         'V_129A
            cmd += "," & 0                                         'V_130A
            ' Closes the values list; the trailing semicolon ends the statement inside the text
            ' passed to ExecuteSql.
            cmd += ");"

            ' Sends the finished INSERT in one call, so the row is either added as a whole by this
            ' statement or an exception is raised and caught below.
            db.ExecuteSql(cmd, -1)
            集V前 = True

        Catch ex As Exception
            ' Wraps any failure, including one from the Refer lookups while the SQL is still being
            ' built, in a new exception whose message starts with the method name. The original is
            ' kept as the inner exception so its stack trace can still be read.
            Throw New Exception("集V前 " + ex.Message, ex)
        Finally

        End Try

    End Function

End Class
End Namespace
