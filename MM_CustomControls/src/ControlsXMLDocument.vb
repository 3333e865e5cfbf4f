''' <summary>
''' XML lists (items with attributes Name and ID) for the node drop-downs of the data entry pages.
''' </summary>
Public Class ControlsXMLDocument
    Private _Provider As String
    Private _Connection As String

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        _Provider = Provider
        _Connection = Connection
    End Sub

    ''' <summary>The nodes the user owns; with ShowNone a first item "(none)" of ID 0; with ActiveOnly only active nodes.</summary>
    Public Function XMLComboDataStringOnlyShowingNodes(ByVal UserID As Integer, ByVal ShowNone As Boolean, ByVal ActiveOnly As Boolean) As String
        Dim oCommon As New CommonFunctions(_Provider, _Connection)
        Dim nodes As DataTable = If(ActiveOnly, oCommon.SEL_ALL_NODES_FOR_NP(UserID), oCommon.SELECT_ALL_NODES_INFO_USER(UserID))
        Dim doc As New System.Xml.XmlDocument
        Dim root As System.Xml.XmlElement = doc.AppendChild(doc.CreateElement("Items"))
        If ShowNone Then AddItem(root, "(none)", "0")
        For Each dr As DataRow In nodes.Rows
            AddItem(root, dr("NODE_DESC").ToString, dr("NODE_NUM").ToString)
        Next
        Return doc.OuterXml
    End Function

    Public Function XMLComboDataString(ByVal UserID As String, ByVal ShowNone As Boolean, ByVal ActiveOnly As Boolean) As String
        Return XMLComboDataStringOnlyShowingNodes(CInt(UserID), ShowNone, ActiveOnly)
    End Function

    Private Sub AddItem(ByVal root As System.Xml.XmlElement, ByVal Name As String, ByVal ID As String)
        Dim item As System.Xml.XmlElement = root.AppendChild(root.OwnerDocument.CreateElement("Item"))
        item.SetAttribute("Name", Name)
        item.SetAttribute("ID", ID)
    End Sub
End Class
