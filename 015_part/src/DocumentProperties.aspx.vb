''' <summary>A document's details (?RefNo=), its versions in history and links to its actions.</summary>
Partial Public Class Document_DocumentProperties
    Inherits System.Web.UI.Page

    Protected WithEvents lblError, lblDocRef, lblDocDesc, lblVersion, lblStatus, lblSynopsis As Label
    Protected WithEvents lnkDownload, lnkCheckOut, lnkCheckIn, lnkReview, lnkApproval, lnkWatch, lnkGrant As HyperLink
    Protected WithEvents grdHistory As GridView

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oDoc As New Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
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

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
