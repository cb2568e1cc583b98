Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs every aggregation and output routine of FD for the period STUKI to ETUKI in a fixed
    ''' order. The steps that take no period run after the period steps of their group. The function
    ''' returns True or throws; it never returns False.
    ''' </summary>
    Private Function IN_TENKAI(ByVal FD As FPDCLASSnH30, ByVal STUKI As String, ByVal ETUKI As String) As Boolean
        IN_TENKAI = False
        ' The 2018 blocks compare STUKI with "2018/01/01" as text, not as dates. They are right
        ' only while STUKI is a zero-padded yyyy/MM/dd string: "2019/04/01" runs the blocks,
        ' "2017/12/31" skips them.
        Try

            ' 介護納付金
            FD.DNAIS01(STUKI, ETUKI)
            ' 東京都標準負担額　税
            FD.DNAIS02(STUKI, ETUKI)
            ' 東京都標準負担額　世
            FD.DNAIS03(STUKI, ETUKI)
            ' 二次補正額　税 
            FD.DNAIS04(STUKI, ETUKI)
            ' 二次補正額　世 
            FD.DNAIS05(STUKI, ETUKI)
            ' 基礎賦課額　税
            FD.DNAIS06(STUKI, ETUKI)
            ' 当課基準所得割額　税　１号
            FD.DNAIS07(STUKI, ETUKI)
            ' 軽減額相当額　税 １号
            FD.DNAIS08(STUKI, ETUKI)
            ' 当課基準所得割額　税　２号
            FD.DNAIS09(STUKI, ETUKI)
            ' 軽減額相当額　税 ２号
            FD.DNAIS10(STUKI, ETUKI)
            ' 当課基準所得割額　税　３号
            FD.DNAIS11(STUKI, ETUKI)
            ' 軽減額相当額　税 ３号
            FD.DNAIS12(STUKI, ETUKI)
            ' 世帯別平等割額　税
            FD.DNAIS13(STUKI, ETUKI)
            ' 国保・国税電算検査表（総括表）
            FD.DNASIA0()

            ' 現年
            ' 医療給付費等　税
            FD.DNBIS01(STUKI, ETUKI)
            ' 医療給付費等　世
            FD.DNBIS012(STUKI, ETUKI)
            ' 後期高齢者支援金等　税
            FD.DNBIS02(STUKI, ETUKI)
            ' 後期高齢者支援金等　世
            FD.DNBIS03(STUKI, ETUKI)
            ' 一般被保険者数
            FD.DNBIS04(STUKI, ETUKI)
            ' 旧一般被保険者数
            FD.DNBIS05(STUKI, ETUKI)
            ' 一般被保険者数　現(旧を含む)
            FD.DNBIS06(STUKI, ETUKI)
            ' 介護納付金　税　
            FD.DNBIS07(STUKI, ETUKI)
            ' 介護納付金　世　
            FD.DNBIS08(STUKI, ETUKI)
            ' 当課基礎課税額　税
            FD.DNBIS09(STUKI, ETUKI)
            ' 当課基礎課税額　世
            FD.DNBIS10(STUKI, ETUKI)
            ' 当課基準所得割額　税　１号
            FD.DNBIS11(STUKI, ETUKI)
            ' 軽減額相当額　税 １号
            FD.DNBIS12(STUKI, ETUKI)
            ' 軽減額相当額　世 １号
            FD.DNBIS13(STUKI, ETUKI)
            ' 当課基準所得割額　税　２号
            FD.DNBIS14(STUKI, ETUKI)
            ' 軽減額相当額　税 ２号
            FD.DNBIS15(STUKI, ETUKI)
            ' 当課基準所得割額　税　３号
            FD.DNBIS15_2(STUKI, ETUKI)
            ' 軽減額相当額　税 ３号
            FD.DNBIS16(STUKI, ETUKI)
            ' 世帯別平等割額　税
            FD.DNBIS17(STUKI, ETUKI)
            ' 保険者軽減額相当額　税計
            FD.DNBIS18(STUKI, ETUKI)
            ' 保険者軽減額相当額　世計
            FD.DNBIS19(STUKI, ETUKI)
            ' 一世帯あたり平等割額　税
            FD.DNBIS20(STUKI, ETUKI)

            '2018年度（平成30年度税制改正対応）
            If STUKI >= "2018/01/01" Then
                ' 世帯別平等割額　1/10　平
                FD.DNBIS21(STUKI, ETUKI)
                ' 均等割額　均
                FD.DNBIS22(STUKI, ETUKI)
                ' 均等割額　平
                FD.DNBIS23(STUKI, ETUKI)
                '保険者軽減（5割）額相当額
                FD.DNBIS30(STUKI, ETUKI)
                '保険者軽減（2割）額相当額
                FD.DNBIS31(STUKI, ETUKI)
                '保険者軽減（1割）額相当額
                FD.DNBIS32(STUKI, ETUKI)
            End If

            ' 国保・国税電算検査表（賦課額）
            FD.DNBSIB0()
            ' 国保・介護納付金課税額集計表（件数）（金額）
            FD.DNBSIB02()

            '2018年度（平成30年度税制改正対応）
            If STUKI >= "2018/01/01" Then
                ' 事業６　総括表　半角横実行・２８年度改正「YES」     H29.12
                FD.DNBISK01(STUKI, ETUKI)
                ' 事業６　課税額集計表　２８年度改正「YES」   H29.12
                FD.DNBISK03(STUKI, ETUKI)
                ' 事業６　課税額集計表　２８年度改正「YES」   H29.12
                FD.DNBISK07(STUKI, ETUKI)
                ' 事業６　総括表　改正後対象者数　半角横実行・２８年度改正「YES」   H29.12
                FD.DNBISK12(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK13(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK14(STUKI, ETUKI)
                ' 事業６　総括表　平等割額　２８年度改正「YES」   H29.12
                FD.DNBISK16(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　平　２８年度改正「YES」   H29.12
                FD.DNBISK17(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　均　２８年度改正「YES」   H29.12
                FD.DNBISK18(STUKI, ETUKI)
                ' 事業６　総括表　平等割額　２８年度改正「YES」   H290.12
                FD.DNBISK19(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　平　２８年度改正「YES」   H29.12
                FD.DNBISK20(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　均　２８年度改正「YES」   H29.12
                FD.DNBISK23(STUKI, ETUKI)
                ' 事業６　総括表　軽減額相当額　平　２８年度改正「YES」   H29.12
                FD.DNBISK24(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK25(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK26(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK27(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK28(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK29(STUKI, ETUKI)
                '事業｢６」　総括表　世帯数
                FD.DNBISK30(STUKI, ETUKI)
                FD.DNBISK31(STUKI, ETUKI)
                ' 事業６　総括表　世帯数　軽減額相当額　２８年度改正「YES」   H29.12
                FD.DNBISK32(STUKI, ETUKI)
                '２世帯用 半角横実行・２８年度改正「YES」     H29.12
                FD.DNBSIB0K()
            End If

            ' 後期　所得段階別集計表　（１）
            FD.DNB2IS01(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（２）
            FD.DNB2IS02(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（１）
            FD.DNB2IS03(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（２）
            FD.DNB2IS04(STUKI, ETUKI)
            ' 後期高齢者支援金等課税額集計表
            FD.DNB2SIB2()

            ' 退医 　所得段階別集計表　（１）
            FD.DNB3IS01(STUKI, ETUKI)
            ' 退医 　所得段階別集計表　（２）
            FD.DNB3IS02(STUKI, ETUKI)
            ' 退医 　所得段階別集計表　（１）
            FD.DNB3IS03(STUKI, ETUKI)
            ' 退医 　所得段階別集計表　（２）
            FD.DNB3IS04(STUKI, ETUKI)
            ' 後期高齢者支援金等課税額集計表
            FD.DNB3SIB3()

            ' 後期　所得段階別集計表　（１）
            FD.DNB4IS01(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（２）
            FD.DNB4IS02(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（１）
            FD.DNB4IS03(STUKI, ETUKI)
            ' 後期　所得段階別集計表　（２）
            FD.DNB4IS04(STUKI, ETUKI)
            ' 後期高齢者支援金等課税額集計表
            FD.DNB4SIB3()

            ' 退一
            ' 医療給付費分・後期高齢者支援金等分所得段階別加入者数
            FD.DNCIS001(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分所得段階別被保険者数
            FD.DNCIS002(STUKI, ETUKI)
            ' 介護納付金課税分所得段階別加入者数
            FD.DNCIS003(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分調定額
            FD.DNCIS004(STUKI, ETUKI)
            ' 介護納付金課税分調定額
            FD.DNCIS005(STUKI, ETUKI)

            ' 医療給付費分 所得段階別集計表（１）
            FD.DNCIS01(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（１）
            FD.DNCIS02(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）
            FD.DNCIS03(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（２）
            FD.DNCIS04(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（２）
            FD.DNCIS05(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）
            FD.DNCIS06(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（１）
            FD.DNCIS07(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）
            FD.DNCIS08(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（２）
            FD.DNCIS09(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）
            FD.DNCIS10(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　固定
            FD.DNCIS11(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　軽減・退職を除く
            FD.DNCIS12(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　均等
            FD.DNCIS13(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　前年度のみ
            FD.DNCIS14(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　軽減
            FD.DNCIS15(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　特別対策
            FD.DNCIS16(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　平等割額の減額
            FD.DNCIS17(STUKI, ETUKI)
            ' 所得段階別集計表 総括表　平等割額の増額
            FD.DNCIS18(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　(その2)
            FD.DNCIS19(STUKI, ETUKI)
            ' 所得段階別集計表　調定額　総括表　支所
            FD.DNCIS20(STUKI, ETUKI)
            ' 所得段階別集計表　調定額　総括表　支所
            FD.DNCIS21(STUKI, ETUKI)
            ' 所得段階別集計表　（1)再掲は除く
            FD.DNCIS22(STUKI, ETUKI)
            ' 所得段階別集計表　（2)再掲のみ
            FD.DNCIS23(STUKI, ETUKI)
            ' 退ss一 単身世帯所得段階別集計表　(1)
            FD.DNCIS24(STUKI, ETUKI)
            ' 退ss一 単身世帯所得段階別集計表　(2)
            FD.DNCIS25(STUKI, ETUKI)
            ' 退s一 所得段階別集計表　（１）
            FD.DNCIS26(STUKI, ETUKI)
            ' 退s一 所得段階別集計表　（２）
            FD.DNCIS27(STUKI, ETUKI)
            ' 退ss一 単身世帯所得段階別集計表　(2)　その2
            FD.DNCIS28(STUKI, ETUKI)
            ' 退s一 所得段階別集計表　（２）　その2
            FD.DNCIS29(STUKI, ETUKI)
            ' 国保・介護納付金課税額集計表
            FD.DNCIS30(STUKI, ETUKI)
            ' 国保・介護納付金課税額集計表　（その２）
            FD.DNCIS31(STUKI, ETUKI)
            ' 所得段階別集計表(その２)　前年度
            FD.DNCIS32(STUKI, ETUKI)
            ' 所得段階別集計表　（１）　固有世帯（その２）
            FD.DNCIS33(STUKI, ETUKI)
            ' 所得段階別集計表　（２）　固有世帯（その２）
            FD.DNCIS34(STUKI, ETUKI)
            ' 一般所得段階別集計表　加入者数　（１）
            FD.DNCIS35(STUKI, ETUKI)
            ' 一般所得段階別集計表　加入者数　（２）
            FD.DNCIS36(STUKI, ETUKI)
            ' 一般所得段階別集計表　加入者数　（３）
            FD.DNCIS37(STUKI, ETUKI)
            ' 一般所得段階別調定額　（１）
            FD.DNCIS38(STUKI, ETUKI)
            ' 一般所得段階別調定額　（２）
            FD.DNCIS39(STUKI, ETUKI)
            ' 一般所得段階別調定額　（３）
            FD.DNCIS40(STUKI, ETUKI)
            ' 一般所得段階別集計表　（２）　固有世帯（その２）
            FD.DNCIS41(STUKI, ETUKI)
            ' 退一　一般所得段階別集計表　加入者数　（２）
            FD.DNCIS42(STUKI, ETUKI)
            ' 退一　一般所得段階別集計表　加入者数　（３）
            FD.DNCIS43(STUKI, ETUKI)
            ' 退一　一般所得段階別集計表　調定額　（２）
            FD.DNCIS44(STUKI, ETUKI)
            ' 退一　一般所得段階別集計表　調定額　（３）
            FD.DNCIS45(STUKI, ETUKI)
            ' 所得段階別集計表（１）　（その２）　調定額　総括表　（印刷制御）
            FD.DNCSIC0()
            ' 所得段階別集計表（１）　（その２）　調定額　総括表　（印刷制御）
            FD.DNCSIC2()
            ' 所得段階別集計表（２）　調定額　総括表　（印刷制御）
            FD.DNCSIC3()
            ' 所得段階別集計表（２）　（その２）　調定額　総括表　（印刷制御）
            FD.DNCSIC4()
            ' 所得段階別集計表（２）　（その２）　調定額　総括表　（印刷制御）
            FD.DNCSIC5()

            ' 退二
            ' 医療給付費分・後期高齢者支援金等分所得段階別加入者数
            FD.DNEIS01(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分所得段階別被保険者数
            FD.DNEIS02(STUKI, ETUKI)
            ' 介護納付金課税分所得段階別加入者数
            FD.DNEIS03(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分調定額
            FD.DNEIS04(STUKI, ETUKI)
            ' 介護納付金課税分調定額
            FD.DNEIS05(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（１）
            FD.DNEIS06(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（１）
            FD.DNEIS07(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）
            FD.DNEIS08(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（２）
            FD.DNEIS09(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（２）
            FD.DNEIS10(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）
            FD.DNEIS11(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（１）
            FD.DNEIS12(STUKI, ETUKI)
            ' 医療・後期　総括表　均等
            FD.DNEIS13(STUKI, ETUKI)

            '2018年度（平成30年度税制改正対応）
            If STUKI >= "2018/01/01" Then
                ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（２）　均等
                FD.DNEIS14(STUKI, ETUKI)
                ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表 均等割　総括表
                FD.DNEIS15(STUKI, ETUKI)
            End If

            ' 後期　所得段階別集計表（１）
            FD.DNESIE0()

            '2018年度（平成30年度税制改正対応）
            If STUKI >= "2018/01/01" Then
                ' 平等割減額　集計表　半角横実行・２８年度改正「YES」      
                FD.DNEISK01(STUKI, ETUKI)
                ' 平等割増額　調定額　半角横実行・２８年度改正「YES」      
                FD.DNEISK02(STUKI, ETUKI)
                ' 平等割増額　加入者数　半角横実行・２８年度改正「YES」      
                FD.DNEISK04(STUKI, ETUKI)
                ' 平等割減額　集計表　半角横実行・２８年度改正「YES」      
                FD.DNEISK15(STUKI, ETUKI)
                ' 平等割増額　調定額　半角横実行・２８年度改正「YES」      
                FD.DNEISK16(STUKI, ETUKI)
                FD.DNESIE0K()
            End If

            ' 退高　所得段階別集計表　（１）
            FD.DNE2IS01(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（１）
            FD.DNE2IS07(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）
            FD.DNE2IS08(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）
            FD.DNE2IS09(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）　１割軽減
            FD.DNE2IS12(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）　１割軽減
            FD.DNE2SIE2()

            ' 出高　所得段階別集計表　（１）
            FD.DNE3IS01(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（１）
            FD.DNE3IS07(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）
            FD.DNE3IS08(STUKI, ETUKI)
            ' 退高　所得段階別集計表　（２）
            FD.DNE3IS09(STUKI, ETUKI)
            ' 出高　所得段階別集計表　（２）　１割軽減
            FD.DNE3IS13(STUKI, ETUKI)
            ' 出高　所得段階別集計表　（２）　１割軽減
            FD.DNE3IS14(STUKI, ETUKI)
            ' 出高　所得段階別集計表　（２）　１割軽減
            FD.DNE3SIE3()

            ' 退二
            ' 医療給付費分・後期高齢者支援金等分所得段階別加入者数
            FD.DNFIS001(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分所得段階別被保険者数
            FD.DNFIS002(STUKI, ETUKI)
            ' 介護納付金課税分所得段階別加入者数
            FD.DNFIS003(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分調定額
            FD.DNFIS004(STUKI, ETUKI)
            ' 介護納付金課税分調定額
            FD.DNFIS005(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（１）
            FD.DNFIS01(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（１）
            FD.DNFIS02(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）
            FD.DNFIS03(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（２）
            FD.DNFIS04(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（２）
            FD.DNFIS05(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）
            FD.DNFIS06(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（１）
            FD.DNFIS07(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（２）
            FD.DNFIS08(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）
            FD.DNFIS09(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）
            FD.DNFIS10(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（１）　集合
            FD.DNFIS11(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（１）　集合
            FD.DNFIS12(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）　集合
            FD.DNFIS13(STUKI, ETUKI)
            ' 医療給付費分 所得段階別集計表（２）　集合
            FD.DNFIS14(STUKI, ETUKI)
            ' 後期高齢者支援金等分 所得段階別集計表（２）　集合
            FD.DNFIS15(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）　集合
            FD.DNFIS16(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（１）　集合
            FD.DNFIS17(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（１）　集合
            FD.DNFIS18(STUKI, ETUKI)
            ' 医療給付費分・後期高齢者支援金等分 所得段階別集計表　（２）　集合
            FD.DNFIS19(STUKI, ETUKI)
            ' 介護給付金分 所得段階別集計表　（２）　集合
            FD.DNFIS20(STUKI, ETUKI)
            ' 医療・後期　所得段階別集計表
            FD.DNFIS21(STUKI, ETUKI)
            ' 介護　所得段階別集計表
            FD.DNFIS22(STUKI, ETUKI)

            ' 医療給付費分　集計表　軽減・退職を除く
            FD.DNFIS23(STUKI, ETUKI)

            ' 医療給付費分　集計表　均等
            FD.DNFIS24(STUKI, ETUKI)
            ' 医療給付費分　集計表　均等
            FD.DNFIS25(STUKI, ETUKI)
            ' 医療給付費分　集計表　均等
            FD.DNFIS26(STUKI, ETUKI)
            ' 医療給付費分　集計表　均等
            FD.DNFIS27(STUKI, ETUKI)
            ' 医療給付費分　集計表　均等　軽減
            FD.DNFIS28(STUKI, ETUKI)
            ' 後期高齢者支援金等分　集計表　均等
            FD.DNFIS29(STUKI, ETUKI)
            ' 後期高齢者支援金等分　集計表　均等
            FD.DNFIS30(STUKI, ETUKI)
            ' 後期高齢者支援金等分　集計表　均等
            FD.DNFIS31(STUKI, ETUKI)
            ' 後期高齢者支援金等分　集計表　均等
            FD.DNFIS32(STUKI, ETUKI)
            ' 後期高齢者支援金等分　集計表　均等　軽減
            FD.DNFIS33(STUKI, ETUKI)

            ' 介護給付金分の被保険者及び調定額より算定される所得割額　集計表　均等
            FD.DNFIS34(STUKI, ETUKI)
            ' 介護給付金分の被保険者及び調定額より算定される所得割額　集計表　均等
            FD.DNFIS35(STUKI, ETUKI)
            ' 介護給付金分の被保険者及び調定額より算定される所得割額　集計表　均等
            FD.DNFIS36(STUKI, ETUKI)
            ' 介護給付金分の被保険者及び調定額より算定される所得割額　集計表　均等
            FD.DNFIS37(STUKI, ETUKI)
            FD.DNFIS38(STUKI, ETUKI)
            FD.DNFIS39(STUKI, ETUKI)
            FD.DNFIS40(STUKI, ETUKI)
            ' 所得段階別集計表（１）　（その２）　調定額　総括表　（印刷制御）
            FD.DNFSIF0()
            ' 所得段階別集計表（１）　（その２）　調定額　総括表　（印刷制御）
            FD.DNFSIF2()
            ' 所得段階別集計表（２）　調定額　総括表　（印刷制御）
            FD.DNFSIF3()
            ' 所得段階別集計表（２）　（その２）　調定額　総括表　（印刷制御）
            FD.DNFSIF4()
            FD.DNFSIF5()

            FD.FDNVIS012(STUKI, ETUKI)
            FD.FDNVIS022(STUKI, ETUKI)
            FD.FDNVIS032(STUKI, ETUKI)
            FD.FDNVIS043(STUKI, ETUKI)
            FD.FDNVIS052(STUKI, ETUKI)
            FD.FDNVIS073(STUKI, ETUKI)
            FD.FDNVIS083(STUKI, ETUKI)
            FD.FDNVIS103()
            FD.FDNNIS012(STUKI, ETUKI)
            FD.FDNNIS022(STUKI, ETUKI)
            FD.FDNNIS033(STUKI, ETUKI)
            FD.FDNNIS044(STUKI, ETUKI)
            FD.FDNNIS052(STUKI, ETUKI)
            FD.FDNNIS075(STUKI, ETUKI)
            FD.FDNNIS084(STUKI, ETUKI)
            FD.FDNNIS09()
            ' 保険料減免　既存
            FD.FDNWIS001(STUKI, ETUKI)
            ' 保険料減免　概要
            FD.FDNWIS002(STUKI, ETUKI)
            ' 保険料減免　差引
            FD.FDNWIS003(STUKI, ETUKI)
            ' 保険料減免　比較
            FD.FDNWIS004(STUKI, ETUKI)
            ' 保険料減免　総括

            '2019年度
            FD.FDNWIS005(STUKI, ETUKI)
            ' These run for every period whatever STUKI is. Only the blocks guarded by the 2018
            ' comparison depend on the date.
            FD.FDNWIS007(STUKI, ETUKI)
            FD.FDNWIS008()


            ' 国保・後期あて名毎集計表
            FD.FDNMIS01(STUKI, ETUKI)
            ' 通算被保険者数等処理報告書その１
            FD.FDNMIS02(STUKI, ETUKI)
            ' 通算被保険者数等処理報告書その２
            FD.FDNMIS03(STUKI, ETUKI)
            ' 一世帯あたり平等割額の算定に用いる世帯数及び被保険者数　3.4(1)与020
            FD.FDNMIS04(STUKI, ETUKI)
            ' 一世帯あたり平等割額の算定に用いる世帯数及び被保険者数　3.4(2)与020　支所
            FD.FDNMIS05(STUKI, ETUKI)
            ' 一世帯あたり平等割額の算定に用いる世帯数及び被保険者数　3.4(1)与020　支所
            FD.FDNMIS06(STUKI, ETUKI)
            ' 一世帯あたり平等割額の算定に用いる世帯数及び被保険者数　3.4(2)与020　支所
            FD.FDNMIS07(STUKI, ETUKI)
            ' 軽減世帯ファイル作成処理一覧表
            FD.FDNMIS08(STUKI, ETUKI)
            ' 基金頭割分納付金　世帯数及び被保険者数集計表
            FD.FDNMIS09()
            ' 出力処理一般（０１）　国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書
            FD.FDNUIS01(STUKI, ETUKI)
            '   国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書　一般被保険者　介護該当者
            FD.FDNUIS02(STUKI, ETUKI)
            FD.FDNUIS03(STUKI, ETUKI)
            '   国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書　一般被保険者　介護非該当者（４枚目）
            FD.FDNUIS04(STUKI, ETUKI)
            '   国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書　一般被保険者　介護非該当者（５枚目）
            FD.FDNUIS05(STUKI, ETUKI)
            '   国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書　特１１月特徴
            FD.FDNUIS06(STUKI, ETUKI)
            '   国三連・業務別・国保具体納期:国民健康保険料　市民税・都民税と分離　納付書　一般被保険者　介護該当者（１枚目）
            FD.FDNUIS07(STUKI, ETUKI)
            '   国保料・後期高齢者支援金等特別徴収全期税額一覧表
            FD.FDNUIS08()


            ' Set only after the last call returns. An exception in any call stops the calls after
            ' it, and nothing earlier calls wrote is undone here.
            IN_TENKAI = True
        Catch ex As Exception
            ' The inner exception is kept, and the prefix names this step in the message.
            Throw New Exception("IN_TENKAI " + ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' For each selected row of SRTWKDSP (SEL=1, YMKIND='2'), recalculates reduction counts for
    ''' divisions 30, 32, 33, 34 and 35 of that year, TCD and HCD. Returns True or throws.
    ''' </summary>
    Public Function FDNTAN作4() As Boolean
        Dim CN As New OdbcDbIf
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim MAP As New TanClass()
        Dim stn = False
        Dim okflg = False

        Try

            sql = ""
            sql &= " SELECT * FROM SRTWKDSP"
            sql &= "  WHERE SEL=1 AND YMKIND='2'"

            ' okflg is set only after Connect succeeds, so Finally disconnects only a connection
            ' that opened. stn is set only after BeginTransaction, so Catch rolls back only a
            ' transaction that began.
            CN.Connect("kokuho")
            okflg = True
            CN.BeginTransaction()
            stn = True
            dr = CN.ExecuteSql2(sql)

            ' With no selected rows the loop is skipped, the empty transaction still commits, and
            ' the function returns True.
            If dr.HasRows = True Then

                ' 年度 is parsed with Date.Parse and rewritten as yyyy/MM/dd, e.g. "2019/04/01". A
                ' value Date.Parse cannot read throws, and the run is rolled back.
                Do While dr.Read = True
                    Dim msgarry(99) As String
                    '***************************************************************
                    '帳票フォーム出力
                    '***************************************************************

                    Dim nd As String = Date.Parse(dr.Item("年度")).ToString("yyyy/MM/dd")

                    '30:軽減措置42（1）
                    Call MAP.TTAN更新3(0, nd, CInt(dr.Item("TCD")), CInt(dr.Item("HCD")), 30, 0)
                    '32:軽減措置42（2）02
                    Call MAP.TTAN更新3(0, nd, CInt(dr.Item("TCD")), CInt(dr.Item("HCD")), 32, 0)
                    '33:軽減措置42（2）04
                    Call MAP.TTAN更新3(0, nd, CInt(dr.Item("TCD")), CInt(dr.Item("HCD")), 33, 0)
                    '34:軽減措置42（2）05
                    Call MAP.TTAN更新3(0, nd, CInt(dr.Item("TCD")), CInt(dr.Item("HCD")), 34, 0)
                    '35:軽減措置42（2）06
                    Call MAP.TTAN更新3(0, nd, CInt(dr.Item("TCD")), CInt(dr.Item("HCD")), 35, 0)

                Loop

            End If

            CN.CommitTransaction()

            ' Cleared right after the commit, so a failure after this point does not try to roll
            ' back a committed transaction.
            stn = False

            dr.Dispose()

        Catch ex As Exception
            If stn = True Then

                stn = False

                CN.RollbackTransaction()

            End If

            ' Wraps the error with the method name and keeps the original as the inner exception.
            Throw New Exception(" FDNTAN作4 " + ex.Message, ex)

        Finally
            ' Runs on both the success and the failure path.
            If okflg = True Then
                CN.Disconnect()
                CN.Dispose()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For each selected office and year, marks the DIV 3 row of 東単状況F complete when no reduction
    ''' entries exist in 東単有無表. All stage flags are set to 1, ﾁｪｯｸ未F to 0, and the check and print
    ''' stamps to now. Returns True or throws.
    ''' </summary>
    Public Function FDNTS作2() As Boolean
        Dim CN As New OdbcDbIf
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim stn = False
        Dim okflg = False

        Try

            sql = ""
            sql &= " SELECT * FROM SRTWKDSP"
            sql &= "  WHERE SEL=1 AND YMKIND='2'"

            CN.Connect("kokuho")
            okflg = True
            CN.BeginTransaction()
            ' Every UPDATE and INSERT below, for all selected rows, runs inside this one
            ' transaction on CN.
            stn = True
            dr = CN.ExecuteSql2(sql)

            If dr.HasRows = True Then

                Do While dr.Read = True
                    Dim msgarry(99) As String
                    '***************************************************************
                    '帳票フォーム出力
                    '***************************************************************

                    Dim nd As String = Date.Parse(dr.Item("年度")).ToString("yyyy/MM/dd")

                    ' All five reduction divisions (30, 32, 33, 34, 35) must give 0 before the
                    ' year is marked complete. And does not short-circuit, so all five Refer2
                    ' queries run for every row, even after one of them is nonzero.
                    If Refer2(CN, "東単有無表", "TOTAL", "NENDO='" & nd & "' AND TCD=" & dr.Item("tcd") & " AND HCD=" & dr.Item("hcd") & " AND DIV=30") = 0 And _
                       Refer2(CN, "東単有無表", "TOTAL", "NENDO='" & nd & "' AND TCD=" & dr.Item("tcd") & " AND HCD=" & dr.Item("hcd") & " AND DIV=32") = 0 And _
                       Refer2(CN, "東単有無表", "TOTAL", "NENDO='" & nd & "' AND TCD=" & dr.Item("tcd") & " AND HCD=" & dr.Item("hcd") & " AND DIV=33") = 0 And _
                       Refer2(CN, "東単有無表", "TOTAL", "NENDO='" & nd & "' AND TCD=" & dr.Item("tcd") & " AND HCD=" & dr.Item("hcd") & " AND DIV=34") = 0 And _
                       Refer2(CN, "東単有無表", "TOTAL", "NENDO='" & nd & "' AND TCD=" & dr.Item("tcd") & " AND HCD=" & dr.Item("hcd") & " AND DIV=35") = 0 Then

                        ' The SET also writes NENDO, TCD, HCD and DIV back to the values the WHERE
                        ' matches (DIV=03 is the number 3), so the key never changes. Only TUKI is
                        ' cleared to NULL and the status columns are overwritten.
                        sql = ""
                        sql &= "UPDATE 東単状況F"
                        sql &= "   SET NENDO = '" & nd & "'"
                        sql &= "  ,TUKI=NULL"
                        sql &= "  ,TCD =" & dr.Item("TCD")
                        sql &= "  ,HCD =" & dr.Item("hcd")
                        sql &= "  ,DIV=03"
                        sql &= "  ,前処理F=1"
                        sql &= "  ,画面F=1"
                        sql &= "  ,更新F=1"
                        sql &= "  ,ﾁｪｯｸF=1"
                        sql &= "  ,ﾁｪｯｸ未F=0"
                        sql &= "  ,印刷F=1"
                        sql &= "  ,集計F=1"
                        sql &= "  ,ＦＤF=1"
                        sql &= "  ,完了F=1"
                        ' Date.Today and ToLongTimeString are formatted with the server's current
                        ' culture, so the stored text follows its regional settings. DateTime.Now
                        ' is read separately for the check time and the print time, so the two can
                        ' differ by a second when a second boundary falls between them.
                        sql &= "  ,ﾁｪｯｸ日付='" & Date.Today & "'"
                        sql &= "  ,ﾁｪｯｸ時間='" & DateTime.Now.ToLongTimeString & "'"
                        sql &= "  ,印刷日付='" & Date.Today & "'"
                        sql &= "  ,印刷時間='" & DateTime.Now.ToLongTimeString & "'"
                        sql &= "  WHERE NENDO='" & nd & "'"
                        sql &= "    AND TCD =" & dr.Item("TCD")
                        sql &= "    AND HCD =" & dr.Item("hcd")
                        sql &= "    AND DIV = 3"

                        ' When the update returns 0, the row is inserted with the same values. The
                        ' two statements must stay in step: a flag or column changed in the UPDATE
                        ' has to change in the INSERT as well.
                        If CN.ExecuteSql5(sql) = 0 Then
                            sql = ""
                            sql &= "INSERT INTO 東単状況F"
                            sql &= "  ("
                            sql &= "   NENDO"
                            sql &= "  ,TUKI"
                            sql &= "  ,TCD"
                            sql &= "  ,HCD"
                            sql &= "  ,DIV"
                            sql &= "  ,前処理F"
                            sql &= "  ,画面F"
                            sql &= "  ,更新F"
                            sql &= "  ,ﾁｪｯｸF"
                            sql &= "  ,ﾁｪｯｸ未F"
                            sql &= "  ,印刷F"
                            sql &= "  ,集計F"
                            sql &= "  ,ＦＤF"
                            sql &= "  ,完了F"
                            sql &= "  ,ﾁｪｯｸ日付"
                            sql &= "  ,ﾁｪｯｸ時間"
                            sql &= "  ,印刷日付"
                            sql &= "  ,印刷時間"
                            sql &= ") Values  ("
                            ' Values follow the column list above one for one. The tenth value, 0,
                            ' is ﾁｪｯｸ未F. Every other flag is 1, and DIV is 3 as in the update.
                            sql &= "'" & nd & "'"
                            sql &= ",NULL"
                            sql &= "," & dr.Item("TCD")
                            sql &= "," & dr.Item("hcd")
                            sql &= ",3"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",0"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",1"
                            sql &= ",'" & Date.Today & "'"
                            sql &= ",'" & DateTime.Now.ToLongTimeString & "'"
                            sql &= ",'" & Date.Today & "'"
                            sql &= ",'" & DateTime.Now.ToLongTimeString & "'"
                            sql &= ")"
                            CN.ExecuteSql5(sql)
                        End If
                    End If
                Loop

            End If

            ' One commit covers every row. A failure on any row rolls back the status rows already
            ' written for the earlier ones.
            CN.CommitTransaction()

            ' Cleared after the commit so the Catch below never rolls back committed work.
            stn = False

            dr.Dispose()

        Catch ex As Exception
            If stn = True Then

                stn = False

                CN.RollbackTransaction()

            End If

            ' Wraps the error with the method name and keeps the original as the inner exception.
            Throw New Exception("FDNTS作2 " + ex.Message, ex)

        Finally
            If okflg = True Then
                CN.Disconnect()
                CN.Dispose()
            End If
        End Try

        Return True
    End Function

