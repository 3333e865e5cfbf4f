Imports System.Web
Imports System.Web.Security

Partial Public Class testpage
    Inherits System.Web.UI.Page

End Class
