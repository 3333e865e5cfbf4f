' Lists documents in grids for the view chosen in the access dropdown. The views are the current
' user's checked-out, created, last-submitted or awaiting-review documents, granted documents, or
' the documents on a node and every node below it. Page_Load fills the dropdown on first load; on
' each postback it rebuilds the previously shown view, and the dropdown change handlers then build
' the new one. Node views walk the child-node structure into id paths in NodeArrQue, then add one
' grid per node headed with its path. SetActionImage binds each grid with a shared set of action
' buttons, MMDocGrd_ICommand adjusts those buttons per row, and MMDocGrd_ImageClick redirects by
' button, while every view feeds SharedValues.SharedSearchDoc.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports System.Drawing
Imports System.Collections
Imports System.Configuration
Imports MM_Nodes
Imports MM_CustomControls
Imports MM_Searches
Imports MM_Matrix
Imports MM_Document
Imports MM_Alert
Imports MM_CommonFunctions

Partial Class Nodal_Display_Documents
    Inherits System.Web.UI.UserControl

#Region "Private variable"


    ''' <summary>
    ''' Comes from the signed-in identity name, so that name must convert to an integer; it is
    ''' passed to every per-user query and compared as text with a row's user column in
    ''' MMDocGrd_ICommand.
    ''' </summary>
    Private UserID As Integer
    Private Connection, Provider As String
    Private oDocument As Document
    Private oCommonFunction As CommonFunctions
    Private oSearch As Search

    ''' <summary>
    ''' Reassigned by each single-list view; handlers are attached with AddHandler on every new grid
    ''' rather than through WithEvents.
    ''' </summary>
    Public WithEvents MMDocGrd As DocGrid
    ''' <summary>
    ''' Created from app settings on every request, before Page_Load runs; supplies both the access
    ''' dropdown's XML and the user's node table used for granted documents.
    ''' </summary>
    Private XMLDoc As New ControlsXMLDocumentNodal(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Private MMDoc As New Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    ''' <summary>
    ''' Built only on first load to bind the access dropdown, then released; the list items survive
    ''' postbacks through the dropdown's own view state.
    ''' </summary>
    Private DOCXMLDataSource As XmlDataSource
    ''' <summary>
    ''' Root node of the node views, taken from the query string; stays 0 when the parameter is
    ''' missing or empty.
    ''' </summary>
    Dim Nodal_Id As Integer
    ''' <summary>
    ''' One comma-separated id path per descendant node, filled by the traversal methods and read by
    ''' the two grid builders; replaced on every traversal.
    ''' </summary>
    Dim NodeArrQue As Queue
    ''' <summary>
    ''' Granted document numbers not already on the user's nodes, filled by PopulateGrantedDocument
    ''' just before ShowGrantedDocument reads it.
    ''' </summary>
    Dim GrantedDocListQue As Queue
    ''' <summary>
    ''' Protected so the control's markup can read it; the session value must be present or ToString
    ''' throws.
    ''' </summary>
    Protected UserType As String
#End Region

    ''' <summary>
    ''' Any unhandled exception in this control, including the node info lookups that read Rows(0)
    ''' directly, ends in a redirect to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = Page.User.Identity.Name
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oDocument = New Document(Provider, Connection)
        oCommonFunction = New CommonFunctions(Provider, Connection)
        oSearch = New Search(Provider, Connection)
        UserType = Session("UserType").ToString.ToUpper

        ' The value is converted implicitly, so a non-numeric Nodal_Id throws here.
        If Not Request.QueryString("Nodal_Id") = "" Then
            Nodal_Id = Request.QueryString("Nodal_Id")
        End If

        If Not Page.IsPostBack Then
            DOCXMLDataSource = New XmlDataSource()
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"
            Dim xml As String
            ' Document Control Xml datasource Bind
            xml = XMLDoc.XMLComboDataString(Nodal_Id, UserID, True, False)
            DOCXMLDataSource.Data = xml
            drpDocumentAccess.DataSource = DOCXMLDataSource
            drpDocumentAccess.DataTextField = "Name"
            drpDocumentAccess.DataValueField = "ID"
            drpDocumentAccess.DataBind()

            DOCXMLDataSource = Nothing
            ' The first view is always Nodal_Id and its descendants, the same as the -5 entry.
            ShowDocForTheNode()

        Else
            ' Grids added at run time are not kept between requests, so each postback rebuilds the
            ' view saved last time, provided the dropdown still shows it, which lets the grids'
            ' button and row events reach their handlers. When the selection has changed, no
            ' branch runs and drpDocumentAccess_SelectedIndexChanged builds the new view later in
            ' the same request. Values -1 to -6 are fixed views; any other value is a node number.
            If drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-1" Then
                ShowDocCheckedOutToMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-2" Then
                ShowDocCreatedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-3" Then
                ShowDocLastSubmittedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-4" Then
                ShowDocNeedToReviewApprove()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-5" Then
                ShowDocForTheNode()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-6" Then
                ShowGrantedDocument()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) Then
                TraverseNodeTreeForNode()
            End If


        End If

        ' Saved on every load so the next postback can tell whether the access selection was kept
        ' or changed.
        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

    End Sub

