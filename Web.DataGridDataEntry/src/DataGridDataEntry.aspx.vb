Imports AjaxPro
Imports System.Data
Imports System.Web
Imports System.Configuration
Imports MM_PseudoTables
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.globalization

Partial Class DataGridDataEntry_DataGridDataEntry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Table number read from the TabNo query string in Page_Load. MakeOptionString passes it to
    ''' VALIDATIONLIST_MMCOLUMNDEF, so it has to be set before the option strings are built.
    ''' </summary>
    Protected TableNo As Integer
    ''' <summary>
    ''' Identity name of the signed-in user, converted implicitly to Integer, so the name must be
    ''' numeric for the assignment to succeed. CheckEditable and SaveData compare it with OwnedBY to
    ''' decide whether the user owns the table or a row.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    ''' <summary>
    ''' Helper objects built from the Provider and ConnectionString app settings. Each Ajax method
    ''' builds its own Data_Grid_Data_Entry or RowCalculation again before using it, rather than
    ''' relying on the instances Page_Load created.
    ''' </summary>
    Dim oPseduoTable As PseudoTables
    Dim oDgDe As Data_Grid_Data_Entry
    Dim oRowcalc As RowCalculation
    ''' <summary>
    ''' Built when the page object is created, from the same app settings. ListDocumentNode reads
    ''' the XML for the document-node drop-down from it.
    ''' </summary>
    Dim XMLDoc As New MM_CustomControls.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim DOCXMLDataSource As XmlDataSource
    ''' <summary>
    ''' Comma-joined COLUMN_NAME values in column-definition order, built by GetColumnList.
    ''' SelMMData uses it to choose the data columns, and MakeOptionString splits it so that index i
    ''' names column i.
    ''' </summary>
    Dim ColumnList As String
    ''' <summary>
    ''' Comma-joined maximum lengths, one per column. A null COLUMN_MAXLEN is written as
    ''' Integer.MaxValue. Page_Load copies the list into hdnMaxLength.
    ''' </summary>
    Dim MaxLengthList As String
    ''' <summary>
    ''' Comma-joined pixel widths, one per column. GetColumnList derives each width from the
    ''' column's maximum length.
    ''' </summary>
    Dim ColumnWidthList As String
    ''' <summary>
    ''' Comma-joined alignment words ("left", "right" or "center") that ColAllign produces for each
    ''' column name.
    ''' </summary>
    Dim ColAlignList As String
    Dim strColList As String
    ''' <summary>
    ''' Comma-joined grid editor kinds ("ed", "calendar" or "coro") per column. MakeOptionString
    ''' builds combo options only where an entry is "coro".
    ''' </summary>
    Dim strEditTypeList As String
    ''' <summary>
    ''' Comma-joined field kinds ("FT", "F", "D", "T" or "coro"), aligned with strEditTypeList.
    ''' getTableXml, SaveData and ValidEntry use them to pick how a cell is formatted or parsed.
    ''' </summary>
    Dim strFieldTypeList As String
    Dim strMandatoryList As String
    ''' <summary>
    ''' Comma-joined per-column formats from FORMAT_MMCOLUMNDEF. An empty entry means no format, and
    ''' both the display code and the save code skip formatting for that column.
    ''' </summary>
    Dim strFormatList As String
    Dim strValidColumn As String
    Dim strXml As String
    ''' <summary>
    ''' Comma-joined validation table numbers, one per column, with an empty entry where VALID_TABLE
    ''' is null so the positions stay aligned with the other lists.
    ''' </summary>
    Dim strVTableNo As String
    ''' <summary>
    ''' Time-period code of the table ("I", "Y", "M", "Q" or "W") from GetTimePeriod. It decides
    ''' which period text the page shows and is also passed to LOOKUP_LIST.
    ''' </summary>
    Dim strTimePeriod As String
    ''' <summary>
    ''' Per-cell edit messages from CheckEditable, each ending in "#", filled by getTableXml and
    ''' sent to the client as the eighth "[##]" part.
    ''' </summary>
    Dim strEditMsg As String
    ''' <summary>
    ''' Valid-display entries per column, joined with "#" rather than ",". MakeOptionString later
    ''' joins each entry with its valid column by a comma and splits the result by commas, so one
    ''' entry may itself list several comma-separated columns.
    ''' </summary>
    Dim strVDisplay As String
    Dim EditType As Integer
    Dim OwnedBY As Integer
    Dim intNodeno As Integer
    ''' <summary>
    ''' Number of data rows last loaded into the shared table. It is sent as the last "[##]" part of
    ''' the grid string.
    ''' </summary>
    Dim RowCount As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Registers the page type with AjaxPro so that the methods marked <AjaxMethod()> can be
        ' called from client script without a postback.
        Utility.RegisterTypeForAjax(GetType(DataGridDataEntry_DataGridDataEntry))

        ' Everything is built only on the first request. Later grid changes come through the Ajax
        ' methods, which read the table number, edit type and owner back from the hidden fields
        ' set here.
        If Not IsPostBack Then
            ' Name is converted to Integer here, then stored as text in hdnUid for the client.
            UserID = Me.Page.User.Identity.Name
            hdnUid.Value = CStr(UserID)
            'This is an alternative to use "ConfigurationSettings.AppSettings("Connection")" for web.config.
            Provider = ConfigurationManager.AppSettings("Provider")
            connection = ConfigurationManager.AppSettings("ConnectionString")
            ' Each helper gets the same provider and connection string. All of the
            ' table-definition queries below depend on oDgDe, so it has to exist before them.
            oPseduoTable = New PseudoTables(Provider, connection)
            oRowcalc = New RowCalculation(Provider, connection)
            oDgDe = New Data_Grid_Data_Entry(Provider, connection)
            ' Client-side handlers: changing the period text runs its validator, changing the node
            ' reloads the grid, and OnSave's return value can cancel the Save button's postback.
            txtTimePeriod.Attributes.Add("onChange", "return ValidTimePeriod();")
            drpDataNode.Attributes.Add("onChange", "ReloadGrid()")
            btnSave.Attributes.Add("onClick", "return OnSave()")

            'Table Number
            TableNo = Request.QueryString("TabNo")
            hdnTableNo.Value = CStr(TableNo)

            'Edit Type
            EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(TableNo)
            ' Edit type, owner and node number are copied into hidden fields because getTableXml
            ' and CheckEditable need them, and the Ajax calls receive them back from the client as
            ' parameters.
            hdnIntEditType.Value = CStr(EditType)

            'OwnedBy
            OwnedBY = oDgDe.OWNEDBY_MMNODES(TableNo)
            hdnIntOwnedBY.Value = CStr(OwnedBY)

            'Nodeno of the table
            intNodeno = oDgDe.NODENO_MMTABLEDEF(TableNo)
            hdnNodeNo.Value = CStr(intNodeno)

            'Window Title
            lblWindowTitle.Text = oPseduoTable.GetTableDescription(TableNo) & " -- Data Maintenance"
            ' ListControl holds a SelectedValue set before binding and applies it when
            ' ListDocumentNode calls DataBind, so the node from the query string is preselected.
            If Not Request.QueryString("NodeNo") = "" Then
                drpDataNode.SelectedValue = Request.QueryString("NodeNo")
            End If

            ' Starts from an empty shared table. The Ajax methods (CheckEditable, dataLookup,
            ' Addrow, SaveData, CellCalculation) read rows from this shared table by index.
            SharedValues.SharedDgDe = New DataTable
            'TimePeriod
            GetTimePeriod(TableNo)

            'Document node
            ListDocumentNode()
            ' Order matters. GetTimePeriod fills txtTimePeriod and ListDocumentNode fills
            ' drpDataNode, and LoadGrid reads both when it passes period and node to SelMMData.
            LoadGrid(TableNo)
            ' strFormatList and MaxLengthList are only filled inside LoadGrid through
            ' GetColumnList, so these copies must follow it.
            hdnFormatList.Value = strFormatList
            hdnMaxLength.Value = MaxLengthList
        End If
    End Sub


    ''' <summary>
    ''' A result of 0 from ACTIVE_MMTABLEDEF hides the New Row button and flags the table "N" for
    ''' the client. Any other value flags it "Y". LoadGrid only calls this when data rows exist, so
    ''' an empty table keeps the button visible.
    ''' </summary>
    Public Sub TableActiveType(ByVal Table_No As Integer)
        If CheckTableActive(Table_No) = 0 Then
            btnNewRow.Visible = False
            hdnTableActive.Value = "N"
        Else
            hdnTableActive.Value = "Y"
        End If
    End Sub

    Public Function CheckTableActive(ByVal Table_No As Integer) As Integer
        Return oDgDe.ACTIVE_MMTABLEDEF(Table_No)
    End Function

    ''' <summary>
    ''' Reads the column definitions once and builds parallel comma lists where entry i of every
    ''' list belongs to column i: names, labels, widths, maximum lengths, validation data, mandatory
    ''' flags, formats, alignment, editor kinds and field kinds. The lists are stored in fields for
    ''' LoadGrid, getTableXml, MakeOptionString and the Ajax methods. The label list is returned and
    ''' also stored in SharedDDColumnNameList. Each column also costs extra queries for its
    ''' mandatory flag, format and validation list.
    ''' </summary>
    Public Function GetColumnList(ByVal Table_No As Integer) As String
        Dim dtColumns As DataTable
        Dim Mandatory As String
        Dim ColFormat As String
        Dim FieldType As String
        Dim strLabelList As String = ""
        Dim VType As String
        Dim strColName As String
        dtColumns = oDgDe.SelColumnsMMColumndef(Table_No)
        ColumnList = ""
        Dim i As Integer
        For i = 0 To dtColumns.Rows.Count - 1
            ' A missing maximum length becomes Integer.MaxValue, which puts the column in the
            ' widest width band and shows it as unlimited in MaxLengthList.
            If IsDBNull(dtColumns.Rows(i)("COLUMN_MAXLEN")) Then dtColumns.Rows(i)("COLUMN_MAXLEN") = Integer.MaxValue 'no maximum length
            If strLabelList = "" Then 'Column_Label
                strLabelList = CStr(dtColumns.Rows(i)("COLUMN_LABEL"))
                ' Width bands: under 10 characters gives 60 pixels, over 40 gives 240, and
                ' anything else is 6 pixels per character. For example, a maximum length of 8
                ' gives 60, 25 gives 150, and 50 gives 240.
                If dtColumns.Rows(i)("COLUMN_MAXLEN") < 10 Then

                    ColumnWidthList = CStr(60)
                ElseIf dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                    ColumnWidthList = CStr(240)
                Else
                    ColumnWidthList = CStr(dtColumns.Rows(i)("COLUMN_MAXLEN") * 6)
                End If
                MaxLengthList = CStr(dtColumns.Rows(i)("COLUMN_MAXLEN"))
            Else
                strLabelList = strLabelList & "," & dtColumns.Rows(i)("COLUMN_LABEL")
                If dtColumns.Rows(i)("COLUMN_MAXLEN") < 10 Then
                    ColumnWidthList = ColumnWidthList + "," + CStr(60)
                ElseIf dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                    ColumnWidthList = ColumnWidthList + "," + CStr(240)
                Else
                    ColumnWidthList = ColumnWidthList & "," & dtColumns.Rows(i)("COLUMN_MAXLEN") * 6
                End If
                MaxLengthList = MaxLengthList & "," & dtColumns.Rows(i)("COLUMN_MAXLEN")
            End If
            If ColumnList = "" Then 'Column_Name
                ColumnList = dtColumns.Rows(i)("COLUMN_NAME")
            Else
                ColumnList = ColumnList & "," & dtColumns.Rows(i)("COLUMN_NAME")
            End If

            If i = 0 Then
                ' A null VALID_COLUMN is written as an empty entry, not skipped, so that split
                ' positions still line up with ColumnList.
                strValidColumn = IIf(Not IsDBNull(dtColumns.Rows(i)("VALID_COLUMN")), dtColumns.Rows(i)("VALID_COLUMN"), "")
            Else
                strValidColumn = strValidColumn & "," & IIf(Not IsDBNull(dtColumns.Rows(i)("VALID_COLUMN")), dtColumns.Rows(i)("VALID_COLUMN"), "")
            End If

            'Valid Display
            If i = 0 Then
                strVDisplay = IIf(Not IsDBNull(dtColumns.Rows(i)("VALID_DISPLAY")), dtColumns.Rows(i)("VALID_DISPLAY"), "")
            Else
                strVDisplay = strVDisplay & "#" & IIf(Not IsDBNull(dtColumns.Rows(i)("VALID_DISPLAY")), dtColumns.Rows(i)("VALID_DISPLAY"), "")
            End If

            'Mandotory List
            Mandatory = MandatoryList(Table_No, dtColumns.Rows(i)("COLUMN_NAME"))
            If i = 0 Then
                strMandatoryList = Mandatory
            Else
                strMandatoryList = strMandatoryList + "," + Mandatory
            End If

            'Format List
            ColFormat = FormatList(Table_No, dtColumns.Rows(i)("COLUMN_NAME"))
            If i = 0 Then
                strFormatList = ColFormat
            Else
                strFormatList = strFormatList + "," + ColFormat
            End If

            'Column Alignment List
            If ColAlignList = "" Then
                ColAlignList = ColAllign(dtColumns.Rows(i)("COLUMN_NAME"))
            Else
                ColAlignList = ColAlignList + "," + ColAllign(dtColumns.Rows(i)("COLUMN_NAME"))
            End If

            'Edit Type & FieldtypeList
            If Not IsDBNull(dtColumns.Rows(i)("VALID_TABLE")) Then
                If dtColumns.Rows(i)("VALID_TABLE") > 0 Then
                    If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                        VType = "ed"
                    Else
                        VType = "ed"
                    End If
                    FieldType = "FT"
                Else
                    VType = ValidationList(Table_No, dtColumns.Rows(i)("COLUMN_NAME"))
                    FieldType = "coro"
                End If
            Else
                VType = ValidationList(Table_No, dtColumns.Rows(i)("COLUMN_NAME"))
                FieldType = "coro"
            End If

            If i = 0 Then
                strVTableNo = IIf(IsDBNull(dtColumns.Rows(i)("VALID_TABLE")), "", dtColumns.Rows(i)("VALID_TABLE"))
            Else
                strVTableNo = strVTableNo & "," & IIf(IsDBNull(dtColumns.Rows(i)("VALID_TABLE")), "", dtColumns.Rows(i)("VALID_TABLE"))
            End If

            ' VType is empty only when the column has no validation table and no validation list,
            ' and only then are the column-name rules applied.
            If Not VType = "" Then
                If strEditTypeList = "" Then
                    strEditTypeList = VType
                Else
                    strEditTypeList = strEditTypeList + "," + VType
                End If

                If strFieldTypeList = "" Then
                    strFieldTypeList = FieldType
                Else
                    strFieldTypeList = strFieldTypeList + "," + FieldType
                End If
            Else
                strColName = dtColumns.Rows(i)("COLUMN_NAME").ToString
                ' NAME and ID columns are edited as free text ("ed" with field kind "FT"). Both
                ' branches of the length test add the same editor.
                If strColName = "NAME" Or strColName = "ID" Then
                    If strEditTypeList = "" Then
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList + ",ed"
                        Else
                            strEditTypeList = strEditTypeList + ",ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList + ",FT"
                    End If
                ElseIf If(strColName.Length >= 3, strColName.Substring(0, 3), strColName) = "FAX" Or If(strColName.Length >= 3, strColName.Substring(0, 3), strColName) = "URL" Or If(strColName.Length >= 3, strColName.Substring(0, 3), strColName) = "REF" Then
                    If strEditTypeList = "" Then
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList + ",ed"
                        Else
                            strEditTypeList = strEditTypeList + ",ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList + ",FT"
                    End If
                ElseIf strColName = "DONE_MARKER" Or If(strColName.Length >= 5, strColName.Substring(0, 5), strColName) = "FLAGS" Then
                    If strEditTypeList = "" Then
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList + ",ed"
                        Else
                            strEditTypeList = strEditTypeList + ",ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "F"
                    Else
                        strFieldTypeList = strFieldTypeList + ",F"
                    End If
                ElseIf strColName = "SCHEDULED_START" Or strColName = "SCHEDULED_FINISH" Or If(strColName.Length >= 4, strColName.Substring(0, 4), strColName) = "DATE" Then
                    If strEditTypeList = "" Then
                        strEditTypeList = "calendar"
                    Else
                        strEditTypeList = strEditTypeList + ",calendar"
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "D"
                    Else
                        strFieldTypeList = strFieldTypeList + ",D"
                    End If
                ElseIf If(strColName.Length = 5, strColName.Substring(0, 4), strColName) = "TIME" Then
                    If strEditTypeList = "" Then
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList + ",ed"
                        Else
                            strEditTypeList = strEditTypeList + ",ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "T"
                    Else
                        strFieldTypeList = strFieldTypeList + ",T"
                    End If
                Else
                    If strEditTypeList = "" Then
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList + ",ed"
                        Else
                            strEditTypeList = strEditTypeList + ",ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList + ",FT"
                    End If
                End If
            End If
        Next i

        ' The label list is kept in shared storage as well as returned. LoadGrid and the Ajax
        ' methods place it second in the "[##]" grid string.
        SharedValues.SharedDDColumnNameList = strLabelList
        Return strLabelList
    End Function

    ''' <summary>
    ''' Publishes the per-column validation table numbers, display lists and valid columns to hidden
    ''' fields for client-side lookups.
    ''' </summary>
    Public Sub ValidColumnList(ByVal strVTableNo As String, ByVal strVDisplay As String, ByVal strValidColumn As String)
        hdnVTableNoList.Value = strVTableNo
        hdnVDisplayList.Value = strVDisplay
        hdnValidColumnList.Value = strValidColumn
    End Sub

    ''' <summary>
    ''' Reduces the stored validation list to an editor kind: "coro" when the column has a non-empty
    ''' list, and an empty string otherwise.
    ''' </summary>
    Private Function ValidationList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Dim ValList As String = ""
        ValList = oDgDe.VALIDATIONLIST_MMCOLUMNDEF(TableNo, ColumnName)
        If ValList <> "" Then
            ValList = "coro"
        Else
            ValList = ""
        End If
        Return ValList
    End Function

    Private Function FormatList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return oDgDe.FORMAT_MMCOLUMNDEF(TableNo, ColumnName)
    End Function

    Private Function MandatoryList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return oDgDe.MANDATORY_MMCOLUMNDEF(TableNo, ColumnName)
    End Function

    ''' <summary>
    ''' Builds the initial grid. It fills the column lists, reads the data for the chosen period and
    ''' node into the shared table, renders it as XML and packs everything into hdnXmlString.
    ''' </summary>
    Private Sub LoadGrid(ByVal Table_No As Integer)
        Dim strXml As String = ""
        Dim NodeNo As Integer


        strColList = ""
        ' GetColumnList must run first, because ColumnList, the width and type lists and the
        ' validation lists used below are all produced as side effects of this call.
        strColList = GetColumnList(Table_No)
        hdnColumnList.Value = ColumnList
        ValidColumnList(strVTableNo, strVDisplay, strValidColumn)

        ' With no column definitions, hdnXmlString is left unset.
        If Not ColumnList = "" Then

            'Document Node
            NodeNo = IIf(drpDataNode.SelectedValue = "", 0, drpDataNode.SelectedValue)

            'Selecting table data for grid
            SharedValues.SharedDgDe = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "")

            ' The loaded table has three more columns than the grid shows. getTableXml and
            ' SaveData also stop at Count - 4 for the same reason.
            hdnColumnCount.Value = CStr(SharedValues.SharedDgDe.Columns.Count - 3)
            RowCount = SharedValues.SharedDgDe.Rows.Count
            ' With no rows, strXml stays empty, and the table-active check and combo options are
            ' skipped. The column metadata is still sent.
            If SharedValues.SharedDgDe.Rows.Count > 0 Then
                'Table xml
                strXml = getTableXml(SharedValues.SharedDgDe, EditType, OwnedBY, intNodeno, Table_No)

                'Table Active Type
                TableActiveType(Table_No)

                MakeOptionString()

            End If

            ' Nine parts joined by "[##]": the rows XML, labels, widths, alignments, editor kinds,
            ' field kinds, mandatory flags, "#"-joined edit messages and the row count.
            ' Grid_Reload and Addrow return the same layout.
            hdnXmlString.Value = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & CStr(RowCount)
        End If
    End Sub

    ''' <summary>
    ''' Binds the document-node drop-down to XML produced for the current user, using each item's
    ''' Name as text and ID as value. Caching is turned off so each first load reads fresh data. Any
    ''' exception is swallowed and leaves the list unbound, and LoadGrid then treats the node as 0.
    ''' </summary>
    Private Sub ListDocumentNode()
        DOCXMLDataSource = New XmlDataSource()
        Try
            'Adding attributes
            DOCXMLDataSource.ID = "XMLDocumentProp"
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.CacheDuration = 0

            'Setting Data
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataString(CStr(UserID), False, False)

            'Set Datasource
            drpDataNode.DataSource = DOCXMLDataSource
            drpDataNode.DataTextField = "Name"
            drpDataNode.DataValueField = "ID"
            drpDataNode.DataBind()

            'Close Connection
            DOCXMLDataSource = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For every column whose editor kind is "coro", appends "index##data" entries to hdnComboValue
    ''' and hdnComboOption, joined by "[##]", where index is the column's position. Lookup columns
    ''' get values and texts from LOOKUP_LIST. Other combo columns send their
    ''' VALIDATIONLIST_MMCOLUMNDEF string as both the value and the text.
    ''' </summary>
    Public Sub MakeOptionString()
        Dim Type_List() As String = strEditTypeList.Split(",")
        Dim FieldType_List() As String = strFieldTypeList.Split(",")
        Dim Column_List() As String = ColumnList.Split(",")
        Dim ValidColumn_List() As String = strValidColumn.Split(",")
        ' The display list is split on "#" because each display entry may hold several
        ' comma-separated columns.
        Dim ValidDisplay_List() As String = strVDisplay.Split("#")
        Dim VaildTable_List() As String = strVTableNo.Split(",")

        Dim strColval As String = ""
        Dim strColText As String = ""
        Dim strSelectCols As String = ""
        Dim Tperiod As String
        Dim strSelect As String = ""
        Dim ResultDt As DataTable
        Dim strLookupCols As String

        'To make options for combo boxes.
        For i = 0 To Type_List.Length - 1
            If Type_List(i) = "coro" Then
                If FieldType_List(i) = "lookup" Then
                    ' The key column and the display columns are combined into one comma list, and
                    ' each one is turned into a select column by COL_MMDATA for the validation
                    ' table.
                    strLookupCols = ValidColumn_List(i) & "," & ValidDisplay_List(i)
                    Dim strColDetails() As String = strLookupCols.Split(",")
                    Tperiod = oDgDe.TP_MMTABLEDEF(VaildTable_List(i))
                    For colct = 0 To strColDetails.Length - 1
                        If strSelectCols = "" Then
                            strSelectCols = oDgDe.COL_MMDATA(VaildTable_List(i), strColDetails(colct))
                        Else
                            strSelectCols = strSelectCols & "," & oDgDe.COL_MMDATA(VaildTable_List(i), strColDetails(colct))
                        End If
                    Next
                    ResultDt = oDgDe.LOOKUP_LIST("Q1-2005", strTimePeriod, Tperiod, VaildTable_List(i), strSelectCols)
                    ' The first result column supplies the values and the other columns supply the
                    ' text. Rows are joined by ";" and columns within a row by "|". For example,
                    ' rows (A1, North, East) and (B2, South, West) give values "A1;B2" and texts
                    ' "North|East;South|West".
                    For rct = 0 To ResultDt.Rows.Count - 1
                        If rct = 0 Then
                            strColval = ResultDt.Rows(rct).Item(0)
                            strColText = ""
                            For cct = 1 To ResultDt.Columns.Count - 1
                                If cct = 1 Then
                                    strColText = ResultDt.Rows(rct).Item(cct)
                                Else
                                    strColText = strColText & "|" & ResultDt.Rows(rct).Item(cct)
                                End If
                            Next
                        Else
                            strColval = strColval & ";" & ResultDt.Rows(rct).Item(0)
                            For cct = 1 To ResultDt.Columns.Count - 1
                                If cct = 1 Then
                                    strColText = strColText & ";" & ResultDt.Rows(rct).Item(cct)
                                Else
                                    strColText = strColText & "|" & ResultDt.Rows(rct).Item(cct)
                                End If
                            Next
                        End If
                    Next

                    If hdnComboValue.Value = "" Then
                        hdnComboValue.Value = i & "##" & strColval
                    Else
                        hdnComboValue.Value = hdnComboValue.Value & "[##]" & i & "##" & strColval
                    End If

                    If hdnComboOption.Value = "" Then
                        hdnComboOption.Value = i & "##" & strColText
                    Else
                        hdnComboOption.Value = hdnComboOption.Value & "[##]" & i & "##" & strColText
                    End If
                Else
                    ' Non-lookup combo columns use the validation list text itself for both option
                    ' text and value, so the client receives it twice.
                    strSelect = oDgDe.VALIDATIONLIST_MMCOLUMNDEF(TableNo, Column_List(i))
                    If hdnComboOption.Value = "" Then
                        hdnComboOption.Value = i & "##" & strSelect
                    Else
                        hdnComboOption.Value = hdnComboOption.Value & "[##]" & i & "##" & strSelect
                    End If
                    If hdnComboValue.Value = "" Then
                        hdnComboValue.Value = i & "##" & strSelect
                    Else
                        hdnComboValue.Value = hdnComboValue.Value & "[##]" & i & "##" & strSelect
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Serializes the data table into grid XML of the form &lt;rows&gt;&lt;row
    ''' id="n"&gt;&lt;cell&gt;…&lt;/cell&gt;&lt;/row&gt;&lt;/rows&gt;, with 1-based row ids and one
    ''' cell per data column (the last three table columns are excluded). Each non-null value is
    ''' converted according to its field kind and format. For every cell, CheckEditable's message is
    ''' collected into strEditMsg in row-major order.
    ''' </summary>
    Public Function getTableXml(ByVal DataTab As DataTable, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer, ByVal TableNo As Integer) As String
        Dim sbXml As New System.Text.StringBuilder
        Dim strvalue As String
        Dim rowIndex As Integer

        Dim gridFieldType() As String = strFieldTypeList.Split(",")
        Dim format As Array = strFormatList.Split(",")
        Dim strDateVal() As String
        strvalue = ""
        strEditMsg = ""
        ' UserID is read again here because this method also runs inside Ajax calls, where
        ' Page_Load's assignment has not happened.
        UserID = HttpContext.Current.User.Identity.Name

        sbXml.Append("<rows>")

        Dim strEditing As String = ""
        For rowIndex = 0 To DataTab.Rows.Count - 1
            sbXml.Append("<row id=""" + CStr(rowIndex + 1) + """>")
            For i = 0 To DataTab.Columns.Count - 4
                If Not IsDBNull(DataTab.Rows(rowIndex).Item(i)) Then
                    ' Flag columns show "Y" as "Yes" and "N" as "No" after trimming. Any other
                    ' text is shown unchanged.
                    If gridFieldType(i) = "F" Then
                        If DataTab.Rows(rowIndex).Item(i).ToString.Trim = "Y" Then
                            strvalue = "Yes"
                        ElseIf DataTab.Rows(rowIndex).Item(i).ToString.Trim = "N" Then
                            strvalue = "No"
                        Else
                            strvalue = DataTab.Rows(rowIndex).Item(i)
                        End If
                    ElseIf gridFieldType(i) = "D" Or gridFieldType(i) = "T" Then
                        strvalue = DataTab.Rows(rowIndex).Item(i)
                        If format(i) = "MM/DD/YYYY" Then
                        ElseIf format(i) = "MM/DD/YY" Then
                            strDateVal = strvalue.Split("/")
                            strvalue = (strDateVal(0) & "/" & strDateVal(1) & "/") & strDateVal(2).Substring(2, 2)
                        ElseIf format(i) = "DD/MM/YY" Then
                            strDateVal = strvalue.Split("/")
                            strvalue = (strDateVal(1) & "/" & strDateVal(0) & "/") & strDateVal(2).Substring(2, 2)
                        ElseIf format(i) = "DD/MM/YYYY" Then
                            strDateVal = strvalue.Split("/")
                            strvalue = (strDateVal(1) & "/" & strDateVal(0) & "/") & strDateVal(2)
                        ElseIf format(i) = "DD MMM YYYY" Then
                            strDateVal = strvalue.Split("/")
                            strvalue = ((strDateVal(1) & " ") & MonthName(strDateVal(0)) & " ") & strDateVal(2)
                        ElseIf format(i) = "DD MMM YY" Then
                            strDateVal = strvalue.Split("/")
                            strvalue = ((strDateVal(1) & "/") & MonthName(strDateVal(0)) & "/") & strDateVal(2).Substring(2, 2)
                        End If
                    ElseIf gridFieldType(i) = "FT" And format(i) <> "" Then
                        strvalue = DataTab.Rows(rowIndex).Item(i)

                        ' The slot array has format length + 1 entries, because a VB array bound
                        ' is the upper index. The second pass writes one slot to the right of the
                        ' quoted text, which stays in range for this reason.
                        Dim strFormatpart(format(i).Length) As String
                        Dim EachChar As Char
                        Dim valPart() As Char
                        Dim valLength As Integer
                        Dim formatLen As Integer
                        Dim valueMatch As String
                        Dim formatindex As Integer
                        Dim strDecimal As String
                        valPart = strvalue.ToCharArray
                        valLength = valPart.Length
                        formatLen = format(i).ToString.Length
                        valueMatch = format(i)
                        strDecimal = ""

                        If valueMatch(0).ToString = "#" Then
                            If strvalue.Contains(".") Then
                                Dim strdecVal() As String
                                strdecVal = strvalue.Split(".")
                                If strdecVal(0) = "" Then
                                    strDecimal = "0"
                                Else
                                    strDecimal = strdecVal(0)
                                End If
                                If strdecVal(1).Length = 1 Then
                                    strDecimal = strDecimal & ".0" & strdecVal(1)
                                Else
                                    strDecimal = strDecimal & "." & strdecVal(1)
                                End If
                            Else
                                strvalue = strvalue & ".00"
                            End If

                        Else

                            ' Pass one: value characters are placed right-aligned into the mask
                            ' slots, and a quoted run is jumped over by moving to just after its
                            ' opening quote. For example, the format NN"-"NN with value 1234 fills
                            ' slots 0, 1, 5 and 6 with 1, 2, 3 and 4.
                            While formatLen > 0
                                If valueMatch(formatLen - 1).ToString = """" Then 'the quoted characters take no value
                                    formatLen = valueMatch.Substring(0, formatLen - 1).LastIndexOf("""") + 1
                                ElseIf valLength > 0 Then
                                    strFormatpart(formatLen - 1) = valPart(valLength - 1)
                                    valLength = valLength - 1
                                Else
                                    Exit While
                                End If
                                formatLen = formatLen - 1
                            End While
                            formatLen = format(i).ToString.Length
                            ' Pass two: inside each quoted run, the slot one to the right of each
                            ' literal character is set to empty text, so a closing-quote slot
                            ' contributes nothing when the parts are joined.
                            While formatLen > 0
                                EachChar = valueMatch(formatLen - 1)
                                If (EachChar.ToString = """") Then
                                    formatLen = formatLen - 1
                                    While formatLen > 0
                                        EachChar = valueMatch(formatLen - 1)
                                        If (EachChar.ToString = """") Then
                                            Exit While
                                        End If
                                        strFormatpart(formatLen) = ""
                                        formatLen = formatLen - 1
                                    End While
                                End If
                                formatLen = formatLen - 1
                            End While
                            formatLen = format(i).ToString.Length
                            ' Pass three: an empty "#" slot becomes "0", and each literal
                            ' character between quotes is copied into its own slot. In the NN"-"NN
                            ' example, the hyphen lands in slot 3, so joining the parts gives
                            ' 12-34.
                            While formatLen > 0
                                EachChar = valueMatch(formatLen - 1)
                                Select Case EachChar.ToString
                                    Case "A"
                                    Case "N"
                                    Case "#"
                                        If strFormatpart(formatLen - 1) = "" Then
                                            strFormatpart(formatLen - 1) = CStr(0)
                                        End If
                                    Case """"
                                        formatLen = formatLen - 1
                                        While formatLen > 0
                                            EachChar = valueMatch(formatLen - 1)
                                            If (EachChar.ToString = """") Then
                                                Exit While
                                            End If
                                            strFormatpart(formatLen - 1) = valueMatch(formatLen - 1).ToString
                                            formatLen = formatLen - 1
                                        End While
                                End Select
                                formatLen = formatLen - 1
                            End While
                            valueMatch = ""
                            ' Slots never assigned stay Nothing and are skipped. This covers quote
                            ' positions and mask positions left over when the value is shorter
                            ' than the mask.
                            For formatindex = 0 To strFormatpart.Length - 1
                                If Not IsNothing(strFormatpart(formatindex)) Then
                                    valueMatch = valueMatch & strFormatpart(formatindex)
                                End If
                            Next
                            strvalue = valueMatch

                        End If
                    Else
                        ' Values of any other kind are escaped for &, < and > so that they cannot
                        ' break the XML.
                        strvalue = DataTab.Rows(rowIndex).Item(i)
                        strvalue = strvalue.Replace("&", "&amp;")
                        strvalue = strvalue.Replace("<", "&lt;")
                        strvalue = strvalue.Replace(">", "&gt;")
                    End If
                    sbXml.Append("<cell>" & strvalue & "</cell>")
                Else
                    ' A null value always produces an empty cell, whatever the column's field
                    ' kind.
                    sbXml.Append("<cell></cell>")
                End If

                Dim strEdit As String
                ' Three database checks run for every cell through CheckEditable, so the number of
                ' queries grows with rows × columns.
                strEdit = CheckEditable(TableNo, UserID, rowIndex, i, intEditType, intOwnedBY, Nodeno)

                ' Every cell adds exactly one "#"-terminated entry, with an empty message for
                ' editable cells. For example, two rows of two columns where only the first cell
                ' is locked give "ERROR: …####".
                If strEditing = "" Then
                    If strEdit = "" Then
                        strEditing = "#"
                    Else
                        strEditing = strEdit & "#"
                    End If
                Else
                    strEditing = strEditing & strEdit & "#"
                End If

            Next
            sbXml.Append("</row>")
        Next
        sbXml.Append("</rows>")

        strEditMsg = strEditing
        Return sbXml.ToString
    End Function

    ''' <summary>
    ''' Stores the table's period code and sets the period box to the current period. "I" hides the
    ''' period controls, "Y" shows the year, "M" shows MM-YYYY, "Q" shows Qn-YYYY, and "W" shows a
    ''' two-digit week number followed by the year. LoadGrid later reads this text as the period
    ''' filter.
    ''' </summary>
    Public Sub GetTimePeriod(ByVal Table_No As Integer)
        strTimePeriod = oPseduoTable.GetTimePeriod(Table_No)
        hdnTimePeriod.Value = strTimePeriod
        Dim Wk As Integer
        ' WkNo's starting value is replaced in the week branch before use.
        Dim WkNo As Integer = CInt(Int(Date.Now.DayOfYear / 7))
        Dim Mth As Integer

        If strTimePeriod = "I" Then
            lblTimePeriod.Visible = False
            txtTimePeriod.Style.Item("display") = "None"
            btnless.Visible = False
            btngreater.Visible = False
        ElseIf strTimePeriod = "Y" Then
            txtTimePeriod.Text = CStr(Date.Now.Year)
        ElseIf strTimePeriod = "M" Then
            If Date.Now.Month < 10 Then
                txtTimePeriod.Text = "0" & CStr(Date.Now.Month) & "-" & Date.Now.Year
            Else
                txtTimePeriod.Text = Date.Now.Month & "-" & CStr(Date.Now.Year)
            End If
        ElseIf strTimePeriod = "Q" Then
            Mth = Date.Now.Month
            ' Months 1–3, 4–6, 7–9 and 10–12 map to quarters 1 to 4. For example, month 8 gives
            ' Q3.
            If Mth > 0 And Mth <= 3 Then
                txtTimePeriod.Text = "Q1-" & CStr(Date.Now.Year)
            ElseIf Mth > 3 And Mth <= 6 Then
                txtTimePeriod.Text = "Q2-" & CStr(Date.Now.Year)
            ElseIf Mth > 6 And Mth <= 9 Then
                txtTimePeriod.Text = "Q3-" & CStr(Date.Now.Year)
            ElseIf Mth > 9 And Mth <= 12 Then
                txtTimePeriod.Text = "Q4-" & CStr(Date.Now.Year)
            End If

        ElseIf strTimePeriod = "W" Then
            ' The week number is the day of the year divided by 7, rounded up. Day 14 gives 2, day
            ' 15 gives 3, and a number below 10 is padded, as in 03.
            Wk = CInt(Int(Date.Now.DayOfYear / 7))
            WkNo = CInt(IIf(Date.Now.DayOfYear / 7 > Wk, Wk + 1, Wk))
            If WkNo < 10 Then
                txtTimePeriod.Text = "0" & CStr(WkNo) & "-" & CStr(Date.Now.Year)
            Else
                txtTimePeriod.Text = CStr(WkNo) & "-" & CStr(Date.Now.Year)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only names longer than five characters can be aligned other than left. LINE_NO and names
    ''' starting with VALUE are right-aligned, and names starting with FLAGS are centered. Names of
    ''' five characters or fewer, including VALUE and FLAGS themselves, are left-aligned.
    ''' </summary>
    Public Function ColAllign(ByVal ColName As String) As String
        Dim strAllign As String
        If ColName.Length > 5 Then
            If ColName = "LINE_NO" Then
                strAllign = "right"
            ElseIf ColName.Substring(0, 5) = "VALUE" Then
                strAllign = "right"
            ElseIf ColName.Substring(0, 5) = "FLAGS" Then
                strAllign = "center"
            Else
                strAllign = "left"
            End If
        Else
            strAllign = "left"
        End If
        Return strAllign
    End Function

    ''' <summary>
    ''' Decides whether the cell at row rowId and column cellInd of the shared table may be edited.
    ''' It returns an empty string when the cell is editable, an "ERROR: …" message, or the markers
    ''' "EXT" or "EXIST". The shared table must already hold that row and column, because the row's
    ''' NODE_NO and the column's name are read from it.
    ''' </summary>
    Public Function CheckEditable(ByVal Table_No As Integer, ByVal uid As Integer, ByVal rowId As Integer, ByVal cellInd As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer) As String
        Dim strEdit As String = ""
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        'Edit Type and ownedBy
        If intEditType = 0 Then
            strEdit = "ERROR: Table data column cannot be changed"
        ElseIf intEditType = 1 Then
            If Not intOwnedBY = uid Then
                strEdit = "ERROR: This does not belong to you."
            Else
                strEdit = ""
            End If
        ElseIf intEditType = 2 Then
            ' Under edit type 2, a row with a null NODE_NO (such as a row Addrow just added)
            ' counts as the user's own row.
            If Not IsDBNull(SharedValues.SharedDgDe.Rows(rowId).Item("NODE_NO")) AndAlso SharedValues.SharedDgDe.Rows(rowId).Item("NODE_NO") <> Nodeno Then
                If Not intOwnedBY = uid Then
                    strEdit = "ERROR: This row does not belong to you."
                Else
                    strEdit = ""
                End If
            Else
                strEdit = ""
            End If
        ElseIf intEditType = 3 Then
            strEdit = ""
        End If

        ' The remaining checks run only while the cell is still editable, so the first failing
        ' rule decides the message.
        If strEdit = "" Then
            ' A result of 0 from COLUMN_CALC_MMCOLUMNDEF marks the column as calculated and locks
            ' it.
            If oDgDe.COLUMN_CALC_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) = 0 Then
                strEdit = "ERROR: This value is calculated. Cannot edit."
            Else
                strEdit = ""
            End If
        End If

        If strEdit = "" Then
            ' A LINK_COLUMN result of 0 gives "EXT" instead of an error message. SaveData treats
            ' any non-empty result, "EXT" included, as read-only.
            If oDgDe.LINK_COLUMN_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) = 0 Then
                strEdit = "EXT"
            Else
                strEdit = ""
            End If
        End If

        If strEdit = "" Then
            ' When the column has an existing meta name, the cell ends as "EXT" whichever way the
            ' top-node check goes.
            If oDgDe.EXIST_METANAME_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) > 0 Then
                If oDgDe.TOPNODE_MMNODESTRUCTURE(Table_No) > 0 Then
                    strEdit = "EXIST"
                Else
                    strEdit = ""
                End If
                strEdit = "EXT"
            Else
                strEdit = ""
            End If
        End If

        Return strEdit
    End Function

    ''' <summary>
    ''' Builds lookup choices for one validation table. The key and display columns become select
    ''' columns, and the period comes from the shared-table row at zero-based index RowId. The
    ''' result is "texts[##]values", with rows joined by ";" and display columns within a row by
    ''' "|".
    ''' </summary>
    <AjaxMethod()> _
    Public Function dataLookup(ByVal strValidColumn As String, ByVal strVDisplay As String, ByVal strVTableNo As Integer, ByVal RowId As Integer) As String
        Dim strRowTimePeriod As String
        Dim strNewColName As String
        Dim ResultDt As DataTable
        Dim Tperiod As String
        Dim colct, rct, cct As Integer
        Dim strColDetails() As String
        Dim strSelectCols As String = ""
        Dim strColval As String = ""
        Dim strColText As String = ""

        strNewColName = strValidColumn & "," & strVDisplay
        strColDetails = strNewColName.Split(",")
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        Tperiod = oDgDe.TP_MMTABLEDEF(strVTableNo)
        For colct = 0 To strColDetails.Length - 1
            If strSelectCols = "" Then
                strSelectCols = oDgDe.COL_MMDATA(strVTableNo, strColDetails(colct))
            Else
                strSelectCols = strSelectCols & "," & oDgDe.COL_MMDATA(strVTableNo, strColDetails(colct))
            End If
        Next

        ' The row's own TAB_TIMEPERIOD selects which period of the lookup table applies, so a
        ' lookup on a newly added row reads this value from that row as well.
        strRowTimePeriod = SharedValues.SharedDgDe.Rows(RowId).Item("TAB_TIMEPERIOD")
        ResultDt = oDgDe.LOOKUP_LIST(strRowTimePeriod, strTimePeriod, Tperiod, strVTableNo, strSelectCols)

        For rct = 0 To ResultDt.Rows.Count - 1
            If rct = 0 Then
                strColval = ResultDt.Rows(rct).Item(0)
                strColText = ""
                For cct = 1 To ResultDt.Columns.Count - 1
                    If cct = 1 Then
                        strColText = ResultDt.Rows(rct).Item(cct)
                    Else
                        strColText = strColText & "|" & ResultDt.Rows(rct).Item(cct)
                    End If
                Next
            Else
                strColval = strColval & ";" & ResultDt.Rows(rct).Item(0)
                For cct = 1 To ResultDt.Columns.Count - 1
                    If cct = 1 Then
                        strColText = strColText & ";" & ResultDt.Rows(rct).Item(cct)
                    Else
                        strColText = strColText & "|" & ResultDt.Rows(rct).Item(cct)
                    End If
                Next
            End If
        Next

        Return strColText & "[##]" & strColval
    End Function

    ''' <summary>
    ''' Reloads the grid for the period, node and IncludeComplete setting the client chose,
    ''' replacing the shared table. It returns the same nine-part "[##]" string as hdnXmlString, or
    ''' an empty string when there are no columns or no rows. Here the chosen node, not the table's
    ''' node, is what CheckEditable compares rows against.
    ''' </summary>
    <AjaxMethod()> _
    Public Function Grid_Reload(ByVal TimePeriod As String, ByVal NodeNo As Integer, ByVal Table_No As Integer, ByVal IncludeComplete As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer) As String
        strXml = ""

        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        strColList = ""

        'Column List
        strColList = GetColumnList(Table_No)

        'Grid reloaded
        If Not ColumnList = "" Then

            SharedValues.SharedDgDe = oDgDe.SelMMData(Table_No, ColumnList, TimePeriod, NodeNo, IncludeComplete, "")
            RowCount = SharedValues.SharedDgDe.Rows.Count
            'Table xml
            If SharedValues.SharedDgDe.Rows.Count > 0 Then
                strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, NodeNo, Table_No)

                Return strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & CStr(RowCount)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends one empty row to the shared table and re-renders every row so that the client
    ''' receives a complete grid. The RowCount parameter hides the field and is returned unchanged,
    ''' so the client's own count comes back. "c0" is returned when the table has no column labels.
    ''' SaveData later inserts this row, because its TAB_ID and TAB_TIMEPERIOD are null.
    ''' </summary>
    <AjaxMethod()> _
    Public Function Addrow(ByVal Table_No As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer, ByVal RowCount As Integer) As String
        strXml = ""

        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        strColList = ""

        'Column List
        strColList = GetColumnList(Table_No)

        If Not strColList = "" Then

            Dim oRow As DataRow = SharedValues.SharedDgDe.NewRow()
            SharedValues.SharedDgDe.Rows.Add(oRow)

            strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, Nodeno, Table_No)

            Return strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & CStr(RowCount)

        Else
            Return "c0"
        End If
    End Function

    ''' <summary>
    ''' Saves the grid. strCellVal holds every cell in row-major order, separated by "|". The number
    ''' of entries in TypeList is the column count, and the format, type, mandatory and field lists
    ''' are aligned by column. The method validates every row, drops rows with no values, writes the
    ''' rest back into the shared table, and then updates or inserts each row in MMDATA. It returns
    ''' an empty string on success or "&lt;br&gt;"-joined error messages, and the shared table is
    ''' cleared only after a save that passes validation.
    ''' </summary>
    <AjaxMethod()> _
    Public Function SaveData(ByVal strCellVal As String, ByVal Table_No As Integer, ByVal Node_No As Integer, ByVal FormatList As String, ByVal TypeList As String, ByVal MandList As String, ByVal FieldList As String, ByVal Tperiod As String) As String
        Dim format As Array = FormatList.Split(",")
        Dim type As Array = TypeList.Split(",")
        Dim Mand As Array = MandList.Split(",")
        Dim fieldType As Array = FieldList.Split(",")
        Dim Val As String
        Dim formatLen As Integer
        Dim valueMatch As String
        Dim error_Val As String = ""
        Dim error_Msg As String = ""
        Dim error_List As String = ""
        Dim rowIsEmpty As Boolean = True
        Dim valueNo As Integer = 0
        Dim oRowEmptyArray As New ArrayList
        Dim rowNo As Integer
        Dim rowCal As Integer
        Dim EachChar As String
        Dim strInsert As String
        Dim ColValue As Object
        Dim strSqlUpdate As String = ""
        Dim CntColvalue As Integer
        Dim IDString As String

        Dim ColValueSplit As Array = strCellVal.Split("|")

        Dim strColNameInsert As String
        Dim TimeperiodCdInsert As String
        Dim valueIDCdInsert As Boolean
        Dim valueTimePeriodCdInsert As Boolean
        Dim valueNodeNoCdInsert As Boolean
        Dim RowValue As String
        Dim CntColNamevalueInsert As Integer
        Dim CntColvalueInsert As Integer
        Dim Tperiod_CdInsert As String

        'Edit Type and OwnedBy of the table, as the grid shows them: a table the user may not edit is not saved
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(Table_No)
        OwnedBY = oDgDe.OWNEDBY_MMNODES(Table_No)
        UserID = HttpContext.Current.User.Identity.Name
        ' A table locked by edit type, or a type-1 table the user does not own, returns
        ' CheckEditable's message for the first cell without saving. That call reads shared-table
        ' row 0, so at least one row must be loaded.
        If EditType = 0 Or (EditType = 1 And OwnedBY <> UserID) Then Return CheckEditable(Table_No, UserID, 0, 0, EditType, OwnedBY, Node_No)

        'Identifying the empty rows
        For rowNo = 0 To ColValueSplit.Length - 1

            Val = ColValueSplit(rowNo)
            ' rowCal is the 1-based grid row of this cell, and valueNo cycles through the column
            ' index 0 to n-1.
            rowCal = CalRowNo(rowNo + 1, type.Length)

            'validating mandatory field
            If Val = "" Then

                ' A blank cell is an error only when its column's mandatory flag is "Y". The
                ' message is kept only if the same row has a non-blank cell.
                If Mand(valueNo) = "Y" Then
                    If error_Msg = "" Then
                        error_Msg = "* Error::Cell(" & rowCal & "," & valueNo + 1 & ") should not be blank as it is a mandatory field."
                    Else
                        error_Msg = error_Msg & "<br>* Error::Cell(" & rowCal & "," & valueNo + 1 & ") should not be blank as it is a mandatory field."
                    End If
                End If
            Else
                rowIsEmpty = False
                ' Finding for the valid record in the rows
                If type(valueNo) <> "coro" Then
                    If format(valueNo) <> "" Then
                        error_Val = ""
                        error_Val = ValidEntry(Val, format(valueNo), fieldType(valueNo))
                        'validating format of value
                        If error_Val <> "" AndAlso error_Val.Length >= 5 AndAlso error_Val.Substring(0, 5) = "Entry" Then
                            If error_Msg = "" Then
                                error_Msg = "* Error::Cell(" & rowCal & "," & valueNo + 1 & "):" & error_Val
                            Else
                                error_Msg = error_Msg & "<br>* Error::Cell(" & rowCal & "," & valueNo + 1 & "):" & error_Val
                            End If
                        End If
                    End If
                End If
            End If

            ' finding the empty rows
            If rowIsEmpty = False And (rowNo + 1) Mod type.Length = 0 And Not error_Msg = "" Then

                If error_List = "" Then
                    error_List = error_Msg

                Else
                    error_List = error_List & "<br>" & error_Msg

                End If

                rowIsEmpty = True
                error_Msg = ""
            ElseIf rowIsEmpty = True And (rowNo + 1) Mod type.Length = 0 Then
                oRowEmptyArray.Add(rowCal)
                rowIsEmpty = True
                error_Msg = ""
            ElseIf rowIsEmpty = False And (rowNo + 1) Mod type.Length = 0 Then
                rowIsEmpty = True
                error_Msg = ""
            End If
            If valueNo = type.Length - 1 Then
                valueNo = 0
            Else
                valueNo = valueNo + 1
            End If

        Next

        If error_List = "" Then

            If strCellVal.Length > 0 Then
                ' Deleting the row which are empty
                For rowCal = oRowEmptyArray.Count - 1 To 0 Step -1
                    SharedValues.SharedDgDe.Rows.RemoveAt(oRowEmptyArray(rowCal) - 1)
                Next

                oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
                valueNo = 0
                'Selecting the value after delete and updating the table.
                For rowNo = 0 To SharedValues.SharedDgDe.Rows.Count - 1
                    ' Cell positions for removed rows are skipped a whole row at a time. For
                    ' example, with three columns and row 2 empty, valueNo moves from 3 to 6, so
                    ' shared row 1 takes cells 6 to 8.
                    While oRowEmptyArray.Contains(CalRowNo(valueNo + 1, type.Length))
                        valueNo = valueNo + type.Length
                    End While
                    For colCal = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                        ' A cell CheckEditable rejects keeps its loaded value, but valueNo still
                        ' advances so that later cells stay aligned.
                        If CheckEditable(Table_No, UserID, rowNo, colCal, EditType, OwnedBY, Node_No) <> "" Then
                            'a cell the grid shows as not editable keeps its value
                        ElseIf ColValueSplit(valueNo) = "" Then
                            SharedValues.SharedDgDe.Rows(rowNo).Item(colCal) = DBNull.Value

                        Else
                            ' Single quotes are doubled because the value is later placed inside
                            ' quotes in the SQL text.
                            ColValue = ColValueSplit(valueNo).ToString.Replace("'", "''")
                            If ColValue <> "" Then
                                If fieldType(colCal) = "D" Or fieldType(colCal) = "T" Then
                                    ColValue = CDate(ColValue)
                                ElseIf fieldType(colCal) = "FT" Then
                                    If format(colCal) <> "" Then
                                        strInsert = ""
                                        formatLen = format(colCal).Length
                                        valueMatch = format(colCal)
                                        ' Decimal formats drop a ".00" fraction, so "12.00" is
                                        ' stored as "12" and "12.50" is kept. For mask formats,
                                        ' the quoted literal text is removed: with NN"-"NN, the
                                        ' value 12-34 becomes 1234.
                                        If valueMatch.IndexOf("#") = 0 Then ' Default Value
                                            If ColValue.Contains(".") = True Then
                                                Dim strdecVal() As String
                                                strdecVal = ColValue.ToString.Split(".")
                                                If strdecVal(1) = "00" Then
                                                    ColValue = strdecVal(0)
                                                End If
                                            End If
                                        Else
                                            While formatLen > 0
                                                EachChar = valueMatch(formatLen - 1)
                                                If (EachChar = """") Then
                                                    formatLen = formatLen - 1
                                                    While formatLen > 0
                                                        EachChar = valueMatch(formatLen - 1)
                                                        If (EachChar = """") Then
                                                            Exit While
                                                        End If
                                                        EachChar = valueMatch(formatLen - 1)
                                                        ' Quoted runs are collected from right to left into
                                                        ' one string, and that joined text is removed from
                                                        ' the value as a single piece.
                                                        strInsert = EachChar & strInsert
                                                        formatLen = formatLen - 1
                                                    End While
                                                End If
                                                formatLen = formatLen - 1
                                            End While
                                            If strInsert <> "" Then
                                                ColValue = ColValue.ToString.Replace(strInsert, "")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            SharedValues.SharedDgDe.Rows(rowNo).Item(colCal) = ColValue
                        End If
                        valueNo = valueNo + 1
                    Next
                Next
                'Update SharedValues.SharedDgDe into MMDATA.
                For rowNo = 0 To SharedValues.SharedDgDe.Rows.Count - 1
                    ' A row that has both TAB_ID and TAB_TIMEPERIOD already exists and is updated.
                    ' A row missing either one is inserted.
                    If Not IsDBNull(SharedValues.SharedDgDe.Rows(rowNo).Item("TAB_ID")) And Not IsDBNull(SharedValues.SharedDgDe.Rows(rowNo).Item("TAB_TIMEPERIOD")) Then
                        strSqlUpdate = ""
                        For CntColvalue = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            If strSqlUpdate = "" Then
                                If SharedValues.SharedDgDe.Rows(rowNo).Item(CntColvalue).ToString <> "" Then
                                    ' An empty value becomes NULL for Decimal and Int32 columns
                                    ' and '' for any other column. For example, this gives
                                    ' A='x',B=NULL followed by the ID, TIMEPERIOD and TABLENO
                                    ' conditions.
                                    strSqlUpdate = SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "='" & SharedValues.SharedDgDe.Rows(rowNo).Item(CntColvalue) & "'"
                                ElseIf SharedValues.SharedDgDe.Columns(CntColvalue).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(CntColvalue).DataType.ToString = "System.Int32" Then
                                    strSqlUpdate = SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "=NULL"
                                Else
                                    strSqlUpdate = SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "=''"
                                End If
                            Else
                                If SharedValues.SharedDgDe.Rows(rowNo).Item(CntColvalue).ToString <> "" Then
                                    strSqlUpdate = strSqlUpdate & "," & SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "='" & SharedValues.SharedDgDe.Rows(rowNo).Item(CntColvalue) & "'"
                                ElseIf SharedValues.SharedDgDe.Columns(CntColvalue).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(CntColvalue).DataType.ToString = "System.Int32" Then
                                    strSqlUpdate = strSqlUpdate & "," & SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "=NULL"
                                Else
                                    strSqlUpdate = strSqlUpdate & "," & SharedValues.SharedDgDe.Columns(CntColvalue).ColumnName & "=''"
                                End If
                            End If
                        Next
                        strSqlUpdate = "UPDATE MMDATA set " & strSqlUpdate & " WHERE ID='" & SharedValues.SharedDgDe.Rows(rowNo).Item("TAB_ID") & "' AND "
                        strSqlUpdate = strSqlUpdate & "TIMEPERIOD='" & SharedValues.SharedDgDe.Rows(rowNo).Item("TAB_TIMEPERIOD") & "' AND TABLENO=" & Table_No
                    Else
                        strSqlUpdate = ""
                        ' The insert always starts with TABLENO. NODE_NO, TIMEPERIOD and ID are
                        ' added at the end only when the data columns do not already contain them.
                        strColNameInsert = "TABLENO"
                        RowValue = Table_No

                        valueIDCdInsert = False
                        valueNodeNoCdInsert = False
                        valueTimePeriodCdInsert = False
                        For CntColNamevalueInsert = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            strColNameInsert = strColNameInsert & "," & SharedValues.SharedDgDe.Columns(CntColNamevalueInsert).ColumnName
                            If SharedValues.SharedDgDe.Columns(CntColNamevalueInsert).ColumnName = "NODE_NO" Then
                                valueNodeNoCdInsert = True
                            ElseIf SharedValues.SharedDgDe.Columns(CntColNamevalueInsert).ColumnName = "TIMEPERIOD" Then
                                valueTimePeriodCdInsert = True
                            ElseIf SharedValues.SharedDgDe.Columns(CntColNamevalueInsert).ColumnName = "ID" Then
                                valueIDCdInsert = True
                            End If
                        Next
                        For CntColvalueInsert = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            If Not SharedValues.SharedDgDe.Rows(rowNo).Item(SharedValues.SharedDgDe.Columns(CntColvalueInsert).ColumnName).ToString = "" Then
                                RowValue = RowValue & "," & "'" & SharedValues.SharedDgDe.Rows(rowNo).Item(SharedValues.SharedDgDe.Columns(CntColvalueInsert).ColumnName) & "'"
                            ElseIf SharedValues.SharedDgDe.Columns(CntColvalueInsert).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(CntColvalueInsert).DataType.ToString = "System.Int32" Then
                                RowValue = RowValue & "," & "NULL"
                            Else
                                RowValue = RowValue & "," & "''"
                            End If
                        Next
                        If Not valueNodeNoCdInsert = True Then
                            strColNameInsert = strColNameInsert & "," & "NODE_NO"
                            RowValue = RowValue & "," & Node_No
                        End If
                        If Not valueTimePeriodCdInsert = True Then
                            strColNameInsert = strColNameInsert & "," & "TIMEPERIOD"

                            ' The period for a new row is built from the client's period code in
                            ' the same way as GetTimePeriod. The weekday number assigned first
                            ' under "W" is replaced by the rounded-up week number.
                            Tperiod_CdInsert = Tperiod

                            If Tperiod_CdInsert = "I" Then
                                TimeperiodCdInsert = "I"
                            ElseIf Tperiod_CdInsert = "M" Then
                                If Date.Now.Month < 10 Then
                                    TimeperiodCdInsert = "0" & CStr(Date.Now.Month) & "-" & Date.Now.Year
                                Else
                                    TimeperiodCdInsert = Date.Now.Month & "-" & CStr(Date.Now.Year)
                                End If
                            ElseIf Tperiod_CdInsert = "W" Then
                                Dim Weekno As Integer = CInt(Date.Now.DayOfWeek)
                                TimeperiodCdInsert = Weekno & "-" & CStr(Date.Now.Year)

                                Dim Wk As Integer
                                Dim WkNo As Integer
                                Wk = CInt(Int(Date.Now.DayOfYear / 7))
                                WkNo = CInt(IIf(Date.Now.DayOfYear / 7 > Wk, Wk + 1, Wk))
                                If WkNo < 10 Then
                                    TimeperiodCdInsert = "0" & CStr(WkNo) & "-" & CStr(Date.Now.Year)
                                Else
                                    TimeperiodCdInsert = CStr(WkNo) & "-" & CStr(Date.Now.Year)
                                End If
                            ElseIf Tperiod_CdInsert = "Q" Then
                                If Date.Now.Month > 0 And Date.Now.Month <= 3 Then
                                    TimeperiodCdInsert = "Q1"
                                ElseIf Date.Now.Month > 3 And Date.Now.Month <= 6 Then
                                    TimeperiodCdInsert = "Q2"
                                ElseIf Date.Now.Month > 6 And Date.Now.Month <= 9 Then
                                    TimeperiodCdInsert = "Q3"
                                ElseIf Date.Now.Month > 9 And Date.Now.Month <= 12 Then
                                    TimeperiodCdInsert = "Q4"
                                End If
                                TimeperiodCdInsert = TimeperiodCdInsert & "-" & CStr(Date.Now.Year)
                            ElseIf Tperiod_CdInsert = "Y" Then
                                TimeperiodCdInsert = CStr(Date.Now.Year)
                            End If
                            RowValue = RowValue & "," & "'" & TimeperiodCdInsert & "'"
                        End If
                        If Not valueIDCdInsert = True Then
                            strColNameInsert = strColNameInsert & "," & "ID"
                            ' The generated ID joins the current day, month, year, hour, minute,
                            ' second and millisecond, unpadded, and ends with the row index. Rows
                            ' inserted in the same save therefore differ in their last part.
                            IDString = Date.Now.Day & "-" & Date.Now.Month & "-" & Date.Now.Year & "-" & Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second & ":" & Date.Now.Millisecond & ":" & rowNo
                            RowValue = RowValue & "," & "'" & IDString & "'"
                        End If
                        strSqlUpdate = "INSERT INTO MMDATA(" & strColNameInsert & ")VALUES(" & RowValue & ")"
                    End If
                    oDgDe.UPDATE_MMDATA(strSqlUpdate)
                Next
            End If
            ' After a save that passes validation, the shared table is emptied, so the client must
            ' reload before any method that reads rows from it.
            SharedValues.SharedDgDe = New DataTable

            Return error_List

        Else
            Return error_List
        End If

    End Function

    ''' <summary>
    ''' Maps the upper-case three-letter names JAN to DEC to 1 to 12. Any other text, including
    ''' lower case, returns 0, the Integer default.
    ''' </summary>
    Public Function MonthNo(ByVal Month As String) As Integer
        Dim K As Integer
        If Month = "JAN" Then
            K = 1
        ElseIf Month = "FEB" Then
            K = 2
        ElseIf Month = "MAR" Then
            K = 3
        ElseIf Month = "APR" Then
            K = 4
        ElseIf Month = "MAY" Then
            K = 5
        ElseIf Month = "JUN" Then
            K = 6
        ElseIf Month = "JUL" Then
            K = 7
        ElseIf Month = "AUG" Then
            K = 8
        ElseIf Month = "SEP" Then
            K = 9
        ElseIf Month = "OCT" Then
            K = 10
        ElseIf Month = "NOV" Then
            K = 11
        ElseIf Month = "DEC" Then
            K = 12
        End If
        Return K
    End Function

    ''' <summary>
    ''' The reverse of MonthNo: 1 to 12 give JAN to DEC, and any other number gives an empty string.
    ''' </summary>
    Public Function MonthName(ByVal Month As Integer) As String
        Dim MonthSt As String = ""
        If Month = 1 Then
            MonthSt = "JAN"
        ElseIf Month = 2 Then
            MonthSt = "FEB"
        ElseIf Month = 3 Then
            MonthSt = "MAR"
        ElseIf Month = 4 Then
            MonthSt = "APR"
        ElseIf Month = 5 Then
            MonthSt = "MAY"
        ElseIf Month = 6 Then
            MonthSt = "JUN"
        ElseIf Month = 7 Then
            MonthSt = "JUL"
        ElseIf Month = 8 Then
            MonthSt = "AUG"
        ElseIf Month = 9 Then
            MonthSt = "SEP"
        ElseIf Month = 10 Then
            MonthSt = "OCT"
        ElseIf Month = 11 Then
            MonthSt = "NOV"
        ElseIf Month = 12 Then
            MonthSt = "DEC"
        End If
        Return MonthSt
    End Function

    ''' <summary>
    ''' Converts a 1-based cell position in a row-major list into its 1-based row. For example, cell
    ''' 7 with 3 columns gives 7 Mod 3 = 1, so the row is (7 - 1) / 3 + 1 = 3, and cell 6 gives 6 /
    ''' 3 = 2. A colCount of 0 makes the Mod throw.
    ''' </summary>
    Public Function CalRowNo(ByVal cellNo As Integer, ByVal colCount As Integer) As Integer
        Dim RowNo As Integer
        Dim currentVal As Integer
        currentVal = cellNo Mod colCount
        If currentVal > 0 Then
            RowNo = CInt((cellNo - currentVal) / colCount + 1)
        Else
            RowNo = CInt(cellNo / colCount)
        End If
        Return RowNo
    End Function

    ''' <summary>
    ''' Checks whether the edited column appears in any of the table's column-calculation texts and,
    ''' if it does, runs the row calculation for that row's ID and period. It returns 1 when a
    ''' calculation ran and 0 otherwise. RowId is 1-based here, unlike in dataLookup. The match is
    ''' by substring, so a name contained in a longer column name also triggers the calculation.
    ''' </summary>
    <AjaxMethod()> _
    Public Function CellCalculation(ByVal TableNO As Integer, ByVal RowId As Integer, ByVal ColId As Integer, ByVal Column_Name As String, ByVal Value As String, ByVal Format As String) As Integer
        Dim i As Integer = 0
        Dim ind As Integer
        Dim Id As String
        Dim timeperiod As String
        Dim ColCalc As DataTable
        Id = SharedValues.SharedDgDe.Rows(RowId - 1).Item("TAB_ID")
        timeperiod = SharedValues.SharedDgDe.Rows(RowId - 1).Item("TAB_TIMEPERIOD")
        oRowcalc = New RowCalculation(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        ColCalc = oRowcalc.GetColumnCalc(TableNO)
        For ind = 0 To ColCalc.Rows.Count - 1
            If ColCalc.Rows(ind).Item("Column_Calc").ToString.Contains(Column_Name) Then
                i = 1
            End If
        Next

        If i = 1 Then
            oRowcalc.Start_RowCalculation(TableNO, Id, timeperiod, Column_Name, Value, Format)
        Else
            i = 0
        End If

        Return i
    End Function

    ''' <summary>
    ''' Exposes ValidEntry to client script, returning either an "Entry does not match format"
    ''' message or the reformatted value.
    ''' </summary>
    <AjaxMethod()> _
    Public Function ajax_ValidEntry(ByVal txt As String, ByVal format As String, ByVal type As String) As String
        Return ValidEntry(txt, format, type)
    End Function

    ''' <summary>
    ''' Turns displayed text back into stored text. A decimal format drops a ".00" fraction, and a
    ''' mask format removes its quoted literal text. For example, "12.00" becomes "12" while "12.50"
    ''' stays, and with NN"-"NN, 12-34 becomes 1234. With several quoted runs, their characters are
    ''' joined and only that joined text is removed.
    ''' </summary>
    Public Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim innerCharFormat As String = ""
        Dim formatLen As Integer
        Dim EachChar As Char

        'Default Format
        If ColFormat.IndexOf("#") = 0 Then
            If Colvalue.Contains(".") Then
                Dim strdecVal() As String
                strdecVal = Colvalue.Split(".")
                If strdecVal(1) = "00" Then
                    Colvalue = strdecVal(0)
                End If
            End If
        Else
            formatLen = ColFormat.Length
            While formatLen > 0
                EachChar = ColFormat(formatLen - 1)
                If (EachChar.ToString = """") Then
                    formatLen = formatLen - 1
                    While formatLen > 0
                        EachChar = ColFormat(formatLen - 1)
                        If (EachChar.ToString = """") Then
                            Exit While
                        End If
                        EachChar = ColFormat(formatLen - 1)
                        innerCharFormat = EachChar.ToString & innerCharFormat
                        formatLen = formatLen - 1
                    End While
                End If
                formatLen = formatLen - 1
            End While

            If innerCharFormat <> "" Then
                Colvalue = Colvalue.Replace(innerCharFormat, "")
            End If

        End If

        Return Colvalue

    End Function

    ''' <summary>
    ''' Checks text against a column format and returns "Entry does not match format …" on failure.
    ''' For "FT" columns it returns the reformatted value on success; other kinds return an empty
    ''' string. For "D" and "T" columns, only HH:MM and HH:MM:SS formats are checked, and any other
    ''' format passes.
    ''' </summary>
    Public Function ValidEntry(ByVal txt As String, ByVal format As String, ByVal type As String) As String
        Dim bResult As Boolean = True
        Dim length As Integer
        Dim valPart() As Char
        Dim formatLen As Integer
        Dim EachChar As Char
        Dim innerCharFormat As String
        Dim strreturn As String
        Dim verifyformat As String
        Dim i As Integer
        Dim regex1, regex2, regex3 As System.Text.RegularExpressions.Regex
        Dim j, strindex, lastindex As Integer
        ' The format becomes an anchored pattern with A as a letter (case ignored), N as a digit
        ' and - as an optional hyphen. A quoted run becomes an optional group, and other
        ' characters add nothing. An empty format leaves just "^", which matches any text.
        If type = "FT" Then
            strindex = format.IndexOf("#")
            lastindex = format.LastIndexOf("#")
            verifyformat = "^"
            If format.Length > 0 Then
                For j = 0 To format.Length - 1
                    EachChar = format(j)
                    Select Case EachChar.ToString
                        Case "A"
                            verifyformat = verifyformat & "[A-Z]"
                        Case "N"
                            verifyformat = verifyformat & "[0-9]"
                        ' A format starting with "#" becomes a decimal pattern and stops the scan.
                        ' Otherwise the run from the first to the last "#" becomes 0 to k digits,
                        ' and j jumps to its end. For example, NN### gives [0-9][0-9][0-9]{0,3}.
                        Case "#"
                            If strindex = 0 Then
                                verifyformat = verifyformat + "([0-9]*[.]?[0-9]+)" 'decimal
                                Exit For
                            Else
                                verifyformat = verifyformat + "[0-9]{0," + CStr((lastindex - strindex) + 1) + "}"
                                j = j - strindex + lastindex
                            End If
                        Case "-"
                            verifyformat = verifyformat + "[-]{0,1}"
                        Case """"
                            innerCharFormat = "("
                            For i = j + 1 To format.Length - 1
                                EachChar = format(i)
                                If (EachChar.ToString = """") Then
                                    Exit For
                                End If
                                EachChar = format(i)
                                innerCharFormat = innerCharFormat + EachChar.ToString
                            Next i
                            innerCharFormat = innerCharFormat + ")?"
                            verifyformat = verifyformat + innerCharFormat
                            ' j moves to the closing quote, and the loop's Next then steps past
                            ' it.
                            j = i
                    End Select
                Next j
                verifyformat = verifyformat + "$"
            End If

            regex1 = New System.Text.RegularExpressions.Regex(verifyformat, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            bResult = regex1.IsMatch(txt)

        ElseIf type = "D" Or type = "T" Then

            Select Case format.ToUpper
                Case "HH:MM"
                    regex2 = New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                    bResult = regex2.IsMatch(txt)
                Case "HH:MM:SS"
                    regex3 = New System.Text.RegularExpressions.Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                    bResult = regex3.IsMatch(txt)
            End Select
        End If

        strreturn = ""

        If bResult = False Then
            strreturn = "Entry does not match format " & format.ToUpper

        Else

            'validation for a 'F' field type true condition.
            If type = "FT" Then
                Dim strFormatpart(format.Length) As String
                ' Quoted literals or a ".00" fraction are removed first, so the mask is refilled
                ' from the bare characters. For example, both 12-34 and 1234 come back as 12-34
                ' for NN"-"NN.
                txt = NewColValue(txt, format)
                valPart = txt.ToCharArray

                length = valPart.Length
                formatLen = format.Length

                Dim strDefault As String = ""

                If format.Length > 0 Then
                    ' Decimal formats always return two decimal places: 7 and 7.00 give 7.00, 5.5
                    ' gives 5.50, and .5 gives 0.50.
                    If format.IndexOf("#") = 0 Then
                        If txt.Contains(".") Then
                            Dim strdecVal() As String
                            strdecVal = txt.Split(".")
                            If strdecVal(0) = "" Then
                                strDefault = "0"
                            Else
                                strDefault = strdecVal(0)
                            End If
                            If strdecVal(1).Length = 1 Then
                                strDefault = strDefault & "." & strdecVal(1) & "0"
                            Else
                                strDefault = strDefault & "." & strdecVal(1)
                            End If

                        Else
                            strDefault = txt & ".00"
                        End If
                        Return strDefault
                    Else

                        ' The three right-to-left passes work as they do in getTableXml: value
                        ' characters are placed, slots after quoted text are cleared, empty "#"
                        ' slots become "0", and literals are copied into their own slots. The
                        ' non-empty slots are then joined into the returned value.
                        While formatLen > 0
                            If format(formatLen - 1).ToString = """" Then 'the quoted characters take no value
                                formatLen = format.Substring(0, formatLen - 1).LastIndexOf("""") + 1
                            ElseIf length > 0 Then
                                strFormatpart(formatLen - 1) = valPart(length - 1)
                                length = length - 1
                            Else
                                Exit While
                            End If
                            formatLen = formatLen - 1
                        End While
                        formatLen = format.Length
                        While formatLen > 0
                            EachChar = format(formatLen - 1)
                            Select Case EachChar.ToString
                                Case """"
                                    formatLen = formatLen - 1
                                    While formatLen > 0
                                        EachChar = format(formatLen - 1)
                                        If (EachChar.ToString = """") Then
                                            Exit While
                                        End If
                                        strFormatpart(formatLen) = ""
                                        formatLen = formatLen - 1
                                    End While
                            End Select
                            formatLen = formatLen - 1
                        End While
                        formatLen = format.Length
                        While formatLen > 0
                            EachChar = format(formatLen - 1)
                            Select Case EachChar.ToString
                                Case "A"
                                Case "N"
                                Case "#"
                                    If strFormatpart(formatLen - 1) = "" Then
                                        strFormatpart(formatLen - 1) = 0
                                    End If
                                Case """"
                                    formatLen = formatLen - 1
                                    While formatLen > 0
                                        EachChar = format(formatLen - 1)
                                        If (EachChar.ToString = """") Then
                                            Exit While
                                        End If
                                        strFormatpart(formatLen - 1) = format(formatLen - 1).ToString
                                        formatLen = formatLen - 1
                                    End While
                            End Select
                            formatLen = formatLen - 1
                        End While
                        Dim strReturnVal As String = ""
                        For strindex = 0 To strFormatpart.Length - 1
                            If Not IsNothing(strFormatpart(strindex)) Then
                                strReturnVal = strReturnVal & strFormatpart(strindex)
                            End If
                        Next
                        Return strReturnVal
                    End If
                End If

            End If

        End If


        ' Reached with an error message on mismatch, or with an empty string for a valid non-"FT"
        ' entry.
        Return strreturn
    End Function
End Class
