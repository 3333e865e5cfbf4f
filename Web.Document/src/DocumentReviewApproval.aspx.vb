''' <summary>
''' ?DOC_No=&amp;Action=A|R. The document's author chooses reviewers (R) or approvers (A); a chosen
''' user whose review is pending records a decision and a comment. MM_Service turns the review rows
''' into alerts.
''' </summary>
Partial Public Class Document_DocumentReviewApproval
    Inherits System.Web.UI.Page

    Protected WithEvents lblTitle, lblError, lblDocument As Label
    Protected WithEvents grdReviews, grdComments As GridView
    Protected WithEvents pnlSend, pnlDecide As Panel
    Protected WithEvents lstUsers As ListBox
    Protected WithEvents drpDecision As DropDownList
    Protected WithEvents txtComment As TextBox
    Protected WithEvents btnSend, btnDecide As Button

    ''' <summary>
    ''' Set again by Page_Load on every request; the button handlers run after it and rely on these
    ''' values.
    ''' </summary>
    Private oDoc As Document
    Private UserID, DocNo As Integer
    Private Action, Version As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider"), Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        UserID = CInt(User.Identity.Name)
        DocNo = CInt(Request.QueryString("DOC_No"))
        ' Any Action other than "A", none included, is handled as review "R".
        Action = IIf(Request.QueryString("Action") = "A", "A", "R")
        oDoc = New Document(Provider, Connection)
        lblTitle.Text = IIf(Action = "A", "Send for approval", "Send for review")
        Dim dt As DataTable = oDoc.GetDocumentDetailForDoc(DocNo)
        ' For an unknown document both panels are hidden, so neither button can be used.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            lblError.Text = "No such document."
            pnlSend.Visible = False
            pnlDecide.Visible = False
            Exit Sub
        End If
        ' Version scopes the comments listed and those saved to the document's current version.
        Version = dt.Rows(0)("VERSION").ToString
        lblDocument.Text = dt.Rows(0)("DOC_REF").ToString & " - " & dt.Rows(0)("DOC_DESC").ToString & " (" & Version & ")"
        ' Users are bound only on the first request, so the selections made survive the Send
        ' postback; the current user is left out of the list.
        If Not IsPostBack Then
            lstUsers.DataSource = New User(Provider, Connection).GetActiveUsers_Exclude_CurLogin(UserID)
            lstUsers.DataTextField = "USER_NAME"
            lstUsers.DataValueField = "USER_ID"
            lstUsers.DataBind()
        End If
        ' ShowReviews runs on every load and again after each button, so the grids show rows just
        ' written.
        ShowReviews()
    End Sub

    ''' <summary>Lists the reviews and comments; the decision panel shows while the user's own review is pending.</summary>
    Private Sub ShowReviews()
        SharedValues.SharedDocReviewApprovalDt = oDoc.SEL_DOCREVIEW_FOR_DOC(DocNo).Tables(0)
        grdReviews.DataSource = SharedValues.SharedDocReviewApprovalDt
        grdReviews.DataBind()
        SharedValues.SharedDocRejectionApprovalDt = oDoc.SELECT_DOC_REVIEW_COMMENT_ALL(UserID, DocNo, Version, "ALL").Tables(0)
        grdComments.DataSource = SharedValues.SharedDocRejectionApprovalDt
        grdComments.DataBind()
        ' For UserID 7 the filter reads USER_ID = 7 AND (STATUS IS NULL OR STATUS = 'P'); any
        ' match shows the decision panel.
        pnlDecide.Visible = SharedValues.SharedDocReviewApprovalDt.Select("USER_ID = " & UserID & " AND (STATUS IS NULL OR STATUS = 'P')").Length > 0
    End Sub

    Protected Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim TransList As New ArrayList
        For Each item As ListItem In lstUsers.Items
            If item.Selected Then
                ' Each selected user adds to TransList a pending review row, flagged for review or
                ' for approval by Action; nothing is executed yet.
                oDoc.INS_MMDOCREVIEW(TransList, DocNo, CInt(item.Value), IIf(Action = "R", "Y", "N"), IIf(Action = "A", "Y", "N"), Version, Now, "P", Action, Nothing, Nothing)
            End If
        Next
        ' An empty list means no user was selected, and nothing is written.
        If TransList.Count = 0 Then
            lblError.Text = "Choose at least one user."
            Exit Sub
        End If
        ' The document's update joins the same list, so reviews and document change run through
        ' one execute call, where -1 means failure.
        oDoc.UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(TransList, Action, DocNo)
        If oDoc.ExecuteTransactionsForDocApproveReview(TransList) = -1 Then
            lblError.Text = "Error occured while processing your request"
        End If
        ShowReviews()
    End Sub

    Protected Sub btnDecide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        Dim TransList As New ArrayList
        ' The user's highest comment number for this version is kept in SharedValues before the
        ' new comment is queued.
        SharedValues.SharedDocReviewMaxCommentNo = oDoc.SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(UserID, Version, DocNo)
        oDoc.INSERT_MMDOCREVIEWCOMMENT(TransList, DocNo, UserID, Version, Action, "", txtComment.Text.Trim, drpDecision.SelectedValue, Now, UserID, Nothing)
        ' Comment and review status update are queued together and run in one call; -1 means
        ' failure.
        oDoc.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(TransList, DocNo, UserID, drpDecision.SelectedValue)
        If oDoc.ExecuteTransactionListForDOCRvw(TransList) = -1 Then
            lblError.Text = "Error occured while processing your request"
        End If
        ShowReviews()
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
