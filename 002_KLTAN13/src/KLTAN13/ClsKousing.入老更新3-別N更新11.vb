' Recomputes derived total and difference columns in two report tables and writes them back one
' row at a time. Each method builds a SELECT by string concatenation from the class's shared key
' values (TCD, HCD and the month, plus the year for the first method). It reads the matching rows
' through the ODBC reader returned by db.ExecuteSql2 and computes the new values in Decimal. It
' then sends one UPDATE per row, keyed by PKSEQ, through db.ExecuteSql. Both methods return True
' when they finish and otherwise throw an exception whose message starts with the method name.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing
    ''' <summary>
    ''' Year filter for 入老更新3. It is concatenated into the SQL as quoted text, so its string form
    ''' must match the form stored in NENDO, or no rows are selected.
    ''' </summary>
    Public gﾈﾝﾄﾞ As Date                '年度

    '********************************************************************************************************************
    Public Function 入老更新3() As Boolean
        ''合計  = 申請 +  補正
        ''既決定計 = 認定 + 不認定
        ''係争中 = 棄却再審査 + 棄却再審査
        ''未判定 = 未判定自立 + 未判定要介護
        '事業報告の端数処理について
        '端数処理は市町村単位で行っているため、
        '国保 別表9-1 等
        '国保事業報告概要表（介護分） 第３表～第４表
        '介護保険事業状況報告（年報）様式第１の４～第１８の２（施設サービス給付分）P264
        '介護保険事業状況報告（年報）様式第１の３～第１７の２（地域密着型サービス給付分）P277
        '介護保険事業状況報告（年報）様式第１の２～第１６の２（居宅介護サービス分）P290
        '上記すべてにおいて端数を四捨五入して合計欄と一致させる。
        '理由：数字の合計が端数処理のため合わないことがある。
        '介護保険事業状況報告例（年報）においても合計欄を一致させて作成している。様式第１の４～第１８の２・・・P264
        'http://www.mhlw.go.jp/topics/kaigo/kaigo_jigyou/kaigo_hoken/houkoku/chiiki/dl/nenpo-025.pdf

        ''''d:\資料\白紙様式集\2020年度\20200923\介護保険事業状況報告（年報）調査票　令和２年度P304-  記入・審査の手引きP205
        ''''d:\資料\白紙様式集\2020年度\20200923\国保事業会計決算：新地方公会計へのシフト：12  番号                  P509    記入・審査の手引きP95
        ''''d:\資料\白紙様式集\2020年度\20200923\２）介護報酬支払
        '''国保: 総数	はすべての端数処理をしてから総数とするように計算する。
        '''国保: 合計	端数処理してから計算する。

        Dim Reader As OdbcDataReader = Nothing
        ' Stays False until the loop finishes. Because every failure is rethrown, the method
        ' either returns True or throws.
        Dim ret As Boolean = False

        Dim sql As String
        ' Selects the seven key columns (marked by the circled numbers) plus the count columns
        ' used below. Each alias gets a tb1_ prefix, and that prefixed name is what the reader is
        ' indexed by.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"        '①
        sql += ",tb1.NENDO as tb1_NENDO"        '②
        sql += ",tb1.TUKI as tb1_TUKI"          '③
        sql += ",tb1.TCD as tb1_TCD"            '④
        sql += ",tb1.HCD as tb1_HCD"            '⑤
        sql += ",tb1.DIV as tb1_DIV"            '⑥
        sql += ",tb1.CHKKEY as tb1_CHKKEY"      '⑦

        sql += ",tb1.W1 as tb1_W1"              '入所老人保健施設等利用申請（受理）件数
        '    6 入所老人保健施設等利用(更新)申請保留
        sql += ",tb1.W51 as tb1_W51"            '入所老人保健施設等利用(更新)申請件数
        '      2 再申請（認定済者）
        '      3 再申請（認定なしの者）
        sql += ",tb1.W4 as tb1_W4"              ' 再申請（その他の者）
        sql += ",tb1.W5 as tb1_W5"              ' 合計
        '    7 入所老人保健施設等利用申請保留なし（共生型）
        '    8 入所老人保健施設等利用(更新)申請保留
        sql += ",tb1.W52 as tb1_W52"            ' 入所老人保健施設等利用申請件数
        '      2 再申請（認定済者）
        '      3 再申請（認定なしの者）
        sql += ",tb1.W6 as tb1_W6"              ' 再申請（その他の者）
        sql += ",tb1.W97 as tb1_W97"            ' 合計

        sql += ",tb1.W7 as tb1_W7"              '認定者数
        sql += ",tb1.W8 as tb1_W8"              '申請中
        sql += ",tb1.W53 as tb1_W53"            '認定済申請中者のうち、取下げ
        sql += ",tb1.W54 as tb1_W54"            '認定済申請中者のうち、  棄却
        sql += ",tb1.W55 as tb1_W55"            '再申請者のうち、取下げ
        sql += ",tb1.W56 as tb1_W56"            '  　　　　 のうち、  棄却
        sql += ",tb1.W57 as tb1_W57"            '　計（所得・待機・保留なし・再申請者をのぞいた）

        sql += ",tb1.W59 as tb1_W59"            '認定済申請中者のうち、  棄却
        sql += ",tb1.W60 as tb1_W60"            '  　　　　 のうち、認定  の者
        sql += ",tb1.W61 as tb1_W61"            '再申請者のうち、取下げ
        sql += ",tb1.W62 as tb1_W62"            '  　　　　 のうち、  棄却
        sql += ",tb1.W63 as tb1_W63"            '(再)　　　　 のうち、認定  の者

        sql += ",tb1.W65 as tb1_W65"            '年度末時点の状況  要支援
        sql += ",tb1.W25 as tb1_W25"            '年度末時点の状況  要介護
        sql += ",tb1.W26 as tb1_W26"            '  うち、    申請中
        sql += ",tb1.W27 as tb1_W27"            '      　    不認定の者
        sql += ",tb1.W28 as tb1_W28"            '計

        sql += ",tb1.W30 as tb1_W30"            '利用者数
        '(1)介護予防訪問介護相当サービス 
        sql += ",tb1.W32 as tb1_W32"            '(2)生活支援訪問サービス
        sql += ",tb1.W33 as tb1_W33"            '計
        sql += ",tb1.W34 as tb1_W34"            '指定事業者数
        sql += ",tb1.W35 as tb1_W35"            '指定介護予防訪問サービス事業者・・・(4)介護予防短期入所生活介護事業所 
        sql += ",tb1.W37 as tb1_W37"
        sql += ",tb1.W900 as tb1_W900"           '国
        sql += ",tb1.W901 as tb1_W901"          '都道府県
        sql += ",tb1.W902 as tb1_W902"          '市町村
        sql += ",tb1.W903 as tb1_W903"          '1号
        sql += " from 入所老人 as tb1"

        ' TCD and HCD are appended unquoted and compared as numbers, while TUKI and NENDO are
        ' compared as quoted text.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        sql += "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        sql += "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        sql += "  and   '" & gﾈﾝﾄﾞ & "'= tb1.NENDO"
        ' The literals 001 and 887 are numeric, so this keeps HCD values 1 through 887 inclusive.
        sql += "  and  tb1.HCD between 001 and 887 "

        Try
            ' The reader returned here drives the loop, and each row's update is sent while it is
            ' still open.
            Reader = db.ExecuteSql2(sql)

            ' With no matching rows nothing is updated, and the method still returns True.
            If Reader.HasRows Then
                While Reader.Read
                    '更新
                    Dim W51 As Decimal = Reader("tb1_W51")
                    Dim W4 As Decimal = Reader("tb1_W4")
                    Dim W6 As Decimal = Reader("tb1_W6")
                    Dim W55 As Decimal = Reader("tb1_W55")
                    Dim W56 As Decimal = Reader("tb1_W56")
                    Dim W59 As Decimal = Reader("tb1_W59")
                    Dim W61 As Decimal = Reader("tb1_W61")
                    Dim W62 As Decimal = Reader("tb1_W62")
                    Dim W65 As Decimal = Reader("tb1_W65")
                    Dim W26 As Decimal = Reader("tb1_W26")
                    Dim W27 As Decimal = Reader("tb1_W27")
                    Dim W30 As Decimal = Reader("tb1_W30")
                    Dim W33 As Decimal = Reader("tb1_W33")
                    Dim W34 As Decimal = Reader("tb1_W34")
                    Dim W37 As Decimal = Reader("tb1_W37")

                    ' W5 becomes the total of W51 and W4; for example, 12 and 3 give W5 = 15.
                    Dim sum_W51_4 As Decimal = W51 + W4

                    sql = "UPDATE 入所老人 SET "

                    sql += " W5 =  " & sum_W51_4

                    ' In Visual Basic, & binds more loosely than -, so the difference is computed
                    ' as a Decimal before its text is appended. With W55 = 10, W56 = 3 and W59 = 2
                    ' the clause becomes ",W57 = 5". A negative result is written as it is.
                    sql += ",W57 =  " & W55 - W56 - W59

                    ' W63, W28 and W35 follow the same pattern: the first column minus the next
                    ' two, using the locals read above. None of these results is clamped at zero.
                    sql += ",W63 =  " & W61 - W62 - W65

                    sql += ",W28 =  " & W26 - W27 - W30

                    sql += ",W35 =  " & W33 - W34 - W37

                    ' PKSEQ from the current row targets exactly the record just read, so each
                    ' statement updates one row.
                    sql += " where PKSEQ = " & Reader("tb1_PKSEQ") & ";"
                    db.ExecuteSql(sql)
                End While
            End If

            ' Reached only after every selected row was processed without an exception.
            ret = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes the method name, so the
            ' caller can tell which update step failed.
            Throw New Exception("入老更新3 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure. It is still Nothing only if
            ' ExecuteSql2 threw before returning.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try

        ' True here means every selected row, possibly none, was updated.
        Return ret

    End Function
    '''''''''''''''''''''
    ''''''支出''''
    '''''''''''''''''''''
    Public Function 別N更新11(ByVal gikbn1 As Integer) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        ' As in 入老更新3, this flag only becomes True after the loop, and any failure is rethrown
        ' instead of being returned as False.
        Dim ret As Boolean = False

        Dim sql As String
        ' Reads the N_ columns of the matching 別表N rows. Many are read only to feed the sums
        ' below, while N_5, N_72 to N_75 and N_116 are overwritten with zero rather than taken
        ' from the row.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"        '①
        sql += ",tb1.NENDO as tb1_NENDO"        '②
        sql += ",tb1.TUKI as tb1_TUKI"          '③
        sql += ",tb1.TCD as tb1_TCD"            '④
        sql += ",tb1.HCD as tb1_HCD"            '⑤
        sql += ",tb1.DIV as tb1_DIV"            '⑥
        sql += ",tb1.CHKKEY as tb1_CHKKEY"      '⑦
        sql += ",tb1.N_2 as tb1_N_2"          '40-
        sql += ",tb1.N_3 as tb1_N_3"          '40-
        sql += ",tb1.N_4 as tb1_N_4"          '40-
        sql += ",tb1.N_5 as tb1_N_5"          '40-
        sql += ",tb1.N_12 as tb1_N_12"          '40-
        sql += ",tb1.N_13 as tb1_N_13"          '40-
        sql += ",tb1.N_14 as tb1_N_14"          '40-
        sql += ",tb1.N_15 as tb1_N_15"          '40-
        sql += ",tb1.N_22 as tb1_N_22"          '40-
        sql += ",tb1.N_23 as tb1_N_23"          '40-
        sql += ",tb1.N_24 as tb1_N_24"          '40-
        sql += ",tb1.N_25 as tb1_N_25"          '40-
        sql += ",tb1.N_32 as tb1_N_32"          '40-
        sql += ",tb1.N_33 as tb1_N_33"          '40-
        sql += ",tb1.N_34 as tb1_N_34"          '40-
        sql += ",tb1.N_35 as tb1_N_35"          '40-
        sql += ",tb1.N_42 as tb1_N_42"          '40-
        sql += ",tb1.N_43 as tb1_N_43"          '40-
        sql += ",tb1.N_44 as tb1_N_44"          '40-
        sql += ",tb1.N_45 as tb1_N_45"          '40-
        sql += ",tb1.N_102 as tb1_N_102"          '40-
        sql += ",tb1.N_103 as tb1_N_103"          '40-
        sql += ",tb1.N_104 as tb1_N_104"          '40-
        sql += ",tb1.N_105 as tb1_N_105"          '40-

        sql += ",tb1.N_52 as tb1_N_52"            '40-
        sql += ",tb1.N_53 as tb1_N_53"            '40-
        sql += ",tb1.N_54 as tb1_N_54"            '40-
        sql += ",tb1.N_55 as tb1_N_55"            '40-
        sql += ",tb1.N_62 as tb1_N_62"            '40-
        sql += ",tb1.N_63 as tb1_N_63"            '40-
        sql += ",tb1.N_64 as tb1_N_64"            '40-
        sql += ",tb1.N_65 as tb1_N_65"            '40-
        sql += ",tb1.N_72 as tb1_N_72"            '40-
        sql += ",tb1.N_73 as tb1_N_73"            '40-
        sql += ",tb1.N_74 as tb1_N_74"            '40-
        sql += ",tb1.N_75 as tb1_N_75"            '40-
        sql += ",tb1.N_41A as tb1_N_41A"          '40-
        sql += ",tb1.N_42A as tb1_N_42A"          '40-
        sql += ",tb1.N_43A as tb1_N_43A"          '40-
        sql += ",tb1.N_44A as tb1_N_44A"          '40-
        sql += ",tb1.N_45A as tb1_N_45A"          '40-
        sql += ",tb1.N_46A as tb1_N_46A"          '40-
        sql += ",tb1.N_47A as tb1_N_47A"          '40-
        sql += ",tb1.N_48A as tb1_N_48A"          '40-

        sql += ",tb1.N_82 as tb1_N_82"            '40-
        sql += ",tb1.N_83 as tb1_N_83"            '40-
        sql += ",tb1.N_84 as tb1_N_84"            '40-
        sql += ",tb1.N_85 as tb1_N_85"            '40-

        sql += ",tb1.N_91A as tb1_N_91A"          '40-
        sql += ",tb1.N_92A as tb1_N_92A"          '40-
        sql += ",tb1.N_93A as tb1_N_93A"          '40-
        sql += ",tb1.N_94A as tb1_N_94A"          '40-

        sql += ",tb1.N_111 as tb1_N_111"          '認定件数(介護保険給付対象サービス)
        sql += ",tb1.N_112 as tb1_N_112"          '　①予防給付サービス
        sql += ",tb1.N_113 as tb1_N_113"          '　②介護給付サービス
        sql += ",tb1.N_114 as tb1_N_114"          '認定件数（総合事業のみの対象者）
        sql += ",tb1.N_115 as tb1_N_115"          '利用件数（利用者総数）(介護保険給付対象サービス)
        sql += ",tb1.N_116 as tb1_N_116"            '利用件数（利用者総数）  認定件数（総合事業のみの対象者）

        sql += ",tb1.N_101A as tb1_N_101A"            '40-
        sql += ",tb1.N_102A as tb1_N_102A"            '40-
        sql += ",tb1.N_103A as tb1_N_103A"            '40-
        sql += ",tb1.N_104A as tb1_N_104A"            '40-
        sql += ",tb1.N_105A as tb1_N_105A"            '40-
        sql += ",tb1.N_106A as tb1_N_106A"            '40-
        sql += ",tb1.N_107A as tb1_N_107A"            '40-
        sql += ",tb1.N_900 as tb1_N_900"          '40-
        sql += ",tb1.N_901 as tb1_N_901"          '40-
        sql += ",tb1.N_902 as tb1_N_902"          '40-
        sql += ",tb1.N_903 as tb1_N_903"          '40-
        ' Rows are matched on TCD, HCD, TUKI and 区分 only.
        sql += " from 別表N as tb1"

        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        sql += "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        sql += "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' gikbn1 both selects rows by 区分 and decides below which column groups keep their stored
        ' values.
        sql += "  and  tb1.区分 =  " & gikbn1.ToString
        Try
            ' Same reader pattern as 入老更新3: one UPDATE is sent per row read, keyed by PKSEQ.
            Reader = db.ExecuteSql2(sql)

            If Reader.HasRows Then
                While Reader.Read
                    '更新
                    Dim N_2 As Decimal = If(gikbn1 = 0, Reader("tb1_N_2"), 0)    '   居宅_予防サービス分（介護予防訪問入浴介護
                    Dim N_3 As Decimal = If(gikbn1 = 0, Reader("tb1_N_3"), 0)    '   居宅_予防サービス分（介護予防訪問看護
                    Dim N_4 As Decimal = If(gikbn1 = 0, Reader("tb1_N_4"), 0)    '   居宅_予防サービス分（介護予防訪問リハビリテーション
                    ' These columns are read for every 区分 and are not rewritten; they feed only
                    ' the N_91A to N_94A sums.
                    Dim N_12 As Decimal = Reader("tb1_N_12") '   居宅_介護サービス分（訪問入浴介護
                    Dim N_13 As Decimal = Reader("tb1_N_13") '   居宅_介護サービス分（訪問看護
                    Dim N_14 As Decimal = Reader("tb1_N_14") '   居宅_介護サービス分（訪問リハビリテーション
                    Dim N_15 As Decimal = Reader("tb1_N_15") '   居宅_介護サービス分（通所介護
                    Dim N_22 As Decimal = Reader("tb1_N_22") '   地域密着_予防サービス分（認知症対応型通所介護
                    Dim N_23 As Decimal = Reader("tb1_N_23") '   地域密着_予防サービス分（小規模多機能型居宅介護
                    Dim N_24 As Decimal = Reader("tb1_N_24") '   地域密着_予防サービス分（介護予防認知症対応型共同生活介護
                    Dim N_25 As Decimal = Reader("tb1_N_25") '   地域密着_予防サービス分（複合型サービス
                    Dim N_32 As Decimal = Reader("tb1_N_32") '   地域密着_介護サービス分（認知症対応型通所介護
                    Dim N_33 As Decimal = Reader("tb1_N_33") '   地域密着_介護サービス分（小規模多機能型居宅介護
                    Dim N_34 As Decimal = Reader("tb1_N_34") '   地域密着_介護サービス分（認知症対応型共同生活介護
                    Dim N_35 As Decimal = Reader("tb1_N_35") '   地域密着_介護サービス分（複合型サービス
                    Dim N_42 As Decimal = Reader("tb1_N_42") '   居宅介護（予防）支援
                    Dim N_43 As Decimal = Reader("tb1_N_43") '   施設サービス（特定施設サービス等）
                    Dim N_44 As Decimal = Reader("tb1_N_44") '   施設サービス（福祉用具貸与
                    Dim N_45 As Decimal = Reader("tb1_N_45") '   施設サービス（特定福祉用具販売
                    Dim N_102 As Decimal = Reader("tb1_N_102") '   介護予防訪問介護
                    Dim N_103 As Decimal = Reader("tb1_N_103") '   介護予防通所介護
                    Dim N_104 As Decimal = Reader("tb1_N_104") '   介護予防ケアマネジメント（Ｈ26年度以降）
                    Dim N_105 As Decimal = Reader("tb1_N_105") '   一般介護予防事業（Ｈ26年度以降）

                    '介護予防・日常生活支援総合事業
                    '(平成２６年度までは、「介護予防特定高齢者施策事業」及び「介護予防一般高齢者施策事業」)
                    Dim N_52 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_52"), 0)    '   介護予防ケアマネジメント(総合事業)(要支援者)
                    Dim N_53 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_53"), 0)    '   一次予防事業(利用者負担なしのもの)
                    Dim N_54 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_54"), 0)    '   二次予防事業(利用者負担なしのもの)
                    '(平成２６～２８年度において利用者負担の導入を行う場合)
                    Dim N_55 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_55"), 0)    '   一次予防事業利用料控除
                    '(平成２９年度から実施)
                    Dim N_62 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_62"), 0)    '   介護予防ケアマネジメント(総合事業)(要支援者)
                    Dim N_63 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_63"), 0)    '   一次予防事業(利用者負担なしのもの)
                    Dim N_64 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_64"), 0)    '   二次予防事業(利用者負担なしのもの)
                    Dim N_65 As Decimal = If(gikbn1 = 0 Or gikbn1 = 4, Reader("tb1_N_65"), 0)    '   一次予防事業利用料控除

                    ' The N_41A to N_48A group keeps its stored values only for 区分 0 and is zero
                    ' otherwise.
                    Dim N_41A As Decimal = If(gikbn1 = 0, Reader("tb1_N_41A"), 0)     '   地域密着型通所
                    Dim N_42A As Decimal = If(gikbn1 = 0, Reader("tb1_N_42A"), 0)     '   特定施設入所者生
                    Dim N_43A As Decimal = If(gikbn1 = 0, Reader("tb1_N_43A"), 0)     '   福祉用具貸与
                    Dim N_44A As Decimal = If(gikbn1 = 0, Reader("tb1_N_44A"), 0)    '   地域包括支援センタ
                    Dim N_45A As Decimal = If(gikbn1 = 0, Reader("tb1_N_45A"), 0)     '   介護予防支援事業
                    Dim N_46A As Decimal = If(gikbn1 = 0, Reader("tb1_N_46A"), 0)     '   一次予防事業など２
                    Dim N_47A As Decimal = If(gikbn1 = 0, Reader("tb1_N_47A"), 0)     '   一次予防事業など２
                    Dim N_48A As Decimal = If(gikbn1 = 0, Reader("tb1_N_48A"), 0)     '   一次予防事業など２


                    ' A NULL in any of these unconditionally read columns raises a conversion
                    ' error, which the Catch wraps.
                    Dim N_82 As Decimal = Reader("tb1_N_82")     '   一般会計負担金
                    Dim N_83 As Decimal = Reader("tb1_N_83")    '   特別会計繰入金
                    Dim N_84 As Decimal = Reader("tb1_N_84")     '   介護給付費見込額納付金
                    Dim N_85 As Decimal = Reader("tb1_N_85")     '   その他（社保）
                    ' N_86 is fixed at zero and takes N_5's place both in the update and in the
                    ' fourth sum. As a result, N_5 is always written as zero and adds nothing to
                    ' N_94A.
                    Dim N_86 As Decimal = 0

                    Dim sql3 As String
                    sql3 = "UPDATE 別表N SET "

                    ' Writes back the values chosen above. For excluded divisions these columns
                    ' are stored as zero rather than keeping their previous contents.
                    sql3 += " N_2 =  " & N_2
                    sql3 += ",N_3 =  " & N_3
                    sql3 += ",N_4 =  " & N_4

                    sql3 += ",N_5 =  " & N_86

                    sql3 += ",N_52 =  " & N_52
                    sql3 += ",N_53 =  " & N_53
                    sql3 += ",N_54 =  " & N_54
                    sql3 += ",N_55 =  " & N_55

                    sql3 += ",N_62 =  " & N_62
                    sql3 += ",N_63 =  " & N_63
                    sql3 += ",N_64 =  " & N_64
                    sql3 += ",N_65 =  " & N_65

                    ' N_72 to N_75 are cleared for every row and every 区分.
                    sql3 += ",N_72 =  " & 0
                    sql3 += ",N_73 =  " & 0
                    sql3 += ",N_74 =  " & 0
                    sql3 += ",N_75 =  " & 0

                    sql3 += ",N_41A =  " & N_41A     '地域密着型通所
                    sql3 += ",N_42A =  " & N_42A     '特定施設入所者生
                    sql3 += ",N_43A =  " & N_43A     '福祉用具貸与
                    sql3 += ",N_44A =  " & N_44A     '地域包括支援センタ
                    sql3 += ",N_45A =  " & N_45A     '介護予防支援事業
                    sql3 += ",N_46A =  " & N_46A     '一次予防事業など２
                    sql3 += ",N_47A =  " & N_47A     '一次予防事業など２
                    sql3 += ",N_48A =  " & N_48A     '一次予防事業など２

                    ' Each of N_91A to N_94A sums one column position across the groups: the
                    ' _2/_12/…/_82 columns go to N_91A, _3 to N_92A, _4 to N_93A, and _5 (as zero)
                    ' to N_94A. For 区分 4, N_2, N_41A and N_45A are zero, so N_91A = N_12 + N_22 +
                    ' N_32 + N_42 + N_102 + N_52 + N_62 + N_82; with the values 5, 0, 0, 2, 1, 3,
                    ' 0 and 4 that gives 15.
                    sql3 += ",N_91A =  " & N_2 + N_12 + N_22 + N_32 + N_42 + N_102 + N_52 + N_62 + N_41A + N_45A + N_82
                    sql3 += ",N_92A =  " & N_3 + N_13 + N_23 + N_33 + N_43 + N_103 + N_53 + N_63 + N_42A + N_46A + N_83
                    sql3 += ",N_93A =  " & N_4 + N_14 + N_24 + N_34 + N_44 + N_104 + N_54 + N_64 + N_43A + N_47A + N_84
                    ' The sums use the locals rather than the table values, so they match the
                    ' detail values written by this same statement.
                    sql3 += ",N_94A =  " & N_86 + N_15 + N_25 + N_35 + N_45 + N_105 + N_55 + N_65 + N_44A + N_48A + N_85

                    ' N_116 is cleared for every row.
                    sql3 += ",N_116 =  " & 0

                    ' PKSEQ of the row just read restricts this statement to that single record.
                    sql3 += " where PKSEQ = " & Reader("tb1_PKSEQ") & ";"
                    db.ExecuteSql(sql3)
                End While
            End If

            ' Set only after all selected rows were updated, including when there were none.
            ret = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes the method name,
            ' matching 入老更新3's error handling.
            Throw New Exception("別N更新11 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or an update failed.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try

        Return ret

    End Function


End Class
End Namespace
