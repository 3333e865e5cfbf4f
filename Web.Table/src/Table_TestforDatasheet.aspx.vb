' Serves a data-sheet entry page for one pseudo-table and checks single cell entries against that
' table's column definitions. Page_Load takes the table number from the query string. It passes
' that number and the configured provider and connection string to the DataSheetDataEntry control
' and to hidden inputs, then binds the node dropdown from an XML string built for the current
' user. Column_Validation is registered for AjaxPro calls from the client. It reads a column's
' mandatory flag, format and maximum length, then uses CheckDateAndTime for date and time formats
' or CheckTextFreeEntry for masks, and rewrites an entry that matches a mask. It returns an
' "Error:" message, an empty string or the rewritten value.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Data.OleDb
Imports MM.Documents
Imports MM_PseudoTables
Imports MM_User
Imports MMCOMLib11.ConnClass
Imports MM_CustomControls
Imports System.Security.Principal
Imports System.Text
Imports System.Web.UI.WebControls
Imports MM.Database
Imports MM.EmailSMSFunctions.SMSEmail

Partial Public Class Table_TestforDatasheet
    Inherits System.Web.UI.Page

    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DrpDataNode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DataSheetDataEntry1 As Global.MM_CustomControls.DataSheetDataEntry
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnAssignUserId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Provider and Connection hold the configured settings; Page_Load sets them, and
    ''' Column_Validation sets them again for itself.
    ''' </summary>
    Dim Provider As String
    Dim Connection As String
    Dim oTable As MM_PseudoTables.PseudoTables
    Dim UserId As Integer
    Dim tableno As Integer
    ''' <summary>
    ''' Reader for the column definition row; Column_Validation reads one row from it and disposes
    ''' it.
    ''' </summary>
    Dim dr As IDataReader
    ''' <summary>
    ''' Built from configuration when the page object is created; Page_Load replaces it with one
    ''' built from the same two settings.
    ''' </summary>
    Dim XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim DOCXMLDataSource As XmlDataSource
    Public MsgCount As Integer = 0

    Public Sub New()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        ' The identity name is converted to the Integer user id, so it must be numeric text.
        UserId = Me.Page.User.Identity.Name
        ' Registration lets client script call the AjaxPro-marked Column_Validation on this class.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_TestforDatasheet))
        ' Without a TableNo in the query string, nothing is configured or bound.
        If Request.QueryString("TableNo") <> "" Then
            Me.tableno = Request.QueryString("TableNo")

            ' Copies the table number and user id into hidden inputs, so the rendered page carries
            ' them for client script.
            hdnTableNo.Value = tableno
            hdnAssignUserId.Value = UserId
            DataSheetDataEntry1.TableNo = tableno
            DataSheetDataEntry1.Provider = Provider
            DataSheetDataEntry1.ConnectionString = Connection

            DOCXMLDataSource = New XmlDataSource
            ' Caching is off, so each load binds the nodes freshly generated for this user.
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"

            XMLDoc = New ControlsXMLDocument(Provider, Connection)
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataStringOnlyShowingNodes(UserId, True, False)
            DrpDataNode.DataSource = DOCXMLDataSource
            DrpDataNode.DataTextField = "Name"
            DrpDataNode.DataValueField = "ID"
            DrpDataNode.DataBind()
            DOCXMLDataSource = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Returns an "Error:" message when the entry fails. It returns an empty string when nothing
    ''' needs rewriting or a date or time matches, and otherwise the entry rewritten to its mask.
    ''' Connection settings are read here rather than taken from the fields Page_Load sets.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String
        Dim strMandatory As String = ""
        Dim strFormat As String
        Dim intMaxLength As Integer
        Dim Msg As String = ""
        Me.Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Me.Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        oTable = New MM_PseudoTables.PseudoTables(Me.Provider, Me.Connection)
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        ' Expects a definition row for this table and column to exist; only its first row is used.
        dr.Read()
        strMandatory = IIf(IsDBNull(dr("Column_Mandatory")), "", dr("Column_Mandatory"))
        strFormat = IIf(IsDBNull(dr("Valid_Format")), "", dr("Valid_Format"))
        ' A null maximum length becomes Integer.MaxValue, so no length limit applies.
        intMaxLength = IIf(IsDBNull(dr("Column_MaxLen")), Integer.MaxValue, dr("Column_MaxLen"))
        dr.Dispose()

        ' Only an exact "Y" makes the column mandatory. Empty text in an optional column passes.
        If CtrlText = "" And strMandatory = "Y" Then
            Msg = "Error: Mandatory error !!!"
        Else
            ' This check comes before any format test, so an over-long entry gets this message
            ' whatever its format.
            If CtrlText.Length > intMaxLength Then
                Msg = "Error: Entry exceeds maximum length of (" & intMaxLength & ") Characters - entry truncated."
            Else

                ' An empty format, or an empty entry in an optional column, leaves Msg empty.
                If strFormat = "" Or CtrlText = "" Then
                ElseIf strFormat Is DBNull.Value Then
                Else

                    ' Only these ten formats, after trimming, go to CheckDateAndTime; every other
                    ' format is treated as a mask.
                    If (Trim(strFormat) = "MM/DD/YY" Or Trim(strFormat) = "MM/DD/YYYY" Or Trim(strFormat) = "DD/MM/YY" Or Trim(strFormat) = "DD/MM/YYYY" Or Trim(strFormat) = "HH:MM" Or Trim(strFormat) = "HH:MM:SS" _
                                             Or Trim(strFormat) = "DD MMM YY" Or Trim(strFormat) = "DD MMM YYYY" Or Trim(strFormat) = "MM DDD YY" Or Trim(strFormat) = "MM DDD YYYY") Then

                        ' A date or time entry is only checked, never rewritten; a match returns
                        ' an empty string.
                        If Not CheckDateAndTime(CtrlText, strFormat) Then
                            Msg = "Error: Entry does not match format (" & CtrlText & "), Where  " & strFormat & "  is the format recorded in VALID_FORMAT "
                        Else
                            Msg = ""
                        End If
                    Else
                        ' Only an entry that matches the mask goes on to NewColValue and is
                        ' rewritten.
                        If Not CheckTextFreeEntry(CtrlText, strFormat) Then
                            Msg = "Error: Entry does not match format  (" & CtrlText & "), Where  " & strFormat & "  is the format recorded in VALID_FORMAT "

                        Else
                            ' The upper bound of strFormat.Length gives one slot more than the
                            ' mask has characters. Slot i-1 mirrors mask character i-1, and the
                            ' extra last slot stays Nothing and is skipped on output.
                            Dim charWord(strFormat.Length) As String
                            CtrlText = NewColValue(CtrlText, strFormat)
                            Dim charValue As Array = CtrlText.ToCharArray()
                            Dim intSource As Int32 = charValue.Length
                            Dim i As Integer = strFormat.Length
                            Dim j As Integer
                            Dim FormattedValue As String = ""
                            If strFormat.Length > 0 Then
                                ' A mask starting with # formats a decimal to at least two places.
                                ' If the value here is "7.5" the result is "7.50", ".5" gives
                                ' "0.50", "7" gives "7.00", and "7.125" is kept as it is.
                                If strFormat.IndexOf("#") = 0 Then
                                    If CtrlText.Contains(".") Then
                                        Dim arr As Array = CtrlText.Split(".")
                                        If arr(0).ToString = "" Then
                                            FormattedValue = "0"
                                        Else
                                            FormattedValue = arr(0).ToString
                                        End If
                                        If arr(1).ToString.Length = 1 Then
                                            FormattedValue = FormattedValue & "." & arr(1).ToString & "0"
                                        Else
                                            FormattedValue = FormattedValue & "." & arr(1).ToString
                                        End If
                                    Else
                                        FormattedValue = CtrlText & ".00"
                                    End If

                                    Msg = FormattedValue
                                Else
                                    ' Copies the entry into the slots right-aligned, past the quoted
                                    ' text's slots, so a short entry leaves the leading slots unset.
                                    While i > 0
                                        ' Every mask character outside quotes, including "-",
                                        ' takes one entry character.
                                        If strFormat(i - 1).ToString() = """" Then
                                            i -= 1
                                            While i > 0 AndAlso strFormat(i - 1).ToString() <> """"
                                                i -= 1
                                            End While
                                        ElseIf intSource > 0 Then
                                            charWord(i - 1) = charValue(intSource - 1)
                                            intSource -= 1
                                        End If
                                        i -= 1
                                    End While
                                    ' The second pass sets the slots inside each quoted section to
                                    ' empty, before the third pass writes the literal text into
                                    ' them.
                                    i = strFormat.Length
                                    While i > 0
                                        If strFormat(i - 1).ToString() = """" Then
                                            i -= 1
                                            While i > 0
                                                If strFormat(i - 1).ToString() = """" Then
                                                    Exit While
                                                Else
                                                    charWord(i - 1) = ""
                                                End If
                                                i -= 1
                                            End While
                                        End If
                                        i -= 1
                                    End While
                                    ' In the third pass, a # slot the entry did not reach becomes
                                    ' "0", while unreached A and N slots stay Nothing and drop
                                    ' out. With mask N## and the entry "5" here, the slots end as
                                    ' Nothing, "0", "5", which gives "05".
                                    i = strFormat.Length
                                    While i > 0
                                        Select Case strFormat(i - 1).ToString()
                                            Case "A"
                                            Case "N"
                                            Case "#"
                                                If charWord(i - 1) = "" Then
                                                    charWord(i - 1) = 0
                                                End If
                                            ' Quoted text is written into its slots from the mask
                                            ' itself.
                                            Case """"
                                                i -= 1
                                                While i > 0
                                                    If strFormat(i - 1).ToString() = """" Then
                                                        Exit While
                                                    Else
                                                        charWord(i - 1) = strFormat(i - 1).ToString()
                                                    End If
                                                    i -= 1
                                                End While
                                        End Select
                                        i -= 1
                                    End While
                                End If
                                ' Quote characters are never stored in a slot, so they never
                                ' appear in the result. With mask NN"X"NN and the entry "1234",
                                ' the slots join to "12X34".
                                For j = 0 To charWord.Length - 1
                                    If IsNothing(charWord(j)) = False Then
                                        FormattedValue += charWord(j)
                                    End If
                                Next
                                Msg = FormattedValue
                            End If
                        End If
                    End If
                End If

            End If
        End If
        Return Msg
    End Function


    ''' <summary>
    ''' Builds an anchored, case-insensitive pattern from the mask and tests the whole entry against
    ''' it. A is one letter, N one digit, - an optional dash and a quoted section an optional
    ''' literal, while any other mask character adds nothing. For example, AA-NN becomes
    ''' ^[A-Z][A-Z][-]{0,1}[0-9][0-9]$, which accepts "ab12" and "AB-12".
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean
        Dim Validate As Boolean = False
        Dim iPosStart As Integer
        Dim iPosEnd As Integer

        ' The # run is taken to span from the first # to the last, so # signs in separate places
        ' are read as one run.
        iPosStart = format.IndexOf("#")
        iPosEnd = format.LastIndexOf("#")


        Dim reg As String = "^"

        ' With an empty mask the pattern is only "^", which matches any text.
        If (format.Length > 0) Then
            Dim k As Integer
            For k = 0 To format.Length - 1
                Dim c As Char = format(k)
                Select Case c.ToString()
                    Case "A"
                        reg += "[A-Z]"
                    Case "N"
                        reg += "[0-9]"
                    Case "#"
                        ' A leading # accepts any decimal number and ends the pattern; the rest of
                        ' the mask is ignored.
                        If iPosStart = 0 Then
                            reg += "([0-9]*[.]?[0-9]+)"
                            Exit For
                        End If
                        ' Allows up to the run's length in digits, so ## accepts zero to two
                        ' digits; k then jumps past the run.
                        reg += "[0-9]{0," & CStr(iPosEnd - iPosStart + 1) & "}"
                        k = k + iPosEnd - iPosStart
                    Case "-"
                        reg += "[-]{0,1}"
                    Case """"
                        ' The quoted text goes into the pattern exactly as written in the mask.
                        Dim tmp As String = "("
                        Dim j As Integer
                        For j = k + 1 To format.Length - 1
                            c = format(j)
                            If c.ToString() = """" Then
                                Exit For
                            End If
                            tmp += c.ToString()
                        Next
                        tmp += ")?"
                        reg += tmp
                        ' Leaves k on the closing quote, so the loop step moves past it.
                        k = j
                End Select
            Next k
            reg += "$"
        End If

        Dim r As New System.Text.RegularExpressions.Regex(reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Validate = r.IsMatch(txt)
        Return Validate
    End Function

    ''' <summary>
    ''' Matches the entry against a fixed pattern for the named format, compared in upper case; an
    ''' unknown format returns False. The patterns check ranges only, so "31/02/2020" passes
    ''' DD/MM/YYYY, and a four-digit year must begin with 19 or 20.
    ''' </summary>
    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean
        Dim Validate As Boolean = False
        Select Case format.ToUpper()
            Case "MM/DD/YY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/][0-9][0-9]$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Validate = r.IsMatch(txt)
            Case "MM/DD/YYYY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/](19|20)[0-9][0-9]$")
                Validate = r.IsMatch(txt)
            Case "DD/MM/YY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/][0-9][0-9]$")
                Validate = r.IsMatch(txt)
            Case "DD/MM/YYYY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/](19|20)[0-9][0-9]$")
                Validate = r.IsMatch(txt)
            Case "HH:MM"
                ' Hours run from 0 to 23 with an optional leading zero, and minutes (and seconds)
                ' from 00 to 59.
                Dim r As New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                Validate = r.IsMatch(txt)
            Case "HH:MM:SS"
                Dim r As New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                Validate = r.IsMatch(txt)
            Case "DD MMM YY"
                ' The month may be a number or a three-letter name, and the separators may be -,
                ' space, / or a dot. The pattern ends at a word boundary rather than at the end of
                ' the text.
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.][0-9][0-9]\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Validate = r.IsMatch(txt)
            Case "DD MMM YYYY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.](19|20)[0-9][0-9]\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Validate = r.IsMatch(txt)
            Case "MM DDD YY"
                ' Here the middle part accepts a day number or a three-letter weekday name.
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.][0-9][0-9]\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Validate = r.IsMatch(txt)
            Case "MM DDD YYYY"
                Dim r As New System.Text.RegularExpressions.Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.](19|20)[0-9][0-9]\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Validate = r.IsMatch(txt)
        End Select
        Return Validate
    End Function


End Class
