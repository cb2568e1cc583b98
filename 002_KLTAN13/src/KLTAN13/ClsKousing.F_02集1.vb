' Rebuilds the work table FC_02W as a single row for the month held in gﾈﾝｹﾞﾂ. F_02集1 first
' deletes every row of FC_02W, then works out a year-start date from the month of gﾈﾝｹﾞﾂ, and then
' inserts one row. Its keys come from the shared fields gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
' and from the gdiv argument, and its figure columns are zero or empty. Both statements go through
' db.ExecuteSql one after the other, so those shared fields must be set before the call.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Data.Common
Imports System.Web


Namespace KLTAN13

Partial Public Class ClsKousing

#Region "共通"    '共通

#Region "出力帳票"    '出力帳票

    ''' <summary>
    ''' Returns True once both statements have run; any failure is thrown rather than returned as
    ''' False, so callers see either True or an exception.
    ''' </summary>
    Public Function F_02集1(gdiv As Integer) As Boolean
        Try

            Dim strsql As String
            ' Clears the whole table, not only rows for this month, so after a successful run
            ' FC_02W holds only the row inserted below; if the insert then fails, the table is
            ' left empty.
            strsql = "delete from FC_02W;"
            db.ExecuteSql(strsql)
            Dim nendo As DateTime
            ' Months after May count toward the year of gﾈﾝｹﾞﾂ, and January to May toward the year
            ' before: June 2023 gives "2023/01/01", May 2023 gives "2022/01/01". The month is
            ' taken from the two characters after the year and separator in the default text form,
            ' and the string is converted implicitly to DateTime.
            nendo = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) > 5, gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), DateAdd("yyyy", -1, gﾈﾝｹﾞﾂ).ToString.Substring(0, 4)) + "/01/01"
            ' Values are matched to these columns purely by position, so any column added or
            ' removed here needs the same change in the values list.
            strsql = "insert into FC_02W("
            strsql += "  NENDO"                '年度
            strsql += " ,TUKI"                '月度
            strsql += " ,TCD"                '事業所コード
            strsql += " ,HCD"                '担当者コード
            strsql += " ,DIV"                '1:月次,2:四半期
            strsql += " ,区分"
            strsql += " ,CHKKEY"
            strsql += " ,帳票区分"
            strsql += " ,FC2_011"
            strsql += " ,FC2_012"
            strsql += " ,FC2_013"
            strsql += " ,FC2_014"
            strsql += " ,FC2_015"
            strsql += " ,FC2_016"
            strsql += " ,FC2_017"
            strsql += " ,FC2_018"
            strsql += " ,FC2_019"
            strsql += " ,FC2_020"
            strsql += " ,FC2_021"
            strsql += " ,FC2_022"
            strsql += " ,FC2_023"
            strsql += " ,FC2_024"
            strsql += " ,FC2_025"
            strsql += " ,FC2_026"
            strsql += " ,FC2_027"
            strsql += " ,FC2_028"
            strsql += " ,FC2_029"
            strsql += " ,FC2_030"
            strsql += " ,FC2_031"
            strsql += " ,FC2_032"
            strsql += " ,FC2_033"
            strsql += " ,FC2_034"
            strsql += " ,FC2_035"
            strsql += " ,FC2_036"
            strsql += " ,FC2_037"
            strsql += " ,FC2_038"
            strsql += " ,FC2_039"
            strsql += " ,FC2_040"
            strsql += " ,FC2_041"
            strsql += " ,FC2_042"
            strsql += " ,FC2_043"
            strsql += " ,FC2_044"
            strsql += " ,FC2_045"
            strsql += " ,FC2_046"
            strsql += " ,FC2_047"
            strsql += " ,FC2_048"
            strsql += " ,FC2_049"
            strsql += " ,FC2_050"
            strsql += " ,FC2_051"
            strsql += " ,FC2_052"
            strsql += " ,FC2_053"
            strsql += " ,FC2_054"
            strsql += " ,FC2_055"
            strsql += " ,FC2_056"
            strsql += " ,FC2_057"
            strsql += " ,FC2_058"
            strsql += " ,FC2_059"
            strsql += " ,FC2_060"
            strsql += " ,FC2_061"
            strsql += " ,FC2_062"
            strsql += " ,FC2_063"
            strsql += " ,FC2_064"
            strsql += " ,FC2_065"
            strsql += " ,FC2_066"
            strsql += " ,FC2_067"
            strsql += " ,FC2_068"
            strsql += " ,FC2_069"
            strsql += " ,FC2_070"
            strsql += " ,FC2_071"
            strsql += " ,FC2_072"
            strsql += " ,FC2_073"
            strsql += " ,FC2_074"
            strsql += " ,FC2_075"
            strsql += " ,FC2_076"
            strsql += " ,FC2_077"
            strsql += " ,FC2_078"
            strsql += " ,FC2_079"
            strsql += " ,FC2_080"
            strsql += " ,FC2_081"
            strsql += " ,FC2_082"
            strsql += " ,FC2_083"
            strsql += " ,FC2_084"
            strsql += " ,FC2_085"
            strsql += " ,FC2_086"
            strsql += " ,FC2_087"
            strsql += " ,FC2_088"
            strsql += " ,FC2_089"
            strsql += " ,FC2_090"
            strsql += " ,FC2_091"
            strsql += " ,FC2_092"
            strsql += " ,FC2_093"
            strsql += " ,FC2_094"
            strsql += " ,FC2_095"
            strsql += " ,FC2_096"
            strsql += " ,FC2_097"
            strsql += " ,FC2_098"
            strsql += " ,FC2_099"
            strsql += " ,FC2_101"
            strsql += " ,FC2_102"
            strsql += " ,FC2_103"
            strsql += " ,FC2_104"
            strsql += " ,FC2_105"
            strsql += " ,FC2_106"
            strsql += " ,FC2_107"
            strsql += " ,FC2_108"
            strsql += " ,FC2_109"
            strsql += " ,SEL"
            strsql += " ,CDATE"             '更新日付
            strsql += ")"
            strsql += " values("
            ' Applies the same year rule as nendo but reads the month from an explicit yyyyMMdd
            ' format, writing NENDO as quoted text such as '2023/01/01'.
            strsql += " '" + If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) > 5, gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), DateAdd("yyyy", -1, gﾈﾝｹﾞﾂ).ToString.Substring(0, 4)) + "/01/01'"               '年度
            ' TUKI takes gﾈﾝｹﾞﾂ in its default string form, quoted.
            strsql += ",'" & gﾈﾝｹﾞﾂ & "'"              '月度
            ' TCD, HCD and DIV are joined without quotes, so they go in as numeric literals; gdiv
            ' is stored as passed, with no check that it is 1 or 2.
            strsql += "," & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ               '事業所コード
            strsql += "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ               '担当者コード
            strsql += "," & gdiv               '1:月次,2:四半期
            strsql += "," & 0
            ' CHKKEY joins the year of nendo, gﾈﾝｹﾞﾂ as yyyyMM, TCD padded to two digits, HCD
            ' padded to three and a trailing "00". For year 2023, June 2023, 7 and 12 this gives
            ' "20232023060701200"; a code wider than its padding is written in full, so the key
            ' grows longer.
            strsql += ",'" & nendo.ToString.Substring(0, 4) + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000") + "00'"
            ' 帳票区分 is set to 1.
            strsql += "," & 1
            ' Values run in blocks of nine zeros for FC2_011–019, FC2_021–029 and so on up to
            ' FC2_081–089, with an empty string in each column ending in 0, from FC2_020 to
            ' FC2_090.
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += ",''"
            ' Nine zeros for FC2_091–099, then nine more from the next block for FC2_101–109;
            ' there is no FC2_100 column.
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            strsql += "," & 0
            ' The last zero before CDATE fills SEL.
            strsql += "," & 0
            ' CDATE gets today's date as yyyy/MM/dd text, not the report month.
            strsql += ",'" & Now.ToString("yyyy/MM/dd") & "'"             '更新日付
            strsql += ");"
            db.ExecuteSql(strsql)
            Return True
        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the caught exception as the
            ' inner exception.
            Throw New Exception("F_02集1 " & ex.Message, ex)
        Finally
        End Try
    End Function


#End Region

#End Region

End Class
End Namespace
