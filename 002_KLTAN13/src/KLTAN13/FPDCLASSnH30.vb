' Helpers for string dates, for era names, and for matching rows between two-dimensional string
' tables. HIdukeWA adds years, months or days to a string date. GetWareki and GetWarekiYM find the
' GENGO row whose SDATE–EDATE period covers a date, using the ODBC wrapper db, and build the era
' name plus a two-digit era year. FDWFLD drives the row matching: each row gives a table name and
' its comma-separated column names, so DSPFLG and both HYOU_SEARCH_FPD functions turn names into
' column positions before comparing rows. FDWFLD, SRTWKDSP and inBufCnt1 must be filled before
' DSPFLG is called.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Public gTCD As String = ""
    Public gHCD As String = ""
    Dim cm As New ClsCommon()

    ''' <summary>
    ''' Connection wrapper used by GetWareki and GetWarekiYM; its ExecuteSql2 returns the
    ''' OdbcDataReader they read and then dispose.
    ''' </summary>
    Public db As OdbcDbIf = New OdbcDbIf()
    ''↑宣言

    Public gPath As String = ""     ' ＣＳＶデータのパス
    Public gFname As String = ""    ' ＣＳＶデータのファイル名
    Public gKFkumu As String = ""    ' 有 or 無
    Public ary As String() = Nothing
    Public keys0() As String = Nothing
    Public keys1() As String = Nothing
    Public keys2() As String = Nothing
    Public keys3() As String = Nothing
    Public keys4() As String = Nothing
    Public keys5() As String = Nothing
    Public DCNT As Integer = 0
    ''' <summary>
    ''' DSPFLG has a parameter with this same name, which hides this field inside that function.
    ''' </summary>
    Public SRTWK(,) As String = Nothing
    ''' <summary>
    ''' DSPFLG scans rows 0 through inBufCnt1 of this table and finds its columns by the names in
    ''' the FDWFLD row labelled SRTWKDSP.
    ''' </summary>
    Public SRTWKDSP(,) As String = Nothing
    ''' <summary>
    ''' Last row index of SRTWKDSP that DSPFLG checks, counted inclusively; a value past the table's
    ''' upper bound makes that scan throw.
    ''' </summary>
    Public inBufCnt1 As Integer = 0
    Public inBufCnt2 As Integer = 0
    Public GETUAS(,) As String
    Public GETUBS(,) As String
    Public GETUBS2(,) As String
    Public GETUCS(,) As String
    Public GETUCS2(,) As String
    Public GETUCS3(,) As String
    Public GETUCS4(,) As String
    Public GETUCS5(,) As String
    Public GETUES(,) As String
    Public GETUFS(,) As String
    Public GETUFS2(,) As String
    Public GETUFS3(,) As String
    Public GETUFS4(,) As String
    Public GETUFS5(,) As String

    Public NENAS(,) As String
    Public NENBS(,) As String
    Public NENBS2(,) As String
    Public NENB2S(,) As String
    Public NENB3S(,) As String
    Public NENB4S(,) As String
    Public NENCS(,) As String
    Public NENCS2(,) As String
    Public NENCS3(,) As String
    Public NENCS4(,) As String
    Public NENCS5(,) As String
    Public NENES(,) As String
    Public NENE2S(,) As String
    Public NENE3S(,) As String
    Public NENFS(,) As String
    Public NENFS2(,) As String
    Public NENFS3(,) As String
    Public NENFS4(,) As String
    Public NENFS5(,) As String

    Public NENBS県(,) As String
    Public NENES県(,) As String
    ''' <summary>
    ''' Column 0 of each row holds a table name and column 1 its comma-separated column names.
    ''' HYOU_SEARCH_FPD and HYOU_SEARCH_FPD2 use the first row with a matching name, while DSPFLG
    ''' keeps the last.
    ''' </summary>
    Public FDWFLD(40, 5) As Object '' SRTWK,SRTWKDSP 等で使用
    Public 入所老人年(,) As String
    Public 別表M年(,) As String
    Public 別表N年(,) As String
    Public 別表U年(,) As String
    Public 別表V年(,) As String

    Public 入所老人S(,) As String
    Public 別表MS(,) As String
    Public 別表NS(,) As String
    Public 別表US(,) As String
    Public 別表VS(,) As String

    Public Function HIdukeWA(pDate As String, KAZU As String, pYM As String) As Date
        '日付+日数、+年、+月（pYM:"Y"：年、"M"：月、"D"：日）
        Dim wDate As String = pDate
        Try
            ' An empty date returns Nothing, which for Date is its default value and not an error.
            If pDate = "" Then
                HIdukeWA = Nothing : Exit Function
            End If
            ' An eight-character value is read as yyyyMMdd and given slashes so that Date.Parse
            ' accepts it; for example, 20240131 becomes 2024/01/31.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            Dim dt As Date = Date.Parse(pDate)
            ' KAZU is converted implicitly for years and months and with CInt for days, and a pYM
            ' other than Y, M or D leaves the date unchanged. AddMonths clamps to the month's end,
            ' so 20240131 plus 1 with M gives 2024/02/29.
            If pYM = "Y" Then dt = dt.AddYears(KAZU)
            If pYM = "M" Then dt = dt.AddMonths(KAZU)
            If pYM = "D" Then dt = dt.AddDays(CInt(KAZU))
            wDate = dt.ToString

            HIdukeWA = CDate(wDate)
        Catch ex As Exception
            ' Any failure, such as an unparsable date or a non-numeric KAZU, is rethrown with the
            ' original as the inner exception and HizukeWa prefixed to the message.
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally
        End Try
    End Function

    Public Function GetWareki(pDate As String) As String
        GetWareki = ""
        Dim wwareki As String = ""
        Dim wsdate As String = ""
        ' This parse runs outside the Try, so an invalid pDate raises its own exception, not the
        ' wrapped GetWareki one. The yyyyMMdd text is compared against the quoted SDATE and EDATE
        ' bounds.
        Dim wDate As String = Date.Parse(pDate).ToString("yyyyMMdd")

        Dim tdr As OdbcDataReader = Nothing
        Dim SqlStr As String = ""
        SqlStr = "Select * FROM GENGO Where SDATE <= '" & wDate & "' AND EDATE >= '" & wDate & "';"
        Try
            tdr = db.ExecuteSql2(SqlStr, -1)
            ' Only the first period row is read; when no period covers the date, the result stays
            ' empty.
            If tdr.HasRows Then
                tdr.Read()
                wwareki = tdr("GENGO")
                wsdate = tdr("SDATE")

                ' Era year = calendar year − first year of the era + 1, in two digits: pDate
                ' 2020/05/01 with SDATE 20190501 gives 2020 − 2019 + 1 = 2, shown as 02. The year
                ' is read from the first four characters of pDate itself, so pDate must start with
                ' its four-digit year.
                wsdate = wsdate.Substring(0, 4)
                wsdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wsdate) + 1).ToString("00")
                ' The two leading spaces and the space between era and year are part of the
                ' returned text.
                GetWareki = "  " & wwareki & " " & wsdate
            End If
            tdr.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If tdr IsNot Nothing Then tdr.Dispose()
        End Try
    End Function

    Public Function GetWarekiYM(pDate As String) As String
        GetWarekiYM = ""
        Dim wwareki As String = ""
        Dim wsdate As String = ""
        Dim wDate As String = Date.Parse(pDate).ToString("yyyyMMdd")

        Dim tdr As OdbcDataReader = Nothing
        Dim SqlStr As String = ""
        SqlStr = "Select * FROM GENGO Where SDATE <= '" & wDate & "' AND EDATE >= '" & wDate & "';"
        Try
            tdr = db.ExecuteSql2(SqlStr, -1)
            If tdr.HasRows Then
                tdr.Read()
                wwareki = tdr("GENGO")
                wsdate = tdr("SDATE")

                wsdate = wsdate.Substring(0, 4)
                wsdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wsdate) + 1).ToString("00")
                ' Characters 5 and 6 of pDate are appended as the month, so pDate must be laid out
                ' like yyyy/MM/dd; 2020/05/01 gives the era followed by 0205.
                GetWarekiYM = "  " & wwareki & " " & wsdate & pDate.Substring(5, 2)
            End If
        Catch ex As Exception
            Throw New Exception("GetWarekiYM " & ex.Message, ex)
        Finally
            If tdr IsNot Nothing Then tdr.Dispose()
        End Try
    End Function

    Public Function DSPFLG(SRTWK(,) As String, CNT As Integer) As String
        Dim wFLG As Boolean = False
        Dim ww As Integer = 0
        Dim wcsSDNo(2) As Integer
        Dim wcsSKNo(2) As Integer
        Dim wcsSMNo(2) As Integer
        Dim wcsSSNo(2) As Integer
        Dim wcsSYNo(2) As Integer
        Dim wcsGNo(2) As Integer
        Dim wcsXRNo As Integer = 0
        Dim wsp0() As String = Nothing
        Dim wsp1() As String = Nothing
        Dim w As String

        Try
            ' Column lists for SRTWK and SRTWKDSP come from FDWFLD; if either row is absent, the
            ' split array stays Nothing and the loops below throw, which is reported as a DSPFLG
            ' exception.
            For ww = 0 To 40
                If FDWFLD(ww, 0) = "SRTWK" Then
                    wsp0 = FDWFLD(ww, 1).Split(",")
                End If
                If FDWFLD(ww, 0) = "SRTWKDSP" Then
                    wsp1 = FDWFLD(ww, 1).Split(",")
                End If
            Next

            ' Maps each key name to its position in each layout: index 1 holds the SRTWK position
            ' and index 2 the SRTWKDSP position. A name absent from a layout leaves position 0.
            For ww = 0 To wsp0.Length - 1
                w = wsp0(ww)
                Select Case w
                    Case "NENDO" : wcsSDNo(1) = ww
                    Case "TUKI" : wcsSKNo(1) = ww
                    Case "TCD" : wcsSMNo(1) = ww
                    Case "HCD" : wcsSSNo(1) = ww
                    Case "KIND" : wcsSYNo(1) = ww
                    Case "YMKIND" : wcsGNo(1) = ww
                End Select
            Next
            For ww = 0 To wsp1.Length - 1
                w = wsp1(ww)
                Select Case w
                    Case "NENDO" : wcsSDNo(2) = ww
                    Case "TUKI" : wcsSKNo(2) = ww
                    Case "TCD" : wcsSMNo(2) = ww
                    Case "HCD" : wcsSSNo(2) = ww
                    Case "KIND" : wcsSYNo(2) = ww
                    Case "YMKIND" : wcsGNo(2) = ww
                    Case "SELECT" : wcsXRNo = ww
                End Select
            Next

            ' Stops at the first SRTWKDSP row that matches row CNT of the passed SRTWK on NENDO,
            ' TUKI, TCD, HCD and YMKIND. KIND is located above but is not part of this comparison.
            For ww = 0 To inBufCnt1
                If SRTWKDSP(ww, wcsSDNo(2)) = SRTWK(CNT, wcsSDNo(1)) And
                        SRTWKDSP(ww, wcsSKNo(2)) = SRTWK(CNT, wcsSKNo(1)) And
                        SRTWKDSP(ww, wcsSMNo(2)) = SRTWK(CNT, wcsSMNo(1)) And
                        SRTWKDSP(ww, wcsSSNo(2)) = SRTWK(CNT, wcsSSNo(1)) And
                        SRTWKDSP(ww, wcsGNo(2)) = SRTWK(CNT, wcsGNo(1)) Then
                    ' The flag becomes True only when that row's SELECT column, found in the
                    ' SRTWKDSP layout, holds 1.
                    If SRTWKDSP(ww, wcsXRNo) = "1" Then
                        wFLG = True
                    End If
                    ' The function is typed String, so the Boolean comes back as the text True or
                    ' False; having no matching row also gives False.
                    DSPFLG = wFLG
                    Exit Function
                End If
            Next
            DSPFLG = wFLG
        Catch ex As Exception
            Throw New Exception("DSPFLG " & ex.Message, ex)
        End Try
    End Function


    Public Function HYOU_SEARCH_FPD(ByVal MOTO As String, ByVal MOTO_POS As Integer, ByVal SAKI As String, ByVal KEY_ITEM() As String) As Integer
        Dim i As Integer = 0
        Dim ii1 As Integer = 0
        Dim SKBN0 As Object = New Object()
        Dim SKBN1 As Object = New Object()
        Dim KARIHB1() As Integer = Nothing
        Dim KARIHB2() As Integer = Nothing
        Dim MOJI_ARY() As String = Nothing
        Dim JS1 As Integer = -1
        Dim JS2 As Integer = -1
        Dim KEY As String = ""
        HYOU_SEARCH_FPD = -1

        Try
            ReDim KARIHB1(0)
            ReDim KARIHB2(0)
            ''排他キーの設定方法等設定
            For i = 0 To 40 ''検索・更新項目設定（項目ＮＯ中に検索文字があると該当文字列を返す）
                ' Only the first FDWFLD row named MOTO is used, and its column list gives the
                ' positions of the key items.
                If FDWFLD(i, 0) = MOTO Then
                    KEY = FDWFLD(i, 1)

                    ' For SRTWK, the existing NENDO and TUKI columns are first renamed NENDO1 and
                    ' TUKI1. The Japanese 年度 and 年月 columns then take the names NENDO and TUKI, so
                    ' key items NENDO and TUKI match them. Doing it in the other order would
                    ' rename them again to NENDO1 and TUKI1.
                    If MOTO = "SRTWK" Then
                        KEY = KEY.Replace("NENDO", "NENDO1")
                        KEY = KEY.Replace("年度", "NENDO")
                        KEY = KEY.Replace("TUKI", "TUKI1")
                        KEY = KEY.Replace("年月", "TUKI")
                    End If
                    MOJI_ARY = KEY.Split(",")
                    ' KARIHB1 gets the first MOTO position of each key item, in KEY_ITEM order:
                    ' for key items NENDO and TCD over 年度,NENDO,TCD, renamed to NENDO,NENDO1,TCD,
                    ' it holds 0 and 2. Items not found are skipped, so KARIHB1 and KARIHB2 line
                    ' up only if each key item is present in both layouts or absent from both.
                    For ij = 0 To KEY_ITEM.Length - 1
                        For ii = 0 To MOJI_ARY.Length - 1
                            If MOJI_ARY(ii) = KEY_ITEM(ij) Then
                                JS1 = JS1 + 1
                                ReDim Preserve KARIHB1(JS1)
                                KARIHB1(JS1) = ii
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            ' The same lookup for SAKI fills KARIHB2, with JS2 as its last index.
            For i = 0 To 40 ''検索・更新項目設定（項目ＮＯ中に検索文字があると該当文字列を返す）
                If FDWFLD(i, 0) = SAKI Then
                    MOJI_ARY = FDWFLD(i, 1).split(",")
                    For ij = 0 To KEY_ITEM.Length - 1
                        For ii = 0 To MOJI_ARY.Length - 1
                            If MOJI_ARY(ii) = KEY_ITEM(ij) Then
                                JS2 = JS2 + 1
                                ReDim Preserve KARIHB2(JS2)
                                KARIHB2(JS2) = ii
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            ''排他キー部の抜出し
            SKBN0 = OBJ_SET(MOTO) : SKBN1 = OBJ_SET(SAKI)
            ' SKBN0 and SKBN1 are indexed through late binding as two-dimensional arrays, and
            ' MOTO_POS selects the source row in SKBN0.
            Dim JFLG As String = ""
            JS1 = -1
            ' Returns the first SAKI row whose key columns all equal those of source row MOTO_POS,
            ' with JS1 reused to hold that row index. If JS2 is -1 because SAKI has none of the
            ' key items, the inner loop never runs and the result is -1.
            For i = 0 To SKBN1.GetLength(0) - 1
                JFLG = ""
                For ii = 0 To JS2
                    If SKBN1(i, KARIHB2(ii)) <> SKBN0(MOTO_POS, KARIHB1(ii)) Then
                        JFLG = ""
                        Exit For
                    End If
                    JFLG = "1"
                    JS1 = i
                Next
                If JFLG = "1" Then
                    Exit For
                End If
            Next

            If JFLG = "1" Then
                HYOU_SEARCH_FPD = JS1
                Exit Function
            End If

            HYOU_SEARCH_FPD = -1
        Catch ex As Exception
            Throw New Exception("HYOU_SEARCH_FPD " & ex.Message, ex)
        End Try
    End Function
    Public Function HYOU_SEARCH_FPD2(ByVal MOTO As String, ByVal MOTO_POS As Integer, ByVal SAKI As String, ByVal KEY_ITEM() As String) As Integer
        Dim i As Integer = 0
        Dim ii1 As Integer = 0
        Dim SKBN0 As Object = New Object()
        Dim SKBN1 As Object = New Object()
        Dim KARIHB1() As Integer = Nothing
        Dim KARIHB2() As Integer = Nothing
        Dim MOJI_ARY() As String = Nothing
        Dim JS1 As Integer = -1
        Dim JS2 As Integer = -1
        Dim KEY As String = ""
        ' KIND_POS starts at 4 and is replaced by the MOTO column position of 区分 when that key
        ' item is found.
        Dim KIND_POS As Integer = 4
        HYOU_SEARCH_FPD2 = -1

        Try
            ReDim KARIHB1(0)
            ReDim KARIHB2(0)
            ''排他キーの設定方法等設定
            For i = 0 To FDWFLD.GetLength(0) - 1 ''検索・更新項目設定（項目ＮＯ中に検索文字があると該当文字列を返す）
                If FDWFLD(i, 0) = MOTO Then
                    KEY = FDWFLD(i, 1)

                    If MOTO = "SRTWK" Then
                        KEY = KEY.Replace("NENDO", "NENDO1")
                        KEY = KEY.Replace("年度", "NENDO")
                        KEY = KEY.Replace("TUKI", "TUKI1")
                        KEY = KEY.Replace("年月", "TUKI")
                        ' KIND is also renamed 区分 so that a 区分 key item matches it; because
                        ' Replace works on substrings, a column such as YMKIND becomes YM区分 too.
                        KEY = KEY.Replace("KIND", "区分")
                    End If
                    MOJI_ARY = KEY.Split(",")
                    For ij = 0 To KEY_ITEM.Length - 1
                        For ii = 0 To MOJI_ARY.Length - 1
                            If MOJI_ARY(ii) = KEY_ITEM(ij) Then
                                JS1 = JS1 + 1
                                ReDim Preserve KARIHB1(JS1)
                                KARIHB1(JS1) = ii
                                If MOJI_ARY(ii) = "区分" Then
                                    KIND_POS = ii
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            For i = 0 To FDWFLD.GetLength(0) - 1 ''検索・更新項目設定（項目ＮＯ中に検索文字があると該当文字列を返す）
                If FDWFLD(i, 0) = SAKI Then
                    MOJI_ARY = FDWFLD(i, 1).split(",")
                    For ij = 0 To KEY_ITEM.Length - 1
                        For ii = 0 To MOJI_ARY.Length - 1
                            If MOJI_ARY(ii) = KEY_ITEM(ij) Then
                                JS2 = JS2 + 1
                                ReDim Preserve KARIHB2(JS2)
                                KARIHB2(JS2) = ii
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            ''排他キー部の抜出し
            SKBN0 = OBJ_SET(MOTO) : SKBN1 = OBJ_SET(SAKI)
            Dim JFLG As String = ""
            JS1 = -1
            For i = 0 To SKBN1.GetLength(0) - 1
                JFLG = ""
                For ii = 0 To JS2
                    Dim w1 As String = SKBN0(MOTO_POS, KARIHB1(ii))
                    Dim w2 As String = SKBN1(i, KARIHB2(ii))
                    ' When the key counter ii equals KIND_POS, the source value is cut to the
                    ' number in its second character before comparing: K3 becomes 3, and a
                    ' non-digit becomes 0. A value shorter than two characters makes Substring
                    ' throw, which is reported as a HYOU_SEARCH_FPD2 exception.
                    If ii = KIND_POS Then   ''KIND区分の処理対応
                        w1 = Val(w1.substring(1, 1)).ToString
                    End If
                    If w1 <> w2 Then
                        JFLG = ""
                        Exit For
                    End If
                    JFLG = "1"
                    JS1 = i
                Next
                If JFLG = "1" Then
                    Exit For
                End If
            Next

            If JFLG = "1" Then
                HYOU_SEARCH_FPD2 = JS1
                Exit Function
            End If
            HYOU_SEARCH_FPD2 = -1
        Catch ex As Exception
            Throw New Exception(" HYOU_SEARCH_FPD2 " & ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
