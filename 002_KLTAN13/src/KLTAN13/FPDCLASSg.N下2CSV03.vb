' Exports rows from table N02_01 for one month, prefecture code, insurer code and insurer class
' (with DIV fixed at 3) as CSV lines appended to a file in code page 932. The SQL is built as a
' string, read through db.ExecuteSql2, and each row becomes one line passed through CNM_CUT before
' writing. Row counts go into the shared fields OUTCNT (reset per call) and TANCNT (running
' total). A file that held no rows and did not exist before the call is removed.
Imports System.Data.Odbc
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it returns normally; any failure during the read loop is rethrown as
    ''' an exception with the method name prefixed, so callers never see False.
    ''' </summary>
    Public Function N下2CSV03(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim Reader As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim wW As String = ""

        Dim bOpen As Boolean = False
        ' Column aliases carry the tb1_ prefix so the loop below can read each value by a fixed
        ' name.
        SQL = "select "
        SQL += " tb1.NENDO As tb1_NENDO"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += ",tb1.TCD As tb1_TCD"
        SQL += ",tb1.HCD As tb1_HCD"
        SQL += ",tb1.DIV As tb1_DIV"
        SQL += ",tb1.区分 As tb1_区分"
        SQL += ",tb1.NN2_101 As tb1_NN2_101"
        SQL += ",tb1.NN2_102 As tb1_NN2_102"
        SQL += ",tb1.NN2_103 As tb1_NN2_103"
        SQL += ",tb1.NN2_104 As tb1_NN2_104"
        SQL += ",tb1.NN2_105 As tb1_NN2_105"
        SQL += ",tb1.NN2_110 As tb1_NN2_110"
        SQL += ",tb1.NN2_111 As tb1_NN2_111"
        SQL += ",tb1.NN2_112 As tb1_NN2_112"
        SQL += ",tb1.NN2_113 As tb1_NN2_113"
        SQL += ",tb1.NN2_114 As tb1_NN2_114"
        SQL += ",tb1.NN2_115 As tb1_NN2_115"
        SQL += ",tb1.NN2_120 As tb1_NN2_120"
        SQL += ",tb1.NN2_121 As tb1_NN2_121"
        SQL += ",tb1.NN2_122 As tb1_NN2_122"
        SQL += ",tb1.NN2_123 As tb1_NN2_123"
        SQL += ",tb1.NN2_124 As tb1_NN2_124"
        SQL += ",tb1.NN2_125 As tb1_NN2_125"
        SQL += ",tb1.NN2_130 As tb1_NN2_130"
        SQL += ",tb1.NN2_131 As tb1_NN2_131"
        SQL += ",tb1.NN2_132 As tb1_NN2_132"
        SQL += ",tb1.NN2_133 As tb1_NN2_133"
        SQL += ",tb1.NN2_134 As tb1_NN2_134"
        SQL += ",tb1.NN2_135 As tb1_NN2_135"
        SQL += ",tb1.NN2_140 As tb1_NN2_140"
        SQL += ",tb1.NN2_141 As tb1_NN2_141"
        SQL += ",tb1.NN2_142 As tb1_NN2_142"
        SQL += ",tb1.NN2_143 As tb1_NN2_143"
        SQL += ",tb1.NN2_144 As tb1_NN2_144"
        SQL += ",tb1.NN2_145 As tb1_NN2_145"
        SQL += ",tb1.NN2_150 As tb1_NN2_150"
        SQL += ",tb1.NN2_151 As tb1_NN2_151"
        SQL += ",tb1.NN2_152 As tb1_NN2_152"
        SQL += ",tb1.NN2_153 As tb1_NN2_153"
        SQL += ",tb1.NN2_154 As tb1_NN2_154"
        SQL += ",tb1.NN2_155 As tb1_NN2_155"
        SQL += ",tb1.NN2_160 As tb1_NN2_160"
        SQL += ",tb1.NN2_161 As tb1_NN2_161"
        SQL += ",tb1.NN2_162 As tb1_NN2_162"
        SQL += ",tb1.NN2_163 As tb1_NN2_163"
        SQL += ",tb1.NN2_164 As tb1_NN2_164"
        SQL += ",tb1.NN2_165 As tb1_NN2_165"
        SQL += ",tb1.NN2_170 As tb1_NN2_170"
        SQL += ",tb1.NN2_171 As tb1_NN2_171"
        SQL += ",tb1.NN2_172 As tb1_NN2_172"
        SQL += ",tb1.NN2_173 As tb1_NN2_173"
        SQL += ",tb1.NN2_174 As tb1_NN2_174"
        SQL += ",tb1.NN2_175 As tb1_NN2_175"
        SQL += ",tb1.NN2_180 As tb1_NN2_180"
        SQL += ",tb1.NN2_181 As tb1_NN2_181"
        SQL += ",tb1.NN2_182 As tb1_NN2_182"
        SQL += ",tb1.NN2_183 As tb1_NN2_183"
        SQL += ",tb1.NN2_184 As tb1_NN2_184"
        SQL += ",tb1.NN2_185 As tb1_NN2_185"
        SQL += ",tb1.NN2_191 As tb1_NN2_191"
        SQL += ",tb1.NN2_192 As tb1_NN2_192"
        SQL += ",tb1.NN2_193 As tb1_NN2_193"
        SQL += ",tb1.NN2_194 As tb1_NN2_194"
        SQL += ",tb1.NN2_195 As tb1_NN2_195"

        SQL += " from N02_01 As tb1 "
        ' Only g年月 is a string, and its single quotes are doubled before it is embedded. The three
        ' numeric filters are concatenated as integers, and DIV is pinned to 3, matching the
        ' constant 3 written in each line.
        SQL += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分
        ' Rows come out in NENDO order, so lines append in ascending fiscal-year order.
        SQL += " ORDER BY NENDO ASC "
        N下2CSV03 = False
        ' Records whether the file existed before this call, so the Finally block can tell a file
        ' created here from one that earlier exports already filled.
        Dim wExist As Boolean = File.Exists(pPATH)

        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Opens in append mode (True), so successive calls add to the same file rather than
        ' overwriting it.
        Dim wSw As New StreamWriter(pPATH, True, enc)
        bOpen = True
        Try
            ' OUTCNT counts only this call's lines; it is reset here before any row is read.
            OUTCNT = 0
            Reader = db.ExecuteSql2(SQL)
            If Reader.HasRows Then
                While Reader.Read()
                    Dim N00_NENDO As Date = Reader("tb1_NENDO")
                    Dim N00_DIV As String = Reader("tb1_DIV")
                    ' A class value of 0 is output as 1, so the label below becomes "N12" for both
                    ' 0 and 1, and "N22" for 2.
                    Dim N00_区分 As String = If(Reader("tb1_区分") = 0, 1, Reader("tb1_区分"))

                    wW = ""
                    ' Takes two characters starting at index 5 of GetWareki's result for NENDO,
                    ' quoted.
                    wW &= """" & GetWareki(Reader("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes four characters starting at index 5 of GetWarekiYM's result for TUKI,
                    ' quoted.
                    wW &= ",""" & GetWarekiYM(Reader("tb1_TUKI")).Substring(5, 4) & """"
                    ' Codes are zero-padded: TCD 7 becomes 07 and HCD 45 becomes 045.
                    wW &= "," & Integer.Parse(Reader("tb1_TCD")).ToString("00")
                    wW &= "," & Integer.Parse(Reader("tb1_HCD")).ToString("000")
                    wW &= ",""N" & N00_区分 & "2"""
                    ' The literal 3 mirrors the DIV=3 filter in the WHERE clause.
                    wW &= "," & 3
                    wW &= ",""計"""
                    ' Columns follow in blocks: a label-like field (110, 120 … 180) written in
                    ' quotes, then five unquoted values (x1–x5). The first block (101–105) has the
                    ' fixed label 計 before it, and the last block (191–195) has 合計.
                    wW &= "," & Reader("tb1_NN2_101")
                    wW &= "," & Reader("tb1_NN2_102")
                    wW &= "," & Reader("tb1_NN2_103")
                    wW &= "," & Reader("tb1_NN2_104")
                    wW &= "," & Reader("tb1_NN2_105")
                    wW &= ",""" & Reader("tb1_NN2_110") & """"
                    wW &= "," & Reader("tb1_NN2_111")
                    wW &= "," & Reader("tb1_NN2_112")
                    wW &= "," & Reader("tb1_NN2_113")
                    wW &= "," & Reader("tb1_NN2_114")
                    wW &= "," & Reader("tb1_NN2_115")
                    wW &= ",""" & Reader("tb1_NN2_120") & """"
                    wW &= "," & Reader("tb1_NN2_121")
                    wW &= "," & Reader("tb1_NN2_122")
                    wW &= "," & Reader("tb1_NN2_123")
                    wW &= "," & Reader("tb1_NN2_124")
                    wW &= "," & Reader("tb1_NN2_125")
                    wW &= ",""" & Reader("tb1_NN2_130") & """"
                    wW &= "," & Reader("tb1_NN2_131")
                    wW &= "," & Reader("tb1_NN2_132")
                    wW &= "," & Reader("tb1_NN2_133")
                    wW &= "," & Reader("tb1_NN2_134")
                    wW &= "," & Reader("tb1_NN2_135")
                    wW &= ",""" & Reader("tb1_NN2_140") & """"
                    wW &= "," & Reader("tb1_NN2_141")
                    wW &= "," & Reader("tb1_NN2_142")
                    wW &= "," & Reader("tb1_NN2_143")
                    wW &= "," & Reader("tb1_NN2_144")
                    wW &= "," & Reader("tb1_NN2_145")
                    wW &= ",""" & Reader("tb1_NN2_150") & """"
                    wW &= "," & Reader("tb1_NN2_151")
                    wW &= "," & Reader("tb1_NN2_152")
                    wW &= "," & Reader("tb1_NN2_153")
                    wW &= "," & Reader("tb1_NN2_154")
                    wW &= "," & Reader("tb1_NN2_155")
                    wW &= ",""" & Reader("tb1_NN2_160") & """"
                    wW &= "," & Reader("tb1_NN2_161")
                    wW &= "," & Reader("tb1_NN2_162")
                    wW &= "," & Reader("tb1_NN2_163")
                    wW &= "," & Reader("tb1_NN2_164")
                    wW &= "," & Reader("tb1_NN2_165")
                    wW &= ",""" & Reader("tb1_NN2_170") & """"
                    wW &= "," & Reader("tb1_NN2_171")
                    wW &= "," & Reader("tb1_NN2_172")
                    wW &= "," & Reader("tb1_NN2_173")
                    wW &= "," & Reader("tb1_NN2_174")
                    wW &= "," & Reader("tb1_NN2_175")
                    wW &= ",""" & Reader("tb1_NN2_180") & """"
                    wW &= "," & Reader("tb1_NN2_181")
                    wW &= "," & Reader("tb1_NN2_182")
                    wW &= "," & Reader("tb1_NN2_183")
                    wW &= "," & Reader("tb1_NN2_184")
                    wW &= "," & Reader("tb1_NN2_185")
                    wW &= ",""合計"""
                    wW &= "," & Reader("tb1_NN2_191")
                    wW &= "," & Reader("tb1_NN2_192")
                    wW &= "," & Reader("tb1_NN2_193")
                    wW &= "," & Reader("tb1_NN2_194")
                    wW &= "," & Reader("tb1_NN2_195")


                    ' CNM_CUT is applied to the whole assembled line just before it is written.
                    wSw.WriteLine(CNM_CUT(wW))
                    OUTCNT += 1
                End While
            End If
            ' Closing inside Try and clearing bOpen keeps the Finally block from closing the
            ' writer a second time.
            wSw.Close()
            bOpen = False
        Catch ex As Exception
            ' The original exception is kept as InnerException. Finally still runs before it
            ' propagates, so a partly written file is closed and counted.
            Throw New Exception("N下2CSV03 " & ex.Message, ex)
        Finally
            ' Reached only when an exception skipped the normal Close above.
            If bOpen Then
                wSw.Close()
            End If
            ' When zero rows were written and the file was newly created by the StreamWriter, the
            ' empty file is deleted. A file that existed beforehand is always kept, even if this
            ' call added nothing.
            If OUTCNT = 0 And Not wExist And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' TANCNT accumulates across calls. On the delete branch OUTCNT is 0, so skipping
                ' this add changes nothing.
                TANCNT += OUTCNT
            End If
            ' Reader stays Nothing if ExecuteSql2 threw before returning, hence the check.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try

        ' Reached only after the Try block completed without an exception.
        N下2CSV03 = True

    End Function
End Class
End Namespace
