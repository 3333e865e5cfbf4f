''' <summary>
''' The error page every page's Page_Error sends the user to.
''' </summary>
Partial Public Class External_Exception
    Inherits System.Web.UI.Page

    Protected WithEvents lblError As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblError.Text = "An error has occurred. Please sign in again."
    End Sub

End Class
