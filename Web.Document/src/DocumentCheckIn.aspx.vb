Imports System.Configuration
Imports System.IO
Imports System.Data
Imports MM_CommonFunctions
Imports MM_Document


Partial Class Document_DocumentCheckIn
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Document number taken from the DOC_NO query string value. It is the key for every lookup,
    ''' blob write, history copy and redirect on this page.
    ''' </summary>
    Protected ParamDocNo As Int32
    Dim CallerPage As String
    Dim ObjCommonFunctions As CommonFunctions
    Dim ObjDocument As Document
    Dim DtDocument As DataTable
    Dim UserID As Integer
    Dim DOC_BLOB As Byte()
    ''' <summary>
    ''' Set by SaveToMMDOCBLOB. It tells the check-in actions whether the current document row needs
    ''' copying into history before it is updated.
    ''' </summary>
    Dim FirstCheckIn As Boolean = False
    ''' <summary>
    ''' Collects the pending database operations queued by the Document methods.
    ''' ExecuteCheckInTransction later runs them together, so each submit must start with a new
    ''' list.
    ''' </summary>
    Dim TransactionList As ArrayList
    ''' <summary>
    ''' Declared as Object so each can hold Nothing when its input box or the upload is empty,
    ''' rather than an empty string.
    ''' </summary>
    Dim DOC_VERSION, DOC_SYNOPSIS, UPLOAD_FILE_URL, DOC_LAST_MODIFIED_DATE As Object
    Dim Connection As String
    Dim Provider As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The identity name must be numeric; otherwise CInt throws and Page_Error redirects to the
        ' exception page.
        UserID = CInt(Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ObjCommonFunctions = New CommonFunctions(Provider, Connection)
        ObjDocument = New Document(Provider, Connection)

        ClearControls()


        If Not ViewState("FILE_URL") Is Nothing Then
        End If

        ' Runs on every request, postbacks included, because DtDocument is a plain field that does
        ' not survive between requests. The check-in actions and ValidBrowsedDocument all read its
        ' first row.
        If Request.Params.Count > 0 Then
            ParamDocNo = Request.QueryString.Get("DOC_NO")
            CallerPage = Request.QueryString.Get("CallerPage")
            'Note : Always get the Document information  using ParamDcocno   
            GetDocumentData(ParamDocNo)
        End If


        ' Binding only on the first request keeps the values the user typed, which arrive on
        ' postback, from being overwritten by the stored row.
        If Page.IsPostBack = False Then
            BindDocumentData()
        End If
    End Sub


    ''' <summary>
    ''' Runs at the start of every load, so an error from an earlier submit is gone.
    ''' Action_SubmitForApproval and Action_SubmitForReview rely on an empty label meaning the
    ''' check-in succeeded.
    ''' </summary>
    Private Sub ClearControls()
        lblError.Text = ""
    End Sub

    Private Sub GetDocumentData(ByVal DOC_NO As Integer)
        'To get Document details
        DtDocument = New DataTable
        DtDocument = ObjDocument.SELECT_DOC_FOR_CHECK_IN(ParamDocNo)
    End Sub

    ''' <summary>
    ''' Only the first row is shown. A missing table or an empty result leaves the boxes as the page
    ''' markup defines them.
    ''' </summary>
    Private Sub BindDocumentData()
        If Not DtDocument Is Nothing Then
            If DtDocument.Rows.Count > 0 Then
                With DtDocument
                    txtDoumentName.Text = IIf(.Rows(0).Item("DOC_DESC").ToString.Length > 0, .Rows(0).Item("DOC_DESC").ToString, "")
                    txtFileURL.Text = IIf(.Rows(0).Item("SUBMISSION_URL").ToString.Length > 0, .Rows(0).Item("SUBMISSION_URL").ToString, "")
                    txtDocumentVersion.Text = IIf(.Rows(0).Item("VERSION").ToString.Length > 0, .Rows(0).Item("VERSION").ToString, "")
                    txtSynopsis.Text = IIf(.Rows(0).Item("SYNOPSIS").ToString.Length > 0, .Rows(0).Item("SYNOPSIS").ToString, "")
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no file was chosen. The missing-file case is reported later, in
    ''' ValidUserInput. DtDocument must hold a row here, or Rows(0) throws.
    ''' </summary>
    Private Function ValidBrowsedDocument() As Boolean
        ValidBrowsedDocument = True
        If FileUpd.HasFile = True Then
            ' Only the last three characters of the file name are compared with the catalogue's
            ' DOC_TYPE.
            If CheckValidDocumentType(Right(FileUpd.FileName, 3), DtDocument.Rows(0).Item("DOC_TYPE")) = False Then
                lblError.Text = "WARNING: File selected is a different type than the catalogue assumes."
                lblError.Visible = True
                Return False
            ElseIf CheckDocumentAccessible(FileUpd.FileName) = False Then
                lblError.Text = "Error: File specification cannot be found."
                lblError.Visible = True
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Matches by case-insensitive substring search in a comma list. For example, with DOC_TYPE
    ''' "1", "report.DOC" gives "DOC", which InStr finds at position 1, so it returns True.
    ''' "report.docx" gives "ocx", which is not found, so it returns False. Type "9" rejects every
    ''' file, while "-1", "99" and unknown codes accept any.
    ''' </summary>
    Private Function CheckValidDocumentType(ByVal FileExtension As String, ByVal DOC_TYPE As String) As Boolean
        'Extennsions: ms-word,rtf,ms-excel,xls,ppt,ms-powerpoint,jpeg,jpg,gif,
        '             mpp,mdb,ms-access,sql,vsd,Diagrams,txt,css,xml,html,htm 

        Select Case DOC_TYPE   'DOC_TYPE checklist for what format is intended for SUBMISSION_URL
            Case "-1"
                Return True
            Case "1"   'ms-word,rtf
                Return IIf(InStr("doc,rtf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "2"   'ms-excel,xls
                Return IIf(InStr("xls", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "3"   'ms-powerpoint,ppt
                Return IIf(InStr("ppt", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "4"  'pictures
                Return IIf(InStr("gif,jpeg,jpg", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "5"  'ms-project 
                Return IIf(InStr("mpp", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "6"  'ms-access,database
                Return IIf(InStr("mdb", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "7"
                Return IIf(InStr("sql", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "8"
                Return IIf(InStr("vsd", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "9"
                Return False
            Case "10"
                Return IIf(InStr("txt,css", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "11"
                Return IIf(InStr("xml", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "12"
                Return IIf(InStr("html,htm", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "99"
                Return True
            Case Else
                Return True
        End Select
    End Function

    Private Function CheckDocumentAccessible(ByVal FILE_PATH As String) As Boolean
        CheckDocumentAccessible = True
        Try
            Return True
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The checks run in this order: a version is required, then the chosen file's type is checked,
    ''' then a file must be present. With no file chosen, ValidBrowsedDocument passes, and the third
    ''' check produces the upload message.
    ''' </summary>
    Private Function ValidUserInput() As Boolean
        'This function will validate Current Document Version and DescriptionShould
        '(i) should not be empty 

        'Check if the new version already exists
        ValidUserInput = True
        If txtDocumentVersion.Text.Trim.Length = 0 Then
            lblError.Text = "Enter document version."
            lblError.Visible = True
            Return False
        ElseIf ValidBrowsedDocument() = False Then
            Return False
        ElseIf FileUpd.FileName.Length = 0 Then
            lblError.Text = "Please upload new version document."
            lblError.Visible = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Validation runs once, before dispatch. A drop-down value other than 1 to 4 does nothing
    ''' after validation passes.
    ''' </summary>
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If ValidUserInput() = False Then Exit Sub
        Select Case drpNextAction.SelectedValue
            Case "1"   'Check IN
                Action_CheckIn()
            Case "2"   'Leave Checked Out
                Action_LeaveCheckedOut()
            Case "3"   'Submit for approval
                Action_SubmitForApproval()
            Case "4"   'Submit for review
                Action_SubmitForReview()
        End Select
    End Sub

    ''' <summary>
    ''' Check-in puts the uploaded bytes in the blob table and copies the existing row to history
    ''' unless this is the first blob. It then updates the document row with status "I" and runs all
    ''' queued operations as one batch.
    ''' </summary>
    Private Sub Action_CheckIn()
        'Check In action
        'Copy the document from mm_doc to mm_doc_hist (same doc_no)
        'Update mm_doc status to in . Update the new URL with latest file_name , version , synopsis 
        Dim ReturnedValue As Integer
        ' A new list per submit, so operations from an earlier attempt are never replayed.
        TransactionList = New ArrayList
        DOC_LAST_MODIFIED_DATE = Nothing
        DOC_VERSION = IIf(txtDocumentVersion.Text.Trim.Length > 0, txtDocumentVersion.Text.Trim, Nothing)
        DOC_SYNOPSIS = IIf(txtSynopsis.Text.Trim.Length > 0, txtSynopsis.Text.Trim, Nothing)
        ' Nothing when no file was posted. Later this decides whether the last-modified date is
        ' set.
        UPLOAD_FILE_URL = IIf(FileUpd.FileName.Trim.Length > 0, FileUpd.PostedFile.FileName.Trim, Nothing)

        'Checking version in DtDocument table
        'Version is Not Null...Check if it exist in doc_hist
        'Bug id 11904...MMS-Uncaught Exception
        If IsDBNull(DtDocument.Rows(0).Item("VERSION")) = True Then
            lblError.Text = "Version is Null. Check In is not possible"
            lblError.Visible = True
        Else
            ' Only when a stored version exists is the entered version checked against history. A
            ' duplicate version there aborts before anything is queued.
            If DtDocument.Rows(0).Item("VERSION").ToString.Length > 0 Then
                If ObjDocument.DocumentExistsInDocHist(ParamDocNo, txtDocumentVersion.Text.Trim) = True Then
                    'Version is not Null.Doc also existed in doc_hist...
                    lblError.Text = "Doc version " & txtDocumentVersion.Text.Trim & " already in Document History.Check In is not possible"
                    lblError.Visible = True
                    Exit Sub
                End If
            End If

            ' Must run before the FirstCheckIn test, because it sets that flag. When no blob
            ' existed yet, the row is not copied to history.
            SaveToMMDOCBLOB(ParamDocNo)
            If Not FirstCheckIn Then
                ObjDocument.CopyMMdocumentToMmDocHistForCheckIn(ParamDocNo, TransactionList)
            End If

            If ReturnedValue = -1 Then
                lblError.Text = "Some problem in CopyMMdocumentToMmDocHistForCheckIn"
                lblError.Visible = True
            Else
                ' The last-modified date is stamped only when a file was uploaded; otherwise
                ' Nothing is passed.
                If UPLOAD_FILE_URL Is Nothing = False Then
                    DOC_LAST_MODIFIED_DATE = Now
                End If
                ObjDocument.UpdateMMDocumentForCheckIn(TransactionList, ParamDocNo, DOC_LAST_MODIFIED_DATE, Now, "I", UserID, UserID, FileUpd.PostedFile.FileName, DOC_VERSION, DOC_SYNOPSIS)
                ' Runs every queued blob, history and document operation. A result of -1 signals
                ' failure, and no redirect happens then.
                ReturnedValue = ObjDocument.ExecuteCheckInTransction(TransactionList)
                If ReturnedValue = -1 Then
                    lblError.Text = "Error occured while processing your request"
                    lblError.Visible = True
                Else
                    ' The redirect happens only for plain check-in. Submit for approval and submit
                    ' for review call this method too, and they redirect on their own afterwards.
                    If drpNextAction.SelectedValue = 1 Then
                        'If properties page have called this page to checkin, it should send back to properties page on Checkin
                        If Not Session("NodalID") Is Nothing And CallerPage = "DocProp" Then
                            Response.Redirect("DocumentProperties.aspx?RefNo=" & ParamDocNo)
                        ElseIf Not Session("NodalID") Is Nothing Then
                            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
                        End If
                        If CallerPage = "Home" Then
                            Response.Redirect("../home.aspx")
                        ElseIf CallerPage = "DocProp" Then
                            Response.Redirect("DocumentProperties.aspx?RefNo=" & ParamDocNo)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without an uploaded file. With a file, it records the name in ViewState and the
    ''' URL box. With a positive document number, it also queues a blob write into TransactionList.
    ''' </summary>
    Private Sub SaveToMMDOCBLOB(Optional ByVal Doc_No As Integer = 0)
        If FileUpd.HasFile = True Then
            ViewState("FILE_URL") = FileUpd.FileName
            txtFileURL.Text = FileUpd.FileName
            If Doc_No > 0 Then
                ' Create a stream to putput the document in mm_doc_blob table
                Dim objStream As Stream = FileUpd.PostedFile.InputStream
                Dim intLength As Integer = FileUpd.PostedFile.ContentLength

                ' An upper bound of ContentLength minus one gives an array of exactly
                ' ContentLength bytes.
                ReDim DOC_BLOB(intLength - 1)
                objStream.Read(DOC_BLOB, 0, intLength)
                ' The flag passed to UpdateMMDocBlobForCheckIn tells it whether a blob row already
                ' exists for this document. FirstCheckIn records the same fact for the caller.
                If ObjDocument.DocumentExistsInBLOB(Doc_No) = False Then
                    ObjDocument.UpdateMMDocBlobForCheckIn(Doc_No, DOC_BLOB, False, TransactionList)
                    FirstCheckIn = True
                Else
                    ObjDocument.UpdateMMDocBlobForCheckIn(Doc_No, DOC_BLOB, True, TransactionList)
                    FirstCheckIn = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as Action_CheckIn, with three differences. It keeps the document's
    ''' current DOC_STATUS instead of "I", exits early on a null version, and turns any exception
    ''' into the generic error message.
    ''' </summary>
    Private Sub Action_LeaveCheckedOut()
        'Leave it checked out
        'Copy the document from mm_doc to mm_doc_hist (same version)
        'Update mm_doc status to I. Update the new URL with latest file_name , version , synopsis 
        Dim ReturnedValue As Integer
        TransactionList = New ArrayList
        DOC_LAST_MODIFIED_DATE = Nothing
        DOC_VERSION = IIf(txtDocumentVersion.Text.Trim.Length > 0, txtDocumentVersion.Text.Trim, Nothing)
        DOC_SYNOPSIS = IIf(txtSynopsis.Text.Trim.Length > 0, txtSynopsis.Text.Trim, Nothing)
        UPLOAD_FILE_URL = IIf(FileUpd.FileName.Trim.Length > 0, FileUpd.PostedFile.FileName.Trim, Nothing)
        Try
            'Checking whether the version selected exist in DOC_HIST
            ReturnedValue = 0
            If IsDBNull(DtDocument.Rows(0).Item("VERSION")) = True Then
                lblError.Text = "Version is Null."
                lblError.Visible = True
                Exit Sub
            ElseIf DtDocument.Rows(0).Item("VERSION").ToString.Length > 0 Then
                If ObjDocument.DocumentExistsInDocHist(ParamDocNo, txtDocumentVersion.Text.Trim) = True Then
                    lblError.Text = "Doc already in DocHist..."
                    lblError.Visible = True
                    Exit Sub
                End If
            End If

            SaveToMMDOCBLOB(ParamDocNo)
            If Not FirstCheckIn Then
                ObjDocument.CopyMMdocumentToMmDocHistForCheckIn(ParamDocNo, TransactionList)
            End If

            If UPLOAD_FILE_URL Is Nothing = False Then
                DOC_LAST_MODIFIED_DATE = Now
            End If
            ' The status comes from the stored row, so the document stays in whatever state it was
            ' in.
            ObjDocument.UpdateMMDocumentForCheckIn(TransactionList, ParamDocNo, DOC_LAST_MODIFIED_DATE, Now, DtDocument.Rows(0).Item("DOC_STATUS"), UserID, UserID, UPLOAD_FILE_URL, DOC_VERSION, DOC_SYNOPSIS)
            ReturnedValue = ObjDocument.ExecuteCheckInTransction(TransactionList)
            If ReturnedValue = -1 Then
                lblError.Text = "Error occured while processing your request"
                lblError.Visible = True
                Exit Sub
            End If
            ' Redirects only when action 2 was chosen. Without a recognised CallerPage the user
            ' stays on this page.
            If drpNextAction.SelectedValue = 2 Then
                If CallerPage = "Home" Then
                    Response.Redirect("../home.aspx")
                ElseIf CallerPage = "DocProp" Then
                    Response.Redirect("./DocumentProperties.aspx?RefNo=" & ParamDocNo)
                End If
            End If
        Catch ex As Exception
            lblError.Text = "Error occured while processing your request"
            lblError.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the full check-in. With the drop-down at 3, Action_CheckIn does not redirect, so
    ''' control returns here. Text in lblError means a step failed.
    ''' </summary>
    Private Sub Action_SubmitForApproval()
        'Update the file. Set it the approval on hold . Do not allow the user to change the status to approved.User can only change to rejected/ Modify
        Action_CheckIn()
        If lblError.Text.Length > 0 Then Exit Sub
        ' Passes the document number and Action=A on to the review and approval page.
        Response.Redirect("./DocumentReviewApproval.aspx?DOC_No=" & ParamDocNo & "&Action=A")
    End Sub

    ''' <summary>
    ''' Same pattern as submit for approval, but sends Action=R to the review and approval page.
    ''' </summary>
    Private Sub Action_SubmitForReview()
        'Update the file. Set it under review. 
        Action_CheckIn()
        If lblError.Text.Length > 0 Then Exit Sub
        Response.Redirect("./DocumentReviewApproval.aspx?DOC_No=" & ParamDocNo & "&Action=R")
    End Sub

    ''' <summary>
    ''' Any unhandled exception on this page, including a failed conversion of the user ID, ends at
    ''' the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
