' Appends one Shift_JIS CSV line to a file for each row of the 別表U table that matches a given
' month, prefecture number and insurer number. The single function builds a SELECT, reads the rows
' through db.ExecuteSql2, and writes each row as leading key columns followed by labelled groups
' of values. Some of those values come from the row and some are fixed at zero. It shares the
' class counters OUTCNT and TANCNT: OUTCNT is reset and counts this call's lines, and TANCNT adds
' that count unless an empty, newly created file is removed again.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Web.Security.AntiXss
Imports KLTAN13.ClsProFileManager
Imports System.Data.Odbc
Imports System.Text
Imports System.Math
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True only after every matching row has been written. Any failure inside the Try is
    ''' rethrown wrapped, so a caller sees an exception rather than False. g年度 and g保険者区分 play no
    ''' part in the query or the output.
    ''' </summary>
    Function CSV_別表U_DT01(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim exeDr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWRITE As String = ""
        ' Tracks whether the writer still needs closing, so the Finally block closes it exactly
        ' once.
        Dim isOpen As Boolean = False

        strSQL = "select "
        strSQL &= " tb1.NENDO As tb1_NENDO"     '年度
        strSQL &= ",tb1.TUKI As tb1_TUKI"     '月
        strSQL &= ",tb1.TCD As tb1_TCD"     '都道府県
        strSQL &= ",tb1.HCD As tb1_HCD"     '保険者番号
        strSQL &= ",tb1.U_1 As tb1_U_1"     '合計外来適用者１
        strSQL &= ",tb1.U_2 As tb1_U_2"     '合計外来適用者２
        strSQL &= ",tb1.U_3 As tb1_U_3"     '合計外来レセ件
        strSQL &= ",tb1.U_4 As tb1_U_4"     '合計外来該当件数
        strSQL &= ",tb1.U_5 As tb1_U_5"     '合計外来該当額
        strSQL &= ",tb1.U_21 As tb1_U_21"     '該当件数
        strSQL &= ",tb1.U_26 As tb1_U_26"     '入院日数
        strSQL &= ",tb1.U_27 As tb1_U_27"     '入院食事
        strSQL &= ",tb1.U_28 As tb1_U_28"     '入院標準（厚労大臣定）
        strSQL &= ",tb1.U_29 As tb1_U_29"     '入院一般（一般）
        strSQL &= ",tb1.U_30 As tb1_U_30"     '入院療養病床（療養病床）
        strSQL &= ",tb1.U_31 As tb1_U_31"     '該当件数
        strSQL &= ",tb1.U_32 As tb1_U_32"     '外来（入院）制限額適用者数
        strSQL &= ",tb1.U_33 As tb1_U_33"     '外来レセプト件数
        strSQL &= ",tb1.U_34 As tb1_U_34"     '入院レセプト件数
        strSQL &= ",tb1.U_35 As tb1_U_35"     '入院肺結核の費用額
        strSQL &= ",tb1.U_36 As tb1_U_36"     '該当件数
        strSQL &= ",tb1.U_37 As tb1_U_37"     '外来レセプト件数
        strSQL &= ",tb1.U_38 As tb1_U_38"     '外来による全額自己負担の額
        strSQL &= ",tb1.U_39 As tb1_U_39"     '入院レセプト件数
        strSQL &= ",tb1.U_40 As tb1_U_40"     '入院による全額自己負担の額
        strSQL &= ",tb1.U_41 As tb1_U_41"     '該当件数
        strSQL &= ",tb1.U_42 As tb1_U_42"     '外来レセプト件数
        strSQL &= ",tb1.U_43 As tb1_U_43"     '外来による自己負担の額
        strSQL &= ",tb1.U_44 As tb1_U_44"     '入院レセプト件数
        strSQL &= ",tb1.U_45 As tb1_U_45"     '入院による自己負担の額
        strSQL &= ",tb1.U_81 As tb1_U_81"     '該当件数
        strSQL &= ",tb1.U_82 As tb1_U_82"     '外来レセ件数
        strSQL &= ",tb1.U_83 As tb1_U_83"     '外来該当額
        strSQL &= ",tb1.U_84 As tb1_U_84"     '入院レセ件数
        strSQL &= ",tb1.U_85 As tb1_U_85"     '入院該当額
        strSQL &= ",tb1.U_46 As tb1_U_46"     '該当件数
        strSQL &= ",tb1.U_47 As tb1_U_47"     '外来再掲対象件
        strSQL &= ",tb1.U_48 As tb1_U_48"     '外来該当額
        strSQL &= ",tb1.U_49 As tb1_U_49"     '再掲入院対象件
        strSQL &= ",tb1.U_50 As tb1_U_50"     '入院該当額
        strSQL &= ",tb1.U_51 As tb1_U_51"     '該当件数
        strSQL &= ",tb1.U_55 As tb1_U_55"     '外来レセプト件数
        strSQL &= ",tb1.U_56 As tb1_U_56"     '入院レセプト件数
        strSQL &= ",tb1.U_60 As tb1_U_60"     '該当件数
        strSQL &= ",tb1.U_61 As tb1_U_61"     '外来レセプト件数
        strSQL &= ",tb1.U_66 As tb1_U_66"     '該当件数
        strSQL &= ",tb1.U_96 As tb1_U_96"     '該当件数
        strSQL &= ",tb1.U_111 As tb1_U_111"     '該当件数
        strSQL &= ",tb1.U_71 As tb1_U_71"     '特別療養費件数
        strSQL &= ",tb1.U_72 As tb1_U_72"     '特別療養費　費用額
        strSQL &= ",tb1.U_73 As tb1_U_73"     '療養費件数
        strSQL &= ",tb1.U_74 As tb1_U_74"     '療養費　費用額
        strSQL &= ",tb1.U_75 As tb1_U_75"     '再掲訪問看護療養費
        strSQL &= ",tb1.U_91 As tb1_U_91"     '訪問看護療養費
        strSQL &= ",tb1.U_92 As tb1_U_92"     '訪問看護療養費
        strSQL &= ",tb1.U_93 As tb1_U_93"     '訪問看護療養費
        strSQL &= ",tb1.U_94 As tb1_U_94"     '訪問看護療養費
        strSQL &= ",tb1.U_95 As tb1_U_95"     '訪問看護療養費
        strSQL &= " from 別表U As tb1 "
        ' The month is embedded as a quoted literal with single quotes doubled, so a value such as
        ' O'X becomes 'O''X'. The prefecture and insurer numbers are Integers and are concatenated
        ' unquoted.
        strSQL &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号
        ' Several rows may come back, and they are written in year-then-month order.
        strSQL &= " ORDER BY NENDO ASC , TUKI ASC "

        CSV_別表U_DT01 = False
        ' Captured before the StreamWriter is created, because opening it in append mode creates a
        ' missing file. The Finally block needs to know whether the file existed beforehand.
        Dim exists As Boolean = System.IO.File.Exists(pPATH)

        ' Code page 932 is Shift_JIS, so the Japanese labels below are written in that encoding.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Appends rather than overwrites, so repeated calls with the same path accumulate lines in
        ' one file. This sits outside the Try, so a failure to open the file propagates unwrapped
        ' and skips the cleanup below.
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(pPATH, True, enc)
        isOpen = True

        Try
            ' Reset here because the Finally block uses OUTCNT = 0 to decide whether the file may
            ' be deleted.
            OUTCNT = 0 '件数初期化

            exeDr = db.ExecuteSql2(strSQL)
            ' With an empty result set the loop is skipped, no line is written and OUTCNT stays 0.
            If exeDr.HasRows Then
                Do While exeDr.Read()
                    Dim years As Date = exeDr("tb1_NENDO")
                    strWRITE = ""
                    '年度
                    strWRITE &= """" & GetWareki(exeDr("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes four characters starting at index 5 of GetWarekiYM's result, under the
                    ' same length requirement.
                    strWRITE &= ",""" & GetWarekiYM(exeDr("tb1_TUKI")).Substring(5, 4) & """" '月
                    ' Zero-pads to two digits, so a TCD of 1 is written as 01. The HCD on the next
                    ' line is padded to three digits, so 7 becomes 007.
                    strWRITE &= "," & Integer.Parse(exeDr("tb1_TCD")).ToString("00") '都道府県番号 
                    strWRITE &= "," & Integer.Parse(exeDr("tb1_HCD")).ToString("000") '保険者番号
                    ' The box number and detail number are constants, so every line from this
                    ' function carries U00 and 1.
                    strWRITE &= ",""" & "U00" & """" '箱番号
                    strWRITE &= "," & 1 '明細番号
                    strWRITE &= ",""" & "高額介護合算" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_1") '合計外来適用者１
                    strWRITE &= "," & exeDr("tb1_U_2") '合計外来適用者２
                    strWRITE &= "," & exeDr("tb1_U_3") '合計外来レセ件数
                    strWRITE &= "," & exeDr("tb1_U_4") '合計外来該当件数
                    strWRITE &= "," & exeDr("tb1_U_5") '合計外来該当額
                    ' From here on, each quoted label opens a group of five unquoted values that
                    ' follow it.
                    strWRITE &= ",""" & "老人医療" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_21") '該当件数
                    ' This group has one database value followed by four constant zeros, rather
                    ' than five columns from the row.
                    strWRITE &= "," & 0 '該当件数
                    strWRITE &= "," & 0 '入院日数
                    strWRITE &= "," & 0 '入院食事
                    strWRITE &= "," & 0 '入院標準（厚労大臣定）
                    strWRITE &= ",""" & "特殊疾病" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_26") '入院日数
                    strWRITE &= "," & exeDr("tb1_U_27") '入院食事
                    strWRITE &= "," & exeDr("tb1_U_28") '入院標準（厚労大臣定）
                    strWRITE &= "," & exeDr("tb1_U_29") '入院一般（一般）
                    strWRITE &= "," & exeDr("tb1_U_30") '入院療養病床（療養病床）
                    strWRITE &= ",""" & "心障医療" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_31") '該当件数
                    strWRITE &= "," & exeDr("tb1_U_32") '外来（入院）制限額適用者数
                    strWRITE &= "," & exeDr("tb1_U_33") '外来レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_34") '入院レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_35") '入院肺結核の費用額
                    strWRITE &= ",""" & "ひとり親" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_36") '該当件数
                    strWRITE &= "," & exeDr("tb1_U_37") '外来レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_38") '外来による全額自己負担の額
                    strWRITE &= "," & exeDr("tb1_U_39") '入院レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_40") '入院による全額自己負担の額
                    strWRITE &= ",""" & "大気汚染自己負担なし" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_41") '該当件数
                    strWRITE &= "," & exeDr("tb1_U_42") '外来レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_43") '外来による自己負担の額
                    strWRITE &= "," & exeDr("tb1_U_44") '入院レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_45") '入院による自己負担の額
                    strWRITE &= ",""" & "大気汚染自己負担あり" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_81") '該当件数
                    strWRITE &= "," & exeDr("tb1_U_82") '外来レセ件数
                    strWRITE &= "," & exeDr("tb1_U_83") '外来該当額
                    strWRITE &= "," & exeDr("tb1_U_84") '入院レセ件数
                    strWRITE &= "," & exeDr("tb1_U_85") '入院該当額
                    strWRITE &= ",""" & "Ｃ型肝炎" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_46") '該当件数
                    strWRITE &= "," & exeDr("tb1_U_47") '外来再掲対象件
                    strWRITE &= "," & exeDr("tb1_U_48") '外来該当額
                    strWRITE &= "," & exeDr("tb1_U_49") '再掲入院対象件
                    strWRITE &= "," & exeDr("tb1_U_50") '入院該当額
                    strWRITE &= ",""" & "妊娠中毒" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_51") '該当件数
                    ' Only the first and last values of this group come from the row; the three
                    ' middle positions are fixed at zero.
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_55") '入院による全額自己負担の額
                    strWRITE &= ",""" & "乳幼児" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_56") '該当件数
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & exeDr("tb1_U_60") '入院による全額自己負担の額
                    strWRITE &= ",""" & "義務教育自己負担あり" & """" '内容
                    ' The groups from here through 高校生自己負担なし carry only their first value from the
                    ' row, with four zeros after it.
                    strWRITE &= "," & exeDr("tb1_U_61") '該当件数
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & 0 '入院による全額自己負担の額
                    strWRITE &= ",""" & "義務教育自己負担なし" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_66") '該当件数
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & 0 '入院による全額自己負担の額
                    strWRITE &= ",""" & "高校生自己負担あり" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_96") '該当件数
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & 0 '入院による全額自己負担の額
                    strWRITE &= ",""" & "高校生自己負担なし" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_111") '該当件数
                    strWRITE &= "," & 0 '外来レセプト件数
                    strWRITE &= "," & 0 '外来による全額自己負担の額
                    strWRITE &= "," & 0 '入院レセプト件数
                    strWRITE &= "," & 0 '入院による全額自己負担の額
                    strWRITE &= ",""" & "結核精神" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_71") '特別療養費件数
                    strWRITE &= "," & exeDr("tb1_U_72") '特別療養費　費用額
                    strWRITE &= "," & exeDr("tb1_U_73") '療養費件数
                    strWRITE &= "," & exeDr("tb1_U_74") '療養費　費用額
                    strWRITE &= "," & exeDr("tb1_U_75") '再掲訪問看護療養費
                    strWRITE &= ",""" & "計" & """" '内容
                    strWRITE &= "," & exeDr("tb1_U_91") '訪問看護療養費
                    strWRITE &= "," & exeDr("tb1_U_92") '訪問看護療養費
                    strWRITE &= "," & exeDr("tb1_U_93") '訪問看護療養費
                    strWRITE &= "," & exeDr("tb1_U_94") '訪問看護療養費
                    strWRITE &= "," & exeDr("tb1_U_95") '訪問看護療養費
                    ' The assembled line is passed through CNM_CUT before being written, and
                    ' WriteLine adds the line terminator.
                    sw.WriteLine(CNM_CUT(strWRITE)) ' 1Row

                    OUTCNT += 1 '件数カウント

                Loop
            End If

            ''''一覧終了
            sw.Close()
            ' Cleared after a normal close so the Finally block does not close the writer a second
            ' time.
            isOpen = False

        Catch ex As Exception
            ' Prefixes the function name to the message and keeps the original exception as the
            ' inner one. The Finally block still runs before this reaches the caller.
            Throw New Exception("CSV_別表U_DT01 " & ex.Message, ex)
        Finally
            If isOpen Then
                sw.Close()
            End If
            ' Removes a file that this call created and left empty. For example, a new path with
            ' no matching rows gives exists = False and OUTCNT = 0, so the zero-length file is
            ' deleted. A file that already existed is kept even when nothing was appended to it.
            If OUTCNT = 0 And exists = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' Adds this call's line count to the running total; the deletion branch leaves the
                ' total unchanged.
                TANCNT += OUTCNT
            End If
            If exeDr IsNot Nothing Then
                ' The reader is disposed on both the normal and the error path, and only after the
                ' file has been closed.
                exeDr.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped the Try block, overriding the False set before
        ' it.
        CSV_別表U_DT01 = True

    End Function

End Class
End Namespace
