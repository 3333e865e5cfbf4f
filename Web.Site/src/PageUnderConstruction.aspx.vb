Partial Class PageUnderConstruction
    Inherits System.Web.UI.Page

End Class
