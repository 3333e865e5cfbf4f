Imports MM_User
Imports System.Data
Imports MM_CommonFunctions
Imports AjaxPro
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports MM_Document
Imports MM_CustomControls
Imports System.IO

Partial Public Class Common_Grant
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Shows and edits the grant list for one document, node or table, named by the GrantRef and
    ''' GrantType query values. Page_Load loads the current grants into the TempMMGrant table held
    ''' on SharedValues and tags each row with a Status column. The three Ajax methods change that
    ''' table, then send back a freshly rendered MMGrantGrid as an HTML string. btnSave_Click
    ''' replays the tagged rows against the database and reloads the table, so edits stay in memory
    ''' until Save is pressed.
    ''' </summary>
    Dim UserId As Integer
    Dim connection As String
    Dim Provider As String
    Dim ocomfunction As CommonFunctions
    Dim ouser As User
    Dim oDoc As Document
    Dim ds As DataSet
    Dim dtable As DataTable
    Dim TempTable As DataTable
    Dim DView As DataView

    Dim TransactionList As ArrayList
    Private GrantRef As String
    Private GrantType As String

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The login name is parsed as an integer user id, so a login whose name is not a number
        ' throws here.
        UserId = CInt(Page.User.Identity.Name())
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Common_Grant))
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        oDoc = New Document(Provider, connection)
        ouser = New User(Provider, connection)

        ' GrantRef and GrantType are set only when GrantRef is in the query string; otherwise they
        ' stay Nothing for the loads and saves below.
        If Request.QueryString("GrantRef") IsNot Nothing Then
            GrantRef = Request.Params("GrantRef")
            GrantType = Request.QueryString("GrantType")
            ' Copies the user id, grant reference and grant type into the page's txt fields so the
            ' rendered page carries them.
            txtuid.Value = CStr(UserId)
            txtgref.Value = GrantRef
            txttype.Value = GrantType
        End If
        ' The working table is rebuilt only on first load, so edits held in TempMMGrant survive
        ' postbacks until Save.
        If Not Page.IsPostBack Then

            FillUserCodeDropDown()
            FillUserCodeNewRowDropDown()

            ds = ocomfunction.GRANT_GetAllGrants(GrantRef, GrantType, CStr(UserId))
            SharedValues.TempMMGrant = New DataTable()

            ' The status column goes on a copy, so ds.Tables(0) stays without it and is what the
            ' grid binds to below.
            TempTable = ds.Tables(0).Copy()
            TempTable.Columns.Add("Status", GetType(String))

            For RowsCount As Integer = 0 To TempTable.Rows.Count - 1
                ' "U" marks a row as loaded and unchanged; save skips such rows.
                TempTable.Rows(RowsCount)("Status") = "U"
            Next
            SharedValues.TempMMGrant = TempTable.Copy()
            SharedValues.TempMMGrant.AcceptChanges()

            MMGrantGrid1.DataSource = ds.Tables(0)
            MMGrantGrid1.DataBind()

        End If


        ' Each grant type sets its own label, and the description lookup needs GrantRef to parse
        ' as an integer. Any other type leaves the labels as they are.
        If GrantType = "D" Then
            Me.lblGrantSetOn.Text = "Document"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(CInt(GrantRef), GrantType)
        End If
        If GrantType = "N" Then
            Me.lblGrantSetOn.Text = "Nodes"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(CInt(GrantRef), GrantType)
        End If
        If GrantType = "T" Then
            Me.lblGrantSetOn.Text = "Tables"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(CInt(GrantRef), GrantType)
        End If
        ' Only GrantRef is HTML-encoded in the title.
        lblWindowTitle.Text = "Define Grant Access for : - " + lblGrantSetOn.Text + "(" + HttpUtility.HtmlEncode(GrantRef) + ")" + "-" + lblDescription.Text
    End Sub
    Sub FillUserCodeDropDown()

        ' The list excludes the logged-in user, so grants can only be given to other users.
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        MMGrantGrid1.UserDataSource = dtable
        MMGrantGrid1.DataBind()

    End Sub
    Sub FillUserCodeNewRowDropDown()
        Dim emptyrow As DataRow
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        ' The placeholder row is appended after the real users. Its blank user_code and -1 user_id
        ' set it apart from them.
        emptyrow = dtable.NewRow
        emptyrow("user_code") = ""
        emptyrow("user_id") = "-1"
        emptyrow("user_name") = "-Select-"
        dtable.Rows.Add(emptyrow)
        ddlusercode1.DataSource = dtable
        ddlusercode1.DataBind()

        ddlusercode1.SelectedValue = ""
    End Sub
    ''' <summary>
    ''' When the user code is unchanged, it edits the matching rows in place. When the user code
    ''' changes, it marks the old user's rows "D" and appends a new row. Either way it returns the
    ''' re-rendered grid without deleted rows.
    ''' </summary>
    <AjaxMethod()> _
    Public Function ModifyTempTable(ByVal OldUsercode As String, ByVal newUsercode As String, ByVal newUserName As String, ByVal newLevel As String, ByVal newFlow As String, ByVal gref As String, ByVal gtype As String) As String
        ' These helpers are built again here, not taken from Page_Load, and the grant reference
        ' and type come in as arguments.
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        ouser = New User(Provider, connection)
        ' With an empty table nothing changes, but the grid is still rendered and returned.
        If SharedValues.TempMMGrant.Rows.Count > 0 Then
            If OldUsercode = newUsercode Then
                For RowsCount As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    If SharedValues.TempMMGrant.Rows(RowsCount)("User_Code") = OldUsercode Then
                        SharedValues.TempMMGrant.Rows(RowsCount)("User_Code") = newUsercode
                        SharedValues.TempMMGrant.Rows(RowsCount)("User_Name") = newUserName
                        SharedValues.TempMMGrant.Rows(RowsCount)("Grant_Level") = newLevel
                        SharedValues.TempMMGrant.Rows(RowsCount)("Grant_Down") = newFlow
                        ' Only "U" rows become "M"; an "A" row stays "A", so a user added this
                        ' session and then edited is still inserted on save.
                        If SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "U" Then
                            SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "M"
                        End If
                        SharedValues.TempMMGrant.AcceptChanges()
                    End If
                Next RowsCount
            Else
                For RowsCount As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    If SharedValues.TempMMGrant.Rows(RowsCount)("User_Code") = OldUsercode Then
                        ' The replaced row is kept but marked "D", so Save can still delete its
                        ' grant.
                        SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "D"
                        SharedValues.TempMMGrant.AcceptChanges()
                    End If
                Next RowsCount
                Dim newrow As DataRow
                newrow = SharedValues.TempMMGrant.NewRow()
                newrow("User_No") = "-1"
                newrow("User_Code") = newUsercode
                newrow("User_Name") = newUserName
                newrow("Grant_type") = gtype
                newrow("Grant_ref") = gref
                newrow("Grant_Level") = newLevel
                newrow("Grant_Down") = newFlow
                ' The replacement row gets "M", not "A", so on save it goes through the update
                ' call rather than the insert call.
                newrow("Status") = "M"
                SharedValues.TempMMGrant.Rows.Add(newrow)
                SharedValues.TempMMGrant.AcceptChanges()
            End If
        End If

        DView = New DataView()
        ' The filter is applied to a copy, so the working table keeps its "D" rows for Save.
        DView.Table = SharedValues.TempMMGrant.Copy()
        DView.RowFilter = "Status Not In ('D')"
        ' A new grid instance is bound and rendered to a string, and that HTML is the return
        ' value.
        MMGrantGrid1 = New MMGrantGrid()
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(CInt(Page.User.Identity.Name()))
        MMGrantGrid1.UserDataSource = dtable
        MMGrantGrid1.DataSource = DView.ToTable()
        MMGrantGrid1.DataBind()
        Dim stringW As StringWriter = New StringWriter()
        Dim htmlW As HtmlTextWriter = New HtmlTextWriter(stringW)

        MMGrantGrid1.RenderControl(htmlW)
        ModifyTempTable = stringW.ToString
    End Function
    <AjaxMethod()> _
    Public Function DeleteValueTempTable(ByVal usercode As String) As String
        Dim GrantTable As DataTable
        Dim UserTable As New DataTable()
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        ouser = New User(Provider, connection)
        Try
            If SharedValues.TempMMGrant.Rows.Count > 0 Then
                For RowsCount As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    If SharedValues.TempMMGrant.Rows(RowsCount)("User_Code").ToString() = usercode Then
                        SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "D"
                    End If


                Next
                SharedValues.TempMMGrant.AcceptChanges()
            End If
        Catch ex As Exception
            ' A failure while marking is written into the response, and the grid is still rendered
            ' after it.
            Response.Write(ex.Message)
        End Try
        GrantTable = SharedValues.TempMMGrant
        ' Unlike the other methods, this filter is set on the working table's own DefaultView, not
        ' on a copy.
        GrantTable.DefaultView.RowFilter = "Status Not In ('D')"

        MMGrantGrid1 = New MMGrantGrid()

        UserTable = ouser.GetActiveUsers_Exclude_CurLogin(CInt(Page.User.Identity.Name()))
        MMGrantGrid1.UserDataSource = UserTable
        MMGrantGrid1.DataSource = GrantTable.DefaultView.ToTable
        MMGrantGrid1.DataBind()
        Dim stringW As StringWriter = New StringWriter()
        Dim htmlW As HtmlTextWriter = New HtmlTextWriter(stringW)
        MMGrantGrid1.RenderControl(htmlW)
        DeleteValueTempTable = stringW.ToString

    End Function

    <AjaxMethod()> _
    Public Function DrawAjaxGrid(ByVal id As String, ByVal uname As String, ByVal Level As String, ByVal flow As String, ByVal uid As String, ByVal gref As String, ByVal gtype As String) As String
        Dim newrow As DataRow
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ouser = New User(Provider, connection)
        ocomfunction = New CommonFunctions(Provider, connection)


        newrow = SharedValues.TempMMGrant.NewRow()
        newrow("User_No") = "-1"
        newrow("User_Code") = id
        newrow("User_Name") = uname
        newrow("Grant_type") = gtype
        newrow("Grant_ref") = gref
        newrow("Grant_Level") = Level
        newrow("Grant_Down") = flow
        newrow("Status") = "A"
        ' Inserting at position Rows.Count adds the row at the end of the table.
        SharedValues.TempMMGrant.Rows.InsertAt(newrow, SharedValues.TempMMGrant.Rows.Count)
        SharedValues.TempMMGrant.AcceptChanges()
        DView = New DataView
        DView.Table = SharedValues.TempMMGrant.Copy()
        DView.RowFilter = "Status Not In ('D')"
        MMGrantGrid1 = New MMGrantGrid()
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(CInt(Page.User.Identity.Name()))
        MMGrantGrid1.UserDataSource = dtable
        MMGrantGrid1.DataSource = DView.ToTable()
        MMGrantGrid1.DataBind()

        Dim htmlTW As HtmlTextWriter
        Dim stringW As System.IO.StringWriter = New System.IO.StringWriter()
        htmlTW = New HtmlTextWriter(stringW)
        MMGrantGrid1.RenderControl(htmlTW)
        DrawAjaxGrid = stringW.ToString()

    End Function

    ''' <summary>
    ''' Walks every row and acts on its Status: "D" deletes, "M" updates and "A" inserts the grant.
    ''' "U" rows are skipped.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim flow, level, usercode As String
        Dim grantUserId As Integer
        grantUserId = 0
        usercode = ""
        If SharedValues.TempMMGrant.Rows.Count > 0 Then
            For RowsCount As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                ' Each row gets its own transaction list, so an update runs in its own
                ' transaction.
                TransactionList = New ArrayList
                usercode = SharedValues.TempMMGrant.Rows(RowsCount)("user_code")
                level = SharedValues.TempMMGrant.Rows(RowsCount)("Grant_Level")
                flow = SharedValues.TempMMGrant.Rows(RowsCount)("Grant_Down")
                ' The database user id is looked up from the row's user code, since rows added in
                ' memory carry "-1" as User_No.
                grantUserId = ocomfunction.GRANT_GET_USERID(usercode)
                If SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "D" Then
                    ocomfunction.GRANT_DELETE_MMGRANT(CStr(grantUserId), GrantType, GrantRef)
                End If
                If SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "M" Then
                    ocomfunction.GRANT_UPDATE_MMGRANT(TransactionList, CStr(grantUserId), GrantType, GrantRef, level, flow, CStr(UserId))
                    ' A -1 result shows the error label, but the loop goes on with the remaining
                    ' rows.
                    If ocomfunction.ExecuteTransactionsForMMGrants(TransactionList) = -1 Then
                        lblError.Text = "Error while processing your request"
                        lblError.Visible = True
                    End If
                End If
                If SharedValues.TempMMGrant.Rows(RowsCount)("Status") = "A" Then
                    ocomfunction.GRANT_INSERT_MMGRANT(CStr(grantUserId), GrantType, GrantRef, level, flow, CStr(UserId))
                End If
            Next
        End If
        ' After saving, the dropdowns, working table and grid are rebuilt from the database in the
        ' same way as on first load. Every row therefore returns to "U".
        FillUserCodeDropDown()
        FillUserCodeNewRowDropDown()
        ds = ocomfunction.GRANT_GetAllGrants(GrantRef, GrantType, CStr(UserId))
        ' The old working table is disposed and replaced, not cleared, before the reload fills it
        ' again.
        SharedValues.TempMMGrant.Dispose()
        SharedValues.TempMMGrant = New DataTable()
        TempTable = ds.Tables(0).Copy()
        TempTable.Columns.Add("Status", GetType(String))
        For RowsCount As Integer = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(RowsCount)("Status") = "U"
        Next
        SharedValues.TempMMGrant = TempTable.Copy()
        SharedValues.TempMMGrant.AcceptChanges()
        MMGrantGrid1.DataSource = ds.Tables(0)
        MMGrantGrid1.DataBind()

    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled page error sends the browser to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
