Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' CC_01 の年月・都道府県・保険者・区分の行を、CSVHEAD出力_CC の見出しの順で pPATH に1行ずつ足す（件数を TANCNT に加える）
    ''' </summary>
    Public Function CSV_CC_DT(ByVal pPATH As String,
                              ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        ' Appends one Shift-JIS CSV line to pPATH for each CC_01 row that matches the given month,
        ' prefecture, insurer and category. Each line has a fixed header followed by ten column
        ' groups read from fields whose prefix is computed in the loop. OUTCNT counts this call's
        ' lines and is added to the running TANCNT. A file that this call created but left empty
        ' is deleted. Any failure is rethrown with the method name prefixed, so the method returns
        ' True only on success.
        Dim WW_EXISTS As Boolean = System.IO.File.Exists(pPATH)
        Dim sWriter As StreamWriter = Nothing
        Dim WW_WF As Boolean = False
        Dim SQLSTR As String = ""
        Dim WW_DATA As String = ""

        SQLSTR = "select *"
        SQLSTR += " from CC_01 As tb1 "
        ' The four placeholders are bound by position, in the order of the object array passed on
        ' the query line.
        SQLSTR += " where tb1.TUKI = ? AND tb1.TCD = ? AND tb1.HCD = ? AND tb1.区分 = ?"
        SQLSTR += " ORDER BY tb1.NENDO ASC , tb1.TUKI ASC , tb1.区分 ASC , tb1.DIV ASC "

        ' The writer is opened outside Try, so a failure to open it propagates unwrapped and skips
        ' Finally.
        sWriter = New StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        WW_WF = True

        Try
            OUTCNT = 0

            For Each dr As DataRow In db.ExecuteSql(SQLSTR, New Object() {g年月, g都道府県番号, g保険者番号, g保険者区分}).Rows
                WW_DATA = ""
                WW_DATA += """" & GetWareki(dr("NENDO")).Substring(5, 2) & """"
                WW_DATA += ",""" & GetWarekiYM(dr("TUKI")).Substring(5, 4) & """"
                WW_DATA += "," & Integer.Parse(dr("TCD")).ToString("00")             '都道府県
                WW_DATA += "," & Integer.Parse(dr("HCD")).ToString("000")            '保険者番号
                ' Choose is 1-based, so 区分 0 gives C10, 1 gives C60 and 5 gives C50.
                WW_DATA += ",""" & Choose(CInt(dr("区分")) + 1, "C10", "C60", "C20", "C30", "C40", "C50") & """"
                WW_DATA += "," & dr("DIV")                                           '優先順位
                WW_DATA += ",""" & "実績" & """"

                '01x～09x（x0 は 02x から）、合計、10x の順。各組は 1,2,3,9,8,4,5,6（03x だけ 8,9）
                For B As Integer = 1 To 10
                    ' For example, B=3 gives "030", cut to "03", so the prefix is "CC_03". B=10
                    ' gives "100", so the prefix is "CC_10".
                    Dim 頭 As String = "CC_" & (B * 10).ToString("000").Substring(0, 2)
                    If B = 10 Then
                        WW_DATA += ",""" & "合計" & """"
                    ElseIf B >= 2 Then
                        WW_DATA += ",""" & dr(頭 & "0") & """"
                    End If
                    WW_DATA += "," & dr(頭 & "1")
                    WW_DATA += "," & dr(頭 & "2")
                    WW_DATA += "," & Format(dr(頭 & "3"), "0.0")                      '給与費（Ａ）
                    ' For DIV 7 or 8 the x9 column is always "0.0", whatever value is stored.
                    Dim 委託費 As String = If(dr("DIV") = 7 Or dr("DIV") = 8, "0.0", Format(dr(頭 & "9"), "0.0"))
                    If B = 3 Then
                        WW_DATA += "," & Format(dr(頭 & "8"), "0.0") & "," & 委託費
                    Else
                        WW_DATA += "," & 委託費 & "," & Format(dr(頭 & "8"), "0.0")   '委託費（Ｂ）
                    End If
                    WW_DATA += "," & Format(dr(頭 & "4"), "0.0")                      '人件費（Ａ３）
                    ' The x5 value is written only for DIV 2, 4 or 5 combined with 区分 0 or 1.
                    ' Every other combination writes "0.0".
                    WW_DATA += "," & If((dr("DIV") = 2 Or dr("DIV") = 4 Or dr("DIV") = 5) And (dr("区分") = 0 Or dr("区分") = 1), Format(dr(頭 & "5"), "0.0"), "0.0")  '入所者予防人件費（Ａ４）
                    WW_DATA += "," & Format(dr(頭 & "6"), "0.0")                      '人件費（Ａ３)・(Ａ４)合計値
                Next

                sWriter.WriteLine(CNM_CUT(WW_DATA))
                OUTCNT += 1
            Next
            sWriter.Close()
            WW_WF = False

        Catch ex As Exception
            Throw New Exception("CSV_CC_DT " & ex.Message, ex)
        Finally
            If WW_WF = True Then sWriter.Close()
            ' The existence check must come before the writer is created, because opening in
            ' append mode creates the file.
            If OUTCNT = 0 And WW_EXISTS = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
        End Try
        Return True
    End Function

End Class
End Namespace
