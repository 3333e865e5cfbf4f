''' <summary>
''' Registry settings for MM_Nodes, which only creates it; no member of it is called.
''' </summary>
Public Class ReadRegistrySetting
End Class
