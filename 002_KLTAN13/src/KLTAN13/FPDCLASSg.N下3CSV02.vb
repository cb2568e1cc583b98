' Exports one insurer's N03_01 rows for a given submission month as CSV lines appended to the file
' at pPATH. The query is built from the arguments and run through db.ExecuteSql2, and each
' returned row becomes one line: header fields, eight groups of a quoted label plus five values,
' and a "合計" group. The method resets the shared OUTCNT counter, adds it to TANCNT afterwards, and
' removes a newly created file that received no rows. Errors are rethrown with the method name
' prefixed.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Data.Odbc
Imports System.Math
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '--------------------------------------------------------------------------------
    '        Ｎ下３ＣＳＶ出力（財政状況調）集計
    '        引数        :   PATH            =   出力パス
    '                        g年度           =   年度
    '                        g年月           =   年月
    '                        g都道府県番号   =   都道府県番号
    '                        g保険者番号     =   保険者番号
    '                        g保険者区分     =   保険者区分
    '        戻り値      :   True            =   作成完了
    '--------------------------------------------------------------------------------
    Public Function N下3CSV02(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever returned
        ' before disposing it.
        Dim r As OdbcDataReader = Nothing
        Dim WW_SQL As String = ""
        Dim WW_CSV As String = ""
        ' True while the writer is open and still owes a Close; the Finally block reads it to
        ' close the file when an exception interrupted the normal path.
        Dim LW_FILELOG As Boolean = False
        Dim WK年度 As Date
        Dim WKDIV As String
        Dim WK区分 As String

        WW_SQL = "select "
        WW_SQL &= " tb1.NENDO As tb1_NENDO"
        WW_SQL &= ",tb1.TUKI As tb1_TUKI"
        WW_SQL &= ",tb1.TCD As tb1_TCD"
        WW_SQL &= ",tb1.HCD As tb1_HCD"
        WW_SQL &= ",tb1.DIV As tb1_DIV"
        WW_SQL &= ",tb1.区分 As tb1_区分"
        WW_SQL &= ",tb1.NN3_101 As tb1_NN3_101"
        WW_SQL &= ",tb1.NN3_102 As tb1_NN3_102"
        WW_SQL &= ",tb1.NN3_103 As tb1_NN3_103"
        WW_SQL &= ",tb1.NN3_104 As tb1_NN3_104"
        WW_SQL &= ",tb1.NN3_105 As tb1_NN3_105"
        WW_SQL &= ",tb1.NN3_110 As tb1_NN3_110"
        WW_SQL &= ",tb1.NN3_111 As tb1_NN3_111"
        WW_SQL &= ",tb1.NN3_112 As tb1_NN3_112"
        WW_SQL &= ",tb1.NN3_113 As tb1_NN3_113"
        WW_SQL &= ",tb1.NN3_114 As tb1_NN3_114"
        WW_SQL &= ",tb1.NN3_115 As tb1_NN3_115"
        WW_SQL &= ",tb1.NN3_120 As tb1_NN3_120"
        WW_SQL &= ",tb1.NN3_121 As tb1_NN3_121"
        WW_SQL &= ",tb1.NN3_122 As tb1_NN3_122"
        WW_SQL &= ",tb1.NN3_123 As tb1_NN3_123"
        WW_SQL &= ",tb1.NN3_124 As tb1_NN3_124"
        WW_SQL &= ",tb1.NN3_125 As tb1_NN3_125"
        WW_SQL &= ",tb1.NN3_130 As tb1_NN3_130"
        WW_SQL &= ",tb1.NN3_131 As tb1_NN3_131"
        WW_SQL &= ",tb1.NN3_132 As tb1_NN3_132"
        WW_SQL &= ",tb1.NN3_133 As tb1_NN3_133"
        WW_SQL &= ",tb1.NN3_134 As tb1_NN3_134"
        WW_SQL &= ",tb1.NN3_135 As tb1_NN3_135"
        WW_SQL &= ",tb1.NN3_140 As tb1_NN3_140"
        WW_SQL &= ",tb1.NN3_141 As tb1_NN3_141"
        WW_SQL &= ",tb1.NN3_142 As tb1_NN3_142"
        WW_SQL &= ",tb1.NN3_143 As tb1_NN3_143"
        WW_SQL &= ",tb1.NN3_144 As tb1_NN3_144"
        WW_SQL &= ",tb1.NN3_145 As tb1_NN3_145"
        WW_SQL &= ",tb1.NN3_150 As tb1_NN3_150"
        WW_SQL &= ",tb1.NN3_151 As tb1_NN3_151"
        WW_SQL &= ",tb1.NN3_152 As tb1_NN3_152"
        WW_SQL &= ",tb1.NN3_153 As tb1_NN3_153"
        WW_SQL &= ",tb1.NN3_154 As tb1_NN3_154"
        WW_SQL &= ",tb1.NN3_155 As tb1_NN3_155"
        WW_SQL &= ",tb1.NN3_160 As tb1_NN3_160"
        WW_SQL &= ",tb1.NN3_161 As tb1_NN3_161"
        WW_SQL &= ",tb1.NN3_162 As tb1_NN3_162"
        WW_SQL &= ",tb1.NN3_163 As tb1_NN3_163"
        WW_SQL &= ",tb1.NN3_164 As tb1_NN3_164"
        WW_SQL &= ",tb1.NN3_165 As tb1_NN3_165"
        WW_SQL &= ",tb1.NN3_170 As tb1_NN3_170"
        WW_SQL &= ",tb1.NN3_171 As tb1_NN3_171"
        WW_SQL &= ",tb1.NN3_172 As tb1_NN3_172"
        WW_SQL &= ",tb1.NN3_173 As tb1_NN3_173"
        WW_SQL &= ",tb1.NN3_174 As tb1_NN3_174"
        WW_SQL &= ",tb1.NN3_175 As tb1_NN3_175"
        WW_SQL &= ",tb1.NN3_180 As tb1_NN3_180"
        WW_SQL &= ",tb1.NN3_181 As tb1_NN3_181"
        WW_SQL &= ",tb1.NN3_182 As tb1_NN3_182"
        WW_SQL &= ",tb1.NN3_183 As tb1_NN3_183"
        WW_SQL &= ",tb1.NN3_184 As tb1_NN3_184"
        WW_SQL &= ",tb1.NN3_185 As tb1_NN3_185"
        WW_SQL &= ",tb1.NN3_191 As tb1_NN3_191"
        WW_SQL &= ",tb1.NN3_192 As tb1_NN3_192"
        WW_SQL &= ",tb1.NN3_193 As tb1_NN3_193"
        WW_SQL &= ",tb1.NN3_194 As tb1_NN3_194"
        WW_SQL &= ",tb1.NN3_195 As tb1_NN3_195"
        WW_SQL &= " from N03_01 As tb1 "
        ' Single quotes in the month are doubled so it stays one SQL string literal; the three
        ' integers are concatenated as plain digits, and DIV is fixed at 2.
        WW_SQL &= "  where tb1.TUKI='" & If(g年月 Is Nothing, g年月, g年月.Replace("'", "''")) & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=2 AND tb1.区分=" & g保険者区分
        ' Rows come out in NENDO order, so lines for several years are appended oldest first.
        WW_SQL &= " ORDER BY NENDO ASC "

        N下3CSV02 = False
        ' Checked before the StreamWriter is created, because opening in append mode creates a
        ' missing file, and the cleanup below must know whether the file existed before this call.
        Dim WW_FILEexist As Boolean = File.Exists(pPATH)
        Dim WW_ENC As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode lets successive calls (and other exports sharing pPATH) add lines to one
        ' file; code page 932 writes the Japanese text in Shift-JIS.
        Dim myFile As New System.IO.StreamWriter(pPATH, True, WW_ENC)
        LW_FILELOG = True
        Try
            ' OUTCNT counts only this call's lines; the Finally block relies on it being reset
            ' here.
            OUTCNT = 0
            'CSV出力ファイル内容
            r = db.ExecuteSql2(WW_SQL)
            If r.HasRows Then
                While r.Read
                    WK年度 = CDate(r("tb1_NENDO"))
                    WKDIV = r("tb1_DIV")
                    WK区分 = If(r("tb1_区分") = 0, 1, r("tb1_区分"))
                    WW_CSV = ""
                    ' Takes the two characters at offset 5 of the GetWareki text; a result shorter
                    ' than seven characters throws, which the Catch reports.
                    WW_CSV &= """" & GetWareki(r("tb1_NENDO")).Substring(5, 2) & """" '年度
                    ' Takes four characters at offset 5 of the GetWarekiYM text, with the same
                    ' length requirement.
                    WW_CSV &= ",""" & GetWarekiYM(r("tb1_TUKI")).Substring(5, 4) & """" '提出年月
                    ' Zero-padded to two digits, e.g. 7 becomes "07"; the insurer number on the
                    ' next line pads to three, e.g. 42 becomes "042".
                    WW_CSV &= "," & Integer.Parse(r("tb1_TCD")).ToString("00") '都道府県
                    WW_CSV &= "," & Integer.Parse(r("tb1_HCD")).ToString("000") '保険者
                    WW_CSV &= ",""N" & WK区分 & "3""" '区分
                    WW_CSV &= "," & 2 '調区分
                    WW_CSV &= ",""計""" 'データ区分

                    ' The five values of each group are written unquoted as returned, while the
                    ' columns ending in 0 (110 through 180) are quoted as that group's label.
                    WW_CSV &= "," & r("tb1_NN3_101")
                    WW_CSV &= "," & r("tb1_NN3_102")
                    WW_CSV &= "," & r("tb1_NN3_103")
                    WW_CSV &= "," & r("tb1_NN3_104")
                    WW_CSV &= "," & r("tb1_NN3_105")
                    WW_CSV &= ",""" & r("tb1_NN3_110") & """"
                    WW_CSV &= "," & r("tb1_NN3_111")
                    WW_CSV &= "," & r("tb1_NN3_112")
                    WW_CSV &= "," & r("tb1_NN3_113")
                    WW_CSV &= "," & r("tb1_NN3_114")
                    WW_CSV &= "," & r("tb1_NN3_115")
                    WW_CSV &= ",""" & r("tb1_NN3_120") & """"
                    WW_CSV &= "," & r("tb1_NN3_121")
                    WW_CSV &= "," & r("tb1_NN3_122")
                    WW_CSV &= "," & r("tb1_NN3_123")
                    WW_CSV &= "," & r("tb1_NN3_124")
                    WW_CSV &= "," & r("tb1_NN3_125")
                    WW_CSV &= ",""" & r("tb1_NN3_130") & """"
                    WW_CSV &= "," & r("tb1_NN3_131")
                    WW_CSV &= "," & r("tb1_NN3_132")
                    WW_CSV &= "," & r("tb1_NN3_133")
                    WW_CSV &= "," & r("tb1_NN3_134")
                    WW_CSV &= "," & r("tb1_NN3_135")
                    WW_CSV &= ",""" & r("tb1_NN3_140") & """"
                    WW_CSV &= "," & r("tb1_NN3_141")
                    WW_CSV &= "," & r("tb1_NN3_142")
                    WW_CSV &= "," & r("tb1_NN3_143")
                    WW_CSV &= "," & r("tb1_NN3_144")
                    WW_CSV &= "," & r("tb1_NN3_145")
                    WW_CSV &= ",""" & r("tb1_NN3_150") & """"
                    WW_CSV &= "," & r("tb1_NN3_151")
                    WW_CSV &= "," & r("tb1_NN3_152")
                    WW_CSV &= "," & r("tb1_NN3_153")
                    WW_CSV &= "," & r("tb1_NN3_154")
                    WW_CSV &= "," & r("tb1_NN3_155")
                    WW_CSV &= ",""" & r("tb1_NN3_160") & """"
                    WW_CSV &= "," & r("tb1_NN3_161")
                    WW_CSV &= "," & r("tb1_NN3_162")
                    WW_CSV &= "," & r("tb1_NN3_163")
                    WW_CSV &= "," & r("tb1_NN3_164")
                    WW_CSV &= "," & r("tb1_NN3_165")
                    WW_CSV &= ",""" & r("tb1_NN3_170") & """"
                    WW_CSV &= "," & r("tb1_NN3_171")
                    WW_CSV &= "," & r("tb1_NN3_172")
                    WW_CSV &= "," & r("tb1_NN3_173")
                    WW_CSV &= "," & r("tb1_NN3_174")
                    WW_CSV &= "," & r("tb1_NN3_175")
                    WW_CSV &= ",""" & r("tb1_NN3_180") & """"
                    WW_CSV &= "," & r("tb1_NN3_181")
                    WW_CSV &= "," & r("tb1_NN3_182")
                    WW_CSV &= "," & r("tb1_NN3_183")
                    WW_CSV &= "," & r("tb1_NN3_184")
                    WW_CSV &= "," & r("tb1_NN3_185")
                    ' The final group has a literal "合計" label instead of a database column,
                    ' followed by columns 191 to 195.
                    WW_CSV &= ",""合計"""
                    WW_CSV &= "," & r("tb1_NN3_191")
                    WW_CSV &= "," & r("tb1_NN3_192")
                    WW_CSV &= "," & r("tb1_NN3_193")
                    WW_CSV &= "," & r("tb1_NN3_194")
                    WW_CSV &= "," & r("tb1_NN3_195")
                    ' The whole line passes through CNM_CUT before it is written.
                    myFile.WriteLine(CNM_CUT(WW_CSV))
                    OUTCNT = OUTCNT + 1
                End While
            End If

            'CSV出力完了
            myFile.Close()
            ' Cleared after the normal Close so the Finally block does not close the writer a
            ' second time.
            LW_FILELOG = False
        Catch ex As Exception
            ' The original exception is kept as the inner exception; the Finally block still runs
            ' before it propagates.
            Throw New Exception("N下3CSV02 " + ex.Message, ex)
        Finally
            ' Closes the writer only when an exception skipped the Close above.
            If LW_FILELOG Then myFile.Close()
            ' Deletes the file only if this call created it and wrote nothing, so a file that
            ' earlier calls had already filled is never removed. Otherwise, e.g. with OUTCNT 3,
            ' TANCNT grows by 3; after a failure midway, the lines already written are still
            ' counted.
            If OUTCNT = 0 And WW_FILEexist = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If
            ' The reader is disposed whether or not reading succeeded.
            If r IsNot Nothing Then r.Dispose()
        End Try
        ' True is returned whenever no exception escapes, including when the query returned no
        ' rows.
        N下3CSV02 = True
    End Function
End Class
End Namespace
