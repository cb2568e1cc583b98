' Two routines keep monthly status tables in the "kokuho" database up to date. GS作ALL adds one DIV
' 'G' row to 状況F for each insurer under a TCD that is flagged G_ADD = 1 in 報告マスタ and has no such
' row for the month yet. GS削1 reads the DIV 1 rows of 月年有無表 for a TCD over a month range. For each
' row it sets FLG01–FLG18 by checking which GETU* report tables hold a matching record, and it
' stores how many checks were found. Each routine connects the shared db field, runs its
' statements while its reader is still open, and always disconnects and disposes db in Finally.
Imports KLTAN13.CmnClass
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns True only when every insert has run. Any failure reaches the caller as an exception
    ''' rather than as False.
    ''' </summary>
    Public Function GS作ALL(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As Date, ByVal g選択 As Integer) As Boolean
        Dim SQL As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        Try
            SQL = ""
            SQL += " SELECT"
            SQL += " t1.TCD as t1_TCD"
            SQL += ",t1.HCD as t1_HCD"
            SQL += " FROM 保険者マスタ as t1"
            SQL += " INNER JOIN 報告マスタ as t2"
            SQL += " ON t1.TCD = t2.TCD AND t1.HCD = t2.HCD"
            ' gTCD is an Integer, so it is joined into the SQL as a bare number without quotes.
            SQL += " WHERE t1.TCD = " & gTCD
            ' HCD values 000, 888 and 999 are compared as numbers (000 is 0), so those insurer
            ' codes never receive a status row.
            SQL += " AND t1.HCD <> 000"
            SQL += " AND t1.HCD <> 888"
            SQL += " AND t1.HCD <> 999"
            SQL += " AND t2.G_ADD = 1"
            ' The NOT EXISTS check makes a repeat call for the same gTUKI add rows only for
            ' insurers that still lack a 'G' row. gTUKI is turned into text by the default
            ' Date-to-String conversion, so it must match the way TUKI is stored.
            SQL += " AND NOT EXISTS(SELECT HCD FROM 状況F WHERE TUKI ='" & gTUKI & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV='G')"
            SQL += ";"
            db.Connect("kokuho")
            ' The reader stays open while ExecuteSql5 runs each INSERT through the same db object.
            dr = db.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                While dr.Read
                    SQL = ""
                    SQL += "INSERT INTO 状況F"
                    SQL += "  ("
                    SQL += "   NENDO"
                    SQL += "  ,TUKI"
                    SQL += "  ,TCD"
                    SQL += "  ,HCD"
                    SQL += "  ,DIV"

                    SQL += "  ,前処理F"
                    SQL += "  ,画面F"
                    SQL += "  ,更新F"
                    SQL += "  ,ﾁｪｯｸF"
                    SQL += "  ,ﾁｪｯｸ未F"
                    SQL += "  ,印刷F"
                    SQL += "  ,集計F"
                    SQL += "  ,ﾌﾛｯﾋﾟｨF"
                    SQL += "  ,完了F"
                    SQL += "  ,ﾁｪｯｸ日付"
                    SQL += "  ,ﾁｪｯｸ時間"
                    SQL += "  ,印刷日付"
                    SQL += "  ,印刷時間"
                    SQL += "  ,報告日付"
                    SQL += "  ,報告時間"
                    SQL += ") Values  ("
                    ' NENDO is left Null. Only TUKI, TCD, HCD and DIV identify the new row.
                    SQL += "Null"
                    SQL += ",'" & gTUKI & "'"
                    SQL += "," & dr("t1_TCD")
                    SQL += "," & dr("t1_HCD")
                    ' DIV 'G' matches the NOT EXISTS filter above, and that match is what stops
                    ' the insurer from being picked up again for this month.
                    SQL += ",'G'"

                    ' All nine step flags start at 0, and the six check, print and report
                    ' date/time columns that follow start as Null.
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",0"
                    SQL += ",Null"
                    SQL += ",Null"
                    SQL += ",Null"
                    SQL += ",Null"
                    SQL += ",Null"
                    SQL += ",Null"
                    SQL += ")"
                    Call db.ExecuteSql5(SQL, -1)
                End While
            End If
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("GS作ALL" & " " & ex.Message, ex)
        Finally

            ' dr is still Nothing if Connect or ExecuteSql2 threw, so it is disposed only when it
            ' was created.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
            ' This runs on both success and failure, so the db object is closed and disposed after
            ' every call.
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' gSYM and gEYM are both inclusive through BETWEEN. Every DIV 1 row for gTCD in that range is
    ''' recalculated and overwritten.
    ''' </summary>
    Public Function GS削1(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gSYM As Date, ByVal gEYM As Date, ByVal g選択 As Integer) As Boolean
        Dim SQL As String = ""
        Dim dr As OdbcDataReader = Nothing

        Dim cm As New ClsCommon
        Dim wareki As Long = cm.Refer("WORK変数", "和暦西暦変換変数", , ) '和暦西暦連結

        Try
            SQL = ""
            SQL += " SELECT * FROM 月年有無表 as t1"
            SQL += "  WHERE t1.TUKI between '" & gSYM & "' AND '" & gEYM & "'"
            SQL += "    AND t1.TCD  = " & gTCD
            SQL += "    AND t1.DIV  = 1"
            '選択時
            SQL += "    AND ((" & g選択 & " = 0) OR "
            ' g選択 is placed into the SQL as a literal. A value of 0 keeps every row, 1 keeps only
            ' rows whose insurer has SEL = 1 in 保険者マスタ, and any other value keeps none.
            SQL += "         ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & " = 1))"

            db.Connect("kokuho")
            dr = db.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                While dr.Read
                    ' drt counts the lookups that found a record for this row and becomes
                    ' 削除後TOTAL.
                    Dim drt As Integer = 0

                    Dim TUKI1 As Date = dr("TUKI")
                    ' TUKI2 is January 1 of TUKI1's year and serves as the NENDO key. For example,
                    ' TUKI1 2020/07/01 gives TUKI2 2020/01/01.
                    Dim TUKI2 As Date = TUKI1.ToString("yyyy") & "/01/01"

                    ' month is the two-digit month text "01" to "12", taken from positions 4–5 of
                    ' the yyyyMMdd string.
                    Dim month = TUKI1.ToString("yyyyMMdd").Substring(4, 2)

                    ' For January through March, TUKI2 is rebuilt from the year of HIdukeWA(TUKI1,
                    ' -1, "Y"), so those months use a NENDO key taken from that call's result
                    ' instead of TUKI1's own year.
                    If month = "01" Or month = "02" Or month = "03" Then
                        TUKI2 = HIdukeWA(TUKI1, -1, "Y")
                        TUKI2 = TUKI2.ToString("yyyy") & "/01/01"
                    End If


                    SQL = ""
                    SQL += "UPDATE 月年有無表"
                    SQL += "   SET "
                    ' TUKI, TCD and HCD are set to the values just read, which the WHERE clause
                    ' also matches, so the row's key does not change.
                    SQL += "   TUKI  = '" & dr("TUKI") & "'"
                    SQL += "  ,TCD   = " & dr("TCD")
                    SQL += "  ,HCD   = " & dr("HCD")

                    SQL += "      ,FLG01 = "
                    '★国保調定集計表 当月分
                    If Exist(1, "GETUA0", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG02 = "
                    '★国保調定集計表 累計
                    If Exist(1, "GETUB0", "HCD", "NENDO = '" & TUKI2 & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG03 = "
                    '★保険料納入額集計表
                    If Exist(1, "GETUC0", "HCD", "TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG04 = "

                    '★出産育児分娩費集計表 繰入金内訳
                    If Exist(1, "GETUD0", "HCD", "TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG05 = "

                    '★高額療養費見込表 繰入金額集計表 当月分
                    If Exist(1, "GETUE0", "HCD", "NENDO = '" & TUKI2 & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG06 = "
                    '★一部負担金等集計表
                    If Exist(1, "GETUF0", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG07 = "
                    '★一般被保険者療養給付費支給整理表 4・5月まで有りチェックそれ以降、条件が無くなるためチェックOK
                    If month = "04" Or month = "05" Then
                        '※治療報酬集計表が存在するかを確認（4.5月まで）
                        If Exist(1, "GETUB0", "HCD", "NENDO = '" & HIdukeWA(TUKI2, -1, "Y") & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                            '報告が存在する場合
                            SQL += "1"
                            ' In April and May, FLG07, FLG08 and FLG16 look up the earlier NENDO,
                            ' HIdukeWA(TUKI2, -1, "Y"), together with the same TUKI1.
                            drt += 1
                        Else
                            SQL += "0"
                        End If
                    Else

                        ' Outside April and May, FLG07 is set to 1 without a lookup and without
                        ' adding to drt. For a July row where every lookup is found, all 18 flags
                        ' are 1 but drt is 15; for an April row, drt can reach 18.
                        SQL += "1"
                    End If

                    SQL += "      ,FLG08 = "

                    '★高額療養費請求集計表　4・5月 再掲
                    If month = "04" Or month = "05" Then
                        '※治療報酬集計表が存在するかを確認（4.5月まで）
                        If Exist(1, "GETUE0", "HCD", "NENDO = '" & HIdukeWA(TUKI2, -1, "Y") & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                            '報告が存在する場合
                            SQL += "1"
                            drt += 1
                        Else
                            SQL += "0"
                        End If
                    Else

                        ' This is the same rule as FLG07: 1 without a lookup outside April and
                        ' May, and not counted in drt.
                        SQL += "1"
                    End If

                    SQL += "      ,FLG09 = "
                    '★国保療養の給付集計表
                    If Exist(1, "GETUC02", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG10 = "
                    If Exist(1, "GETUC03", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG11 = "
                    If Exist(1, "GETUC04", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG12 = "
                    '★一部負担金等集計表（町村分）
                    If Exist(1, "GETUF02", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG13 = "
                    '★一般被保険療養給付支給額等集計表（組合分）
                    If Exist(1, "GETUF03", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG14 = "
                    '★一般被保険者療養給付費等支給額等一部負担金控除額集計表（国保組合）
                    If Exist(1, "GETUF04", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG15 = "
                    '★療養費・訪問看護・移送費集計表
                    If Exist(1, "GETUB02", "HCD", "NENDO = '" & TUKI2 & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG16 = "
                    '★療養費・訪問看護・移送費集計表（4.5月） 再掲
                    If month = "04" Or month = "05" Then
                        '※治療報酬集計表が存在するかを確認（4.5月まで）
                        If Exist(1, "GETUB02", "HCD", "NENDO = '" & HIdukeWA(TUKI2, -1, "Y") & "' And TUKI = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                            '報告が存在する場合
                            SQL += "1"
                            drt += 1
                        Else
                            SQL += "0"
                        End If
                    Else

                        ' As with FLG07 and FLG08, this fixed 1 is not counted in drt.
                        SQL += "1"
                    End If

                    SQL += "      ,FLG17 = "

                    '★国保直診及び勤務医に係る診療費の一部負担金控除額と診療 費の10分の7に相当する額及び 診療費の額集計表
                    If Exist(1, "GETUC05", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If

                    SQL += "      ,FLG18 = "
                    '★一部負担金等集計表（国保組合）
                    If Exist(1, "GETUF05", "HCD", "TUKI  = '" & TUKI1 & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        SQL += "1"
                        drt += 1
                    Else
                        SQL += "0"
                    End If
                    ' FLG19 and FLG20 are reset to 0 on every run.
                    SQL += "      ,FLG19 = 0"
                    SQL += "      ,FLG20 = 0"
                    ' TOTAL is written back with the value just read, so only 削除後TOTAL and the
                    ' flags change.
                    SQL += "      ,TOTAL = " & dr("TOTAL")
                    SQL += "      ,削除後TOTAL = " & drt

                    ' The WHERE clause uses the same TCD, HCD, TUKI and DIV as the row being read,
                    ' so each UPDATE targets that row.
                    SQL += " WHERE TCD  = " & dr("TCD")
                    SQL += "   AND HCD  = " & dr("HCD")
                    SQL += "   AND TUKI = '" & dr("TUKI") & "'"
                    SQL += "   AND DIV  = 1"
                    Call db.ExecuteSql5(SQL, -1)
                End While
            End If
            dr.Dispose()
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("GS削1" & " " & ex.Message, ex)
        Finally

            ' As in GS作ALL, the shared db object is closed and disposed on every exit path.
            db.Disconnect()
            db.Dispose()
        End Try

        ' True is returned only when every row has been updated without an exception.
        Return True
    End Function


End Class
End Namespace
