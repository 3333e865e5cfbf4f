''' <summary>A document's details (?RefNo=), its versions in history and links to its actions; without
''' RefNo, a form that creates a document on the node of Session("NodalID").</summary>
Partial Public Class Document_DocumentProperties
    Inherits System.Web.UI.Page

    Protected WithEvents lblError, lblDocRef, lblDocDesc, lblVersion, lblStatus, lblSynopsis As Label
    Protected WithEvents lnkDownload, lnkCheckOut, lnkCheckIn, lnkReview, lnkApproval, lnkWatch, lnkGrant As HyperLink
    Protected WithEvents grdHistory As GridView
    Protected WithEvents pnlNew, pnlProperties As Panel
    Protected WithEvents txtDocRef, txtDocDesc, txtVersion, txtSynopsis As TextBox
    Protected WithEvents drpDocType, drpDocClass As DropDownList
    Protected WithEvents btnSave As Button

    ''' <summary>
    ''' With no RefNo the page shows only the new-document form; otherwise it fills the properties
    ''' panel, action links and history for that number.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oDoc As New Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        If Request.QueryString("RefNo") Is Nothing Then
            pnlNew.Visible = True
            pnlProperties.Visible = False
            ' Classes are bound only on the first request, so the chosen class survives the Save
            ' postback.
            If Not Page.IsPostBack Then
                drpDocClass.DataSource = oDoc.DCT_GetAllActiveDocClass()
                drpDocClass.DataTextField = "CLASS_DESC"
                drpDocClass.DataValueField = "DOC_CLASS"
                drpDocClass.DataBind()
            End If
            Exit Sub
        End If
        ' A non-numeric RefNo makes CInt throw, and Page_Error then handles it.
        Dim DocNo As Integer = CInt(Request.QueryString("RefNo"))
        Dim dt As DataTable = oDoc.GetDocumentDetailForDoc(DocNo)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            lblError.Text = "No such document."
            Exit Sub
        End If
        With dt.Rows(0)
            lblDocRef.Text = .Item("DOC_REF").ToString
            lblDocDesc.Text = .Item("DOC_DESC").ToString
            lblVersion.Text = .Item("VERSION").ToString
            lblStatus.Text = .Item("DOC_STATUS").ToString
            lblSynopsis.Text = .Item("SYNOPSIS").ToString
        End With
        ' Download and check-out go to the same page, told apart by their flags; every link
        ' carries the same document number.
        lnkDownload.NavigateUrl = "DocumentTempalteDownload.aspx?DocPropDownload=Y&DOC_NO=" & DocNo
        lnkCheckOut.NavigateUrl = "DocumentTempalteDownload.aspx?DOC_CHECK_OUT=Y&CallerPage=DocProp&DOC_NO=" & DocNo
        lnkCheckIn.NavigateUrl = "DocumentCheckIn.aspx?CallerPage=DocProp&DOC_NO=" & DocNo
        lnkReview.NavigateUrl = "DocumentReviewApproval.aspx?Action=R&DOC_No=" & DocNo
        lnkApproval.NavigateUrl = "DocumentReviewApproval.aspx?Action=A&DOC_No=" & DocNo
        lnkWatch.NavigateUrl = "../Alert/WatchDocument.aspx?NodalRequest=Y&Type=D&RefNo=" & DocNo
        lnkGrant.NavigateUrl = "../Common/Grant.aspx?GrantType=D&GrantRef=" & DocNo
        grdHistory.DataSource = oDoc.GetMMDOCHISTForDocument(DocNo)
        grdHistory.DataBind()
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim oDoc As New Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        ' With no NodalID in session, CInt(Nothing) gives 0.
        Dim NodeNum As Integer = CInt(Session("NodalID"))
        Dim UserID As String = Page.User.Identity.Name
        Dim DocRef As String = txtDocRef.Text.Trim
        ' Where the node gives the class a reference format, the reference is the next one after
        ' the highest that fits it: each run of "?" holds the number, padded to its length.
        Dim RefFmt As String = oDoc.GetDocumentReferenceFormat(NodeNum, drpDocClass.SelectedValue)
        ' An empty format leaves the typed reference as it is.
        If RefFmt.Length > 0 Then
            Dim LastRef As String = oDoc.GetDocumentReference(RefFmt)
            ' Each ? run becomes the number at the same place in LastRef plus one, zero-padded to
            ' the run's length: with "DOC-???" and "DOC-041", Mid(LastRef, 5, 3) is "041", giving
            ' "DOC-042". Where LastRef has nothing at that place, Val gives 0 and the run becomes
            ' "001"; "999" grows to "1000", as padding never shortens.
            DocRef = Regex.Replace(RefFmt, "\?+", Function(m As Match) (Val(Mid(LastRef, m.Index + 1, m.Length)) + 1).ToString.PadLeft(m.Length, "0"c))
        End If
        ' Description is checked before the duplicate test; no test is made on the reference's own
        ' length.
        If Len(txtDocDesc.Text.Trim) = 0 Then
            lblError.Text = "Enter Description"
        ElseIf oDoc.DOC_REF_EXISTS_FOR_DOC_REF(NodeNum, drpDocClass.SelectedValue, DocRef) Then
            lblError.Text = "Duplicate Document Reference."
        Else
            oDoc.INSERT_MMDOCUMENT(DocRef, txtDocDesc.Text.Trim, drpDocType.SelectedValue, drpDocClass.SelectedValue, txtVersion.Text.Trim, txtSynopsis.Text.Trim, Now, UserID, Nothing, Nothing, Nothing, "N", Now, UserID, NodeNum, Nothing)
            ' The number sent to check-in is the one GetDocNoForDocument gives after the insert.
            Response.Redirect("DocumentCheckIn.aspx?DOC_NO=" & oDoc.GetDocNoForDocument())
        End If
    End Sub

    ''' <summary>
    ''' Any unhandled error, such as a bad RefNo, sends the user to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
