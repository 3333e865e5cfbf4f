Imports MM_PseudoTables
Imports System.Data
Imports System.Configuration
Imports System.Text
Imports System.Web.UI.WebControls
Imports AjaxPro
Imports System.text.RegularExpressions


''' <summary>
''' Lists the rows of one table as a paged grid. On the first request, Page_Load builds the column
''' metadata and the first page, and writes them into hidden fields for client script. The AjaxPro
''' methods then serve paging, filtering, deleting and opening a row. All of them read the DataTable
''' held in SharedValues.SharedDataSummary, which LoadGrid fills and Ajax_OnFilter replaces.
''' </summary>
Public Class DataGridDataEntry_DataSummary
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents PHeader As includes_header
    Protected WithEvents Navigationbar As navigationbar
    Protected WithEvents lblWindowTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblTimePeriod As System.Web.UI.WebControls.Label
    Protected WithEvents txtTimePeriod As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnless As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btngreater As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents SummaryFilter1 As MM_CustomControls.SummaryFilter
    Protected WithEvents divFilter As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btnFilter As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnShowAll As System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As System.Web.UI.HtmlControls.HtmlInputReset
    Protected WithEvents btnNew As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnDelete As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divPageList As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PFooter As footer
    ''' <summary>
    ''' Holds eight "[##]"-separated parts in this order: page XML, label list, widths, alignments,
    ''' edit types, field types, formats and row count. It holds "0" when the table has no columns.
    ''' </summary>
    Protected WithEvents hdnXmlString As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTimePeriod As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnCurrentTPeriod As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTableNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIntEditType As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' "Y" or "N", set by TableActiveType from the table's active flag.
    ''' </summary>
    Protected WithEvents hdnTableActive As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColumnCount As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFieldName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnRowCount As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFormatList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFieldType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnStrEditType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFieldTypeList As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Current page, total pages, page size and size of the last page are kept client-side here,
    ''' because the Ajax methods receive paging values as arguments.
    ''' </summary>
    Protected WithEvents hdnCurPage As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTotPage As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnPageSize As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnDeleteList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnLastPageSize As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFilterList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColumnList As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' "Y" or "N" from CheckEditable; it decides together with the New and Delete buttons' disabled
    ''' state.
    ''' </summary>
    Protected WithEvents hdnCheckEditable As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIntialWidth As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColAllign As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents aspnetForm As System.Web.UI.HtmlControls.HtmlForm

    'Declaring variabls
    Protected TableNo As Integer
    ''' <summary>
    ''' The identity name converted to Integer; it is compared with the node owner in CheckEditable
    ''' and Ajax_OnDelete.
    ''' </summary>
    Private UserID As Integer
    Dim Provider As String
    Dim connection As String
    Dim oPseduoTable As PseudoTables
    Private oDgDe As Data_Grid_Data_Entry
    Dim strTimePeriod As String
    Dim EditType As Integer
    ''' <summary>
    ''' Comma-separated column names without a leading comma; GetColumnList fills it and LoadGrid
    ''' treats an empty value as "no columns defined".
    ''' </summary>
    Dim ColumnList As String
    ''' <summary>
    ''' The width, alignment, field-type and edit-type lists each begin with an entry for the
    ''' leading selection column, so data column n sits at list index n+1.
    ''' </summary>
    Dim ColumnWidthList As String
    Dim strFormatList As String
    Dim ColAlignList As String
    Dim strColList As String
    Dim RowCount As Integer
    Dim strEditTypeList As String
    Dim strFieldTypeList As String
    Dim dr As IDataReader
    Dim oTable As PseudoTables
    ''' <summary>
    ''' Rows per page; it is copied to hdnPageSize and used for the first page count.
    ''' </summary>
    Dim Page_Size = 10


    ''' <summary>
    ''' Setup runs only on the first request, and its field values are not kept for later requests.
    ''' GetTimePeriod must run before LoadGrid, because LoadGrid passes txtTimePeriod.Text, which
    ''' GetTimePeriod fills, to SelMMData.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration runs on postbacks too, so the client-side proxy for the Ajax methods is
        ' emitted on every response.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(DataGridDataEntry_DataSummary))
        If Not IsPostBack Then
            'Getting User id
            UserID = Page.User.Identity.Name
            'Adding the Show All function to the Back Button end date-10/11/2008 
            btnShowAll.Attributes.Add("onclick", "return ShowAll()")
            'getting the provider and connection string
            Provider = ConfigurationManager.AppSettings("Provider")
            connection = ConfigurationManager.AppSettings("ConnectionString")
            'Declaring object of PseudoTable type
            oPseduoTable = New PseudoTables(Provider, connection)
            'Declaring object of Data_Grid_Data_Entry
            oDgDe = New Data_Grid_Data_Entry(Provider, connection)
            'Getting TableNo and saving it to a hiddenfield
            txtTimePeriod.Attributes.Add("onChange", "return ValidTimePeriod();")

            ' The query-string value is converted implicitly to Integer and then reused for the
            ' hidden field, the filter control and every lookup below.
            TableNo = Request.QueryString("TabNo")

            hdnTableNo.Value = TableNo

            ' The filter control receives the same table number and connection settings so it can
            ' build its own field list.
            Me.SummaryFilter1.TableNo = TableNo

            Me.SummaryFilter1.Provider = Provider

            Me.SummaryFilter1.ConnectionString = connection

            'Getting Edit Type
            EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(TableNo)

            hdnIntEditType.Value = EditType
            lblWindowTitle.Text = oPseduoTable.GetTableDescription(TableNo) + " Filter"
            'Calling method GetTimePeriod and passing TableNo as Parameter to get the time period
            GetTimePeriod(TableNo)
            'Calling method LoadGrid and passing TableNo as Parameter to load the data in grid
            LoadGrid(TableNo)
        End If
    End Sub
    ''' <summary>
    ''' An inactive table (flag 0) disables New and Delete outright. Otherwise CheckEditable decides
    ''' whether they are enabled.
    ''' </summary>
    Public Sub TableActiveType(ByVal Table_No As Integer)

        If (Me.CheckTableActive(Table_No)) = 0 Then
            hdnTableActive.Value = "N"
            btnDelete.Disabled = True
            btnNew.Disabled = True
        Else
            hdnTableActive.Value = "Y"
            ' This passes the field TableNo rather than Table_No; on the LoadGrid path both hold
            ' the same value.
            Me.CheckEditable(TableNo, UserID)
        End If

    End Sub
    ''' <summary>
    ''' Callers treat 0 as inactive and any other value as active.
    ''' </summary>
    Public Function CheckTableActive(ByVal Table_No As Integer) As Integer
        'Function to get the Table active status
        Return oDgDe.ACTIVE_MMTABLEDEF(Table_No)
    End Function
    ''' <summary>
    ''' Loads columns, fetches all rows into SharedValues.SharedDataSummary, computes paging, and
    ''' renders page 1 into hdnXmlString and divPageList.
    ''' </summary>
    Private Sub LoadGrid(ByVal Table_No As Integer)
        'Declaring variables
        Dim NodeNo As Integer
        ' If there are no rows, this stays Nothing, and the & concatenation below renders it as an
        ' empty XML part.
        Dim strTableXml As String
        Dim curr_page As Integer

        Dim PageSize As Integer
        hdnPageSize.Value = Page_Size
        curr_page = 1
        PageSize = Page_Size
        'Calling GetColumnList function to get the Column Names
        strColList = ""
        ' GetColumnList returns the label list but also sets ColumnList and the width, alignment,
        ' type and format fields that the rest of this method uses.
        strColList = Me.GetColumnList(Table_No)
        If ColumnList <> "" Then

            ' NodeNo is never assigned here, so the query uses 0, with include-complete 0 and no
            ' extra where clause.
            SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "")
            hdnColumnCount.Value = (SharedValues.SharedDataSummary.Columns.Count) - 4
            RowCount = SharedValues.SharedDataSummary.Rows.Count
            If SharedValues.SharedDataSummary.Rows.Count > 0 Then
                ' Example: 23 rows at size 10 gives 23 Mod 10 = 3, so 23/10 = 2.3 splits to "2",
                ' which yields 3 pages and a last page of 3. With 20 rows, the Else gives 2 pages
                ' and a last page of 10.
                If RowCount Mod PageSize > 0 Then

                    Dim pageCountParts As Array
                    Dim pageCount As New Double

                    pageCount = RowCount / PageSize
                    pageCountParts = pageCount.ToString.Split(".")

                    ' The string "2" plus the number 1 is added numerically under VB's late
                    ' conversion, giving 3 rather than "21".
                    hdnTotPage.Value = pageCountParts(0) + 1
                    hdnLastPageSize.Value = RowCount Mod PageSize

                Else
                    hdnTotPage.Value = RowCount / PageSize
                    hdnLastPageSize.Value = PageSize

                End If
                ''Calls the getTableXml function
                strTableXml = getTableXml(SharedValues.SharedDataSummary, curr_page, hdnPageSize.Value, strFieldTypeList)

                ' Active and editable checks run only when rows exist; an empty table leaves New
                ' and Delete as the markup set them.
                Me.TableActiveType(Table_No)
                hdnCurPage.Value = 1
                'Calls the MakePageList function to display the pagenumbers
                Me.divPageList.InnerHtml = MakePageList(hdnCurPage.Value, hdnTotPage.Value)

            End If
            hdnXmlString.Value = strTableXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" & strFieldTypeList & "[##]" & strFormatList & "[##]" & RowCount

        Else
            ' The client reads "0" as "no columns defined" instead of a packed string.
            hdnXmlString.Value = 0
        End If
        hdnFieldTypeList.Value = strFieldTypeList

    End Sub

    ''' <summary>
    ''' Builds &lt;rows&gt;&lt;row id&gt;&lt;cell&gt;… XML for one page. The row ids restart at 1 on
    ''' each page, and Ajax_OnDelete maps them back with (page-1)*size+id-1. Example: page 3, size
    ''' 10, 23 rows gives startRow 21 and endRow 30, clipped to 23, so table indices 20–22 are
    ''' emitted as ids 1–3.
    ''' </summary>
    Public Function getTableXml(ByVal DataTab As DataTable, ByVal cur_page As Integer, ByVal PageSize As Integer, ByVal strFieldTypeList As String) As String

        'Declaring variables
        Dim GridXml As StringBuilder = New StringBuilder
        Dim colValue As String
        Dim totRow As Integer
        Dim startRow As Integer
        Dim endRow As Integer
        Dim strArr_fieldtype As Array
        ' Index 0 of the split list is the selection column's "chk", so data column col reads its
        ' type from col+1.
        strArr_fieldtype = strFieldTypeList.Split(",")
        colValue = ""
        totRow = DataTab.Rows.Count
        startRow = ((cur_page - 1) * PageSize) + 1
        endRow = startRow + (PageSize - 1)
        If endRow > totRow Then
            endRow = totRow
        End If
        GridXml.Append("<rows>")
        Dim i As Integer = 1

        For var As Integer = startRow - 1 To endRow - 1
            GridXml.Append("<row id=""" & i.ToString() & """>")
            ' An empty first cell fills the selection (checkbox) column, so data cells line up
            ' with the width and type lists.
            GridXml.Append("<cell></cell>")

            For col As Integer = 0 To DataTab.Columns.Count - 4

                If Not IsDBNull(DataTab.Rows(var)(col)) Then
                    ' Columns typed "F" show trimmed "Y"/"N" as "Yes"/"No"; other values pass
                    ' through unchanged.
                    If strArr_fieldtype(col + 1) = "F" Then

                        If DataTab.Rows(var)(col).ToString.Trim = "Y" Then
                            colValue = "Yes"
                        ElseIf DataTab.Rows(var)(col).ToString.Trim = "N" Then
                            colValue = "No"
                        Else
                            colValue = DataTab.Rows(var)(col)
                        End If

                    Else
                        colValue = DataTab.Rows(var)(col)

                        ' "&" is escaped first so the "&" inside the later "&lt;" and "&gt;"
                        ' entities is not escaped a second time.
                        colValue = colValue.Replace("&", "&amp;")
                        colValue = colValue.Replace("<", "&lt;")
                        colValue = colValue.Replace(">", "&gt;")

                    End If
                    GridXml.Append("<cell>" & colValue & "</cell>")
                Else
                    ' A DBNull value still emits an empty cell so later cells keep their column
                    ' positions.
                    GridXml.Append("<cell></cell>")

                End If

            Next

            GridXml.Append("</row>")
            i = i + 1

        Next

        GridXml.Append("</rows>")
        Return GridXml.ToString
    End Function
    ''' <summary>
    ''' For each column defined for the table, appends one entry to each parallel list. The labels
    ''' come back with a leading comma (",Label1,Label2") so their empty first entry matches the
    ''' selection column. The method also sets hdnColumnList and
    ''' SharedValues.SharedDDColumnNameList.
    ''' </summary>
    Public Function GetColumnList(ByVal Table_No As Integer) As String
        'Function to get the column list
        Dim dtColumns As DataTable
        Dim strLabelList As String
        strLabelList = ""

        dtColumns = oDgDe.SelColumnsMMColumndef(Table_No)
        ColumnList = ""
        ColumnWidthList = "40"
        ColAlignList = "center"
        strFieldTypeList = "chk"
        strEditTypeList = "ch"
        For i As Integer = 0 To dtColumns.Rows.Count - 1
            ' A missing maximum length becomes Integer.MaxValue in the DataTable itself, which
            ' puts the column in the 240-pixel width branch below.
            If IsDBNull(dtColumns.Rows(i)("COLUMN_MAXLEN")) Then dtColumns.Rows(i)("COLUMN_MAXLEN") = Integer.MaxValue 'no maximum length
            strLabelList = strLabelList & "," & dtColumns.Rows(i)("COLUMN_LABEL")
            ' Width example: max length 8 gives 60, 25 gives 25*6 = 150, and 100 gives 240, so
            ' widths range from 60 to 240.
            If dtColumns.Rows(i)("COLUMN_MAXLEN") < 10 Then
                ColumnWidthList = ColumnWidthList & "," & 60

            ElseIf dtColumns.Rows(i)("COLUMN_MAXLEN") > 40 Then
                ColumnWidthList = ColumnWidthList & "," & 240

            Else
                ColumnWidthList = ColumnWidthList & "," & dtColumns.Rows(i)("COLUMN_MAXLEN") * 6
            End If
            If ColumnList = "" Then
                ColumnList = dtColumns.Rows(i)("COLUMN_NAME")
            Else
                ColumnList = ColumnList & "," & dtColumns.Rows(i)("COLUMN_NAME")
            End If
            ' This is assigned on every pass; only the value after the last column, the full list,
            ' matters.
            hdnColumnList.Value = ColumnList
            strFormatList = strFormatList & "," & FormatList(Table_No, dtColumns.Rows(i)("COLUMN_NAME"))
            ColAlignList = ColAlignList & "," & ColAllign(dtColumns.Rows(i)("COLUMN_NAME"))
            Dim strcol As String = dtColumns.Rows(i)("COLUMN_NAME").ToString
            ' Type codes: NAME, ID, or names starting FAX, URL or REF give "FT". DONE_MARKER or a
            ' FLAGS prefix gives "F", shown as Yes/No. SCHEDULED_START/FINISH or a DATE prefix
            ' gives "D". Anything else that is not "T" gives "FT".
            If strcol = "NAME" Or strcol = "ID" Then
                strFieldTypeList = strFieldTypeList & "," & "FT"
            ElseIf (If(strcol.Length >= 3, strcol.Substring(0, 3), strcol) = "FAX" Or _
                  If(strcol.Length >= 3, strcol.Substring(0, 3), strcol) = "URL" Or _
                If(strcol.Length >= 3, strcol.Substring(0, 3), strcol) = "REF") Then
                strFieldTypeList = strFieldTypeList & "," & "FT"
            ElseIf (strcol = "DONE_MARKER" Or If(strcol.Length >= 5, strcol.Substring(0, 5), strcol) = "FLAGS") Then
                strFieldTypeList = strFieldTypeList & "," & "F"
            ElseIf ((strcol = "SCHEDULED_START" Or strcol = "SCHEDULED_FINISH")) Or If(strcol.Length >= 4, strcol.Substring(0, 4), strcol) = "DATE" Then
                strFieldTypeList = strFieldTypeList & "," & "D"
            ElseIf If(strcol.Length = 5, strcol.Substring(0, 4), strcol) = "TIME" Then
                strFieldTypeList = strFieldTypeList & "," & "T"
            Else
                strFieldTypeList = strFieldTypeList & "," & "FT"
            End If
            ' Every data column gets edit type "ro", so the grid itself never edits cells.
            strEditTypeList = strEditTypeList & "," & "ro"


        Next
        SharedValues.SharedDDColumnNameList = strLabelList
        Return strLabelList

    End Function
    Private Function FormatList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        'function to get format list
        Return oDgDe.FORMAT_MMCOLUMNDEF(TableNo, ColumnName)
    End Function
    ''' <summary>
    ''' Names of five characters or fewer are always left-aligned, so an exact "VALUE" or "FLAGS" is
    ''' left. Example: "VALUE_1" is right, "FLAGS2" is center, and "LINE_NO" is right.
    ''' </summary>
    Public Function ColAllign(ByVal ColName As String) As String
        'Function ti get the text allignment 
        Dim ColAll As String
        If ColName.Length > 5 Then
            If ColName = "LINE_NO" Then
                ColAll = "right"
            ElseIf ColName.Substring(0, 5) = "VALUE" Then
                ColAll = "right"
            ElseIf ColName.Substring(0, 5) = "FLAGS" Then
                ColAll = "center"
            Else
                ColAll = "left"
            End If
        Else
            ColAll = "left"
        End If
        Return ColAll
    End Function
    ''' <summary>
    ''' Returns pager HTML showing up to four page numbers before the current page and up to five
    ''' after it. Example: current 7 of 9 gives "3,4,5,6,7" and then ",8,9", so the pager shows 3 to
    ''' 9.
    ''' </summary>
    Public Function MakePageList(ByVal Cur_Page As Integer, ByVal Tot_Page As Integer) As String
        Dim pageNumbers As Array
        Dim strPages As String = ""
        Dim i As Integer
        If Cur_Page - 4 > 0 Then
            strPages = Cur_Page - 4 & "," & Cur_Page - 3 & "," & Cur_Page - 2 & "," & Cur_Page - 1 & "," & Cur_Page
        Else
            If Cur_Page - 3 > 0 Then
                strPages = Cur_Page - 3 & "," & Cur_Page - 2 & "," & Cur_Page - 1 & "," & Cur_Page
            Else
                If Cur_Page - 2 > 0 Then
                    strPages = Cur_Page - 2 & "," & Cur_Page - 1 & "," & Cur_Page
                Else
                    If Cur_Page - 1 > 0 Then
                        strPages = Cur_Page - 1 & "," & Cur_Page
                    Else
                        ' A page below 1 leaves strPages empty, and Split then yields a single
                        ' empty entry.
                        If Cur_Page = 1 Then
                            strPages = Cur_Page

                        End If
                    End If
                End If
            End If
        End If
        If Tot_Page >= Cur_Page + 5 Then
            strPages = strPages & "," & Cur_Page + 1 & "," & Cur_Page + 2 & "," & Cur_Page + 3 & "," & Cur_Page + 4 & "," & Cur_Page + 5

        Else
            If Tot_Page >= Cur_Page + 4 Then
                strPages = strPages & "," & Cur_Page + 1 & "," & Cur_Page + 2 & "," & Cur_Page + 3 & "," & Cur_Page + 4
            Else
                If Tot_Page >= Cur_Page + 3 Then
                    strPages = strPages & "," & Cur_Page + 1 & "," & Cur_Page + 2 & "," & Cur_Page + 3
                Else
                    If Tot_Page >= Cur_Page + 2 Then
                        strPages = strPages & "," & Cur_Page + 1 & "," & Cur_Page + 2
                    Else
                        If Tot_Page >= Cur_Page + 1 Then
                            strPages = strPages & "," & (Cur_Page + 1)

                        End If
                    End If
                End If
            End If
        End If

        pageNumbers = strPages.Split(",")

        Dim sbPagelist As System.Text.StringBuilder = New System.Text.StringBuilder

        ' First and Last links are always active; the client PageChange receives "F", "P", "N",
        ' "L" or a page number.
        sbPagelist.Append("<a href='#' onclick='PageChange(" & """F""" & ")' class='NextPrev' TITLE='First Page'><b><<</b></a>&nbsp;&nbsp;")
        If Cur_Page = 1 Then
            sbPagelist.Append("<a href='#'  class='NextPrev'  disabled='true'><b><</b></a>&nbsp;&nbsp;")

        Else
            sbPagelist.Append("<a href='#' onclick='PageChange(" & """P""" & ")' class='NextPrev' TITLE='Prev Page'><b><</b></a>&nbsp;&nbsp;")

        End If
        For i = 0 To pageNumbers.Length - 1
            ' The string element is compared numerically with the current page; the match is drawn
            ' as plain coloured text instead of a link.
            If pageNumbers(i) = Cur_Page Then
                sbPagelist.Append("<font color='#0000FF'>" & pageNumbers(i) & "</font>&nbsp;&nbsp;")
            Else
                sbPagelist.Append("<a href='#' onclick='PageChange(" & pageNumbers(i) & ")' class='pagelink'>" & pageNumbers(i) & "</a>&nbsp;&nbsp;")

            End If

        Next

        ' Next is disabled only when the current page equals the total, which also holds for a
        ' single page.
        If Cur_Page = Tot_Page Then
            sbPagelist.Append("<a href='#' disabled='true' class='NextPrev' ><b>></b></a>&nbsp;&nbsp;")

        Else
            sbPagelist.Append("<a href='#' onclick='PageChange(" & """N""" & ")' class='NextPrev' TITLE='Next Page'><b>></b></a>&nbsp;&nbsp;")
        End If
        sbPagelist.Append("<a href='#' onclick='PageChange(" & """L""" & ")' class='NextPrev' TITLE='Last Page'><b>>></b></a>")

        Return sbPagelist.ToString

    End Function

    ''' <summary>
    ''' Turns the table's period code into the default filter text: "I" hides the period controls,
    ''' "Y" gives the year, "M" gives "MM-" plus the year, "Q" gives "Qn-" plus the year, and "W"
    ''' gives a two-digit week plus the year. Any other code leaves the text box empty.
    ''' </summary>
    Public Sub GetTimePeriod(ByVal Table_No As Integer)
        'declaring variables
        Dim fullWeeks As Integer
        Dim month As Integer
        Dim week As Integer
        'Calling the function GetTimePeriod of class PseudoTables
        strTimePeriod = oPseduoTable.GetTimePeriod(Table_No)
        'storing time peiod to a hiddenfield
        hdnTimePeriod.Value = strTimePeriod
        'Storing the current week number
        week = CInt(Math.Truncate((System.DateTime.Now.DayOfYear / 7)))
        'Checking time period reutrned to appropriate time period and showing it to the user
        If strTimePeriod = "I" Then
            lblTimePeriod.Visible = False
            ' The text box is hidden with CSS instead of Visible=False, so unlike the label and
            ' buttons it is still rendered and posted.
            txtTimePeriod.Style.Item("display") = "None"
            btnless.Visible = False
            btngreater.Visible = False
        ElseIf strTimePeriod = "Y" Then
            txtTimePeriod.Text = System.DateTime.Now.Year
        ElseIf strTimePeriod = "M" Then
            If System.DateTime.Now.Month < 10 Then
                txtTimePeriod.Text = "0" & System.DateTime.Now.Month & "-" & System.DateTime.Now.Year

            Else
                txtTimePeriod.Text = System.DateTime.Now.Month & "-" & System.DateTime.Now.Year

            End If

        ElseIf strTimePeriod = "Q" Then
            month = System.DateTime.Now.Month
            If month > 0 And month <= 3 Then
                txtTimePeriod.Text = "Q1" & "-" & System.DateTime.Now.Year

            ElseIf month > 3 And month <= 6 Then
                txtTimePeriod.Text = "Q2" & "-" & System.DateTime.Now.Year

            ElseIf month > 6 And month <= 9 Then
                txtTimePeriod.Text = "Q3" & "-" & System.DateTime.Now.Year
            ElseIf month > 9 And month <= 12 Then
                txtTimePeriod.Text = "Q4" & "-" & System.DateTime.Now.Year

            End If
        ElseIf strTimePeriod = "W" Then
            ' The week is DayOfYear/7 rounded up. Day 15 gives 2.14, which is above 2, so the week
            ' is 3 ("03-"). Day 14 gives exactly 2, so the week is "02". The earlier value of week
            ' is replaced here.
            fullWeeks = CInt(Math.Truncate((System.DateTime.Now.DayOfYear / 7)))
            week = IIf((System.DateTime.Now.DayOfYear / 7) > fullWeeks, fullWeeks + 1, fullWeeks)
            If week < 10 Then
                txtTimePeriod.Text = "0" & week & "-" & System.DateTime.Now.Year
            Else
                txtTimePeriod.Text = week & "-" & System.DateTime.Now.Year
            End If
        End If

    End Sub

    ''' <summary>
    ''' Edit type 0 is never editable. Type 1 is editable only when the node owner equals uid. Any
    ''' other type is editable. The result sets both hdnCheckEditable and the New and Delete
    ''' buttons.
    ''' </summary>
    Public Sub CheckEditable(ByVal Table_No As Integer, ByVal uid As Integer)
        oDgDe = New Data_Grid_Data_Entry(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        Dim EditType As Integer = oDgDe.EDIT_TYPE_MMTABLEDEF(Table_No)
        Dim OwnedBY As Integer = oDgDe.OWNEDBY_MMNODES(TableNo)
        If EditType = 0 Then
            hdnCheckEditable.Value = ("N")
        ElseIf EditType = 1 Then
            If OwnedBY <> uid Then
                hdnCheckEditable.Value = "N"
            Else
                hdnCheckEditable.Value = "Y"
            End If
        Else

            hdnCheckEditable.Value = "Y"
        End If
        If hdnCheckEditable.Value = "N" Then
            btnDelete.Disabled = True
            btnNew.Disabled = True
        Else
            btnDelete.Disabled = False
            btnNew.Disabled = False
        End If
    End Sub


    ''' <summary>
    ''' Renders the requested page from the DataTable left by the last LoadGrid or Ajax_OnFilter. It
    ''' returns the pager, then "[##]", then the page XML, or "0" in place of the XML when the table
    ''' is empty.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_PageChange(ByVal Cur_page As String, ByVal Tot_page As String, ByVal strFieldTypeList As String, ByVal Pagesize As Integer) As String
        Dim strTableXml As String

        If SharedValues.SharedDataSummary.Rows.Count > 0 Then
            strTableXml = getTableXml(SharedValues.SharedDataSummary, Cur_page, Pagesize, strFieldTypeList)
        Else
            strTableXml = 0
        End If

        Return MakePageList(Cur_page, Tot_page) & "[##]" & strTableXml
    End Function

    ''' <summary>
    ''' strDeleteRow is a comma list of page-relative row ids from getTableXml. Each id is mapped to
    ''' a table index, and its TAB_ID and TAB_TIMEPERIOD are deleted. The method returns 0 on
    ''' success.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OnDelete(ByVal strDeleteRow As String, ByVal Cur_page As Integer, ByVal pageSize As Integer, ByVal intTabNo As Integer) As String
        Dim deleteRows As Array = strDeleteRow.Split(",")
        Dim tableNumber As Integer
        Dim TabID As String
        Dim strTimePeriod As String
        Dim i As Integer
        Dim rowIndex As Integer
        oDgDe = New Data_Grid_Data_Entry(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        'The table must be active and editable by the user, as TableActiveType and CheckEditable show it on load
        EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(intTabNo)
        UserID = HttpContext.Current.User.Identity.Name
        ' This repeats the active and edit-type rules of TableActiveType and CheckEditable on the
        ' server side. Because it uses And rather than AndAlso, OWNEDBY_MMNODES is called whatever
        ' the edit type is.
        If CheckTableActive(intTabNo) = 0 Or EditType = 0 Or (EditType = 1 And oDgDe.OWNEDBY_MMNODES(intTabNo) <> UserID) Then
            Return "ERROR: Table data column cannot be changed"
        End If
        For i = 0 To deleteRows.Length - 1
            ' Example: page 2, size 10, row id 3 gives (2-1)*10 + 3 - 1 = index 12 in the shared
            ' table.
            rowIndex = ((Cur_page - 1) * pageSize) + deleteRows(i) - 1
            tableNumber = intTabNo
            TabID = SharedValues.SharedDataSummary.Rows(rowIndex)("TAB_ID")
            strTimePeriod = SharedValues.SharedDataSummary.Rows(rowIndex)("TAB_TIMEPERIOD")
            oDgDe.DeleteMMData(tableNumber, TabID, strTimePeriod)
        Next
        ' Split always returns at least one element, so the loop has run and tableNumber is set; a
        ' table with META_INTABLE above 0 is flagged for recalculation.
        If oDgDe.META_INTABLE(tableNumber) > 0 Then
            oDgDe.SET_RECALC_MMTABLEDEF(tableNumber)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' FilterFieldList and FilterValueList are parallel ";"-separated lists. Each non-empty value
    ''' adds " AND field = CAST('v' AS DATETIME)" for names containing DATE, or " AND field LIKE
    ''' '%v%'" otherwise. Example: fields "NAME;CITY" with values "o'k;" give " AND NAME LIKE
    ''' '%o''k%'", and CITY is skipped.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OnFilter(ByVal Table_No As Integer, ByVal ColumnList As String, ByVal TimePeriod As String, ByVal NodeNo As Integer, ByVal IncludeComplete As String, ByVal FilterFieldList As String, ByVal FilterValueList As String, ByVal pageSize As Integer, ByVal FieldTypeList As String) As String
        Dim totRow As Integer
        Dim lastPageSize As Integer
        Dim totPage As Integer
        Dim xmlString As String = ""
        Dim whereclause As String = ""
        Dim pagelist As String = ""
        If FilterFieldList <> "" Then

            Dim FilterFieldNewStrArray As Array = FilterFieldList.Split(";")
            Dim FilterValueNewStrArray As Array = FilterValueList.Split(";")

            For i As Integer = 0 To FilterFieldNewStrArray.Length - 1

                ' Field names go into the SQL text unquoted, so only names made of letters,
                ' digits, "_" and "." and not starting with a digit or "." are used; other names
                ' are skipped.
                If Not Regex.IsMatch(FilterFieldNewStrArray(i).ToString, "^[A-Za-z_][A-Za-z0-9_.]*$") Then
                    Continue For
                End If

                If FilterFieldNewStrArray(i).ToString.Contains("DATE") Then

                    If FilterValueNewStrArray(i).ToString.Trim.Length > 0 Then
                        ' Single quotes in the value are doubled so the value stays inside its SQL
                        ' string literal.
                        whereclause = whereclause & " AND " & FilterFieldNewStrArray(i) & " = CAST('" & FilterValueNewStrArray(i).ToString.Replace("'", "''") & "' AS DATETIME)"
                    End If
                Else

                    If FilterValueNewStrArray(i).ToString.Trim.Length > 0 Then
                        whereclause = whereclause & " AND " & FilterFieldNewStrArray(i) & " LIKE '%" & FilterValueNewStrArray(i).ToString.Replace("'", "''") & "%'"
                    End If
                End If
            Next
        End If
        oDgDe = New Data_Grid_Data_Entry(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        ' This replaces the shared DataTable, so later page changes, deletes and row opens work on
        ' the filtered set.
        SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, TimePeriod, NodeNo, IncludeComplete, whereclause)
        RowCount = SharedValues.SharedDataSummary.Rows.Count
        ' With no matching rows, the method returns an empty XML part and pager, 0 total pages, 0
        ' for the last-page size and a row count of 0.
        If SharedValues.SharedDataSummary.Rows.Count > 0 Then

            If RowCount Mod pageSize > 0 Then

                Dim pageCountParts As Array
                Dim pageCount As New Double

                pageCount = RowCount / pageSize
                pageCountParts = pageCount.ToString.Split(".")

                totPage = pageCountParts(0) + 1
                lastPageSize = RowCount Mod pageSize
            Else
                totPage = RowCount / pageSize
                lastPageSize = pageSize
            End If
            xmlString = getTableXml(SharedValues.SharedDataSummary, 1, pageSize, FieldTypeList)
            pagelist = MakePageList(1, totPage)
        End If
        ' The parts are the XML, total pages, last-page size, pager HTML and row count, split by
        ' "[##]".
        Return xmlString & "[##]" & totPage & "[##]" & lastPageSize & "[##]" & pagelist & "[##]" & RowCount
    End Function
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDataSheetPanel(ByVal Table_No As Integer, ByVal RowNo As Integer) As String
        Dim NodeNo As Integer
        Dim TimePeriod As String
        Dim TabID As String
        oDgDe = New Data_Grid_Data_Entry(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        ' RowNo is used directly as a row index into the shared table, unlike the page-relative
        ' ids that Ajax_OnDelete receives.
        NodeNo = SharedValues.SharedDataSummary.Rows(RowNo)("NODE_NO")
        TimePeriod = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_TIMEPERIOD")
        TabID = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_ID")

        ' Parts here are split by "[#]", not the "[##]" used by the other Ajax methods.
        Return Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo
    End Function
    ' <summary>
    ' function to validate the column
    ' </summary>
    ' <param name="tabNo">Table number</param>
    ' <param name="ColumnName">name of the column</param>
    ' <param name="CtrlText">current cell value as a string</param>
    ' <returns>returns the string with the description of error in the cell value</returns>
    ' <remarks>This function is used to validate the column</remarks>
    <AjaxPro.AjaxMethod()> _
    Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String
        Dim mandatory As String = ""
        Dim maxCharLen As Integer
        Dim valid_Format As String
        Dim retStr As String

        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")


        ' The column's metadata row gives its mandatory flag, valid format and maximum length. A
        ' null length becomes Integer.MaxValue, so the length rule cannot fail for that column.
        oTable = New PseudoTables(Provider, connection)
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        dr.Read()
        mandatory = IIf(IsDBNull(dr("Column_Mandatory")) = True, "", dr("Column_Mandatory"))
        valid_Format = IIf(IsDBNull(dr("Valid_Format")) = True, "", dr("Valid_Format"))
        maxCharLen = IIf(IsDBNull(dr("Column_MaxLen")) = True, Integer.MaxValue, dr("Column_MaxLen"))
        dr.Dispose()

        ' Rules are checked in order (mandatory, then length, then format), and only the first
        ' failing rule is reported. An empty entry in a non-mandatory column with a format is
        ' still checked against that format.
        If CtrlText = "" And mandatory = "Y" Then
            retStr = "ERROR: Mandatory error !!!"

        ElseIf CtrlText.Length > maxCharLen Then
            retStr = " Entry exceeds maximum length of " & maxCharLen & "characters -entry truncated."

        ElseIf valid_Format <> "" Then
            If (Not valid_Format Is DBNull.Value) Then
                ' The ten listed date and time formats go to CheckDateAndTime; any other format
                ' string is read as a pattern by CheckTextFreeEntry.
                If Trim(valid_Format) = "MM/DD/YY" Or Trim(valid_Format) = "MM/DD/YYYY" _
                    Or Trim(valid_Format) = "DD/MM/YY" Or Trim(valid_Format) = "DD/MM/YYYY" Or Trim(valid_Format) = "HH:MM" _
                    Or Trim(valid_Format) = "HH:MM:SS" Or Trim(valid_Format) = "DD MMM YY" Or Trim(valid_Format) = "DD MMM YYYY" _
                    Or Trim(valid_Format) = "MM DDD YY" Or Trim(valid_Format) = "MM DDD YYYY" Then
                    If Me.CheckDateAndTime(CtrlText, valid_Format) = False Then

                        retStr = "Error: Entry does not match format  " & CtrlText & ", Where  " & valid_Format & "  is the format recorded in VALID_FORMAT "
                    Else
                        retStr = ""
                    End If
                Else
                    If Me.CheckTextFreeEntry(CtrlText, valid_Format) = False Then
                        retStr = "Error: Entry does not match format  " & CtrlText & ", Where  " & valid_Format & "  is the format recorded in VALID_FORMAT "
                    Else
                        retStr = ""
                    End If
                End If


            End If
        Else
            retStr = ""
        End If

        Return retStr
    End Function

    ''' <summary>
    ''' Turns a format string into a case-insensitive regex. "A" becomes a letter, "N" a digit, "-"
    ''' an optional hyphen, and "#" digits; text in double quotes becomes an optional literal group;
    ''' other characters add nothing. Example: "NNN-NNNN" matches both "123-4567" and "1234567".
    ''' With an empty format the pattern stays "^", which matches any text.
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean

        Dim CheckFormat As Boolean = False
        Dim strPattern As String
        Dim strsub As String
        Dim firstHash As Integer
        Dim lastHash As Integer
        Dim objRegx As Regex
        Dim j As Integer
        'Finding the index of the first and the last # in the format
        firstHash = format.IndexOf("#")
        lastHash = format.LastIndexOf("#")
        strPattern = "^"
        If format.Length > 0 Then
            For i As Integer = 0 To format.Length - 1
                Select Case format(i).ToString
                    Case "A" 'Alphabets
                        strPattern = strPattern & "[A-Z]"
                    Case "N" 'Numeric
                        strPattern = strPattern & "[0-9]"
                    Case "#" ' Decimal point
                        ' A format that starts with "#" adds a free decimal group for each "#".
                        ' Otherwise the whole span from the first "#" to the last becomes one
                        ' group of 0 to span-length digits.
                        If firstHash = 0 Then
                            strPattern = strPattern & "([0-9]*[.]?[0-9]*)"
                        Else
                            strPattern = strPattern & "[0-9]{0," & (lastHash - firstHash) + 1 & "}"
                            ' Skips to the last "#", and Next then moves one past it. Example:
                            ' "N##" has hashes at 1 and 2, so it yields ^[0-9][0-9]{0,2}$.
                            i = i + (lastHash - firstHash)
                        End If

                    Case "-"
                        strPattern = strPattern & "[-]{0,1}"
                    Case """" 'Custom characters. The characters included in the format within "" should appear in the text
                        strsub = "("
                        For j = i + 1 To format.Length - 1
                            If format(j).ToString = """" Then
                                Exit For
                            Else
                                strsub = strsub & format(j).ToString
                            End If
                        Next
                        strsub = strsub & ")?"
                        strPattern = strPattern & strsub
                        ' Leaves i on the closing quote so Next moves past it; with no closing
                        ' quote, j ends at the format length and the outer loop ends.
                        i = j
                End Select
            Next
            strPattern = strPattern & "$"
        End If


        objRegx = New Regex(strPattern, RegexOptions.IgnoreCase)

        CheckFormat = objRegx.IsMatch(txt)
        Return CheckFormat
    End Function

    ' <summary>
    ' function to check the format of the cell value
    ' </summary>
    ' <param name="txt">the cell value as a string</param>
    ' <param name="format">format as a string</param>
    ' <returns>returns true if the cell value matches the required format, else it returns false</returns>
    ' <remarks>This function is used to check whether the format of the cell value is in the required format or not</remarks>
    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean
        Dim CheckFormat As Boolean = False
        Select Case format.ToUpper
            Case "MM/DD/YY"
                Dim date1 As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/][0-9][0-9]$", RegexOptions.IgnoreCase)
                CheckFormat = date1.IsMatch(txt)

            Case "MM/DD/YYYY"
                Dim date2 As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/](19|20)[0-9][0-9]$")
                CheckFormat = date2.IsMatch(txt)

            Case "DD/MM/YY"
                Dim date3 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/][0-9][0-9]$")
                CheckFormat = date3.IsMatch(txt)

            Case "DD/MM/YYYY"
                Dim date4 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/](19|20)[0-9][0-9]$")
                CheckFormat = date4.IsMatch(txt)

            Case "HH:MM"
                Dim time1 As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                CheckFormat = time1.IsMatch(txt)

            Case "HH:MM:SS"
                Dim time2 As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                CheckFormat = time2.IsMatch(txt)

            Case "DD MMM YY"
                Dim DateTime1 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckFormat = DateTime1.IsMatch(txt)

            Case "DD MMM YYYY"
                Dim DateTime2 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckFormat = DateTime2.IsMatch(txt)

            Case "MM DDD YY"
                Dim DateTime3 As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckFormat = DateTime3.IsMatch(txt)

            Case "MM DDD YYYY"
                Dim DateTime4 As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckFormat = DateTime4.IsMatch(txt)

        End Select
        Return CheckFormat
    End Function
    ''' <summary>
    ''' Reloads the page with only TabNo, dropping any filter. It runs only when the client
    ''' ShowAll() attached in Page_Load returns true.
    ''' </summary>
    Protected Sub btnShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Response.Redirect("DataSummary.aspx?TabNo=" & Request.QueryString("TabNo"))
    End Sub
End Class
