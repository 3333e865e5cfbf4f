' Stand-in for the AjaxPro library (AjaxPro.2.dll), which no package registry serves. It keeps what
' the code calls: Utility.RegisterTypeForAjax, the AjaxMethod attribute, and the handler factory
' (web.config: path "ajaxpro/*.ashx", type "AjaxPro.AjaxHandlerFactory, AjaxPro.2") that serves a
' registered type's AjaxMethods to page script. GET ajaxpro/<Type>,<Assembly>.ashx gives a script
' with one function per AjaxMethod, <Type>.<Method>(args..., callback); the call is a POST to the same
' address with the header X-AjaxPro-Method and the arguments as a JSON object; the answer is
' {"value": result} as JSON.

<AttributeUsage(AttributeTargets.Method)>
Public Class AjaxMethodAttribute
    Inherits Attribute
End Class

Public Class Utility

    ''' <summary>Adds the script of the type's AjaxMethods to the page being run.</summary>
    Public Shared Sub RegisterTypeForAjax(ByVal t As Type)
        Dim pg As Page = TryCast(HttpContext.Current.Handler, Page)
        If pg Is Nothing Then Return
        Dim url As String = VirtualPathUtility.ToAbsolute("~/ajaxpro/" & t.FullName & "," & t.Assembly.GetName().Name & ".ashx")
        ' Only the type's own script is included. The real AjaxPro also includes its core scripts
        ' (prototype.ashx, core.ashx and converter.ashx), which its generated functions depend on.
        pg.ClientScript.RegisterClientScriptInclude(GetType(Utility), t.FullName, url)
    End Sub

End Class

Public Class AjaxHandlerFactory
    Implements IHttpHandlerFactory

    Public Function GetHandler(ByVal context As HttpContext, ByVal requestType As String, ByVal url As String, ByVal pathTranslated As String) As IHttpHandler Implements IHttpHandlerFactory.GetHandler
        Dim name As String = VirtualPathUtility.GetFileName(url)
        name = name.Substring(0, name.Length - ".ashx".Length)
        Dim t As Type = Type.GetType(HttpUtility.UrlDecode(name), True)
        Return New AjaxHandler(t)
    End Function

    Public Sub ReleaseHandler(ByVal handler As IHttpHandler) Implements IHttpHandlerFactory.ReleaseHandler
    End Sub

End Class

Public Class AjaxHandler
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _Type As Type

    Public Sub New(ByVal t As Type)
        _Type = t
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Private Function AjaxMethods() As List(Of MethodInfo)
        Dim list As New List(Of MethodInfo)
        For Each m As MethodInfo In _Type.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
            If m.GetCustomAttributes(GetType(AjaxMethodAttribute), True).Length > 0 Then list.Add(m)
        Next
        Return list
    End Function

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim json As New JavaScriptSerializer
        Dim methodName As String = context.Request.Headers("X-AjaxPro-Method")
        If methodName Is Nothing Then
            context.Response.ContentType = "text/javascript"
            context.Response.Write(ClientScript(context.Request.Path))
            Return
        End If
        Dim m As MethodInfo = AjaxMethods().Find(Function(x) x.Name = methodName)
        If m Is Nothing Then Throw New HttpException(404, "No AjaxMethod " & methodName)
        Dim body As String = New IO.StreamReader(context.Request.InputStream).ReadToEnd()
        Dim given As Dictionary(Of String, Object) = If(body.Trim() = "", New Dictionary(Of String, Object), json.Deserialize(Of Dictionary(Of String, Object))(body))
        Dim args As New List(Of Object)
        For Each p As ParameterInfo In m.GetParameters()
            Dim v As Object = Nothing
            If given.TryGetValue(p.Name, v) AndAlso v IsNot Nothing Then
                args.Add(json.ConvertToType(v, p.ParameterType))
            Else
                args.Add(If(p.ParameterType.IsValueType, Activator.CreateInstance(p.ParameterType), Nothing))
            End If
        Next
        Dim target As Object = If(m.IsStatic, Nothing, Activator.CreateInstance(_Type))
        ' An exception thrown by the method is not caught here, so it ends the request as an HTTP
        ' error. The real AjaxPro catches it and returns it in the JSON answer's error field,
        ' which page callbacks read as res.error.
        Dim result As Object = m.Invoke(target, args.ToArray())
        context.Response.ContentType = "application/json"
        context.Response.Write(json.Serialize(New Dictionary(Of String, Object) From {{"value", result}}))
    End Sub

    ''' <summary>The page script: an object named as the type, with one function per AjaxMethod.</summary>
    Private Function ClientScript(ByVal path As String) As String
        Dim sb As New Text.StringBuilder
        Dim parts() As String = _Type.FullName.Split("."c)
        Dim name As String = ""
        For Each p As String In parts
            name = If(name = "", p, name & "." & p)
            sb.AppendFormat("if (typeof {0} == 'undefined') {0} = {{}};" & vbLf, name)
        Next
        For Each m As MethodInfo In AjaxMethods()
            Dim names As New List(Of String)
            For Each p As ParameterInfo In m.GetParameters()
                names.Add(p.Name)
            Next
            sb.AppendFormat("{0}.{1} = function({2}) {{" & vbLf, name, m.Name, String.Join("", names.ConvertAll(Function(n) n & ", ").ToArray()) & "callback")
            sb.Append("  var a = {};" & vbLf)
            For Each n As String In names
                sb.AppendFormat("  a['{0}'] = {0};" & vbLf, n)
            Next
            sb.AppendFormat("  var x = new XMLHttpRequest(); x.open('POST', '{0}', typeof callback == 'function');" & vbLf, HttpUtility.JavaScriptStringEncode(path))
            sb.AppendFormat("  x.setRequestHeader('X-AjaxPro-Method', '{0}');" & vbLf, m.Name)
            sb.Append("  var done = function() { var r = JSON.parse(x.responseText); if (typeof callback == 'function') callback(r); return r; };" & vbLf)
            sb.Append("  if (typeof callback == 'function') { x.onload = done; x.send(JSON.stringify(a)); return; }" & vbLf)
            sb.Append("  x.send(JSON.stringify(a)); return done();" & vbLf & "};" & vbLf)
        Next
        Return sb.ToString()
    End Function

End Class
