''' <summary>
''' Code-behind page class that adds nothing to the base Page behaviour.
''' </summary>
Public Class MyAlert
    Inherits System.Web.UI.Page

End Class
