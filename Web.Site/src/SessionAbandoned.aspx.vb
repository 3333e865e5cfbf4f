Partial Class SessionAbandoned
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Abandoning at PreInit ends the session before later page events run.
    ''' </summary>
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        Session.Abandon()
    End Sub
End Class
