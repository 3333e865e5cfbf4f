''' <summary>
''' A captioned DataGrid of bound, hyperlink and template columns. ICommand is raised for every item
''' bound (e.Item.DataItem is the row); ImageClick for a click on any image button of a template
''' column. A template column's cell holds a copy of each ImageButton of the control given to
''' AddTemplateColumn, each followed by a spacer, so the buttons sit at cell indexes 0, 2, 4, ...
''' </summary>
Public Class DocGrid
    Inherits Panel
    Implements INamingContainer

    Public Event ImageClick(ByVal sender As Object, ByVal e As MMGrid.MM_Event_Args)
    Public Event ICommand(ByVal sender As Object, ByVal e As DataGridItemEventArgs)

    Private ReadOnly _Caption As New Label
    Private ReadOnly _Grid As New DataGrid

    Public VisibleGridHeader As Boolean = True
    Public VisibleHeader As Boolean = True
    Public Binded As Boolean
    Public HideAllOnMinimize As Boolean
    Public HeaderText As String = ""
    Public ItemStyle As String = ""
    Public HeaderStyle As String = ""
    Public HeaderWidth As Integer
    Public HeaderSectionWidth As Integer
    Public DataSource As Object

    Public Sub New()
        _Grid.AutoGenerateColumns = False
        _Grid.ID = "Grid"
        AddHandler _Grid.ItemDataBound, AddressOf Grid_ItemDataBound
        Controls.Add(_Caption)
        Controls.Add(_Grid)
    End Sub

    Public Sub AddBoundColumn(ByVal Header As String, ByVal DataField As String, ByVal Width As Integer, ByVal Visible As Boolean)
        Dim col As New BoundColumn
        col.HeaderText = Header
        col.DataField = DataField
        col.Visible = Visible
        If Width > 0 Then col.ItemStyle.Width = Unit.Percentage(Width)
        _Grid.Columns.Add(col)
    End Sub

    Public Sub AddHyperlinkColumn(ByVal Header As String, ByVal TextField As String, ByVal TextFormat As String, ByVal NavigateUrl As String, ByVal UrlField As String, ByVal UrlFormat As String, ByVal Width As Integer)
        Dim col As New HyperLinkColumn
        col.HeaderText = Header
        col.DataTextField = TextField
        If TextFormat <> "" Then col.DataTextFormatString = TextFormat
        If NavigateUrl <> "" Then col.NavigateUrl = NavigateUrl
        col.DataNavigateUrlField = UrlField
        col.DataNavigateUrlFormatString = UrlFormat
        If Width > 0 Then col.ItemStyle.Width = Unit.Percentage(Width)
        _Grid.Columns.Add(col)
    End Sub

    Public Sub AddTemplateColumn(ByVal Header As String, ByVal Buttons As Control)
        Dim col As New TemplateColumn
        col.HeaderText = Header
        col.ItemTemplate = New ButtonTemplate(Me, Buttons)
        _Grid.Columns.Add(col)
    End Sub

    Public Overrides Sub DataBind()
        _Grid.DataSource = DataSource
        _Grid.DataBind()
        Binded = True
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        _Caption.Text = System.Web.HttpUtility.HtmlEncode(HeaderText)
        _Caption.Visible = VisibleHeader
        _Caption.CssClass = HeaderStyle
        If HeaderSectionWidth > 0 Then _Caption.Width = Unit.Pixel(HeaderSectionWidth)
        _Grid.ShowHeader = VisibleGridHeader
        _Grid.Visible = Binded
        _Grid.ItemStyle.CssClass = ItemStyle
        _Grid.HeaderStyle.CssClass = HeaderStyle
        If HeaderWidth > 0 Then _Grid.Width = Unit.Pixel(HeaderWidth)
    End Sub

    Private Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        RaiseEvent ICommand(Me, e)
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)
        RaiseEvent ImageClick(sender, New MMGrid.MM_Event_Args)
    End Sub

    Private Class ButtonTemplate
        Implements ITemplate

        Private ReadOnly _Owner As DocGrid
        Private ReadOnly _Buttons As Control

        Public Sub New(ByVal Owner As DocGrid, ByVal Buttons As Control)
            _Owner = Owner
            _Buttons = Buttons
        End Sub

        Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
            For Each c As Control In _Buttons.Controls
                Dim b As ImageButton = TryCast(c, ImageButton)
                If b Is Nothing Then Continue For
                Dim nb As New ImageButton
                nb.ID = b.ID
                nb.ImageUrl = b.ImageUrl
                nb.ToolTip = b.ToolTip
                For Each key As String In b.Attributes.Keys
                    nb.Attributes(key) = b.Attributes(key)
                Next
                AddHandler nb.Click, AddressOf _Owner.Button_Click
                container.Controls.Add(nb)
                container.Controls.Add(New LiteralControl(" "))
            Next
        End Sub
    End Class

End Class
