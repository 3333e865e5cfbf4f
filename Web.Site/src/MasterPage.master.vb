Imports MM_User
Imports System.Web
Imports MM_Security
Imports System.IO.File
Imports System.IO.Directory

Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports AjaxPro

Partial Class MasterPage
    Inherits System.Web.UI.MasterPage
    ''' <summary>
    ''' ObjUser is never assigned or read in this class.
    ''' </summary>
    Dim ObjUser As User

    Protected Sub MasterPage_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' AjaxPro exposes this method to client script; it does no work on the server and always
    ''' returns an empty string.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function SessisonAbandoned() As String
        Return ""
    End Function

End Class
