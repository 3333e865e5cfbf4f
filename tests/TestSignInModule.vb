''' <summary>
''' Test-only HTTP module (never in the product's web.config): for a request that carries the header
''' X-Test-User, signs that user in and sets the session values login.aspx sets (UserID, and UserType
''' from MM_User.Authentication.GetUserRole). The web tests run the site with a copy of web.config
''' that adds it.
''' </summary>
Public Class TestSignInModule
    Implements IHttpModule

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.PostAuthenticateRequest, Sub(s, e)
                                                    Dim id As String = app.Request.Headers("X-Test-User")
                                                    If id IsNot Nothing Then app.Context.User = New Security.Principal.GenericPrincipal(New Security.Principal.GenericIdentity(id, "Forms"), New String() {})
                                                End Sub
        AddHandler app.PostAcquireRequestState, Sub(s, e)
                                                    Dim id As String = app.Request.Headers("X-Test-User")
                                                    If id Is Nothing OrElse app.Context.Session Is Nothing Then Return
                                                    Dim auth As New MM_User.Authentication(Configuration.ConfigurationManager.AppSettings("Provider"), Configuration.ConfigurationManager.AppSettings("ConnectionString"))
                                                    app.Context.Session("UserID") = CInt(id)
                                                    app.Context.Session("UserType") = auth.GetUserRole(CInt(id))
                                                End Sub
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
