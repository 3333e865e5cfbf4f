Partial Class MyTest
    Inherits System.Web.UI.Page

End Class
