' Appends one CSV line for each row of table 別表U that matches a month, prefecture number and
' insurer number to a Shift-JIS (code page 932) text file. Rows are read in NENDO then TUKI order.
' Each line starts with era-formatted year and month, zero-padded codes, the tag "U00", a 1 and a
' label, followed by labelled groups of five values each. OUTCNT is reset on each call and, if the
' output is kept, added to the class-level TANCNT. If the file did not exist before the call and
' no line was written, it is deleted afterwards.
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 【別表U】表作成
    ''' </summary>
    Public Function CSV_別表U_DT(pPATH As String, g年度 As String, g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim txt As String = ""

        ' Set True right after the writer opens and False after the normal Close, so that Finally
        ' closes the writer only when an exception skipped that Close.
        Dim DB_NOT As Boolean = False

        SQLtxt = "select "


        SQLtxt += " tb1.NENDO As tb1_NENDO"
        SQLtxt += ",tb1.TUKI As tb1_TUKI"
        SQLtxt += ",tb1.TCD As tb1_TCD"
        SQLtxt += ",tb1.HCD As tb1_HCD"

        SQLtxt += ",tb1.U_1 As tb1_U_1"
        SQLtxt += ",tb1.U_2 As tb1_U_2"
        SQLtxt += ",tb1.U_3 As tb1_U_3"
        SQLtxt += ",tb1.U_4 As tb1_U_4"
        SQLtxt += ",tb1.U_5 As tb1_U_5"

        SQLtxt += ",tb1.U_21 As tb1_U_21"

        SQLtxt += ",tb1.U_26 As tb1_U_26"
        SQLtxt += ",tb1.U_27 As tb1_U_27"
        SQLtxt += ",tb1.U_28 As tb1_U_28"
        SQLtxt += ",tb1.U_29 As tb1_U_29"
        SQLtxt += ",tb1.U_30 As tb1_U_30"

        SQLtxt += ",tb1.U_31 As tb1_U_31"
        SQLtxt += ",tb1.U_32 As tb1_U_32"
        SQLtxt += ",tb1.U_33 As tb1_U_33"
        SQLtxt += ",tb1.U_34 As tb1_U_34"
        SQLtxt += ",tb1.U_35 As tb1_U_35"

        SQLtxt += ",tb1.U_36 As tb1_U_36"
        SQLtxt += ",tb1.U_37 As tb1_U_37"
        SQLtxt += ",tb1.U_38 As tb1_U_38"
        SQLtxt += ",tb1.U_39 As tb1_U_39"
        SQLtxt += ",tb1.U_40 As tb1_U_40"

        SQLtxt += ",tb1.U_41 As tb1_U_41"
        SQLtxt += ",tb1.U_42 As tb1_U_42"
        SQLtxt += ",tb1.U_43 As tb1_U_43"
        SQLtxt += ",tb1.U_44 As tb1_U_44"
        SQLtxt += ",tb1.U_45 As tb1_U_45"

        SQLtxt += ",tb1.U_81 As tb1_U_81"
        SQLtxt += ",tb1.U_82 As tb1_U_82"
        SQLtxt += ",tb1.U_83 As tb1_U_83"
        SQLtxt += ",tb1.U_84 As tb1_U_84"
        SQLtxt += ",tb1.U_85 As tb1_U_85"

        SQLtxt += ",tb1.U_46 As tb1_U_46"
        SQLtxt += ",tb1.U_47 As tb1_U_47"
        SQLtxt += ",tb1.U_48 As tb1_U_48"
        SQLtxt += ",tb1.U_49 As tb1_U_49"
        SQLtxt += ",tb1.U_50 As tb1_U_50"

        SQLtxt += ",tb1.U_51 As tb1_U_51"

        SQLtxt += ",tb1.U_55 As tb1_U_55"

        SQLtxt += ",tb1.U_56 As tb1_U_56"

        SQLtxt += ",tb1.U_60 As tb1_U_60"

        SQLtxt += ",tb1.U_61 As tb1_U_61"

        SQLtxt += ",tb1.U_66 As tb1_U_66"

        SQLtxt += ",tb1.U_71 As tb1_U_71"

        SQLtxt += ",tb1.U_72 As tb1_U_72"

        SQLtxt += ",tb1.U_73 As tb1_U_73"

        SQLtxt += ",tb1.U_74 As tb1_U_74"

        SQLtxt += ",tb1.U_75 As tb1_U_75"

        SQLtxt += ",tb1.U_91 As tb1_U_91"
        SQLtxt += ",tb1.U_92 As tb1_U_92"
        SQLtxt += ",tb1.U_93 As tb1_U_93"
        SQLtxt += ",tb1.U_94 As tb1_U_94"
        SQLtxt += ",tb1.U_95 As tb1_U_95"

        SQLtxt += " from 別表U As tb1 "

        ' A null month becomes an empty string, and single quotes are doubled so the value stays
        ' inside its literal: a'b is sent as 'a''b'. The two numbers are concatenated as plain
        ' integers.
        SQLtxt += "  where tb1.TUKI='" & If(g年月, "").Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号

        SQLtxt += " ORDER BY NENDO ASC , TUKI ASC "

        ' An exception is rethrown before the final assignment, so callers get either True or an
        ' exception.
        CSV_別表U_DT = False

        ' Captured before the StreamWriter opens, because append mode creates a missing file,
        ' which would hide whether this call created it.
        Dim pfileEXL As Boolean = File.Exists(pPATH)


        ' テキストファイルを開く（追加書込）
        Dim objEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode lets repeated calls for different insurers add to one file. The writer opens
        ' outside the Try, so a failure here is neither prefixed with the method name nor cleaned
        ' up by Finally.
        Dim objSW As New StreamWriter(pPATH, True, objEnc)
        DB_NOT = True
        Try

            OUTCNT = 0

            dr = db.ExecuteSql2(SQLtxt)

            If dr.HasRows = True Then
                Do While dr.Read()

                    Dim wID As Date = dr("tb1_NENDO")

                    txt = ""

                    ' Substring(5, 2) takes the two characters starting at index 5, so the
                    ' GetWareki result must be at least 7 characters long. A shorter one throws,
                    ' and the Catch below wraps that error.
                    txt = txt & """" & GetWareki(dr("tb1_NENDO")).Substring(5, 2) & """"
                    '年月
                    txt = txt & ",""" & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) & """"

                    '都道府県
                    txt = txt & "," & Integer.Parse(dr("tb1_TCD")).ToString("00")

                    '保険者
                    txt = txt & "," & Integer.Parse(dr("tb1_HCD")).ToString("000")

                    ' Every record carries the fixed code "U00" and a 1 before its first label.
                    txt = txt & ",""U00"""
                    txt = txt & "," & 1
                    txt = txt & ",""高額介護合算"""


                    ' Values are written as the reader returns them, with no quoting or
                    ' formatting.
                    txt = txt & "," & dr("tb1_U_1")
                    txt = txt & "," & dr("tb1_U_2")
                    txt = txt & "," & dr("tb1_U_3")
                    txt = txt & "," & dr("tb1_U_4")
                    txt = txt & "," & dr("tb1_U_5")

                    txt = txt & ",""老人医療"""
                    txt = txt & "," & dr("tb1_U_21")

                    ' Zeros pad groups backed by a single column so that every labelled group has
                    ' exactly five values after its label.
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0

                    txt = txt & ",""特殊疾病"""
                    txt = txt & "," & dr("tb1_U_26")
                    txt = txt & "," & dr("tb1_U_27")
                    txt = txt & "," & dr("tb1_U_28")
                    txt = txt & "," & dr("tb1_U_29")
                    txt = txt & "," & dr("tb1_U_30")

                    txt = txt & ",""心障医療"""
                    txt = txt & "," & dr("tb1_U_31")
                    txt = txt & "," & dr("tb1_U_32")
                    txt = txt & "," & dr("tb1_U_33")
                    txt = txt & "," & dr("tb1_U_34")
                    txt = txt & "," & dr("tb1_U_35")

                    txt = txt & ",""ひとり親"""
                    txt = txt & "," & dr("tb1_U_36")
                    txt = txt & "," & dr("tb1_U_37")
                    txt = txt & "," & dr("tb1_U_38")
                    txt = txt & "," & dr("tb1_U_39")
                    txt = txt & "," & dr("tb1_U_40")

                    txt = txt & ",""大気汚染自己負担なし"""
                    txt = txt & "," & dr("tb1_U_41")
                    txt = txt & "," & dr("tb1_U_42")
                    txt = txt & "," & dr("tb1_U_43")
                    txt = txt & "," & dr("tb1_U_44")
                    txt = txt & "," & dr("tb1_U_45")

                    txt = txt & ",""大気汚染自己負担あり"""
                    ' U_81–U_85 are written between U_41–U_45 and U_46–U_50, so the output order
                    ' follows this code, not the column numbers.
                    txt = txt & "," & dr("tb1_U_81")
                    txt = txt & "," & dr("tb1_U_82")
                    txt = txt & "," & dr("tb1_U_83")
                    txt = txt & "," & dr("tb1_U_84")
                    txt = txt & "," & dr("tb1_U_85")

                    txt = txt & ",""Ｃ型肝炎"""
                    txt = txt & "," & dr("tb1_U_46")
                    txt = txt & "," & dr("tb1_U_47")
                    txt = txt & "," & dr("tb1_U_48")
                    txt = txt & "," & dr("tb1_U_49")
                    txt = txt & "," & dr("tb1_U_50")

                    txt = txt & ",""妊娠中毒"""
                    txt = txt & "," & dr("tb1_U_51")

                    ' With three zeros after U_51, U_55 lands in the fifth slot of the group.
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & dr("tb1_U_55")

                    txt = txt & ",""乳幼児"""
                    txt = txt & "," & dr("tb1_U_56")

                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & dr("tb1_U_60")

                    txt = txt & ",""義務教育自己負担あり"""
                    txt = txt & "," & dr("tb1_U_61")
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0

                    txt = txt & ",""義務教育自己負担なし"""
                    txt = txt & "," & dr("tb1_U_66")
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0
                    txt = txt & "," & 0

                    txt = txt & ",""結核精神"""
                    txt = txt & "," & dr("tb1_U_71")
                    txt = txt & "," & dr("tb1_U_72")
                    txt = txt & "," & dr("tb1_U_73")
                    txt = txt & "," & dr("tb1_U_74")
                    txt = txt & "," & dr("tb1_U_75")

                    ' The 計 group comes last, taken from U_91–U_95.
                    txt = txt & ",""計"""
                    txt = txt & "," & dr("tb1_U_91")
                    txt = txt & "," & dr("tb1_U_92")
                    txt = txt & "," & dr("tb1_U_93")
                    txt = txt & "," & dr("tb1_U_94")
                    txt = txt & "," & dr("tb1_U_95")

                    objSW.WriteLine(CNM_CUT(txt))
                    ' One WriteLine per row, so OUTCNT equals the number of lines this call added.
                    OUTCNT += 1

                Loop

            End If


            '######################################################################################### 閉じる
            objSW.Close()
            ' Clearing the flag here stops Finally from closing the writer a second time.
            DB_NOT = False

        Catch e As Exception
            ' Prefixes the method name and keeps the original as the inner exception.
            Throw New Exception("CSV_別表U_DT " & e.Message, e)
        Finally
            If DB_NOT = True Then
                objSW.Close()
            End If

            ' The file is deleted only when it was created by this call and received no lines.
            ' Example: a new file with zero rows is removed and TANCNT is left unchanged. If the
            ' file already existed, it is kept and 0 is added.
            If OUTCNT = 0 And pfileEXL = False And File.Exists(pPATH) = True Then
                File.Delete(pPATH)
            Else
                ' TANCNT totals written lines across calls.
                TANCNT += OUTCNT
            End If
            ' dr stays Nothing if the query threw before returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception was thrown.
        CSV_別表U_DT = True
    End Function

End Class
End Namespace
