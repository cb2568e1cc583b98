' Builds fixed-width detail records for the Naos code 03 print output from NENA0 rows, one record
' per row within a fiscal-year range for one prefecture and optionally one insurer. Each record is
' appended to the class-level array ary, and its sort or lookup keys go to keys1 through keys5 at
' the same index. The class-level counter DCNT is advanced once per row. Successive calls
' therefore keep appending to the same arrays. Insurer numbers are swapped for the predecessor
' number from 保険者マスタ when one is recorded.
Imports KLTAN13.ModPublic
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.Mvc
Imports Microsoft.AspNet.Identity
Imports System.Data.SqlClient

Imports System.Net.Http
Imports System.Web.Http
Imports KLTAN13.FPDCLASSBASE2
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    'キー項目データ格納用変数群


    '******************************************
    '印刷データ出力 Naosコード 03用データ作成
    '******************************************
    Public Function DNAOS03(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' dr starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before failing.
        Dim dr As OdbcDataReader
        dr = Nothing
        Dim sql As String = ""
        Dim up As String = ""
        Dim wkTUKI As Date
        Dim wkNENDO As Date
        ' Each column is aliased with a tb1_ prefix, and the loop reads the row only through these
        ' aliases.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0A033 as tb1_N0A033"
        sql += ",tb1.N0A034 as tb1_N0A034"
        sql += ",tb1.N0A035 as tb1_N0A035"
        sql += ",tb1.N0A036 as tb1_N0A036"
        sql += ",tb1.N0A037 as tb1_N0A037"
        sql += ",tb1.N0A038 as tb1_N0A038"
        sql += ",tb1.N0A039 as tb1_N0A039"
        sql += ",tb1.N0A040 as tb1_N0A040"
        sql += ",tb1.N0A041 as tb1_N0A041"
        sql += ",tb1.N0A042 as tb1_N0A042"
        sql += ",tb1.N0A043 as tb1_N0A043"
        sql += ",tb1.N0A044 as tb1_N0A044"
        sql += ",tb1.N0A045 as tb1_N0A045"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENA0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture, otherwise only that
        ' one. Year bounds have quotes doubled. TCD and HCD pass through Val, so only their
        ' leading numeric part is inserted, e.g. Val("13x") gives 13. Both branches require a
        ' 保険者マスタ row and N_FPD = 1 in 報告マスタ, and both exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
             "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
      " and  " & _
      "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
             "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
       " and  " & _
      "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' BOL is only set to True after the Try block finishes, so a failure never reaches the
        ' Return.
        Dim BOL As Boolean = False
        Try
            dr = db.ExecuteSql2(sql, -1)
            ' With no matching rows nothing is appended and DCNT is unchanged.
            If dr.HasRows = True Then
                Do While dr.Read
                    wkTUKI = New Date
                    If IsDBNull(dr!tb1_TUKI) = False Then wkTUKI = CDate(dr!tb1_TUKI)
                    ' NENDO is converted without a null check; a null or non-date value throws and
                    ' is rethrown by the Catch.
                    wkNENDO = CDate(dr!tb1_NENDO)

                    '-------------------------------------------------------------
                    '承継保険者の振替
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr!tb1_TCD & " and " & "HCD=" & dr!tb1_HCD)
                    ' A stored OLDHCD of "0" counts as no predecessor.
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    ' wHCD is the predecessor number when present, else the row's HCD. It feeds
                    ' the insurer field of the record and keys4, while the DIV lookup and keys2
                    ' still use the row's own HCD.
                    Dim wHCD As String = IIf(OLDHCD <> "", OLDHCD, dr!tb1_HCD)
                    '------------------------------------------------------------------

                    DCNT = DCNT + 1
                    ' The arrays grow by one slot per row, and DCNT is incremented first, so the
                    ' new record lands in the last slot.
                    ReDim Preserve ary(DCNT)

                    ' All key arrays are resized together so that every index in ary has a
                    ' matching slot in each of them.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Dim iFrom As Integer
                    Dim wDate As Date

                    '明細行データ作成
                    up = ""
                    ' The record starts with two characters taken from index 5 of GetWareki's
                    ' result; a result shorter than 7 characters throws here.
                    up += GetWareki(dr!tb1_NENDO).Substring(5, 2)
                    up += "0000"
                    ' TCD is padded to two digits, e.g. 1 gives "01"; a value above 99 would widen
                    ' the field and shift every later column.
                    iFrom = Integer.Parse(dr!tb1_TCD)
                    up += iFrom.ToString("00").ToString
                    ' The insurer number is padded to three digits, e.g. 7 gives "007";
                    ' Integer.Parse throws if wHCD is not numeric.
                    iFrom = Integer.Parse(wHCD)
                    up += iFrom.ToString("000").ToString
                    up += "A "              '種別
                    up += "03"              'Naosコード
                    up += "2"               '請求年月
                    ' Today's date is written as yyMMdd, so the same data yields different records
                    ' on different days.
                    wDate = Date.Today
                    up += wDate.ToString("yyMMdd").ToString
                    '1回目提出前提のため固定0
                    up += "0000"            '請求 1:1回目送信時の請求 2:2回目（以降)の送信時の請求
                    '種別  総括表は2ケタ右詰例）"　1":決算報告書請求  "　2":概算請求・・
                    '種別  内訳票は2ケタ右詰例）"　1":決算報告書請求  "　2":概算請求・・
                    '合併保険者番号    ３ケタ右詰
                    '（現行厚生保険者番号）    最大 16 ケタ（右詰）

                    up += IIf(dr!tb1_HCD = 0 Or dr!tb1_HCD = 888 Or dr!tb1_HCD = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr!tb1_TCD & " And " & "HCD" & "=" & dr!tb1_HCD) + 0).ToString("0").ToString)

                    ' These blank runs of 13, 13 and 8 characters hold later fields at fixed
                    ' offsets; changing their lengths moves every amount column.
                    up += "             "     '計算機番号(13) ｽﾍﾟｰｽ 
                    up += "             "     '計算機番号(13) ｽﾍﾟｰｽ 
                    up += "        "     '削除(8) ｽﾍﾟｰｽ
                    '保険料（第１表1A）
                    '"		50歳未満	１	被保険者数	人"
                    '"		50歳未満	２	扶養者数	人"
                    '"		50歳以上65歳未満	３	被保険者数	人"
                    '"		50歳以上65歳未満	４	扶養者数	人"
                    '"		65歳以上75歳未満	５	被保険者数	人"
                    '"		65歳以上75歳未満	６	扶養者数	人"
                    '"		75歳以上	７	療養給付費等予算計上額	人"
                    '"		計	８		　人"
                    up += "0000000000000"       '申請額①使用しない
                    ' Each amount field is 13 characters: a sign ("0" or "-") and 12 digits of the
                    ' absolute value, e.g. -45 gives "-000000000045". Fields 1 to 3 carry data
                    ' only when the fiscal year is on or before 2001-01-01, compared as yyyyMMdd
                    ' text; otherwise they are all zeros and the column is not read, so a null
                    ' column fails only on the data branch.
                    up += "0000000000000"       '請求額②使用しない
                    '50歳未満	１	被保険者数	
                    up += If(wkNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr!tb1_N0A033 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A033))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A033))).ToString("000000000000")), "0000000000000")
                    '50歳未満	２	扶養者数	
                    up += If(wkNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr!tb1_N0A034 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A034))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A034))).ToString("000000000000")), "0000000000000")
                    '50歳以上65歳未満	３	被保険者数	
                    up += If(wkNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr!tb1_N0A035 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A035))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A035))).ToString("000000000000")), "0000000000000")
                    '50歳以上65歳未満	４	扶養者数	
                    up += IIf(dr!tb1_N0A036 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A036))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A036))).ToString("000000000000"))
                    '65歳以上75歳未満	５	被保険者数	
                    up += IIf(dr!tb1_N0A037 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A037))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A037))).ToString("000000000000"))
                    '65歳以上75歳未満	６	扶養者数	
                    up += IIf(dr!tb1_N0A038 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A038))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A038))).ToString("000000000000"))
                    '75歳以上	７　療養給付費等予算計上額	
                    up += IIf(dr!tb1_N0A039 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A039))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A039))).ToString("000000000000"))
                    '療養給付費無し。
                    '療養給付費等	8   被保険者数（日雇特例被保険者）	
                    up += IIf(dr!tb1_N0A040 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A040))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A040))).ToString("000000000000"))
                    '療養給付費等	９   被扶養者数（日雇特例被保険者）	
                    up += IIf(dr!tb1_N0A041 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A041))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A041))).ToString("000000000000"))
                    '療養給付費等	10  現金給付費	
                    up += IIf(dr!tb1_N0A042 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A042))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A042))).ToString("000000000000"))
                    '高額療養費	ア	7~8,9を除く　70歳未満
                    up += IIf(dr!tb1_N0A043 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A043))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A043))).ToString("000000000000"))
                    '	7~8,9を除く　70以上75歳未満
                    up += IIf(dr!tb1_N0A044 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A044))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A044))).ToString("000000000000"))
                    '7, 8 ,9	再掲(7~13の内)70以上～75歳未満
                    up += IIf(dr!tb1_N0A045 >= 0, "0" + (Math.Abs(Decimal.Parse(dr!tb1_N0A045))).ToString("000000000000"), "-" + (Math.Abs(Decimal.Parse(dr!tb1_N0A045))).ToString("000000000000"))
                    If wkTUKI = #12:00:00 AM# Then
                        keys1(DCNT) = wkNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    End If
                    ' Key 2 is chosen from the raw HCD: 0 gives "111", 999 gives "112", 888 gives
                    ' "113", any other value gives "211".
                    keys2(DCNT) = IIf(dr!tb1_HCD = 0, "111", IIf(dr!tb1_HCD = 999, "112", IIf(dr!tb1_HCD = 888, "113", "211")))
                    ' keys3 and keys4 repeat the same padding as the record's prefecture and
                    ' insurer fields, so keys and record text agree.
                    iFrom = Integer.Parse(dr!tb1_TCD)
                    keys3(DCNT) = iFrom.ToString("00").ToString
                    iFrom = Integer.Parse(wHCD)
                    keys4(DCNT) = iFrom.ToString("000").ToString
                    keys5(DCNT) = "03"
                    ' The finished record is stored at the same index as its keys, which is what
                    ' keeps ary and keys1 to keys5 in step.
                    ary(DCNT) = up

                Loop
            End If
        Catch ex As System.Exception
            ' The original exception is kept as the inner exception; the message is prefixed with
            ' the function name.
            Throw New System.Exception("DNAOS03 " + ex.Message, ex)

        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        '--------------------------------------------------

        BOL = True

        ' True is the only value returned; every failure surfaces as an exception instead.
        Return BOL

    End Function

End Class
End Namespace
