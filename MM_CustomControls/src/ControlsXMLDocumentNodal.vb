''' <summary>
''' Data of the nodal document area: the XML list of document views of the access drop-down, and the
''' grid of nodes whose documents the user sees as a node's own.
''' </summary>
Public Class ControlsXMLDocumentNodal
    Private _Provider As String
    Private _Connection As String
    Private _Helper As Object

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        _Provider = Provider
        _Connection = Connection
        Select Case Provider
            Case "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select
    End Sub

    ''' <summary>
    ''' Items (attributes Name, ID) of the access list: -5 the node's documents first; with
    ''' UserViews the user's views -1 checked out to me, -2 created by me, -3 last submitted by me,
    ''' -4 to review or approve, -6 granted to me; with ChildNodes one item per child node of NodeNum
    ''' (ID = node number).
    ''' </summary>
    Public Function XMLComboDataString(ByVal NodeNum As Integer, ByVal UserID As Integer, ByVal UserViews As Boolean, ByVal ChildNodes As Boolean) As String
        Dim doc As New System.Xml.XmlDocument
        Dim root As System.Xml.XmlElement = doc.AppendChild(doc.CreateElement("Items"))
        AddItem(root, "Documents of this node", -5)
        If UserViews Then
            AddItem(root, "Checked out to me", -1)
            AddItem(root, "Created by me", -2)
            AddItem(root, "Last submitted by me", -3)
            AddItem(root, "To review or approve", -4)
            AddItem(root, "Granted to me", -6)
        End If
        If ChildNodes Then
            Dim oCommon As New CommonFunctions(_Provider, _Connection)
            For Each dr As DataRow In oCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(NodeNum, CStr(UserID), False).Rows
                AddItem(root, oCommon.SELECT_MMNODES_INFO_FOR_NODE(dr("NODE_TO")).Rows(0)("Node_Desc").ToString, dr("NODE_TO"))
            Next
        End If
        Return doc.OuterXml
    End Function

    Private Sub AddItem(ByVal root As System.Xml.XmlElement, ByVal Name As String, ByVal ID As Integer)
        Dim item As System.Xml.XmlElement = root.AppendChild(root.OwnerDocument.CreateElement("Item"))
        item.SetAttribute("Name", Name)
        item.SetAttribute("ID", ID.ToString)
    End Sub

    ''' <summary>
    ''' The nodes (column Node_Num) the user owns; with NodeNum, only that node's child nodes among
    ''' them.
    ''' </summary>
    Public Function XMLGridDataString(ByVal UserID As String, ByVal NodeNum As Object) As DataTable
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_CTRL_NODES_OF_USER"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("USER_ID", CInt(UserID), DataRequest.datatype.typeInteger)
            .AddParameter("NODE_NUM", NodeNum, DataRequest.datatype.typeInteger)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

End Class
