Imports System.Data
Imports System.Globalization
Imports System.Globalization.CultureInfo
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.Configuration

Imports MM_Document
Imports MM_Matrix
Imports MM_CommonFunctions

Partial Class Graph_MMNodalGraph
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page_Load parses the login name into this on every request, postbacks included, before any
    ''' drawing code runs. Every XML file name built below contains it, so each user's chart files
    ''' stay apart.
    ''' </summary>
    Dim UserID As Integer
    ''' <summary>
    ''' Page_Load reads both values from the application settings on every request and passes them
    ''' unchanged to each of the three helper objects.
    ''' </summary>
    Private Connection As String
    Private Provider As String
    ''' <summary>
    ''' Page_Load builds this and oCommonFunction with the same provider and connection as
    ''' obj_Matrix, on every request.
    ''' </summary>
    Private oDocument As Document
    Private oCommonFunction As CommonFunctions
    Public CounterRow As Integer = 1
    Public TotalRow As Integer
    Public NodeNumber As String

    Protected UserType As String
    ''' <summary>
    ''' Every piece of data drawn here comes from this object. GetTimePeriod gives a table's period
    ''' code, FindMatricData returns the metric rows with the node number in column 0, and NodeDesc
    ''' turns a node number into caption or heading text.
    ''' </summary>
    Dim obj_Matrix As Matrix
    ''' <summary>
    ''' Current period in the quoted form used for queries, such as 'Q2-' plus the year, or 'I'. It
    ''' is set by TimePeriodList, TP_DataGrid and ChangeTPList.
    ''' </summary>
    Dim CurTP As String
    Dim NodeID As String
    ''' <summary>
    ''' Only the first, non-postback load sets this. Instance fields start empty on each request, so
    ''' the dropdown handlers ask obj_Matrix.GetTimePeriod for the code again instead of reading it.
    ''' </summary>
    Dim TPMMTableDef As String
    ''' <summary>
    ''' Holds the three underscore-separated parts of the ID query value. Each handler splits the ID
    ''' again because this page object is new on every postback.
    ''' </summary>
    Dim arrGraphId As Array
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The login name must be a numeric user ID. CInt throws otherwise, and Page_Error then
        ' redirects to the exception page.
        UserID = CInt(Page.User.Identity.Name)
        ' Nothing is cached between requests. Both settings are read again each time the page
        ' runs.
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' The helpers are built before the IsPostBack test, so they exist when the dropdown
        ' handlers run after Page_Load on a postback.
        oDocument = New Document(Provider, Connection)
        oCommonFunction = New CommonFunctions(Provider, Connection)
        ' obj_Matrix must exist before DrawMetrics or either handler runs. All of them call it for
        ' period codes, rows and node names.
        obj_Matrix = New Matrix(Provider, Connection)
        ' On postback the output is rebuilt by the dropdown handlers instead.
        If Not Page.IsPostBack Then


            ' ID has the form <display type>_<meta group>_<table number>, for example Pie_3_7.
            ' Index 0 selects the dropdown list; indexes 1 and 2 select the metric group. A
            ' missing ID makes Split throw.
            Dim strMatrixParaID As String = Request.QueryString("ID")
            ' The node id passes only through this hidden field. The drawing code takes node
            ' numbers from the query results, not from this value.
            hdnNodeId.Value = Request.QueryString("Nodal_Id")
            ' For ID Pie_3_7 this gives "Pie", "3" and "7". Index 2 is the table number and index
            ' 1 the meta group; both are converted to Integer when passed on.
            arrGraphId = strMatrixParaID.Split("_")
            ' TPMMTableDef is the table's period code: I, Y, Q, M or W, the values the time period
            ' methods below test.
            TPMMTableDef = obj_Matrix.GetTimePeriod(arrGraphId(2))
            ' DrawMetrics sets CurTP through TimePeriodList before drawing. The dropdowns are
            ' filled afterwards and do not affect this first rendering.
            DrawMetrics(arrGraphId(2), arrGraphId(1))
            ' For an ID starting with Pie, the dropdown lists Stack Bar, Line Chart, Bar Chart and
            ' Data Grid, and hdnOriginalGraph keeps code 2 for later postbacks.
            Fill_DDDisplayType(arrGraphId(0))
            ' This runs after drawing, so it does not change the first rendering. It preselects
            ' the current period, and the handlers later read that item's text for captions even
            ' when the user never picks a period.
            Fill_DDTimePeriod(TPMMTableDef)
        End If
    End Sub
    ''' <summary>
    ''' First rendering of one metric group of table tabNo as a pie, bar or line chart or a grid,
    ''' written into MainDiv. Chart data goes to XML files under Controls\XMLReport, which the
    ''' embedded chart movies load.
    ''' </summary>
    Private Sub DrawMetrics(ByVal tabNo As Integer, ByVal MetaGroup As Integer)
        Dim tblListGroupByMeta As New DataTable
        Dim arrNodeList As New ArrayList
        Dim valueColumnDefs() As DataRow
        Dim METArrStr As String
        Dim tblMMCOlumnDefData As DataTable
        Dim intGraphType As Integer
        Dim strColumnName, strColumnType As String
        Dim strColumnValue As Integer
        Dim dataRowColumn() As DataRow
        Dim tblMetricNode As DataTable


        ' The shared tables are read here, not built. If they hold no row for this table and meta
        ' group, the loop finds no match and MainDiv gets only the Cancel button.
        tblMMCOlumnDefData = SharedValues.ShMMColumnDefData       'Store the Columns List
        tblListGroupByMeta = SharedValues.ShTblListGroupByMeta    'Store the table by meta type

        Dim strIDList As String
        ' Every FindMatricData call in this method gets the same ID list, so each chart, grid and
        ' line series covers the same set of nodes.
        strIDList = SharedValues.ShIDList
        Dim columnList As String = ""
        Dim tempStr As String = ""
        Dim tempStr1 As String = ""
        Dim MetricDefName As String = ""
        Dim i As Integer = 0
        ' This is part of every XML file name written below, so it must keep the same value
        ' between writing a file and writing the URL that points to it.
        Dim intChartCount As Integer = 0
        ' A VB Integer starts at 0 without an initializer, so the first chart or grid opens a new
        ' table row.
        Dim intCellCount As Integer

        Dim strChartData As New StringBuilder
        Dim sbHtml As New StringBuilder
        ' Each chart or grid becomes one cell of this outer table, with two cells to a row.
        sbHtml.Append("<table>")
        ' The Integer arguments are compared with the untyped row items, so VB converts the values
        ' before comparing them.
        For intRowCount As Integer = 0 To tblListGroupByMeta.Rows.Count - 1
            ' A row matches on column 0 (table number) and column 1 (meta group).
            If tabNo = tblListGroupByMeta.Rows(intRowCount).Item(0) And MetaGroup = tblListGroupByMeta.Rows(intRowCount).Item(1) Then
                ' The VALUE column definitions of this table and meta group, the only ones queried,
                ' in the order Select returns them. This order fixes the order of slices, series,
                ' grid columns and colours.
                valueColumnDefs = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and meta_group='" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                ' intGraphType is set on every pass but always from the first definition, so it is
                ' 0 when the group has no VALUE column.
                For intColumnCount As Integer = 0 To valueColumnDefs.Length - 1
                    ' The display type comes from column 4 of the group's first VALUE column
                    ' definition, not from the query string. It uses the same codes as
                    ' Fill_DDDisplayType: 1 stack bar, 2 pie, 3 bar, 4 line, 5 grid.
                    intGraphType = valueColumnDefs(0).Item(4)
                    ' Only columns whose name starts with VALUE are queried. The length test keeps
                    ' Substring from throwing on names shorter than five characters. columnList
                    ' becomes a comma list such as VALUE1,VALUE2.
                    If valueColumnDefs(intColumnCount).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(intColumnCount).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            ' The first name is assigned instead of appended, so columnList never
                            ' starts with a comma.
                            If columnList = "" Then
                                columnList = valueColumnDefs(intColumnCount).Item(1).ToString()
                            Else
                                columnList = columnList & "," & valueColumnDefs(intColumnCount).Item(1).ToString()
                            End If
                        End If
                    End If
                Next
                Dim tpList As String
                ' A group with no VALUE column skips all querying and drawing. Only the Cancel
                ' button reaches MainDiv.
                If columnList <> "" Then
                    Dim dt As DataTable
                    Dim dr() As DataRow
                    Dim dr1() As DataRow
                    Dim NodeArray As Array
                    Dim columnName As String
                    Dim columnDesc As String
                    Dim NodeValue As Integer
                    Dim numberSeries As String
                    Dim ds_XML As String
                    Dim filePath, filePath1 As String
                    Dim containerId As String
                    Dim locationScript As String
                    Dim MinPrevTP, MaxNextTP As Integer
                    Dim Total_Columns As Double

                    ' GetTimePeriod gives the table's code: I, Y, Q, M or W. TimePeriodList turns
                    ' it into a quoted list and also sets CurTP, which every branch below reads,
                    ' so this call must come before the branches.
                    tpList = obj_Matrix.GetTimePeriod(tabNo)
                    tpList = TimePeriodList(tpList)

                    If intGraphType = 2 Then  '''''Pie chart
                        ' Only the current period is queried. On a Q table in May, CurTP is 'Q2-'
                        ' plus the year, so each result row is one node's values for that quarter.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)

                        ' The builder is created anew for every pie inside the loop, so each XML
                        ' file holds exactly one graph element.
                        strChartData = New StringBuilder
                        For i = 0 To dt.Rows.Count - 1
                            strChartData = New StringBuilder
                            ' One pie per result row, i.e. per node, for the current period only.
                            ' The 'I' period adds no period text to the caption.
                            strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dt.Rows(i).Item(0)) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ showNames=""1"">")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                ' The column's description (item 2) becomes the slice name. The
                                ' lookup expects a definition row for every column in valueColumnDefs.
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                ' Column 0 of each result row is the node number, so the k-th
                                ' column definition reads result column k + 1. The queried columns
                                ' must line up one to one with valueColumnDefs.
                                strChartData.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & dt.Rows(i).Item(intCOlCount + 1) & """ color=""" & FindColor(intCOlCount + 1) & """ />")
                            Next
                            strChartData.Append("</graph>")

                            ' ds_XML is the physical file and filePath the URL of the same file as
                            ' seen from the Graph folder, so both names must stay identical apart
                            ' from the prefix. UserID in the name keeps users' files apart. Chart
                            ' 0, row 1, user 42 and table 7 give PieChart01427.xml.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            ' Meta group 3, table 7, row 0 of 4 rows give Pie_3_7_0_4. The id
                            ' carries both the row index and the number of pies.
                            containerId = "Pie_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & i & "_" & dt.Rows.Count
                            ' A file left from an earlier drawing by the same user, for the same
                            ' table and row index, is removed before the new one is written.
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            ' The file must exist before the browser's chart movie fetches
                            ' dataURL, which happens only after this page reaches the client.
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            ' Charts are laid out two per table row. The first opens <tr><td>, the
                            ' second only <td>. After the increment below, a count of 1 closes the
                            ' cell, and 2 closes the row and resets the count to 0.
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                ' The first cell of a row also opens the row. The second cell, at
                                ' a count of 1, goes into the row already open.
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            ' FlashVars hands the XML URL to the chart movie through dataURL, so
                            ' filePath must be reachable relative to this page.
                            sbHtml.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filePath & """" & " quality=high bgcolor=#FFFFFF " & " width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                            ' Each pie uses one cell, so four pies fill two rows, and a fifth
                            ' opens a third row that stays half filled.
                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If


                        Next
                    ElseIf intGraphType = 3 Or intGraphType = 1 Then  '''''Bar chart, or stack bar (1) of the same data
                        ' Bars also query only the current period, so each category is one node's
                        ' value for the period in CurTP.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)

                        ' With no rows, no chart and no cell are written and intCellCount is
                        ' unchanged. Otherwise one bar chart is built, with one category per node
                        ' and one dataset per value column, listing the nodes in category order.
                        If dt.Rows.Count > 0 Then
                            strChartData = New StringBuilder
                            ' The caption keeps the quotes of CurTP, for example 'Q2-' plus the
                            ' year. For the 'I' period the caption is empty.
                            strChartData.Append("<graph caption=""" & IIf(CurTP = "'I'", "", CurTP) & """>")
                            strChartData.Append("<categories>")
                            For i = 0 To dt.Rows.Count - 1
                                ' Categories follow the row order of dt. Each dataset below lists
                                ' its values in the same order, so the k-th set of every dataset
                                ' belongs to the k-th node.
                                strChartData.Append("<category name=""" & obj_Matrix.NodeDesc(dt.Rows(i).Item(0)) & """ hoverText=""0"" />")
                            Next
                            strChartData.Append("</categories>")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")

                                ' The series name is the column's description, and the colour
                                ' depends only on the column's position. The first value column is
                                ' #9370D8 in pie, bar and line charts alike.
                                strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """>")
                                For i = 0 To dt.Rows.Count - 1
                                    strChartData.Append("<set value=""" & dt.Rows(i).Item(intCOlCount + 1) & """/>")
                                Next
                                strChartData.Append("</dataset>")
                            Next
                            strChartData.Append("</graph>")

                            ' There is one bar chart per group, so the file name has no row index.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            ' The id has no row or count suffix because a group gets a single bar
                            ' chart.
                            containerId = "Bar_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            ' Code 1 loads stackbar-chart.swf and code 3 loads bar-chart.swf. The
                            ' XML data written for both is the same.
                            sbHtml.Append("<div width=""450px"" height=""400px"" id=""" & containerId & """ >" _
                            & "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                       & " quality=high bgcolor=#FFFFFF  menu=""false"" wmode=""transparent"" width=""450px"" height=""400px"" " _
                       & "NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If
                        End If

                    ElseIf intGraphType = 5 Then  '''''Grid
                        ' The grid uses its own period window from TP_DataGrid, which also resets
                        ' CurTP. Each period is queried separately so that the periods sit side by
                        ' side.
                        tpList = obj_Matrix.GetTimePeriod(tabNo)
                        ' TP_DataGrid overwrites the CurTP that TimePeriodList set above. For a Q
                        ' table it returns five quarters with the current one third.
                        tpList = TP_DataGrid(tpList)
                        Dim tpListArr As Array
                        ' The list is single-quoted and comma-separated, so each item keeps its
                        ' quotes. They are stripped only for the heading text.
                        tpListArr = tpList.Split(",")


                        ' There is one grid per group, so the id holds only the meta group and the
                        ' table number.
                        containerId = "Grid_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo

                        If intCellCount = 1 Then
                            sbHtml.Append("<td align=""left"">")
                        ElseIf intCellCount = 0 Then
                            sbHtml.Append("<tr><td align=""left"">")
                        End If
                        ' The overflow style lets the side-by-side period tables scroll inside the
                        ' fixed-size div when they are wider than it.
                        sbHtml.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;overflow:auto""><table ><tr><td>")
                        sbHtml.Append("<table width='100%'><tr>")
                        ' On a Q table in February this runs five queries, from Q3 of last year
                        ' through Q3 of this year, each for a single quoted period.
                        For tpListCount As Integer = 0 To tpListArr.Length - 1
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpListArr(tpListCount))
                            ' A period without rows adds no table. There can be fewer period
                            ' tables than periods, and the headings show which periods appear.
                            If dt.Rows.Count > 0 Then

                                sbHtml.Append("<td><table width='100%'>")
                                ' The 'I' period gets no period heading row.
                                If CurTP <> "'I'" Then
                                    ' The colspan equals the number of value columns, so the
                                    ' period heading spans all of them. The quotes are removed, so
                                    ' 'Q1-' plus the year is shown without them.
                                    sbHtml.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & tpListArr(tpListCount).Replace("'", "") & "</td></tr>")
                                End If
                                sbHtml.Append("<tr>")
                                sbHtml.Append("<td class='TDBorder'>&nbsp;</td>")
                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                    ' After an empty corner cell, each value column's description
                                    ' becomes a heading, in valueColumnDefs order. The data cells
                                    ' below use the same order.
                                    sbHtml.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                                Next
                                sbHtml.Append("</tr>")
                                For intRow As Integer = 0 To dt.Rows.Count - 1
                                    sbHtml.Append("<tr>")
                                    ' Every row gets its node name.
                                    sbHtml.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(dt.Rows(intRow).Item(0)) & "</td>")
                                    For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                        ' The data cell for column k reads result column k + 1,
                                        ' skipping the node number in column 0.
                                        sbHtml.Append("<td class='TDBorder'>" & dt.Rows(intRow).Item(intCOlCount + 1) & "</td>")
                                    Next
                                    sbHtml.Append("</tr>")
                                Next
                                sbHtml.Append("<tr>")
                                sbHtml.Append("<td class='TDNoBorder'></td>")
                                ' Column totals skip DBNull cells, and Total_Columns restarts at 0
                                ' for each column. Values 3, DBNull and 5 give 8.
                                Total_Columns = 0
                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    For intRow As Integer = 0 To dt.Rows.Count - 1
                                        If Not IsDBNull(dt.Rows(intRow).Item(intCOlCount + 1)) Then
                                            Total_Columns = Total_Columns + dt.Rows(intRow).Item(intCOlCount + 1)
                                        End If
                                    Next
                                    ' Each total is written as soon as its column is summed, so
                                    ' the totals cells follow the heading order.
                                    sbHtml.Append("<td class='TDShadowBorder'>" & Total_Columns & "</td>")
                                    Total_Columns = 0
                                Next
                                sbHtml.Append("</tr>")
                                sbHtml.Append("</table>")
                            End If
                        Next
                        ' This closes the single row that holds one nested table per period.
                        sbHtml.Append("</tr></table>")
                        ' This closes the wrapper table and the scrolling div opened before the
                        ' period loop.
                        sbHtml.Append("</td></tr></table ></div>")

                        ' A grid uses one cell of the outer table, like a bar chart.
                        intCellCount += 1
                        If intCellCount = 1 Then
                            sbHtml.Append("</td>")
                        ElseIf intCellCount = 2 Then
                            sbHtml.Append("</td></tr>")
                            intCellCount = 0
                        End If
                    ElseIf intGraphType = 4 Then  '''''Line chart

                        ' The line chart queries the whole period list, so each node gets a series
                        ' over time rather than a single value.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)

                        ' When the result is empty, no line chart and no cell are written, and
                        ' intCellCount stays as it was.
                        If dt.Rows.Count > 0 Then
                            Dim NodeArrayList As New ArrayList
                            ' Distinct node numbers in first-seen order; each one gets its own
                            ' line chart.
                            For intRow As Integer = 0 To dt.Rows.Count - 1
                                If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                    NodeArrayList.Add(dt.Rows(intRow).Item(0))
                                End If
                            Next

                            ' Each node gets its own chart and cell. Three nodes fill one row and
                            ' half of the next.
                            For nodeArrayCount As Integer = 0 To NodeArrayList.Count - 1
                                ' dr holds that node's rows. dr(0) below always exists because the
                                ' node number was taken from dt.
                                dr = dt.Select("NODE_NO=" & NodeArrayList(nodeArrayCount))

                                strChartData = New StringBuilder
                                ' dr(0).Item(0) is the node number, which NodeDesc turns into the
                                ' caption.
                                strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dr(0).Item(0)) & """>")

                                strChartData.Append("<categories>")

                                ' Stripping the quotes repeats for every node but has no further
                                ' effect after the first pass.
                                tpList = tpList.Replace("'", "")

                                Dim arrTimePeriod As Array
                                ' For a Q table the list splits into six names, from Q4 of last
                                ' year to Q1 of next year.
                                arrTimePeriod = tpList.Split(",")  ''get array of timeperiod 

                                If CurTP <> "'I'" Then
                                    ' One category per period in tpList. The points of each
                                    ' dataset are the node's rows in dr order, so the rows are
                                    ' expected one per period, in list order.
                                    For i = 0 To arrTimePeriod.Length - 1
                                        strChartData.Append("<category name=""" & arrTimePeriod(i) & """ hoverText=""1"" />")
                                    Next
                                    strChartData.Append("</categories>")
                                Else
                                    ' For 'I' a single unnamed category is written.
                                    strChartData.Append("<category name="""" hoverText=""1"" /></categories>")
                                End If

                                ' One dataset per value column. Each dataset gets one point per
                                ' row in dr, so a node with six period rows plots six points.
                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                    strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")
                                    ' The points are read in the order Select returned the node's
                                    ' rows. Any other order would put values under the wrong
                                    ' period categories.
                                    For i = 0 To dr.Length - 1
                                        strChartData.Append("<set value=""" & dr(i).Item(intCOlCount + 1) & """/>")
                                    Next
                                    strChartData.Append("</dataset>")
                                Next
                                strChartData.Append("</graph>")

                                ' nodeArrayCount in the name gives each node's line chart its own
                                ' file.
                                ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                filePath = "../Controls/XMLReport/LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                ' Meta group 3, table 7 and node index 1 of 3 nodes give
                                ' Line_3_7_1_3.
                                containerId = "Line_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & nodeArrayCount & "_" & NodeArrayList.Count
                                If (File.Exists(ds_XML)) Then
                                    File.Delete(ds_XML)
                                End If
                                ' Each node's file is written before its EMBED tag is added, so
                                ' every chart on the page has its data file in place.
                                File.WriteAllText(ds_XML, strChartData.ToString())
                                If intCellCount = 1 Then
                                    sbHtml.Append("<td align=""left"">")
                                ElseIf intCellCount = 0 Then
                                    sbHtml.Append("<tr><td align=""left"">")
                                End If
                                sbHtml.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                                & " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " _
                                & "NAME=""line-chart"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                                intCellCount += 1

                                If intCellCount = 1 Then
                                    sbHtml.Append("</td>")
                                ElseIf intCellCount = 2 Then
                                    sbHtml.Append("</td></tr>")
                                    intCellCount = 0
                                End If

                            Next
                        End If
                        ' intChartCount is raised only after the files are written, and the loop
                        ' exits right after. It is therefore 0 in every file name built here.
                        intChartCount += 1
                    End If
                End If
                columnList = ""
                tpList = ""


                ' Only the first row of tblListGroupByMeta that matches the table and meta group
                ' is drawn.
                Exit For
            End If
        Next
        ' The Cancel button runs the page's client-side restore() function.
        sbHtml.Append("<br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel' onclick='restore()' /></td></tr></table><br>")
        ' Assigning InnerHtml replaces everything MainDiv held, so the div shows only this group's
        ' output.
        MainDiv.InnerHtml = sbHtml.ToString()
    End Sub

    ''' <summary>
    ''' Lists every display type except the one the graph already has. The values are the codes the
    ''' drawing code switches on. hdnOriginalGraph keeps the current code so that a postback with
    ''' "--Select--" redraws the same type. An unknown type adds only "--Select--".
    ''' </summary>
    Private Sub Fill_DDDisplayType(ByVal DisplayType As String)
        ' DisplayType is the text before the first underscore of ID, such as "Pie" from Pie_3_7.
        Select Case DisplayType
            Case "Stacked"
                ' Each item's value is the numeric display code. The handlers turn SelectedValue
                ' back into that code with CInt.
                ddDisplayType.Items.Insert(0, New ListItem("Pie Chart", 2))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", 4))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", 3))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", 5))
                ' The code is stored as text in the hidden field, which posts back with the form,
                ' so the handlers can read it on a later request.
                hdnOriginalGraph.Value = 1
            Case "Pie"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", 1))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", 4))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", 3))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", 5))
                hdnOriginalGraph.Value = 2
            Case "Bar"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", 1))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", 4))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", 2))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", 5))
                hdnOriginalGraph.Value = 3
            Case "Line"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", 1))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", 3))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", 2))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", 5))
                hdnOriginalGraph.Value = 4
            Case "Grid"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", 1))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", 3))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", 2))
                ddDisplayType.Items.Insert(3, New ListItem("Line Chart", 4))
                hdnOriginalGraph.Value = 5
        End Select
        ' Inserted last at index 0 so it sits above the four choices and is selected by default.
        ddDisplayType.Items.Insert(0, New ListItem("--Select--", ""))
    End Sub
    ''' <summary>
    ''' Returns the current period without quotes, in the same text the period dropdown items use,
    ''' so Fill_DDTimePeriod can find and select it. In May, Q gives "Q2-" plus the year and M gives
    ''' "05-" plus the year.
    ''' </summary>
    Private Function GetTimePeriod(ByVal strTimePeriod As String) As String
        ' This value is only a starting point. The W branch computes the week again before using
        ' it.
        Dim WeekOFYear As Integer = Math.Truncate(DateTime.Now.DayOfYear / 7)
        If strTimePeriod = "I" Then
            Return strTimePeriod
        ElseIf strTimePeriod = "Y" Then
            ' Assigning the Integer year to the String parameter gives the four-digit year text
            ' used by the year item.
            strTimePeriod = DateTime.Now.Year
            Return strTimePeriod
        ElseIf strTimePeriod = "M" Then
            ' Months below 10 get a leading zero to match the items "01-" to "09-" that
            ' Fill_DDTimePeriod adds.
            If DateTime.Now.Month < 10 Then
                strTimePeriod = "0" & DateTime.Now.Month & "-" & System.DateTime.Now.Year
            Else
                strTimePeriod = DateTime.Now.Month & "-" & System.DateTime.Now.Year
            End If
            Return strTimePeriod
        ElseIf strTimePeriod = "Q" Then
            Dim Month As Integer = DateTime.Now.Month
            ' Months 1 to 3 give Q1, 4 to 6 Q2, 7 to 9 Q3 and 10 to 12 Q4. Month 8 gives "Q3-"
            ' plus the year.
            If Month > 0 And Month <= 3 Then
                strTimePeriod = "Q1" & "-" & DateTime.Now.Year
            ElseIf Month > 3 And Month <= 6 Then
                strTimePeriod = "Q2" & "-" & DateTime.Now.Year
            ElseIf Month > 6 And Month <= 9 Then
                strTimePeriod = "Q3" & "-" & DateTime.Now.Year
            ElseIf Month > 9 And Month <= 12 Then
                strTimePeriod = "Q4" & "-" & DateTime.Now.Year
            End If
            Return strTimePeriod
        ElseIf strTimePeriod = "W" Then
            ' The week number is DayOfYear / 7 rounded up. Day 15 gives 2.14, so week 3 and "03-"
            ' plus the year; day 14 gives exactly 2. Days 365 and 366 give 53.
            Dim wholeWeeks As Integer = Math.Truncate(DateTime.Now.DayOfYear / 7)
            WeekOFYear = IIf((DateTime.Now.DayOfYear / 7) > wholeWeeks, wholeWeeks + 1, wholeWeeks)
            ' Weeks below 10 get a leading zero to match the items "01-" to "09-".
            If WeekOFYear < 10 Then
                strTimePeriod = "0" & WeekOFYear & "-" & DateTime.Now.Year
            Else
                strTimePeriod = WeekOFYear & "-" & DateTime.Now.Year
            End If
            Return strTimePeriod
        End If
        ' An unknown code is returned unchanged.
        Return strTimePeriod
    End Function

    ''' <summary>
    ''' Shows and fills the period dropdown for the table's code and selects the current period.
    ''' Only the 'I' code hides the dropdown and its label.
    ''' </summary>
    Private Sub Fill_DDTimePeriod(ByVal TPMMTableDef As String)
        If TPMMTableDef = "I" Then
            ' 'I' tables offer no period choice, so the dropdown and its label are both hidden and
            ' nothing is selected.
            ddTimePeriod.Visible = False
            lblTimePeriod.Visible = False
        Else
            Dim CurrentYear As Integer
            If TPMMTableDef = "Y" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                CurrentYear = DateTime.Now.Year
                ' Y adds no item. The selected item (SelectedItem falls back to the first item) is
                ' relabelled as the current year, so the dropdown must already hold at least one
                ' item.
                ddTimePeriod.SelectedItem.Text = CurrentYear
            ElseIf TPMMTableDef = "Q" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                CurrentYear = DateTime.Now.Year
                ' Four items are added, Q1 to Q4 of the current year, after any items the dropdown
                ' already has.
                For intQuarter As Integer = 1 To 4
                    ddTimePeriod.Items.Add("Q" & intQuarter & "-" & CurrentYear)
                Next
            ElseIf TPMMTableDef = "M" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                CurrentYear = DateTime.Now.Year
                ' Twelve items are added, "01-" to "12-" with the current year, zero-padded like
                ' GetTimePeriod's text.
                For intMonth As Integer = 1 To 12
                    If intMonth < 10 Then
                        ddTimePeriod.Items.Add("0" & intMonth & "-" & CurrentYear)
                    Else
                        ddTimePeriod.Items.Add(intMonth & "-" & CurrentYear)
                    End If
                Next
            ElseIf TPMMTableDef = "W" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                CurrentYear = DateTime.Now.Year
                ' 53 items are added, enough for week 53, which GetTimePeriod gives for days 365
                ' and 366.
                For intWeek As Integer = 1 To 53
                    If intWeek < 10 Then
                        ddTimePeriod.Items.Add("0" & intWeek & "-" & CurrentYear)
                    Else
                        ddTimePeriod.Items.Add(intWeek & "-" & CurrentYear)
                    End If
                Next
            End If
        End If
        ' If no item has exactly that text, FindByText returns Nothing and setting Selected
        ' throws. Page_Error then turns this into a redirect.
        If TPMMTableDef <> "I" Then
            ' FindByText needs an exact match, so GetTimePeriod must produce the same zero-padded
            ' text as the items added above.
            ddTimePeriod.Items.FindByText(GetTimePeriod(TPMMTableDef)).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Builds a single-quoted, comma-separated window of periods for the grid, and sets CurTP to
    ''' the current period in the same quoted form.
    ''' </summary>
    Private Function TP_DataGrid(ByVal TPList As String) As String
        Dim intMonthCounter As Integer
        Dim intRECounter As Integer
        Dim strParentTP As String = ""
        Dim dtDate As DateTime
        Dim intMonth As Integer
        Dim intQuarter As Integer
        Dim intYear As Integer
        Dim intWeek As Integer
        Dim intWeekCounter As Integer
        Dim GridMonth As DateTime
        Dim GridWeek, GridYear As Integer

        dtDate = DateTime.Now
        ' The year is read once, and every period in the window is built from it.
        intYear = dtDate.Year

        If TPList = "Y" Then
            ' CurTP is the middle one of the five years.
            CurTP = "'" & intYear & "'"
            ' Five years with the current one in the middle.
            strParentTP = "'" & intYear - 2 & "','" & intYear - 1 & "','" & intYear & "','" & intYear + 1 & "','" & intYear + 2 & "'"
        ElseIf TPList = "Q" Then
            dtDate = DateTime.Now
            intMonth = dtDate.Month
            ' Five quarters with the current one in the middle, crossing the year boundary. In
            ' February the list runs from Q3 of last year through Q3 of this year.
            If intMonth >= 1 And intMonth <= 3 Then
                CurTP = "'Q1-" & intYear & "'"
                ' The quarter list crosses into last year, two quarters back from Q1, while CurTP
                ' stays in the current year.
                strParentTP = "'Q3-" & intYear - 1 & "','Q4-" & intYear - 1 & "','Q1-" & intYear & "','Q2-" & intYear & "','Q3-" & intYear & "'"
            ElseIf intMonth >= 4 And intMonth <= 6 Then
                CurTP = "'Q2-" & intYear & "'"
                strParentTP = "'Q4-" & intYear - 1 & "','Q1-" & intYear & "','Q2-" & intYear & "','Q3-" & intYear & "','Q4-" & intYear & "'"
            ElseIf intMonth >= 7 And intMonth <= 9 Then
                CurTP = "'Q3-" & intYear & "'"
                strParentTP = "'Q1-" & intYear & "','Q2-" & intYear & "','Q3-" & intYear & "','Q4-" & intYear & "','Q1-" & intYear + 1 & "'"
            ElseIf intMonth >= 10 And intMonth <= 12 Then
                CurTP = "'Q4-" & intYear & "'"
                ' In Q4 the window ends in Q2 of next year, two quarters after the current one.
                strParentTP = "'Q2-" & intYear & "','Q3-" & intYear & "','Q4-" & intYear & "','Q1-" & intYear + 1 & "','Q2-" & intYear + 1 & "'"
            End If
        ElseIf TPList = "M" Then
            dtDate = DateTime.Now
            intMonth = dtDate.Month
            If intMonth < 10 Then
                ' CurTP uses the same zero-padded month text as the list items, so the current
                ' month matches one of them exactly.
                CurTP = "'0" & intMonth & "-" & intYear & "'"
            Else
                CurTP = "'" & intMonth & "-" & intYear & "'"
            End If

            ' Five months in order: two before the current month, the current one and two after.
            For intMonthCounter = -2 To 2
                ' The month intMonthCounter months away, in the year before or after when it
                ' rolls over.
                GridMonth = DateTime.Now.AddMonths(intMonthCounter)
                ' The first item is written without a leading comma.
                If strParentTP = "" Then
                    If GridMonth.Month < 10 Then
                        strParentTP = "'0" & GridMonth.Month & "-" & GridMonth.Year & "'"
                    Else
                        strParentTP = "'" & GridMonth.Month & "-" & GridMonth.Year & "'"
                    End If
                Else
                    If GridMonth.Month < 10 Then
                        strParentTP = strParentTP & ",'0" & GridMonth.Month & "-" & GridMonth.Year & "'"
                    Else
                        strParentTP = strParentTP & ",'" & GridMonth.Month & "-" & GridMonth.Year & "'"
                    End If
                End If
            Next
        ElseIf TPList = "W" Then
            Dim myCal As System.Globalization.Calendar
            Dim myCulture As CultureInfo
            Dim myCalendarWeekRule As CalendarWeekRule
            Dim myFirstDayOfWeek As DayOfWeek
            ' The week number uses the en-US calendar, week rule and first day of week, so it does
            ' not depend on the server's culture.
            myCulture = New CultureInfo("en-US")
            myCal = myCulture.Calendar
            myCalendarWeekRule = myCulture.DateTimeFormat.CalendarWeekRule
            myFirstDayOfWeek = myCulture.DateTimeFormat.FirstDayOfWeek
            ' The en-US rule can number the last days of a year above 52. The window built below
            ' still uses weeks 01 to 52 only.
            intWeek = myCal.GetWeekOfYear(DateTime.Now, myCalendarWeekRule, myFirstDayOfWeek)
            If intWeek < 10 Then
                CurTP = "'0" & intWeek & "-" & intYear & "'"
            Else
                CurTP = "'" & intWeek & "-" & intYear & "'"
            End If

            For intWeekCounter = -2 To 2
                ' Weeks run 01 to 52: before week 01 comes week 52 of the year before, after
                ' week 52 week 01 of the year after.
                GridWeek = intWeek + intWeekCounter
                ' Current week 2 with an offset of -2 gives week 0, so GridYear becomes last year.
                GridYear = intYear + IIf(GridWeek > 52, 1, IIf(GridWeek < 1, -1, 0))
                ' This folds week numbers into 1 to 52. Week 0 becomes 52, 54 becomes 02 and 53
                ' becomes 01.
                GridWeek = (GridWeek + 51) Mod 52 + 1
                If strParentTP = "" Then
                    If GridWeek < 10 Then
                        strParentTP = "'0" & GridWeek & "-" & GridYear & "'"
                    Else
                        strParentTP = "'" & GridWeek & "-" & GridYear & "'"
                    End If
                Else
                    If GridWeek < 10 Then
                        strParentTP = strParentTP & ",'0" & GridWeek & "-" & GridYear & "'"
                    Else
                        strParentTP = strParentTP & ",'" & GridWeek & "-" & GridYear & "'"
                    End If
                End If
            Next

        ElseIf TPList = "I" Then
            ' The 'I' period has no window; the list is just the single quoted 'I'.
            strParentTP = "'I'"
            CurTP = "'I'"
        End If
        Return strParentTP
    End Function
    ''' <summary>
    ''' Default period list for the charts, in the same quoted form, with CurTP set to the current
    ''' period. Unlike TP_DataGrid, the Y, Q and M lists do not move with the current period.
    ''' </summary>
    Private Function TimePeriodList(ByVal TPList As String) As String
        Dim intMonthCounter As Integer
        Dim intRECounter As Integer
        Dim strParentTP As String = ""
        Dim dtDate As DateTime
        Dim intMonth As Integer
        Dim intQuarter As Integer
        Dim intYear As Integer
        Dim intWeek As Integer
        Dim intWeekCounter As Integer

        dtDate = DateTime.Now
        ' The year is read once, and every item of the list is built from it.
        intYear = dtDate.Year

        If TPList = "Y" Then
            ' CurTP is the fourth of the five years in the list below.
            CurTP = "'" & intYear & "'"
            ' Five years: three back through one ahead.
            strParentTP = "'" & intYear - 3 & "','" & intYear - 2 & "','" & intYear - 1 & "','" & intYear & "','" & intYear + 1 & "'"
        ElseIf TPList = "Q" Then
            dtDate = DateTime.Now
            intMonth = dtDate.Month
            If intMonth >= 1 And intMonth <= 3 Then
                CurTP = "'Q1-" & intYear & "'"
            ElseIf intMonth >= 4 And intMonth <= 6 Then
                CurTP = "'Q2-" & intYear & "'"
            ElseIf intMonth >= 7 And intMonth <= 9 Then
                CurTP = "'Q3-" & intYear & "'"
            ElseIf intMonth >= 10 And intMonth <= 12 Then
                ' CurTP depends on the month, but the list below does not, so CurTP is always one
                ' of the six listed quarters.
                CurTP = "'Q4-" & intYear & "'"
            End If
            ' Six quarters, from Q4 of last year to Q1 of next year, whatever the current quarter.
            strParentTP = "'Q4-" & intYear - 1 & "','Q1-" & intYear & "','Q2-" & intYear & "','Q3-" & intYear & "','Q4-" & intYear & "','Q1-" & intYear + 1 & "'"
        ElseIf TPList = "M" Then
            dtDate = DateTime.Now
            intMonth = dtDate.Month
            If intMonth < 10 Then
                CurTP = "'0" & intMonth & "-" & intYear & "'"
            Else
                CurTP = "'" & intMonth & "-" & intYear & "'"
            End If

            ' Fourteen months, from December of last year to January of next year.
            strParentTP = "'12-" & intYear - 1 & "','01-" & intYear _
                                        & "','02-" & intYear & "','03-" & intYear & "','04-" & intYear & "','05-" & intYear & "','06-" & intYear _
                                        & "','07-" & intYear & "','08-" & intYear & "','09-" & intYear & "','10-" & intYear & "','11-" & intYear _
                                        & "','12-" & intYear & "','01-" & intYear + 1 & "'"
        ElseIf TPList = "W" Then
            Dim myCal As System.Globalization.Calendar
            Dim myCulture As CultureInfo
            Dim myCalendarWeekRule As CalendarWeekRule
            Dim myFirstDayOfWeek As DayOfWeek
            ' The same fixed en-US week rule as in TP_DataGrid, so both methods number the current
            ' week alike.
            myCulture = New CultureInfo("en-US")
            myCal = myCulture.Calendar
            myCalendarWeekRule = myCulture.DateTimeFormat.CalendarWeekRule
            myFirstDayOfWeek = myCulture.DateTimeFormat.FirstDayOfWeek
            ' Weeks are numbered the same way as in TP_DataGrid, and CurTP gets the same
            ' zero-padded, quoted form.
            intWeek = myCal.GetWeekOfYear(DateTime.Now, myCalendarWeekRule, myFirstDayOfWeek)

            If intWeek < 10 Then
                CurTP = "'0" & intWeek & "-" & intYear & "'"
            Else
                CurTP = "'" & intWeek & "-" & intYear & "'"
            End If

            ' 54 items: week 52 of last year, weeks 01 to 52 of this year, then week 01 of next
            ' year.
            For intWeekCounter = 0 To 53
                If intWeekCounter = 0 Then
                    strParentTP = "'52-" & intYear - 1 & "'"
                ElseIf intWeekCounter > 0 And intWeekCounter < 10 Then
                    strParentTP = strParentTP & ",'0" & intWeekCounter & "-" & intYear & "'"
                ElseIf intWeekCounter >= 10 And intWeekCounter <= 52 Then
                    strParentTP = strParentTP & ",'" & intWeekCounter & "-" & intYear & "'"
                ElseIf intWeekCounter = 53 Then
                    strParentTP = strParentTP & ",'01-" & intYear + 1 & "'"
                End If
            Next

        ElseIf TPList = "I" Then
            ' For 'I' both the list and CurTP are the single quoted 'I', and the line chart writes
            ' one unnamed category.
            strParentTP = "'I'"
            CurTP = "'I'"
        End If
        Return strParentTP
    End Function
    ''' <summary>
    ''' Period list for a period picked in the dropdown, where ChangeTP is the item text. CurTP
    ''' becomes the picked period.
    ''' </summary>
    Private Function ChangeTPList(ByVal TPList As String, ByVal ChangeTP As String) As String
        Dim strParentTP As String = ""
        Dim intCounter As Integer
        Dim intYear As Integer

        ' Every branch builds its list from the picked text alone.
        intYear = DateTime.Now.Year
        If TPList = "Y" Then
            ' A Y table queries only the picked year. CurTP and the list are the same single
            ' quoted value.
            CurTP = "'" & ChangeTP & "'"
            strParentTP = "'" & ChangeTP & "'"

        ElseIf TPList = "Q" Then
            CurTP = "'" & ChangeTP & "'"
            ' Items added by Fill_DDTimePeriod for Q, M and W are seven characters long. From that
            ' list, the single-period else branch is the one taken.
            If ChangeTP.Length = 4 Then
                strParentTP = "'Q1-" & CurTP & "','Q2-" & CurTP & "','Q3-" & CurTP & "','Q4-" & CurTP & "'"
            Else
                strParentTP = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "M" Then
            CurTP = "'" & ChangeTP & "'"
            ' A four-character pick is expanded to twelve months. Anything else is queried as that
            ' single month.
            If ChangeTP.Length = 4 Then
                strParentTP = "'01-" & CurTP & "','02-" & CurTP & "','03-" & CurTP & "','04-" & CurTP _
                                            & "','05-" & CurTP & "','06-" & CurTP & "','07-" & CurTP & "','08-" & CurTP _
                                            & "','09-" & CurTP & "','10-" & CurTP & "','11-" & CurTP & "','12-" & CurTP _
                                            & "'"
            Else
                strParentTP = "'" & ChangeTP & "'"
            End If


        ElseIf TPList = "W" Then
            ' In the W branch, CurTP takes the picked text as it is, without added quotes.
            CurTP = ChangeTP
            If ChangeTP.Length = 4 Then
                For intCounter = 0 To 51
                    If intCounter = 0 Then
                        strParentTP = "'01-" & CurTP & "'"
                    ElseIf intCounter > 0 And intCounter < 9 Then
                        strParentTP = strParentTP & ",'0" & intCounter + 1 & "-" & CurTP & "'"
                    ElseIf intCounter >= 10 And intCounter < 52 Then
                        strParentTP = strParentTP & ",'" & intCounter + 1 & "-" & CurTP & "'"
                    End If
                Next
            Else
                ' A full week item such as "05-" plus the year is queried as that single week.
                strParentTP = "'" & ChangeTP & "'"
            End If



        ElseIf TPList = "I" Then
            ' 'I' tables keep the single 'I' period whatever text the dropdown holds.
            strParentTP = "'I'"
            CurTP = "'I'"
        End If
        Return strParentTP
    End Function
    ''' <summary>
    ''' Fixed colour per series index 1 to 20, so a column keeps its colour in every chart. Callers
    ''' pass the column index + 1. Any other index gets #0000FF.
    ''' </summary>
    Private Function FindColor(ByVal intColor As Integer) As String
        ' This default applies to any index outside 1 to 20, including 0 and negative values.
        Dim strColor As String = "#0000FF"
        ' Column index 0 is passed as 1 and gets #9370D8. A 21st value column falls through to
        ' #0000FF.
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
    ''' <summary>
    ''' Any unhandled error on this page sends the user to the exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Response.Redirect ends the current response, so the failing page's output never reaches
        ' the user.
        Response.Redirect("../External/Exception.aspx")
    End Sub
    ''' <summary>
    ''' Redraws the group with the display type picked in the dropdown, using the period picked
    ''' earlier if there was one.
    ''' </summary>
    Protected Sub ddDisplayType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddDisplayType.SelectedIndexChanged
        Dim tblListGroupByMeta As New DataTable
        Dim arrNodeList As New ArrayList
        Dim valueColumnDefs() As DataRow
        Dim METArrStr As String
        Dim tblMMCOlumnDefData As DataTable
        Dim intGraphType As Integer
        Dim strColumnName, strColumnType As String
        Dim strColumnValue As Integer
        Dim dataRowColumn() As DataRow
        Dim tblMetricNode As DataTable

        Dim MetricNode As String


        ' The same shared tables as DrawMetrics, so a redraw finds the same group and columns.
        tblMMCOlumnDefData = SharedValues.ShMMColumnDefData       'Store the Columns List
        tblListGroupByMeta = SharedValues.ShTblListGroupByMeta    'Store the table by meta type


        Dim strIDList As String
        ' The same ID list as the first drawing keeps the set of nodes the same.
        strIDList = SharedValues.ShIDList
        Dim columnList As String = ""
        Dim tempStr As String = ""
        Dim tempStr1 As String = ""
        Dim MetricDefName As String = ""
        Dim i As Integer = 0
        Dim intChartCount As Integer = 0
        ' Starts at 0, so the redraw opens a fresh row in its own outer table.
        Dim intCellCount As Integer

        Dim strChartData As New StringBuilder
        Dim sbHtml As New StringBuilder
        Dim strCurTP As String
        Dim strQueryString As String
        ' A postback goes to the same URL, query string included, so ID is still available here.
        strQueryString = Request.QueryString("ID")
        Dim tabNo As Integer
        Dim MetaGroup As Integer
        ' arrGraphId and CurTP are instance fields, and each request gets a new page object. So
        ' the ID is split again here, and CurTP is set by ChangeTPList or TimePeriodList before
        ' any branch below reads it.
        arrGraphId = strQueryString.Split("_")
        ' Assigning the string part to an Integer converts it. A part that is not numeric throws,
        ' and Page_Error redirects.
        tabNo = arrGraphId(2)
        MetaGroup = arrGraphId(1)

        ' The outer layout table is rebuilt from scratch, because MainDiv is fully replaced at the
        ' end.
        sbHtml.Append("<table>")
        For intRowCount As Integer = 0 To tblListGroupByMeta.Rows.Count - 1
            ' As in DrawMetrics, only the first matching row of the group list is drawn.
            If tabNo = tblListGroupByMeta.Rows(intRowCount).Item(0) And MetaGroup = tblListGroupByMeta.Rows(intRowCount).Item(1) Then
                valueColumnDefs = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and meta_group='" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                For intColumnCount As Integer = 0 To valueColumnDefs.Length - 1
                    ' The display type chosen in the dropdown wins. With "--Select--" (value "")
                    ' the original type kept in hdnOriginalGraph is used. Codes are those of
                    ' Fill_DDDisplayType: 1 stack bar, 2 pie, 3 bar, 4 line, 5 grid. With no
                    ' column definitions this stays 0 and nothing is drawn.
                    If ddDisplayType.SelectedValue <> "" Then
                        intGraphType = CInt(ddDisplayType.SelectedValue)
                    Else
                        intGraphType = CInt(hdnOriginalGraph.Value)
                    End If
                    If valueColumnDefs(intColumnCount).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(intColumnCount).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            If columnList = "" Then
                                columnList = valueColumnDefs(intColumnCount).Item(1).ToString()
                            Else
                                columnList = columnList & "," & valueColumnDefs(intColumnCount).Item(1).ToString()
                            End If
                        End If
                    End If

                Next
                Dim tpList As String
                ' Without any VALUE column nothing is queried, and only the Cancel button is
                ' shown.
                If columnList <> "" Then
                    Dim dt, dt1 As DataTable
                    Dim dr() As DataRow
                    Dim dr1() As DataRow
                    Dim NodeArray As Array
                    Dim columnName As String
                    Dim columnDesc As String
                    Dim NodeValue As Integer
                    Dim numberSeries As String
                    Dim ds_XML As String
                    Dim filePath, filePath1 As String
                    Dim containerId As String
                    Dim locationScript As String
                    Dim MinPrevTP, MaxNextTP As Integer
                    Dim Total_Columns As Double

                    ' The table's period code is fetched again because TPMMTableDef is not kept
                    ' from the first request.
                    tpList = obj_Matrix.GetTimePeriod(tabNo)


                    ' hdnTPChanged becomes 1 once the user picks a period, and the hidden field
                    ' posts back with the page. A later display-type change therefore keeps the
                    ' chosen period instead of the default list.
                    If hdnTPChanged.Value = 1 Then
                        ' The picked text, such as "Q3-" plus the year, becomes the quoted single
                        ' period 'Q3-' plus the year, and CurTP is set to match.
                        tpList = ChangeTPList(tpList, ddTimePeriod.SelectedItem.Text)
                    Else
                        tpList = TimePeriodList(tpList)
                    End If

                    If intGraphType = 2 Then  '''''Pie chart
                        ' If a period was chosen, or the graph was first shown as a line chart,
                        ' every period in tpList is queried and the totals below add them up.
                        ' Otherwise only the current period in CurTP is queried.
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        ElseIf hdnOriginalGraph.Value = 4 Then
                            ' A graph first shown as a line chart covers several periods, so the
                            ' summed totals here span the whole default list.
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        Else
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)
                        End If

                        ' Clone copies the columns but no rows. dt1 starts empty and takes the
                        ' per-node totals in the same column layout as dt.
                        dt1 = dt.Clone
                        ' Nodes are kept in the order they first appear in dt, and the rows of dt1
                        ' follow that order.
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        ' Collapse dt into one row per node in dt1. Each value column is summed
                        ' over all of that node's rows, which covers every period in tpList when
                        ' more than one was queried. For node 5 with rows (5, 10, 2) and (5, 4,
                        ' DBNull), dt1 gets (5, 14, 2).
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            ' A Decimal total, set back to 0 after each column, so no column's sum
                            ' leaks into the next.
                            Dim Total As Decimal = 0
                            ' NewRow gives a row with dt1's columns. It is not part of dt1 until
                            ' Rows.Add below.
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            ' The filter uses the node number without quotes and expects a NODE_NO
                            ' column, the same column the node numbers were read from.
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            ' The loop starts at 1 to skip the node column. Every other result
                            ' column is summed, one value per column.
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    ' DBNull counts as 0.
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                ' Two rows of 10 and 4 for the same node give 14 in this column.
                                drNew(index) = Total
                                Total = 0
                            Next
                            ' Each node gets exactly one row in dt1, whatever number of period
                            ' rows it had in dt.
                            dt1.Rows.Add(drNew)
                        Next

                        strChartData = New StringBuilder
                        ' Here there is one pie per node, not one per result row as in the first
                        ' drawing.
                        For i = 0 To dt1.Rows.Count - 1
                            strChartData = New StringBuilder
                            ' strCurTP holds the caption suffix, so CurTP stays unchanged for the
                            ' following rows.
                            If CurTP = "'I'" Then
                                strCurTP = ""
                            Else
                                ' The suffix is the dropdown text, such as "-Q2-" plus the year.
                                ' For the 'I' period the dropdown is hidden and no suffix is
                                ' added.
                                strCurTP = "-" & ddTimePeriod.SelectedItem.Text
                            End If
                            strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dt1.Rows(i).Item(0)) & strCurTP & """ showNames=""1"">")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                strChartData.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & dt1.Rows(i).Item(intCOlCount + 1) & """ color=""" & FindColor(intCOlCount + 1) & """ />")
                            Next
                            strChartData.Append("</graph>")

                            ' These are the same names the first drawing used, so a redraw
                            ' replaces the earlier file. The index i now counts nodes.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            ' The count in the id is the number of nodes in dt1.
                            containerId = "Pie_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & i & "_" & dt1.Rows.Count
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            sbHtml.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filePath & """" & " quality=high bgcolor=#FFFFFF " & " width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If


                        Next
                    ElseIf intGraphType = 3 Or intGraphType = 1 Then  '''''Bar chart, or stack bar (1) of the same data
                        ' Same period choice as in the pie branch.
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        ElseIf hdnOriginalGraph.Value = 4 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        Else
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)
                        End If

                        ' Same per-node totals as in the pie branch.
                        dt1 = dt.Clone
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            Dim Total As Decimal = 0
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            ' Like the pie branch, every column after the node number is summed,
                            ' with DBNull counted as 0.
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                drNew(index) = Total
                                Total = 0
                            Next
                            dt1.Rows.Add(drNew)
                        Next
                        ' An empty result writes no bar chart and no table cell.
                        If dt1.Rows.Count > 0 Then
                            strChartData = New StringBuilder
                            If CurTP = "'I'" Then
                                ' CurTP is overwritten with the plain period text for the caption.
                                ' Later code in this branch does not compare it with 'I'.
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            ' The caption is the plain dropdown text, such as Q3- plus the year,
                            ' or empty for the 'I' period.
                            strChartData.Append("<graph caption=""" & CurTP & """>")
                            strChartData.Append("<categories>")
                            For i = 0 To dt1.Rows.Count - 1
                                ' Categories follow dt1's node order, which is the order nodes
                                ' first appeared in the query result.
                                strChartData.Append("<category name=""" & obj_Matrix.NodeDesc(dt1.Rows(i).Item(0)) & """ hoverText=""0"" />")
                            Next
                            strChartData.Append("</categories>")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")

                                strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """>")
                                For i = 0 To dt1.Rows.Count - 1
                                    ' Each set is the node's summed value, so with several periods
                                    ' queried a bar shows their total.
                                    strChartData.Append("<set value=""" & dt1.Rows(i).Item(intCOlCount + 1) & """/>")
                                Next
                                strChartData.Append("</dataset>")
                            Next
                            strChartData.Append("</graph>")

                            ' Chart 0, user 42 and table 7 again give BarChart0427.xml, replacing
                            ' the file from the first drawing.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            containerId = "Bar_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            sbHtml.Append("<div width=""450px"" height=""400px"" id=""" & containerId & """ >" _
                            & "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                       & " quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""450px"" height=""400px"" " _
                       & "NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If
                        End If

                    ElseIf intGraphType = 5 Then  '''''Grid
                        ' Same period choice as in the pie branch.
                        If hdnTPChanged.Value = 1 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        ElseIf hdnOriginalGraph.Value = 4 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        Else
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)
                        End If
                        ' Same per-node totals as in the pie branch. The grid then shows one row
                        ' per node and a totals row.
                        dt1 = dt.Clone
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            Dim Total As Decimal = 0
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                drNew(index) = Total
                                Total = 0
                            Next
                            dt1.Rows.Add(drNew)
                        Next

                        Dim tpListArr As Array

                        ' Like the first grid, a single id per group.
                        containerId = "Grid_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo
                        ' An empty result adds no grid and no cell, so only the Cancel button is
                        ' shown.
                        If dt1.Rows.Count > 0 Then

                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            ' This grid is a single table for dt1, with no row of period tables as
                            ' in the first drawing.
                            sbHtml.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;""><table >")
                            ' No period heading for the 'I' period; quotes are removed for the
                            ' heading text.
                            If CurTP <> "'I'" Then
                                ' The heading shows CurTP, the current or picked period, even when
                                ' the values were summed over several periods.
                                sbHtml.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & CurTP.Replace("'", "") & "</td></tr>")
                            End If
                            sbHtml.Append("<tr>")
                            sbHtml.Append("<td class='TDBorder'>&nbsp;</td>")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                sbHtml.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                            Next
                            sbHtml.Append("</tr>")
                            ' One row per node in dt1, with the node's description first.
                            For intRow As Integer = 0 To dt1.Rows.Count - 1
                                sbHtml.Append("<tr>")
                                sbHtml.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(dt1.Rows(intRow).Item(0)) & "</td>")
                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    sbHtml.Append("<td class='TDBorder'>" & dt1.Rows(intRow).Item(intCOlCount + 1) & "</td>")
                                Next
                                sbHtml.Append("</tr>")
                            Next

                            sbHtml.Append("<tr>")
                            sbHtml.Append("<td class='TDNoBorder'></td>")
                            Total_Columns = 0

                            ' The totals row adds up the per-node sums in dt1, skipping DBNull,
                            ' column by column.
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                For intRow As Integer = 0 To dt1.Rows.Count - 1
                                    If Not IsDBNull(dt1.Rows(intRow).Item(intCOlCount + 1)) Then
                                        Total_Columns = Total_Columns + dt1.Rows(intRow).Item(intCOlCount + 1)
                                    End If
                                Next
                                sbHtml.Append("<td class='TDShadowBorder'>" & Total_Columns & "</td>")
                                Total_Columns = 0
                            Next
                            sbHtml.Append("</tr>")

                            sbHtml.Append("</table></div>")

                            intCellCount += 1
                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If
                        End If

                    ElseIf intGraphType = 4 Then  '''''Line chart

                        ' The line chart always uses the full tpList, whether it came from
                        ' ChangeTPList or TimePeriodList.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)

                        ' Nothing is drawn when the query returns no rows.
                        If dt.Rows.Count > 0 Then
                            Dim NodeArrayList As New ArrayList
                            For intRow As Integer = 0 To dt.Rows.Count - 1
                                If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                    NodeArrayList.Add(dt.Rows(intRow).Item(0))
                                End If
                            Next

                            For nodeArrayCount As Integer = 0 To NodeArrayList.Count - 1
                                ' dr holds all of the node's rows, one per period found, in the
                                ' order Select returns them.
                                dr = dt.Select("NODE_NO=" & NodeArrayList(nodeArrayCount))

                                strChartData = New StringBuilder
                                ' dr(0) always exists because the node number came from a row of
                                ' dt.
                                strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dr(0).Item(0)) & """>")

                                strChartData.Append("<categories>")

                                ' The quotes are removed so the periods can serve as category
                                ' names.
                                tpList = tpList.Replace("'", "")

                                Dim arrTimePeriod As Array
                                arrTimePeriod = tpList.Split(",")  ''get array of timeperiod 

                                ' CurTP is 'I' only when ChangeTPList or TimePeriodList saw the
                                ' 'I' code, and then a single unnamed category is written.
                                If CurTP <> "'I'" Then
                                    For i = 0 To arrTimePeriod.Length - 1
                                        strChartData.Append("<category name=""" & arrTimePeriod(i) & """ hoverText=""1"" />")
                                    Next
                                    strChartData.Append("</categories>")
                                Else
                                    strChartData.Append("<category name="""" hoverText=""1"" /></categories>")
                                End If

                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                    strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")
                                    For i = 0 To dr.Length - 1
                                        strChartData.Append("<set value=""" & dr(i).Item(intCOlCount + 1) & """/>")
                                    Next
                                    strChartData.Append("</dataset>")
                                Next
                                strChartData.Append("</graph>")

                                ' The same names as in DrawMetrics, so each node's earlier line
                                ' chart file is replaced.
                                ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                filePath = "../Controls/XMLReport/LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                containerId = "Line_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & nodeArrayCount & "_" & NodeArrayList.Count
                                If (File.Exists(ds_XML)) Then
                                    File.Delete(ds_XML)
                                End If
                                File.WriteAllText(ds_XML, strChartData.ToString())
                                If intCellCount = 1 Then
                                    sbHtml.Append("<td align=""left"">")
                                ElseIf intCellCount = 0 Then
                                    sbHtml.Append("<tr><td align=""left"">")
                                End If
                                sbHtml.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                                & " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " _
                                & "NAME=""line-chart"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                                intCellCount += 1

                                If intCellCount = 1 Then
                                    sbHtml.Append("</td>")
                                ElseIf intCellCount = 2 Then
                                    sbHtml.Append("</td></tr>")
                                    intCellCount = 0
                                End If

                            Next
                        End If
                        ' intChartCount is 0 in every file name written by this handler, just as
                        ' in DrawMetrics.
                        intChartCount += 1
                    End If
                End If
                columnList = ""
                tpList = ""


                ' Only the first matching group row is drawn.
                Exit For
            End If
        Next
        ' The same Cancel button as the first drawing, calling the client-side restore().
        sbHtml.Append("<br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel' onclick='restore()' /></td></tr></table><br>")
        ' MainDiv is fully replaced with the redrawn group.
        MainDiv.InnerHtml = sbHtml.ToString()
    End Sub
    ''' <summary>
    ''' Redraws the group for the period picked in the dropdown, keeping the chosen or original
    ''' display type.
    ''' </summary>
    Protected Sub ddTimePeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddTimePeriod.SelectedIndexChanged
        Dim tblListGroupByMeta As New DataTable
        Dim arrNodeList As New ArrayList
        Dim valueColumnDefs() As DataRow
        Dim METArrStr As String
        Dim tblMMCOlumnDefData As DataTable
        Dim intGraphType As Integer
        Dim strColumnName, strColumnType As String
        Dim strColumnValue As Integer
        Dim dataRowColumn() As DataRow
        Dim tblMetricNode As DataTable

        Dim MetricNode As String

        ' Set first so that a later display-type change also uses the chosen period rather than
        ' the default list.
        hdnTPChanged.Value = 1
        ' The same shared column definitions and group list as DrawMetrics.
        tblMMCOlumnDefData = SharedValues.ShMMColumnDefData       'Store the Columns List
        tblListGroupByMeta = SharedValues.ShTblListGroupByMeta    'Store the table by meta type


        Dim strIDList As String
        strIDList = SharedValues.ShIDList
        Dim columnList As String = ""
        Dim tempStr As String = ""
        Dim tempStr1 As String = ""
        Dim MetricDefName As String = ""
        Dim i As Integer = 0
        Dim intChartCount As Integer = 0
        ' Starts at 0, so the redraw opens a fresh row in its own outer table.
        Dim intCellCount As Integer

        Dim strChartData As New StringBuilder
        Dim sbHtml As New StringBuilder
        Dim strCurTP As String
        Dim strQueryString As String
        ' The ID query value is still on the postback URL, so the table and meta group can be read
        ' again.
        strQueryString = Request.QueryString("ID")
        Dim tabNo As Integer
        Dim MetaGroup As Integer
        ' Parts 1 and 2 give the meta group and the table number, as in Page_Load.
        arrGraphId = strQueryString.Split("_")
        tabNo = arrGraphId(2)
        MetaGroup = arrGraphId(1)

        sbHtml.Append("<table>")
        For intRowCount As Integer = 0 To tblListGroupByMeta.Rows.Count - 1
            ' Only the first row matching the table and meta group is drawn, since the loop exits
            ' after it.
            If tabNo = tblListGroupByMeta.Rows(intRowCount).Item(0) And MetaGroup = tblListGroupByMeta.Rows(intRowCount).Item(1) Then
                valueColumnDefs = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and meta_group='" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "' and COLUMN_NAME LIKE 'VALUE%'")
                For intColumnCount As Integer = 0 To valueColumnDefs.Length - 1
                    ' The display type picked earlier stays in force. With "--Select--" the
                    ' original type from hdnOriginalGraph is used.
                    If ddDisplayType.SelectedValue <> "" Then
                        intGraphType = CInt(ddDisplayType.SelectedValue)
                    Else
                        intGraphType = CInt(hdnOriginalGraph.Value)
                    End If

                    If valueColumnDefs(intColumnCount).Item(1).ToString().Length >= 5 Then
                        If valueColumnDefs(intColumnCount).Item(1).ToString().Substring(0, 5) = "VALUE" Then
                            If columnList = "" Then
                                columnList = valueColumnDefs(intColumnCount).Item(1).ToString()
                            Else
                                columnList = columnList & "," & valueColumnDefs(intColumnCount).Item(1).ToString()
                            End If
                        End If
                    End If

                Next
                Dim tpList As String
                ' Without any VALUE column nothing is queried, and only the Cancel button is
                ' written.
                If columnList <> "" Then
                    Dim dt, dt1 As DataTable
                    Dim dr() As DataRow
                    Dim dr1() As DataRow
                    Dim NodeArray As Array
                    Dim columnName As String
                    Dim columnDesc As String
                    Dim NodeValue As Integer
                    Dim numberSeries As String
                    Dim ds_XML As String
                    Dim filePath, filePath1 As String
                    Dim containerId As String
                    Dim locationScript As String
                    Dim MinPrevTP, MaxNextTP As Integer
                    Dim Total_Columns As Double


                    ' The table's period code is fetched again, since no field keeps it between
                    ' requests.
                    tpList = obj_Matrix.GetTimePeriod(tabNo)

                    ' Every branch below queries this list, so the charts show just the period
                    ' picked.
                    tpList = ChangeTPList(tpList, ddTimePeriod.SelectedItem.Text)

                    If intGraphType = 2 Then  '''''Pie chart
                        ' The per-node totals here add up only the rows of the picked period.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        ' dt1 takes one summed row per node, in the same column layout as dt.
                        dt1 = dt.Clone
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            Dim Total As Decimal = 0
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                drNew(index) = Total
                                Total = 0
                            Next
                            dt1.Rows.Add(drNew)
                        Next

                        ' Each pie gets its own builder inside the loop, so each file holds one
                        ' graph.
                        strChartData = New StringBuilder
                        For i = 0 To dt1.Rows.Count - 1
                            strChartData = New StringBuilder
                            ' Here CurTP itself is replaced by the caption suffix, "-" followed by
                            ' the picked text, or by an empty string for 'I'.
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = "-" & ddTimePeriod.SelectedItem.Text
                            End If
                            strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dt1.Rows(i).Item(0)) & CurTP & """ showNames=""1"">")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                strChartData.Append("<set name=""" & dataRowColumn(0).Item(2) & """ value=""" & dt1.Rows(i).Item(intCOlCount + 1) & """ color=""" & FindColor(intCOlCount + 1) & """ />")
                            Next
                            strChartData.Append("</graph>")

                            ' The same names as the first drawing, so the pie files for this user
                            ' and table are replaced.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/PieChart" & intChartCount.ToString() & i.ToString() & UserID & tabNo & ".xml"
                            containerId = "Pie_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & i & "_" & dt1.Rows.Count
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            sbHtml.Append("<div width=""400px"" height=""260px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & filePath & """" & " quality=high bgcolor=#FFFFFF " & " width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If


                        Next
                    ElseIf intGraphType = 3 Or intGraphType = 1 Then  '''''Bar chart, or stack bar (1) of the same data
                        ' Only the picked period is queried, so each bar is one node's total for
                        ' that period.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        dt1 = dt.Clone
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            Dim Total As Decimal = 0
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                drNew(index) = Total
                                Total = 0
                            Next
                            dt1.Rows.Add(drNew)
                        Next
                        ' An empty result adds no bar chart and no cell.
                        If dt1.Rows.Count > 0 Then
                            strChartData = New StringBuilder
                            ' As in the display-type handler, CurTP becomes the plain caption
                            ' text.
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            strChartData.Append("<graph caption=""" & CurTP & """>")
                            strChartData.Append("<categories>")
                            For i = 0 To dt1.Rows.Count - 1
                                strChartData.Append("<category name=""" & obj_Matrix.NodeDesc(dt1.Rows(i).Item(0)) & """ hoverText=""0"" />")
                            Next
                            strChartData.Append("</categories>")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")

                                strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """>")
                                For i = 0 To dt1.Rows.Count - 1
                                    strChartData.Append("<set value=""" & dt1.Rows(i).Item(intCOlCount + 1) & """/>")
                                Next
                                strChartData.Append("</dataset>")
                            Next
                            strChartData.Append("</graph>")

                            ' The same file name as before, so the bar chart file from an earlier
                            ' drawing is replaced.
                            ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            filePath = "../Controls/XMLReport/BarChart" & intChartCount.ToString() & UserID & tabNo & ".xml"
                            containerId = "Bar_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo
                            If (File.Exists(ds_XML)) Then
                                File.Delete(ds_XML)
                            End If
                            File.WriteAllText(ds_XML, strChartData.ToString())
                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            sbHtml.Append("<div width=""450px"" height=""400px"" id=""" & containerId & """ >" _
                            & "<EMBED src=""../Controls/XMLReport/Max_charts/" & IIf(intGraphType = 1, "stackbar", "bar") & "-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                       & " quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""450px"" height=""400px"" " _
                       & "NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            intCellCount += 1

                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If
                        End If

                    ElseIf intGraphType = 5 Then  '''''Grid

                        ' hdnTPChanged was set to 1 at the top of this handler, so the first
                        ' branch is the one taken.
                        If hdnTPChanged.Value = 1 Then
                            ' This queries the picked period list from ChangeTPList.
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        ElseIf hdnOriginalGraph.Value = 4 Then
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)
                        Else
                            dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, CurTP)
                        End If
                        dt1 = dt.Clone
                        Dim NodeArrayList As New ArrayList
                        For intRow As Integer = 0 To dt.Rows.Count - 1
                            If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                NodeArrayList.Add(dt.Rows(intRow).Item(0))
                            End If
                        Next
                        For intNodeList As Integer = 0 To NodeArrayList.Count - 1
                            Dim Total As Decimal = 0
                            Dim drNew As DataRow = dt1.NewRow()
                            drNew(0) = NodeArrayList(intNodeList)
                            dr1 = dt.Select("NODE_NO=" & NodeArrayList(intNodeList))
                            For index As Integer = 1 To dt.Columns.Count - 1
                                For intDR As Integer = 0 To dr1.Length - 1
                                    Total += IIf(IsDBNull(dr1(intDR).Item(index)), 0, dr1(intDR).Item(index))
                                Next
                                drNew(index) = Total
                                Total = 0
                            Next
                            dt1.Rows.Add(drNew)
                        Next

                        Dim tpListArr As Array

                        containerId = "Grid_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo
                        ' An empty result adds no grid and no cell.
                        If dt1.Rows.Count > 0 Then

                            If intCellCount = 1 Then
                                sbHtml.Append("<td align=""left"">")
                            ElseIf intCellCount = 0 Then
                                sbHtml.Append("<tr><td align=""left"">")
                            End If

                            sbHtml.Append("<br><div width=""400px"" height=""260px"" id=""" & containerId & """  style=""position:relative;""><table >")
                            ' For Y, Q and M picks, CurTP is the quoted picked text. Removing the
                            ' quotes gives the heading, such as Q3- plus the year.
                            If CurTP <> "'I'" Then
                                sbHtml.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & valueColumnDefs.Length & "'>" & CurTP.Replace("'", "") & "</td></tr>")
                            End If
                            sbHtml.Append("<tr>")
                            sbHtml.Append("<td class='TDBorder'>&nbsp;</td>")
                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                sbHtml.Append("<td class='TDColorBorder'>" & dataRowColumn(0).Item(2) & "</td>")
                            Next
                            sbHtml.Append("</tr>")
                            For intRow As Integer = 0 To dt1.Rows.Count - 1
                                sbHtml.Append("<tr>")
                                ' One row per node in dt1, with its description first, then its
                                ' summed values in column order.
                                sbHtml.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(dt1.Rows(intRow).Item(0)) & "</td>")
                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    sbHtml.Append("<td class='TDBorder'>" & dt1.Rows(intRow).Item(intCOlCount + 1) & "</td>")
                                Next
                                sbHtml.Append("</tr>")
                            Next

                            sbHtml.Append("<tr>")
                            sbHtml.Append("<td class='TDNoBorder'></td>")
                            Total_Columns = 0

                            For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                For intRow As Integer = 0 To dt1.Rows.Count - 1
                                    If Not IsDBNull(dt1.Rows(intRow).Item(intCOlCount + 1)) Then
                                        Total_Columns = Total_Columns + dt1.Rows(intRow).Item(intCOlCount + 1)
                                    End If
                                Next
                                sbHtml.Append("<td class='TDShadowBorder'>" & Total_Columns & "</td>")
                                Total_Columns = 0
                            Next
                            sbHtml.Append("</tr>")

                            sbHtml.Append("</table></div>")

                            intCellCount += 1
                            If intCellCount = 1 Then
                                sbHtml.Append("</td>")
                            ElseIf intCellCount = 2 Then
                                sbHtml.Append("</td></tr>")
                                intCellCount = 0
                            End If
                        End If

                    ElseIf intGraphType = 4 Then  '''''Line chart

                        ' The line chart uses the picked list, so its categories are the picked
                        ' period or the periods expanded from a bare year.
                        dt = obj_Matrix.FindMatricData(columnList, strIDList, tabNo, tpList)

                        If dt.Rows.Count > 0 Then
                            Dim NodeArrayList As New ArrayList
                            For intRow As Integer = 0 To dt.Rows.Count - 1
                                If Not NodeArrayList.Contains(dt.Rows(intRow).Item(0)) Then
                                    NodeArrayList.Add(dt.Rows(intRow).Item(0))
                                End If
                            Next

                            For nodeArrayCount As Integer = 0 To NodeArrayList.Count - 1
                                ' dr holds the node's rows for the picked period list, one point
                                ' per row in each dataset.
                                dr = dt.Select("NODE_NO=" & NodeArrayList(nodeArrayCount))

                                strChartData = New StringBuilder
                                strChartData.Append("<graph caption=""" & obj_Matrix.NodeDesc(dr(0).Item(0)) & """>")

                                strChartData.Append("<categories>")

                                ' The quotes are stripped so the period names can serve as
                                ' categories.
                                tpList = tpList.Replace("'", "")

                                Dim arrTimePeriod As Array
                                arrTimePeriod = tpList.Split(",")  ''get array of timeperiod 

                                If CurTP <> "'I'" Then
                                    For i = 0 To arrTimePeriod.Length - 1
                                        strChartData.Append("<category name=""" & arrTimePeriod(i) & """ hoverText=""1"" />")
                                    Next
                                    strChartData.Append("</categories>")
                                Else
                                    strChartData.Append("<category name="""" hoverText=""1"" /></categories>")
                                End If

                                For intCOlCount As Integer = 0 To valueColumnDefs.Length - 1
                                    dataRowColumn = tblMMCOlumnDefData.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & valueColumnDefs(intCOlCount).Item(1) & "'")
                                    strChartData.Append("<dataset seriesName=""" & dataRowColumn(0).Item(2) & """ color=""" & FindColor(intCOlCount + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")
                                    For i = 0 To dr.Length - 1
                                        strChartData.Append("<set value=""" & dr(i).Item(intCOlCount + 1) & """/>")
                                    Next
                                    strChartData.Append("</dataset>")
                                Next
                                strChartData.Append("</graph>")

                                ' The same names as the first drawing, so each node's line chart
                                ' file is replaced.
                                ds_XML = System.AppDomain.CurrentDomain.BaseDirectory() & "Controls\XMLReport\LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                filePath = "../Controls/XMLReport/LineChart" & intChartCount.ToString() & UserID & tabNo & nodeArrayCount & ".xml"
                                containerId = "Line_" & tblListGroupByMeta.Rows(intRowCount).Item(1) & "_" & tabNo & "_" & nodeArrayCount & "_" & NodeArrayList.Count
                                If (File.Exists(ds_XML)) Then
                                    File.Delete(ds_XML)
                                End If
                                File.WriteAllText(ds_XML, strChartData.ToString())
                                If intCellCount = 1 Then
                                    sbHtml.Append("<td align=""left"">")
                                ElseIf intCellCount = 0 Then
                                    sbHtml.Append("<tr><td align=""left"">")
                                End If
                                sbHtml.Append("<div width=""450px"" height=""450px"" id=""" & containerId & """ ><EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & filePath & """" _
                                & " quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""450px"" height=""450px"" menu=""false"" " _
                                & "NAME=""line-chart"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                                intCellCount += 1

                                If intCellCount = 1 Then
                                    sbHtml.Append("</td>")
                                ElseIf intCellCount = 2 Then
                                    sbHtml.Append("</td></tr>")
                                    intCellCount = 0
                                End If

                            Next
                        End If
                        ' The count is raised only after every file name has been built, so all
                        ' names here contain 0.
                        intChartCount += 1
                    End If
                End If
                columnList = ""
                tpList = ""


                Exit For
            End If
        Next
        ' Unlike the Cancel buttons of the first drawing and the display-type redraw, this one
        ' goes to the home page instead of calling restore().
        sbHtml.Append("<br><table><tr><td align='right'><input type='button' onclick='javascript:location.href(""../home.aspx"")' class='gButton' value='Cancel' /></td></tr></table><br>")
        ' MainDiv is fully replaced with the output for the picked period.
        MainDiv.InnerHtml = sbHtml.ToString()
    End Sub
End Class
