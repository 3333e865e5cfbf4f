''' <summary>
''' Graph/MMGraph.aspx and Graph/MMNodalGraph.aspx, opened from the Metrics panels: the chart XML
''' they write under the running site's Controls/XMLReport, and the grid.
''' </summary>
Public Class GraphPagesTests
    Inherits WebTestBase

    ''' <summary>
    ''' Both values are fixed once, when the class is first used.
    ''' </summary>
    Private Shared ReadOnly Year As Integer = Now.Year
    ''' <summary>
    ''' (Month + 2) \ 3 gives the quarter number: May gives 7 \ 3 = 2, and December gives 14 \ 3 =
    ''' 4.
    ''' </summary>
    Private Shared ReadOnly CurQ As Integer = (Now.Month + 2) \ 3

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ''' <summary>A table (quarterly unless period says otherwise) of the user on node North with one
    ''' metric group (VALUE1 Units, VALUE2 Returns) of the given graph code; with data, North has
    ''' 10k/k and South 100+k and an empty cell in Qk.</summary>
    Private Function NewTable(ByVal user As Integer, ByVal graph As Integer, ByVal withData As Boolean, Optional ByVal period As String = "Q") As Integer()
        ' North is inserted before South. Taking South as MAX(NODE_NUM) and North as south - 1
        ' assumes both got consecutive numbers.
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('North', 'T', 'A', @p0), ('South', 'T', 'A', @p0)", user)
        Dim south As Integer = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        ' The table belongs to North. Its period defaults to quarterly "Q".
        Db.Query("INSERT INTO MMTABLEDEF (TABLE_NAME, TIME_PERIOD, NODE_NO, TABLE_OWNER) VALUES ('Sales', @p2, @p0, @p1)", south - 1, user, period)
        Dim tab As Integer = CInt(Db.Scalar("SELECT MAX(TABLENO) FROM MMTABLEDEF"))
        ' Both columns share group 7, "Volume", and the given graph code. Code 2 gives Pie links,
        ' 3 Bar, 4 line charts, 5 Grid and 1 stack bar.
        Db.Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, META_GROUP, GROUP_NAME, GRAPH_TYPE) VALUES (@p0, 'VALUE1', 'Units', 7, 'Volume', @p1), (@p0, 'VALUE2', 'Returns', 7, 'Volume', @p1)", tab, graph)
        ' With no data the loop runs no times, since its end is 0.
        For k As Integer = 1 To If(withData, 4, 0)
            ' Quarter k gets North VALUE1 10k and VALUE2 k, and South VALUE1 100+k with VALUE2
            ' NULL. Quarter 3, for example, gives 30, 3, 103 and an empty cell.
            Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1, VALUE2) VALUES (@p0, @p1, 'a', @p2, @p3, @p4), (@p0, @p1, 'b', @p2 + 1, @p5, NULL)", tab, "Q" & k & "-" & Year, south - 1, 10 * k, k, 100 + k)
        Next
        ' Returns the table number and North's node number.
        Return New Integer() {tab, south - 1}
    End Function

    ''' <summary>The graph link the panel of the page shows.</summary>
    Private Function GraphLink(ByVal page As String, ByVal user As Integer) As String
        ' Takes the first Graph/ link on the page and decodes &amp; so the link can be requested.
        Return WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(GetPage(page, user), "href=""(Graph/[^""]+)""").Groups(1).Value)
    End Function

    ''' <summary>The chart XML files the page embeds, read from the running site, joined.</summary>
    Private Function Charts(ByVal html As String) As String
        ' The running site's folder is found from the test assembly's folder, three levels up,
        ' then under .data/site-<port>.
        Dim site As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(GraphPagesTests).Assembly.Location), "..", "..", "..", ".data", "site-" & Me.Site.Port)
        ' Each dataURL the page writes is read from disk, and the files are joined with line
        ' feeds. A page with no chart gives an empty string.
        Return String.Join(vbLf, From m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "dataURL=\.\./(Controls/XMLReport/[^""]+\.xml)")
                                 Select IO.File.ReadAllText(IO.Path.Combine(site, m.Groups(1).Value)))
    End Function

    Private Function Post(ByVal url As String, ByVal user As Integer, ByVal target As String, ByVal display As String, ByVal period As String) As String
        ' This mimics a dropdown's auto-postback: __EVENTTARGET names the dropdown that changed,
        ' and both dropdown values are sent.
        Dim r As HttpResponseMessage = PostBack(url, user, New Dictionary(Of String, String) From {
            {"__EVENTTARGET", target}, {"ddDisplayType", display}, {"ddTimePeriod", period}, {"hdnTPChanged", "0"}})
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Return r.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub HomeMetrics_OpenPieOfCurrentQuarterPerNode()
        Dim user As Integer = NewUser("GRAPHPIE")
        Dim t As Integer() = NewTable(user, 2, True)
        Dim link As String = GraphLink("home.aspx", user)
        ' The link's middle number is the metric group (7) and the last is the table number. Graph
        ' code 2 makes it a Pie link.
        Assert.Equal("Graph/MMGraph.aspx?ID=Pie_7_" & t(0), link)
        Dim xml As String = Charts(GetPage(link, user))
        ' The first drawing shows the current quarter, quoted in the caption. In quarter 2, North
        ' shows Units 20.0000 and Returns 2.0000.
        Assert.Contains("<graph caption=""North-'Q" & CurQ & "-" & Year & "'"" showNames=""1""><set name=""Units"" value=""" & 10 * CurQ & ".0000"" color=""#9370D8"" /><set name=""Returns"" value=""" & CurQ & ".0000""", xml)
        ' South's pie shows Units 100 + CurQ, for example 103.0000 in quarter 3.
        Assert.Contains("<graph caption=""South-'Q" & CurQ & "-" & Year & "'"" showNames=""1""><set name=""Units"" value=""" & 100 + CurQ & ".0000""", xml)
    End Sub

    <Theory>
    <InlineData("3")>
    <InlineData("4")>
    <InlineData("5")>
    Public Sub DisplayType_RedrawsBarLineOrGrid(ByVal display As String)
        ' The display value is added to the user code so each theory case gets its own user.
        Dim user As Integer = NewUser("GRAPHTYPE" & display)
        Dim link As String = "Graph/MMGraph.aspx?ID=Pie_7_" & NewTable(user, 2, True)(0)
        GraphLink("home.aspx", user)
        ' The display type changes while the period stays on the current quarter.
        Dim html As String = Post(link, user, "ddDisplayType", display, "Q" & CurQ & "-" & Year)
        Select Case display
            Case "3"
                ' Display "3" draws bars with the nodes as categories, in order North then South.
                Assert.Contains("<category name=""North"" hoverText=""0"" /><category name=""South"" hoverText=""0"" /></categories><dataset seriesName=""Units"" color=""#9370D8""><set value=""" & 10 * CurQ & ".0000""/><set value=""" & 100 + CurQ & ".0000""/>", Charts(html))
            Case "4"
                ' Display "4" draws one line chart per node, with categories starting at Q4 of the
                ' year before.
                Assert.Contains("<graph caption=""North""><categories><category name=""Q4-" & Year - 1 & """ hoverText=""1"" /><category name=""Q1-" & Year & """", Charts(html))
                ' That gives six points: an empty one for last year's Q4, the four quarters' 10 to
                ' 40, then one more empty point. This does not depend on the current quarter.
                Assert.Contains("<dataset seriesName=""Units"" color=""#9370D8""  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" ><set value=""""/><set value=""10.0000""/><set value=""20.0000""/><set value=""30.0000""/><set value=""40.0000""/><set value=""""/></dataset>", Charts(html))
            Case "5"
                ' Display "5" draws a grid whose North row holds the current quarter's values.
                Assert.Contains(">North</td><td class='TDBorder'>" & 10 * CurQ & ".0000</td><td class='TDBorder'>" & CurQ & ".0000</td></tr>", html)
                ' The totals row adds North's and South's values: 10·CurQ + 100 + CurQ = 100 +
                ' 11·CurQ (133 in quarter 3). South's empty cell adds nothing to Returns, so that
                ' total stays CurQ.
                Assert.Contains("<td class='TDShadowBorder'>" & 100 + 11 * CurQ & "</td><td class='TDShadowBorder'>" & CurQ & "</td>", html)
        End Select
    End Sub

    ''' <summary>Both pages; the picked quarter holds South's empty cell.</summary>
    <Fact>
    Public Sub TimePeriod_RedrawsPieForPickedQuarter()
        Dim user As Integer = NewUser("GRAPHTP")
        Dim t As Integer() = NewTable(user, 2, True)
        For Each page As String In {"home.aspx", "NodalDisplay.aspx?Nodal_Id=" & t(1)}
            ' The Q2 period is picked on each page's graph, from home and from the node page.
            Dim xml As String = Charts(Post(GraphLink(page, user), user, "ddTimePeriod", "", "Q2-" & Year))
            ' After a picked period the caption shows the quarter unquoted: North has 20 and 2 in
            ' Q2.
            Assert.Contains("<graph caption=""North-Q2-" & Year & """ showNames=""1""><set name=""Units"" value=""20.0000"" color=""#9370D8"" /><set name=""Returns"" value=""2.0000""", xml)
            ' South's empty Q2 cell is drawn as "0".
            Assert.Contains("<graph caption=""South-Q2-" & Year & """ showNames=""1""><set name=""Units"" value=""102.0000"" color=""#9370D8"" /><set name=""Returns"" value=""0""", xml)
        Next
    End Sub

    ''' <summary>Stack Bar: the first drawing of a group of graph code 1, and a picked period on the
    ''' node's page.</summary>
    <Fact>
    Public Sub StackBar_WritesGroupValuesPerNode()
        Dim user As Integer = NewUser("GRAPHSTACK")
        Dim t As Integer() = NewTable(user, 1, True)
        Dim html As String = GetPage(GraphLink("home.aspx", user), user)
        ' Graph code 1 uses the stack-bar chart.
        Assert.Contains("Max_charts/stackbar-chart.swf", html)
        ' One dataset per column, with a value for each node: Units gives North then South, then
        ' Returns.
        Assert.Contains("<category name=""South"" hoverText=""0"" /></categories><dataset seriesName=""Units"" color=""#9370D8""><set value=""" & 10 * CurQ & ".0000""/><set value=""" & 100 + CurQ & ".0000""/></dataset><dataset seriesName=""Returns"" color=""#D87093""><set value=""" & CurQ & ".0000""/>", Charts(html))
        Dim xml As String = Charts(Post(GraphLink("NodalDisplay.aspx?Nodal_Id=" & t(1), user), user, "ddTimePeriod", "", "Q2-" & Year))
        ' On the node page with Q2 picked: Units 20 and 102; Returns 2 and South's empty cell as
        ' 0.
        Assert.Contains("<category name=""South"" hoverText=""0"" /></categories><dataset seriesName=""Units"" color=""#9370D8""><set value=""20.0000""/><set value=""102.0000""/></dataset><dataset seriesName=""Returns"" color=""#D87093""><set value=""2.0000""/><set value=""0""/>", xml)
    End Sub

    <Fact>
    Public Sub NodalDisplayType_KeepsDecimals()
        Dim user As Integer = NewUser("GRAPHDEC")
        Dim t As Integer() = NewTable(user, 2, True)
        ' Only North's current-quarter VALUE1 becomes 7.5.
        Db.Query("UPDATE MMDATA SET VALUE1 = 7.5 WHERE TABLENO = @p0 AND NODE_NO = @p1 AND TIMEPERIOD = @p2", t(0), t(1), "Q" & CurQ & "-" & Year)
        ' The bar display is picked on the node page's graph.
        Dim xml As String = Charts(Post(GraphLink("NodalDisplay.aspx?Nodal_Id=" & t(1), user), user, "ddDisplayType", "3", "Q" & CurQ & "-" & Year))
        Assert.Contains("<dataset seriesName=""Units"" color=""#9370D8""><set value=""7.5000""/>", xml)
    End Sub

    ''' <summary>Both pages: the grid of a monthly table shows the five months around this one, each
    ''' row naming its node.</summary>
    <Fact>
    Public Sub MonthlyGrid_ShowsFiveConsecutiveMonthsWithNamedRows()
        Dim user As Integer = NewUser("GRAPHMONTH")
        ' A monthly table with no quarterly data; its five months are added below for both nodes.
        Dim t As Integer() = NewTable(user, 5, False, "M")
        For k As Integer = -2 To 2
            ' Monthly periods are written as "MM-yyyy", from two months back to two months ahead.
            Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, @p1, 'a', @p2, 1), (@p0, @p1, 'b', @p2 + 1, 2)", t(0), Now.AddMonths(k).ToString("MM-yyyy"), t(1))
        Next
        For Each page As String In {"home.aspx", "NodalDisplay.aspx?Nodal_Id=" & t(1)}
            Dim html As String = GetPage(GraphLink(page, user), user)
            Dim at As Integer = 0
            For k As Integer = -2 To 2
                ' Each search starts just after the last one found, so the five months must appear
                ' in this order. A result of -1 fails the check.
                at = html.IndexOf("'>" & Now.AddMonths(k).ToString("MM-yyyy") & "</td>", at + 1)
                Assert.True(at > 0, page & " " & Now.AddMonths(k).ToString("MM-yyyy"))
            Next
            ' An empty cell would mean a row without its node's name.
            Assert.DoesNotContain("<td ></td>", html)
        Next
    End Sub

    <Fact>
    Public Sub LineChart_PutsEachValueUnderItsYear()
        Dim user As Integer = NewUser("GRAPHLINE")
        Dim t As Integer() = NewTable(user, 4, False, "Y")
        ' A yearly table where only South (t(1) + 1) has values: 124 two years ago and 126 this
        ' year.
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, @p1, 'b', @p3, 124), (@p0, @p2, 'b', @p3, 126)", t(0), CStr(Year - 2), CStr(Year), t(1) + 1)
        Dim xml As String = Charts(GetPage(GraphLink("home.aspx", user), user))
        ' The chart's categories start three years back.
        Assert.Contains("<graph caption=""South""><categories><category name=""" & Year - 3 & """ hoverText=""1"" />", xml)
        ' The five points run from three years back to next year: empty, 124, empty, 126, empty.
        Assert.Contains("anchorSides=""15"" ><set value=""""/><set value=""124.0000""/><set value=""""/><set value=""126.0000""/><set value=""""/></dataset>", xml)
    End Sub

    ''' <summary>Both pages: a group that also holds a column other than VALUE draws the VALUE
    ''' columns alone.</summary>
    <Fact>
    Public Sub PieOfGroupWithOtherColumn_ShowsValueColumns()
        Dim user As Integer = NewUser("GRAPHNAMECOL")
        Dim t As Integer() = NewTable(user, 2, True)
        ' A NAME column joins the same group with graph code 2.
        Db.Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, META_GROUP, GROUP_NAME, GRAPH_TYPE) VALUES (@p0, 'NAME', 'Name', 7, 'Volume', 2)", t(0))
        For Each page As String In {"home.aspx", "NodalDisplay.aspx?Nodal_Id=" & t(1)}
            Dim xml As String = Charts(GetPage(GraphLink(page, user), user))
            ' The pie holds only Units and Returns and closes right after them, so the NAME column
            ' is left out.
            Assert.Contains("showNames=""1""><set name=""Units"" value=""" & 10 * CurQ & ".0000"" color=""#9370D8"" /><set name=""Returns"" value=""" & CurQ & ".0000"" color=""#D87093"" /></graph>", xml)
        Next
    End Sub

    ''' <summary>Both pages: the line chart of a weekly table runs to week 52 of this year, then
    ''' week 01 of the next.</summary>
    <Fact>
    Public Sub WeeklyLineChart_EndsWithWeek52AndNextWeek01()
        Dim user As Integer = NewUser("GRAPHWEEK")
        Dim t As Integer() = NewTable(user, 4, False, "W")
        ' Weekly periods are written as "week-year". Only week 52 holds a value, 5.
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, @p1, 'a', @p2, 5)", t(0), "52-" & Year, t(1))
        For Each page As String In {"home.aspx", "NodalDisplay.aspx?Nodal_Id=" & t(1)}
            Dim xml As String = Charts(GetPage(GraphLink(page, user), user))
            ' The categories end at week 51, week 52, then week 01 of next year.
            Assert.Contains("<category name=""51-" & Year & """ hoverText=""1"" /><category name=""52-" & Year & """ hoverText=""1"" /><category name=""01-" & Year + 1 & """ hoverText=""1"" /></categories>", xml)
            ' Only week 52's point holds a value; the weeks around it are empty.
            Assert.Contains("<set value=""""/><set value=""5.0000""/><set value=""""/></dataset>", xml)
        Next
    End Sub

    <Fact>
    Public Sub NodeMetrics_OpenNodalGridWithPeriodsAndTotals()
        Dim user As Integer = NewUser("GRAPHNODE")
        ' Graph code 5 with data gives a grid link.
        Dim t As Integer() = NewTable(user, 5, True)
        Dim link As String = GraphLink("NodalDisplay.aspx?Nodal_Id=" & t(1), user)
        ' On a node page the link goes to the nodal graph page with ID Grid_7_<table> and carries
        ' the node number.
        Assert.Equal("Graph/MMNodalGraph.aspx?ID=Grid_7_" & t(0) & "&Nodal_Id=" & t(1), link)
        Dim html As String = GetPage(link, user)
        ' The node number is kept in a hidden field on the page.
        Assert.Contains("id=""hdnNodeId"" type=""hidden"" value=""" & t(1) & """", html)
        Assert.Contains(">Q" & CurQ & "-" & Year & "</td>", html)
        Assert.Contains("<td class='TDBorder'>" & 10 * CurQ & ".0000</td><td class='TDBorder'>" & CurQ & ".0000</td></tr>", html)
        ' The totals are the same sums as in the grid display case: 100 + 11·CurQ, and CurQ for
        ' Returns.
        Assert.Contains("<td class='TDShadowBorder'>" & 100 + 11 * CurQ & "</td><td class='TDShadowBorder'>" & CurQ & "</td>", html)
    End Sub

    <Fact>
    Public Sub TableWithoutData_DrawsNoChart()
        Dim user As Integer = NewUser("GRAPHNONE")
        ' Graph code 3 gives a Bar link. The table has no data rows.
        Dim link As String = "Graph/MMGraph.aspx?ID=Bar_7_" & NewTable(user, 3, False)(0)
        GraphLink("home.aspx", user)
        Dim html As String = GetPage(link, user)
        ' With no data the page writes an empty table and only the Cancel button, with no chart.
        Assert.Contains("<div id=""MainDiv""><table ></table><br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel'", html)
    End Sub
End Class
