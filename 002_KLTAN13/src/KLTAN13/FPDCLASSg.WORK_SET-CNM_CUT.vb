Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 作業テーブルの見出し設定（FDWFLD(n, 0) = 作業テーブル名、FDWFLD(n, 1) = 列名をカンマ区切りで、位置が配列の列番号）
    ''' DSPFLG は 0～20 行目から SRTWK・SRTWKDSP を探し、HYOU_SEARCH_FPD(2) はキー列名で位置を引き、
    ''' DG?SI* は GETU*S の各列をこの列名で GETU* 表へ書く。
    ''' </summary>
    Public Function WORK_SET() As Boolean
        ' Ends with a comma so the value columns join straight after CHKKEY, and the six key names
        ' hold positions 0 to 5 of every table that uses it.
        Dim KEY As String = "NENDO,TUKI,TCD,HCD,DIV,CHKKEY,"
        ' Starts with a comma so it can be appended after a value list; in most tables SEL, CDATE
        ' and FDATE take the last three positions.
        Dim SEL As String = ",SEL,CDATE,FDATE"

        '読込ファイル(SRTWK: 1レコード256桁を項目毎に、29=年度 30=年月)と表示・選択(SRTWKDSP)
        FDWFLD(0, 0) = "SRTWK"
        ' Positions work out as 13 fixed names (0 to 12), D01 to D15 (13 to 27), an unnamed 28,
        ' then 年度 at 29 and 年月 at 30, matching the columns DIWKTXT and SRTWKYM fill.
        FDWFLD(0, 1) = "NENDO,TUKI,TCD,HCD,KIND,YOUSIKI,YMKIND,SAKUSEI,CHOUSA,DIV,BLANK1,BLANK2,BLANK3," &
                       列展開("D01-D15") & ",,年度,年月"
        FDWFLD(1, 0) = "SRTWKDSP"
        ' Positions 0 to 9 match what DIWKTXT writes into SRTWKDSP: SELECT at 7 holds the 読込Ｆ
        ' value, 年度 and 年月 at 8 and 9.
        FDWFLD(1, 1) = "NENDO,TUKI,TCD,HCD,KIND,YMKIND,DIV,SELECT,年度,年月"

        '月報各表（値の列は DG?IS* が埋める順、SEL・CDATE・FDATE は各表の作成関数の位置）
        FDWFLD(2, 0) = "GETUAS"
        FDWFLD(2, 1) = KEY & 列展開("G0A005-G0A008,G0A013-G0A020,G0A025-G0A028,G0A033-G0A058,G0A061-G0A064,G0A069,G0A085-G0A102," &
                                    "G0A110-G0A113,G0A120-G0A132,G0A147-G0A153,G0A170-G0A172,G0A174,G0A176,G0A178-G0A183") & SEL
        FDWFLD(3, 0) = "GETUBS2"
        ' Here SEL, CDATE and FDATE sit in the middle, with more value columns after them, so
        ' positions after the dates are not at the end.
        FDWFLD(3, 1) = KEY & 列展開("G0B220-G0B226,G0B228-G0B229,G0B231-G0B244,G0B246-G0B260,G0B278-G0B288") & SEL & "," &
                       列展開("G0B293-G0B323,G0B325,G0B328-G0B334,G0B473-G0B475")
        FDWFLD(4, 0) = "GETUCS"
        ' The run of commas adds unnamed positions so SEL and its dates keep their places after
        ' the value columns.
        FDWFLD(4, 1) = KEY & 列展開("G0C001-G0C064,G0C066,G0C068-G0C069,G0C071,G0C073-G0C177,G0C181-G0C186,G0C348-G0C371") & ",,,,,,,,," & SEL
        FDWFLD(5, 0) = "GETUCS2"
        FDWFLD(5, 1) = KEY & 列展開("G0C180,G0C187-G0C239,G0C372-G0C395,G0C438-G0C461,G0C581-G0C586") & SEL
        FDWFLD(6, 0) = "GETUCS3"
        FDWFLD(6, 1) = KEY & 列展開("G0C240-G0C293,G0C396-G0C419,G0C462-G0C485,G0C587-G0C592") & SEL
        FDWFLD(7, 0) = "GETUCS4"
        FDWFLD(7, 1) = KEY & 列展開("G0C294-G0C347,G0C420-G0C437,G0C486-G0C509,G0C593-G0C596") & SEL
        FDWFLD(8, 0) = "GETUFS"
        ' Eight-digit names such as G0F37801 are written out literally, because 列展開 only expands
        ' items containing a dash.
        FDWFLD(8, 1) = KEY & 列展開("G0F001-G0F103,G0F108-G0F209,G0F211-G0F216") &
                       ",G0F37801,G0F37802,G0F37803,G0F38101,G0F38102,G0F38103,G0F38401,G0F38402,G0F38403," & 列展開("G0F387-G0F392") &
                       ",G0F39301,G0F39302,G0F39303,G0F39601,G0F39602,G0F39603,G0F39901,G0F39902,G0F39903,,,,,,,,," & SEL
        FDWFLD(9, 0) = "GETUFS2"
        FDWFLD(9, 1) = KEY & 列展開("G0F210,G0F217-G0F269,G0F402-G0F425,G0F468-G0F491") & SEL
        FDWFLD(10, 0) = "GETUFS3"
        FDWFLD(10, 1) = KEY & 列展開("G0F270-G0F323,G0F426-G0F449,G0F492-G0F515") & SEL
        FDWFLD(11, 0) = "GETUFS4"
        FDWFLD(11, 1) = KEY & 列展開("G0F324-G0F377,G0F450-G0F467,G0F516-G0F539,G0F566-G0F569") & SEL
        FDWFLD(12, 0) = "GETUFS5"
        FDWFLD(12, 1) = KEY & 列展開("G0F540-G0F565,G0F570-G0F571") & SEL

        '書込み関数が自分の列を持つ表（検索キーのみ）
        FDWFLD(13, 0) = "GETUBS" : FDWFLD(13, 1) = KEY
        ' Only the key names are listed; the value columns of these tables are left to their own
        ' writing functions.
        FDWFLD(14, 0) = "GETUCS5" : FDWFLD(14, 1) = KEY
        FDWFLD(15, 0) = "GETUES" : FDWFLD(15, 1) = KEY
        FDWFLD(16, 0) = "入所老人S" : FDWFLD(16, 1) = KEY
        ' The 別表 tables put 区分 at position 5, so CHKKEY moves to 6, unlike KEY.
        FDWFLD(17, 0) = "別表VS" : FDWFLD(17, 1) = "NENDO,TUKI,TCD,HCD,DIV,区分,CHKKEY"
        FDWFLD(18, 0) = "別表NS" : FDWFLD(18, 1) = "NENDO,TUKI,TCD,HCD,DIV,区分,CHKKEY"
        FDWFLD(19, 0) = "別表US" : FDWFLD(19, 1) = "NENDO,TUKI,TCD,HCD,DIV,区分,CHKKEY"

        ' No step can fail, so the result is always True.
        Return True
    End Function

    ''' <summary>
    ''' "G0A005-G0A008,SEL" を "G0A005,G0A006,G0A007,G0A008,SEL" に展開する（範囲は同じ接頭語と桁数の連番）
    ''' </summary>
    Private Function 列展開(ByVal pText As String) As String
        Dim 列 As New List(Of String)
        For Each w As String In pText.Split(","c)
            Dim p() As String = w.Split("-"c)
            If p.Length = 2 Then
                ' Counts trailing digits: "G0A005" trims to "G0A", giving 3 digits and prefix
                ' "G0A".
                Dim 桁 As Integer = p(0).Length - p(0).TrimEnd("0123456789".ToCharArray()).Length
                Dim 頭 As String = p(0).Substring(0, p(0).Length - 桁)
                ' Both ends are cut at the same prefix length, so "G0A005-G0A008" yields 5 to 8,
                ' each padded to "000": G0A005, G0A006, G0A007, G0A008.
                For n As Integer = CInt(p(0).Substring(頭.Length)) To CInt(p(1).Substring(頭.Length))
                    列.Add(頭 & n.ToString(New String("0"c, 桁)))
                Next
            Else
                列.Add(w)
            End If
        Next
        ' Empty items from doubled commas are kept, so unnamed positions survive the join.
        Return String.Join(",", 列)
    End Function

    ''' <summary>
    ''' 月報データファイル（1レコード256桁、Shift_JIS）を読み、データ区分が gKBN のレコードを SRTWK に、
    ''' 年度・年月・都道府県・保険者・データ区分の組合せ毎に1行を SRTWKDSP に作る（SEL はﾈｯﾄﾜｰｸＦの読込Ｆ、無ければ1）
    ''' </summary>
    Public Function DIWKTXT(ByVal gFILE As String, ByVal gKBN As String) As Boolean
        Try
            Dim aryDATA() As String = Nothing
            Dim strBUF(32) As String
            Dim strLINE As String = ""
            Dim SCNT As Integer = 0

            ' テキストを読み込む(配列形式読み込み)
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            Dim sr As New System.IO.StreamReader(gFILE, enc)
            Dim strALL As String = sr.ReadToEnd()
            sr.Close()

            '固定レングス txtファイルレングス
            inBufCnt2 = 32
            ' inBufCnt1 and inBufCnt2 are class fields; other methods such as DNAIS13 loop up to
            ' inBufCnt1 over SRTWK.
            aryDATA = Split(strALL, vbCrLf)
            inBufCnt1 = UBound(aryDATA)
            ' SRTWK gets inBufCnt1+1 rows and 33 columns (0 to 32).
            ReDim SRTWK(inBufCnt1, inBufCnt2)

            ' The loop stops before the last split element, so that element is never parsed.
            For i As Integer = 0 To inBufCnt1 - 1
                strLINE = aryDATA(i)

                ' Offsets run to 61+14×13+13 = 256; a shorter line makes Substring throw, and the
                ' Catch rethrows it with the method name.
                strBUF(0) = strLINE.Substring(0, 2)         '年度(和暦)
                strBUF(1) = strLINE.Substring(2, 4)         '年月(和暦)
                strBUF(2) = strLINE.Substring(6, 2)         '都道府県番号
                strBUF(3) = strLINE.Substring(8, 3)         '保険者番号
                strBUF(4) = strLINE.Substring(11, 2)        '報告区分
                strBUF(5) = strLINE.Substring(13, 2)        '報告様式
                strBUF(6) = strLINE.Substring(15, 1)        'データ区分
                strBUF(7) = strLINE.Substring(16, 6)        '処理年月日
                strBUF(8) = strLINE.Substring(22, 4)        '調査年月
                strBUF(9) = strLINE.Substring(26, 1)        'DIV
                strBUF(10) = strLINE.Substring(27, 13)
                strBUF(11) = strLINE.Substring(40, 13)
                strBUF(12) = strLINE.Substring(53, 8)
                For n As Integer = 0 To 14                  '金額・件数 13桁×15
                    ' Val drops leading zeros before the value is stored as a string, so
                    ' "0000000001234" becomes "1234" and a blank field becomes "0".
                    strBUF(13 + n) = Val(strLINE.Substring(61 + n * 13, 13))
                Next

                'ページ区分
                If gKBN = strBUF(6) Then
                    ' Only columns 0 to 27 are copied; 29 and 30 are filled later by SRTWKYM.
                    For n As Integer = 0 To 27
                        If n >= 10 And n <= 12 And strBUF(n).Trim = "" Then strBUF(n) = "0"
                        ' DCNT is not reset here, so matching rows are written from whatever value
                        ' it already holds.
                        SRTWK(DCNT, n) = strBUF(n)
                    Next
                    DCNT = DCNT + 1
                End If
            Next i

            '年度・年月(29,30)
            SRTWKYM()

            ReDim SRTWKDSP(inBufCnt1, 10)
            For j As Integer = 0 To inBufCnt1
                ' Nothing compares equal to "" in VB, so unfilled rows are skipped.
                If SRTWK(j, 0) <> "" Then

                    '旧保険者番号の読替え
                    Dim dtHCD As DataTable = db.ExecuteSql("SELECT HCD FROM 保険者マスタ WHERE OLDHCD = ? AND OLDHCD <> 0", New Object() {CLng(Val(SRTWK(j, 3)))})
                    If dtHCD.Rows.Count > 0 AndAlso Not IsDBNull(dtHCD.Rows(0)("HCD")) Then
                        SRTWK(j, 3) = Integer.Parse(dtHCD.Rows(0)("HCD")).ToString("000")
                    End If

                    Dim intF As Integer = 0
                    ' Searches the filled SRTWKDSP rows up to the first empty one; a match on
                    ' year, month, prefecture, insurer and data kind (SRTWKDSP column 5 holds
                    ' SRTWK column 6) stops a second row from being added.
                    For gCNT As Integer = 0 To UBound(SRTWKDSP)
                        If SRTWKDSP(gCNT, 0) = "" Then Exit For
                        If SRTWKDSP(gCNT, 0) = SRTWK(j, 0) And SRTWKDSP(gCNT, 1) = SRTWK(j, 1) And SRTWKDSP(gCNT, 2) = SRTWK(j, 2) And SRTWKDSP(gCNT, 3) = SRTWK(j, 3) And SRTWKDSP(gCNT, 5) = SRTWK(j, 6) Then
                            intF = 1
                            Exit For
                        End If
                    Next

                    If intF = 0 Then
                        ' TUKI is compared with column 30, the "yyyy/MM/01" string made by
                        ' SRTWKYM, so SRTWKYM must run first.
                        Dim dtNET As DataTable = db.ExecuteSql("SELECT 読込Ｆ FROM ﾈｯﾄﾜｰｸＦ WHERE TCD = ? AND HCD = ? AND TUKI = ? AND DIV = 'G'",
                                                               New Object() {CInt(Val(SRTWK(j, 2))), CInt(Val(SRTWK(j, 3))), SRTWK(j, 30)})
                        SRTWKDSP(SCNT, 0) = SRTWK(j, 0)
                        SRTWKDSP(SCNT, 1) = SRTWK(j, 1)
                        SRTWKDSP(SCNT, 2) = SRTWK(j, 2)
                        SRTWKDSP(SCNT, 3) = SRTWK(j, 3)
                        SRTWKDSP(SCNT, 4) = " "
                        SRTWKDSP(SCNT, 5) = SRTWK(j, 6)
                        SRTWKDSP(SCNT, 6) = SRTWK(j, 9)
                        ' No matching row gives "1"; a row with a null 読込Ｆ gives "0", because the
                        ' empty text passes through Val.
                        SRTWKDSP(SCNT, 7) = If(dtNET.Rows.Count > 0, Val(dtNET.Rows(0)(0).ToString).ToString, "1")
                        SRTWKDSP(SCNT, 8) = SRTWK(j, 29)
                        SRTWKDSP(SCNT, 9) = SRTWK(j, 30)
                        SCNT = SCNT + 1
                    End If
                End If
            Next j

        Catch ex As System.Exception
            Throw New System.Exception("DIWKTXT " & ex.Message, ex)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' SRTWK の和暦の年度(0)・年月(1)を西暦の年度(29 "yyyy/01/01")・年月(30 "yyyy/MM/01")にする
    ''' </summary>
    Public Function SRTWKYM() As Boolean
        ' Returns False only when SRTWK is Nothing; otherwise it returns True or throws.
        SRTWKYM = False
        Try
            If SRTWK Is Nothing Then Exit Function
            For cnt As Integer = 0 To SRTWK.GetLength(0) - 1
                If SRTWK(cnt, 0) <> "" Then
                    SRTWK(cnt, 29) = 年度西暦(SRTWK(cnt, 0))
                    SRTWK(cnt, 30) = 年月西暦(SRTWK(cnt, 1))
                End If
            Next
            SRTWKYM = True
        Catch ex As Exception
            Throw New Exception("SRTWKYM " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' SRTWKDSP の和暦の年度(0)・年月(1)を西暦の年度(8)・年月(9)にする
    ''' </summary>
    Public Function SRTDPYM() As Boolean
        SRTDPYM = False
        Try
            If SRTWKDSP Is Nothing Then Exit Function
            For cnt As Integer = 0 To SRTWKDSP.GetLength(0) - 1
                If SRTWKDSP(cnt, 0) <> "" Then
                    SRTWKDSP(cnt, 8) = 年度西暦(SRTWKDSP(cnt, 0))
                    SRTWKDSP(cnt, 9) = 年月西暦(SRTWKDSP(cnt, 1))
                End If
            Next
            SRTDPYM = True
        Catch ex As Exception
            Throw New Exception("SRTDPYM " & ex.Message, ex)
        End Try
    End Function

    '和暦の年(2桁)：20以上は和暦西暦変換変数、それ未満は和暦西暦変数年を足す
    Private Function 年度西暦(ByVal p年 As String) As String
        ' "20" and above are compared as strings, so "05" is below it; the sum is formatted as
        ' four digits, e.g. 2018 gives "2018/01/01".
        Return (CDbl(p年) + Convert.ToDouble(Refer2("WORK変数", If(p年 >= "20", "和暦西暦変換変数", "和暦西暦変数年"), ""))).ToString("0000") & "/01/01"
    End Function

    '和暦の年月(4桁)：2104以上は和暦西暦変数月用、それ未満は和暦西暦変数月を足す
    Private Function 年月西暦(ByVal p年月 As String) As String
        ' The "0000/00" format splits a six-digit sum, so 201804 gives "2018/04", and then "/01"
        ' is appended.
        Return (CLng(p年月) + CLng(Refer2("WORK変数", If(CLng(p年月) >= 2104, "和暦西暦変数月用", "和暦西暦変数月"), ""))).ToString("0000/00") & "/01"
    End Function

    ''' <summary>
    ''' ＣＳＶ１行の文字列から改行(CR・LF)を除く（備考等の改行で行が分かれないように）
    ''' </summary>
    Public Function CNM_CUT(ByVal pLine As String) As String
        If pLine Is Nothing Then Return ""
        ' Removes both characters separately, so CRLF, a lone CR and a lone LF all vanish; "a" CR
        ' LF "b" gives "ab".
        Return pLine.Replace(vbCr, "").Replace(vbLf, "")
    End Function

End Class
End Namespace
