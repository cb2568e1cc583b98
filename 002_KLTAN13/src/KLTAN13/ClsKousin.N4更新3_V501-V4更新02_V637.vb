' Computes a set of Decimal figures, each by calling Refer3 or Refer2 with a source name, a column
' name and a filter string, and adding the results together where several sources take part. Every
' filter is built from the same four members (gikbn1, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ),
' which are read at call time. Those members must therefore hold the intended values before any
' function here runs. The functions keep no state of their own, so they can be called in any
' order. Within each group only the numeric suffix of the column name changes, in step with the
' function's own suffix.
Namespace KLTAN13
Partial Public Class ClsKousin
    ''' <summary>
    ''' N4更新3_V501 adds three values for column suffix 191, one each from N01_01, N02_01 and N03_01.
    ''' V502 to V505 repeat this pattern for suffixes 192 to 195.
    ''' </summary>
    Public Function N4更新3_V501() As Decimal
        ' The leading 0 starts the continued chain of + terms, so each Refer3 term can sit on its
        ' own line, and the returned value equals the three results added. N01_01 is filtered to
        ' DIV 3 and 4 only, while the other two sources take DIV 1 through 4. TUKI is compared
        ' against gﾈﾝｹﾞﾂ wrapped in single quotes, but the 区分, TCD and HCD values are inserted as
        ' bare text, so those three must read as numbers inside the filter.
        Return 0 _
           + Refer3("N01_01", "NN1_191", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N02_01", "NN2_191", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N03_01", "NN3_191", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Same three-source sum as V501, for column suffix 192. The DIV ranges match the sibling
    ''' functions and would need to change together with them.
    ''' </summary>
    Public Function N4更新3_V502() As Decimal
        ' Example of the first assembled filter: with gikbn1 as 2 and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ as 7 it reads
        ' "DIV >= 3 and DIV <= 4 and 区分 = 2 and TCD = … and HCD = 7 and TUKI = '…'". The trailing
        ' and leading spaces in each fragment keep the joined tokens apart.
        Return 0 _
           + Refer3("N01_01", "NN1_192", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N02_01", "NN2_192", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N03_01", "NN3_192", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for column suffix 193, using the same DIV split: 3 to 4 for N01_01, and 1
    ''' to 4 for N02_01 and N03_01.
    ''' </summary>
    Public Function N4更新3_V503() As Decimal
        ' The three terms differ only in source name, column prefix (NN1, NN2 or NN3) and the
        ' lower DIV bound. Everything else in their filters is identical.
        Return 0 _
           + Refer3("N01_01", "NN1_193", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N02_01", "NN2_193", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N03_01", "NN3_193", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for column suffix 194.
    ''' </summary>
    Public Function N4更新3_V504() As Decimal
        ' Each Refer3 call receives its own copy of the filter text. A change to any shared clause
        ' has to be made in all three terms, or the sources will select rows on different terms
        ' beyond DIV.
        Return 0 _
           + Refer3("N01_01", "NN1_194", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N02_01", "NN2_194", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N03_01", "NN3_194", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for column suffix 195, the last of the 19x run.
    ''' </summary>
    Public Function N4更新3_V505() As Decimal
        ' With DIV ranges of 3–4, 1–4 and 1–4, a row with DIV 4 can contribute from all three
        ' sources. A row with DIV 1 contributes only from N02_01 and N03_01, and a row with DIV 5
        ' contributes from none of them.
        Return 0 _
           + Refer3("N01_01", "NN1_195", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N02_01", "NN2_195", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("N03_01", "NN3_195", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' N4更新3_V601 returns a single Refer2 result from N01_05, column NN1_501. V602 to V605 do the
    ''' same for columns NN1_502 to NN1_505.
    ''' </summary>
    Public Function N4更新3_V601() As Decimal
        ' The filter requires DIV to equal 5 exactly, which is the one DIV value that none of the
        ' Refer3 sums in this file accept. With only one term there is no 0 + chain, and the
        ' Refer2 result is returned as the Decimal directly.
        Return Refer2("N01_05", "NN1_501", "DIV = 5 " &
                                     "and 区分 = " & gikbn1 &
                                     " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                     " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                     " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Single Refer2 lookup on NN1_502 with the DIV = 5 filter.
    ''' </summary>
    Public Function N4更新3_V602() As Decimal
        Return Refer2("N01_05", "NN1_502", "DIV = 5 " &
                                     "and 区分 = " & gikbn1 &
                                     " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                     " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                     " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Single Refer2 lookup on NN1_503 with the DIV = 5 filter.
    ''' </summary>
    Public Function N4更新3_V603() As Decimal
        Return Refer2("N01_05", "NN1_503", "DIV = 5 " &
                                     "and 区分 = " & gikbn1 &
                                     " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                     " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                     " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Single Refer2 lookup on NN1_504 with the DIV = 5 filter.
    ''' </summary>
    Public Function N4更新3_V604() As Decimal
        Return Refer2("N01_05", "NN1_504", "DIV = 5 " &
                                     "and 区分 = " & gikbn1 &
                                     " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                     " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                     " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Single Refer2 lookup on NN1_505, the last of the 50x run.
    ''' </summary>
    Public Function N4更新3_V605() As Decimal
        Return Refer2("N01_05", "NN1_505", "DIV = 5 " &
                                     "and 区分 = " & gikbn1 &
                                     " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                     " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                     " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function

    ''' <summary>
    ''' V4更新02_V631 sums column suffix 221 across V01_01, V02_01 and V03_01. V632 to V637 follow the
    ''' same pattern with suffixes 222 to 227.
    ''' </summary>
    Public Function V4更新02_V631() As Decimal
        ' Unlike the N group, the middle source V02_01 is limited to DIV 1 through 3. Rows with
        ' DIV 4 therefore count from V01_01 and V03_01 but not from V02_01. DIV 3 is the only
        ' value that all three sources accept.
        Return 0 _
          + Refer3("V01_01", "VN1_221", "DIV >= 3 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V02_01", "VN2_221", "DIV >= 1 and DIV <= 3 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V03_01", "VN3_221", "DIV >= 1 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 222, with the V-group DIV ranges of 3–4, 1–3 and 1–4.
    ''' </summary>
    Public Function V4更新02_V632() As Decimal
        ' The column prefixes VN1, VN2 and VN3 pair with the sources V01_01, V02_01 and V03_01 in
        ' that order. Swapping one term's source without its prefix would read a column from the
        ' wrong source.
        Return 0 _
          + Refer3("V01_01", "VN1_222", "DIV >= 3 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V02_01", "VN2_222", "DIV >= 1 and DIV <= 3 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V03_01", "VN3_222", "DIV >= 1 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 223.
    ''' </summary>
    Public Function V4更新02_V633() As Decimal
        ' Example: if gﾈﾝｹﾞﾂ holds the text T, each clause ends in "TUKI = 'T'", so TUKI is
        ' matched as a quoted literal rather than as a number.
        Return 0 _
          + Refer3("V01_01", "VN1_223", "DIV >= 3 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V02_01", "VN2_223", "DIV >= 1 and DIV <= 3 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
          + Refer3("V03_01", "VN3_223", "DIV >= 1 and DIV <= 4 " &
                        "and 区分 = " & gikbn1 &
                        " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 224, using the same filters as V631.
    ''' </summary>
    Public Function V4更新02_V634() As Decimal
        Return 0 _
           + Refer3("V01_01", "VN1_224", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V02_01", "VN2_224", "DIV >= 1 and DIV <= 3 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V03_01", "VN3_224", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 225.
    ''' </summary>
    Public Function V4更新02_V635() As Decimal
        ' Only the trailing digit of each column name distinguishes this function from its
        ' neighbours. The source names, DIV bounds and shared members stay the same across V631 to
        ' V637.
        Return 0 _
           + Refer3("V01_01", "VN1_225", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V02_01", "VN2_225", "DIV >= 1 and DIV <= 3 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V03_01", "VN3_225", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 226.
    ''' </summary>
    Public Function V4更新02_V636() As Decimal
        Return 0 _
           + Refer3("V01_01", "VN1_226", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V02_01", "VN2_226", "DIV >= 1 and DIV <= 3 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V03_01", "VN3_226", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function
    ''' <summary>
    ''' Three-source sum for suffix 227, closing the V63x run with the same DIV ranges of 3–4, 1–3
    ''' and 1–4.
    ''' </summary>
    Public Function V4更新02_V637() As Decimal
        ' The value reflects the four shared members as they stand at the moment of the call.
        ' Calling again after any of them changes builds new filters and can return a different
        ' sum.
        Return 0 _
           + Refer3("V01_01", "VN1_227", "DIV >= 3 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V02_01", "VN2_227", "DIV >= 1 and DIV <= 3 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "") _
           + Refer3("V03_01", "VN3_227", "DIV >= 1 and DIV <= 4 " &
                         "and 区分 = " & gikbn1 &
                         " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                         " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                         " and TUKI = " & "'" & gﾈﾝｹﾞﾂ & "'", "")
    End Function

End Class
End Namespace
