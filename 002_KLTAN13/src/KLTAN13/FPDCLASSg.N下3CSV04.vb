' Appends rows of table N03_01 to the CSV file at pPATH in code page 932, one line per row for a
' given month, prefecture number, insurer number and category, with DIV fixed at 4. The query is
' built as one string and run through db.ExecuteSql2, and each row becomes a line through
' GetWareki, GetWarekiYM and CNM_CUT. Class-level counters are shared: OUTCNT counts this call's
' lines and is added to the running TANCNT total. A file that this call created but left empty is
' deleted in the Finally block.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the export finishes; any failure inside the Try leaves the function by a
    ''' wrapped exception, so a caller never sees False.
    ''' </summary>
    Public Function N下3CSV04(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String,
                            ByVal g都道府県番号 As Integer,
                            ByVal g保険者番号 As Integer,
                            ByVal g保険者区分 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim OUTs As String = ""

        ' True while Fs is open and still has to be closed, so the Finally block closes it only
        ' when the normal path did not.
        Dim CLOSEFLAG As Boolean = False

        'データリーダー作成（歳出）
        SQL = "select "

        ' The tb1_ aliases are the names the reader is indexed by below, so a renamed column must
        ' change in both places.
        SQL += " tb1.NENDO As tb1_NENDO"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += ",tb1.TCD As tb1_TCD"
        SQL += ",tb1.HCD As tb1_HCD"
        SQL += ",tb1.DIV As tb1_DIV"
        SQL += ",tb1.区分 As tb1_区分"
        SQL += ",tb1.NN3_101 As tb1_NN3_101"
        SQL += ",tb1.NN3_102 As tb1_NN3_102"
        SQL += ",tb1.NN3_103 As tb1_NN3_103"
        SQL += ",tb1.NN3_104 As tb1_NN3_104"
        SQL += ",tb1.NN3_105 As tb1_NN3_105"
        SQL += ",tb1.NN3_110 As tb1_NN3_110"
        SQL += ",tb1.NN3_111 As tb1_NN3_111"
        SQL += ",tb1.NN3_112 As tb1_NN3_112"
        SQL += ",tb1.NN3_113 As tb1_NN3_113"
        SQL += ",tb1.NN3_114 As tb1_NN3_114"
        SQL += ",tb1.NN3_115 As tb1_NN3_115"
        SQL += ",tb1.NN3_120 As tb1_NN3_120"
        SQL += ",tb1.NN3_121 As tb1_NN3_121"
        SQL += ",tb1.NN3_122 As tb1_NN3_122"
        SQL += ",tb1.NN3_123 As tb1_NN3_123"
        SQL += ",tb1.NN3_124 As tb1_NN3_124"
        SQL += ",tb1.NN3_125 As tb1_NN3_125"
        SQL += ",tb1.NN3_130 As tb1_NN3_130"
        SQL += ",tb1.NN3_131 As tb1_NN3_131"
        SQL += ",tb1.NN3_132 As tb1_NN3_132"
        SQL += ",tb1.NN3_133 As tb1_NN3_133"
        SQL += ",tb1.NN3_134 As tb1_NN3_134"
        SQL += ",tb1.NN3_135 As tb1_NN3_135"
        SQL += ",tb1.NN3_140 As tb1_NN3_140"
        SQL += ",tb1.NN3_141 As tb1_NN3_141"
        SQL += ",tb1.NN3_142 As tb1_NN3_142"
        SQL += ",tb1.NN3_143 As tb1_NN3_143"
        SQL += ",tb1.NN3_144 As tb1_NN3_144"
        SQL += ",tb1.NN3_145 As tb1_NN3_145"
        SQL += ",tb1.NN3_150 As tb1_NN3_150"
        SQL += ",tb1.NN3_151 As tb1_NN3_151"
        SQL += ",tb1.NN3_152 As tb1_NN3_152"
        SQL += ",tb1.NN3_153 As tb1_NN3_153"
        SQL += ",tb1.NN3_154 As tb1_NN3_154"
        SQL += ",tb1.NN3_155 As tb1_NN3_155"
        SQL += ",tb1.NN3_160 As tb1_NN3_160"
        SQL += ",tb1.NN3_161 As tb1_NN3_161"
        SQL += ",tb1.NN3_162 As tb1_NN3_162"
        SQL += ",tb1.NN3_163 As tb1_NN3_163"
        SQL += ",tb1.NN3_164 As tb1_NN3_164"
        SQL += ",tb1.NN3_165 As tb1_NN3_165"
        SQL += ",tb1.NN3_170 As tb1_NN3_170"
        SQL += ",tb1.NN3_171 As tb1_NN3_171"
        SQL += ",tb1.NN3_172 As tb1_NN3_172"
        SQL += ",tb1.NN3_173 As tb1_NN3_173"
        SQL += ",tb1.NN3_174 As tb1_NN3_174"
        SQL += ",tb1.NN3_175 As tb1_NN3_175"
        SQL += ",tb1.NN3_180 As tb1_NN3_180"
        SQL += ",tb1.NN3_181 As tb1_NN3_181"
        SQL += ",tb1.NN3_182 As tb1_NN3_182"
        SQL += ",tb1.NN3_183 As tb1_NN3_183"
        SQL += ",tb1.NN3_184 As tb1_NN3_184"
        SQL += ",tb1.NN3_185 As tb1_NN3_185"
        SQL += ",tb1.NN3_191 As tb1_NN3_191"
        SQL += ",tb1.NN3_192 As tb1_NN3_192"
        SQL += ",tb1.NN3_193 As tb1_NN3_193"
        SQL += ",tb1.NN3_194 As tb1_NN3_194"
        SQL += ",tb1.NN3_195 As tb1_NN3_195"

        SQL += " from N03_01 As tb1 "
        ' Single quotes in the month are doubled so the value stays inside its SQL string literal,
        ' and Nothing becomes an empty string; for example O'x becomes 'O''x'. The integer
        ' parameters are concatenated as numbers.
        SQL += "  where tb1.TUKI='" & If(g年月, "").Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=4 AND tb1.区分=" & g保険者区分
        ' Ascending year order makes the appended lines come out year by year.
        SQL += " ORDER BY NENDO ASC "
        N下3CSV04 = False '失敗を想定
        ' Checked before opening, because the append-mode StreamWriter creates a missing file;
        ' Finally uses this flag to tell a file it created from one that already existed.
        Dim w出力先ファイルAlreadyExists As Boolean = System.IO.File.Exists(pPATH)

        Dim myEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode keeps any existing content and adds the new lines at the end.
        Dim Fs As New System.IO.StreamWriter(pPATH, True, myEncoding)
        'ファイルオープン
        CLOSEFLAG = True
        Try
            ' Reset so that OUTCNT counts only this call's lines, which the empty-file check in
            ' Finally depends on.
            OUTCNT = 0
            dr = db.ExecuteSql2(SQL)
            If dr.HasRows Then
                Do Until dr.Read = False
                    Dim w年度 As Date = dr("tb1_NENDO")
                    Dim WORK As String = dr("tb1_DIV")
                    ' Category 0 is written as 1, so 区分 = 0 yields the code "N14" and 区分 = 2
                    ' yields "N24".
                    Dim sw区分 As String = If(dr("tb1_区分") = 0, 1, dr("tb1_区分"))

                    OUTs = ""
                    '年度
                    OUTs += """" & GetWareki(dr("tb1_NENDO")).Substring(5, 2) & """"
                    OUTs += ",""" & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) & """"
                    ' Prefecture and insurer numbers are zero-padded, e.g. 7 becomes "07" and 45
                    ' becomes "045".
                    OUTs += "," & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    OUTs += "," & Integer.Parse(dr("tb1_HCD")).ToString("000")
                    OUTs += ",""N" & sw区分 & "4"""
                    ' The DIV field is written as the constant 4, which matches the query filter.
                    OUTs += "," & 4
                    OUTs += ",""計"""
                    OUTs += "," & dr("tb1_NN3_101")
                    OUTs += "," & dr("tb1_NN3_102")
                    OUTs += "," & dr("tb1_NN3_103")
                    OUTs += "," & dr("tb1_NN3_104")
                    OUTs += "," & dr("tb1_NN3_105")
                    ' The columns ending in 0 (110 through 180) are written inside double quotes,
                    ' while the other columns are written as they are.
                    OUTs += ",""" & dr("tb1_NN3_110") & """"
                    OUTs += "," & dr("tb1_NN3_111")
                    OUTs += "," & dr("tb1_NN3_112")
                    OUTs += "," & dr("tb1_NN3_113")
                    OUTs += "," & dr("tb1_NN3_114")
                    OUTs += "," & dr("tb1_NN3_115")
                    OUTs += ",""" & dr("tb1_NN3_120") & """"
                    OUTs += "," & dr("tb1_NN3_121")
                    OUTs += "," & dr("tb1_NN3_122")
                    OUTs += "," & dr("tb1_NN3_123")
                    OUTs += "," & dr("tb1_NN3_124")
                    OUTs += "," & dr("tb1_NN3_125")
                    OUTs += ",""" & dr("tb1_NN3_130") & """"
                    OUTs += "," & dr("tb1_NN3_131")
                    OUTs += "," & dr("tb1_NN3_132")
                    OUTs += "," & dr("tb1_NN3_133")
                    OUTs += "," & dr("tb1_NN3_134")
                    OUTs += "," & dr("tb1_NN3_135")
                    OUTs += ",""" & dr("tb1_NN3_140") & """"
                    OUTs += "," & dr("tb1_NN3_141")
                    OUTs += "," & dr("tb1_NN3_142")
                    OUTs += "," & dr("tb1_NN3_143")
                    OUTs += "," & dr("tb1_NN3_144")
                    OUTs += "," & dr("tb1_NN3_145")
                    OUTs += ",""" & dr("tb1_NN3_150") & """"
                    OUTs += "," & dr("tb1_NN3_151")
                    OUTs += "," & dr("tb1_NN3_152")
                    OUTs += "," & dr("tb1_NN3_153")
                    OUTs += "," & dr("tb1_NN3_154")
                    OUTs += "," & dr("tb1_NN3_155")
                    OUTs += ",""" & dr("tb1_NN3_160") & """"
                    OUTs += "," & dr("tb1_NN3_161")
                    OUTs += "," & dr("tb1_NN3_162")
                    OUTs += "," & dr("tb1_NN3_163")
                    OUTs += "," & dr("tb1_NN3_164")
                    OUTs += "," & dr("tb1_NN3_165")
                    OUTs += ",""" & dr("tb1_NN3_170") & """"
                    OUTs += "," & dr("tb1_NN3_171")
                    OUTs += "," & dr("tb1_NN3_172")
                    OUTs += "," & dr("tb1_NN3_173")
                    OUTs += "," & dr("tb1_NN3_174")
                    OUTs += "," & dr("tb1_NN3_175")
                    OUTs += ",""" & dr("tb1_NN3_180") & """"
                    OUTs += "," & dr("tb1_NN3_181")
                    OUTs += "," & dr("tb1_NN3_182")
                    OUTs += "," & dr("tb1_NN3_183")
                    OUTs += "," & dr("tb1_NN3_184")
                    OUTs += "," & dr("tb1_NN3_185")
                    ' A fixed label "合計" comes before the totals group 191–195, as "計" does before
                    ' 101–105.
                    OUTs += ",""合計"""
                    OUTs += "," & dr("tb1_NN3_191")
                    OUTs += "," & dr("tb1_NN3_192")
                    OUTs += "," & dr("tb1_NN3_193")
                    OUTs += "," & dr("tb1_NN3_194")
                    OUTs += "," & dr("tb1_NN3_195")

                    ' Each line is passed through CNM_CUT before it is written.
                    Fs.WriteLine(CNM_CUT(OUTs))

                    OUTCNT += 1
                Loop
            End If

            '後処理
            Fs.Close()
            ' Cleared after the explicit Close so the Finally block does not close the writer
            ' again.
            CLOSEFLAG = False
        Catch ex As Exception
            ' The function name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("N下3CSV04 " & ex.Message, ex)
        Finally
            If CLOSEFLAG = True Then Fs.Close()
            ' A new path that received no rows is deleted, so no empty file is left behind; a file
            ' that already existed is kept even when this call wrote nothing to it.
            If OUTCNT = 0 And w出力先ファイルAlreadyExists = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                ' TANCNT builds up across calls, and this adds the lines written here.
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last, after the file decision, on both the success path and
            ' the failure path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' Reached only when no exception occurred, because the Catch always rethrows.
        N下3CSV04 = True
    End Function
End Class
End Namespace
