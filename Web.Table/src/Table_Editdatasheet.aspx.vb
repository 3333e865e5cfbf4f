Imports System.Data
Imports System.Text
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports AjaxPro
Imports MM_CustomControls


Partial Public Class Table_Editdatasheet
    Inherits System.Web.UI.Page

    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DrpDataNode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents EditDataSheetDataEntry1 As Global.MM_CustomControls.EditDataSheetDataEntry
    ''' <summary>
    ''' The hidden inputs below carry the query-string values, the user id and the protection
    ''' message into the rendered page, where client script can read them.
    ''' </summary>
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnProtected As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdntimeperiod As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnid As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnAssignUserId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Dim Provider As String
    Dim Connection As String
    Dim oTable As MM_PseudoTables.PseudoTables
    Dim UserId As Integer
    Dim tableno As Integer
    Dim nodeno As Integer
    Dim dr As IDataReader
    ''' <summary>
    ''' The instance made here is replaced in Page_Load by a new one built from the same two
    ''' settings.
    ''' </summary>
    Dim XMLDoc As MM_CustomControls.ControlsXMLDocument = New MM_CustomControls.ControlsXMLDocument(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private DOCXMLDataSource As XmlDataSource
    Private editType As String
    Private OwnedBy As String
    Private Tablestatus As String
    Private DT As Data.DataTable
    Private tPeriod As String
    Private Tbl_ID As String
    ' Each user's own sub-grid, kept in the session.
    Public Shared Property SubGridTD() As System.Data.DataTable
        Get
            ' Although the property is Shared, it reads through HttpContext.Current, so it works
            ' only during a request that has session state, and each session keeps its own table.
            Return HttpContext.Current.Session("SubGridTD")
        End Get
        Set(ByVal value As System.Data.DataTable)
            HttpContext.Current.Session("SubGridTD") = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")


        ' The login name must be numeric, because assigning it to an Integer throws for any other
        ' name.
        UserId = Page.User.Identity.Name

        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_Editdatasheet))

        ' Without a TableNo the page sets none of its controls and leaves any earlier SubGridTD in
        ' the session untouched.
        If Request.QueryString("TableNo") <> "" Then

            ' TableNo and NodeNo are converted to Integer here, so a non-numeric value throws.
            tableno = Request.QueryString("TableNo")
            nodeno = Request.QueryString("NodeNo")

            tPeriod = Request.QueryString("TimePeriod")
            Tbl_ID = Request.QueryString("ID")

            Me.hdnTableNo.Value = tableno
            Me.hdntimeperiod.Value = tPeriod
            Me.hdnid.Value = Tbl_ID
            Me.hdnAssignUserId.Value = UserId


            EditDataSheetDataEntry1.TableNo = tableno
            EditDataSheetDataEntry1.NODE_NO = nodeno
            EditDataSheetDataEntry1.MMDATA_ID = Tbl_ID
            EditDataSheetDataEntry1.TIMEPERIOD = tPeriod


            '***********************Checking whether the table is protected or not****************
            oTable = New MM_PseudoTables.PseudoTables(Provider, Connection)
            ' Expects at least one row, read as edit type in column 0 and status in column 1. An
            ' empty result throws at Rows(0).
            DT = oTable.SelectEditTypeAndStatus(tableno)
            editType = DT.Rows(0).Item(0).ToString
            Tablestatus = DT.Rows(0).Item(1).ToString

            Dim dtOwner As Data.DataTable = oTable.SelectOwnedBy(nodeno)
            ' If the node has no owner row, OwnedBy keeps its unset value.
            If dtOwner.Rows.Count > 0 Then
                OwnedBy = dtOwner.Rows(0).Item(0).ToString
            End If

            ' The first matching rule wins: an inactive table ("N") is blocked before edit type is
            ' checked, type "0" blocks everyone, and types "1" and "2" block anyone but the owner.
            ' OwnedBy is a string and UserId an Integer, so they are compared as numbers: with
            ' OwnedBy "7" and UserId 7, type "1" gives an empty message. Any other edit type, or
            ' the owner, leaves the field empty.
            If Tablestatus = "N" Then
                hdnProtected.Value = "ERROR:Table is no longer active.!!!"
            ElseIf editType = "0" Then
                hdnProtected.Value = "ERROR:Table data cannot be changed.!!!"
            ElseIf editType = "1" And OwnedBy <> UserId Then
                hdnProtected.Value = "ERROR:This does not belong to you.!!!"
            ElseIf editType = "2" And OwnedBy <> UserId Then
                hdnProtected.Value = "ERROR:This does not belong to you.!!!"
            Else
                hdnProtected.Value = ""
            End If


            EditDataSheetDataEntry1.Provider = Provider
            EditDataSheetDataEntry1.ConnectionString = Connection

            ' With caching off, the node list is rebuilt from current data on every load that has
            ' a TableNo.
            DOCXMLDataSource = New XmlDataSource
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"
            XMLDoc = New MM_CustomControls.ControlsXMLDocument(Provider, Connection)
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataStringOnlyShowingNodes(UserId, True, False)

            Me.DrpDataNode.DataSource = DOCXMLDataSource
            Me.DrpDataNode.DataTextField = "Name"
            Me.DrpDataNode.DataValueField = "ID"

            Try

                ' The selection is set before DataBind and is applied when the list is bound. Any
                ' exception from either step, such as a node number that is not in the list, is
                ' discarded, so the page still renders.
                Me.DrpDataNode.SelectedValue = nodeno
                Me.DrpDataNode.DataBind()
            Catch ex As Exception
            End Try

            DOCXMLDataSource = Nothing

            ' A new empty grid with six text columns replaces this user's previous one in the
            ' session on each load that has a TableNo.
            SubGridTD = New System.Data.DataTable()
            SubGridTD.Columns.Add("TableNo")
            SubGridTD.Columns.Add("ColumnName")
            SubGridTD.Columns.Add("ColId")
            SubGridTD.Columns.Add("ColTimePeriod")
            SubGridTD.Columns.Add("ColumnValue")
            SubGridTD.Columns.Add("NodeNo")
        End If
    End Sub

    ''' <summary>
    ''' Called from the client through AjaxPro, so it reads the settings itself rather than relying
    ''' on Page_Load. Checks run in a fixed order: mandatory, then length, then format. A failure
    ''' returns a message starting "Error:". A pass returns "", except for a custom mask, where it
    ''' returns FormatedColValue's result.
    ''' </summary>
    <AjaxPro.AjaxMethodAttribute()> Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String

        Dim Mandatory As String = ""
        Dim Message As String
        Dim MaxLen As Integer
        Dim Format As String
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")

        oTable = New MM_PseudoTables.PseudoTables(Provider, Connection)
        ' Only the first definition row is read, and the result of Read is not checked.
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        dr.Read()

        ' Null columns fall back to no mandatory flag, no format, and Integer.MaxValue as the
        ' length, which sets no effective limit.
        Mandatory = IIf(IsDBNull(dr("Column_Mandatory")) = True, "", dr("Column_Mandatory"))
        Format = IIf(IsDBNull(dr("Valid_Format")) = True, "", dr("Valid_Format"))
        MaxLen = IIf(IsDBNull(dr("Column_MaxLen")) = True, Integer.MaxValue, dr("Column_MaxLen"))
        dr.Dispose()
        '*******************Validation starts here******************
        If CtrlText = "" And Mandatory = "Y" Then
            Message = "Error: Mandatory Error !!!"
        ElseIf CtrlText.Length > MaxLen Then
            Message = "Error: Entry exceeds maximum length of " & MaxLen & "characters -entry truncated."
        ElseIf Format <> "" And CtrlText <> "" Then
            If Format IsNot DBNull.Value Then
                ' These ten names select the fixed date and time patterns. Any other format is
                ' treated as a custom mask.
                If Trim(Format) = "MM/DD/YY" Or Trim(Format) = "MM/DD/YYYY" Or Trim(Format) = "DD/MM/YY" Or Trim(Format) = "DD/MM/YYYY" Or Trim(Format) = "HH:MM" Or _
                Trim(Format) = "HH:MM:SS" Or Trim(Format) = "DD MMM YY" Or Trim(Format) = "DD MMM YYYY" Or Trim(Format) = "MM DDD YY" Or Trim(Format) = "MM DDD YYYY" Then
                    If CheckDateAndTime(CtrlText, Format) = False Then
                        Message = "Error: Entry does not match format  " & CtrlText & ", Where  " & Format & "  is the format recorded in VALID_FORMAT "
                    Else
                        Message = ""
                    End If
                ElseIf CheckTextFreeEntry(CtrlText, Format) = False Then
                    Message = "Error: Entry does not match format  " & CtrlText & ", Where  " & Format & "  is the format recorded in VALID_FORMAT "
                Else
                    Message = FormatedColValue(CtrlText, Format)
                End If
            End If
        Else
            Message = ""
        End If

        Return Message
    End Function
    ''' <summary>
    ''' Turns the mask into one anchored pattern that ignores case. For example, "AAN" becomes
    ''' ^[A-Z][A-Z][0-9]$, so "ab1" passes. Characters other than A, N, #, - and a quote add
    ''' nothing. With an empty mask the pattern is just ^, which matches any text.
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean
        Dim bIsValid As Boolean = False
        ' Every # counts as one run from the first to the last, so anything between them is
        ' absorbed.
        Dim iStartIndex As Integer = format.IndexOf("#")
        Dim iEndIndex As Integer = format.LastIndexOf("#")
        Dim strPattern As String
        Dim strpatx As String
        Dim ICount, ICount1 As Integer

        strPattern = "^"

        If format.Length > 0 Then
            For ICount = 0 To format.Length - 1
                Select Case format.Chars(ICount).ToString
                    Case "A"
                        strPattern = strPattern & "[A-Z]"
                    Case "N"
                        strPattern = strPattern & "[0-9]"
                    Case "#"
                        ' A leading # makes the whole entry one decimal number, and the rest of
                        ' the mask is skipped. Because Exit For leaves only the loop, $ is still
                        ' appended, which gives ^([0-9]*[.]?[0-9]+)$.
                        If iStartIndex = 0 Then
                            strPattern = strPattern & "([0-9]*[.]?[0-9]+)"
                            Exit For
                        Else
                            ' For "N###" the run spans indexes 1 to 3, so it adds [0-9]{0,3}.
                            ' Moving ICount forward by 2 lets the loop step go past the last #.
                            strPattern = strPattern & "[0-9]{0," & (iEndIndex - iStartIndex) + 1 & "}"
                            ICount = ICount + (iEndIndex - iStartIndex)
                        End If
                    Case "-"
                        strPattern = strPattern & "[-]{0,1}"
                    Case """"
                        ' Quoted text becomes an optional group and is not escaped. For N"kg" the
                        ' pattern is ^[0-9](kg)?$, so both "5" and "5kg" pass.
                        strpatx = "("
                        For ICount1 = ICount + 1 To format.Length - 1
                            If format.Chars(ICount1).ToString <> """" Then
                                strpatx = strpatx & format.Chars(ICount1).ToString
                            Else
                                Exit For
                            End If

                        Next
                        strpatx = strpatx & ")?"
                        strPattern = strPattern & strpatx
                        ' Leaves ICount on the closing quote, or at the mask's end if the quote is
                        ' never closed. The loop step then moves past it.
                        ICount = ICount1
                End Select
            Next
            strPattern = strPattern & "$"
        End If

        Dim rx As New System.Text.RegularExpressions.Regex(strPattern, Text.RegularExpressions.RegexOptions.IgnoreCase)

        bIsValid = rx.IsMatch(txt)
        CheckTextFreeEntry = bIsValid
    End Function

    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean
        Dim bIsValid As Boolean = False

        Dim rxDateTime As System.Text.RegularExpressions.Regex

        ' The format is trimmed and upper-cased first. A name not listed leaves the result False.
        Select Case format.ToUpper.Trim
            Case "MM/DD/YY"
                ' Each field is range-checked on its own, with no calendar check, so 31 in any
                ' month passes. Four-digit years must start with 19 or 20.
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/][0-9][0-9]$", Text.RegularExpressions.RegexOptions.IgnoreCase)
                bIsValid = rxDateTime.IsMatch(txt)
            Case "MM/DD/YYYY"
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/](19|20)[0-9][0-9]$")
                bIsValid = rxDateTime.IsMatch(txt)
            Case "DD/MM/YY"
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/][0-9][0-9]$")
                bIsValid = rxDateTime.IsMatch(txt)
            Case "DD/MM/YYYY"
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/](19|20)[0-9][0-9]$")
                bIsValid = rxDateTime.IsMatch(txt)
            Case "HH:MM"
                rxDateTime = New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                bIsValid = rxDateTime.IsMatch(txt)
            Case "HH:MM:SS"
                rxDateTime = New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                bIsValid = rxDateTime.IsMatch(txt)
            Case "DD MMM YY"
                ' Either separator may be -, space, / or ., and the two need not match. The
                ' pattern ends with \b rather than $, so more text may follow the year after a
                ' non-word character.
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.][0-9][0-9]\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
                bIsValid = rxDateTime.IsMatch(txt)
            Case "DD MMM YYYY"
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.](19|20)[0-9][0-9]\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
                bIsValid = rxDateTime.IsMatch(txt)
            Case "MM DDD YY"
                ' The second field takes either a day number or a three-letter weekday name.
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.][0-9][0-9]\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
                bIsValid = rxDateTime.IsMatch(txt)
            Case "MM DDD YYYY"
                rxDateTime = New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.](19|20)[0-9][0-9]\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
                bIsValid = rxDateTime.IsMatch(txt)
        End Select

        CheckDateAndTime = bIsValid
    End Function
End Class
