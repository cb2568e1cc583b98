' Appends the 別表N rows matching one month, prefecture, insurer and category to a CSV file encoded
' in code page 932 (Shift_JIS), one line per row. Each line begins with era-based year and
' year-month text, zero-padded codes and a category label, then groups of figures, each introduced
' by a fixed Japanese label. The per-call line count OUTCNT is added into the running total
' TANCNT. A file created by this call is deleted again when no lines were written.
Option Strict Off
Imports System
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.IO
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever no exception occurs; any failure during the query or writing is
    ''' rethrown wrapped, so callers never receive False.
    ''' </summary>
    Public Function CSV_別表N_DT(ByVal pPATH As String,
                      ByVal g年度 As String,
                      ByVal g年月 As String,
                      ByVal g都道府県番号 As Integer,
                      ByVal g保険者番号 As Integer,
                      ByVal g保険者区分 As Integer) As Boolean
        Dim R As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQL As String = ""

        Dim WK As String = ""
        ' True while the writer is still open, so the Finally block closes it only when the normal
        ' close was skipped by an exception.
        Dim fc As Boolean = False
        'SQL文の設定
        SQL = "select "

        SQL &= " tb1.NENDO As tb1_NENDO"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= ",tb1.TCD As tb1_TCD"
        SQL &= ",tb1.HCD As tb1_HCD"
        SQL &= ",tb1.区分 As tb1_区分"
        SQL &= ",tb1.N_2 As tb1_N_2"
        SQL &= ",tb1.N_3 As tb1_N_3"
        SQL &= ",tb1.N_4 As tb1_N_4"
        SQL &= ",tb1.N_5 As tb1_N_5"
        SQL &= ",tb1.N_12 As tb1_N_12"
        SQL &= ",tb1.N_13 As tb1_N_13"
        SQL &= ",tb1.N_14 As tb1_N_14"
        SQL &= ",tb1.N_15 As tb1_N_15"
        SQL &= ",tb1.N_22 As tb1_N_22"
        SQL &= ",tb1.N_23 As tb1_N_23"
        SQL &= ",tb1.N_24 As tb1_N_24"
        SQL &= ",tb1.N_25 As tb1_N_25"
        SQL &= ",tb1.N_32 As tb1_N_32"
        SQL &= ",tb1.N_33 As tb1_N_33"
        SQL &= ",tb1.N_34 As tb1_N_34"
        SQL &= ",tb1.N_35 As tb1_N_35"
        SQL &= ",tb1.N_42 As tb1_N_42"
        SQL &= ",tb1.N_43 As tb1_N_43"
        SQL &= ",tb1.N_44 As tb1_N_44"
        SQL &= ",tb1.N_45 As tb1_N_45"
        SQL &= ",tb1.N_61A As tb1_N_61A"
        SQL &= ",tb1.N_62A As tb1_N_62A"
        SQL &= ",tb1.N_63A As tb1_N_63A"
        SQL &= ",tb1.N_64A As tb1_N_64A"
        SQL &= ",tb1.N_102 As tb1_N_102"
        SQL &= ",tb1.N_103 As tb1_N_103"
        SQL &= ",tb1.N_104 As tb1_N_104"
        SQL &= ",tb1.N_105 As tb1_N_105"
        SQL &= ",tb1.N_52 As tb1_N_52"
        SQL &= ",tb1.N_53 As tb1_N_53"
        SQL &= ",tb1.N_54 As tb1_N_54"
        SQL &= ",tb1.N_55 As tb1_N_55"
        SQL &= ",tb1.N_62 As tb1_N_62"
        SQL &= ",tb1.N_63 As tb1_N_63"
        SQL &= ",tb1.N_64 As tb1_N_64"
        SQL &= ",tb1.N_65 As tb1_N_65"
        SQL &= ",tb1.N_41A As tb1_N_41A"
        SQL &= ",tb1.N_42A As tb1_N_42A"
        SQL &= ",tb1.N_43A As tb1_N_43A"
        SQL &= ",tb1.N_44A As tb1_N_44A"
        SQL &= ",tb1.N_45A As tb1_N_45A"
        SQL &= ",tb1.N_46A As tb1_N_46A"
        SQL &= ",tb1.N_47A As tb1_N_47A"
        SQL &= ",tb1.N_48A As tb1_N_48A"
        SQL &= ",tb1.N_82 As tb1_N_82"
        SQL &= ",tb1.N_83 As tb1_N_83"
        SQL &= ",tb1.N_84 As tb1_N_84"
        SQL &= ",tb1.N_85 As tb1_N_85"
        SQL &= ",tb1.N_91A As tb1_N_91A"
        SQL &= ",tb1.N_92A As tb1_N_92A"
        SQL &= ",tb1.N_93A As tb1_N_93A"
        SQL &= ",tb1.N_94A As tb1_N_94A"
        SQL &= ",tb1.N_111 As tb1_N_111"
        SQL &= ",tb1.N_112 As tb1_N_112"
        SQL &= ",tb1.N_113 As tb1_N_113"
        SQL &= ",tb1.N_114 As tb1_N_114"
        SQL &= ",tb1.N_115 As tb1_N_115"
        SQL &= ",tb1.N_116 As tb1_N_116"
        SQL &= ",tb1.N_101A As tb1_N_101A"
        SQL &= ",tb1.N_102A As tb1_N_102A"
        SQL &= ",tb1.N_103A As tb1_N_103A"
        SQL &= ",tb1.N_104A As tb1_N_104A"
        SQL &= ",tb1.N_105A As tb1_N_105A"
        SQL &= ",tb1.N_106A As tb1_N_106A"
        SQL &= ",tb1.N_107A As tb1_N_107A"

        SQL &= " from 別表N As tb1 "
        ' Only the month is quoted text, so apostrophes in it are doubled to keep the literal
        ' closed; the three integers are concatenated as digits. The year column is not filtered,
        ' so one month can return rows for several NENDO values.
        SQL = SQL & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.区分=" & g保険者区分
        ' With TCD, HCD and 区分 fixed by the filter, the sort effectively orders rows by NENDO
        ' within the month.
        SQL &= " ORDER BY TUKI ASC , NENDO ASC , 区分 ASC "
        R = False
        ' ファイルが既に存在するか調べる
        Dim flgExists As Boolean = System.IO.File.Exists(pPATH)
        ' 文字コードを指定する
        Dim enc As System.Text.Encoding =
        System.Text.Encoding.GetEncoding(932)
        ' Appends when the file exists and creates it otherwise. It is opened before the Try, so
        ' an open failure surfaces unwrapped and skips the cleanup below.
        Dim sw As StreamWriter = New StreamWriter(pPATH, True, enc)
        fc = True
        Try

            ' Reset on every call so it counts only this call's lines, which the Finally block
            ' relies on.
            OUTCNT = 0
            DR = db.ExecuteSql2(SQL)
            'SQL送信結果
            If DR.HasRows = True Then
                '取得レコードを順に出力
                While DR.Read

                    Dim 年度 As Date = DR("tb1_NENDO")
                    Dim 区分 As String = DR("tb1_区分")
                    WK = ""
                    ' Takes the two characters at index 5 of the GetWareki text. A shorter result
                    ' throws ArgumentOutOfRangeException, which the Catch wraps.
                    WK &= """" & GetWareki(DR("tb1_NENDO")).Substring(5, 2) & """"

                    ' Same idea with four characters at index 5 of the GetWarekiYM text for the
                    ' month.
                    WK &= ",""" & GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) & """"

                    ' Codes are padded to fixed widths, e.g. TCD 7 gives "07" and HCD 5 gives
                    ' "005".
                    WK &= "," & Integer.Parse(DR("tb1_TCD")).ToString("00")
                    WK &= "," & Integer.Parse(DR("tb1_HCD")).ToString("000")
                    ' Category 0, 2, 3, 4 and 5 map to N10 to N50; any other value, such as 1,
                    ' yields an empty quoted field.
                    WK &= ",""" & If((DR("tb1_区分") = 0), "N10", If((DR("tb1_区分") = 2), "N20", If((DR("tb1_区分") = 3), "N30", If((DR("tb1_区分") = 4), "N40", If((DR("tb1_区分") = 5), "N50", ""))))) & """"
                    WK &= "," & 1
                    WK &= ",""老人医療"""

                    ' From here each quoted label is followed by four figures taken from the row
                    ' as they are.
                    WK &= "," & DR("tb1_N_2")
                    WK &= "," & DR("tb1_N_3")
                    WK &= "," & DR("tb1_N_4")
                    ' For category 0 this column is written as 0 instead of N_5.
                    WK &= "," & If(DR("tb1_区分") = 0, 0, DR("tb1_N_5"))
                    WK &= ",""特殊疾病"""
                    WK &= "," & DR("tb1_N_12")
                    WK &= "," & DR("tb1_N_13")
                    WK &= "," & DR("tb1_N_14")
                    WK &= "," & DR("tb1_N_15")
                    WK &= ",""心障医療"""
                    WK &= "," & DR("tb1_N_22")
                    WK &= "," & DR("tb1_N_23")
                    WK &= "," & DR("tb1_N_24")
                    WK &= "," & DR("tb1_N_25")
                    WK &= ",""ひとり親"""
                    WK &= "," & DR("tb1_N_32")
                    WK &= "," & DR("tb1_N_33")
                    WK &= "," & DR("tb1_N_34")
                    WK &= "," & DR("tb1_N_35")
                    WK &= ",""大気汚染自己負担なし"""
                    WK &= "," & DR("tb1_N_42")
                    WK &= "," & DR("tb1_N_43")
                    WK &= "," & DR("tb1_N_44")
                    WK &= "," & DR("tb1_N_45")
                    WK &= ",""大気汚染自己負担あり"""
                    WK &= "," & DR("tb1_N_61A")
                    WK &= "," & DR("tb1_N_62A")
                    WK &= "," & DR("tb1_N_63A")
                    WK &= "," & DR("tb1_N_64A")
                    WK &= ",""Ｃ型肝炎"""
                    WK &= "," & DR("tb1_N_102")
                    WK &= "," & DR("tb1_N_103")
                    WK &= "," & DR("tb1_N_104")
                    WK &= "," & DR("tb1_N_105")
                    WK &= ",""妊娠中毒"""
                    WK &= "," & DR("tb1_N_52")
                    WK &= "," & DR("tb1_N_53")
                    WK &= "," & DR("tb1_N_54")
                    WK &= "," & DR("tb1_N_55")
                    WK &= ",""乳幼児"""
                    WK &= "," & DR("tb1_N_62")
                    WK &= "," & DR("tb1_N_63")
                    WK &= "," & DR("tb1_N_64")
                    WK &= "," & DR("tb1_N_65")
                    WK &= ",""義務教育自己負担あり"""
                    WK &= "," & DR("tb1_N_41A")
                    WK &= "," & DR("tb1_N_42A")
                    WK &= "," & DR("tb1_N_43A")
                    WK &= "," & DR("tb1_N_44A")
                    WK &= ",""義務教育自己負担なし"""
                    WK &= "," & DR("tb1_N_45A")
                    WK &= "," & DR("tb1_N_46A")
                    WK &= "," & DR("tb1_N_47A")
                    WK &= "," & DR("tb1_N_48A")
                    WK &= ",""結核精神"""
                    WK &= "," & DR("tb1_N_82")
                    WK &= "," & DR("tb1_N_83")
                    WK &= "," & DR("tb1_N_84")
                    WK &= "," & DR("tb1_N_85")
                    WK &= ",""計"""
                    WK &= "," & DR("tb1_N_91A")
                    WK &= "," & DR("tb1_N_92A")
                    WK &= "," & DR("tb1_N_93A")
                    WK &= "," & DR("tb1_N_94A")
                    WK &= ",""訪問看護"""
                    ' This group has six figures instead of four.
                    WK &= "," & DR("tb1_N_111")
                    WK &= "," & DR("tb1_N_112")
                    WK &= "," & DR("tb1_N_113")
                    WK &= "," & DR("tb1_N_114")
                    WK &= "," & DR("tb1_N_115")
                    ' N_116 is output only for categories 0, 2 and 5; other categories write 0.
                    WK &= "," & If((DR("tb1_区分") = 0 Or DR("tb1_区分") = 2 Or DR("tb1_区分") = 5), DR("tb1_N_116"), 0)
                    ' Category 0 gets this label and the seven N_101A to N_107A values. Other
                    ' categories get an empty label and seven zeros, so every line has the same
                    ' column count.
                    WK &= ",""" & If((DR("tb1_区分") = 0), "一部負担減免", "") & """"
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_101A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_102A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_103A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_104A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_105A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_106A"), 0)
                    WK &= "," & If((DR("tb1_区分") = 0), DR("tb1_N_107A"), 0)


                    ' The assembled line passes through CNM_CUT before being written. OUTCNT
                    ' counts each written line.
                    sw.WriteLine(CNM_CUT(WK))
                    OUTCNT += 1

                End While
            End If
            sw.Close()
            ' Cleared after the normal close so the Finally block does not close the writer again.
            fc = False
        Catch ex As System.Exception
            ' Prefixes the function name and keeps the original exception as the inner exception.
            Throw New Exception("CSV_別表N_DT " + ex.Message, ex)
        Finally
            ' Releases the file on the error path before the existence check and delete below.
            If fc Then sw.Close()
            ' A file is deleted only if this call created it and wrote nothing; a file that
            ' existed beforehand is kept even when nothing was appended. This also runs after an
            ' exception, so lines written before the failure still count toward TANCNT.
            If OUTCNT = 0 And (flgExists = False) And System.IO.File.Exists(pPATH) Then
                ' 出力が0件なら新規に作成したファイルを削除する
                System.IO.File.Delete(pPATH)
            Else
                TANCNT = TANCNT + OUTCNT
            End If
            ' DR stays Nothing if ExecuteSql2 threw, hence the check.
            If DR IsNot Nothing Then DR.Dispose()
        End Try
        R = True
        Return R
    End Function

End Class
End Namespace
