' Two functions each insert one baseline row into the 別表集U table: NENDO and TUKI are null, TCD and
' HCD come from the global values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and every U_ amount is zero
' except U_901 to U_903, which get empty strings. 集U前 writes 51 U_ columns and leaves CHKKEY null.
' 集U前01 writes 58 U_ columns and sets CHKKEY to an empty string. Each function either returns True
' or throws, and no function here reads shared state apart from the two globals.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' Builds a fixed INSERT with 58 columns and runs it. The result starts as False but can only
    ''' end as True, because any failure is rethrown rather than returned.
    ''' </summary>
    Function 集U前() As Boolean
        集U前 = False
        Try
            Dim sql As String

            ' The column list here must line up one-to-one with the value list below. Adding a U_
            ' column means adding a value in the same position, or the insert fails on a column
            ' count mismatch.
            sql = "insert into 別表集U("
            sql = sql & "  NENDO"
            sql = sql & " ,TUKI"
            sql = sql & " ,TCD"
            sql = sql & " ,HCD"
            sql = sql & " ,DIV"
            sql = sql & " ,区分"
            sql = sql & " ,CHKKEY"
            sql = sql & " ,U_1"
            sql = sql & " ,U_2"
            sql = sql & " ,U_3"
            sql = sql & " ,U_4"
            sql = sql & " ,U_5"
            sql = sql & " ,U_21"
            sql = sql & " ,U_26"
            sql = sql & " ,U_27"
            sql = sql & " ,U_28"
            sql = sql & " ,U_29"
            sql = sql & " ,U_30"
            sql = sql & " ,U_31"
            sql = sql & " ,U_32"
            sql = sql & " ,U_33"
            sql = sql & " ,U_34"
            sql = sql & " ,U_35"
            sql = sql & " ,U_36"
            sql = sql & " ,U_37"
            sql = sql & " ,U_38"
            sql = sql & " ,U_39"
            sql = sql & " ,U_40"
            sql = sql & " ,U_41"
            sql = sql & " ,U_42"
            sql = sql & " ,U_43"
            sql = sql & " ,U_44"
            sql = sql & " ,U_45"
            sql = sql & " ,U_46"
            sql = sql & " ,U_47"
            sql = sql & " ,U_48"
            sql = sql & " ,U_49"
            sql = sql & " ,U_50"
            sql = sql & " ,U_51"
            sql = sql & " ,U_55"
            sql = sql & " ,U_56"
            sql = sql & " ,U_60"
            sql = sql & " ,U_61"
            sql = sql & " ,U_66"
            sql = sql & " ,U_71"
            sql = sql & " ,U_72"
            sql = sql & " ,U_73"
            sql = sql & " ,U_74"
            sql = sql & " ,U_75"
            sql = sql & " ,U_91"
            sql = sql & " ,U_92"
            sql = sql & " ,U_93"
            sql = sql & " ,U_94"
            sql = sql & " ,U_95"
            sql = sql & " ,U_900"
            sql = sql & " ,U_901"
            sql = sql & " ,U_902"
            sql = sql & " ,U_903"
            ' Column tally is 7 key and flag columns plus 51 U_ columns (U_1 to U_5, U_21, U_26 to
            ' U_51, U_55, U_56, U_60, U_61, U_66, U_71 to U_75, U_91 to U_95, U_900 to U_903), for
            ' 58 in all.
            sql = sql & ")"
            sql = sql & " values("
            sql = sql & " null"
            sql = sql & ",null"
            ' Both globals are concatenated without quotes, so their string form goes into the SQL
            ' text as a bare literal. A numeric value such as 13 appears as 13.
            sql = sql & "," & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sql = sql & "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            sql = sql & "," & 0
            sql = sql & "," & 0
            ' CHKKEY stays null in this variant, unlike 集U前01, which stores an empty string.
            sql = sql & ",null"
            ' The 48 zeros that start here cover U_1 through U_900 in column order.
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            ' The three empty strings fill U_901, U_902 and U_903, the only U_ columns given text
            ' instead of zero.
            sql = sql & ",''"
            sql = sql & ",''"
            sql = sql & ",''"
            sql = sql & ");"

            ' Any exception from building or running the statement is caught below, so True is set
            ' only when this call returns normally.
            db.ExecuteSql(sql, -1)
            集U前 = True
        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' the inner exception, so callers can tell which insert failed.
            Throw New Exception("集U前 " & ex.Message, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same single-row insert as 集U前, but with seven more U_ columns and an empty-string CHKKEY.
    ''' Both functions return True or throw in the same way.
    ''' </summary>
    Function 集U前01() As Boolean
        集U前01 = False
        Try
            Dim sql As String

            ' There are 58 U_ columns here: the 51 of 集U前 plus U_81 to U_85, U_96 and U_111. With
            ' the 7 leading columns, the statement has 65 values.
            sql = "insert into 別表集U("
            sql = sql & "  NENDO"
            sql = sql & " ,TUKI"
            sql = sql & " ,TCD"
            sql = sql & " ,HCD"
            sql = sql & " ,DIV"
            sql = sql & " ,区分"
            sql = sql & " ,CHKKEY"
            sql = sql & " ,U_1"
            sql = sql & " ,U_2"
            sql = sql & " ,U_3"
            sql = sql & " ,U_4"
            sql = sql & " ,U_5"
            sql = sql & " ,U_21"
            sql = sql & " ,U_26"
            sql = sql & " ,U_27"
            sql = sql & " ,U_28"
            sql = sql & " ,U_29"
            sql = sql & " ,U_30"
            sql = sql & " ,U_31"
            sql = sql & " ,U_32"
            sql = sql & " ,U_33"
            sql = sql & " ,U_34"
            sql = sql & " ,U_35"
            sql = sql & " ,U_36"
            sql = sql & " ,U_37"
            sql = sql & " ,U_38"
            sql = sql & " ,U_39"
            sql = sql & " ,U_40"
            sql = sql & " ,U_41"
            sql = sql & " ,U_42"
            sql = sql & " ,U_43"
            sql = sql & " ,U_44"
            sql = sql & " ,U_45"
            ' U_81 to U_85 sit between U_45 and U_46, so the zero list below must keep that
            ' position rather than following numeric order.
            sql = sql & " ,U_81"
            sql = sql & " ,U_82"
            sql = sql & " ,U_83"
            sql = sql & " ,U_84"
            sql = sql & " ,U_85"
            sql = sql & " ,U_46"
            sql = sql & " ,U_47"
            sql = sql & " ,U_48"
            sql = sql & " ,U_49"
            sql = sql & " ,U_50"
            sql = sql & " ,U_51"
            sql = sql & " ,U_55"
            sql = sql & " ,U_56"
            sql = sql & " ,U_60"
            sql = sql & " ,U_61"
            sql = sql & " ,U_66"
            sql = sql & " ,U_71"
            sql = sql & " ,U_72"
            sql = sql & " ,U_73"
            sql = sql & " ,U_74"
            sql = sql & " ,U_75"
            sql = sql & " ,U_91"
            sql = sql & " ,U_92"
            sql = sql & " ,U_93"
            sql = sql & " ,U_94"
            sql = sql & " ,U_95"
            sql = sql & " ,U_900"
            sql = sql & " ,U_901"
            sql = sql & " ,U_902"
            sql = sql & " ,U_903"
            ' U_96 and U_111 come after U_903, so their values are the last two in the list, after
            ' the three empty strings.
            sql = sql & " ,U_96"
            sql = sql & " ,U_111"
            sql = sql & ")"
            sql = sql & " values("
            sql = sql & " null"
            sql = sql & ",null"
            sql = sql & "," & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sql = sql & "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            sql = sql & "," & 0
            sql = sql & "," & 0
            ' CHKKEY gets an empty string here instead of the null used by 集U前.
            sql = sql & ",''"
            ' The 53 zeros that start here cover U_1 through U_900, including U_81 to U_85 at
            ' their listed position.
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & "," & 0
            ' These three empty strings map to U_901, U_902 and U_903.
            sql = sql & ",''"
            sql = sql & ",''"
            sql = sql & ",''"
            ' These final two zeros map to U_96 and U_111.
            sql = sql & "," & 0
            sql = sql & "," & 0
            sql = sql & ");"

            ' As in 集U前, True follows only if execution returns without an exception.
            db.ExecuteSql(sql, -1)
            集U前01 = True
        Catch ex As Exception
            ' The failing function's name goes into the wrapped message, and the original
            ' exception stays attached as the inner exception.
            Throw New Exception("集U前01 " & ex.Message, ex)
        Finally
        End Try
    End Function

End Class
End Namespace
