''' <summary>
''' Where login.aspx sends the site that has no licence installed: says so.
''' </summary>
Partial Public Class License
    Inherits System.Web.UI.Page

    Protected WithEvents lblLicense As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblLicense.Text = "This site has no licence installed. Please contact your administrator."
    End Sub

End Class
