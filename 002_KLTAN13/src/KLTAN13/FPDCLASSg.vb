' Holds the shared state and helpers of FPDCLASSg. It opens and closes an ODBC connection through
' db, turns dates into era labels by looking up the GENGO table, and matches rows between
' two-dimensional string tables. FDWFLD ties the table helpers together: column 0 of each row
' names a table and column 1 lists that table's column names separated by commas, so DSPFLG and
' both HYOU_SEARCH_FPD functions find key columns by name before they compare rows. Open must run
' before GetWareki or GetWarekiYM, which query through db, and Close decides from gBack whether to
' dispose db.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = ""           '道府県
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = ""           '保験者
    Public gﾈﾝｹﾞﾂ As Date                       '---> ID = 8
    Public gﾈﾝﾄﾞ As Date                         '---> ID = 7
    Public gdiv As Integer = 0                   '---> ID = 9
    Private gchkkey As String = ""               '費用額集計キー項目名称        

    Private cm As New ClsCommon
    ''' <summary>
    ''' When True, Open creates OdbcDbIf2 and Close skips Dispose; when False, Open creates OdbcDbIf
    ''' and Close disposes it.
    ''' </summary>
    Public gBack As Boolean = False
    ''' <summary>
    ''' Set True after a successful connect and back to False by Close.
    ''' </summary>
    Private ConFlg As Boolean = False               'Back用
    Public gPath As String = ""
    Public gFname As String = ""
    Public gKFkumu As String = ""               '過誤国保の時Ｋ＝過誤１

    Public DCNT As Integer = 0

    '作業テーブルデータ()
    Public SRTWK(,) As String = Nothing
    ''' <summary>
    ''' Display-side rows that DSPFLG searches, with columns laid out as listed in the SRTWKDSP row
    ''' of FDWFLD, including a SELECT column.
    ''' </summary>
    Public SRTWKDSP(,) As String = Nothing
    ''' <summary>
    ''' DSPFLG treats this as the last row index of SRTWKDSP, inclusive, not as a row count.
    ''' </summary>
    Public inBufCnt1 As Integer = 0
    Public inBufCnt2 As Integer = 0

    'UバッファAS,BS,CS,ES,FS()
    Public GETUAS(,) As String        '合計件数用
    Public GETUBS(,) As String
    Public GETUBS2(,) As String '添え2用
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

    ''' <summary>
    ''' Rows 0 to 40 by columns 0 to 5. Column 0 holds a table name and column 1 its comma-separated
    ''' column names. DSPFLG scans only rows 0 to 20, while both search functions scan every row.
    ''' </summary>
    Public FDWFLD(40, 5) As Object              '見出しファイルＦＤデータ

    Public 入所老人S(,) As String               '---> ID = 508
    Public 別表NS(,) As String                  '---> ID = 503
    Public 別表US(,) As String                  '---> ID = 505
    Public 別表VS(,) As String                  '---> ID = 506

    Public OUTCNT As Long = 0
    Public TANCNT As Long = 0
    '/******************************************/
    '/* ＯＤＢＣを開く                         */
    '/******************************************/
    Public Function Open() As Boolean

        ' gBack is read at connect time, so it must be set before Open is called.
        If gBack = True Then
            db = New OdbcDbIf2
        Else
            db = New OdbcDbIf
        End If

        Open = False

        ' The function returns True or throws. It never returns False, because any failure is
        ' rethrown with an "Open " prefix and the original exception kept as the inner one.
        Try

            db.Connect()

            ConFlg = True
            Open = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try


    End Function
    ''' <summary>
    ''' Same as Open() except that the DSN name is passed to Connect.
    ''' </summary>
    Public Function Open(ByVal pDsn As String) As Boolean

        If gBack = True Then
            db = New OdbcDbIf2
        Else
            db = New OdbcDbIf
        End If

        Open = False

        Try
            db.Connect(pDsn)

            ConFlg = True
            Open = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)

        End Try


    End Function

    '/******************************************/
    '/* ＯＤＢＣを閉じる                      */
    '/******************************************/
    Public Function Close() As Boolean


        Close = False

        Try

            ' Disconnect always runs first. Dispose follows only when gBack is False at the moment
            ' Close is called.
            db.Disconnect()

            If gBack = False Then
                db.Dispose()
            End If


            ConFlg = False
            Close = True
        Catch ex As Exception

            Throw New Exception("Close " & ex.Message, ex)

        End Try


    End Function
    ''' <summary>
    ''' Shifts a date string by KAZU units of years ("Y"), months ("M") or days ("D") and returns
    ''' the result as text. KAZU is converted to an integer implicitly for years and months and
    ''' through CInt for days.
    ''' </summary>
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As String
        Dim wky As Integer
        Dim wkm As Integer
        Dim pDATE2 As Date

        HIdukeWA = pDate

        Try
            ' An empty input is returned unchanged, without any parsing.
            If pDate = "" Then
                Exit Function
            End If

            ' A compact 8-character value of the form yyyyMMdd gets slashes inserted as
            ' yyyy/MM/dd, so that Date.Parse can read it.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            pDATE2 = Date.Parse(pDate)

            ' Any other pYM value leaves the date unshifted, but it is still reformatted below.
            If pYM = "Y" Then
                pDATE2 = pDATE2.AddYears(KAZU)
            End If
            If pYM = "M" Then
                pDATE2 = pDATE2.AddMonths(KAZU)
            End If
            If pYM = "D" Then
                pDATE2 = pDATE2.AddDays(CInt(KAZU))
            End If

            ' Date.ToString uses the current culture's general format, which includes the time
            ' part, so the output differs in shape from the input.
            HIdukeWA = pDATE2.ToString
            Exit Function

        Catch ex As Exception
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Returns two spaces, the era name, a space and the two-digit year within that era for pDate,
    ''' or "" when no GENGO row covers the date.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String

        GetWareki = ""

        Dim rec As OdbcDataReader = Nothing

        Dim cym As String = ""
        Dim gengo As String = ""
        Dim sdate As String
        Dim sql As String = ""

        ' The date is normalised to yyyyMMdd so that the text comparisons with SDATE and EDATE in
        ' the query follow date order, provided both columns hold values in the same 8-digit form.
        cym = Date.Parse(pDate).ToString("yyyyMMdd")

        sql = "Select * FROM GENGO Where SDATE <= '" & cym & "' AND EDATE >= '" & cym & "';"


        Try

            ' Only the first matching row is read. An overlap of era ranges would therefore pick
            ' whichever row the database returns first.
            rec = db.ExecuteSql2(sql)
            If rec.HasRows = True Then
                rec.Read()
                gengo = rec("GENGO")
                sdate = rec("SDATE")
                sdate = sdate.Substring(0, 4)
                ' The era year is the Gregorian year minus the era's start year plus one. For
                ' example, a pDate year of 2010 with an SDATE starting with 2001 gives 10,
                ' formatted as "10". The first four characters of pDate must be the year.
                sdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(sdate) + 1).ToString("00")
                GetWareki = "  " & gengo & " " & sdate
            End If

            rec.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If rec IsNot Nothing Then rec.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Same lookup as GetWareki, with the two month characters of pDate added straight after the
    ''' era year.
    ''' </summary>
    Public Function GetWarekiYM(ByVal pDate As String) As String

        GetWarekiYM = ""

        Dim rec As OdbcDataReader = Nothing

        Dim cym As String = ""
        Dim gengo As String = ""
        Dim sdate As String
        Dim sql As String = ""

        cym = Date.Parse(pDate).ToString("yyyyMMdd")

        sql = "Select * FROM GENGO Where SDATE <= '" & cym & "' AND EDATE >= '" & cym & "';"


        Try

            rec = db.ExecuteSql2(sql)
            If rec.HasRows = True Then
                rec.Read()
                gengo = rec("GENGO")
                sdate = rec("SDATE")
                sdate = sdate.Substring(0, 4)
                sdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(sdate) + 1).ToString("00")
                ' Substring(5, 2) assumes pDate has the form yyyy?MM with a one-character
                ' separator at index 4. The month follows the year with no space, as in "  " &
                ' gengo & " 10" & "03".
                GetWarekiYM = "  " & gengo & " " & sdate & pDate.Substring(5, 2)
            End If

        Catch ex As Exception
            Throw New Exception("GetWarekiYM " & ex.Message, ex)
        Finally
            If rec IsNot Nothing Then rec.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reports whether row CNT of the SRTWK argument is marked selected in the SRTWKDSP field. The
    ''' parameter hides the field of the same name, so the argument array is the one that is read.
    ''' </summary>
    Public Function DSPFLG(ByVal SRTWK(,) As String, ByVal CNT As Integer) As String

        Dim FLGWK As Boolean = False
        Dim IX As Integer = 0
        Dim SRTWKNo(2) As Integer
        Dim SRTWKDSPno(2) As Integer
        Dim SRTTNo(2) As Integer
        Dim DSPKNo(2) As Integer
        Dim KINDNo(2) As Integer
        Dim YMKINDNo(2) As Integer
        Dim SELNO As Integer = 0

        Dim SRTWKITMS() As String = Nothing
        Dim SRTWKDSPITMS() As String = Nothing

        Try

            ' When a layout row appears more than once in rows 0 to 20, the last one wins. If no
            ' SRTWK or SRTWKDSP row is found, the array stays Nothing and the Length call below
            ' throws, which is rethrown with a "DSPFLG " prefix.
            For IX = 0 To 20
                If FDWFLD(IX, 0) = "SRTWK" Then
                    SRTWKITMS = FDWFLD(IX, 1).Split(",")
                End If
                If FDWFLD(IX, 0) = "SRTWKDSP" Then
                    SRTWKDSPITMS = FDWFLD(IX, 1).Split(",")
                End If
            Next

            ' Slot 1 of each position array holds the column index in the SRTWK layout, and slot 2
            ' holds the index in the SRTWKDSP layout. A name missing from a layout leaves its
            ' index at 0.
            For IX = 0 To SRTWKITMS.Length - 1
                Select Case SRTWKITMS(IX)
                    Case "NENDO"
                        SRTWKNo(1) = IX
                    Case "TUKI"
                        SRTWKDSPno(1) = IX
                    Case "TCD"
                        SRTTNo(1) = IX
                    Case "HCD"
                        DSPKNo(1) = IX
                    Case "KIND"
                        KINDNo(1) = IX
                    Case "YMKIND"
                        YMKINDNo(1) = IX
                End Select
            Next

            For IX = 0 To SRTWKDSPITMS.Length - 1
                Select Case SRTWKDSPITMS(IX)
                    Case "NENDO"
                        SRTWKNo(2) = IX
                    Case "TUKI"
                        SRTWKDSPno(2) = IX
                    Case "TCD"
                        SRTTNo(2) = IX
                    Case "HCD"
                        DSPKNo(2) = IX
                    Case "KIND"
                        KINDNo(2) = IX
                    Case "YMKIND"
                        YMKINDNo(2) = IX
                    Case "SELECT"
                        SELNO = IX
                End Select
            Next


            ' A display row matches when NENDO, TUKI, TCD, HCD and YMKIND all equal those of row
            ' CNT. Only the first matching row is considered.
            For IX = 0 To inBufCnt1
                If SRTWKDSP(IX, SRTWKNo(2)) = SRTWK(CNT, SRTWKNo(1)) And _
                    SRTWKDSP(IX, SRTWKDSPno(2)) = SRTWK(CNT, SRTWKDSPno(1)) And _
                    SRTWKDSP(IX, SRTTNo(2)) = SRTWK(CNT, SRTTNo(1)) And _
                    SRTWKDSP(IX, DSPKNo(2)) = SRTWK(CNT, DSPKNo(1)) And _
                    SRTWKDSP(IX, YMKINDNo(2)) = SRTWK(CNT, YMKINDNo(1)) Then
                    ' True only when that row's SELECT column is exactly "1". Any other value, or
                    ' no matching row at all, yields False.
                    If SRTWKDSP(IX, SELNO) = "1" Then
                        FLGWK = True
                    End If
                    DSPFLG = FLGWK

                    Exit Function

                End If
            Next

            DSPFLG = FLGWK

            Exit Function

        Catch ex As Exception
            Throw New Exception("DSPFLG " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Finds the first row of table SAKI whose key columns equal those of row MOTO_POS in table
    ''' MOTO, and returns its index or -1. Key names in KEY_ITEM are resolved to column positions in
    ''' each layout separately.
    ''' </summary>
    Public Function HYOU_SEARCH_FPD(ByVal MOTO As String, ByVal MOTO_POS As Integer, ByVal SAKI As String, ByVal KEY_ITEM() As String) As Integer

        Dim IX As Integer = 0                        'INDEX
        Dim IY As Integer = 0

        Dim MOTOOBJ As Object = New Object
        Dim SAKIOBJ As Object = New Object

        Dim MOTOCol() As Integer = Nothing
        Dim SAKICol() As Integer = Nothing

        Dim KEY_ITEMS() As String = Nothing         'KEY_ITEM()と同内容

        Dim COLCNT1 As Integer = -1                  'mot,sakiの項目数
        Dim COLCNT2 As Integer = -1                  'mot,sakiの項目数
        Dim EQFLG As String                         'mot,sakiの項目比較フラグ

        Dim MOTO_DATA As String = ""                '表の件数

        HYOU_SEARCH_FPD = -1

        Try


            ReDim MOTOCol(0)
            ReDim SAKICol(0)

            For IX = 0 To FDWFLD.GetLength(0) - 1
                If FDWFLD(IX, 0) = MOTO Then

                    MOTO_DATA = FDWFLD(IX, 1)
                    ' Order matters here. Existing NENDO and TUKI columns are first renamed NENDO1
                    ' and TUKI1, so that the Japanese year and month headings can then take the
                    ' names NENDO and TUKI that callers pass as keys.
                    If MOTO = "SRTWK" Then
                        MOTO_DATA = MOTO_DATA.Replace("NENDO", "NENDO1")
                        MOTO_DATA = MOTO_DATA.Replace("年度", "NENDO")
                        MOTO_DATA = MOTO_DATA.Replace("TUKI", "TUKI1")
                        MOTO_DATA = MOTO_DATA.Replace("年月", "TUKI")
                    End If

                    KEY_ITEMS = MOTO_DATA.Split(",")

                    ' Positions are appended in KEY_ITEM order, and a key absent from the layout
                    ' is skipped. MOTOCol and SAKICol are paired by index, so a key must exist in
                    ' both layouts to keep the pairs aligned.
                    For IW = 0 To KEY_ITEM.Length - 1
                        For IY = 0 To KEY_ITEMS.Length - 1
                            If KEY_ITEMS(IY) = KEY_ITEM(IW) Then        'キー項目合致
                                COLCNT1 = COLCNT1 + 1
                                ReDim Preserve MOTOCol(COLCNT1)
                                MOTOCol(COLCNT1) = IY
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next


            For IX = 0 To FDWFLD.GetLength(0) - 1
                If FDWFLD(IX, 0) = SAKI Then

                    KEY_ITEMS = FDWFLD(IX, 1).split(",")

                    For IW = 0 To KEY_ITEM.Length - 1
                        For IY = 0 To KEY_ITEMS.Length - 1
                            If KEY_ITEMS(IY) = KEY_ITEM(IW) Then        'キー項目合致？
                                COLCNT2 = COLCNT2 + 1
                                ReDim Preserve SAKICol(COLCNT2)
                                SAKICol(COLCNT2) = IY
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            ' OBJ_SET supplies the data arrays for the two table names, and both are indexed as
            ' (row, column).
            MOTOOBJ = OBJ_SET(MOTO)
            SAKIOBJ = OBJ_SET(SAKI)

            EQFLG = ""
            COLCNT1 = -1
            ' When no key was found in SAKI, COLCNT2 stays -1, the inner loop never runs, EQFLG
            ' stays "" and the result is -1.
            For IX = 0 To SAKIOBJ.GetLength(0) - 1
                EQFLG = ""
                For IY = 0 To COLCNT2
                    'キー項目のすべての項目が合致しない場合（複合キーの場合）
                    If SAKIOBJ(IX, SAKICol(IY)) <> MOTOOBJ(MOTO_POS, MOTOCol(IY)) Then
                        EQFLG = ""
                        Exit For
                    End If
                    EQFLG = "1"
                    COLCNT1 = IX
                Next
                If EQFLG = "1" Then
                    Exit For
                End If
            Next

            ' COLCNT1 is reused here to hold the matched SAKI row index.
            If EQFLG = "1" Then
                HYOU_SEARCH_FPD = COLCNT1
            End If

            Exit Function

        Catch ex As Exception
            Throw New Exception("HYOU_SEARCH_FPD " & ex.Message, ex)
        End Try


    End Function

    '見出しファイル、表検索
    Public Function HYOU_SEARCH_FPD2(ByVal MOTO As String, ByVal MOTO_POS As Integer, ByVal SAKI As String, ByVal KEY_ITEM() As String) As Integer

        ' Same search as HYOU_SEARCH_FPD, except that the 区分 key of the source row is reduced to a
        ' one-digit number before the comparison.
        Dim IX As Integer = 0                        'INDEX
        Dim IY As Integer = 0

        Dim MOTOOBJ As Object = New Object
        Dim SAKIOBJ As Object = New Object

        Dim MOTOCol() As Integer = Nothing
        Dim SAKICol() As Integer = Nothing

        Dim KEY_ITEMS() As String = Nothing         'KEY_ITEM()と同内容

        Dim COLCNT1 As Integer = -1                  'mot,sakiの項目数
        Dim COLCNT2 As Integer = -1                  'mot,sakiの項目数
        Dim EQFLG As String                         'mot,sakiの項目比較フラグ

        Dim MOTO_DATA As String = ""                '表の件数

        ' When the MOTO layout has a 区分 column among the keys, this becomes that column's position
        ' in the MOTO layout. Otherwise it stays 4. Below it is compared with the key-pair counter
        ' IY.
        Dim KIND As Integer = 4                     '区分の場所固定

        HYOU_SEARCH_FPD2 = -1

        Try


            ReDim MOTOCol(0)
            ReDim SAKICol(0)

            For IX = 0 To FDWFLD.GetLength(0) - 1
                If FDWFLD(IX, 0) = MOTO Then

                    MOTO_DATA = FDWFLD(IX, 1)
                    If MOTO = "SRTWK" Then
                        MOTO_DATA = MOTO_DATA.Replace("NENDO", "NENDO1")
                        MOTO_DATA = MOTO_DATA.Replace("年度", "NENDO")
                        MOTO_DATA = MOTO_DATA.Replace("TUKI", "TUKI1")
                        MOTO_DATA = MOTO_DATA.Replace("年月", "TUKI")
                        ' String.Replace works on substrings, so every column name containing KIND
                        ' is rewritten, not only a column named exactly KIND.
                        MOTO_DATA = MOTO_DATA.Replace("KIND", "区分")
                    End If

                    KEY_ITEMS = MOTO_DATA.Split(",")

                    For IW = 0 To KEY_ITEM.Length - 1
                        For IY = 0 To KEY_ITEMS.Length - 1
                            If KEY_ITEMS(IY) = KEY_ITEM(IW) Then        'キー項目合致
                                COLCNT1 = COLCNT1 + 1
                                ReDim Preserve MOTOCol(COLCNT1)
                                MOTOCol(COLCNT1) = IY
                                If KEY_ITEMS(IY) = "区分" Then
                                    KIND = IY
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next


            For IX = 0 To FDWFLD.GetLength(0) - 1
                If FDWFLD(IX, 0) = SAKI Then

                    KEY_ITEMS = FDWFLD(IX, 1).split(",")

                    For IW = 0 To KEY_ITEM.Length - 1
                        For IY = 0 To KEY_ITEMS.Length - 1
                            If KEY_ITEMS(IY) = KEY_ITEM(IW) Then        'キー項目合致？
                                COLCNT2 = COLCNT2 + 1
                                ReDim Preserve SAKICol(COLCNT2)
                                SAKICol(COLCNT2) = IY
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next

            MOTOOBJ = OBJ_SET(MOTO)
            SAKIOBJ = OBJ_SET(SAKI)

            EQFLG = ""
            COLCNT1 = -1
            For IX = 0 To SAKIOBJ.GetLength(0) - 1
                EQFLG = ""
                For IY = 0 To COLCNT2
                    Dim MOTOC As String = MOTOOBJ(MOTO_POS, MOTOCol(IY))
                    Dim SAKIC As String = SAKIOBJ(IX, SAKICol(IY))
                    '2016.03.01 区分は上付きに数値で１桁格納されているて条件と比較する
                    If IY = KIND Then
                        ' Only the second character is kept. A source value of "X3" becomes "3", a
                        ' non-digit gives "0", and a value shorter than two characters throws.
                        MOTOC = Val(MOTOC.Substring(1, 1)).ToString
                    End If
                    'キー項目のすべての項目が合致しない場合（複合キーの場合）
                    If MOTOC <> SAKIC Then
                        EQFLG = ""
                        Exit For
                    End If
                    EQFLG = "1"
                    COLCNT1 = IX
                Next
                If EQFLG = "1" Then
                    Exit For
                End If
            Next

            If EQFLG = "1" Then
                HYOU_SEARCH_FPD2 = COLCNT1
            End If

            Exit Function

        Catch ex As Exception
            ' The message carries the same "HYOU_SEARCH_FPD " prefix as the first search function.
            Throw New Exception("HYOU_SEARCH_FPD " & ex.Message, ex)
        End Try


    End Function


End Class
End Namespace
