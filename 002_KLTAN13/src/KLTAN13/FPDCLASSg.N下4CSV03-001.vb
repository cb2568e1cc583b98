' Exports rows from two tables (N04_05 and N04_01) as Shift_JIS CSV lines appended to the file at
' pPATH. Each function builds one SELECT filtered by month, prefecture code, insurer code, DIV and
' 区分, and reads the rows through db.ExecuteSql2. It formats each row into one CSV line and writes
' it through CNM_CUT. Both functions share class state: they reset OUTCNT at the start of a call
' and add it to TANCNT at the end, so TANCNT accumulates over successive calls. A file that a call
' newly created but left without rows is deleted again.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Writes one line per N04_05 row with DIV 5. It returns True when it finishes, and any failure
    ''' is rethrown with the function name prefixed.
    ''' </summary>
    Public Function N下4CSV03(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        Dim r As System.Data.Odbc.OdbcDataReader = Nothing

        Dim S3 As String = ""
        Dim OUTData As String = ""
        Dim fexit As Boolean = False
        'SQL文の設定
        S3 = "select "
        S3 += " tb1.NENDO As tb1_NENDO"
        S3 += ",tb1.TUKI As tb1_TUKI"
        S3 += ",tb1.TCD As tb1_TCD"
        S3 += ",tb1.HCD As tb1_HCD"
        S3 += ",tb1.DIV As tb1_DIV"
        S3 += ",tb1.区分 As tb1_区分"
        S3 += ",tb1.NN4_601 As tb1_NN4_601"
        S3 += ",tb1.NN4_602 As tb1_NN4_602"
        S3 += ",tb1.NN4_603 As tb1_NN4_603"
        S3 += ",tb1.NN4_604 As tb1_NN4_604"
        S3 += ",tb1.NN4_605 As tb1_NN4_605"
        S3 += " from N04_05 As tb1 "


        ' Single quotes in the month are doubled so the value stays one SQL string literal. The
        ' integer arguments are concatenated as plain numbers, and DIV is fixed at 5 in this
        ' query.
        S3 += "  where tb1.TUKI='" & g年月.Replace("'", "''") & "'" _
               & " AND tb1.TCD=" & g都道府県番号 _
               & " AND tb1.HCD=" & g保険者番号 _
               & " AND tb1.DIV=" & 5 _
               & " AND tb1.区分=" & g保険者区分
        ' Rows come out in ascending NENDO order, which is the order their lines appear in the
        ' file.
        S3 += " ORDER BY NENDO ASC "

        ' The result stays False until the last statement. Because errors are rethrown, a caller
        ' in practice sees either True or an exception.
        N下4CSV03 = False

        ' Checked before the StreamWriter is opened, because opening it in append mode creates a
        ' missing file. The cleanup in Finally needs to know whether this call created the file.
        Dim sFileExists As Boolean = System.IO.File.Exists(pPATH)

        'Shift_JISのテキスト ファイルを作成する
        Dim sjisEnc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding(932)
        ' Append mode True keeps existing content and adds lines at the end. Code page 932 is
        ' Shift_JIS, as the comment above says.
        Dim writer3 As New System.IO.StreamWriter( _
            pPATH, _
            True, _
            sjisEnc)

        ' While fexit is True the writer is still open, and Finally must close it.
        fexit = True
        Try
            ' OUTCNT is a class member, so it is reset here to count only this call's lines.
            OUTCNT = 0
            'SQLステートメント実行
            r = db.ExecuteSql2(S3)
            'レコードあるか？     
            If r.HasRows Then
                ' Read advances one row per pass, and the loop ends when it returns False.
                Do Until r.Read() = False   'データがなくなるまで取
                    Dim tb1_NENDO As Date = r("tb1_NENDO")
                    Dim tb1_DIV As String = r("tb1_DIV")
                    'データ区分補正
                    Dim tb1_区分 As String = If(r("tb1_区分") = 0, 1, r("tb1_区分"))

                    OUTData = ""

                    ' Two characters starting at index 5 of the GetWareki result, quoted. That
                    ' string must be at least 7 characters long, or Substring throws.
                    OUTData &= """" & GetWareki(r("tb1_NENDO")).Substring(5, 2) & """"
                    ' Four characters from index 5 of the GetWarekiYM result, so that string needs
                    ' at least 9 characters.
                    OUTData &= ",""" & GetWarekiYM(r("tb1_TUKI")).Substring(5, 4) & """"
                    ' The value is parsed to an integer and zero-padded. For example, a TCD of 7
                    ' becomes "07", and on the next line an HCD of 12 becomes "012".
                    OUTData &= "," & Integer.Parse(r("tb1_TCD")).ToString("00")
                    OUTData &= "," & Integer.Parse(r("tb1_HCD")).ToString("000")
                    ' The record code is "N", then 区分, then "4", where a 区分 of 0 was replaced by 1
                    ' above. For example, 0 gives "N14" and 2 gives "N24".
                    OUTData &= ",""N" & tb1_区分 & "4"""
                    ' The sixth field is the literal 3, followed by the quoted label 総合計.
                    OUTData &= "," & 3
                    OUTData &= ",""総合計"""

                    ' The five NN4_60x values follow unquoted, in the same order as the SELECT
                    ' list.
                    OUTData &= "," & r("tb1_NN4_601")
                    OUTData &= "," & r("tb1_NN4_602")
                    OUTData &= "," & r("tb1_NN4_603")
                    OUTData &= "," & r("tb1_NN4_604")
                    OUTData &= "," & r("tb1_NN4_605")

                    'バッファへ書込
                    writer3.WriteLine(CNM_CUT(OUTData))
                    ' OUTCNT counts the lines written; the Finally block decides between deletion
                    ' and TANCNT from this count.
                    OUTCNT += 1
                Loop
            End If
            ' Closing inside Try flushes the buffered lines. Clearing fexit afterwards stops
            ' Finally from closing the writer a second time.
            writer3.Close()
            fexit = False


        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the Finally block still
            ' runs before it propagates.
            Throw New Exception("N下4CSV03 " & ex.Message, ex)
        Finally
            If fexit Then
                writer3.Close()
            End If

            ' The file is deleted only when this call created it and wrote no line; a file that
            ' existed before is kept even if nothing was added. For example, no file and no rows
            ' leaves an empty file from the StreamWriter, which is removed here. Otherwise OUTCNT
            ' is added to TANCNT, including lines written before an exception.
            If OUTCNT = 0 And sFileExists = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                TANCNT += OUTCNT    'カウントをプラス
            End If

            ' The reader is disposed on both success and failure.
            If r IsNot Nothing Then r.Dispose()
        End Try

        N下4CSV03 = True
    End Function
    ''' <summary>
    ''' Same flow as N下4CSV03, but it reads N04_01. The DIV filter and the sixth output field both
    ''' come from gDIV.
    ''' </summary>
    Public Function N下4CSV001(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer, ByVal gDIV As Integer) As Boolean

        Dim r As System.Data.Odbc.OdbcDataReader = Nothing

        Dim S3 As String = ""
        Dim OUTData As String = ""
        Dim fexit As Boolean = False
        'SQL文の設定
        S3 = "select "
        S3 += " tb1.NENDO As tb1_NENDO"
        S3 += ",tb1.TUKI As tb1_TUKI"
        S3 += ",tb1.TCD As tb1_TCD"
        S3 += ",tb1.HCD As tb1_HCD"
        S3 += ",tb1.DIV As tb1_DIV"
        S3 += ",tb1.区分 As tb1_区分"
        S3 += ",tb1.NN4_101 As tb1_NN4_101"
        S3 += ",tb1.NN4_102 As tb1_NN4_102"
        S3 += ",tb1.NN4_103 As tb1_NN4_103"
        S3 += ",tb1.NN4_104 As tb1_NN4_104"
        S3 += ",tb1.NN4_105 As tb1_NN4_105"
        S3 += ",tb1.NN4_110 As tb1_NN4_110"
        S3 += ",tb1.NN4_111 As tb1_NN4_111"
        S3 += ",tb1.NN4_112 As tb1_NN4_112"
        S3 += ",tb1.NN4_113 As tb1_NN4_113"
        S3 += ",tb1.NN4_114 As tb1_NN4_114"
        S3 += ",tb1.NN4_115 As tb1_NN4_115"
        S3 += ",tb1.NN4_120 As tb1_NN4_120"
        S3 += ",tb1.NN4_121 As tb1_NN4_121"
        S3 += ",tb1.NN4_122 As tb1_NN4_122"
        S3 += ",tb1.NN4_123 As tb1_NN4_123"
        S3 += ",tb1.NN4_124 As tb1_NN4_124"
        S3 += ",tb1.NN4_125 As tb1_NN4_125"
        S3 += ",tb1.NN4_130 As tb1_NN4_130"
        S3 += ",tb1.NN4_131 As tb1_NN4_131"
        S3 += ",tb1.NN4_132 As tb1_NN4_132"
        S3 += ",tb1.NN4_133 As tb1_NN4_133"
        S3 += ",tb1.NN4_134 As tb1_NN4_134"
        S3 += ",tb1.NN4_135 As tb1_NN4_135"
        S3 += ",tb1.NN4_140 As tb1_NN4_140"
        S3 += ",tb1.NN4_141 As tb1_NN4_141"
        S3 += ",tb1.NN4_142 As tb1_NN4_142"
        S3 += ",tb1.NN4_143 As tb1_NN4_143"
        S3 += ",tb1.NN4_144 As tb1_NN4_144"
        S3 += ",tb1.NN4_145 As tb1_NN4_145"
        S3 += ",tb1.NN4_150 As tb1_NN4_150"
        S3 += ",tb1.NN4_151 As tb1_NN4_151"
        S3 += ",tb1.NN4_152 As tb1_NN4_152"
        S3 += ",tb1.NN4_153 As tb1_NN4_153"
        S3 += ",tb1.NN4_154 As tb1_NN4_154"
        S3 += ",tb1.NN4_155 As tb1_NN4_155"
        S3 += ",tb1.NN4_160 As tb1_NN4_160"
        S3 += ",tb1.NN4_161 As tb1_NN4_161"
        S3 += ",tb1.NN4_162 As tb1_NN4_162"
        S3 += ",tb1.NN4_163 As tb1_NN4_163"
        S3 += ",tb1.NN4_164 As tb1_NN4_164"
        S3 += ",tb1.NN4_165 As tb1_NN4_165"
        S3 += ",tb1.NN4_170 As tb1_NN4_170"
        S3 += ",tb1.NN4_171 As tb1_NN4_171"
        S3 += ",tb1.NN4_172 As tb1_NN4_172"
        S3 += ",tb1.NN4_173 As tb1_NN4_173"
        S3 += ",tb1.NN4_174 As tb1_NN4_174"
        S3 += ",tb1.NN4_175 As tb1_NN4_175"
        S3 += ",tb1.NN4_180 As tb1_NN4_180"
        S3 += ",tb1.NN4_181 As tb1_NN4_181"
        S3 += ",tb1.NN4_182 As tb1_NN4_182"
        S3 += ",tb1.NN4_183 As tb1_NN4_183"
        S3 += ",tb1.NN4_184 As tb1_NN4_184"
        S3 += ",tb1.NN4_185 As tb1_NN4_185"
        S3 += ",tb1.NN4_191 As tb1_NN4_191"
        S3 += ",tb1.NN4_192 As tb1_NN4_192"
        S3 += ",tb1.NN4_193 As tb1_NN4_193"
        S3 += ",tb1.NN4_194 As tb1_NN4_194"
        S3 += ",tb1.NN4_195 As tb1_NN4_195"
        S3 += " from N04_01 As tb1 "


        ' Quoting is the same as in N下4CSV03, but DIV is compared with the gDIV argument.
        S3 += "  where tb1.TUKI='" & g年月.Replace("'", "''") & "'" _
               & " AND tb1.TCD=" & g都道府県番号 _
               & " AND tb1.HCD=" & g保険者番号 _
               & " AND tb1.DIV=" & gDIV _
               & " AND tb1.区分=" & g保険者区分

        S3 += " ORDER BY NENDO ASC "

        N下4CSV001 = False

        ' This must run before the writer below is created, for the same reason as in N下4CSV03.
        Dim sFileExists As Boolean = System.IO.File.Exists(pPATH)

        'Shift_JISのテキスト ファイルを作成する
        Dim sjisEnc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding(932)
        Dim writer3 As New System.IO.StreamWriter( _
            pPATH, _
            True, _
            sjisEnc)

        fexit = True
        Try
            ' OUTCNT is shared with N下4CSV03, so each call starts its own count from zero.
            OUTCNT = 0
            'SQLステートメント実行
            r = db.ExecuteSql2(S3)
            'レコードあるか？     
            If r.HasRows Then
                Do Until r.Read() = False   'データがなくなるまで取
                    Dim tb1_NENDO As Date = r("tb1_NENDO")
                    'データ区分補正
                    Dim tb1_区分 As String = If(r("tb1_区分") = 0, 1, r("tb1_区分"))


                    OUTData = ""

                    ' The first five fields use the same era, month, zero-padding and record-code
                    ' format as in N下4CSV03.
                    OUTData &= """" & GetWareki(r("tb1_NENDO")).Substring(5, 2) & """"
                    OUTData &= ",""" & GetWarekiYM(r("tb1_TUKI")).Substring(5, 4) & """"
                    OUTData &= "," & Integer.Parse(r("tb1_TCD")).ToString("00")
                    OUTData &= "," & Integer.Parse(r("tb1_HCD")).ToString("000")
                    OUTData &= ",""N" & tb1_区分 & "4"""
                    ' Unlike N下4CSV03, the sixth field echoes the gDIV argument, which matches the
                    ' filter used in the query.
                    OUTData &= "," & gDIV
                    OUTData &= ",""計"""
                    ' Line layout after the label 計: five values 101–105, then eight groups from
                    ' 110 to 180. In each group the x0 column is quoted as text and is followed by
                    ' five unquoted values x1–x5. Last come the label 合計 and the values 191–195,
                    ' giving 58 value fields in total.
                    OUTData &= "," & r("tb1_NN4_101")
                    OUTData &= "," & r("tb1_NN4_102")
                    OUTData &= "," & r("tb1_NN4_103")
                    OUTData &= "," & r("tb1_NN4_104")
                    OUTData &= "," & r("tb1_NN4_105")
                    ' Quoting only the x0 column of each group keeps that field as text in the
                    ' CSV, even when it looks numeric.
                    OUTData &= ",""" & r("tb1_NN4_110") & """"
                    OUTData &= "," & r("tb1_NN4_111")
                    OUTData &= "," & r("tb1_NN4_112")
                    OUTData &= "," & r("tb1_NN4_113")
                    OUTData &= "," & r("tb1_NN4_114")
                    OUTData &= "," & r("tb1_NN4_115")
                    OUTData &= ",""" & r("tb1_NN4_120") & """"
                    OUTData &= "," & r("tb1_NN4_121")
                    OUTData &= "," & r("tb1_NN4_122")
                    OUTData &= "," & r("tb1_NN4_123")
                    OUTData &= "," & r("tb1_NN4_124")
                    OUTData &= "," & r("tb1_NN4_125")
                    OUTData &= ",""" & r("tb1_NN4_130") & """"
                    OUTData &= "," & r("tb1_NN4_131")
                    OUTData &= "," & r("tb1_NN4_132")
                    OUTData &= "," & r("tb1_NN4_133")
                    OUTData &= "," & r("tb1_NN4_134")
                    OUTData &= "," & r("tb1_NN4_135")
                    OUTData &= ",""" & r("tb1_NN4_140") & """"
                    OUTData &= "," & r("tb1_NN4_141")
                    OUTData &= "," & r("tb1_NN4_142")
                    OUTData &= "," & r("tb1_NN4_143")
                    OUTData &= "," & r("tb1_NN4_144")
                    OUTData &= "," & r("tb1_NN4_145")
                    OUTData &= ",""" & r("tb1_NN4_150") & """"
                    OUTData &= "," & r("tb1_NN4_151")
                    OUTData &= "," & r("tb1_NN4_152")
                    OUTData &= "," & r("tb1_NN4_153")
                    OUTData &= "," & r("tb1_NN4_154")
                    OUTData &= "," & r("tb1_NN4_155")
                    OUTData &= ",""" & r("tb1_NN4_160") & """"
                    OUTData &= "," & r("tb1_NN4_161")
                    OUTData &= "," & r("tb1_NN4_162")
                    OUTData &= "," & r("tb1_NN4_163")
                    OUTData &= "," & r("tb1_NN4_164")
                    OUTData &= "," & r("tb1_NN4_165")
                    OUTData &= ",""" & r("tb1_NN4_170") & """"
                    OUTData &= "," & r("tb1_NN4_171")
                    OUTData &= "," & r("tb1_NN4_172")
                    OUTData &= "," & r("tb1_NN4_173")
                    OUTData &= "," & r("tb1_NN4_174")
                    OUTData &= "," & r("tb1_NN4_175")
                    OUTData &= ",""" & r("tb1_NN4_180") & """"
                    OUTData &= "," & r("tb1_NN4_181")
                    OUTData &= "," & r("tb1_NN4_182")
                    OUTData &= "," & r("tb1_NN4_183")
                    OUTData &= "," & r("tb1_NN4_184")
                    OUTData &= "," & r("tb1_NN4_185")
                    ' Its five totals 191–195 have no quoted head column; the fixed label 合計 takes
                    ' that place.
                    OUTData &= ",""合計"""
                    OUTData &= "," & r("tb1_NN4_191")
                    OUTData &= "," & r("tb1_NN4_192")
                    OUTData &= "," & r("tb1_NN4_193")
                    OUTData &= "," & r("tb1_NN4_194")
                    OUTData &= "," & r("tb1_NN4_195")
                    'バッファへ書込
                    writer3.WriteLine(CNM_CUT(OUTData))
                    ' This count drives the same delete-or-add decision in Finally as in N下4CSV03.
                    OUTCNT += 1
                Loop
            End If
            ' Flushes and closes on success. Clearing fexit tells Finally the writer is already
            ' closed.
            writer3.Close()
            fexit = False


        Catch ex As Exception
            ' The prefix names this function so that callers can tell which export failed.
            Throw New Exception("N下4CSV001 " & ex.Message, ex)
        Finally
            If fexit Then
                writer3.Close()
            End If

            ' As in N下4CSV03, only a file this call created and left empty is removed. Any other
            ' outcome adds OUTCNT to TANCNT.
            If OUTCNT = 0 And sFileExists = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                TANCNT += OUTCNT    'カウントをプラス
            End If

            If r IsNot Nothing Then r.Dispose()
        End Try

        N下4CSV001 = True
    End Function

End Class
End Namespace