#Region "存在チェック"
    ''' <summary>
    ''' Checks whether pTable has a row whose pItem equals pData, with pCond appended after AND when
    ''' it is not empty. With pKbn = 1 the result is True when such a row exists. With any other
    ''' pKbn the result is inverted and is True only when no row matches.
    ''' </summary>
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String,
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""

        ' The string overload puts pData in single quotes. pItem, pTable and pCond are inserted
        ' into the statement as given.
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= '" & pData & "'"
        If pCond <> "" Then
            sql &= " AND " & pCond
        End If
        sql &= ";"

        Try
            dr = DBC.ExecuteSql2(sql)

            ' Only the presence of a row matters; the value read is not used.
            If dr.HasRows = True Then
                dr.Read()
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            ' Finally still runs after Exit Function, so the reader is disposed on this path too.
            Exit Function

        Catch ex As Exception
            ' The Exist1, Exist2 and Exist3 prefixes tell which overload failed.
            Throw New Exception("Exist1 " + ex.Message, ex)
        Finally
            ' dr stays Nothing when ExecuteSql2 throws, so Dispose is skipped in that case.
            If IsNothing(dr) = False Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same rule as the string overload, but pData is written without quotes, for numeric columns.
    ''' </summary>
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String,
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData
        If pCond <> "" Then
            sql &= " AND " & pCond
        End If
        sql &= ";"

        Try
            dr = DBC.ExecuteSql2(sql)

            If dr.HasRows = True Then
                dr.Read()
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            Exit Function

        Catch ex As Exception
            Throw New Exception("Exist2 " + ex.Message, ex)
        Finally
            If IsNothing(dr) = False Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same rule, for Decimal keys. The number is turned into text with the current culture, so
    ''' 12.5 is written as 12.5 only where the decimal separator is a period.
    ''' </summary>
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String,
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""

        ' The value is unquoted, so the column must compare as a number.
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData
        If pCond <> "" Then
            sql &= " AND " & pCond
        End If
        sql &= ";"

        Try
            dr = DBC.ExecuteSql2(sql)

            If dr.HasRows = True Then
                dr.Read()
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            Exit Function

        Catch ex As Exception
            Throw New Exception("Exist3 " + ex.Message, ex)
        Finally
            If IsNothing(dr) = False Then
                dr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
End Namespace
