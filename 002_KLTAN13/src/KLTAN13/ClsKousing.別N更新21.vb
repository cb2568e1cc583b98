' Recomputes the four total columns N_91A to N_94A for 別表N rows and writes each row back. 別N更新21
' selects the rows that match the class-level keys gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ plus
' the given category. For each row it zeroes some column groups according to gikbn1, sums matching
' positions across the groups, and issues one UPDATE keyed by PKSEQ. The three key fields must be
' set before the call, and all database work goes through the shared db object. Option Strict Off
' is what lets the Object values from the reader be assigned to Decimal variables without explicit
' conversion.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports System.Math


Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' Returns True once every matching row has been rewritten, including when no row matches. Any
    ''' failure is rethrown as an exception, so the function never returns False. gikbn1 does two
    ''' jobs: it filters the rows by 区分, and it decides which column groups keep their values and so
    ''' feed into the totals.
    ''' </summary>
    Public Function 別N更新21(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if the
        ' query itself throws.
        Dim RdMX As Odbc.OdbcDataReader = Nothing
        Dim MySelect As String = ""              'ＳＱＬ文字列格納
        Dim MySQL As String = ""                 'ＳＱＬ文字列格納


        '別N
        MySelect = MySelect & "select "
        ' Every column gets a tb1_ alias and the loop reads values by these aliases. Renaming an
        ' alias here means changing the matching RdMX lookup as well.
        MySelect = MySelect & " tb1.PKSEQ as tb1_PKSEQ"
        MySelect = MySelect & ",tb1.NENDO as tb1_NENDO"
        MySelect = MySelect & ",tb1.TUKI as tb1_TUKI"
        MySelect = MySelect & ",tb1.TCD as tb1_TCD"
        MySelect = MySelect & ",tb1.HCD as tb1_HCD"
        MySelect = MySelect & ",tb1.DIV as tb1_DIV"
        MySelect = MySelect & ",tb1.CHKKEY as tb1_CHKKEY"
        MySelect = MySelect & ",tb1.N_2 as tb1_N_2"
        MySelect = MySelect & ",tb1.N_3 as tb1_N_3"
        MySelect = MySelect & ",tb1.N_4 as tb1_N_4"
        MySelect = MySelect & ",tb1.N_5 as tb1_N_5"
        MySelect = MySelect & ",tb1.N_12 as tb1_N_12"
        MySelect = MySelect & ",tb1.N_13 as tb1_N_13"
        MySelect = MySelect & ",tb1.N_14 as tb1_N_14"
        MySelect = MySelect & ",tb1.N_15 as tb1_N_15"
        MySelect = MySelect & ",tb1.N_22 as tb1_N_22"
        MySelect = MySelect & ",tb1.N_23 as tb1_N_23"
        MySelect = MySelect & ",tb1.N_24 as tb1_N_24"
        MySelect = MySelect & ",tb1.N_25 as tb1_N_25"
        MySelect = MySelect & ",tb1.N_32 as tb1_N_32"
        MySelect = MySelect & ",tb1.N_33 as tb1_N_33"
        MySelect = MySelect & ",tb1.N_34 as tb1_N_34"
        MySelect = MySelect & ",tb1.N_35 as tb1_N_35"
        MySelect = MySelect & ",tb1.N_42 as tb1_N_42"
        MySelect = MySelect & ",tb1.N_43 as tb1_N_43"
        MySelect = MySelect & ",tb1.N_44 as tb1_N_44"
        MySelect = MySelect & ",tb1.N_45 as tb1_N_45"
        MySelect = MySelect & ",tb1.N_61A as tb1_N_61A"
        MySelect = MySelect & ",tb1.N_62A as tb1_N_62A"
        MySelect = MySelect & ",tb1.N_63A as tb1_N_63A"
        MySelect = MySelect & ",tb1.N_64A as tb1_N_64A"
        MySelect = MySelect & ",tb1.N_102 as tb1_N_102"
        MySelect = MySelect & ",tb1.N_103 as tb1_N_103"
        MySelect = MySelect & ",tb1.N_104 as tb1_N_104"
        MySelect = MySelect & ",tb1.N_105 as tb1_N_105"
        MySelect = MySelect & ",tb1.N_52 as tb1_N_52"
        MySelect = MySelect & ",tb1.N_53 as tb1_N_53"
        MySelect = MySelect & ",tb1.N_54 as tb1_N_54"
        MySelect = MySelect & ",tb1.N_55 as tb1_N_55"
        MySelect = MySelect & ",tb1.N_62 as tb1_N_62"
        MySelect = MySelect & ",tb1.N_63 as tb1_N_63"
        MySelect = MySelect & ",tb1.N_64 as tb1_N_64"
        MySelect = MySelect & ",tb1.N_65 as tb1_N_65"
        MySelect = MySelect & ",tb1.N_72 as tb1_N_72"
        MySelect = MySelect & ",tb1.N_73 as tb1_N_73"
        MySelect = MySelect & ",tb1.N_74 as tb1_N_74"
        MySelect = MySelect & ",tb1.N_75 as tb1_N_75"
        MySelect = MySelect & ",tb1.N_41A as tb1_N_41A"
        MySelect = MySelect & ",tb1.N_42A as tb1_N_42A"
        MySelect = MySelect & ",tb1.N_43A as tb1_N_43A"
        MySelect = MySelect & ",tb1.N_44A as tb1_N_44A"
        MySelect = MySelect & ",tb1.N_45A as tb1_N_45A"
        MySelect = MySelect & ",tb1.N_46A as tb1_N_46A"
        MySelect = MySelect & ",tb1.N_47A as tb1_N_47A"
        MySelect = MySelect & ",tb1.N_48A as tb1_N_48A"
        MySelect = MySelect & ",tb1.N_82 as tb1_N_82"
        MySelect = MySelect & ",tb1.N_83 as tb1_N_83"
        MySelect = MySelect & ",tb1.N_84 as tb1_N_84"
        MySelect = MySelect & ",tb1.N_85 as tb1_N_85"
        MySelect = MySelect & ",tb1.N_91A as tb1_N_91A"
        MySelect = MySelect & ",tb1.N_92A as tb1_N_92A"
        MySelect = MySelect & ",tb1.N_93A as tb1_N_93A"
        MySelect = MySelect & ",tb1.N_94A as tb1_N_94A"
        MySelect = MySelect & ",tb1.N_111 as tb1_N_111"
        MySelect = MySelect & ",tb1.N_112 as tb1_N_112"
        MySelect = MySelect & ",tb1.N_113 as tb1_N_113"
        MySelect = MySelect & ",tb1.N_114 as tb1_N_114"
        MySelect = MySelect & ",tb1.N_115 as tb1_N_115"
        MySelect = MySelect & ",tb1.N_116 as tb1_N_116"
        MySelect = MySelect & ",tb1.N_101A as tb1_N_101A"
        MySelect = MySelect & ",tb1.N_102A as tb1_N_102A"
        MySelect = MySelect & ",tb1.N_103A as tb1_N_103A"
        MySelect = MySelect & ",tb1.N_104A as tb1_N_104A"
        MySelect = MySelect & ",tb1.N_105A as tb1_N_105A"
        MySelect = MySelect & ",tb1.N_106A as tb1_N_106A"
        MySelect = MySelect & ",tb1.N_107A as tb1_N_107A"
        MySelect = MySelect & ",tb1.N_900 as tb1_N_900"
        MySelect = MySelect & ",tb1.N_901 as tb1_N_901"
        MySelect = MySelect & ",tb1.N_902 as tb1_N_902"
        MySelect = MySelect & ",tb1.N_903 as tb1_N_903"

        MySelect = MySelect & " from 別表N as tb1"

        ' TCD, HCD and 区分 are inserted as bare numbers, while TUKI is wrapped in quotes, so gﾈﾝｹﾞﾂ
        ' is compared as text.
        MySelect = MySelect & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        MySelect = MySelect & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        MySelect = MySelect & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' The same gikbn1 later chooses which columns are kept, so every row handled in one call
        ' follows one masking rule.
        MySelect = MySelect & "  and  tb1.区分 =  " & gikbn1.ToString

        Try
            RdMX = db.ExecuteSql2(MySelect)
            ' With no matching rows the loop is skipped and the function still returns True.
            If RdMX.HasRows = True Then
                While RdMX.Read
                    ' Values are masked by gikbn1 before summing. N_2 to N_4 and N_41A to N_48A
                    ' are kept only when gikbn1 is 0. N_52 to N_65 are kept only when it is 0 or
                    ' 4. The N_12 to N_45, N_61A to N_64A, N_102 to N_105 and N_82 to N_85 groups
                    ' are always copied. A DBNull in any column read here fails the implicit
                    ' Decimal conversion, and that error ends up in the Catch.
                    Dim 別N_2 As Decimal
                    Dim 別N_3 As Decimal
                    Dim 別N_4 As Decimal
                    Dim 別N_5 As Decimal
                    Dim 別N_12 As Decimal
                    Dim 別N_13 As Decimal
                    Dim 別N_14 As Decimal
                    Dim 別N_15 As Decimal
                    Dim 別N_22 As Decimal
                    Dim 別N_23 As Decimal
                    Dim 別N_24 As Decimal
                    Dim 別N_25 As Decimal
                    Dim 別N_32 As Decimal
                    Dim 別N_33 As Decimal
                    Dim 別N_34 As Decimal
                    Dim 別N_35 As Decimal
                    Dim 別N_42 As Decimal
                    Dim 別N_43 As Decimal
                    Dim 別N_44 As Decimal
                    Dim 別N_45 As Decimal
                    Dim 別N_61A As Decimal
                    Dim 別N_62A As Decimal
                    Dim 別N_63A As Decimal
                    Dim 別N_64A As Decimal
                    Dim 別N_102 As Decimal
                    Dim 別N_103 As Decimal
                    Dim 別N_104 As Decimal
                    Dim 別N_105 As Decimal
                    Dim 別N_52 As Decimal
                    Dim 別N_53 As Decimal
                    Dim 別N_54 As Decimal
                    Dim 別N_55 As Decimal
                    Dim 別N_62 As Decimal
                    Dim 別N_63 As Decimal
                    Dim 別N_64 As Decimal
                    Dim 別N_65 As Decimal
                    Dim 別N_41A As Decimal
                    Dim 別N_42A As Decimal
                    Dim 別N_43A As Decimal
                    Dim 別N_44A As Decimal
                    Dim 別N_45A As Decimal
                    Dim 別N_46A As Decimal
                    Dim 別N_47A As Decimal
                    Dim 別N_48A As Decimal
                    Dim 別N_82 As Decimal
                    Dim 別N_83 As Decimal
                    Dim 別N_84 As Decimal
                    Dim 別N_85 As Decimal
                    Dim 別N_91A As Decimal
                    Dim 別N_92A As Decimal
                    Dim 別N_93A As Decimal
                    Dim 別N_94A As Decimal

                    別N_2 = If(gikbn1 = 0, RdMX("tb1_N_2"), 0)
                    別N_3 = If(gikbn1 = 0, RdMX("tb1_N_3"), 0)
                    別N_4 = If(gikbn1 = 0, RdMX("tb1_N_4"), 0)
                    別N_12 = RdMX("tb1_N_12")
                    別N_13 = RdMX("tb1_N_13")
                    別N_14 = RdMX("tb1_N_14")
                    別N_15 = RdMX("tb1_N_15")
                    別N_22 = RdMX("tb1_N_22")
                    別N_23 = RdMX("tb1_N_23")
                    別N_24 = RdMX("tb1_N_24")
                    別N_25 = RdMX("tb1_N_25")
                    別N_32 = RdMX("tb1_N_32")
                    別N_33 = RdMX("tb1_N_33")
                    別N_34 = RdMX("tb1_N_34")
                    別N_35 = RdMX("tb1_N_35")
                    別N_42 = RdMX("tb1_N_42")
                    別N_43 = RdMX("tb1_N_43")
                    別N_44 = RdMX("tb1_N_44")
                    別N_45 = RdMX("tb1_N_45")
                    別N_61A = RdMX("tb1_N_61A")
                    別N_62A = RdMX("tb1_N_62A")
                    別N_63A = RdMX("tb1_N_63A")
                    別N_64A = RdMX("tb1_N_64A")
                    別N_102 = RdMX("tb1_N_102")
                    別N_103 = RdMX("tb1_N_103")
                    別N_104 = RdMX("tb1_N_104")
                    別N_105 = RdMX("tb1_N_105")
                    別N_52 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_52"), 0)
                    別N_53 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_53"), 0)
                    別N_54 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_54"), 0)
                    別N_55 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_55"), 0)
                    別N_62 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_62"), 0)
                    別N_63 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_63"), 0)
                    別N_64 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_64"), 0)
                    別N_65 = If(gikbn1 = 0 Or gikbn1 = 4, RdMX("tb1_N_65"), 0)
                    別N_41A = If(gikbn1 = 0, RdMX("tb1_N_41A"), 0)
                    '2022.12.01
                    別N_42A = If(gikbn1 = 0, RdMX("tb1_N_42A"), 0)
                    '2023.1.4
                    別N_43A = If(gikbn1 = 0, RdMX("tb1_N_43A"), 0)
                    別N_44A = If(gikbn1 = 0, RdMX("tb1_N_44A"), 0)
                    別N_45A = If(gikbn1 = 0, RdMX("tb1_N_45A"), 0)
                    別N_46A = If(gikbn1 = 0, RdMX("tb1_N_46A"), 0)
                    別N_47A = If(gikbn1 = 0, RdMX("tb1_N_47A"), 0)
                    別N_48A = If(gikbn1 = 0, RdMX("tb1_N_48A"), 0)
                    別N_82 = RdMX("tb1_N_82")
                    別N_83 = RdMX("tb1_N_83")
                    別N_84 = RdMX("tb1_N_84")
                    別N_85 = RdMX("tb1_N_85")

                    '全合計列
                    'N_2f計
                    '2f1計
                    別N_91A =
                        別N_2 + 別N_12 + 別N_22 + 別N_32 + 別N_42 + 別N_61A +
                        別N_102 + 別N_52 + 別N_62 +
                        別N_41A + 別N_45A + 別N_82
                    '2f2計
                    別N_92A =
                        別N_3 + 別N_13 + 別N_23 + 別N_33 + 別N_43 + 別N_62A +
                        別N_103 + 別N_53 + 別N_63 +
                        別N_42A + 別N_46A + 別N_83
                    '2f3計
                    別N_93A =
                        別N_4 + 別N_14 + 別N_24 + 別N_34 + 別N_44 + 別N_63A +
                        別N_104 + 別N_54 + 別N_64 +
                        別N_43A + 別N_47A + 別N_84
                    '2f4計
                    別N_94A =
                        別N_5 + 別N_15 + 別N_25 + 別N_35 + 別N_45 + 別N_64A +
                        別N_105 + 別N_55 + 別N_65 +
                        別N_44A + 別N_48A + 別N_85

                    ' Each total adds the values at the same position in twelve groups. N_91A
                    ' takes the first of each group (N_2, N_12, N_22, N_32, N_42, N_61A, N_102,
                    ' N_52, N_62, N_41A, N_45A, N_82), and N_92A to N_94A take the second to
                    ' fourth. Example: with gikbn1 = 4, N_2 = 7, N_12 = 100, N_22 = 50, N_52 = 30
                    ' and everything else 0, N_2 is zeroed and N_91A becomes 100 + 50 + 30 = 180.
                    MySQL = "UPDATE 別表N SET "
                    ' The masked values, not the originals, are written back. With gikbn1 other
                    ' than 0, for instance, N_2 to N_4 are stored as 0, which keeps the stored row
                    ' consistent with its totals.
                    MySQL = MySQL & " N_2 =  " & 別N_2
                    MySQL = MySQL & ",N_3 =  " & 別N_3
                    MySQL = MySQL & ",N_4 =  " & 別N_4
                    MySQL = MySQL & ",N_5 =  " & 別N_5
                    MySQL = MySQL & ",N_52 =  " & 別N_52
                    MySQL = MySQL & ",N_53 =  " & 別N_53
                    MySQL = MySQL & ",N_54 =  " & 別N_54
                    MySQL = MySQL & ",N_55 =  " & 別N_55
                    MySQL = MySQL & ",N_62 =  " & 別N_62
                    MySQL = MySQL & ",N_63 =  " & 別N_63
                    MySQL = MySQL & ",N_64 =  " & 別N_64
                    MySQL = MySQL & ",N_65 =  " & 別N_65
                    ' N_72 to N_75 are selected but are always reset to 0 here, and they take no
                    ' part in any total.
                    MySQL = MySQL & ",N_72 =  " & 0
                    MySQL = MySQL & ",N_73 =  " & 0
                    MySQL = MySQL & ",N_74 =  " & 0
                    MySQL = MySQL & ",N_75 =  " & 0
                    MySQL = MySQL & ",N_41A =  " & 別N_41A
                    MySQL = MySQL & ",N_42A =  " & 別N_42A
                    MySQL = MySQL & ",N_43A =  " & 別N_43A
                    MySQL = MySQL & ",N_44A =  " & 別N_44A
                    MySQL = MySQL & ",N_45A =  " & 別N_45A
                    MySQL = MySQL & ",N_46A =  " & 別N_46A
                    MySQL = MySQL & ",N_47A =  " & 別N_47A
                    MySQL = MySQL & ",N_48A =  " & 別N_48A
                    MySQL = MySQL & ",N_91A =  " & 別N_91A
                    MySQL = MySQL & ",N_92A =  " & 別N_92A
                    MySQL = MySQL & ",N_93A =  " & 別N_93A
                    MySQL = MySQL & ",N_94A =  " & 別N_94A
                    ' N_116 is likewise reset to 0 on every processed row.
                    MySQL = MySQL & ",N_116 =  " & 0

                    ' PKSEQ comes from the row just read, so each UPDATE touches only that row.
                    ' The Decimal values above become SQL text through plain string concatenation.
                    MySQL = MySQL + " where PKSEQ = " & RdMX("tb1_PKSEQ") & ";"
                    ' This runs inside the read loop, so each row is written before the next one
                    ' is read.
                    db.ExecuteSql(MySQL)
                End While
            End If
            別N更新21 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can see which step failed. Rows already updated before a
            ' failing UPDATE are not undone by this method.
            Throw New Exception("別N更新21 " & ex.Message, ex)
        Finally
            ' Disposal runs on both success and failure. The Nothing check covers the case where
            ' the query threw before a reader was returned.
            If RdMX IsNot Nothing Then RdMX.Dispose()
        End Try
    End Function
End Class
End Namespace
