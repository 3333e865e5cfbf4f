''' <summary>?NodalRequest=Y&amp;Type=D&amp;RefNo=: adds, changes or removes the user's watch on an item.</summary>
Partial Public Class Alert_WatchDocument
    Inherits System.Web.UI.Page

    Protected WithEvents lblDescription, lblError As Label
    Protected WithEvents drpStatusToSend, drpSendType As DropDownList
    Protected WithEvents txtExternalEmail As TextBox
    Protected WithEvents btnSave, btnRemove As Button

    ''' <summary>
    ''' Set in Page_Load on every request, before any button handler runs.
    ''' </summary>
    Private oCommon As CommonFunctions
    Private UserID, RefNo As Integer
    Private WatchType As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oCommon = New CommonFunctions(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        UserID = CInt(User.Identity.Name)
        ' A non-numeric RefNo throws here and goes to Page_Error.
        RefNo = CInt(Request.QueryString("RefNo"))
        WatchType = Request.QueryString("Type")
        lblDescription.Text = oCommon.SELECT_WATCH_DESCRIPTION(RefNo, WatchType)
        ' The saved watch is loaded only on the first request, so the user's edits survive the
        ' Save postback; a stored value not among a list's items makes SelectedValue throw.
        If Not IsPostBack Then
            Dim rdr As IDataReader = oCommon.GetWatchDetailForItemNo(UserID, WatchType, RefNo)
            If rdr.Read() Then
                drpStatusToSend.SelectedValue = rdr("STATUS_TO_SEND").ToString
                drpSendType.SelectedValue = rdr("SEND_TYPE").ToString
                txtExternalEmail.Text = rdr("EXTERNAL_EMAIL").ToString
            End If
            ' Closed whether or not a row was found.
            rdr.Close()
        End If
        ' Remove shows only while a watch exists.
        btnRemove.Visible = oCommon.CheckDocHasWatch(UserID, WatchType, RefNo)
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim rows As Integer
        ' An existing watch is updated, otherwise one is inserted; -1 from either means failure.
        If oCommon.CheckDocHasWatch(UserID, WatchType, RefNo) Then
            rows = oCommon.UPDATE_MMWATCHES(UserID, WatchType, RefNo, drpStatusToSend.SelectedValue, drpSendType.SelectedValue, txtExternalEmail.Text.Trim)
        Else
            rows = oCommon.INSERT_MMWATCHES(UserID, WatchType, RefNo, drpStatusToSend.SelectedValue, drpSendType.SelectedValue, txtExternalEmail.Text.Trim)
        End If
        lblError.Text = IIf(rows = -1, "Error occured while processing your request.", "Watch saved.")
        ' Remove is shown after a save, whatever its result.
        btnRemove.Visible = True
    End Sub

    Protected Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        lblError.Text = IIf(oCommon.DELETE_MMWATCHES(UserID, WatchType, RefNo) = -1, "Error occured while processing your request.", "Watch removed.")
        ' Remove is hidden after the attempt, whatever its result.
        btnRemove.Visible = False
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
