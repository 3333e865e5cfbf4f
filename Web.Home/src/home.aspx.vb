' Builds the home page greeting from the session user's name and last login time, and shows an
' alert chosen by the pop query value. Page_Load reads the settings, clears the session node id,
' fills both labels and then registers the startup alert. DocumentArea_Load registers the page
' type with AjaxPro so that client script can call it. GetDocumentFileData loads a document's
' submitted file name and first stored blob into page fields. Unhandled errors end the session and
' redirect to the exception page.
Imports System.Web.UI
Imports MM_Document
Imports MM_User
Imports MM_CommonFunctions
Imports AjaxPro

Public Class home
    Inherits System.Web.UI.Page

    Protected WithEvents lblUserdetail As System.Web.UI.WebControls.Label
    Protected WithEvents lblLoginDetail As System.Web.UI.WebControls.Label


    Protected WithEvents DocumentArea As DocumentArea
    Private Provider As String
    Private Connection As String
    Private oUser As User
    Private uid As Integer
    Private username As String
    Private createdetail As String
    Private TemplateName As String = ""
    Private Template As Byte()
    Private DocVersion As String = ""
    Private objDocument As Document
    Private objCommFunction As CommonFunctions


    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        Session.Abandon()
        Response.Redirect("External/Exception.aspx")
    End Sub


    Protected Sub DocumentArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentArea.Load
        AjaxPro.Utility.RegisterTypeForAjax(GetType(home))

    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Provider = Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oUser = New User(Provider, Connection)
        ' This drops any node id that NodalDisplay stored earlier in the same session.
        Session("NodalID") = Nothing

        Dim StoredUserName As String
        Dim LastLogintime As String

        Dim PopDialog As Integer
        ' Any failure while reading the user details is swallowed here, so the labels can stay
        ' empty or half filled while the page still loads.
        Try

            StoredUserName = oUser.GetUserNameForUserID(Session("UserID"))

            LastLogintime = oUser.GetLastLoginTimeOfUser(Session("UserID"))
            If LastLogintime <> "" Then
                ' Date and time are formatted separately, and HH gives 24-hour hours, so a 2:05 in
                ' the afternoon shows as 14:05 PM.
                createdetail = Format(CDate(LastLogintime), "dd/MM/yyyy") + " at " + Format(CDate(LastLogintime), "HH:mm tt")
            End If

            If Not StoredUserName Is Nothing Then
                username = StoredUserName
            End If
            lblUserdetail.Text = "Welcome to: " + username

            lblLoginDetail.Text = ", Last Login:" + createdetail + ""

        Catch ex As Exception

        End Try

        Dim csm As ClientScriptManager
        csm = Me.Page.ClientScript

        ' A missing pop value converts to 0, so no alert is shown. A value that is not a number
        ' raises an error that Page_Error handles.
        PopDialog = Request.QueryString("pop")
        If PopDialog = 1 Then
            If Not csm.IsStartupScriptRegistered(Me.GetType(), "PopupSuccessRequest") Then

                Dim cstext1 As String
                cstext1 = "<script>alert ('Status requests have been sent out.')</script>"
                csm.RegisterStartupScript(Me.GetType(), "PopupDocWindow", cstext1)
            End If
        ElseIf PopDialog = 2 Then
            Dim cstext1 As String
            cstext1 = "<script>alert ('No Child Nodes available to send status request.')</script>"
            If Not csm.IsStartupScriptRegistered(Me.GetType(), "PopupSuccessRequest") Then
                csm.RegisterStartupScript(Me.GetType(), "PopupDocWindow", cstext1)
            End If
        End If


    End Sub

    Public Sub GetDocumentFileData(ByVal Doc_No As Integer)
        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)
        TemplateName = objDocument.GetSubmittedFileName(Doc_No)
        Dim DocData As DataTable = objDocument.GET_DOC_BLOB(Doc_No)
        If Not DocData Is Nothing Then
            If DocData.Rows.Count > 0 Then
                ' Only the first row's DOC_BLOB is kept. A Nothing table leaves Template
                ' unchanged, while an empty table clears it.
                Template = CType(DocData.Rows(0).Item("DOC_BLOB"), Byte())
            Else
                Template = Nothing
            End If
        End If
    End Sub
End Class
