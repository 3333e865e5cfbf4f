' Renders the metric values of one table and meta group, picked by the ID query string, as pie,
' bar, stacked bar or line charts or as an HTML grid inside MainDiv. Each chart's data is written
' as an XML file under Controls\XMLReport, and the page embeds a .swf chart whose dataURL points
' at that file. The first request draws the chart type stored with the group's column definitions
' through DrawMetrics. Postbacks from the two dropdowns redraw the same group with the chosen type
' or period, after summing result rows per node. The period helpers set the CurTP field as a side
' effect, so one of them must run before CurTP is read, and two hidden inputs carry the original
' chart type and whether a period was picked from one postback to the next.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports MM_Document
Imports MM_CommonFunctions
Imports MM_Matrix
Imports System.Text
Imports System.IO
Imports System.Globalization

''' <summary>
''' ASP.NET creates a new instance of this page for every request, so every field below is rebuilt
''' each time. Only the dropdowns and the hidden inputs carry state between postbacks.
''' </summary>
Public Class Graph_MMGraph
    Inherits System.Web.UI.Page

    Protected WithEvents lblTimePeriod As System.Web.UI.WebControls.Label
    Protected WithEvents ddTimePeriod As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblDisplayType As System.Web.UI.WebControls.Label
    Protected WithEvents ddDisplayType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents MainDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Holds 1 once the period dropdown has been changed. ddTimePeriod_SelectedIndexChanged sets
    ''' it, and ddDisplayType_SelectedIndexChanged reads it to choose ChangeTPList over
    ''' TimePeriodList. Because it is a form field, the value survives later postbacks.
    ''' </summary>
    Protected WithEvents hdnTPChanged As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds the chart code of the type named in the query string (1 stack bar, 2 pie, 3 bar, 4
    ''' line, 5 grid), set by Fill_DDDisplayType. The handlers use it when the display list is back
    ''' on '--Select--'. They also use it to decide whether the whole period list is queried: code 4
    ''' asks for every period.
    ''' </summary>
    Protected WithEvents hdnOriginalGraph As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Parsed from the signed-in identity's name and built into every XML file name, so that two
    ''' users viewing the same table write different files.
    ''' </summary>
    Dim UserID As Integer

    Dim Connection As String
    Dim Provider As String

    Dim oDocument As MM_Document.Document
    Dim oCommonFunction As MM_CommonFunctions.CommonFunctions
    Public CounterRow As Integer = 1
    Public TotalRow As Integer
    Public NodeNumber As String
    Protected UserType As String
    'Matrix Class object
    Dim obj_Matrix As MM_Matrix.Matrix
    ''' <summary>
    ''' Holds the current period as a quoted literal such as '03-N', or 'I'. TimePeriodList,
    ''' TP_DataGrid and ChangeTPList write it, and the drawing code reads it for queries, captions
    ''' and the grid highlight. It is Nothing until one of those three runs in the current request.
    ''' </summary>
    Dim CurTP As String
    ' for saving current node id ,selected from matricpage
    Dim NodeID As String
    ''' <summary>
    ''' Holds the period code for the table, returned by obj_Matrix.GetTimePeriod. The branches in
    ''' this class handle I, Y, Q, M and W.
    ''' </summary>
    Dim TPMMTableDef As String
    ''' <summary>
    ''' Holds the ID query string split on '_': index 0 is the display type name, index 1 the meta
    ''' group and index 2 the table number. Because fields do not persist, each handler splits the
    ''' query string again.
    ''' </summary>
    Dim arrGraphId As Array


#Region "Page_Load"

    ''' <summary>
    ''' Creates the three data objects on every request, because the dropdown handlers run after
    ''' Load and need obj_Matrix. The initial drawing and the filling of the dropdowns happen only
    ''' on the first, non-postback request, so the list items come back from view state afterwards.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CInt only succeeds when the identity name is numeric. Any other name throws here, and
        ' Page_Error then redirects.
        UserID = CInt(Page.User.Identity.Name)

        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")

        oDocument = New Document(Provider, Connection)
        oCommonFunction = New CommonFunctions(Provider, Connection)

        'For Matric Class
        obj_Matrix = New Matrix(Provider, Connection)

        If Not IsPostBack Then
            ' For example, ID=Pie_3_12 gives display name Pie, meta group 3 and table 12. An ID
            ' with fewer than three parts throws at index 2, and a missing ID throws on Split;
            ' either way Page_Error redirects.
            arrGraphId = Request.QueryString("ID").Split("_")
            TPMMTableDef = obj_Matrix.GetTimePeriod(arrGraphId(2))
            ' DrawMetrics takes the table number first and the meta group second, the reverse of
            ' their order in the ID. Both parts are converted from strings, so each must be
            ' numeric.
            DrawMetrics(arrGraphId(2), arrGraphId(1))
            ' The display list is built from the name in the query string, while DrawMetrics picks
            ' its chart from the code in the column definitions. The two are independent of each
            ' other.
            Fill_DDDisplayType(arrGraphId(0))
            ' Uses the period code fetched above, so the dropdown offers periods of the same kind
            ' the table is stored in.
            Fill_DDTimePeriod(TPMMTableDef)
        End If
    End Sub

#End Region

#Region "Draw Metrics"

    'make the metric grids
    Private Sub DrawMetrics(ByVal tabNo As Integer, ByVal MetaGroup As Integer)

        ' DrawMetrics builds the first-visit view. The chart code comes from the column
        ' definitions, the period range from TimePeriodList (or TP_DataGrid for the grid), and the
        ' whole result is assigned to MainDiv as one HTML string.
        Dim columnList As String
        Dim DbRow As Integer
        Dim valueColumnDefs As System.Data.DataRow()
        Dim dataRowColumn As System.Data.DataRow()
        Dim cntRowIdx As Integer
        Dim intGraphType As Integer

        Dim TPList As String

        Dim arrTPList As ArrayList = New ArrayList
        Dim arrTP As Array

        Dim filetoCreate As String

        Dim rowloop As Integer
        Dim dt As System.Data.DataTable
        ' Counter is part of every file name. It advances only at the end of the line branch, and
        ' the loop leaves after the first matching group, so it is 0 in every name built in one
        ' call.
        Dim Counter As Integer = 0

        Dim dtMMColDef As DataTable
        Dim dtTblListMetaGroup As New DataTable
        Dim strIDList As String
        Dim NodeList As String
        Dim GraphReport As StringBuilder
        Dim strPath As String

        Dim containerId As String

        Dim CaptionDesc As String

        Dim strHTML As StringBuilder = New StringBuilder
        Dim totsub As Double
        ' Counts the charts in the current HTML table row. At 0 a chart opens a new <tr>, and at 1
        ' it opens a second cell. After the second chart the row closes and the count drops back
        ' to 0, which lays the charts out two per row.
        Dim rowcount As Integer

        ' The column definitions, the group list and the node ID list are read from SharedValues.
        ' Those members must already hold tables and the ID list before this page is requested, or
        ' the first use of Rows or Select throws.
        dtMMColDef = SharedValues.ShMMColumnDefData
        dtTblListMetaGroup = SharedValues.ShTblListGroupByMeta
        strIDList = SharedValues.ShIDList
        NodeList = ""
        TPList = ""
        containerId = ""
        CaptionDesc = ""
        columnList = ""
        DbRow = 0
        GraphReport = New StringBuilder

        'Image Container Div start
        strHTML.Append("<table >")
        ' Looks for the group row whose item 0 equals the table number and whose item 1 equals the
        ' meta group. The comparisons convert the row values to numbers. Exit For at the end of
        ' the match means only the first matching row is drawn.
        For rowloop = 0 To dtTblListMetaGroup.Rows.Count - 1
            If tabNo = dtTblListMetaGroup.Rows(rowloop).Item(0) And MetaGroup = dtTblListMetaGroup.Rows(rowloop).Item(1) Then
                ' The group's VALUE column definitions, the only ones queried, are returned here. In
                ' these rows Item(1) is the column name, Item(2) its description and Item(4) the
                ' display code.
                valueColumnDefs = dtMMColDef.Select("tableno='" & tabNo & "' and meta_group='" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                ' Joins the matching column names with commas, keeping only names that start with
                ' VALUE. For example, definition rows VALUE1 and VALUE2 give 'VALUE1,VALUE2'.
                ' Names shorter than five characters are skipped before Substring can throw.
                For cntRowIdx = 0 To valueColumnDefs.Length - 1
                    ' The display code always comes from the group's first VALUE definition row,
                    ' whichever row the loop is on.
                    intGraphType = CInt(valueColumnDefs(0).Item(4))

                    If valueColumnDefs(cntRowIdx).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(cntRowIdx).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            If columnList = "" Then
                                columnList = valueColumnDefs(cntRowIdx).Item(1).ToString()
                            Else

                                columnList = columnList & "," & valueColumnDefs(cntRowIdx).Item(1).ToString()


                            End If
                        End If
                    End If


                Next cntRowIdx

                ' With no VALUE columns nothing is drawn, and MainDiv receives only the empty
                ' table and the Cancel button.
                If columnList <> "" Then
                    ' First fetches the table's period code, then TimePeriodList turns it into the
                    ' charts' list of quoted periods and sets CurTP. The pie and bar branches
                    ' query CurTP alone; only the line branch uses the whole list.
                    TPList = obj_Matrix.GetTimePeriod(tabNo)

                    TPList = TimePeriodList(TPList)

                    ' Dispatches on the chart codes 2 for pie, 3 for bar, 1 for stack bar, 5 for
                    ' grid and 4 for line. Any other code draws nothing for the group.
                    If intGraphType = 2 Then
                        ' Column 0 of the result is NODE_NO and columns 1 onward follow the columnList
                        ' order. Below, definition row colloop is paired with result column
                        ' colloop + 1, so both orders must agree.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)
                        GraphReport = New StringBuilder
                        ' Draws one pie per result row, each showing how that row splits across
                        ' the VALUE columns. GraphReport is reset for every pie, so each file
                        ' holds exactly one <graph>.
                        For pieRow As Integer = 0 To dt.Rows.Count - 1

                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            GraphReport = New StringBuilder
                            ' The caption is the node description, a hyphen, then CurTP as stored,
                            ' quotes included. For the 'I' period nothing follows the hyphen.
                            ' NodeDesc receives column 0, NODE_NO, converted with CInt.
                            GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(dt.Rows(pieRow)(0))) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ showNames=""1"">")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                ' Each slice is named by its column's description (item 2 of the
                                ' definition row) and coloured by its 1-based position through
                                ' FindColor, so the first column is always colour 1.
                                GraphReport.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & dt.Rows(pieRow)(colloop + 1) & """ color=""" & FindColor(colloop + 1) & """ />")
                            Next colloop

                            GraphReport.Append("</graph>")

                            ' The disk path and the relative URL must name the same file: the page
                            ' requests it one folder up, under Controls/XMLReport. The name parts
                            ' are joined without separators; for example, Counter 0, pieRow 1,
                            ' user 23 and table 4 give PieChart01234.xml.
                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\PieChart" & Counter.ToString() & pieRow.ToString() & UserID & tabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/PieChart" & Counter.ToString() & pieRow.ToString() & UserID & tabNo & ".xml"

                            ' The container id joins Pie, the meta group, the table, the row index
                            ' and the row count. For example, the first of five pies for group 3
                            ' of table 12 is Pie_3_12_0_5.
                            containerId = "Pie_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & tabNo & "_" & pieRow & "_" & dt.Rows.Count

                            ' A file left from an earlier request is deleted, and WriteAllText
                            ' then writes the new XML. The file must be on disk before the browser
                            ' loads the .swf, which reads it through dataURL.
                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)


                            End If
                            ' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)


                            ' The .swf gets its data location from FlashVars as
                            ' dataURL=filetoCreate. The div and the embed are both sized 400 by
                            ' 260 for pies.
                            strHTML.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ >" & _
                                            "<EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=high bgcolor=#FFFFFF  width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" " & _
                                              "TYPE=""application/x-shockwave-flash""></EMBED></div>")


                            ' For example, with three pies the first opens <tr><td>, closes with
                            ' </td> and leaves rowcount at 1. The second opens <td>, closes with
                            ' </td></tr> and resets rowcount to 0. The third opens a new row.
                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If
                        Next pieRow

                    ElseIf intGraphType = 3 Or intGraphType = 1 Then
                        ' barchart; code 1, the stack bar, draws the same data with the columns stacked

                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)


                        ' An empty result draws no bar chart and leaves rowcount where it was.
                        If dt.Rows.Count > 0 Then

                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            GraphReport = New StringBuilder

                            ' The bar caption is CurTP as stored, quotes included, or empty for
                            ' the 'I' period.
                            GraphReport.Append("<graph caption=""" & IIf(CurTP = "'I'", "", CurTP) & """>")

                            GraphReport.Append("<categories>")

                            ' Categories are the nodes, one per result row in dt order. Each VALUE
                            ' column below becomes a dataset with one value per row, so values
                            ' line up with categories by position.
                            For catloop As Integer = 0 To dt.Rows.Count - 1
                                GraphReport.Append("<category name=""" & obj_Matrix.NodeDesc(CInt(dt.Rows(catloop)(0))) & """ hoverText=""0"" />")
                            Next catloop
                            GraphReport.Append("</categories>")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """>")


                                'Chart Value
                                For intRow As Integer = 0 To dt.Rows.Count - 1
                                    GraphReport.Append("<set value=""" & dt.Rows(intRow)(colloop + 1) & """/>")


                                Next

                                GraphReport.Append("</dataset>")

                            Next colloop


                            GraphReport.Append("</graph>")

                            ' The name has no row part because a group gets at most one bar chart:
                            ' Counter, user and table only.
                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\BarChart" & Counter.ToString() & UserID & tabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/BarChart" & Counter.ToString() & UserID & tabNo & ".xml"
                            containerId = "Bar_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & tabNo


                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)
                            End If
                            '' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)

                            ' IIf picks stackbar-chart.swf for code 1 and bar-chart.swf for code
                            ' 3. Both read the same categories and datasets.
                            strHTML.Append("<div width=""450px"" height=""400px"" id=""" & containerId & """ >" & _
                                             "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                              " quality=high bgcolor=#FFFFFF  menu=""false"" wmode=""transparent"" width=""450px"" height=""400px"" " & _
                                              "NAME=""FusionCharts"" ALIGN="""" " & _
                                              "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If


                        End If

                    ElseIf intGraphType = 5 Then
                        ' The grid fetches the period code again and uses the five-period window
                        ' from TP_DataGrid. That call also overwrites the CurTP set by
                        ' TimePeriodList just above.
                        TPList = obj_Matrix.GetTimePeriod(tabNo)
                        TPList = TP_DataGrid(TPList)
                        Dim timeperiod As Array
                        ' Split keeps the quotes, so elements look like '03-N'. That is the form
                        ' FindMatricData receives below and the form the highlight test compares
                        ' with CurTP.
                        timeperiod = TPList.Split(",")

                        containerId = "Grid_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & tabNo

                        If rowcount = 1 Then
                            strHTML.Append("<td align=""left"">")
                        ElseIf rowcount = 0 Then
                            strHTML.Append("<tr><td align=""left"">")
                        End If
                        ' One scrolling div holds a single row of side-by-side tables, one for
                        ' each period that returned data.
                        strHTML.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;overflow:auto""><table ><tr><td>")
                        strHTML.Append("<table width='100%'><tr>")
                        ' Runs one query per period, passing the quoted element as the period
                        ' list. A period with no rows adds no table.
                        For intloop As Integer = 0 To timeperiod.Length - 1
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CStr(timeperiod(intloop)))
                            If dt.Rows.Count > 0 Then
                                strHTML.Append("<td><table width='100%'>")
                                ' The period heading spans the value columns, with its quotes
                                ' stripped for display. For the 'I' period the heading row is left
                                ' out.
                                If CurTP <> "'I'" Then
                                    strHTML.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & timeperiod(intloop).Replace("'", "") & "</td></tr>")
                                End If

                                strHTML.Append("<tr>")

                                strHTML.Append("<td class='TDBorder'>&nbsp;</td>")

                                For colloop As Integer = 0 To valueColumnDefs.Length - 1

                                    dataRowColumn = dtMMColDef.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                    strHTML.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                                Next colloop
                                strHTML.Append("</tr>")

                                For intRow As Integer = 0 To dt.Rows.Count - 1
                                    strHTML.Append("<tr>")
                                    ' Every row carries its node description.
                                    strHTML.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(CInt(dt.Rows(intRow)(0))) & "</td>")
                                    For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                        ' Cells of the current period get the TDYelloShadow class.
                                        ' Both sides carry quotes, so '03-N' matches '03-N'. For
                                        ' the 'I' period no cell is highlighted.
                                        If CurTP = timeperiod(intloop) And CurTP <> "'I'" Then


                                            strHTML.Append("<td class='TDYelloShadow'>" & dt.Rows(intRow)(colloop + 1) & "</td>")
                                        Else

                                            strHTML.Append("<td class='TDBorder'>" & dt.Rows(intRow)(colloop + 1) & "</td>")
                                        End If
                                    Next colloop
                                    strHTML.Append("</tr>")
                                Next

                                strHTML.Append("<tr>")

                                strHTML.Append("<td class='TDNoBorder'></td>")

                                ' The totals row sums each column's non-null values over the
                                ' period's rows as a Double. For example, values 2, DBNull and 5
                                ' give 7, and a column that is all DBNull shows 0.
                                totsub = 0

                                For TotalLoop As Integer = 0 To valueColumnDefs.Length - 1
                                    For InternalLoop As Integer = 0 To dt.Rows.Count - 1
                                        If (Not IsDBNull(dt.Rows(InternalLoop)(TotalLoop + 1))) Then
                                            totsub = totsub + dt.Rows(InternalLoop)(TotalLoop + 1)
                                        End If

                                    Next
                                    strHTML.Append("<td class='TDShadowBorder'>" & totsub & "</td>")
                                    totsub = 0
                                Next

                                strHTML.Append("</tr>")
                                strHTML.Append("</table></td>")
                            End If
                        Next
                        strHTML.Append("</tr></table>")

                        strHTML.Append("</td></tr></table ></div>")
                        ' The whole grid counts as one chart in the two-per-row layout, however
                        ' many period tables it holds.
                        rowcount = rowcount + 1
                        If rowcount = 1 Then
                            strHTML.Append("</td>")
                        ElseIf rowcount = 2 Then
                            strHTML.Append("</td></tr>")
                            rowcount = 0
                        End If

                    ElseIf intGraphType = 4 Then

                        ' Queries the whole TimePeriodList range, so the result can hold several
                        ' rows per node, one for each period with data.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, TPList)

                        If dt.Rows.Count > 0 Then
                            Dim nodeNumbers As ArrayList = New ArrayList
                            ' nodeNumbers keeps the distinct NODE_NO values in the order they
                            ' first appear, and one line chart is drawn per node.
                            For grprow As Integer = 0 To dt.Rows.Count - 1
                                If Not nodeNumbers.Contains(dt.Rows(grprow)(0)) Then
                                    nodeNumbers.Add(dt.Rows(grprow)(0))

                                End If

                            Next grprow
                            For grouploop As Integer = 0 To nodeNumbers.Count - 1
                                Dim nodeRows As DataRow()
                                ' dt.Select needs a column named NODE_NO. The number goes into the
                                ' filter unquoted, so it is compared as a number.
                                nodeRows = dt.Select("NODE_NO=" & nodeNumbers(grouploop))

                                GraphReport = New StringBuilder
                                GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(nodeRows(0)(0))) & """>")
                                GraphReport.Append("<categories>")
                                ' TPList loses its quotes here and keeps that form for later
                                ' nodes. Replace on an already stripped list changes nothing, so
                                ' every node gets the same categories.
                                TPList = TPList.Replace("'", "")
                                arrTP = TPList.Split(",")
                                ' The categories are every period in the list, for example 14
                                ' months for code M. For the 'I' period there is a single blank
                                ' category.
                                If CurTP <> "'I'" Then


                                    For catloop As Integer = 0 To arrTP.Length - 1
                                        GraphReport.Append("<category name=""" & arrTP(catloop) & """ hoverText=""1"" />")
                                    Next catloop
                                    GraphReport.Append("</categories>")

                                Else

                                    GraphReport.Append("<category name=""" & "" & """ hoverText=""1"" /></categories>")
                                End If


                                For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                    'get description value according to tabno and meta group.
                                    dataRowColumn = dtMMColDef.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                    GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")


                                    'Chart Value
                                    For intRow As Integer = 0 To nodeRows.Length - 1
                                        ' Adds one point per row of this node, in the order Select
                                        ' returns them. Points are placed on the categories by
                                        ' position.
                                        GraphReport.Append("<set value=""" & nodeRows(intRow)(colloop + 1) & """/>")


                                    Next


                                    GraphReport.Append("</dataset>")
                                Next colloop
                                GraphReport.Append("</graph>")


                                ' grouploop makes each node's file distinct: LineChart, Counter,
                                ' user, table and node index, joined without separators.
                                strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\LineChart" & Counter.ToString() & UserID & tabNo & grouploop & ".xml"
                                filetoCreate = "../Controls/XMLReport/LineChart" & Counter.ToString() & UserID & tabNo & grouploop & ".xml"

                                ' The container id ends with the node index and the node count,
                                ' for example Line_3_12_0_4 for the first of four nodes.
                                containerId = "Line_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & tabNo & "_" & grouploop & "_" & nodeNumbers.Count


                                If File.Exists(strPath) = True Then
                                    File.Delete(strPath)


                                End If
                                ' Create the file  and save  it 
                                File.WriteAllText(strPath, GraphReport.ToString)


                                If rowcount = 1 Then
                                    strHTML.Append("<td align=""left"">")
                                ElseIf rowcount = 0 Then
                                    strHTML.Append("<tr><td align=""left"">")
                                End If

                                ' Line charts are 450 by 450 and read their XML through dataURL
                                ' like the other charts.
                                strHTML.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ >" & _
                                           "<EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " & _
                                            "NAME=""line-chart"" ALIGN="""" " & _
                                            "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")
                            Next grouploop
                        End If
                        ' Reached after the line branch only; Exit For follows, so no later file
                        ' in this call sees the new value.
                        Counter = Counter + 1
                    End If
                End If
                ' Both lists are cleared before Exit For. Only the first matching meta-group row
                ' is ever drawn.
                columnList = ""
                TPList = ""
                Exit For


            End If

        Next rowloop
        strHTML.Append("</table>")
        ' The Cancel button sends the browser to ../home.aspx through script on its click.
        strHTML.Append("<br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel' onclick='javascript:location.href(""../home.aspx"")' /></td></tr></table><br>")
        ' All the markup replaces MainDiv's content in one assignment. If anything above throws,
        ' Page_Error redirects before this line runs, so no partial HTML is assigned.
        MainDiv.InnerHtml = strHTML.ToString()

    End Sub
#End Region

#Region "Function Fill_DDDisplayType"
    ''' <summary>
    ''' Offers the four chart types other than the one named in the query string, each with its
    ''' chart code as value, and stores that code in hdnOriginalGraph. 'Stacked' maps to code 1. Any
    ''' other name leaves only '--Select--' and does not touch the hidden value.
    ''' </summary>
    Private Sub Fill_DDDisplayType(ByVal DisplayType As String)

        Select Case DisplayType
            Case "Stacked"
                ddDisplayType.Items.Insert(0, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 1
            Case "Pie"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 2
            Case "Bar"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 3
            Case "Line"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 4
            Case "Grid"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Line Chart", "4"))
                hdnOriginalGraph.Value = 5
        End Select

        ' '--Select--' is inserted at index 0 after the others, pushing them down by one. Its
        ' empty value is what makes the handlers fall back to hdnOriginalGraph.
        ddDisplayType.Items.Insert(0, New ListItem("--Select--", ""))

    End Sub
#End Region
#Region "Function Get Time Period"
    Private Function GetTimePeriod(ByVal strTimePeriod As String) As String
        ' This starting value is overwritten in the W branch and is not read by any other branch.
        Dim currentWeek As Integer = Math.Truncate(DateTime.Now.DayOfYear / 7)
        Dim Q As Integer
        Dim wholeWeeks As Integer
        If strTimePeriod = "I" Then
        ElseIf strTimePeriod = "Y" Then
            strTimePeriod = DateTime.Now.Year
        ElseIf strTimePeriod = "M" Then
            ' Months below 10 get a leading zero, so month 3 becomes '03-' plus the year, matching
            ' the text Fill_DDTimePeriod adds.
            If (DateTime.Now.Month < 10) Then
                strTimePeriod = "0" & CStr(DateTime.Now.Month) & "-" & CStr(DateTime.Now.Year)
            Else
                strTimePeriod = CStr(DateTime.Now.Month) & "-" & CStr(DateTime.Now.Year)
            End If
        ElseIf strTimePeriod = "Q" Then
            Q = DateTime.Now.Month()
            If Q > 0 And Q <= 3 Then
                strTimePeriod = "Q1-" & CStr(DateTime.Now.Year)
            ElseIf Q > 3 And Q <= 6 Then
                strTimePeriod = "Q2-" & CStr(DateTime.Now.Year)
            ElseIf Q > 6 And Q <= 9 Then
                strTimePeriod = "Q3-" & CStr(DateTime.Now.Year)
            ElseIf Q > 9 And Q <= 12 Then
                strTimePeriod = "Q4-" & CStr(DateTime.Now.Year)
            End If
        ElseIf strTimePeriod = "W" Then
            ' The week is the day of the year divided by 7, rounded up. Day 14 gives exactly 2, so
            ' week 2; day 15 gives 2.14, which is above 2, so week 3. This counting does not use
            ' the en-US calendar week that TimePeriodList and TP_DataGrid put into CurTP.
            wholeWeeks = Math.Truncate(DateTime.Now.DayOfYear / 7)
            currentWeek = IIf((DateTime.Now.DayOfYear / 7) > wholeWeeks, wholeWeeks + 1, wholeWeeks)
            If currentWeek < 10 Then
                strTimePeriod = "0" & CStr(currentWeek) & "-" & DateTime.Now.Year
            Else
                strTimePeriod = CStr(currentWeek) & "-" & DateTime.Now.Year
            End If
        End If
        Return strTimePeriod
    End Function
#End Region
#Region "Fill Time period"


    Private Sub Fill_DDTimePeriod(ByVal TPMMTableDef As String)
        If TPMMTableDef = "I" Then
            ddTimePeriod.Visible = False
            lblTimePeriod.Visible = False
        Else
            If TPMMTableDef = "Y" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                Dim currYear As Integer
                currYear = System.DateTime.Now.Year
                ' Lists 13 years, from ten years back to two years ahead, for example N-10 to N+2.
                ' Items.Add converts each number to text.
                For Index As Integer = 0 To 12
                    ddTimePeriod.Items.Add(currYear - 10 + Index)
                Next
                ddTimePeriod.SelectedValue = CStr(currYear)

            ElseIf TPMMTableDef = "Q" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                Dim currYear As Integer
                currYear = System.DateTime.Now.Year
                ' Lists only the four quarters of the current year, as Q1-N to Q4-N.
                For inti As Integer = 1 To 4
                    ddTimePeriod.Items.Add("Q" & inti & "-" & currYear)
                Next
            ElseIf TPMMTableDef = "M" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                Dim currYear As Integer
                currYear = System.DateTime.Now.Year
                ' Lists the twelve months of the current year as '01-N' to '12-N', the same
                ' padding GetTimePeriod uses.
                For inti As Integer = 1 To 12
                    If inti < 10 Then
                        ddTimePeriod.Items.Add("0" & inti & "-" & currYear)
                    Else
                        ddTimePeriod.Items.Add(inti & "-" & currYear)
                    End If
                Next
            ElseIf TPMMTableDef = "W" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                Dim currYear As Integer
                currYear = System.DateTime.Now.Year
                ' Weeks 01 to 53 of the current year are listed: GetTimePeriod gives week 53 on
                ' days 365 and 366.
                For inti As Integer = 1 To 53
                    If inti < 10 Then
                        ddTimePeriod.Items.Add("0" & inti & "-" & currYear)
                    Else
                        ddTimePeriod.Items.Add(inti & "-" & currYear)
                    End If
                Next

            End If
        End If
        If TPMMTableDef <> "I" Then
            ' FindByText returns Nothing when no item has the exact text GetTimePeriod builds, and
            ' setting Selected on Nothing throws. For a code outside the five handled ones the
            ' list is empty and this line fails.
            ddTimePeriod.Items.FindByText(GetTimePeriod(TPMMTableDef)).Selected = True
        End If
    End Sub
#End Region
#Region "Function TP Grid "
    Private Function TP_DataGrid(ByVal TPList As String) As String
        Dim currentTimeperiod As Integer
        Dim arrMonthList As String = ""
        Dim currYear As Integer
        Dim Week As Integer
        Dim cal As Globalization.Calendar
        Dim usCulture As Globalization.CultureInfo

        Dim weekRule As Globalization.CalendarWeekRule
        Dim fdow As DayOfWeek
        Dim GridMonth As DateTime
        Dim GridWeek, GridYear As Integer


        currYear = DateTime.Now.Year()
        Dim lopeCounter As Integer
        If TPList = "Y" Then
            CurTP = "'" & CStr(currYear) & "'"
            ' For example, in year N the list is 'N-2','N-1','N','N+1','N+2', and CurTP is 'N'.
            arrMonthList = "'" & CStr(currYear - 2) & "','" & CStr(currYear - 1) & "','" & CStr(currYear) & "','" & CStr(currYear + 1) & "','" & CStr(currYear + 2) & "'"

        ElseIf TPList = "Q" Then
            currentTimeperiod = DateTime.Now.Month()
            If currentTimeperiod >= 1 And currentTimeperiod <= 3 Then
                CurTP = "'Q1-" & CStr(currYear) & "'"
                ' For example, in month 2 of year N the list is Q3 and Q4 of N-1, then Q1, Q2 and
                ' Q3 of N, and CurTP is 'Q1-N'.
                arrMonthList = "'Q3-" & CStr(currYear - 1) & "','Q4-" & CStr(currYear - 1) & "','Q1-" & CStr(currYear) & "','Q2-" & CStr(currYear) & "','Q3-" & CStr(currYear) & "'"
            ElseIf currentTimeperiod >= 4 And currentTimeperiod <= 6 Then
                CurTP = "'Q2-" & CStr(currYear) & "'"
                arrMonthList = "'Q4-" & CStr(currYear - 1) & "','Q1-" & CStr(currYear) & "','Q2-" & CStr(currYear) & "','Q3-" & CStr(currYear) & "','Q4-" & CStr(currYear) & "'"

            ElseIf currentTimeperiod >= 7 And currentTimeperiod <= 9 Then
                CurTP = "'Q3-" & CStr(currYear) & "'"
                arrMonthList = "'Q1-" & CStr(currYear) & "','Q2-" & CStr(currYear) & "','Q3-" & CStr(currYear) & "','Q4-" & CStr(currYear) & "','Q1-" & CStr(currYear + 1) & "'"
            ElseIf currentTimeperiod >= 10 And currentTimeperiod <= 12 Then
                CurTP = "'Q4-" & CStr(currYear) & "'"
                arrMonthList = "'Q2-" & CStr(currYear) & "','Q3-" & CStr(currYear) & "','Q4-" & CStr(currYear) & "','Q1-" & CStr(currYear + 1) & "','Q2-" & CStr(currYear + 1) & "'"
            End If

        ElseIf TPList = "M" Then
            currentTimeperiod = DateTime.Now.Month()
            If currentTimeperiod < 10 Then
                CurTP = "'0" & CStr(currentTimeperiod) & "-" & currYear & "'"
            Else
                CurTP = "'" & CStr(currentTimeperiod) & "-" & currYear & "'"
            End If

            ' AddMonths handles the year change. In month 1 of year N the list is
            ' '11-(N-1)','12-(N-1)','01-N','02-N','03-N'.
            For lopeCounter = -2 To 2
                ' The month lopeCounter months away, in the year before or after when it
                ' rolls over.
                GridMonth = DateTime.Now.AddMonths(lopeCounter)
                If arrMonthList = "" Then
                    If GridMonth.Month < 10 Then
                        arrMonthList = "'0" & CStr(GridMonth.Month) & "-" & GridMonth.Year & "'"
                    Else
                        arrMonthList = "'" & CStr(GridMonth.Month) & "-" & GridMonth.Year & "'"
                    End If
                Else
                    If GridMonth.Month < 10 Then
                        arrMonthList = arrMonthList & ",'0" & CStr(GridMonth.Month) & "-" & GridMonth.Year & "'"
                    Else
                        arrMonthList = arrMonthList & ",'" & CStr(GridMonth.Month) & "-" & GridMonth.Year & "'"
                    End If
                End If
            Next

        ElseIf TPList = "W" Then
            ' The week number comes from the en-US culture's calendar, week rule and first day of
            ' week, so it does not depend on the server's own culture.
            usCulture = New Globalization.CultureInfo("en-US")
            cal = usCulture.Calendar
            weekRule = usCulture.DateTimeFormat.CalendarWeekRule
            fdow = usCulture.DateTimeFormat.FirstDayOfWeek
            Week = cal.GetWeekOfYear(DateTime.Now, weekRule, fdow)
            If Week < 10 Then
                CurTP = "'0" & CStr(Week) & "-" & currYear & "'"
            Else
                CurTP = "'" & CStr(Week) & "-" & currYear & "'"
            End If
            For lopeCounter = -2 To 2
                ' Weeks run 01 to 52: before week 01 comes week 52 of the year before, after
                ' week 52 week 01 of the year after.
                GridWeek = Week + lopeCounter
                GridYear = currYear + IIf(GridWeek > 52, 1, IIf(GridWeek < 1, -1, 0))
                ' Folds out-of-range weeks back into 1 to 52. Week 53 gives (53+51) Mod 52 + 1 = 1
                ' and week 54 gives 2; week 0 gives 52 and week -1 gives 51. GridYear moves with
                ' them one line earlier.
                GridWeek = (GridWeek + 51) Mod 52 + 1
                If arrMonthList = "" Then
                    If GridWeek < 10 Then
                        arrMonthList = "'0" & CStr(GridWeek) & "-" & GridYear & "'"
                    Else
                        arrMonthList = "'" & CStr(GridWeek) & "-" & GridYear & "'"
                    End If
                Else
                    If GridWeek < 10 Then
                        arrMonthList = arrMonthList & ",'0" & CStr(GridWeek) & "-" & GridYear & "'"
                    Else
                        arrMonthList = arrMonthList & ",'" & CStr(GridWeek) & "-" & GridYear & "'"
                    End If
                End If
            Next

        ElseIf TPList = "I" Then
            arrMonthList = "'I'"
            CurTP = "'I'"
        End If
        Return arrMonthList
    End Function
#End Region
#Region "Time Period List"
    ''' <summary>
    ''' Builds the wider period list the charts use, mainly as line chart categories, and sets CurTP
    ''' the same way TP_DataGrid does. Its ranges are fixed around the calendar year rather than
    ''' centred on today. Any code outside the five returns an empty string.
    ''' </summary>
    Private Function TimePeriodList(ByVal TPList As String) As String
        Dim currentTimeperiod As Integer
        Dim arrMonthList As String = ""
        Dim currYear As Integer
        Dim Week As Integer
        Dim cal As Globalization.Calendar
        Dim usCulture As Globalization.CultureInfo

        Dim weekRule As Globalization.CalendarWeekRule
        Dim fdow As DayOfWeek

        currYear = DateTime.Now.Year()
        Dim lopeCounter As Integer
        If TPList = "Y" Then
            CurTP = "'" & CStr(currYear) & "'"
            ' For Y the list is five years, N-3 to N+1.
            arrMonthList = "'" & CStr(currYear - 3) & "','" & CStr(currYear - 2) & "','" & CStr(currYear - 1) & "','" & CStr(currYear) & "','" & CStr(currYear + 1) & "'"

        ElseIf TPList = "Q" Then
            currentTimeperiod = DateTime.Now.Month()
            If currentTimeperiod >= 1 And currentTimeperiod <= 3 Then
                CurTP = "'Q1-" & CStr(currYear) & "'"
            ElseIf currentTimeperiod >= 4 And currentTimeperiod <= 6 Then
                CurTP = "'Q2-" & CStr(currYear) & "'"

            ElseIf currentTimeperiod >= 7 And currentTimeperiod <= 9 Then
                CurTP = "'Q3-" & CStr(currYear) & "'"
            ElseIf currentTimeperiod >= 10 And currentTimeperiod <= 12 Then
                CurTP = "'Q4-" & CStr(currYear) & "'"
            End If
            ' For Q the list is six quarters, Q4 of last year through Q1 of next year, whatever
            ' the current month.
            arrMonthList = "'Q4-" & CStr(currYear - 1) & "','Q1-" & CStr(currYear) & "','Q2-" & CStr(currYear) & "','Q3-" & CStr(currYear) & "','Q4-" & CStr(currYear) & "','Q1-" & CStr(currYear + 1) & "'"

        ElseIf TPList = "M" Then
            currentTimeperiod = DateTime.Now.Month()
            If currentTimeperiod < 10 Then
                CurTP = "'0" & CStr(currentTimeperiod) & "-" & currYear & "'"
            Else
                CurTP = "'" & CStr(currentTimeperiod) & "-" & currYear & "'"
            End If
            ' For M the list is 14 months, December of last year through January of next year,
            ' each padded to two digits.
            arrMonthList = "'12-" & CStr(currYear - 1) & "','01-" & CStr(currYear) & "','02-" & CStr(currYear) & "','03-" & CStr(currYear) & "','04-" & CStr(currYear) & "','05-" & CStr(currYear) & "','06-" & CStr(currYear) & "','07-" & CStr(currYear) & "','08-" & CStr(currYear) & "','09-" & CStr(currYear) & "','10-" & CStr(currYear) & "','11-" & CStr(currYear) & "','12-" & CStr(currYear) & "','01-" & CStr(currYear + 1) & "'"


        ElseIf TPList = "W" Then

            usCulture = New Globalization.CultureInfo("en-US")
            cal = usCulture.Calendar
            weekRule = usCulture.DateTimeFormat.CalendarWeekRule
            fdow = usCulture.DateTimeFormat.FirstDayOfWeek
            Week = cal.GetWeekOfYear(DateTime.Now, weekRule, fdow)
            If Week < 10 Then
                CurTP = "'0" & CStr(Week) & "-" & currYear & "'"
            Else
                CurTP = "'" & CStr(Week) & "-" & currYear & "'"
            End If

            ' For W the list has 54 entries: '52-(N-1)', weeks 01 to 52 of year N, then
            ' '01-(N+1)'. CurTP still comes from the calendar week above.
            For lopeCounter = 0 To 53
                If lopeCounter = 0 Then
                    arrMonthList = "'52-" & CStr(currYear - 1) & "'"
                ElseIf lopeCounter > 0 And lopeCounter < 10 Then
                    arrMonthList = arrMonthList & ",'0" & CStr(lopeCounter) & "-" & CStr(currYear) & "'"
                ElseIf lopeCounter >= 10 And lopeCounter <= 52 Then
                    arrMonthList = arrMonthList & ",'" & CStr(lopeCounter) & "-" & CStr(currYear) & "'"
                ElseIf lopeCounter = 53 Then
                    arrMonthList = arrMonthList & ",'01-" & CStr(currYear + 1) & "'"
                End If
            Next


        ElseIf TPList = "I" Then
            arrMonthList = "'I'"
            CurTP = "'I'"
        End If
        Return arrMonthList
    End Function
#End Region

    ''' <summary>
    ''' Turns the text picked in the period dropdown into the query list and sets CurTP from it. Y
    ''' always gives that single year. For Q, M and W a four-character text is treated as a year and
    ''' expanded to that year's periods; any other text gives one quoted period. The Q, M and W
    ''' items added by Fill_DDTimePeriod are longer than four characters, so from the dropdown they
    ''' take the single-period branch; picking 03-N gives the list '03-N'.
    ''' </summary>
    Private Function ChangeTPList(ByVal TPList As String, ByVal ChangeTP As String) As String
        Dim arrMonthList As String = ""
        Dim currYear As Integer

        currYear = DateTime.Now.Year()
        Dim lopeCounter As Integer
        If TPList = "Y" Then
            CurTP = "'" & ChangeTP & "'"
            arrMonthList = "'" & ChangeTP & "'"

        ElseIf TPList = "Q" Then
            CurTP = "'" & ChangeTP & "'"
            If ChangeTP.Length = 4 Then
                arrMonthList = "'Q1-" & CurTP & "','Q2-" & CurTP & "','Q3-" & CurTP & "','Q4-" & CurTP & "'"
            Else
                arrMonthList = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "M" Then
            CurTP = "'" & ChangeTP & "'"
            If ChangeTP.Length = 4 Then
                arrMonthList = "'01-" & CurTP & "','02-" & CurTP & "','03-" & CurTP & "','04-" & CurTP & "','05-" & CurTP & "','06-" & CurTP & "','07-" & CurTP & "','08-" & CurTP & "','09-" & CurTP & "','10-" & CurTP & "','11-" & CurTP & "','12-" & CurTP & "'"
            Else
                arrMonthList = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "W" Then
            ' For W, CurTP stores the picked text without quotes, unlike the other codes.
            CurTP = ChangeTP
            If ChangeTP.Length = 4 Then
                For lopeCounter = 0 To 51
                    If lopeCounter = 0 Then
                        arrMonthList = "'01-" & CurTP & "'"
                    ElseIf lopeCounter > 0 And lopeCounter < 9 Then
                        arrMonthList = arrMonthList & ",'0" & CStr(lopeCounter + 1) & "-" & CurTP & "'"
                    ElseIf lopeCounter >= 10 And lopeCounter < 52 Then
                        arrMonthList = arrMonthList & ",'" & CStr(lopeCounter + 1) & "-" & CurTP & "'"
                    End If
                Next

            Else
                arrMonthList = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "I" Then
            ' For code I, both the list and CurTP are the literal 'I', whatever was picked.
            arrMonthList = "'I'"
            CurTP = "'I'"
        End If
        Return arrMonthList
    End Function

#Region "Function Find Color"
    ''' <summary>
    ''' Maps a 1-based series position to one of 20 fixed hex colours. 0, negative numbers and
    ''' anything above 20 get #0000FF, so series 21 onward all share that colour.
    ''' </summary>
    Private Function FindColor(ByVal intColor As Integer) As String
        Dim strColor As String
        strColor = "#0000FF"

        Select Case intColor
            Case 1
                strColor = "#9370D8"
            Case 2
                strColor = "#D87093"
            Case 3
                strColor = "#7FFF00"
            Case 4
                strColor = "#A52A2A"
            Case 5
                strColor = "#00FFFF"
            Case 6
                strColor = "#00008B"
            Case 7
                strColor = "#B8860B"
            Case 8
                strColor = "#FF7F50"
            Case 9
                strColor = "#8A2BE2"
            Case 10
                strColor = "#006400"
            Case 11
                strColor = "#BDB76B"
            Case 12
                strColor = "#8B008B"
            Case 13
                strColor = "#FFB6C1"
            Case 14
                strColor = "#DEB887"
            Case 15
                strColor = "#FF1493"
            Case 16
                strColor = "#5F9EA0"
            Case 17
                strColor = "#6495ED"
            Case 18
                strColor = "#FFFF00"
            Case 19
                strColor = "#F5DEB3"
            Case 20
                strColor = "#708090"
        End Select

        Return strColor
    End Function
#End Region
    ''' <summary>
    ''' Any unhandled exception on this page sends the browser to ../External/Exception.aspx. That
    ''' includes a non-numeric user name, a short or missing ID, or a current period missing from
    ''' the list.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Redraws the group with the chart type just chosen. Unlike DrawMetrics, it takes the type
    ''' from the dropdown, and for pie, bar and grid it merges result rows per node before drawing.
    ''' It queries the current period, the whole chart list or the picked period, depending on the
    ''' hidden fields.
    ''' </summary>
    Protected Sub ddDisplayType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddDisplayType.SelectedIndexChanged

        Dim columnList As String
        Dim DbRow As Integer
        Dim valueColumnDefs As System.Data.DataRow()
        Dim dataRowColumn As System.Data.DataRow()
        Dim cntRowIdx As Integer

        Dim TPList As String

        Dim arrTPList As ArrayList = New ArrayList
        Dim arrTP As Array

        Dim filetoCreate As String

        Dim rowloop As Integer
        Dim dt As System.Data.DataTable
        Dim Counter As Integer = 0

        Dim dtMMColDef As DataTable
        Dim dtTblListMetaGroup As New DataTable
        Dim strIDList As String
        Dim NodeList As String
        Dim GraphReport As StringBuilder
        Dim strPath As String

        Dim containerId As String

        Dim CaptionDesc As String

        Dim intGraphType As Integer
        Dim strHTML As StringBuilder = New StringBuilder
        Dim totsub As Double
        Dim rowcount As Integer

        dtMMColDef = SharedValues.ShMMColumnDefData
        dtTblListMetaGroup = SharedValues.ShTblListGroupByMeta
        strIDList = SharedValues.ShIDList
        NodeList = ""
        TPList = ""
        containerId = ""
        CaptionDesc = ""
        columnList = ""
        DbRow = 0
        GraphReport = New StringBuilder
        ' The ID is split again from the query string, because the arrGraphId filled in Page_Load
        ' belonged to the first request's page instance.
        arrGraphId = Request.QueryString("ID").Split("_")
        ' Both values are converted from the string parts, so a non-numeric part throws here.
        Dim TabNo As Integer = arrGraphId(2)
        Dim MetaGroup As Integer = arrGraphId(1)
        'Image Container Div start

        strHTML.Append("<table>")


        For rowloop = 0 To dtTblListMetaGroup.Rows.Count - 1
            If TabNo = dtTblListMetaGroup.Rows(rowloop).Item(0) And MetaGroup = dtTblListMetaGroup.Rows(rowloop).Item(1) Then
                valueColumnDefs = dtMMColDef.Select("tableno='" & TabNo & "' and meta_group='" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                For cntRowIdx = 0 To valueColumnDefs.Length - 1
                    ' Gives the same value on every pass through the loop. An empty selection
                    ' ('--Select--') falls back to the original code held in hdnOriginalGraph.
                    If ddDisplayType.SelectedValue <> "" Then
                        intGraphType = ddDisplayType.SelectedValue
                    Else
                        intGraphType = hdnOriginalGraph.Value
                    End If

                    If valueColumnDefs(cntRowIdx).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(cntRowIdx).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            If columnList = "" Then
                                columnList = valueColumnDefs(cntRowIdx).Item(1).ToString()
                            Else

                                columnList = columnList & "," & valueColumnDefs(cntRowIdx).Item(1).ToString()


                            End If
                        End If
                    End If


                Next cntRowIdx

                If columnList <> "" Then
                    TPList = obj_Matrix.GetTimePeriod(TabNo)

                    ' Once the period dropdown has been changed, the picked text drives the list;
                    ' otherwise the list comes from TimePeriodList. Either call sets CurTP.
                    If hdnTPChanged.Value = 1 Then
                        TPList = ChangeTPList(TPList, ddTimePeriod.SelectedItem.Text)
                    Else
                        TPList = TimePeriodList(TPList)
                    End If

                    If intGraphType = 2 Then
                        ' Uses the picked period when hdnTPChanged is 1. Otherwise it uses the
                        ' whole chart list when the original view was a line chart, so the new
                        ' chart covers the same periods, and only CurTP in all other cases.
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                        Else
                            If hdnOriginalGraph.Value = 4 Then
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                            Else
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, CurTP)
                            End If

                        End If
                        ' TableNew takes dt's columns without its rows and receives one summed row
                        ' per node, so the chart gets a single entry per node even when several
                        ' periods were queried.
                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim Total As Decimal
                        Dim dr() As DataRow
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))

                            ' Column 0 holds the node number; every later column is summed over
                            ' the node's rows. For example, rows (7, 2, DBNull) and (7, 3, 4)
                            ' become (7, 5, 4).
                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    ' DBNull counts as 0.
                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                ' Total restarts at 0 so that each column's sum starts clean.
                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next
                        GraphReport = New StringBuilder

                        For pieRow As Integer = 0 To TableNew.Rows.Count - 1

                            GraphReport = New StringBuilder

                            ' If, not IIf, so SelectedItem is read only when the period is not
                            ' 'I'. For 'I' the period list was hidden and left empty. The suffix
                            ' is the dropdown text rather than CurTP.
                            GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(pieRow)(0))) & If(CurTP = "'I'", "", "-" & ddTimePeriod.SelectedItem.Text) & """ showNames=""1"">")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1

                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                GraphReport.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & TableNew.Rows(pieRow)(colloop + 1) & """ color=""" & FindColor(colloop + 1) & """ />")
                            Next colloop

                            GraphReport.Append("</graph>")


                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\PieChart" & Counter.ToString() & pieRow.ToString() & UserID & TabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/PieChart" & Counter.ToString() & pieRow.ToString() & UserID & TabNo & ".xml"

                            containerId = "Pie_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo & "_" & pieRow & "_" & TableNew.Rows.Count

                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)


                            End If
                            ' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)


                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            strHTML.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ >" & _
                                            "<EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=high bgcolor=#FFFFFF  width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" " & _
                                              "TYPE=""application/x-shockwave-flash""></EMBED></div>")


                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If
                        Next pieRow

                    ElseIf intGraphType = 3 Or intGraphType = 1 Then
                        ' barchart; code 1, the stack bar, draws the same data with the columns stacked

                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                        Else
                            If hdnOriginalGraph.Value = 4 Then
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                            Else
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, CurTP)
                            End If

                        End If

                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim dr() As DataRow
                        Dim Total As New Decimal
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))
                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next

                        If TableNew.Rows.Count > 0 Then

                            GraphReport = New StringBuilder
                            ' CurTP is overwritten with the caption text: empty for 'I', otherwise
                            ' the dropdown text. Nothing later in this request reads it as a
                            ' period.
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            GraphReport.Append("<graph caption=""" & CurTP & """>")

                            GraphReport.Append("<categories>")

                            For catloop As Integer = 0 To TableNew.Rows.Count - 1
                                GraphReport.Append("<category name=""" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(catloop)(0))) & """ hoverText=""0"" />")
                            Next catloop
                            GraphReport.Append("</categories>")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """>")


                                'Chart Value
                                For intRow As Integer = 0 To TableNew.Rows.Count - 1
                                    GraphReport.Append("<set value=""" & TableNew.Rows(intRow)(colloop + 1) & """/>")


                                Next

                                GraphReport.Append("</dataset>")

                            Next colloop


                            GraphReport.Append("</graph>")

                            ' Uses the same file name as DrawMetrics' bar chart for this user and
                            ' table, so a redraw replaces the earlier file.
                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\BarChart" & Counter.ToString() & UserID & TabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/BarChart" & Counter.ToString() & UserID & TabNo & ".xml"

                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            containerId = "Bar_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo


                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)
                            End If
                            '' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)

                            strHTML.Append("<div width=""450px"" height=""400px"" id=""" & containerId & """ >" & _
                                             "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                              " quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""450px"" height=""400px"" " & _
                                              "NAME=""FusionCharts"" ALIGN="""" " & _
                                              "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If


                        End If

                    ElseIf intGraphType = 5 Then
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                        Else
                            If hdnOriginalGraph.Value = 4 Then
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                            Else
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, CurTP)
                            End If

                        End If
                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim dr() As DataRow
                        Dim Total As New Decimal
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))
                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next
                        'make data grid

                        containerId = "Grid_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo
                        ' The grid is a single table of merged node rows for whichever periods
                        ' were queried, followed by a totals row. An empty result draws nothing
                        ' and leaves rowcount unchanged.
                        If TableNew.Rows.Count > 0 Then
                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If
                            strHTML.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;""><table >")

                            If CurTP <> "'I'" Then
                                ' The heading shows CurTP without quotes, that is the current or
                                ' picked period, even when the rows were summed over the whole
                                ' chart list.
                                strHTML.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & CurTP.Replace("'", "") & "</td></tr>")
                            End If

                            strHTML.Append("<tr>")

                            strHTML.Append("<td class='TDBorder'>&nbsp;</td>")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1

                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                strHTML.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                            Next colloop
                            strHTML.Append("</tr>")

                            ' As in the DrawMetrics grid, every merged row carries its node
                            ' description.
                            For intRow As Integer = 0 To TableNew.Rows.Count - 1
                                strHTML.Append("<tr>")
                                strHTML.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(intRow)(0))) & "</td>")

                                For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                    strHTML.Append("<td class='TDBorder'>" & TableNew.Rows(intRow)(colloop + 1) & "</td>")
                                Next colloop
                                strHTML.Append("</tr>")
                            Next

                            strHTML.Append("<tr>")

                            strHTML.Append("<td class='TDNoBorder'></td>")

                            totsub = 0

                            For TotalLoop As Integer = 0 To valueColumnDefs.Length - 1
                                For InternalLoop As Integer = 0 To TableNew.Rows.Count - 1
                                    If (Not IsDBNull(TableNew.Rows(InternalLoop)(TotalLoop + 1))) Then
                                        totsub = totsub + TableNew.Rows(InternalLoop)(TotalLoop + 1)
                                    End If

                                Next
                                strHTML.Append("<td class='TDShadowBorder'>" & totsub & "</td>")
                                totsub = 0
                            Next

                            strHTML.Append("</tr>")
                            strHTML.Append("</table></div>")

                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If
                        End If

                    ElseIf intGraphType = 4 Then

                        ' Line charts always query TPList, whether that is the picked period or
                        ' the TimePeriodList range, regardless of hdnOriginalGraph. Rows are not
                        ' merged, so each node keeps one point per period.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)

                        If dt.Rows.Count > 0 Then
                            Dim nodeNumbers As ArrayList = New ArrayList
                            For grprow As Integer = 0 To dt.Rows.Count - 1
                                If Not nodeNumbers.Contains(dt.Rows(grprow)(0)) Then
                                    nodeNumbers.Add(dt.Rows(grprow)(0))

                                End If

                            Next grprow
                            For grouploop As Integer = 0 To nodeNumbers.Count - 1
                                Dim nodeRows As DataRow()
                                nodeRows = dt.Select("NODE_NO=" & nodeNumbers(grouploop))

                                GraphReport = New StringBuilder
                                GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(nodeRows(0)(0))) & """>")
                                GraphReport.Append("<categories>")
                                TPList = TPList.Replace("'", "")
                                arrTP = TPList.Split(",")
                                If CurTP <> "'I'" Then


                                    For catloop As Integer = 0 To arrTP.Length - 1
                                        GraphReport.Append("<category name=""" & arrTP(catloop) & """ hoverText=""1"" />")
                                    Next catloop
                                    GraphReport.Append("</categories>")

                                Else

                                    GraphReport.Append("<category name=""" & "" & """ hoverText=""1"" /></categories>")
                                End If


                                For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                    'get description value according to tabno and meta group.
                                    dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                    GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")


                                    'Chart Value
                                    For intRow As Integer = 0 To nodeRows.Length - 1
                                        GraphReport.Append("<set value=""" & nodeRows(intRow)(colloop + 1) & """/>")


                                    Next


                                    GraphReport.Append("</dataset>")
                                Next colloop
                                GraphReport.Append("</graph>")


                                strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\LineChart" & Counter.ToString() & UserID & TabNo & grouploop & ".xml"
                                filetoCreate = "../Controls/XMLReport/LineChart" & Counter.ToString() & UserID & TabNo & grouploop & ".xml"

                                containerId = "Line_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo & "_" & grouploop & "_" & nodeNumbers.Count


                                If File.Exists(strPath) = True Then
                                    File.Delete(strPath)


                                End If
                                ' Create the file  and save  it 
                                File.WriteAllText(strPath, GraphReport.ToString)


                                If rowcount = 1 Then
                                    strHTML.Append("<td align=""left"">")
                                ElseIf rowcount = 0 Then
                                    strHTML.Append("<tr><td align=""left"">")
                                End If

                                strHTML.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ >" & _
                                           "<EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " & _
                                            "NAME=""line-chart"" ALIGN="""" " & _
                                            "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")


                                ' Each line chart advances rowcount, so line charts pair up two
                                ' per row like the others.
                                rowcount = rowcount + 1
                                If rowcount = 1 Then
                                    strHTML.Append("</td>")
                                ElseIf rowcount = 2 Then
                                    strHTML.Append("</td></tr>")
                                    rowcount = 0
                                End If
                            Next grouploop
                        End If
                        Counter = Counter + 1
                    End If
                End If
                columnList = ""
                TPList = ""
                Exit For


            End If
        Next rowloop

        ' The Cancel button sends the browser to ../home.aspx through script on its click.
        strHTML.Append("<br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel' onclick='javascript:location.href(""../home.aspx"")' /></td></tr></table><br>")
        ' Replaces the whole chart area, so the view drawn by the previous request is discarded.
        MainDiv.InnerHtml = strHTML.ToString()

    End Sub

    ''' <summary>
    ''' Redraws the group for the period just picked. It first records the change in hdnTPChanged,
    ''' so later display-type postbacks keep using the picked period. It always builds its list with
    ''' ChangeTPList.
    ''' </summary>
    Protected Sub ddTimePeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddTimePeriod.SelectedIndexChanged
        'copy code of display type selected index changed

        Dim columnList As String
        Dim DbRow As Integer
        Dim valueColumnDefs As System.Data.DataRow()
        Dim dataRowColumn As System.Data.DataRow()
        Dim cntRowIdx As Integer

        Dim TPList As String

        Dim arrTPList As ArrayList = New ArrayList
        Dim arrTP As Array

        Dim filetoCreate As String

        Dim rowloop As Integer
        Dim dt As System.Data.DataTable
        Dim Counter As Integer = 0

        Dim dtMMColDef As DataTable
        Dim dtTblListMetaGroup As New DataTable
        Dim strIDList As String
        Dim NodeList As String
        Dim GraphReport As StringBuilder
        Dim strPath As String

        Dim containerId As String

        Dim CaptionDesc As String

        Dim intGraphType As Integer
        Dim strHTML As StringBuilder = New StringBuilder
        Dim totsub As Double
        Dim rowcount As Integer

        ' Set before drawing: the grid branch below tests this value, so here the grid always
        ' takes the picked-period list.
        hdnTPChanged.Value = 1

        dtMMColDef = SharedValues.ShMMColumnDefData
        dtTblListMetaGroup = SharedValues.ShTblListGroupByMeta
        strIDList = SharedValues.ShIDList
        NodeList = ""
        TPList = ""
        containerId = ""
        CaptionDesc = ""
        columnList = ""
        DbRow = 0
        GraphReport = New StringBuilder
        arrGraphId = Request.QueryString("ID").Split("_")
        Dim TabNo As Integer = arrGraphId(2)
        Dim MetaGroup As Integer = arrGraphId(1)
        'Image Container Div start

        strHTML.Append("<table >")


        For rowloop = 0 To dtTblListMetaGroup.Rows.Count - 1
            If TabNo = dtTblListMetaGroup.Rows(rowloop).Item(0) And MetaGroup = dtTblListMetaGroup.Rows(rowloop).Item(1) Then
                valueColumnDefs = dtMMColDef.Select("tableno='" & TabNo & "' and meta_group='" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                For cntRowIdx = 0 To valueColumnDefs.Length - 1
                    If ddDisplayType.SelectedValue <> "" Then
                        ' Uses the display type still selected in its dropdown, or the original
                        ' code when that dropdown is on '--Select--'.
                        intGraphType = ddDisplayType.SelectedValue
                    Else
                        intGraphType = hdnOriginalGraph.Value
                    End If

                    If valueColumnDefs(cntRowIdx).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(cntRowIdx).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            If columnList = "" Then
                                columnList = valueColumnDefs(cntRowIdx).Item(1).ToString()
                            Else

                                columnList = columnList & "," & valueColumnDefs(cntRowIdx).Item(1).ToString()


                            End If
                        End If
                    End If


                Next cntRowIdx

                If columnList <> "" Then
                    TPList = obj_Matrix.GetTimePeriod(TabNo)

                    ' The event comes from the period list, so it has a selected item. For code Y
                    ' that item is a bare year and gives a single-year list.
                    TPList = ChangeTPList(TPList, ddTimePeriod.SelectedItem.Text)

                    If intGraphType = 2 Then
                        ' Pie, bar, grid and line all query the picked period list in this
                        ' handler.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim Total As Decimal
                        Dim dr() As DataRow
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))

                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next
                        GraphReport = New StringBuilder

                        For pieRow As Integer = 0 To TableNew.Rows.Count - 1

                            GraphReport = New StringBuilder
                            ' CurTP is reused as the caption suffix. For a timed list it holds '-'
                            ' plus the picked text from the first pie on, so every pie caption
                            ' ends with the picked period.
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = "-" & ddTimePeriod.SelectedItem.Text
                            End If

                            GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(pieRow)(0))) & CurTP & """ showNames=""1"">")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                GraphReport.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & TableNew.Rows(pieRow)(colloop + 1) & """ color=""" & FindColor(colloop + 1) & """ />")
                            Next colloop

                            GraphReport.Append("</graph>")


                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\PieChart" & Counter.ToString() & pieRow.ToString() & UserID & TabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/PieChart" & Counter.ToString() & pieRow.ToString() & UserID & TabNo & ".xml"

                            containerId = "Pie_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo & "_" & pieRow & "_" & TableNew.Rows.Count

                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)


                            End If
                            ' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)


                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            strHTML.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ >" & _
                                            "<EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=high bgcolor=#FFFFFF  width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" " & _
                                              "TYPE=""application/x-shockwave-flash""></EMBED></div>")


                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If
                        Next pieRow

                    ElseIf intGraphType = 3 Or intGraphType = 1 Then
                        ' barchart; code 1, the stack bar, draws the same data with the columns stacked

                        dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)

                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim dr() As DataRow
                        Dim Total As New Decimal
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))
                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next

                        If TableNew.Rows.Count > 0 Then

                            GraphReport = New StringBuilder
                            ' As in the display-type handler, CurTP becomes the caption text:
                            ' empty for 'I', otherwise the picked period.
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            GraphReport.Append("<graph caption=""" & CurTP & """>")

                            GraphReport.Append("<categories>")

                            For catloop As Integer = 0 To TableNew.Rows.Count - 1
                                GraphReport.Append("<category name=""" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(catloop)(0))) & """ hoverText=""0"" />")
                            Next catloop
                            GraphReport.Append("</categories>")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                'get description value according to tabno and meta group.
                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """>")


                                'Chart Value
                                For intRow As Integer = 0 To TableNew.Rows.Count - 1
                                    GraphReport.Append("<set value=""" & TableNew.Rows(intRow)(colloop + 1) & """/>")


                                Next

                                GraphReport.Append("</dataset>")

                            Next colloop


                            GraphReport.Append("</graph>")

                            strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\BarChart" & Counter.ToString() & UserID & TabNo & ".xml"
                            filetoCreate = "../Controls/XMLReport/BarChart" & Counter.ToString() & UserID & TabNo & ".xml"
                            containerId = "Bar_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo


                            If File.Exists(strPath) = True Then
                                File.Delete(strPath)
                            End If
                            '' Create the file  and save  it 
                            File.WriteAllText(strPath, GraphReport.ToString)

                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If

                            ' Bar charts drawn after a period change are embedded at 700 by 490,
                            ' larger than the 450 by 400 used in the other views, and the div has
                            ' no size of its own.
                            strHTML.Append("<div id=""" & containerId & """ >" & _
                                              "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                               " quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""700px"" height=""490px"" " & _
                                               "NAME=""FusionCharts"" ALIGN="""" " & _
                                               "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If


                        End If

                    ElseIf intGraphType = 5 Then

                        ' hdnTPChanged was set to 1 at the top of this handler, so this always
                        ' takes the first branch.
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                        Else
                            If hdnOriginalGraph.Value = 4 Then
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)
                            Else
                                dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, CurTP)
                            End If

                        End If

                        Dim TableNew As DataTable = dt.Clone
                        Dim nodeNumbers As New ArrayList
                        Dim arrDataRow As DataRow
                        Dim dr() As DataRow
                        Dim Total As New Decimal
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If nodeNumbers.Contains(dt.Rows(intRow)(0)) = False Then
                                nodeNumbers.Add(dt.Rows(intRow)(0))
                            End If
                        Next
                        For OutLoop As Integer = 0 To nodeNumbers.Count - 1
                            arrDataRow = TableNew.NewRow()
                            arrDataRow(0) = nodeNumbers.Item(OutLoop)
                            dr = dt.Select("NODE_NO=" & nodeNumbers.Item(OutLoop))
                            For InnerLoop As Integer = 1 To dt.Columns.Count - 1

                                For SelLoop As Integer = 0 To dr.Length - 1

                                    Total = Total + IIf(IsDBNull(dr(SelLoop)(InnerLoop)), 0, dr(SelLoop)(InnerLoop))

                                Next

                                arrDataRow(InnerLoop) = Total

                                Total = 0
                            Next


                            TableNew.Rows.Add(arrDataRow)

                        Next
                        'make data grid

                        containerId = "Grid_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo
                        If TableNew.Rows.Count > 0 Then


                            If rowcount = 1 Then
                                strHTML.Append("<td align=""left"">")
                            ElseIf rowcount = 0 Then
                                strHTML.Append("<tr><td align=""left"">")
                            End If
                            strHTML.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;""><table >")

                            If CurTP <> "'I'" Then
                                ' The heading is the picked period from ChangeTPList, with its
                                ' quotes stripped.
                                strHTML.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & CurTP.Replace("'", "") & "</td></tr>")
                            End If

                            strHTML.Append("<tr>")

                            strHTML.Append("<td class='TDBorder'>&nbsp;</td>")

                            For colloop As Integer = 0 To valueColumnDefs.Length - 1

                                dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                strHTML.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                            Next colloop
                            strHTML.Append("</tr>")

                            For intRow As Integer = 0 To TableNew.Rows.Count - 1
                                strHTML.Append("<tr>")
                                strHTML.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(CInt(TableNew.Rows(intRow)(0))) & "</td>")

                                For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                    strHTML.Append("<td class='TDBorder'>" & TableNew.Rows(intRow)(colloop + 1) & "</td>")
                                Next colloop
                                strHTML.Append("</tr>")
                            Next

                            strHTML.Append("<tr>")

                            strHTML.Append("<td class='TDNoBorder'></td>")

                            totsub = 0

                            For TotalLoop As Integer = 0 To valueColumnDefs.Length - 1
                                For InternalLoop As Integer = 0 To TableNew.Rows.Count - 1
                                    If (Not IsDBNull(TableNew.Rows(InternalLoop)(TotalLoop + 1))) Then
                                        totsub = totsub + TableNew.Rows(InternalLoop)(TotalLoop + 1)
                                    End If

                                Next
                                strHTML.Append("<td class='TDShadowBorder'>" & totsub & "</td>")
                                totsub = 0
                            Next

                            strHTML.Append("</tr>")
                            strHTML.Append("</table></div>")

                            rowcount = rowcount + 1
                            If rowcount = 1 Then
                                strHTML.Append("</td>")
                            ElseIf rowcount = 2 Then
                                strHTML.Append("</td></tr>")
                                rowcount = 0
                            End If
                        End If

                    ElseIf intGraphType = 4 Then

                        ' Queries the picked period list, so with a single picked period each
                        ' node's line has one point per matching row.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, TabNo, TPList)

                        If dt.Rows.Count > 0 Then
                            Dim nodeNumbers As ArrayList = New ArrayList
                            For grprow As Integer = 0 To dt.Rows.Count - 1
                                If Not nodeNumbers.Contains(dt.Rows(grprow)(0)) Then
                                    nodeNumbers.Add(dt.Rows(grprow)(0))

                                End If

                            Next grprow
                            For grouploop As Integer = 0 To nodeNumbers.Count - 1
                                Dim nodeRows As DataRow()
                                nodeRows = dt.Select("NODE_NO=" & nodeNumbers(grouploop))

                                GraphReport = New StringBuilder
                                GraphReport.Append("<graph caption=""" & obj_Matrix.NodeDesc(CInt(nodeRows(0)(0))) & """>")
                                GraphReport.Append("<categories>")
                                TPList = TPList.Replace("'", "")
                                arrTP = TPList.Split(",")
                                If CurTP <> "'I'" Then


                                    For catloop As Integer = 0 To arrTP.Length - 1
                                        GraphReport.Append("<category name=""" & arrTP(catloop) & """ hoverText=""1"" />")
                                    Next catloop
                                    GraphReport.Append("</categories>")

                                Else

                                    GraphReport.Append("<category name=""" & "" & """ hoverText=""1"" /></categories>")
                                End If


                                For colloop As Integer = 0 To valueColumnDefs.Length - 1
                                    'get description value according to tabno and meta group.
                                    dataRowColumn = dtMMColDef.Select("tableno='" & TabNo & "' and COLUMN_NAME='" & valueColumnDefs(colloop).Item(1) & "'")
                                    GraphReport.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(colloop + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")


                                    'Chart Value
                                    For intRow As Integer = 0 To nodeRows.Length - 1
                                        GraphReport.Append("<set value=""" & nodeRows(intRow)(colloop + 1) & """/>")


                                    Next


                                    GraphReport.Append("</dataset>")
                                Next colloop
                                GraphReport.Append("</graph>")


                                strPath = AppDomain.CurrentDomain.BaseDirectory & "Controls" & "\" & "XMLReport" & "\LineChart" & Counter.ToString() & UserID & TabNo & grouploop & ".xml"
                                filetoCreate = "../Controls/XMLReport/LineChart" & Counter.ToString() & UserID & TabNo & grouploop & ".xml"

                                containerId = "Line_" & dtTblListMetaGroup.Rows(rowloop).Item(1) & "_" & TabNo & "_" & grouploop & "_" & nodeNumbers.Count


                                If File.Exists(strPath) = True Then
                                    File.Delete(strPath)


                                End If
                                ' Create the file  and save  it 
                                File.WriteAllText(strPath, GraphReport.ToString)


                                If rowcount = 1 Then
                                    strHTML.Append("<td align=""left"">")
                                ElseIf rowcount = 0 Then
                                    strHTML.Append("<tr><td align=""left"">")
                                End If

                                strHTML.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ >" & _
                                           "<EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filetoCreate & """" & _
                                            " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " & _
                                            "NAME=""line-chart"" ALIGN="""" " & _
                                            "TYPE=""application/x-shockwave-flash"" ></EMBED></div>")


                                ' After every second line chart the row closes and rowcount resets
                                ' to 0.
                                rowcount = rowcount + 1
                                If rowcount = 1 Then
                                    strHTML.Append("</td>")
                                ElseIf rowcount = 2 Then
                                    strHTML.Append("</td></tr>")
                                    rowcount = 0
                                End If
                            Next grouploop
                        End If
                        Counter = Counter + 1
                    End If
                End If
                columnList = ""
                TPList = ""
                Exit For


            End If
        Next rowloop

        ' The Cancel button sends the browser to ../home.aspx through script on its click.
        strHTML.Append("<table><tr><td align='right'><input type='button' onclick='javascript:location.href(""../home.aspx"")' class='gButton' value='Cancel' /></td></tr></table><br>")
        ' Replaces the whole chart area with the view for the picked period.
        MainDiv.InnerHtml = strHTML.ToString()

    End Sub
End Class
