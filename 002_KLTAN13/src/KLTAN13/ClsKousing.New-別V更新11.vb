Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' メニューから：New ClsKousing → Open → 更新メソッド → Close（自分の接続）
    ''' </summary>
    Public Sub New()
        cm = New ClsCommon
        ' A fresh OdbcDbIf is created here, so this object owns its connection. Open must run
        ' before any update method, and Close disconnects and disposes it.
        db = New OdbcDbIf
    End Sub

    ''' <summary>
    ''' 入力画面から：画面のトランザクション中の接続をそのまま使います（コミットは画面側）
    ''' </summary>
    Public Sub New(ByVal pDb As OdbcDbIf)
        cm = New ClsCommon
        ' The caller's db is shared, so every update here runs on the caller's connection. Calling
        ' Close on this path would disconnect and dispose that shared object.
        db = pDb
    End Sub

    ''' <summary>
    ''' データベースOPEN
    ''' </summary>
    Public Function Open() As Boolean
        Open = False
        Try
            ' Connects by the name "kokuho". Any failure is rethrown with "Open " prefixed, so a
            ' False result never actually reaches the caller.
            db.Connect("kokuho")
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' データベースCLOSE
    ''' </summary>
    Public Function Close() As Boolean
        Close = False
        Try
            ' Disconnect runs before Dispose. An exception from either is rethrown with "Close "
            ' prefixed.
            db.Disconnect()
            db.Dispose()
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 項目値参照（ClsKousin.Refer をこのオブジェクトの接続＝同じトランザクションで）
    ''' </summary>
    Private Function Refer(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As String
        ' A new ClsKousin is built around this object's db on each call, so the lookup runs on the
        ' same connection as the updates here.
        Return New ClsKousin(db).Refer(pTable, pItem, pCond, pDsn)
    End Function

    ''' <summary>
    ''' 項目値参照（数値・ClsKousin.Refer2 をこのオブジェクトの接続で）
    ''' </summary>
    Private Function Refer2(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Works the same as Refer but returns the value as a Decimal.
        Return New ClsKousin(db).Refer2(pTable, pItem, pCond, pDsn)
    End Function

#Region "Ｃ表（１）"
    ''' <summary>
    ''' 総計(区分0)の行へ一般(区分1)の備考欄(CC_020～CC_090)を写します（F_01COPY と同じ）
    ''' </summary>
    Public Function C_01COPY() As Boolean
        Try
            Dim sql As String = "UPDATE CC_01 SET "
            ' i = 2..9 builds eight SET items, CC_020 to CC_090. Each is a correlated subquery
            ' that reads the 区分 1 row with the same TCD, HCD, TUKI and DIV, and COALESCE writes ''
            ' when no such row exists.
            For i As Integer = 2 To 9
                Dim c As String = "CC_0" & i & "0"
                sql &= If(i = 2, "", ",") & c & " = COALESCE((SELECT t1." & c & " FROM CC_01 AS t1" &
                       " WHERE t1.TCD = CC_01.TCD AND t1.HCD = CC_01.HCD AND t1.TUKI = CC_01.TUKI" &
                       " AND t1.DIV = CC_01.DIV AND t1.区分 = 1), '')"
            Next
            ' Only the current month's 区分 0 rows for the selected prefecture and insurer change.
            ' ExecuteSql5 fills the three ? in the order of the array.
            sql &= " WHERE TCD = ? AND HCD = ? AND TUKI = ? AND 区分 = 0"
            db.ExecuteSql5(sql, New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ})
            Return True
        Catch ex As Exception
            Throw New Exception("C_01COPY " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Ｃ表集計１：CC_01W を空にして当月・事業所区分の集計行(区分0、数値は 0)を作ります
    ''' </summary>
    Public Function C_01集1(ByVal gdiv As Integer) As Boolean
        Try
            ' The prefix "CC_" picks the CC_nnn columns, and the work table emptied is CC_01W.
            Return 集1("CC_01", "CC_", gdiv)
        Catch ex As Exception
            Throw New Exception("C_01集1 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Ｃ表集計３：C_01集2 で CC_01W に積み上げた区分1～4の合計を CC_01 の総計(区分0)の行へ書きます
    ''' </summary>
    Public Function C_01集3(ByVal gdiv As Integer) As Boolean
        Try
            Return 集3("CC_01", "CC_", gdiv)
        Catch ex As Exception
            Throw New Exception("C_01集3 " & ex.Message, ex)
        End Try
    End Function
#End Region

#Region "Ｆ表"
    ''' <summary>
    ''' ＦＣ１表　集計３：F_01集2 で FC_01W に積み上げた区分1～3の合計を FC_01 の総計(区分0)の行へ書きます
    ''' </summary>
    Public Function F_01集3(ByVal gdiv As Integer) As Boolean
        Try
            ' Table and column prefix differ here: FC_01 uses the "FC1_" columns.
            Return 集3("FC_01", "FC1_", gdiv)
        Catch ex As Exception
            Throw New Exception("F_01集3 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' ＦＣ２表　更新：F_01更新2 と同じ計算を FC_02 の当月・区分の各行に行います
    ''' </summary>
    Public Function F_02更新2(gikbn1 As Integer) As Boolean
        Try
            ' gikbn1 chooses which 区分 rows of FC_02 are recalculated.
            Return 更新2("FC_02", "FC2_", gikbn1)
        Catch ex As Exception
            Throw New Exception("F_02更新2 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' ＦＣ２表　集計３：F_02集2 で FC_02W に積み上げた区分1～4の合計を FC_02 の総計(区分0)の行へ書きます
    ''' </summary>
    Public Function F_02集3(gdiv As Integer) As Boolean
        Try
            Return 集3("FC_02", "FC2_", gdiv)
        Catch ex As Exception
            Throw New Exception("F_02集3 " & ex.Message, ex)
        End Try
    End Function
#End Region

#Region "Ｃ表・Ｆ表 共通"
    ''' <summary>
    ''' 数値の欄：各行の x1～x9（x0 は備考）と合計行 101～109。pPre は "CC_"、"FC1_"、"FC2_"
    ''' </summary>
    Private Shared Function 集計項目(ByVal pPre As String) As List(Of String)
        Dim ret As New List(Of String)
        ' i runs from 11 to 109 and skips multiples of 10, giving 11–19, 21–29 … 91–99 and
        ' 101–109, which is 90 columns. With "CC_" the first is CC_011 and the last is CC_109.
        For i As Integer = 11 To 109
            If i Mod 10 <> 0 Then ret.Add(pPre & i.ToString("000"))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 集計１（F_01集1・F_02集1 と同じ）：ワークを空にし、当月の集計行を 1 行作ります
    ''' </summary>
    Private Function 集1(ByVal pTable As String, ByVal pPre As String, ByVal gdiv As Integer) As Boolean
        ' The work table is emptied first, so it holds only the one row inserted below. 集2 and 集3
        ' later match that row by its key.
        db.ExecuteSql("delete from " & pTable & "W;")

        ' 年度は 6 月～翌年 5 月（TMENU と同じ）
        Dim w_年度 As New Date(If(gﾈﾝｹﾞﾂ.Month > 5, gﾈﾝｹﾞﾂ.Year, gﾈﾝｹﾞﾂ.Year - 1), 1, 1)
        ' 年度 example: gﾈﾝｹﾞﾂ 2019-05 gives 年度 2018-01-01, while 2019-06 gives 2019-01-01.
        Dim cols As New List(Of String) From {"NENDO", "TUKI", "TCD", "HCD", "DIV", "区分", "CHKKEY", "帳票区分"}
        ' CHKKEY is the 年度 year, then yyyyMM, then TCD as two digits, HCD as three digits and
        ' "00". For example, 年度 2018, month 2019-05, TCD 13 and HCD 5 give "20182019051300500".
        Dim vals As New List(Of Object) From {w_年度, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, 0,
            w_年度.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000") & "00", 1}
        ' All 90 numeric columns start at 0. If 集2 finds no detail rows, 集3 therefore copies zeros
        ' into the 区分 0 row.
        For Each c As String In 集計項目(pPre)
            cols.Add(c) : vals.Add(0D)
        Next
        For i As Integer = 2 To 9
            ' pPre & "0" & i & "0" yields the memo columns, such as CC_020 to CC_090, each set to
            ' "".
            cols.Add(pPre & "0" & i & "0") : vals.Add("")      '備考
        Next
        cols.Add("SEL") : vals.Add(0)
        cols.Add("CDATE") : vals.Add(Today)

        ' There is one ? per column, so cols and vals must stay the same length and in the same
        ' order.
        Dim sql As String = "insert into " & pTable & "W(" & String.Join(",", cols) & ") values(" &
                            String.Join(",", Enumerable.Repeat("?", cols.Count)) & ");"
        db.ExecuteSql5(sql, vals.ToArray())
        Return True
    End Function

    ''' <summary>
    ''' 集計３：ワークの合計をキー(NENDO,TUKI,TCD,HCD,DIV)の同じ総計(区分0)の行へ写します。
    ''' 備考欄(x0)は写しません（総計行の備考は COPY が一般から写します）
    ''' </summary>
    Private Function 集3(ByVal pTable As String, ByVal pPre As String, ByVal gdiv As Integer) As Boolean
        Dim sets As New List(Of String)
        For Each c As String In 集計項目(pPre)
            sets.Add(c & " = w." & c)
        Next
        Dim sql As String = "UPDATE " & pTable & " SET " & String.Join(",", sets) &
            " FROM " & pTable & "W AS w" &
            " WHERE " & pTable & ".NENDO = w.NENDO AND " & pTable & ".TUKI = w.TUKI" &
            " AND " & pTable & ".TCD = w.TCD AND " & pTable & ".HCD = w.HCD AND " & pTable & ".DIV = w.DIV" &
            " AND " & pTable & ".区分 = 0 AND w.TCD = ? AND w.HCD = ? AND w.TUKI = ? AND w.DIV = ?"
        ' The four parameters bind in order to w.TCD, w.HCD, w.TUKI and w.DIV. NENDO is matched
        ' only through the join.
        db.ExecuteSql5(sql, New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gdiv})
        Return True
    End Function

    ''' <summary>
    ''' 更新２（C_01更新2・F_01更新2 と同じ計算）：各欄の x3～x9 を四捨五入、x7 は 0、
    ''' x14 は DIV 6 以下なら x18 + x19、それ以外は x13 - x18、101～109 は各行の合計
    ''' </summary>
    Private Function 更新2(ByVal pTable As String, ByVal pPre As String, ByVal gikbn1 As Integer) As Boolean
        ' Every row of the given 区分 for the current prefecture, insurer and month is recomputed in
        ' memory and written back by its PKSEQ.
        Dim dt As DataTable = db.ExecuteSql("select * from " & pTable & " where TCD = ? and HCD = ? and TUKI = ? and 区分 = ?",
                                            New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1})
        For Each r As DataRow In dt.Rows
            ' v is indexed by column number, so v(23) holds pPre & "023". Slots 0–10 and the
            ' multiples of 10 stay 0.
            Dim v(109) As Decimal
            For n As Integer = 11 To 99
                Dim x As Integer = n Mod 10
                If x = 0 Then Continue For
                ' Positions 1 and 2 are copied unchanged, and position 7 becomes 0. Positions 3–6,
                ' 8 and 9 pass through cm.Round(value, 0, 1).
                v(n) = If(x <= 2, CDec(r(pPre & n.ToString("000"))),
                       If(x = 7, 0D, cm.Round(r(pPre & n.ToString("000")), 0, 1)))
            Next
            ' Only column 014 is recalculated, and it uses the already rounded v(18) and v(19).
            ' For example, DIV 3 with v(18) = 40 and v(19) = 25 gives 65, while DIV 8 with v(13) =
            ' 100 and v(18) = 40 gives 60.
            v(14) = cm.Round(If(CDec(r("DIV")) <= 6, v(18) + v(19), v(13) - v(18)), 0, 1)
            ' Totals sum the nine rows per position, for example v(103) = v(13) + v(23) + … +
            ' v(93). Only positions 3–9 are rounded afterwards.
            For x As Integer = 1 To 9
                For b As Integer = 1 To 9
                    v(100 + x) += v(b * 10 + x)
                Next
                If x >= 3 Then v(100 + x) = cm.Round(v(100 + x), 0, 1)
            Next

            Dim sets As New List(Of String), vals As New List(Of Object)
            For n As Integer = 13 To 109
                ' This selects 13–19, 23–29 … 93–99 and 101–109. Columns 101 and 102 pass only
                ' through the second test, and positions 1 and 2 of rows 1–9 are not written back.
                If n Mod 10 >= 3 Or (n > 100 And n Mod 10 <> 0) Then
                    sets.Add(pPre & n.ToString("000") & " = ?") : vals.Add(v(n))
                End If
            Next
            ' PKSEQ goes last to match the final ? in the WHERE clause.
            vals.Add(r("PKSEQ"))
            db.ExecuteSql5("UPDATE " & pTable & " SET " & String.Join(",", sets) & " where PKSEQ = ?;", vals.ToArray())
        Next
        Return True
    End Function
#End Region

#Region "別表Ｖ"
    ''' <summary>
    ''' 別V更新1-1（2018/07 より前の別表Ｖ：当期減少額 V_61A～V_65A の欄の無い様式）
    ''' 別V更新21 と同じ規則で欄を 0 にし、V_91A～V_96A を残った額から積み上げ直します
    ''' </summary>
    Public Function 別V更新11(ByVal gikbn1 As Integer) As Boolean
        ' 欄の組：先頭の欄は前期(5月・前年度)、残りは当期(5月・同年度)で 0、4月・同年度はすべて 0。
        ' 組の n 番目の欄は V_91A～V_96A の n 番目へ積み上がります（Nothing の位置は無し）
        Dim 組 As String()() = {
            New String() {"V_1", "V_3", "V_4", "V_5", "V_111", "V_6"},
            New String() {"V_12", "V_14", "V_15", "V_16", "V_113", "V_17"},
            New String() {"V_23", "V_25", "V_26", "V_27", "V_115", "V_28"},
            New String() {"V_34", "V_36", "V_37", "V_38", "V_117", "V_39"},
            New String() {"V_45", "V_47", "V_48", "V_49", "V_119", "V_50"},
            New String() {"V_300", "V_301", "V_302", "V_303", "V_304", "V_305"},
            New String() {"V_56", "V_58", "V_59", "V_60", "V_121", "V_61"},
            New String() {"V_67", "V_69", "V_70", "V_71", "V_123", "V_72"},
            New String() {"V_51A", "V_52A", "V_53A", "V_54A", Nothing, "V_55A"},
            New String() {"V_56A", "V_57A", "V_58A", "V_59A", Nothing, "V_60A"},
            New String() {"V_89", "V_91", "V_92", "V_93", "V_127", "V_94"}}
        ' 区分による 0：1 = 区分 0 以外、2 = 区分 2・3・5
        Dim 区分条件() As Integer = {1, 0, 0, 0, 0, 0, 2, 2, 1, 1, 0}

        Try
            ' Unlike 更新2, this query also filters on NENDO = gﾈﾝﾄﾞ.
            Dim dt As DataTable = db.ExecuteSql("select * from 別表V where TCD = ? and HCD = ? and TUKI = ? and NENDO = ? and 区分 = ?",
                                                New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gikbn1})
            For Each r As DataRow In dt.Rows
                Dim tuki As Date = r("TUKI")
                Dim nendo As Date = r("NENDO")
                ' Examples: TUKI 2019-05 with NENDO 2018 clears only the first column of each
                ' group. TUKI 2018-05 with NENDO 2018 clears columns 2–6, and TUKI 2018-04 with
                ' NENDO 2018 clears everything.
                Dim flg_zenki As Boolean = tuki.Month = 5 And nendo.Year < tuki.Year   '５月で年度より後 前期
                Dim zen As Boolean = tuki.Month = 4 And nendo.Year < tuki.Year         '４月で年度より後 前期
                Dim flg_toki As Boolean = tuki.Month = 5 And nendo.Year = tuki.Year    '５月で年度と同じ 当期
                Dim flg1 As Boolean = tuki.Month = 4 And nendo.Year = tuki.Year        '４月で年度と同じ

                Dim sets As New List(Of String), vals As New List(Of Object)
                ' 合計(k) collects the kept value of the k-th column across all groups, and these
                ' sums become V_91A to V_96A.
                Dim 合計(5) As Decimal
                For g As Integer = 0 To 組.Length - 1
                    For k As Integer = 0 To 5
                        Dim c As String = 組(g)(k)
                        If c Is Nothing Then Continue For
                        ' A column is zeroed when flg1 holds, when the period flag for its
                        ' position holds, or when the group's 区分条件 matches gikbn1. For example,
                        ' the V_56 group has condition 2, so with gikbn1 = 3 all its columns
                        ' become 0.
                        Dim zero As Boolean = flg1 Or If(k = 0, flg_zenki, flg_toki) Or
                            (区分条件(g) = 1 And gikbn1 <> 0) Or
                            (区分条件(g) = 2 And (gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5))
                        ' Zeroed columns enter 合計 as 0, so each V_9nA equals the sum of what stays
                        ' stored. A NULL column makes CDec throw, which ends the run through the
                        ' Catch.
                        Dim v As Decimal = If(zero, 0D, CDec(r(c)))
                        sets.Add(c & " = ?") : vals.Add(v)
                        合計(k) += v
                    Next
                Next
                ' These eight columns are set to 0 on every row, whatever the flags are.
                For Each c As String In New String() {"V_111A", "V_112A", "V_113A", "V_114A", "V_115A", "V_116A", "V_117A", "V_100A"}
                    sets.Add(c & " = ?") : vals.Add(0D)
                Next
                For k As Integer = 0 To 5
                    ' k = 0..5 gives V_91A to V_96A. The Nothing slots of the V_51A and V_56A
                    ' groups add nothing to V_95A.
                    sets.Add("V_9" & (k + 1) & "A = ?") : vals.Add(合計(k))
                Next
                For Each c As String In New String() {"V_97A", "V_98A"}
                    ' V_97A and V_98A are zeroed for April and May rows whose NENDO year is before
                    ' the TUKI year, and kept otherwise.
                    sets.Add(c & " = ?") : vals.Add(If(zen Or flg_zenki, 0D, CDec(r(c))))
                Next
                vals.Add(r("PKSEQ"))
                ' There is one UPDATE per row, keyed by PKSEQ. Rows already updated stay changed
                ' if a later row fails.
                db.ExecuteSql5("UPDATE 別表V SET " & String.Join(",", sets) & " where PKSEQ = ?;", vals.ToArray())
            Next
            Return True
        Catch ex As Exception
            Throw New Exception("別V更新11 " & ex.Message, ex)
        End Try
    End Function
#End Region

End Class
End Namespace
