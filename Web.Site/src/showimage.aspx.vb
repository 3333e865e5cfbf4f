''' <summary>
''' Writes SharedValues.ImageData, the icon of the node last shown, as the image.
''' </summary>
Partial Public Class showimage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim data() As Byte = SharedValues.ImageData
        Response.Clear()
        If data Is Nothing Then
            Response.StatusCode = 404
        Else
            Response.ContentType = "image/gif"
            Response.BinaryWrite(data)
        End If
        Response.End()
    End Sub

End Class
