' Appends one CSV line per matching V01_05 row to the file at pPATH in code page 932 (Shift-JIS).
' The query selects one month, prefecture, insurer and insurer category, with DIV fixed at 5. Each
' row becomes a "大合計" line numbered 3, followed by nine numeric columns. OUTCNT counts this call's
' lines and is added to TANCNT, which accumulates across calls.
Imports System.Data.Odbc
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '      VｰCSV03(21)

    Function V下1CSV03(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String,
                   ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim rtn As Boolean

        Dim iReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim leng As String = ""
        ' True while the writer is still open, so Finally closes it only when the normal path did
        ' not.
        Dim swFILE As Boolean = False

        SQL = "select "
        SQL &= " tb1.NENDO As tb1_NENDO"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= ",tb1.TCD As tb1_TCD"
        SQL &= ",tb1.HCD As tb1_HCD"
        SQL &= ",tb1.DIV As tb1_DIV"
        SQL &= ",tb1.区分 As tb1_区分"
        SQL &= ",tb1.VN1_501 As tb1_VN1_501"
        SQL &= ",tb1.VN1_502 As tb1_VN1_502"
        SQL &= ",tb1.VN1_503 As tb1_VN1_503"
        SQL &= ",tb1.VN1_504 As tb1_VN1_504"
        SQL &= ",tb1.VN1_505 As tb1_VN1_505"
        SQL &= ",tb1.VN1_506 As tb1_VN1_506"
        SQL &= ",tb1.VN1_507 As tb1_VN1_507"
        SQL &= ",tb1.VN1_508 As tb1_VN1_508"
        SQL &= ",tb1.VN1_509 As tb1_VN1_509"
        SQL &= " from V01_05 As tb1 "
        ' Single quotes in the month are doubled; the numeric filters are concatenated as
        ' integers.
        SQL &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=" & 5 & " AND tb1.区分=" & g保険者区分
        SQL &= " ORDER BY NENDO ASC "

        rtn = False

        ' Checked before the writer opens, because append mode creates the file and would hide
        ' whether it was new.
        Dim fileExists As Boolean = IO.File.Exists(pPATH)
        Dim sjisEnc As Encoding = Encoding.GetEncoding(932)
        Dim sw As New System.IO.StreamWriter(pPATH, True, sjisEnc)
        swFILE = True

        Try

            ' Reset here because Finally adds this per-call count into TANCNT.
            OUTCNT = 0

            iReader = db.ExecuteSql2(SQL)
            If iReader.HasRows Then
                While iReader.Read

                    Dim NENDO As Date = iReader("tb1_NENDO")
                    Dim DIV As String = iReader("tb1_DIV")
                    ' Category 0 is written as 1, so it gives table number "V11" like category 1;
                    ' category 2 gives "V21".
                    Dim KBN As String = If(iReader("tb1_区分") = 0, 1, iReader("tb1_区分"))

                    ' The prefecture is padded to two digits and the insurer to three, so 1 and 7
                    ' become "01" and "007".
                    leng = ""

                    '年度
                    leng &= """" & GetWareki(iReader("tb1_NENDO")).Substring(5, 2) & """"
                    '審査年月
                    leng &= ",""" & GetWarekiYM(iReader("tb1_TUKI")).Substring(5, 4) & """"
                    '都道府県
                    leng &= "," & Integer.Parse(iReader("tb1_TCD")).ToString("00")
                    '保険者
                    leng &= "," & Integer.Parse(iReader("tb1_HCD")).ToString("000")
                    '表番号（VC1)
                    leng &= ",""V" & KBN & "1"""
                    '行№
                    leng &= "," & 3
                    '出力区分名称（VC2)
                    leng &= ",""大合計"""
                    '出力データ-（JDO-1) 総額:501
                    leng &= "," & iReader("tb1_VN1_501")
                    '出力データ-（JDO-1) 101:受診者数:502
                    leng &= "," & iReader("tb1_VN1_502")
                    '出力データ-（JDO-2) 12-104:501-1点数:503
                    leng &= "," & iReader("tb1_VN1_503")
                    '出力データ-（JDO-4) 12-106:501-2点数:504
                    leng &= "," & iReader("tb1_VN1_504")
                    '出力データ-（JDO-4) 12-103:301点数:505
                    leng &= "," & iReader("tb1_VN1_505")
                    '出力データ-（JDO-4) 12-102:180点数:506
                    leng &= "," & iReader("tb1_VN1_506")
                    '出力データ-（JDO-4) 12-107:183点数:507
                    leng &= "," & iReader("tb1_VN1_507")
                    '出力データ-（JDO-4) 12-132:コルヒチン点数:508
                    leng &= "," & iReader("tb1_VN1_508")
                    '出力データ-（JDO-4) 12-131:イブプロフェン点数:509
                    leng &= "," & iReader("tb1_VN1_509")


                    sw.WriteLine(CNM_CUT(leng))

                    OUTCNT += 1
                End While
            End If
            sw.Close()
            swFILE = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and Finally still runs first.
            Throw New Exception("V下1CSV03 " & ex.Message, ex)
        Finally
            If swFILE Then
                sw.Close()
            End If
            ' Deletes only a file this call created and wrote nothing to; an existing file keeps
            ' its earlier contents.
            If OUTCNT = 0 And Not fileExists And IO.File.Exists(pPATH) Then
                IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If

            '終了処理
            If iReader IsNot Nothing Then
                iReader.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped, so a returned value is always True.
        rtn = True

        Return rtn
    End Function

End Class
End Namespace
