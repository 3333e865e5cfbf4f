' Sends a request to the given URI and reads the whole response body without keeping it, so the
' only effect is whatever the server does while serving that page.
Imports System
Imports System.Net
Imports System.IO

Public Module GenRequest

    Public Sub GeneratePageRequest(ByVal Uri As String)
        'this is a dummy method with the following URI
        'http://localhost:8080/MatrixWeb/graph.aspx?X1=1&x2=1&y1=-1&y2=2&a1=3&a2=0&b1=2&b2=1
        Dim request As WebRequest = WebRequest.Create(Uri)
        Dim response As WebResponse = request.GetResponse()
        Dim reader As New StreamReader(response.GetResponseStream())
        reader.ReadToEnd()
        reader.Close()
        response.Close()


    End Sub
End Module
