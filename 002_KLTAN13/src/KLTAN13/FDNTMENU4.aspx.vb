Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    '''<summary>
    '''bodyid コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents bodyid As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Label1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年度 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 年度 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNAME コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents TNAME As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Image2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''pnl終了確認 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents pnl終了確認 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Panel2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Panel3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Label27 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''確認MES21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認MES21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''確認MES22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認MES22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''userid コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents userid As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''menu コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents menu As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ｽｳﾁ16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ｽｳﾁ16 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ｽｳﾁ18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ｽｳﾁ18 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''運用 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 運用 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ﾈｯﾄ選択 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ﾈｯﾄ選択 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''NETWORK コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NETWORK As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''NETREPORT コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NETREPORT As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 処理 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''YES処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents YES処理 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''確認番号 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認番号 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''DWNAME コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents DWNAME As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''DWPATH コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents DWPATH As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''TCD_SV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD_SV As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''HCD_SV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD_SV As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''MSG_STR コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents MSG_STR As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''MSG_KBN コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents MSG_KBN As Global.System.Web.UI.WebControls.HiddenField

    ''' <summary>
    ''' A new instance of this page is built for every request, so this flag and every field below
    ''' start again at their initial values on each postback. Nothing set here in one request is
    ''' seen by the next unless it is written back to a control.
    ''' </summary>
    Private SKIP_FLG As Boolean = False

    ''' <summary>
    ''' The field starts as "" rather than Nothing. It is rebuilt each request, while the hidden
    ''' field userid is what keeps a value across a round trip.
    ''' </summary>
    Private guserid As String = ""
    ''' <summary>
    ''' A zero start value cannot be told apart from a real zero. Code that needs to know whether
    ''' this was set cannot rely on 0 alone.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer = 0
    ''' <summary>
    ''' This starts at 0, like the field above, and the same limit applies: 0 means both unset and a
    ''' possible real value.
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer = 0
    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, not a null. Test these with "= Nothing" or
    ''' against Date.MinValue, because "Is Nothing" does not compile for a value type.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date = Nothing
    ''' <summary>
    ''' This starts as Date.MinValue, the same as the field above. A real date can only be told
    ''' apart from the unset state by comparing against that value.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date = Nothing
    ''' <summary>
    ''' This starts at 0 on every request and is not kept across postbacks.
    ''' </summary>
    Private gｽｳﾁ1 As Integer = 0
    ''' <summary>
    ''' This starts at 0, as does the field below. The hidden fields ｽｳﾁ16 and ｽｳﾁ18 of the same
    ''' names survive a round trip, but these fields do not.
    ''' </summary>
    Private gｽｳﾁ16 As Integer = 0
    Private gｽｳﾁ18 As Integer = 0
    ''' <summary>
    ''' This starts at 0 on every request and is not kept across postbacks.
    ''' </summary>
    Private gdiv As Integer = 0
    ''' <summary>
    ''' The field starts as "" rather than Nothing, so Length and concatenation work before it is
    ''' first assigned. Only the hidden field menu keeps a value across postbacks.
    ''' </summary>
    Private gmenu As String = ""
    ''' <summary>
    ''' Three Integer fields that start at 0. They are reset on every request like the other fields
    ''' of this page.
    ''' </summary>
    Private gikbn1 As Integer = 0
    Private gikbn2 As Integer = 0
    Private gikbn3 As Integer = 0
    ''' <summary>
    ''' Three String fields that start as "" rather than Nothing, so they can be concatenated or
    ''' measured before first assignment.
    ''' </summary>
    Private gskbn1 As String = ""
    Private gskbn2 As String = ""
    Private gskbn3 As String = ""
    ''' <summary>
    ''' The field starts as "" rather than Nothing and is not kept across postbacks.
    ''' </summary>
    Private gchkkey As String = ""
    ''' <summary>
    ''' The bound 8 gives nine slots, indexed 0 to 8. Each slot starts as Nothing rather than "",
    ''' unlike the String fields above, so concatenation and comparison treat an unfilled slot
    ''' differently from an empty string.
    ''' </summary>
    Private gupdchk(8) As String
    ''' <summary>
    ''' This object is created with the page, once per request. Whatever it holds in its instance
    ''' members lasts only as long as that request.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' This is created once per request with the page, like the object above. Its values do not
    ''' carry into the next postback unless they are stored elsewhere.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' This array stays Nothing until it is ReDim'd. UBound, Length or a For Each on it before then
    ''' throws, so test for Nothing first.
    ''' </summary>
    Private UPFILE() As tag_FILE

    ''' <summary>
    ''' The ERROR_ codes from here down, apart from the five small ones, form one unbroken run from
    ''' 32773 to 32845, which is 73 values. Every one is above Short.MaxValue (32767), so a variable
    ''' that holds one must be Integer or wider. The Long type widens an Integer result for
    ''' comparison without loss.
    ''' </summary>
    Private Const ERROR_DISK_SPACE As Long = 32773
    Private Const ERROR_READ_ONLY As Long = 32774
    Private Const ERROR_USER_SKIP As Long = 32775
    Private Const ERROR_UNKNOWN_TYPE As Long = 32776
    Private Const ERROR_METHOD As Long = 32777
    Private Const ERROR_PASSWORD_FILE As Long = 32778
    Private Const ERROR_VERSION As Long = 32779
    Private Const ERROR_FILE_CRC As Long = 32780
    Private Const ERROR_FILE_OPEN As Long = 32781
    Private Const ERROR_MORE_FRESH As Long = 32782
    Private Const ERROR_NOT_EXIST As Long = 32783
    Private Const ERROR_ALREADY_EXIST As Long = 32784
    Private Const ERROR_TOO_MANY_FILES As Long = 32785
    ''' <summary>
    ''' Codes 1 to 5 lie outside the 32773 run. A range test such as "code &gt;= 32773" misses them,
    ''' and a result of 0 matches none of these constants.
    ''' </summary>
    Private Const ERROR_FILE_NOTFOUND As Long = 1
    Private Const ERROR_NOT_INSTALL As Long = 2
    Private Const ERROR_PROSESS_DOING As Long = 3
    Private Const ERROR_NOT_ARC As Long = 4
    Private Const ERROR_NOT_CMD As Long = 5
    ''' <summary>
    ''' The run resumes here at 32786, one past the 32785 above. Declaration order is therefore not
    ''' numeric order, and the small codes sit in the middle of the list.
    ''' </summary>
    Private Const ERROR_MAKEDIRECTORY As Long = 32786
    Private Const ERROR_CANNOT_WRITE As Long = 32787
    Private Const ERROR_HUFFMAN_CODE As Long = 32788
    Private Const ERROR_COMMENT_HEADER As Long = 32789
    Private Const ERROR_HEADER_CRC As Long = 32790
    Private Const ERROR_HEADER_BROKEN As Long = 32791
    Private Const ERROR_ARC_FILE_OPEN As Long = 32792
    Private Const ERROR_NOT_ARC_FILE As Long = 32793
    Private Const ERROR_CANNOT_READ As Long = 32794
    Private Const ERROR_FILE_STYLE As Long = 32795
    Private Const ERROR_COMMAND_NAME As Long = 32796
    Private Const ERROR_MORE_HEAP_MEMORY As Long = 32797
    Private Const ERROR_ENOUGH_MEMORY As Long = 32798
    Private Const ERROR_ALREADY_RUNNING As Long = 32799
    Private Const ERROR_USER_CANCEL As Long = 32800
    Private Const ERROR_HARC_ISNOT_OPENED As Long = 32801
    Private Const ERROR_NOT_SEARCH_MODE As Long = 32802
    Private Const ERROR_NOT_SUPPORT As Long = 32803
    Private Const ERROR_TIME_STAMP As Long = 32804
    Private Const ERROR_TMP_OPEN As Long = 32805
    Private Const ERROR_LONG_FILE_NAME As Long = 32806
    Private Const ERROR_ARC_READ_ONLY As Long = 32807
    Private Const ERROR_SAME_NAME_FILE As Long = 32808
    Private Const ERROR_NOT_FIND_ARC_FILE As Long = 32809
    Private Const ERROR_RESPONSE_READ As Long = 32810
    Private Const ERROR_NOT_FILENAME As Long = 32811
    Private Const ERROR_TMP_COPY As Long = 32812
    Private Const ERROR_EOF As Long = 32813
    Private Const ERROR_ADD_TO_LARC As Long = 32814
    Private Const ERROR_TMP_BACK_SPACE As Long = 32815
    Private Const ERROR_SHARING As Long = 32816
    Private Const ERROR_NOT_FIND_FILE As Long = 32817
    Private Const ERROR_LOG_FILE As Long = 32818
    Private Const ERROR_NO_DEVICE As Long = 32819
    Private Const ERROR_GET_ATTRIBUTES As Long = 32820
    Private Const ERROR_SET_ATTRIBUTES As Long = 32821
    Private Const ERROR_GET_INFORMATION As Long = 32822
    Private Const ERROR_GET_POINT As Long = 32823
    Private Const ERROR_SET_POINT As Long = 32824
    Private Const ERROR_CONVERT_TIME As Long = 32825
    Private Const ERROR_GET_TIME As Long = 32826
    Private Const ERROR_SET_TIME As Long = 32827
    Private Const ERROR_CLOSE_FILE As Long = 32828
    Private Const ERROR_HEAP_MEMORY As Long = 32829
    Private Const ERROR_HANDLE As Long = 32830
    Private Const ERROR_TIME_STAMP_RANGE As Long = 32831
    Private Const ERROR_MAKE_ARCHIVE As Long = 32832
    Private Const ERROR_NOT_CONFIRM_NAME As Long = 32833
    Private Const ERROR_UNEXPECTED_EOF As Long = 32834
    Private Const ERROR_INVALID_END_MARK As Long = 32835
    Private Const ERROR_INVOLVED_LZH As Long = 32836
    Private Const ERROR_NO_END_MARK As Long = 32837
    Private Const ERROR_HDR_INVALID_SIZE As Long = 32838
    Private Const ERROR_UNKNOWN_LEVEL As Long = 32839
    Private Const ERROR_BROKEN_DATA As Long = 32840
    Private Const ERROR_INVALID_PATH As Long = 32841
    Private Const ERROR_TOO_BIG As Long = 32842
    Private Const ERROR_EXECUTABLE_FILE As Long = 32843
    Private Const ERROR_INVALID_VALUE As Long = 32844
    ''' <summary>
    ''' This is the highest code in the run that starts at 32773. Any code from a source that goes
    ''' above it falls outside every constant declared here.
    ''' </summary>
    Private Const ERROR_HDR_EXPLOIT As Long = 32845

End Class
End Namespace
