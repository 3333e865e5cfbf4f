Option Strict Off
Imports System.Configuration
Imports MM_Document
Imports MM_User
Imports MM_CommonFunctions
Imports System.Web

Public Partial Class Document_DocumentTempalteDownload
    Inherits System.Web.UI.Page
    Private Provider As String
    Private Connection As String
    ''' <summary>
    ''' The fetch helpers below fill TemplateName and Template, and Page_Load reads them afterwards.
    ''' Starting TemplateName at "" lets the Length checks skip the download when no row was found.
    ''' </summary>
    Private TemplateName As String = ""
    Private Template As Byte()
    Private DocVersion As String = ""
    Private objDocument As Document
    Private objCommFunction As CommonFunctions

   

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)

        ' Version history download. The file name is VERSION, a dash, and the text after the last
        ' backslash of the stored path; for example, VERSION "2" with "C:\docs\plan.doc" gives
        ' "2-plan.doc". With no backslash, LastIndexOf gives -1, Mid starts at 1, and the whole
        ' name is kept.
        If (Not Request.QueryString("DOCPROPDOCHIST") Is Nothing) AndAlso (Request.QueryString("DOCPROPDOCHIST") = "Y") Then
            
            GetDocumentBlobForDocHistory(CInt(Request.QueryString("DOC_NO")), Request.QueryString("VERSION"))
            If TemplateName.Length > 0 Then
                ' The MIME type is chosen from the last three characters of the stored name, such
                ' as "doc".
                FileDownLoad(objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3)), Request.QueryString("VERSION").ToString & "-" & Microsoft.VisualBasic.Mid(TemplateName, (TemplateName.LastIndexOf("\") + 2)), Template, 3000)
            End If
        End If

        ' Template download for a node and document class. The saved name is the FileName query
        ' value plus the last four characters of the template name; for example, "Report" with
        ' "x.dot" gives "Report.dot".
        If (Not Request.QueryString("TemplateDownload") Is Nothing) AndAlso (Request.QueryString("TemplateDownload") = "Y") And (Not Request.QueryString("NodeNum") Is Nothing) And (Not Request.QueryString("DocClass") Is Nothing) And (Not Request.QueryString("TemplateDownload") Is Nothing) Then
            GetDocumentTemplate(Request.QueryString("NodeNum"), (Request.QueryString("DocClass")))
            If TemplateName.Length > 0 Then
                FileDownLoad(objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3)), Request.QueryString("FileName").ToString & Microsoft.VisualBasic.Right(TemplateName, 4), Template, 3000)
            End If
        End If


        If Not Request.QueryString("DOC_NO") And (((Not Request.QueryString("DocPropDownload") Is Nothing) Or (Not Request.QueryString("MyDocHomePage") Is Nothing))) Then
            Dim DocNo As Integer = CInt(Request.QueryString("DOC_NO").ToString)
            GetDocumentFileData(Request.QueryString("DOC_NO"))


            ' This branch tests the bytes rather than the name and returns right after streaming.
            If Not Template Is Nothing Then
                FileDownLoad(objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3)), Microsoft.VisualBasic.Mid(TemplateName, (TemplateName.LastIndexOf("\") + 2)), Template, 1000)
                Exit Sub
            End If

        End If

        If Not Request.QueryString("DOC_NO") And (Not Request.QueryString("DownloadFor") Is Nothing) Then
            GetDocumentReviewBlobData(Request.QueryString("DOC_NO"), Request.QueryString("VERSION"), Request.QueryString("USER_ID"))

            If TemplateName.Length > 0 Then
                FileDownLoad((objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3))), Microsoft.VisualBasic.Mid(TemplateName, (TemplateName.LastIndexOf("\") + 2)), Template, 1000)
            End If

        End If

        ' Check-out download. The document is first marked "O" with the current user and time; if
        ' that update returns -1, an alert is queued and no file is sent.
        If Not Request.QueryString("DOC_NO") And (Not Request.QueryString("DOC_CHECK_OUT") Is Nothing) Then
            Dim CallerPage As String = ""
            If Not IsNothing(Request.QueryString("CallerPage")) Then CallerPage = Request.QueryString("CallerPage")
            GetDocumentFileData(Request.QueryString("DOC_NO"))

            If TemplateName.Length > 0 Then


                'Updation for the  CheckOut checkedoutBy  CheckOutDate

                If (objDocument.UpdateMMDocumentForCheckOut(Request.QueryString("DOC_NO"), "O", Me.Page.User.Identity.Name, Now())) = -1 Then
                    ' The alert is registered as a startup script, so it runs when the page itself
                    ' renders instead of a file being returned.
                    ClientScript.RegisterStartupScript(Me.GetType(), "CheckOutError", "alert('Error while processing your request for Check Out Process...');", True)
                    Exit Sub
                End If

                FileDownLoad(objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3)), Microsoft.VisualBasic.Mid(TemplateName, (TemplateName.LastIndexOf("\") + 2)), Template, 1000)

                If CallerPage = "Home" Then
                    Try
                    Catch ex As Exception
                    End Try

                ElseIf CallerPage = "DocProp" Then
                End If
            End If

        End If

        If Not Request.QueryString("DOC_NO") And (Not Request.QueryString("DownloadForDocReview") Is Nothing) Then
            GetDocumentFileData(Request.QueryString("DOC_NO"))
            If TemplateName.Length > 0 Then
                FileDownLoad((objCommFunction.GetMIMEType(Microsoft.VisualBasic.Right(TemplateName, 3))), Microsoft.VisualBasic.Mid(TemplateName, (TemplateName.LastIndexOf("\") + 2)), Template, 1000)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Both template fields are filled only when the first matching row has a non-null
    ''' TEMPLATE_NAME, so a row without a template leaves the page with no download.
    ''' </summary>
    Private Sub GetDocumentTemplate(ByVal NodeNum As Integer, ByVal DocClass As String)
        Dim dTbl As DataTable

        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)
        dTbl = objDocument.DCT_GetNodeClassForNode(NodeNum, DocClass)
        If Not dTbl Is Nothing Then
            If dTbl.Rows.Count > 0 Then
                If Not IsDBNull(dTbl.Rows(0)("TEMPLATE_NAME")) Then
                    TemplateName = dTbl.Rows(0)("TEMPLATE_NAME").ToString
                    Template = dTbl.Rows(0)("TEMPLATE")
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Discards any buffered output, sends the bytes as an attachment with an explicit length, and
    ''' ends the response, so at most one file goes out per request. Exceptions raised here are
    ''' caught and dropped.
    ''' </summary>
    Private Sub FileDownLoad(ByVal MimeType As String, ByVal FileName As String, ByVal FileData As Byte(), Optional ByVal ScriptTimeOut As Short = 1000)
        Try
            Server.ScriptTimeout = 300000
            Response.Clear()
            Response.AddHeader("Content-Disposition", "attachment;filename=" & FileName)
            Response.AddHeader("Content-Length", FileData.Length)
            Response.ContentType = MimeType
            Response.OutputStream.Write(FileData, 0, FileData.Length)
            Response.End()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The file name comes from a separate lookup from the bytes. An empty result table clears
    ''' Template, while a null table leaves the earlier values in place.
    ''' </summary>
    Public Sub GetDocumentFileData(ByVal Doc_No As Integer)
        Dim docTbl As DataTable
        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)

        TemplateName = objDocument.GetSubmittedFileName(Doc_No)
        docTbl = objDocument.GET_DOC_BLOB(Doc_No)
        If Not docTbl Is Nothing Then
            If docTbl.Rows.Count > 0 Then
                Template = docTbl.Rows(0)("DOC_BLOB")
            Else
                Template = Nothing
            End If
        End If

    End Sub


    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Picks the review copy by document, version and reviewing user, taking the name from
    ''' BLOB_NAME.
    ''' </summary>
    Private Sub GetDocumentReviewBlobData(ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal USER_ID As String)
        Dim docTbl As DataTable
        objDocument = New Document(Provider, Connection)
        docTbl = objDocument.SELECT_DOC_REVIEW_BLOB(DOC_NO, VERSION, USER_ID)
        If Not docTbl Is Nothing Then
            If docTbl.Rows.Count > 0 Then
                Template = docTbl.Rows(0)("DOC_BLOB")
                TemplateName = docTbl.Rows(0)("BLOB_NAME")
            End If
        End If

    End Sub

    Private Sub GetDocumentBlobForDocHistory(ByVal DOC_NO As Integer, ByVal VERSION As String)
        Dim docTbl As DataTable
        objDocument = New Document(Provider, Connection)
        docTbl = objDocument.SELECT_DOCHIST_FOR_DOC_VERSION(DOC_NO, VERSION)
        If Not docTbl Is Nothing Then
            If docTbl.Rows.Count > 0 Then
                Template = docTbl.Rows(0)("DOC_BLOB")
                ' A null SUBMISSION_URL becomes "", which makes Page_Load skip the history
                ' download.
                TemplateName = IIf(Not IsDBNull(docTbl.Rows(0)("SUBMISSION_URL")), docTbl.Rows(0)("SUBMISSION_URL").ToString.Trim(), "")
            End If
        End If
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete

    End Sub

End Class
