''' <summary>
''' Mail for MM_Nodes and the service. Both only create it; no member of it is called.
''' </summary>
Public Class Mail
End Class