#Region "Methods"

    ''' <summary>
    ''' Lists documents checked out to the user under Nodal_Id in one grid. A type value of -1 means
    ''' every type and is sent as Nothing. The result replaces SharedValues.SharedSearchDoc, whereas
    ''' the node views merge into it. The grid is added only when rows come back; otherwise the
    ''' no-document label shows.
    ''' </summary>
    Private Sub ShowDocCheckedOutToMe()
        Me.MMDocGrd = New DocGrid
        AddHandler Me.MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler Me.MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        Me.MMDocGrd.VisibleGridHeader = True
        Dim tb As DataTable

        tb = oDocument.Select_Document_Checkedout_To_Me_Node(UserID, Nodal_Id, IIf(Me.drpDocumentType.SelectedValue = "-1", Nothing, Me.drpDocumentType.SelectedValue))

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(tb)
        Dim x As Integer
        ' The upper bound is read once, so removing index 0 that many times empties the panel;
        ' with 3 controls, RemoveAt(0) runs 3 times.
        For x = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        If tb.Rows.Count > 0 Then

            SetActionImage(MMDocGrd, tb)

            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Same steps as ShowDocCheckedOutToMe, for documents created by the user under Nodal_Id.
    ''' </summary>
    Private Sub ShowDocCreatedByMe()
        Me.MMDocGrd = New DocGrid
        AddHandler Me.MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler Me.MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        Me.MMDocGrd.VisibleGridHeader = True
        Dim tb As DataTable

        tb = oDocument.Select_Document_Created_By_Me_Nodal(UserID, Nodal_Id, IIf(Me.drpDocumentType.SelectedValue = "-1", Nothing, Me.drpDocumentType.SelectedValue))

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(tb)
        Dim x As Integer
        For x = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        If tb.Rows.Count > 0 Then

            SetActionImage(MMDocGrd, tb)

            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Depth-first walk from the dropdown's node; each descendant gets the path of ids from that
    ''' node down to it, queued in visit order. For node 10 with children 11 and 12, and 13 under
    ''' 11, the queue holds "10,11", "10,11,13", "10,12". The chosen node itself is not queued,
    ''' since CreateDataItemForDocGid shows it separately.
    ''' </summary>
    Private Sub TraverseNodeTreeForNode()
        Dim ChildnodeDt As DataTable

        Dim ParentNodeStr As String = ""
        NodeArrQue = New Queue
        ParentNodeStr = drpDocumentAccess.SelectedValue
        ChildnodeDt = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(drpDocumentAccess.SelectedValue, Nothing, False)
        If Not ChildnodeDt Is Nothing AndAlso ChildnodeDt.Rows.Count > 0 Then
            ' The one-child branch gives the same result as the loop; the loop copies the path per
            ' child so siblings do not inherit each other's ids.
            If ChildnodeDt.Rows.Count = 1 Then
                ParentNodeStr += "," + ChildnodeDt.Rows(0)("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentNodeStr)
                NodeRecursionForNodalTree(ChildnodeDt.Rows(0)("Node_To"), ParentNodeStr)

            Else
                For Each dr As DataRow In ChildnodeDt.Rows
                    Dim TempParentStr As String = ParentNodeStr
                    TempParentStr = TempParentStr & "," & dr("NODE_TO")
                    NodeArrQue.Enqueue(TempParentStr)
                    NodeRecursionForNodalTree(dr("NODE_TO"), TempParentStr)

                Next
            End If

        End If
        CreateDataItemForDocGid()


    End Sub
    ''' <summary>
    ''' Recursive step of the walk: queues the path to each child of Node_Num, then descends into
    ''' that child before moving to the next. ParentString is passed ByVal, so extending it here
    ''' leaves the caller's path unchanged. A node with no children, or a Nothing table, ends the
    ''' branch.
    ''' </summary>
    Private Sub NodeRecursionForNodalTree(ByVal Node_Num As Integer, ByVal ParentString As String)
        Dim ChildnodeDt As DataTable

        ChildnodeDt = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(Node_Num, Nothing, False)
        If Not ChildnodeDt Is Nothing AndAlso ChildnodeDt.Rows.Count > 0 Then
            If ChildnodeDt.Rows.Count = 1 Then
                ParentString += "," + ChildnodeDt.Rows(0)("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentString)
                NodeRecursionForNodalTree(ChildnodeDt.Rows(0)("Node_To"), ParentString)
            Else
                For Each dr As DataRow In ChildnodeDt.Rows
                    Dim TempParentStr As String = ParentString
                    TempParentStr = TempParentStr & "," & dr("NODE_TO")
                    NodeArrQue.Enqueue(TempParentStr)
                    NodeRecursionForNodalTree(dr("NODE_TO"), TempParentStr)

                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same steps as ShowDocCheckedOutToMe, for documents last submitted by the user under
    ''' Nodal_Id.
    ''' </summary>
    Private Sub ShowDocLastSubmittedByMe()
        Me.MMDocGrd = New DocGrid
        AddHandler Me.MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler Me.MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        Me.MMDocGrd.VisibleGridHeader = True
        Dim tb As DataTable

        tb = oDocument.Select_Document_Last_Submitted_By_Me_Nodal(UserID, Nodal_Id, IIf(Me.drpDocumentType.SelectedValue = "-1", Nothing, Me.drpDocumentType.SelectedValue))

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(tb)
        Dim x As Integer
        For x = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        If tb.Rows.Count > 0 Then

            SetActionImage(MMDocGrd, tb)

            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Shows one grid per queued granted document, each from its own detail query with the type
    ''' filter. Unlike the other views, it does not clear MMPanel first. An empty queue shows the
    ''' no-document label straight away.
    ''' </summary>
    Private Sub ShowGrantedDocument()
        Dim DocVisibleOnPage As Boolean = True
        Me.PopulateGrantedDocument()

        Dim tb As DataTable
        Dim MMDocGrd As DocGrid
        ' Copying into an array gives indexed access, which the header rule below needs; the queue
        ' keeps its contents.
        Dim DocArray As Array = Array.CreateInstance(GetType(String), GrantedDocListQue.Count)
        GrantedDocListQue.CopyTo(DocArray, 0)
        If DocArray.Length > 0 Then
            For i As Integer = 0 To DocArray.Length - 1
                If drpDocumentType.SelectedValue = "-1" Then
                    tb = oDocument.SEL_GRANTED_DOC_DETAIL(DocArray(i), Nothing)
                Else
                    tb = oDocument.SEL_GRANTED_DOC_DETAIL(DocArray(i), drpDocumentType.SelectedValue)
                End If
                MMDocGrd = New DocGrid
                AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
                AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
                MMDocGrd.VisibleGridHeader = True
                MMDocGrd.HeaderText = "Granted Document"
                MMDocGrd.VisibleHeader = True
                If Not tb Is Nothing Then
                    ' Grids after the first hide both headers, so the list reads under the single
                    ' "Granted Document" heading.
                    If i > 0 Then
                        MMDocGrd.VisibleGridHeader = False
                        MMDocGrd.VisibleHeader = False
                    End If
                    If tb.Rows.Count > 0 Then
                        SetActionImage(MMDocGrd, tb)
                        DocVisibleOnPage = True
                    Else
                        DocVisibleOnPage = False
                    End If
                End If

            Next
            If Not DocVisibleOnPage Then
                Me.lblNoDocument.Visible = True
            Else
                Me.lblNoDocument.Visible = False
            End If
        Else
            Me.lblNoDocument.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Builds the node view for the dropdown's node: one grid for the node itself, then one per
    ''' path in NodeArrQue, so TraverseNodeTreeForNode must fill the queue first. Search items from
    ''' each node are merged into SharedValues.SharedSearchDoc with duplicates skipped, so that list
    ''' must already exist. SharedChildDoc is reset here to an empty two-column table. Each node id
    ''' needs an info row, since Rows(0) is read directly.
    ''' </summary>
    Private Sub CreateDataItemForDocGid()
        Dim CurrPath As String, myCommonFunctions As CommonFunctions, DocNum As Integer, tb As DataTable, _
        NodeInfoRow As DataRow, HeaderDG As DocGrid, SearchAL As ArrayList
        myCommonFunctions = New CommonFunctions(Provider, Connection)
        CurrPath = " "

        'Add columns into SharedChildDoc
        SharedValues.SharedChildDoc = New DataTable
        SharedValues.SharedChildDoc.Columns.Add("ChildNo", GetType(Integer))
        SharedValues.SharedChildDoc.Columns.Add("DocList", GetType(String))
        Dim arr As Array, i, j, k As Integer, NodeNumStr As String, NodeNumArr() As String, l As Integer, m As Integer
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If drpDocumentType.SelectedValue = "-1" Then
            tb = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, Nothing)
        Else
            tb = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, drpDocumentType.SelectedValue)
        End If
        SearchAL = oSearch.GetSerchItem(tb)
        For j = 0 To SearchAL.Count - 1
            If Not SharedValues.SharedSearchDoc.Contains(SearchAL(j)) Then
                SharedValues.SharedSearchDoc.Add(SearchAL(j))
            End If
        Next

        ' The top header is the node description with the count appended without a space, as in
        ' "Finance(3)". When the node has no documents, no top grid is added.
        NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)
        CurrPath = NodeInfoRow("Node_Desc")
        If tb.Rows.Count > 0 Then


            HeaderDG = New DocGrid

            AddHandler HeaderDG.ImageClick, AddressOf Me.MMDocGrd_ImageClick
            AddHandler HeaderDG.ICommand, AddressOf Me.MMDocGrd_ICommand
            NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)


            DocNum = tb.Rows.Count

            HeaderDG.HeaderText = CurrPath + "(" + CStr(DocNum) + ")"
            HeaderDG.VisibleGridHeader = True
            HeaderDG.VisibleHeader = False
            HeaderDG.Binded = False
            HeaderDG.HideAllOnMinimize = False

            SetActionImage(HeaderDG, tb)
            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True

        End If

        ' Code to create DataGrid for child nodes
        arr = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(arr, 0)
        For k = 0 To arr.Length - 1
            If Not arr(k) Is Nothing Then
                NodeNumStr = CType(arr(k), String)
                ' Each path becomes a header by looking up every id in turn, so "10,11,13" gives
                ' "Root->Sub->Leaf". Only the last id, 13, is queried for documents.
                NodeNumArr = NodeNumStr.Split(",")
                CurrPath = ""
                For l = 0 To NodeNumArr.Length - 1
                    NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(CType(NodeNumArr(l), Integer)).Rows(0)
                    If Trim(CurrPath).Length > 0 Then

                        CurrPath = CurrPath & "->" & NodeInfoRow("Node_Desc")

                    Else
                        CurrPath = NodeInfoRow("Node_Desc")
                    End If
                Next

                If drpDocumentType.SelectedValue = "-1" Then
                    tb = oDocument.Select_Document_On_Nodes(CType(NodeNumArr(NodeNumArr.Length - 1), Integer), Nothing)
                Else
                    tb = oDocument.Select_Document_On_Nodes(CType(NodeNumArr(NodeNumArr.Length - 1), Integer), drpDocumentType.SelectedValue)
                End If
                SearchAL = oSearch.GetSerchItem(tb)
                For m = 0 To SearchAL.Count - 1
                    If Not SharedValues.SharedSearchDoc.Contains(SearchAL(m)) Then
                        SharedValues.SharedSearchDoc.Add(SearchAL(m))
                    End If
                Next

                HeaderDG = New DocGrid
                AddHandler HeaderDG.ImageClick, AddressOf Me.MMDocGrd_ImageClick
                AddHandler HeaderDG.ICommand, AddressOf Me.MMDocGrd_ICommand
                HeaderDG.VisibleGridHeader = True
                HeaderDG.VisibleHeader = True
                HeaderDG.Binded = False
                HeaderDG.HeaderText = CurrPath
                ' Child grids are added even with no documents, headed with " (0)", so every
                ' descendant stays listed. With rows, SetActionImage binds the grid and adds it.
                If tb.Rows.Count > 0 Then
                    DocNum = tb.Rows.Count
                    HeaderDG.HeaderText = CurrPath + " (" + CStr(DocNum) + ")"
                    SetActionImage(HeaderDG, tb)
                Else
                    HeaderDG.HeaderText = CurrPath + " (0)"
                    MMPanel.Controls.Add(HeaderDG)
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Node view rooted at Nodal_Id, built by ShowDocForTheNode after it fills NodeArrQue. It
    ''' follows CreateDataItemForDocGid, except that the root lookup tolerates a missing info row
    ''' and SharedChildDoc is left untouched.
    ''' </summary>
    Private Sub CreateDataItemForDocGid_Nodal()
        Dim CurrPath As String, myCommonFunctions As CommonFunctions, DocNum As Integer, tb As DataTable, _
        NodeInfoRow As DataRow, HeaderDG As DocGrid, SearchAL As ArrayList
        myCommonFunctions = New CommonFunctions(Provider, Connection)
        CurrPath = " "

        Dim arr As Array, i, j, k As Integer, NodeNumStr As String, NodeNumArr() As String, l As Integer, m As Integer
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If drpDocumentType.SelectedValue = "-1" Then
            tb = oDocument.Select_Document_On_Nodes(Nodal_Id, Nothing)
        Else
            tb = oDocument.Select_Document_On_Nodes(Nodal_Id, drpDocumentType.SelectedValue)
        End If
        SearchAL = oSearch.GetSerchItem(tb)
        For j = 0 To SearchAL.Count - 1
            If Not SharedValues.SharedSearchDoc.Contains(SearchAL(j)) Then
                SharedValues.SharedSearchDoc.Add(SearchAL(j))
            End If
        Next

        ' A node with no info row (an unknown id, or 0) keeps the blank path.
        NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(Nodal_Id).Select().FirstOrDefault()
        If NodeInfoRow IsNot Nothing Then CurrPath = NodeInfoRow("Node_Desc")
        If tb.Rows.Count > 0 Then


            HeaderDG = New DocGrid

            AddHandler HeaderDG.ImageClick, AddressOf Me.MMDocGrd_ImageClick
            AddHandler HeaderDG.ICommand, AddressOf Me.MMDocGrd_ICommand
            NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(Nodal_Id).Select().FirstOrDefault()


            DocNum = tb.Rows.Count

            ' With no info row CurrPath is still " ", so three documents give the header " (3)".
            HeaderDG.HeaderText = CurrPath + "(" + CStr(DocNum) + ")"
            HeaderDG.VisibleGridHeader = True
            HeaderDG.VisibleHeader = False
            HeaderDG.Binded = False
            HeaderDG.HideAllOnMinimize = False

            SetActionImage(HeaderDG, tb)
            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True

        End If

        ' Code to create DataGrid for child nodes
        arr = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(arr, 0)
        For k = 0 To arr.Length - 1
            If Not arr(k) Is Nothing Then
                NodeNumStr = CType(arr(k), String)
                NodeNumArr = NodeNumStr.Split(",")
                CurrPath = ""
                For l = 0 To NodeNumArr.Length - 1
                    ' Unlike the root lookup, every id on a child path still needs an info row.
                    NodeInfoRow = myCommonFunctions.SELECT_MMNODES_INFO_FOR_NODE(CType(NodeNumArr(l), Integer)).Rows(0)
                    If Trim(CurrPath).Length > 0 Then

                        CurrPath = CurrPath & "->" & NodeInfoRow("Node_Desc")

                    Else
                        CurrPath = NodeInfoRow("Node_Desc")
                    End If
                Next
                If drpDocumentType.SelectedValue = "-1" Then
                    tb = oDocument.Select_Document_On_Nodes(CType(NodeNumArr(NodeNumArr.Length - 1), Integer), Nothing)
                Else
                    tb = oDocument.Select_Document_On_Nodes(CType(NodeNumArr(NodeNumArr.Length - 1), Integer), drpDocumentType.SelectedValue)
                End If
                SearchAL = oSearch.GetSerchItem(tb)
                For m = 0 To SearchAL.Count - 1
                    If Not SharedValues.SharedSearchDoc.Contains(SearchAL(m)) Then
                        SharedValues.SharedSearchDoc.Add(SearchAL(m))
                    End If
                Next

                HeaderDG = New DocGrid
                AddHandler HeaderDG.ImageClick, AddressOf Me.MMDocGrd_ImageClick
                AddHandler HeaderDG.ICommand, AddressOf Me.MMDocGrd_ICommand
                HeaderDG.VisibleGridHeader = True
                HeaderDG.VisibleHeader = True
                HeaderDG.Binded = False
                HeaderDG.HeaderText = CurrPath
                If tb.Rows.Count > 0 Then
                    DocNum = tb.Rows.Count
                    HeaderDG.HeaderText = CurrPath + " (" + CStr(DocNum) + ")"
                    SetActionImage(HeaderDG, tb)
                Else
                    HeaderDG.HeaderText = CurrPath + " (0)"
                    MMPanel.Controls.Add(HeaderDG)
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Same steps as ShowDocCheckedOutToMe, for documents awaiting the user's review or approval
    ''' under Nodal_Id. SetActionImage shows the next-action column for this view.
    ''' </summary>
    Private Sub ShowDocNeedToReviewApprove()
        Me.MMDocGrd = New DocGrid
        AddHandler Me.MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler Me.MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        Me.MMDocGrd.VisibleGridHeader = True
        Dim tb As DataTable

        tb = oDocument.Select_Doc_Need_Review_Approve_Nodal(UserID, Nodal_Id, IIf(Me.drpDocumentType.SelectedValue = "-1", Nothing, Me.drpDocumentType.SelectedValue))

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(tb)
        Dim x As Integer
        For x = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        If tb.Rows.Count > 0 Then

            SetActionImage(MMDocGrd, tb)

            Me.lblNoDocument.Visible = False
        Else
            Me.lblNoDocument.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Binds one DocGrid to a result table and adds it to MMPanel, so callers clear the panel
    ''' beforehand. Each grid gets the same Actions template of six image buttons. ImageClick tells
    ''' them apart by ID. ICommand reaches them by position in the Actions cell (0 eye, 2 read-in, 6
    ''' check-in, 8 check-out, 10 grant), so adding or reordering buttons here breaks that handler.
    ''' </summary>
    Private Sub SetActionImage(ByRef dg As DocGrid, ByRef dt As DataTable)
        Dim ActionImg As New System.Web.UI.Control, hasLastAction As Boolean = False, dcol As DataColumnCollection = dt.Columns
        Dim mycolumn As DataColumn
        Dim DocBlueEyeImg, DocReadInImg, DocPropImg, DocCheckInImg, DocCheckOutImg, GreenGrantImg As ImageButton
        ' Adding different Image Button in the Action image Column

        For Each mycolumn In dcol
            If mycolumn.ColumnName = "DOC_STATUS" Then
                hasLastAction = True
                Exit For
            End If
        Next

        DocBlueEyeImg = New ImageButton
        DocBlueEyeImg.ID = "MMBlueEyeImg"
        DocBlueEyeImg.ImageUrl = "~/images/eye_Icon.gif"
        DocBlueEyeImg.ToolTip = "Click to watch document "
        ActionImg.Controls.Add(DocBlueEyeImg)
        DocReadInImg = New ImageButton
        DocReadInImg.ID = "MMReadInImg"
        DocReadInImg.ImageUrl = "~/images/book_Icon.gif"
        DocReadInImg.ToolTip = "click to read the document."
        ActionImg.Controls.Add(DocReadInImg)
        DocPropImg = New ImageButton
        DocPropImg.ID = "MMDocPropImg"
        DocPropImg.ImageUrl = "~/images/Note_2.gif"
        DocPropImg.ToolTip = "Click to view the document property."
        ActionImg.Controls.Add(DocPropImg)
        DocCheckInImg = New ImageButton
        DocCheckInImg.ID = "MMCheckInImg"
        DocCheckInImg.ImageUrl = "~/images/CheckIn.gif"
        DocCheckInImg.ToolTip = "Click to check in the document."
        ActionImg.Controls.Add(DocCheckInImg)
        DocCheckOutImg = New ImageButton
        DocCheckOutImg.ID = "MMCheckOutImg"
        DocCheckOutImg.Attributes.Add("onclick", "javascript:GetUniq(this);")
        DocCheckOutImg.ImageUrl = "~/images/CheckOut.gif"
        DocCheckOutImg.ToolTip = "Click to check out the document."
        ActionImg.Controls.Add(DocCheckOutImg)
        GreenGrantImg = New ImageButton
        GreenGrantImg.ID = "MMGrantGreenImg"
        GreenGrantImg.ImageUrl = "~/images/Lock_Green_Icon.gif"
        GreenGrantImg.ToolTip = "Click to provide grant."
        ActionImg.Controls.Add(GreenGrantImg)

        ' Binding of datagrid and adding controls
        dg.ItemStyle = "gGridText"
        dg.HeaderStyle = "gGridHeader"
        dg.HeaderWidth = 500
        dg.HeaderSectionWidth = 100
        ' DOC_NO must stay first, because ImageClick reads the document number from the row's
        ' first cell; it and NODE_NUM are added hidden. This column order puts Actions at cell 6,
        ' where ICommand looks.
        dg.AddBoundColumn("DOC_NO", "DOC_NO", 0, False)
        dg.AddBoundColumn("NODE_NUM", "NODE_NUM", 0, False)
        dg.AddHyperlinkColumn("Doc Ref", "DOC_REF", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 30)
        dg.AddHyperlinkColumn("Description", "DOC_DESC", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 30)
        dg.AddBoundColumn("Version", "VERSION", 20, True)
        ' The -4 review view shows the next action instead of the status.
        If Me.drpDocumentAccess.SelectedValue <> "-4" Then
            dg.AddBoundColumn("Status", "DOC_STATUS_DETAIL", 40, True)
        Else
            dg.AddBoundColumn("NextAction", "NEXT_ACTION", 40, True)
        End If
        dg.AddTemplateColumn("Actions", ActionImg)
        dg.DataSource = dt

        dg.DataBind()

        MMPanel.Controls.Add(dg)
    End Sub

    ''' <summary>
    ''' Handles every action button in every grid. The sender is the button, and two Parent steps
    ''' reach its row, whose first cell holds DOC_NO, so that text must be numeric. The button ID
    ''' picks the target page, and Response.Redirect ends the request.
    ''' </summary>
    Private Sub MMDocGrd_ImageClick(ByVal sender As Object, ByVal e As MM_CustomControls.MMGrid.MM_Event_Args)
        Dim DocId As String, DocNo As Integer, ImgId As String
        DocId = sender.parent.parent.Cells(0).Text
        ImgId = sender.ID.ToString

        DocNo = CType(DocId, Integer)
        If ImgId = "MMDocPropImg" Then
            Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & DocNo)
        ElseIf ImgId = "MMBlueEyeImg" Or ImgId = "MMGreenEyeImg" Then
            Response.Redirect("Alert/WatchDocument.aspx?NodalRequest=Y&Type=D&RefNo=" & DocNo)
        ElseIf ImgId = "MMReadInImg" Then
            'Read in the document
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DocId & "&DocPropDownload=Y")
        ElseIf ImgId = "MMGrantGreenImg" Then
            'Grant
            Response.Redirect("./Common/Grant.aspx?GrantRef=" & DocId & "&GrantType=D")
        ElseIf ImgId = "MMCheckOutImg" Then
            'Check Out
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DocId & "&DOC_CHECK_OUT=Y")
        ElseIf ImgId = "MMCheckInImg" Then
            'Check In

            Response.Redirect("./Document/DocumentCheckIn.aspx?DOC_NO=" & DocId)
        End If


    End Sub
    ''' <summary>
    ''' Looks up one document's status, reference and description, and raises a startup alert when
    ''' the status is "C". It then registers a check-out confirmation and redirects to the download
    ''' page. If the reader is Nothing, the values stay empty and no status alert is raised. The
    ''' registration keys keep each script to one copy per request, and the redirect runs only when
    ''' the confirmation was not yet registered.
    ''' </summary>
    Private Sub DocumentCheckOut(ByVal DOC_NO As Integer)
        Dim popupScript As String = "", rdr As IDataReader, DocStatus, DocRef, DocDesc As String
        Dim clientScriptmng As ClientScriptManager

        ' Javascript error message for check out functionality
        DocStatus = ""
        DocRef = ""
        DocDesc = ""
        rdr = oDocument.GetDocumentDetailForDoc(DOC_NO)
        If Not rdr Is Nothing Then
            ' Only the first record is read, and the reader is closed afterwards.
            rdr.Read()
            DocStatus = rdr("DOC_STATUS")
            DocRef = rdr("DOC_REF")
            DocDesc = rdr("DOC_DESC")
            rdr.Close()
        End If
        If DocStatus = "C" Then
            clientScriptmng = (Page.ClientScript)
            If Not clientScriptmng.IsStartupScriptRegistered(Me.GetType(), "AlertForDocComplete") Then
                clientScriptmng.RegisterStartupScript(Me.GetType(), "AlertForDocComplete", "javascript:alert('ALERT: This document is marked as Complete. You will be reverting the status of this document back to an open document.');", True)
            End If
        End If
        popupScript = ""
        ' JavaScriptStringEncode escapes the reference and description so quotes in them cannot
        ' end the script string early.
        popupScript = "javascript:confirm('WARNING : Are you sure you want to check out " & System.Web.HttpUtility.JavaScriptStringEncode(DocRef) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(DocDesc) & "?');"
        ' Start of javascript to display confirmation pop-up for document check out.
        clientScriptmng = (Page.ClientScript)
        If Not clientScriptmng.IsStartupScriptRegistered(Me.GetType(), "AlertForDocCheckOut") Then
            clientScriptmng.RegisterStartupScript(Me.GetType(), "AlertForDocCheckOut", popupScript, True)
            ' END of javascript to display confirmation pop-up for document functionality.

            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO)

        End If
    End Sub

    ''' <summary>
    ''' Collects DOC_NO from the documents on each node in the user's node table. It then queues
    ''' each user grant of type "D" whose GRANT_REF is not in that list, so the granted view shows
    ''' only documents the user cannot already reach through a node.
    ''' </summary>
    Private Sub PopulateGrantedDocument()
        Dim DocList As New ArrayList
        Dim tb As DataTable
        Dim UserNodes As DataTable = XMLDoc.XMLGridDataString(CStr(UserID), Nothing)
        Dim DocGrants As DataTable = oCommonFunction.SEL_GRANTED_RESOURCE_FOR_USER(CStr(UserID), "D")

        For Each dr As DataRow In UserNodes.Rows
            tb = oDocument.Select_Document_On_Nodes(dr("Node_Num"), Nothing)
            If Not tb Is Nothing Then
                For i As Integer = 0 To tb.Rows.Count - 1
                    DocList.Add(tb.Rows(i)("DOC_NO"))
                Next

            End If

        Next

        GrantedDocListQue = New Queue
        If Not DocGrants Is Nothing Then
            For j As Integer = 0 To DocGrants.Rows.Count - 1
                'Check whether the document no from the grant table exists in DOCList Items
                If DocList.IndexOf(CType(DocGrants.Rows(j)("GRANT_REF"), Integer)) = -1 Then
                    GrantedDocListQue.Enqueue(DocGrants.Rows(j)("GRANT_REF"))
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Builds a quoted argument list: the URL with Type and RefNo appended, an empty name and a
    ''' fixed window feature string. URL "a.aspx", Height 300, Width 400, Type "D" and RefNo 5 give
    ''' "'a.aspx?Type=D&amp;RefNo=5','','width=400,height=300,status=no,...';". Height comes before
    ''' Width in the parameters but after it in the result.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal Type As String, ByVal RefNo As Integer, Optional ByVal GridItemID As String = "") As String
        CreateScript = "'" & URL & "?Type=" & Type & "&RefNo=" & RefNo & "','','width=" & Width & ",height=" & Height & ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0';"

    End Function
