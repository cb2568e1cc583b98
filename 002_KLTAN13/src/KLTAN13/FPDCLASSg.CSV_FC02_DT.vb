' Appends rows from table FC_02 to a CSV file for one month, prefecture number, insurer number and
' insurer category, writing one comma-separated line per database row. A SELECT string is built
' with every column aliased as tb1_<column> and run through db.ExecuteSql2. Each row of the
' resulting OdbcDataReader becomes a line: fixed identifying fields first, then ten blocks that
' share one field layout. The method shares the class counters OUTCNT, which it resets to zero and
' increments per written row, and TANCNT, which grows by OUTCNT at the end. When no rows are
' written to a file that did not exist before the call, the newly created file is deleted again.
Imports System.Data.Odbc
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' CSV出力 FC02　ＣＳＶ
    ''' </summary>
    Public Function CSV_FC02_DT(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String,
                                           ByVal g都道府県番号 As Integer,
                                           ByVal g保険者番号 As Integer,
                                           ByVal g保険者区分 As Integer) As Boolean

        Dim dc As OdbcDataReader = Nothing
        Dim SQL文 As String = ""
        Dim strOUT As String = ""

        ' True while objFile is open and still has to be closed by the Finally block. It is
        ' cleared once the normal path has closed the writer, so the writer is closed exactly once
        ' on both success and failure.
        Dim fileOK As Boolean = False

        'データセット
        SQL文 = "select "
        ' The loop below reads values only through these tb1_ alias names, so renaming an alias
        ' here needs the same change in the row-building code. Inside each block the columns are
        ' listed in the order 1, 2, 3, 9, 8, 4, 5, 6, which is also the order they are written in.
        ' The x0 label column is selected only from FC2_020 upward.
        SQL文 += " tb1.NENDO As tb1_NENDO"
        SQL文 += ",tb1.TUKI As tb1_TUKI"
        SQL文 += ",tb1.TCD As tb1_TCD"
        SQL文 += ",tb1.HCD As tb1_HCD"
        SQL文 += ",tb1.区分 As tb1_区分"
        SQL文 += ",tb1.DIV As tb1_DIV"
        SQL文 += ",tb1.FC2_011 As tb1_FC2_011"
        SQL文 += ",tb1.FC2_012 As tb1_FC2_012"
        SQL文 += ",tb1.FC2_013 As tb1_FC2_013"
        SQL文 += ",tb1.FC2_019 As tb1_FC2_019"
        SQL文 += ",tb1.FC2_018 As tb1_FC2_018"
        SQL文 += ",tb1.FC2_014 As tb1_FC2_014"
        SQL文 += ",tb1.FC2_015 As tb1_FC2_015"
        SQL文 += ",tb1.FC2_016 As tb1_FC2_016"
        SQL文 += ",tb1.FC2_020 As tb1_FC2_020"
        SQL文 += ",tb1.FC2_021 As tb1_FC2_021"
        SQL文 += ",tb1.FC2_022 As tb1_FC2_022"
        SQL文 += ",tb1.FC2_023 As tb1_FC2_023"
        SQL文 += ",tb1.FC2_029 As tb1_FC2_029"
        SQL文 += ",tb1.FC2_028 As tb1_FC2_028"
        SQL文 += ",tb1.FC2_024 As tb1_FC2_024"
        SQL文 += ",tb1.FC2_025 As tb1_FC2_025"
        SQL文 += ",tb1.FC2_026 As tb1_FC2_026"
        SQL文 += ",tb1.FC2_030 As tb1_FC2_030"
        SQL文 += ",tb1.FC2_031 As tb1_FC2_031"
        SQL文 += ",tb1.FC2_032 As tb1_FC2_032"
        SQL文 += ",tb1.FC2_033 As tb1_FC2_033"
        SQL文 += ",tb1.FC2_039 As tb1_FC2_039"
        SQL文 += ",tb1.FC2_038 As tb1_FC2_038"
        SQL文 += ",tb1.FC2_034 As tb1_FC2_034"
        SQL文 += ",tb1.FC2_035 As tb1_FC2_035"
        SQL文 += ",tb1.FC2_036 As tb1_FC2_036"
        SQL文 += ",tb1.FC2_040 As tb1_FC2_040"
        SQL文 += ",tb1.FC2_041 As tb1_FC2_041"
        SQL文 += ",tb1.FC2_042 As tb1_FC2_042"
        SQL文 += ",tb1.FC2_043 As tb1_FC2_043"
        SQL文 += ",tb1.FC2_049 As tb1_FC2_049"
        SQL文 += ",tb1.FC2_048 As tb1_FC2_048"
        SQL文 += ",tb1.FC2_044 As tb1_FC2_044"
        SQL文 += ",tb1.FC2_045 As tb1_FC2_045"
        SQL文 += ",tb1.FC2_046 As tb1_FC2_046"
        SQL文 += ",tb1.FC2_050 As tb1_FC2_050"
        SQL文 += ",tb1.FC2_051 As tb1_FC2_051"
        SQL文 += ",tb1.FC2_052 As tb1_FC2_052"
        SQL文 += ",tb1.FC2_053 As tb1_FC2_053"
        SQL文 += ",tb1.FC2_059 As tb1_FC2_059"
        SQL文 += ",tb1.FC2_058 As tb1_FC2_058"
        SQL文 += ",tb1.FC2_054 As tb1_FC2_054"
        SQL文 += ",tb1.FC2_055 As tb1_FC2_055"
        SQL文 += ",tb1.FC2_056 As tb1_FC2_056"
        SQL文 += ",tb1.FC2_060 As tb1_FC2_060"
        SQL文 += ",tb1.FC2_061 As tb1_FC2_061"
        SQL文 += ",tb1.FC2_062 As tb1_FC2_062"
        SQL文 += ",tb1.FC2_063 As tb1_FC2_063"
        SQL文 += ",tb1.FC2_069 As tb1_FC2_069"
        SQL文 += ",tb1.FC2_068 As tb1_FC2_068"
        SQL文 += ",tb1.FC2_064 As tb1_FC2_064"
        SQL文 += ",tb1.FC2_065 As tb1_FC2_065"
        SQL文 += ",tb1.FC2_066 As tb1_FC2_066"
        SQL文 += ",tb1.FC2_070 As tb1_FC2_070"
        SQL文 += ",tb1.FC2_071 As tb1_FC2_071"
        SQL文 += ",tb1.FC2_072 As tb1_FC2_072"
        SQL文 += ",tb1.FC2_073 As tb1_FC2_073"
        SQL文 += ",tb1.FC2_079 As tb1_FC2_079"
        SQL文 += ",tb1.FC2_078 As tb1_FC2_078"
        SQL文 += ",tb1.FC2_074 As tb1_FC2_074"
        SQL文 += ",tb1.FC2_075 As tb1_FC2_075"
        SQL文 += ",tb1.FC2_076 As tb1_FC2_076"
        SQL文 += ",tb1.FC2_080 As tb1_FC2_080"
        SQL文 += ",tb1.FC2_081 As tb1_FC2_081"
        SQL文 += ",tb1.FC2_082 As tb1_FC2_082"
        SQL文 += ",tb1.FC2_083 As tb1_FC2_083"
        SQL文 += ",tb1.FC2_089 As tb1_FC2_089"
        SQL文 += ",tb1.FC2_088 As tb1_FC2_088"
        SQL文 += ",tb1.FC2_084 As tb1_FC2_084"
        SQL文 += ",tb1.FC2_085 As tb1_FC2_085"
        SQL文 += ",tb1.FC2_086 As tb1_FC2_086"
        SQL文 += ",tb1.FC2_090 As tb1_FC2_090"
        SQL文 += ",tb1.FC2_091 As tb1_FC2_091"
        SQL文 += ",tb1.FC2_092 As tb1_FC2_092"
        SQL文 += ",tb1.FC2_093 As tb1_FC2_093"
        SQL文 += ",tb1.FC2_099 As tb1_FC2_099"
        SQL文 += ",tb1.FC2_098 As tb1_FC2_098"
        SQL文 += ",tb1.FC2_094 As tb1_FC2_094"
        SQL文 += ",tb1.FC2_095 As tb1_FC2_095"
        SQL文 += ",tb1.FC2_096 As tb1_FC2_096"
        SQL文 += ",tb1.FC2_101 As tb1_FC2_101"
        SQL文 += ",tb1.FC2_102 As tb1_FC2_102"
        SQL文 += ",tb1.FC2_103 As tb1_FC2_103"
        SQL文 += ",tb1.FC2_109 As tb1_FC2_109"
        SQL文 += ",tb1.FC2_108 As tb1_FC2_108"
        SQL文 += ",tb1.FC2_104 As tb1_FC2_104"
        SQL文 += ",tb1.FC2_105 As tb1_FC2_105"
        SQL文 += ",tb1.FC2_106 As tb1_FC2_106"
        SQL文 += " from FC_02 As tb1 "

        ' The month text is embedded as a quoted literal with every single quote doubled, e.g. O'X
        ' becomes 'O''X', so the value stays inside the literal. The three Integer parameters are
        ' concatenated as numbers. Only rows matching all four conditions are exported.
        SQL文 += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.区分=" & g保険者区分
        ' This sort fixes the line order in the CSV. Because the filter already fixes TUKI and 区分,
        ' lines effectively come out by year and then by DIV.
        SQL文 += " ORDER BY tb1.NENDO ASC , tb1.TUKI ASC , tb1.区分 ASC , tb1.DIV ASC "

        ' The return value starts as False and is set to True only on the last line. Any exception
        ' leaves through the rethrow, so a caller that receives a value always gets True.
        CSV_FC02_DT = False
        Dim fileExisted As Boolean = False
        ' This check runs before the StreamWriter is opened because opening in append mode creates
        ' a missing file. The Finally block needs to know whether this call created the file.
        fileExisted = File.Exists(pPATH)

        ' This is Windows code page 932 (Japanese Shift_JIS), so Japanese text such as the 実績 and
        ' 計 labels is written in that encoding.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The second argument True appends to an existing file, so several export calls can add
        ' their lines to the same CSV. No header line is written here.
        Dim objFile As New StreamWriter(pPATH, True, enc)
        fileOK = True

        Try
            ' OUTCNT is reset for this call only. The Finally block uses it both to decide whether
            ' to delete the file and to add to TANCNT.
            OUTCNT = 0
            'SELECT 実行
            dc = CType(db.ExecuteSql2(SQL文), OdbcDataReader)

            ' Rows are read one at a time until Read returns False. With no rows the loop is
            ' skipped, OUTCNT stays 0 and only the Finally handling applies.
            If dc.HasRows = True Then
                Do Until dc.Read = False
                    Dim 年度Wk As Date = dc("tb1_NENDO")

                    Dim 区分 As String = If(dc("tb1_区分") = 1, 6, dc("tb1_区分"))

                    strOUT = ""
                    ' The year field is the two characters starting at index 5 of GetWareki's
                    ' result, and the month field is four characters from index 5 of GetWarekiYM's
                    ' result. Those results must be at least 7 and 9 characters long, or Substring
                    ' throws and the export fails.
                    strOUT += """" & GetWareki(dc("tb1_NENDO")).Substring(5, 2) & """"
                    strOUT += ",""" & GetWarekiYM(dc("tb1_TUKI")).Substring(5, 4) & """"
                    ' The prefecture number is padded to two digits and the insurer number to
                    ' three, e.g. TCD 3 becomes 03 and HCD 7 becomes 007.
                    strOUT += "," & Integer.Parse(dc("tb1_TCD")).ToString("00")
                    strOUT += "," & Integer.Parse(dc("tb1_HCD")).ToString("000")
                    ' The category code is mapped 0→F21, 1→F26, 2→F22, 3→F23, 4→F24, and any other
                    ' value→F25, and the code is written in double quotes.
                    strOUT += ",""" & If(dc("tb1_区分") = 0, "F21", If(dc("tb1_区分") = 1, "F26", If(dc("tb1_区分") = 2, "F22", If(dc("tb1_区分") = 3, "F23", If(dc("tb1_区分") = 4, "F24", "F25"))))) & """"
                    ' DIV is written unformatted, and the 0.0 substitutions below depend on its
                    ' value.
                    strOUT += "," & dc("tb1_DIV")
                    ' The first block is labelled with the literal 実績 instead of an x0 column. The
                    ' next eight blocks use the quoted FC2_020 through FC2_090 values as labels,
                    ' and the last block uses 計.
                    strOUT += ",""実績"""
                    ' In each block the first two values are written as they come from the reader.
                    ' The remaining six are formatted with "0.0" to one decimal place, e.g. 12.34
                    ' gives 12.3 and 7 gives 7.0.
                    strOUT += "," & dc("tb1_FC2_011")
                    strOUT += "," & dc("tb1_FC2_012")
                    strOUT += "," & Format(dc("tb1_FC2_013"), "0.0")
                    ' The x9 column of every block is forced to 0.0 when DIV is 7 or 8, whatever
                    ' the stored value.
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_019"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_018"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_014"), "0.0")
                    ' The x5 column is printed from the data only when DIV is 2, 4 or 5 and 区分 is
                    ' 0 or 1; every other combination writes 0.0. Example: DIV 4 with 区分 2 gives
                    ' 0.0, while DIV 4 with 区分 1 gives the formatted FC2_015. VB's Or and And
                    ' evaluate both sides, so every comparison runs even after the result is
                    ' decided.
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_015"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_016"), "0.0")
                    ' The same nine-field pattern now repeats with a quoted x0 label, first for
                    ' FC2_020 through FC2_029 and then for each following group of ten columns up
                    ' to FC2_099.
                    strOUT += ",""" & dc("tb1_FC2_020") & """"
                    strOUT += "," & dc("tb1_FC2_021")
                    strOUT += "," & dc("tb1_FC2_022")
                    strOUT += "," & Format(dc("tb1_FC2_023"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_029"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_028"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_024"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_025"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_026"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_030") & """"
                    strOUT += "," & dc("tb1_FC2_031")
                    strOUT += "," & dc("tb1_FC2_032")
                    strOUT += "," & Format(dc("tb1_FC2_033"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_039"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_038"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_034"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_035"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_036"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_040") & """"
                    strOUT += "," & dc("tb1_FC2_041")
                    strOUT += "," & dc("tb1_FC2_042")
                    strOUT += "," & Format(dc("tb1_FC2_043"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_049"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_048"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_044"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_045"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_046"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_050") & """"
                    strOUT += "," & dc("tb1_FC2_051")
                    strOUT += "," & dc("tb1_FC2_052")
                    strOUT += "," & Format(dc("tb1_FC2_053"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_059"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_058"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_054"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_055"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_056"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_060") & """"
                    strOUT += "," & dc("tb1_FC2_061")
                    strOUT += "," & dc("tb1_FC2_062")
                    strOUT += "," & Format(dc("tb1_FC2_063"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_069"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_068"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_064"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_065"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_066"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_070") & """"
                    strOUT += "," & dc("tb1_FC2_071")
                    strOUT += "," & dc("tb1_FC2_072")
                    strOUT += "," & Format(dc("tb1_FC2_073"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_079"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_078"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_074"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_075"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_076"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_080") & """"
                    strOUT += "," & dc("tb1_FC2_081")
                    strOUT += "," & dc("tb1_FC2_082")
                    strOUT += "," & Format(dc("tb1_FC2_083"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_089"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_088"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_084"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_085"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_086"), "0.0")
                    strOUT += ",""" & dc("tb1_FC2_090") & """"
                    strOUT += "," & dc("tb1_FC2_091")
                    strOUT += "," & dc("tb1_FC2_092")
                    strOUT += "," & Format(dc("tb1_FC2_093"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_099"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_098"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_094"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_095"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_096"), "0.0")
                    ' The tenth block is labelled 計 and uses columns FC2_101 to FC2_109. It keeps
                    ' the same layout and the same DIV and 区分 rules for the x9 and x5 fields.
                    strOUT += ",""計"""
                    strOUT += "," & dc("tb1_FC2_101")
                    strOUT += "," & dc("tb1_FC2_102")
                    strOUT += "," & Format(dc("tb1_FC2_103"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", Format(dc("tb1_FC2_109"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_108"), "0.0")
                    strOUT += "," & Format(dc("tb1_FC2_104"), "0.0")
                    strOUT += "," & If(dc("tb1_DIV") = 1 Or dc("tb1_DIV") = 3 Or dc("tb1_DIV") = 6 Or dc("tb1_DIV") = 7 Or dc("tb1_DIV") = 8, "0.0", If((dc("tb1_DIV") = 2 Or dc("tb1_DIV") = 4 Or dc("tb1_DIV") = 5) And (dc("tb1_区分") = 0 Or dc("tb1_区分") = 1), Format(dc("tb1_FC2_105"), "0.0"), "0.0"))
                    strOUT += "," & Format(dc("tb1_FC2_106"), "0.0")

                    ' Each finished line passes through CNM_CUT before it is written, and OUTCNT
                    ' counts only the rows actually written.
                    objFile.WriteLine(CNM_CUT(strOUT))
                    OUTCNT += 1

                Loop
            End If

            ' Closing here flushes the buffered text. Clearing fileOK afterwards stops the Finally
            ' block from closing the writer a second time.
            objFile.Close()
            fileOK = False
        Catch ex As Exception
            ' Any failure, whether from the query, a conversion or the write, is rethrown with the
            ' method name prefixed to the message. The original exception is kept as the inner
            ' exception, so on failure the caller gets no return value.
            Throw New Exception("CSV_FC02_DT " & ex.Message, ex)
        Finally

            ' fileOK is still True here only when an exception left the Try block before the
            ' normal close.
            If fileOK = True Then
                objFile.Close()
            End If
            ' If this call wrote no rows and the file did not exist beforehand, the empty file
            ' just created by the append-mode writer is removed. Otherwise the number of rows
            ' written is added to TANCNT; for example, an existing file with zero new rows stays
            ' and TANCNT grows by 0. This also runs after an exception, so rows written before the
            ' failure still count.
            If OUTCNT = 0 And fileExisted = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                '対象数
                TANCNT += OUTCNT

            End If
            ' The reader is disposed on every path that reached the query. If ExecuteSql2 threw,
            ' dc is still Nothing and is skipped.
            If dc IsNot Nothing Then
                dc.Dispose()
            End If

        End Try

        ' This line is reached only when no exception occurred.
        CSV_FC02_DT = True
    End Function

End Class
End Namespace
