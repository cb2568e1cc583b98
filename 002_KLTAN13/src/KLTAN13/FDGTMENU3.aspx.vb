' Declares the state of an ASP.NET page class: server controls bound to the page markup, instance
' fields for user, prefecture, insurer, period, numeric and selection values, and a table of named
' numeric error codes. Because the class is Partial, these members join every other declaration of
' KLTAN13.FDGTMENU3 to form one page type. ASP.NET builds a new page object for each request, so
' every field below starts again from its initializer on each request.
Imports System.Text 'StringBuilderを使うのに必要
Imports System.Data.OleDb  'OleDb関連
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing


Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The markup generator's form of these control fields: Protected so the compiled markup can
    ''' assign its controls here, and WithEvents so their events can be bound with Handles clauses.
    ''' </summary>
    Protected WithEvents bodyid As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    Dim SKIP_FLG As Boolean = False   '日付入力スキップフラグ

    Dim guserid As String = ""
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer = 0
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer = 0
    ''' <summary>
    ''' New Date gives the Date default, midnight on 1 January of year 1, so this field and gﾈﾝﾄﾞ
    ''' start at Date.MinValue.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As New Date
    Dim gﾈﾝﾄﾞ As New Date
    Dim gｽｳﾁ1 As Integer = 0
    Dim gｽｳﾁ16 As Integer = 0
    Dim gｽｳﾁ21 As Integer = 0
    Dim gdiv As Integer = 0
    Dim gmenu As String = ""
    Dim gikbn1 As Integer = 0
    Dim gikbn2 As Integer = 0
    Dim gikbn3 As Integer = 0
    Dim gskbn1 As String = ""
    Dim gskbn2 As String = ""
    Dim gskbn3 As String = ""
    Dim gchkkey As String = ""
    ''' <summary>
    ''' In Visual Basic, 8 is the upper bound, so the array has nine slots (indices 0 to 8), each
    ''' starting as Nothing.
    ''' </summary>
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Built once, when the page object is created, so each request gets its own ClsCommon
    ''' instance.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Declared without New, so pm starts as the default value of ClsCommon.Param_Struct.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct

    Dim gopt1 As String = ""

    ''' <summary>
    ''' Declared with no bounds, so UPFILE is Nothing until a ReDim or an assignment sizes it, and
    ''' indexing it before that throws NullReferenceException.
    ''' </summary>
    Dim UPFILE() As tag_FILE

    ''' <summary>
    ''' Compile-time Long constants. The large codes form one unbroken run from 32773 to 32845, 73
    ''' values in all, and the run is split only by the block of small codes below.
    ''' </summary>
    Const ERROR_DISK_SPACE As Long = 32773
    Const ERROR_READ_ONLY As Long = 32774
    Const ERROR_USER_SKIP As Long = 32775
    Const ERROR_UNKNOWN_TYPE As Long = 32776
    Const ERROR_METHOD As Long = 32777
    Const ERROR_PASSWORD_FILE As Long = 32778
    Const ERROR_VERSION As Long = 32779
    Const ERROR_FILE_CRC As Long = 32780
    Const ERROR_FILE_OPEN As Long = 32781
    Const ERROR_MORE_FRESH As Long = 32782
    Const ERROR_NOT_EXIST As Long = 32783
    Const ERROR_ALREADY_EXIST As Long = 32784
    Const ERROR_TOO_MANY_FILES As Long = 32785
    ''' <summary>
    ''' These five constants use the small values 1 to 5 instead of the 32773-based run.
    ''' </summary>
    Const ERROR_FILE_NOTFOUND As Long = 1
    Const ERROR_NOT_INSTALL As Long = 2
    Const ERROR_PROSESS_DOING As Long = 3
    Const ERROR_NOT_ARC As Long = 4
    Const ERROR_NOT_CMD As Long = 5
    Const ERROR_MAKEDIRECTORY As Long = 32786
    Const ERROR_CANNOT_WRITE As Long = 32787
    Const ERROR_HUFFMAN_CODE As Long = 32788
    Const ERROR_COMMENT_HEADER As Long = 32789
    Const ERROR_HEADER_CRC As Long = 32790
    Const ERROR_HEADER_BROKEN As Long = 32791
    Const ERROR_ARC_FILE_OPEN As Long = 32792
    Const ERROR_NOT_ARC_FILE As Long = 32793
    Const ERROR_CANNOT_READ As Long = 32794
    Const ERROR_FILE_STYLE As Long = 32795
    Const ERROR_COMMAND_NAME As Long = 32796
    Const ERROR_MORE_HEAP_MEMORY As Long = 32797
    Const ERROR_ENOUGH_MEMORY As Long = 32798
    Const ERROR_ALREADY_RUNNING As Long = 32799
    Const ERROR_USER_CANCEL As Long = 32800
    Const ERROR_HARC_ISNOT_OPENED As Long = 32801
    Const ERROR_NOT_SEARCH_MODE As Long = 32802
    Const ERROR_NOT_SUPPORT As Long = 32803
    Const ERROR_TIME_STAMP As Long = 32804
    Const ERROR_TMP_OPEN As Long = 32805
    Const ERROR_LONG_FILE_NAME As Long = 32806
    Const ERROR_ARC_READ_ONLY As Long = 32807
    Const ERROR_SAME_NAME_FILE As Long = 32808
    Const ERROR_NOT_FIND_ARC_FILE As Long = 32809
    Const ERROR_RESPONSE_READ As Long = 32810
    Const ERROR_NOT_FILENAME As Long = 32811
    Const ERROR_TMP_COPY As Long = 32812
    Const ERROR_EOF As Long = 32813
    Const ERROR_ADD_TO_LARC As Long = 32814
    Const ERROR_TMP_BACK_SPACE As Long = 32815
    Const ERROR_SHARING As Long = 32816
    Const ERROR_NOT_FIND_FILE As Long = 32817
    Const ERROR_LOG_FILE As Long = 32818
    Const ERROR_NO_DEVICE As Long = 32819
    Const ERROR_GET_ATTRIBUTES As Long = 32820
    Const ERROR_SET_ATTRIBUTES As Long = 32821
    Const ERROR_GET_INFORMATION As Long = 32822
    Const ERROR_GET_POINT As Long = 32823
    Const ERROR_SET_POINT As Long = 32824
    Const ERROR_CONVERT_TIME As Long = 32825
    Const ERROR_GET_TIME As Long = 32826
    Const ERROR_SET_TIME As Long = 32827
    Const ERROR_CLOSE_FILE As Long = 32828
    Const ERROR_HEAP_MEMORY As Long = 32829
    Const ERROR_HANDLE As Long = 32830
    Const ERROR_TIME_STAMP_RANGE As Long = 32831
    Const ERROR_MAKE_ARCHIVE As Long = 32832
    Const ERROR_NOT_CONFIRM_NAME As Long = 32833
    Const ERROR_UNEXPECTED_EOF As Long = 32834
    Const ERROR_INVALID_END_MARK As Long = 32835
    Const ERROR_INVOLVED_LZH As Long = 32836
    Const ERROR_NO_END_MARK As Long = 32837
    Const ERROR_HDR_INVALID_SIZE As Long = 32838
    Const ERROR_UNKNOWN_LEVEL As Long = 32839
    Const ERROR_BROKEN_DATA As Long = 32840
    Const ERROR_INVALID_PATH As Long = 32841
    Const ERROR_TOO_BIG As Long = 32842
    Const ERROR_EXECUTABLE_FILE As Long = 32843
    Const ERROR_INVALID_VALUE As Long = 32844
    Const ERROR_HDR_EXPLOIT As Long = 32845

    ''' <summary>
    ''' The constructor body is empty. Field initializers such as cm = New ClsCommon still run when
    ''' the object is built, after the parameterless Page base constructor.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
