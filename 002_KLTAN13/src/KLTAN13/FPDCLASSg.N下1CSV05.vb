' Appends one CSV line per matching row of table N01_01 to the file at pPATH, selecting rows by
' month, prefecture code, insurer code and category, with DIV fixed at 4. The SELECT is run
' through db.ExecuteSql2. Each row is formatted as a header, a fixed row count of 5 and nine
' groups of figures, then passed through CNM_CUT and written. Written lines are counted in the
' shared OUTCNT and added to TANCNT. A file that this call created but left empty is deleted.
' Release builds wrap failures in a Try; debug builds have no Try, so the cleanup runs only when
' nothing throws.
Imports KLTAN13.CLSSUB
Imports KLTAN13.CSVDT
Imports KLTAN13.FDB
Imports KLTAN13.ONEDB
Imports KLTAN13.cerUtil
Imports System.Data.Odbc
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "Ｎ下（１）ＣＳＶ抽出"
    ''' <summary>
    ''' Returns True whenever it finishes, because any failure leaves by an exception instead. Rows
    ''' are appended to pPATH, so repeated calls with the same path build one combined file.
    ''' </summary>
    Function N下1CSV05(
                        ByVal pPATH As String,
                        ByVal g年度 As String,
                        ByVal g年月 As String,
                        ByVal g都道府県番号 As Int32,
                        ByVal g保険者番号 As Int32,
                        ByVal g保険者区分 As Int32) As Boolean
        Dim rtn As Boolean
        Dim cD As OdbcDataReader = Nothing

        Dim sSql As String = ""
        Dim wrt As String = ""
        Dim fileWriteF As Boolean = False
        ' Code page 932 is Shift_JIS, which the writer needs for the Japanese labels 計 and 合計.
        Dim conEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

        sSql = "select "

        sSql = sSql & " tb1.NENDO As tb1_NENDO"
        sSql = sSql & ",tb1.TUKI As tb1_TUKI"
        sSql = sSql & ",tb1.TCD As tb1_TCD"
        sSql = sSql & ",tb1.HCD As tb1_HCD"
        sSql = sSql & ",tb1.DIV As tb1_DIV"
        sSql = sSql & ",tb1.区分 As tb1_区分"
        sSql = sSql & ",tb1.NN1_101 As tb1_NN1_101"
        sSql = sSql & ",tb1.NN1_102 As tb1_NN1_102"
        sSql = sSql & ",tb1.NN1_103 As tb1_NN1_103"
        sSql = sSql & ",tb1.NN1_104 As tb1_NN1_104"
        sSql = sSql & ",tb1.NN1_105 As tb1_NN1_105"
        sSql = sSql & ",tb1.NN1_110 As tb1_NN1_110"
        sSql = sSql & ",tb1.NN1_111 As tb1_NN1_111"
        sSql = sSql & ",tb1.NN1_112 As tb1_NN1_112"
        sSql = sSql & ",tb1.NN1_113 As tb1_NN1_113"
        sSql = sSql & ",tb1.NN1_114 As tb1_NN1_114"
        sSql = sSql & ",tb1.NN1_115 As tb1_NN1_115"
        sSql = sSql & ",tb1.NN1_120 As tb1_NN1_120"
        sSql = sSql & ",tb1.NN1_121 As tb1_NN1_121"
        sSql = sSql & ",tb1.NN1_122 As tb1_NN1_122"
        sSql = sSql & ",tb1.NN1_123 As tb1_NN1_123"
        sSql = sSql & ",tb1.NN1_124 As tb1_NN1_124"
        sSql = sSql & ",tb1.NN1_125 As tb1_NN1_125"
        sSql = sSql & ",tb1.NN1_130 As tb1_NN1_130"
        sSql = sSql & ",tb1.NN1_131 As tb1_NN1_131"
        sSql = sSql & ",tb1.NN1_132 As tb1_NN1_132"
        sSql = sSql & ",tb1.NN1_133 As tb1_NN1_133"
        sSql = sSql & ",tb1.NN1_134 As tb1_NN1_134"
        sSql = sSql & ",tb1.NN1_135 As tb1_NN1_135"
        sSql = sSql & ",tb1.NN1_140 As tb1_NN1_140"
        sSql = sSql & ",tb1.NN1_141 As tb1_NN1_141"
        sSql = sSql & ",tb1.NN1_142 As tb1_NN1_142"
        sSql = sSql & ",tb1.NN1_143 As tb1_NN1_143"
        sSql = sSql & ",tb1.NN1_144 As tb1_NN1_144"
        sSql = sSql & ",tb1.NN1_145 As tb1_NN1_145"
        sSql = sSql & ",tb1.NN1_150 As tb1_NN1_150"
        sSql = sSql & ",tb1.NN1_151 As tb1_NN1_151"
        sSql = sSql & ",tb1.NN1_152 As tb1_NN1_152"
        sSql = sSql & ",tb1.NN1_153 As tb1_NN1_153"
        sSql = sSql & ",tb1.NN1_154 As tb1_NN1_154"
        sSql = sSql & ",tb1.NN1_155 As tb1_NN1_155"
        sSql = sSql & ",tb1.NN1_160 As tb1_NN1_160"
        sSql = sSql & ",tb1.NN1_161 As tb1_NN1_161"
        sSql = sSql & ",tb1.NN1_162 As tb1_NN1_162"
        sSql = sSql & ",tb1.NN1_163 As tb1_NN1_163"
        sSql = sSql & ",tb1.NN1_164 As tb1_NN1_164"
        sSql = sSql & ",tb1.NN1_165 As tb1_NN1_165"
        sSql = sSql & ",tb1.NN1_170 As tb1_NN1_170"
        sSql = sSql & ",tb1.NN1_171 As tb1_NN1_171"
        sSql = sSql & ",tb1.NN1_172 As tb1_NN1_172"
        sSql = sSql & ",tb1.NN1_173 As tb1_NN1_173"
        sSql = sSql & ",tb1.NN1_174 As tb1_NN1_174"
        sSql = sSql & ",tb1.NN1_175 As tb1_NN1_175"
        sSql = sSql & ",tb1.NN1_180 As tb1_NN1_180"
        sSql = sSql & ",tb1.NN1_181 As tb1_NN1_181"
        sSql = sSql & ",tb1.NN1_182 As tb1_NN1_182"
        sSql = sSql & ",tb1.NN1_183 As tb1_NN1_183"
        sSql = sSql & ",tb1.NN1_184 As tb1_NN1_184"
        sSql = sSql & ",tb1.NN1_185 As tb1_NN1_185"
        sSql = sSql & ",tb1.NN1_191 As tb1_NN1_191"
        sSql = sSql & ",tb1.NN1_192 As tb1_NN1_192"
        sSql = sSql & ",tb1.NN1_193 As tb1_NN1_193"
        sSql = sSql & ",tb1.NN1_194 As tb1_NN1_194"
        sSql = sSql & ",tb1.NN1_195 As tb1_NN1_195"


        sSql = sSql & " from N01_01 As tb1 "
        ' Single quotes in g年月 are doubled so the value stays one SQL literal; for example a'b
        ' becomes 'a''b'. The three Int32 filters are joined in as plain numbers.
        sSql = sSql & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=4 AND tb1.区分=" & g保険者区分
        ' Rows come out in ascending NENDO order, so lines are grouped by year in the file.
        sSql = sSql & " ORDER BY NENDO ASC "

        rtn = False
        Dim NFILE As Boolean
        ' This must be checked before the StreamWriter opens, because opening it creates the file.
        ' The cleanup step uses the result to tell a new file from an existing one.
        NFILE = IO.File.Exists(pPATH)

        ' Append mode keeps whatever is already in the file. The writer is opened outside the Try,
        ' so a failure to open it is not wrapped with the method name.
        Dim sw As New System.IO.StreamWriter(pPATH, True, conEnc)
        ' The flag records that the writer is still open, so the cleanup closes it only when the
        ' normal path did not.
        fileWriteF = True