#End Region

#Region "Events"

    ''' <summary>
    ''' The type filter narrows whichever access view is shown, so a type change rebuilds that view.
    ''' </summary>
    Protected Sub drpDocumentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentType.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    ''' <summary>
    ''' Builds the view for the current access selection and records it in ViewState for the next
    ''' postback's rebuild in Page_Load. The string value is compared with numeric cases: -1 to -6
    ''' are fixed views, and anything else is read as a node number whose subtree is shown. An
    ''' exception stops the build silently, leaving the panel as far as it got and ViewState
    ''' unchanged.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        Try

            ''This function is called when we change type or access combo selectIndex. It is called from the
            ''selectedIndex changed event of both the combos.


            Select Case drpDocumentAccess.SelectedValue
                Case -1
                    'Checked out to me
                    ShowDocCheckedOutToMe()
                Case -2
                    'Created by me
                    ShowDocCreatedByMe()
                Case -3
                    'Last submitted by me
                    ShowDocLastSubmittedByMe()

                Case -4
                    'Need to review approve
                    ShowDocNeedToReviewApprove()
                Case -5
                    ShowDocForTheNode()
                Case -6

                    ShowGrantedDocument()
                Case Else
                    TraverseNodeTreeForNode()


            End Select

            ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Walks the subtree under Nodal_Id the same way TraverseNodeTreeForNode walks the dropdown's
    ''' node, so queued paths start at Nodal_Id. It then builds the grids with
    ''' CreateDataItemForDocGid_Nodal. Runs on first load and for the -5 entry.
    ''' </summary>
    Private Sub ShowDocForTheNode()
        Dim ChildnodeDt As DataTable

        Dim ParentNodeStr As String = ""
        NodeArrQue = New Queue
        ParentNodeStr = CStr(Nodal_Id)
        ChildnodeDt = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(Nodal_Id, Nothing, False)
        If Not ChildnodeDt Is Nothing AndAlso ChildnodeDt.Rows.Count > 0 Then
            If ChildnodeDt.Rows.Count = 1 Then
                ParentNodeStr += "," + ChildnodeDt.Rows(0)("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentNodeStr)
                NodeRecursionForNodalTree(ChildnodeDt.Rows(0)("Node_To"), ParentNodeStr)

            Else
                For Each dr As DataRow In ChildnodeDt.Rows
                    Dim TempParentStr As String = ParentNodeStr
                    TempParentStr = TempParentStr & "," & dr("NODE_TO")
                    NodeArrQue.Enqueue(TempParentStr)
                    NodeRecursionForNodalTree(dr("NODE_TO"), TempParentStr)

                Next
            End If

        End If
        CreateDataItemForDocGid_Nodal()
    End Sub
    Protected Sub drpDocumentAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()

    End Sub

    ''' <summary>
    ''' Opens the properties page without a RefNo.
    ''' </summary>
    Protected Sub NewDocBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewNodeBtn.Click
        Response.Redirect("./Document/DocumentProperties.aspx")
    End Sub


    ''' <summary>
    ''' Runs for each grid item during binding and adjusts only data rows. DataItem is read by
    ''' position in the bound table: 0 is DOC_NO, 2 and 3 the reference and description, 5 a status
    ''' code and 6 the user id compared with the current user. Every view's query must keep that
    ''' column order. An exception leaves the rest of that row's buttons as the template made them.
    ''' </summary>
    Protected Sub MMDocGrd_ICommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim strTemplate As String, strAlertMsg As String
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then

            Try
                ' The read-in button shows only when the document has stored content.
                If Not oDocument.DocumentExistsInBLOB(e.Item.DataItem(0).ToString) Then
                    CType(e.Item.Controls(6).Controls(2), ImageButton).Visible = False
                    CType(e.Item.Controls(6).Controls(2), ImageButton).Enabled = False
                Else
                    CType(e.Item.Controls(6).Controls(2), ImageButton).Visible = True
                    CType(e.Item.Controls(6).Controls(2), ImageButton).Enabled = True
                End If

                ' A watched document gets the green eye image and another tooltip; its ID stays
                ' MMBlueEyeImg, so ImageClick still routes it to the watch page.
                If oCommonFunction.CheckDocHasWatch(UserID, "D", e.Item.DataItem(0).ToString) Then
                    CType(e.Item.Controls(6).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                    CType(e.Item.Controls(6).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                End If

                ' The grant button stays hidden unless the lock condition holds; the red-lock test
                ' then picks the red or green image.
                If oCommonFunction.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                    If oCommonFunction.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(0), "D", UserID) Then
                        CType(e.Item.Controls(6).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                        CType(e.Item.Controls(6).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(6).Controls(10), ImageButton).Visible = True
                    Else
                        CType(e.Item.Controls(6).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                        CType(e.Item.Controls(6).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(6).Controls(10), ImageButton).Visible = True
                    End If
                Else
                    CType(e.Item.Controls(6).Controls(10), ImageButton).Visible = False
                End If

                strTemplate = "No Synopsis"

                strTemplate = oCommonFunction.GetDocumentSynopsis(CInt(e.Item.DataItem(0)))
                ' A Nothing or empty synopsis both give "No Synopsis".
                If Not strTemplate Is Nothing Then
                    e.Item.ToolTip = IIf(strTemplate.Length > 0, strTemplate, "No Synopsis")
                Else
                    e.Item.ToolTip = "No Synopsis"
                End If

                ' Check-in shows only for status "O" or "N" when column 6 holds the current user's
                ' id; a DBNull there hides it.
                If Not IsDBNull(e.Item.DataItem(6)) And (e.Item.DataItem(5).ToString = "O" Or e.Item.DataItem(5).ToString = "N") And e.Item.DataItem(6).ToString = UserID.ToString Then
                    CType(e.Item.Controls(6).Controls(6), ImageButton).Visible = True
                    CType(e.Item.Controls(6).Controls(6), ImageButton).Enabled = True
                Else
                    CType(e.Item.Controls(6).Controls(6), ImageButton).Visible = False
                    CType(e.Item.Controls(6).Controls(6), ImageButton).Enabled = False
                End If

                ' Check-out shows for status "I" or "C", under the same user test.
                If Not IsDBNull(e.Item.DataItem(6)) And (e.Item.DataItem(5).ToString = "I" Or e.Item.DataItem(5).ToString = "C") And e.Item.DataItem(6).ToString = UserID.ToString Then
                    CType(e.Item.Controls(6).Controls(8), ImageButton).Visible = True
                    CType(e.Item.Controls(6).Controls(8), ImageButton).Enabled = True
                Else
                    CType(e.Item.Controls(6).Controls(8), ImageButton).Visible = False
                    CType(e.Item.Controls(6).Controls(8), ImageButton).Enabled = False
                End If
                If CType(e.Item.Controls(6).Controls(8), ImageButton).ID = "MMCheckOutImg" Then
                    If e.Item.DataItem(5).ToString = "C" Then
                        CType(e.Item.Controls(6).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                        CType(e.Item.Controls(6).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                    End If
                    ' The reference and description are escaped with JavaScriptStringEncode; when
                    ' confirm returns false, the click is cancelled before it posts back.
                    strAlertMsg = "javascript:checkDownload();javascript:return confirm('WARNING : Are you sure you want to check out " + System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(2).ToString) + " - " + System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(3).ToString) + "?');"
                    CType(e.Item.Controls(6).Controls(8), ImageButton).Attributes.Add("OnClick", strAlertMsg)

                End If

            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region
End Class
