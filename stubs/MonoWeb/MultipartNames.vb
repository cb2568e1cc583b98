' Stands in for the field-name reading of .NET's System.Web, which the host (Mono 6.8) gets wrong:
' Mono reads the names of a multipart/form-data post (every full postback of a page that holds a
' FileUpload) byte by byte as Latin-1, so a field named 処理, 入出 or FileUp市 arrives under a
' garbled name and the page never sees its value or file. This module reads those names again in
' the request's encoding before the page runs; names in plain ASCII stay as they are.
Imports System.Collections.Specialized
Imports System.Reflection
Imports System.Text
Imports System.Web

Public Class MultipartNames
    Implements IHttpModule

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.BeginRequest, Sub(s, e) Mend(CType(s, HttpApplication).Request)
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    Private Shared Sub Mend(ByVal req As HttpRequest)
        If Not req.ContentType.StartsWith("multipart/form-data") Then Exit Sub
        Dim name = Function(n As String) If(n Is Nothing, n, req.ContentEncoding.GetString(Encoding.GetEncoding(28591).GetBytes(n)))
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim readOnlyFlag As PropertyInfo = GetType(NameObjectCollectionBase).GetProperty("IsReadOnly", flags)

        Dim form As NameValueCollection = req.Form
        Dim fields As New NameValueCollection(form), wasReadOnly As Object = readOnlyFlag.GetValue(form)
        readOnlyFlag.SetValue(form, False)
        form.Clear()
        For Each n As String In fields.AllKeys
            For Each v As String In fields.GetValues(n)
                form.Add(name(n), v)
            Next
        Next
        readOnlyFlag.SetValue(form, wasReadOnly)

        Dim files As HttpFileCollection = req.Files
        Dim posted As HttpPostedFile() = Enumerable.Range(0, files.Count).Select(Function(i) files(i)).ToArray()
        Dim keys As String() = files.AllKeys
        wasReadOnly = readOnlyFlag.GetValue(files)
        readOnlyFlag.SetValue(files, False)
        GetType(NameObjectCollectionBase).GetMethod("BaseClear", flags).Invoke(files, Nothing)
        For i As Integer = 0 To keys.Length - 1
            GetType(NameObjectCollectionBase).GetMethod("BaseAdd", flags).Invoke(files, New Object() {name(keys(i)), posted(i)})
        Next
        readOnlyFlag.SetValue(files, wasReadOnly)
    End Sub
End Class
