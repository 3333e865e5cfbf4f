Partial Class Alertpage
    Inherits System.Web.UI.Page

End Class