#If DEBUG Then
#Else
        Try
#End If

            ' OUTCNT is shared class state. It is reset here so that it counts only this call's
            ' lines, both for the delete check and for the TANCNT total.
            OUTCNT = 0
            cD = db.ExecuteSql2(sSql)

            ' When no rows match, nothing is written and OUTCNT stays 0.
            If cD.HasRows Then
                Do Until cD.Read = False

                    '年度		
                    Dim pDATE As Date
                    pDATE = cD("tb1_NENDO")

                    Dim sMINOK As String
                    sMINOK = cD("tb1_DIV")

                    ' A category of 0 is written as 1, and other values pass through. The value
                    ' goes into the form type "N" & pKBN & "1", so category 0 gives "N11" and
                    ' category 2 gives "N21".
                    Dim pKBN As String = If(cD("tb1_区分") = 0, 1, cD("tb1_区分"))

                    ' The line is rebuilt from empty for each row. The header holds year text,
                    ' month text, TCD padded to two digits (7 becomes 07), HCD padded to three (12
                    ' becomes 012), the form type, the count 5 and the label 計.
                    wrt = ""
                    '調査年度(Ｌ3)		
                    wrt = wrt & """" & GetWareki(cD("tb1_NENDO")).Substring(5, 2) & """"

                    '調査月(Ｌ4)		
                    wrt = wrt & ",""" & GetWarekiYM(cD("tb1_TUKI")).Substring(5, 4) & """"

                    '都道府県コード(Ｌ2)		
                    wrt = wrt & "," & Integer.Parse(cD("tb1_TCD")).ToString("00")

                    '保険者コード(Ｌ3)		
                    wrt = wrt & "," & Integer.Parse(cD("tb1_HCD")).ToString("000")

                    '帳票種別（Ｌ2：""）		
                    wrt = wrt & ",""N" & pKBN & "1"""

                    '行数		
                    wrt = wrt & "," & 5

                    '「計」（Ｌ4：""）	
                    wrt = wrt & ",""計"""

                    ' The five values of the 計 group are appended exactly as the reader returns
                    ' them, without quotes.
                    wrt = wrt & "," & cD("tb1_NN1_101")
                    wrt = wrt & "," & cD("tb1_NN1_102")
                    wrt = wrt & "," & cD("tb1_NN1_103")
                    wrt = wrt & "," & cD("tb1_NN1_104")
                    wrt = wrt & "," & cD("tb1_NN1_105")

                    ' In each group from 110 to 180, the column ending in 0 is quoted as a label
                    ' field and followed by five unquoted values. A line therefore holds 7 header
                    ' fields, then 5, then 8 groups of 6, then 6 more, for 66 fields in all.
                    wrt = wrt & ",""" & cD("tb1_NN1_110") & """"
                    wrt = wrt & "," & cD("tb1_NN1_111")
                    wrt = wrt & "," & cD("tb1_NN1_112")
                    wrt = wrt & "," & cD("tb1_NN1_113")
                    wrt = wrt & "," & cD("tb1_NN1_114")
                    wrt = wrt & "," & cD("tb1_NN1_115")

                    wrt = wrt & ",""" & cD("tb1_NN1_120") & """"
                    wrt = wrt & "," & cD("tb1_NN1_121")
                    wrt = wrt & "," & cD("tb1_NN1_122")
                    wrt = wrt & "," & cD("tb1_NN1_123")
                    wrt = wrt & "," & cD("tb1_NN1_124")
                    wrt = wrt & "," & cD("tb1_NN1_125")

                    wrt = wrt & ",""" & cD("tb1_NN1_130") & """"
                    wrt = wrt & "," & cD("tb1_NN1_131")
                    wrt = wrt & "," & cD("tb1_NN1_132")
                    wrt = wrt & "," & cD("tb1_NN1_133")
                    wrt = wrt & "," & cD("tb1_NN1_134")
                    wrt = wrt & "," & cD("tb1_NN1_135")

                    wrt = wrt & ",""" & cD("tb1_NN1_140") & """"
                    wrt = wrt & "," & cD("tb1_NN1_141")
                    wrt = wrt & "," & cD("tb1_NN1_142")
                    wrt = wrt & "," & cD("tb1_NN1_143")
                    wrt = wrt & "," & cD("tb1_NN1_144")
                    wrt = wrt & "," & cD("tb1_NN1_145")

                    wrt = wrt & ",""" & cD("tb1_NN1_150") & """"
                    wrt = wrt & "," & cD("tb1_NN1_151")
                    wrt = wrt & "," & cD("tb1_NN1_152")
                    wrt = wrt & "," & cD("tb1_NN1_153")
                    wrt = wrt & "," & cD("tb1_NN1_154")
                    wrt = wrt & "," & cD("tb1_NN1_155")

                    wrt = wrt & ",""" & cD("tb1_NN1_160") & """"
                    wrt = wrt & "," & cD("tb1_NN1_161")
                    wrt = wrt & "," & cD("tb1_NN1_162")
                    wrt = wrt & "," & cD("tb1_NN1_163")
                    wrt = wrt & "," & cD("tb1_NN1_164")
                    wrt = wrt & "," & cD("tb1_NN1_165")

                    wrt = wrt & ",""" & cD("tb1_NN1_170") & """"
                    wrt = wrt & "," & cD("tb1_NN1_171")
                    wrt = wrt & "," & cD("tb1_NN1_172")
                    wrt = wrt & "," & cD("tb1_NN1_173")
                    wrt = wrt & "," & cD("tb1_NN1_174")
                    wrt = wrt & "," & cD("tb1_NN1_175")

                    wrt = wrt & ",""" & cD("tb1_NN1_180") & """"
                    wrt = wrt & "," & cD("tb1_NN1_181")
                    wrt = wrt & "," & cD("tb1_NN1_182")
                    wrt = wrt & "," & cD("tb1_NN1_183")
                    wrt = wrt & "," & cD("tb1_NN1_184")
                    wrt = wrt & "," & cD("tb1_NN1_185")

                    ' The last group uses the fixed label 合計 instead of a column, because NN1_190
                    ' is not selected.
                    wrt = wrt & ",""合計"""
                    wrt = wrt & "," & cD("tb1_NN1_191")
                    wrt = wrt & "," & cD("tb1_NN1_192")
                    wrt = wrt & "," & cD("tb1_NN1_193")
                    wrt = wrt & "," & cD("tb1_NN1_194")
                    wrt = wrt & "," & cD("tb1_NN1_195")

                    ' CNM_CUT receives the whole line, and its result is what gets written.
                    sw.WriteLine(CNM_CUT(wrt))
                    OUTCNT += 1
                Loop

            End If
            ' Clearing the flag after closing stops the cleanup from closing the writer a second
            ' time.
            sw.Close()
            fileWriteF = False
#If DEBUG Then
#Else
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner one.
            Throw New Exception("N下1CSV05 " & ex.Message, ex)
        Finally
#End If
            If fileWriteF = True Then
                sw.Close()
            End If
            ' The file is deleted only when it did not exist before this call, now exists, and
            ' received no lines. A file that already existed is kept even when nothing was added.
            If OUTCNT = 0 And (Not NFILE) And IO.File.Exists(pPATH) Then
                IO.File.Delete(pPATH)
            Else
                ' OUTCNT is added even when it is 0, so TANCNT holds the running total over calls.
                TANCNT += OUTCNT
            End If
            ' The reader stays Nothing if ExecuteSql2 threw, so it is disposed only when it was
            ' obtained.
            If cD IsNot Nothing Then
                cD.Dispose()
            End If
#If DEBUG Then
#Else
        End Try
#End If
        ' This is reached only when no exception escaped, so True is the only value returned.
        rtn = True
        Return rtn
    End Function
#End Region
End Class
End Namespace
