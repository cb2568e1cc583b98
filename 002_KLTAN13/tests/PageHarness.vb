Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

''' <summary>
''' ページ（メニュー・入力画面）のコードをホスト無しで動かすための下ごしらえ。
''' NewSession：利用者 1 人分の要求（query は ?の後ろ、P=T2,0 など）・応答・セッションを HttpContext.Current に置きます。
''' NewPage：マークアップが作るはずのコントロール（WithEvents の欄）を宣言の型で作り、ID を付けてページに置きます
''' （Handles の結び付けも働きます。値は pg.FindControl("ID") で読み書き）。
''' Invoke：ページの Private メソッド（Page_Load、ボタンの _Click など）を名前で呼びます。IsPostBack は False です。
''' </summary>
Public NotInheritable Class PageHarness

    ''' <summary>
    ''' Builds one request over an in-memory StringWriter response and attaches a writable
    ''' in-process session with a new id and a 20-minute timeout. The context becomes
    ''' HttpContext.Current. Each call replaces the previous context, so a second call starts a new,
    ''' empty session; callers set HttpContext.Current to Nothing when done.
    ''' </summary>
    Public Shared Function NewSession(Optional ByVal url As String = "http://localhost/KLTAN13/page.aspx", Optional ByVal query As String = "") As HttpContext
        ' HttpContext が在ると ConfigurationManager は Web の構成を読むので、そのアプリケーションの置き場所
        If AppDomain.CurrentDomain.GetData(".appVPath") Is Nothing Then
            ' Runs only on the first call in the AppDomain, because the guard checks ".appVPath".
            AppDomain.CurrentDomain.SetData(".appPath", AppDomain.CurrentDomain.BaseDirectory)
            AppDomain.CurrentDomain.SetData(".appVPath", "/")
        End If
        Dim ctx As New HttpContext(New HttpRequest("", url, query), New HttpResponse(New StringWriter()))
        SessionStateUtility.AddHttpSessionStateToContext(ctx, New HttpSessionStateContainer(
            Guid.NewGuid().ToString("N"), New SessionStateItemCollection(), New HttpStaticObjectsCollection(),
            20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = ctx
        Return ctx
    End Function

    ''' <summary>
    ''' Visual Basic keeps each WithEvents member as a private field marked with
    ''' AccessedThroughPropertyAttribute. The attribute names the property, and assigning through
    ''' that property is what wires the Handles clauses. Fields without the attribute, or of a
    ''' non-Control type, are skipped.
    ''' </summary>
    Public Shared Function NewPage(Of T As {Page, New})() As T
        Dim pg As New T
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        ' ProcessRequest が置く要求の文脈（Request・Response・Session はここから）
        GetType(Page).GetMethod("SetContext", flags).Invoke(pg, New Object() {HttpContext.Current})
        Dim ctls As New List(Of Control)
        For Each f As FieldInfo In GetType(T).GetFields(flags)
            Dim a As AccessedThroughPropertyAttribute = f.GetCustomAttribute(Of AccessedThroughPropertyAttribute)()
            If a Is Nothing OrElse Not GetType(Control).IsAssignableFrom(f.FieldType) Then Continue For
            Dim c As Control = CType(Activator.CreateInstance(f.FieldType), Control)
            ' The ID is the property name, so tests can reach the control with pg.FindControl of
            ' that name.
            c.ID = a.PropertyName
            GetType(T).GetProperty(a.PropertyName, flags).SetValue(pg, c)
            ctls.Add(c)
        Next
        ' form runat=server（Focus・SetFocus が要ります）があれば、ほかのコントロールはその中に
        Dim form As HtmlForm = ctls.OfType(Of HtmlForm)().FirstOrDefault()
        Dim parent As Control = pg
        If form IsNot Nothing Then
            pg.Controls.Add(form)
            ' Page.RegisterForm is non-public and is called by reflection, as happens for a real
            ' form during parsing.
            GetType(Page).GetMethod("RegisterForm", flags).Invoke(pg, New Object() {form})
            parent = form
        End If
        ' Controls are added in field order, either under the form or directly under the page when
        ' there is no form.
        For Each c As Control In ctls
            If c IsNot form Then parent.Controls.Add(c)
        Next
        Return pg
    End Function

    ''' <summary>
    ''' Looks up the method by the runtime types of the arguments, so a control passed as sender
    ''' still matches a handler declared with an Object parameter. Because GetType is called on
    ''' every argument, none may be Nothing.
    ''' </summary>
    Public Shared Function Invoke(ByVal pg As Page, ByVal name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = pg.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                                      Nothing, args.Select(Function(x) x.GetType()).ToArray(), Nothing)
        Try
            Return m.Invoke(pg, args)
        Catch ex As TargetInvocationException
            ' Rethrows the page's own exception with its original stack, so a failing test reports
            ' that error instead of TargetInvocationException.
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

End Class
