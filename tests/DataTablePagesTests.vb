''' <summary>
''' Drives the table definition and data entry pages over HTTP, the way a browser and its page
''' script would, against the site given by SiteFixture. NewTable writes a user, a node and a
''' three-column table straight into the database. GetPage and PostBack fetch or submit pages, and
''' Ajax posts to the ajaxpro handler with the method name and the acting user in headers. Many
''' tests load a page or call Grid_Reload or Addrow before the call under test, in the order the
''' page script makes them, and the results are then read back from MMDATA through Db.
''' </summary>
Public Class DataTablePagesTests
    Inherits WebTestBase

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ''' <summary>A new user owning a node and an active, instant table (EDIT_TYPE 1) with NAME (mandatory, 10), VALUE1 (format #) and VALUE2 = VALUE1*2.</summary>
    Private Function NewTable(ByVal name As String, ByRef user As Integer, ByRef node As Integer) As Integer
        ' The new user owns both the node and the table, so owner-only checks in later tests pass
        ' for this user and fail for any other.
        user = NewUser(name)
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Store', 'T', 'A', @p0)", user)
        ' MAX(NODE_NUM) is taken as the id of the node just inserted, which holds while no other
        ' insert into MMNODES comes between the two statements; the same applies to TABLENO below.
        node = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        Db.Query("INSERT INTO MMTABLEDEF (TABLE_NAME, ACTIVE, EDIT_TYPE, TIME_PERIOD, NODE_NO, TABLE_OWNER) VALUES (@p0, 'Y', 1, 'I', @p1, @p2)", name & " stock", node, user)
        Dim tab As Integer = CInt(Db.Scalar("SELECT MAX(TABLENO) FROM MMTABLEDEF"))
        ' Column order NAME, VALUE1, VALUE2 is the order of cells in a saved row string and in the
        ' lists SaveRows sends; VALUE2 is calculated, so VALUE1 3 gives 6.
        Db.Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_MANDATORY, VALID_FORMAT, COLUMN_CALC) VALUES " &
                 "(@p0, 'NAME', 'Name', 10, 'Y', NULL, NULL), (@p0, 'VALUE1', 'Amount', 8, 'N', '#', NULL), (@p0, 'VALUE2', 'Double', 8, 'N', NULL, 'VALUE1*2')", tab)
        Return tab
    End Function

    ''' <summary>Calls an AjaxMethod as the page script does: a POST to the ajaxpro handler; gives back the value.</summary>
    Private Function Ajax(ByVal type As String, ByVal method As String, ByVal user As Integer, ByVal args As Object) As String
        Dim json As New JavaScriptSerializer
        ' The handler path is ajaxpro/, then the type string, then .ashx, so Grid posts to
        ' ajaxpro/DataGridDataEntry_DataGridDataEntry,Web.DataGridDataEntry.ashx.
        Dim req As New HttpRequestMessage(HttpMethod.Post, "ajaxpro/" & type & ".ashx")
        ' X-Test-User carries the id of the user the call is made as, and X-AjaxPro-Method names
        ' the method on the type.
        req.Headers.Add("X-Test-User", user.ToString)
        req.Headers.Add("X-AjaxPro-Method", method)
        ' The anonymous object becomes a JSON object whose property names are the server method's
        ' parameter names.
        req.Content = New StringContent(json.Serialize(args))
        ' .Result blocks until the reply arrives, which keeps each test's calls in sequence; any
        ' status other than 200 fails the test here.
        Dim r As HttpResponseMessage = Http.SendAsync(req).Result
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        ' Only the value member of the JSON reply is returned, as text, so a numeric result comes
        ' back as "1" or "0".
        Return json.Deserialize(Of Dictionary(Of String, Object))(r.Content.ReadAsStringAsync().Result)("value").ToString
    End Function

    ''' <summary>
    ''' ajaxpro type strings: the type name, a comma, then the assembly. Grid serves the data entry
    ''' grid and Summary the summary page.
    ''' </summary>
    Private Const Grid As String = "DataGridDataEntry_DataGridDataEntry,Web.DataGridDataEntry"
    Private Const Summary As String = "DataGridDataEntry_DataSummary,Web.DataGridDataEntry"

    ''' <summary>The grid script's calls on a table of NewTable: New row, Save (cells joined by |) and reload.</summary>
    Private Function AddRow(ByVal user As Integer, ByVal node As Integer, ByVal tab As Integer, ByVal rowCount As Integer) As String
        ' RowCount is the number of rows the grid holds before the new one, so after RowCount 0
        ' and then 1 the reply's new row has id 2.
        Return Ajax(Grid, "Addrow", user, New With {.Table_No = tab, .intEditType = 1, .intOwnedBY = user, .Nodeno = node, .RowCount = rowCount})
    End Function

    Private Function SaveRows(ByVal user As Integer, ByVal node As Integer, ByVal tab As Integer, ByVal cells As String) As String
        ' strCellVal gives each row's three cells in column order, each cell followed by a bar, so
        ' "Bolts|3.5||Nuts|4|" is two rows with VALUE2 empty. The lists give each column's format
        ' (only VALUE1 has #), type, mandatory flag and field kind.
        Return Ajax(Grid, "SaveData", user, New With {.strCellVal = cells, .Table_No = tab, .Node_No = node, .FormatList = ",#,", .TypeList = "ed,ed,ed", .MandList = "Y,N,N", .FieldList = "FT,FT,FT", .Tperiod = "I"})
    End Function

    Private Function ReloadGrid(ByVal user As Integer, ByVal node As Integer, ByVal tab As Integer) As String
        ' An empty TimePeriod and IncludeComplete 0 ask for the node's rows as grid XML; tests
        ' call it before Addrow or Save, as the page does on load.
        Return Ajax(Grid, "Grid_Reload", user, New With {.TimePeriod = "", .NodeNo = node, .Table_No = tab, .IncludeComplete = 0, .intEditType = 1, .intOwnedBY = user})
    End Function

    <Fact>
    Public Sub Datasheet_OpensAndValidatesEntries()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("SHEETUSER", user, node)
        ' The page must render the column label and wire VALUE1's box to ColumnChange, the script
        ' call that leads to Column_Validation.
        Dim html As String = GetPage("Table/TestforDatasheet.aspx?TableNo=" & tab, user)
        Assert.Contains("Amount", html)
        Assert.Contains("ColumnChange(this, 'VALUE1')", html)
        ' check posts one entry for one column and returns the reply: either an error text or the
        ' entry as formatted.
        Dim check = Function(col As String, text As String) Ajax("Table_TestforDatasheet,Web.Table", "Column_Validation", user, New With {.tabNo = tab, .ColumnName = col, .CtrlText = text})
        ' Each rule is hit alone: letters against #, 13 characters against NAME's maximum of 10,
        ' and an empty mandatory NAME; a valid 3.5 comes back formatted with two decimals as 3.50.
        Assert.StartsWith("Error: Entry does not match format", check("VALUE1", "abc"))
        Assert.StartsWith("Error: Entry exceeds maximum length", check("NAME", "much too long"))
        Assert.StartsWith("Error: Mandatory", check("NAME", ""))
        Assert.Equal("3.50", check("VALUE1", "3.5"))
    End Sub

    ''' <summary>A column with no maximum length and a mask with quoted text, on both data sheet pages: the text goes in its place; left empty it passes.</summary>
    <Theory>
    <InlineData("Table_TestforDatasheet,Web.Table")>
    <InlineData("Table_Editdatasheet,Web.Table")>
    Public Sub Datasheets_FormatQuotedMasksAndLetOptionalEntriesBeEmpty(ByVal page As String)
        Dim user, node As Integer
        Dim tab As Integer = NewTable("MASKUSER", user, node)
        ' VB's doubled quotes store NN"X"N, a mask whose quoted X is literal text, and
        ' COLUMN_MAXLEN is NULL.
        Db.Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_MANDATORY, VALID_FORMAT) VALUES (@p0, 'CODE', 'Code', NULL, 'N', 'NN""X""N')", tab)
        Dim check = Function(text As String) Ajax(page, "Column_Validation", user, New With {.tabNo = tab, .ColumnName = "CODE", .CtrlText = text})
        ' 12X3 fits the mask with the X in its place and comes back unchanged; an empty entry for
        ' the optional column gives an empty reply, not a format error.
        Assert.Equal("12X3", check("12X3"))
        Assert.Equal("", check(""))
    End Sub

    <Fact>
    Public Sub Editdatasheet_KeepsEntriesForANodeNotListed()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("SUBGRIDUSER", user, node)
        ' NodeNo -1 with ID a opens the page for a node not in the list; StoreSubGrid with the
        ' same tid and node must then succeed, shown by its empty reply.
        GetPage("Table/Editdatasheet.aspx?TableNo=" & tab & "&NodeNo=-1&TimePeriod=I&ID=a", user)
        Assert.Equal("", Ajax("Table_Editdatasheet,Web.Table", "StoreSubGrid", user, New With {.tabno = tab, .tid = "a", .TP = "I", .ColName = "NAME", .ColValue = "A", .nodeno = "-1"}))
    End Sub

    <Fact>
    Public Sub DataGridDataEntry_AddsSavesAndReloadsRows()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("GRIDUSER", user, node)
        Assert.Contains("GRIDUSER stock -- Data Maintenance", GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user))
        ' Two Addrow calls with RowCount 0 and then 1 give two blank rows; the second reply must
        ' hold row 2 and no ownership error, as this user owns the table.
        AddRow(user, node, tab, 0)
        Dim added As String = AddRow(user, node, tab, 1)
        Assert.Contains("<row id=""2"">", added)
        Assert.DoesNotContain("does not belong to you", added)
        ' Cell(2,2) is row 2, column 2: the abc in Nuts' VALUE1 fails format #, while the first
        ' row's 3.5 passes.
        Assert.Equal("* Error::Cell(2,2):Entry does not match format #", SaveRows(user, node, tab, "Bolts|3.5||Nuts|abc|"))
        Assert.Equal("", SaveRows(user, node, tab, "Bolts|3.5||Nuts|4|"))
        ' Both rows are stored under the table's node with time period I.
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0 AND NODE_NO = @p1 AND TIMEPERIOD = 'I'", tab, node))
        Dim reload As String = ReloadGrid(user, node, tab)
        ' The reload shows stored numbers with four decimals, so 4 appears as 4.0000.
        Assert.Contains("<cell>Nuts</cell><cell>4.0000</cell>", reload)
        ' A save after the reload must change Bolts' stored VALUE1 from 3.5 to 5.
        Assert.Equal("", SaveRows(user, node, tab, "Bolts|5||Nuts|4|"))
        Assert.Equal(5D, CDec(Db.Scalar("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND NAME = 'Bolts'", tab)))
    End Sub

    <Fact>
    Public Sub DataSummary_PagesFiltersAndDeletesRows()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("SUMUSER", user, node)
        For i As Integer = 1 To 12
            ' Twelve rows named Item1 to Item12, with ID and VALUE1 both set to i.
            Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME, VALUE1) VALUES (@p0, 'I', @p1, @p2, @p3, @p1)", tab, i, node, "Item" & i)
        Next
        Dim html As String = GetPage("DataGridDataEntry/DataSummary.aspx?TabNo=" & tab, user)
        ' With ten rows a page, twelve rows need two pages, so the page must offer PageChange(2)
        ' as well as a filter box for each column.
        Assert.Contains("PageChange(2)", html)
        Assert.Contains("class=""mmfilter"" title=""VALUE1""", html)
        ' Page 2 holds the rows after the first ten, so Item12 is there and Item1 is not; the
        ' field type list starts with chk for the checkbox column ahead of the three data columns.
        Dim page2 As String = Ajax(Summary, "Ajax_PageChange", user, New With {.Cur_page = "2", .Tot_page = "2", .strFieldTypeList = "chk,FT,FT,FT", .Pagesize = 10})
        Assert.Contains("<cell>Item12</cell>", page2)
        Assert.DoesNotContain("<cell>Item1</cell>", page2)
        Dim found As String = Ajax(Summary, "Ajax_OnFilter", user, New With {.Table_No = tab, .ColumnList = "NAME,VALUE1,VALUE2", .TimePeriod = "", .NodeNo = 0, .IncludeComplete = "0",
                                   .FilterFieldList = "NAME", .FilterValueList = "Item1", .pageSize = 10, .FieldTypeList = "chk,FT,FT,FT"})
        ' Item1, Item10, Item11 and Item12 all contain Item1, so the count after the [##]
        ' separator is 4.
        Assert.EndsWith("[##]4", found)
        ' Row 2 of page 1 is expected to be Item10, as the checks below show: one row gone,
        ' leaving 11, and no Item10 left.
        Assert.Equal("0", Ajax(Summary, "Ajax_OnDelete", user, New With {.strDeleteRow = "2", .Cur_page = 1, .pageSize = 10, .intTabNo = tab}))
        Assert.Equal(11L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", tab))
        Assert.Equal(0L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0 AND NAME = 'Item10'", tab))
    End Sub

    <Fact>
    Public Sub GroupOrderNo_ChangesAColumnsGroupUnlessTheOrderIsTaken()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("GROUPUSER", user, node)
        ' The synopsis gives the definition page a known text for its textarea.
        Db.Query("UPDATE MMTABLEDEF SET SYNOPSIS = 'Parts in store' WHERE TABLENO = @p0", tab)
        ' The page must fill its controls from MMTABLEDEF: the name, time period I, the synopsis
        ' and edit type 1 selected.
        Dim html As String = GetPage("Table/DataTableDefinition.aspx?RefNo=" & tab, user)
        Assert.Contains("value=""GROUPUSER stock""", html)
        Assert.Contains("selected=""selected"" value=""I""", html)
        Assert.Contains("Parts in store</textarea>", html)
        Assert.Contains("selected=""selected"" value=""1""", html)
        ' setGroup sends no table number, so the table it changes is the one named by the pages
        ' opened just before.
        Assert.Contains("value=""VALUE1""", GetPage("Table/GroupOrderNo.aspx?Item=VALUE1", user))
        ' setGroup asks for a column to get a group name with order 1; the reply is 1 when the
        ' change is made and 0 when it is refused.
        Dim setGroup = Function(col As String, group As String) Ajax("Table_GroupOrderNo,Web.Table", "Ajax_UpdateSharedTable", user, New With {.ColumnName = col, .Groupname = group, .Grouporder = "1"})
        ' Order 1 is accepted for NAME in Main and for VALUE1 in Main, but refused for VALUE1 in
        ' Other; the page check below shows VALUE1 ends in Main with order 1 and no trace of
        ' Other.
        Assert.Equal("1", setGroup("NAME", "Main"))
        Assert.Equal("0", setGroup("VALUE1", "Other"))
        Assert.Equal("1", setGroup("VALUE1", "Main"))
        html = GetPage("Table/DataTableDefinition.aspx?RefNo=" & tab, user)
        Assert.Contains("<a href=""GroupOrderNo.aspx?Item=VALUE1"" target=""_blank"">VALUE1</a></td><td>Main</td><td>1</td>", html)
        Assert.DoesNotContain("Other", html)
        ' Without RefNo the page opens for a new table and must still show the edit mode list.
        Assert.Contains("drpDataEditMode", GetPage("Table/DataTableDefinition.aspx", user))
    End Sub

    <Fact>
    Public Sub RowCalculation_WorksOutCalculatedColumns()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("CALCUSER", user, node)
        ' Two rows with VALUE1 3 and 4 and VALUE2 empty.
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME, VALUE1) VALUES (@p0, 'I', 'a', @p1, 'A', 3), (@p0, 'I', 'b', @p1, 'B', 4)", tab, node)
        ' The postback selects the table and presses Calculate, as the form would.
        Dim r As HttpResponseMessage = PostBack("Table/RowCalc.aspx", user, New Dictionary(Of String, String) From {{"drpTabNo", tab.ToString}, {"btnCalc", "Calculate"}})
        Assert.Contains("2 rows calculated.", r.Content.ReadAsStringAsync().Result)
        ' VALUE2 = VALUE1*2, so row b with 4 gets 8.
        Assert.Equal(8D, CDec(Db.Scalar("SELECT VALUE2 FROM MMDATA WHERE TABLENO = @p0 AND ID = 'b'", tab)))
        GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user)
        ' RowId 1 is the first stored row, ID a, and ColId 1 is VALUE1, counting NAME as 0;
        ' setting 10 returns 1 and stores VALUE2 20 on row a.
        Assert.Equal("1", Ajax(Grid, "CellCalculation", user, New With {.TableNO = tab, .RowId = 1, .ColId = 1, .Column_Name = "VALUE1", .Value = "10", .Format = "#"}))
        Assert.Equal(20D, CDec(Db.Scalar("SELECT VALUE2 FROM MMDATA WHERE TABLENO = @p0 AND ID = 'a'", tab)))
    End Sub

    <Fact>
    Public Sub TestPage_ListsTheUsersTablesAndOpensOne()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("LISTTABUSER", user, node)
        Assert.Contains(">LISTTABUSER stock</option>", GetPage("Test.aspx", user))
        ' Display posts the chosen table and answers with a redirect, whose Location must end with
        ' the grid page for that table.
        Dim r As HttpResponseMessage = PostBack("Test.aspx", user, New Dictionary(Of String, String) From {{"drpTabNo", tab.ToString}, {"btnDisplay", "Display"}})
        Dim target As String = r.Headers.Location.OriginalString
        Assert.EndsWith("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, target)
        ' The leading slash is trimmed from the location, as GetPage takes relative paths.
        Assert.Contains("LISTTABUSER stock -- Data Maintenance", GetPage(target.TrimStart("/"c), user))
    End Sub

    <Fact>
    Public Sub DataGridDataEntry_GivesRowsSavedTogetherTheirOwnIds()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("IDUSER", user, node)
        GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user)
        Dim cells As New List(Of String)
        ' Ten Addrow calls, RowCount 0 to 9, match the ten rows of cells, each RowN|N| with VALUE2
        ' empty.
        For i As Integer = 1 To 10
            AddRow(user, node, tab, i - 1)
            cells.Add("Row" & i & "|" & i & "|")
        Next
        ' save joins the rows with a bar, giving Row1|1||Row2|2|..., and is called twice on the
        ' same list.
        Dim save = Function() SaveRows(user, node, tab, String.Join("|", cells))
        Assert.Equal("", save())
        ' Ten distinct IDs show that rows saved in one call each get an ID of their own.
        Assert.Equal(10L, Db.Scalar("SELECT COUNT(DISTINCT ID) FROM MMDATA WHERE TABLENO = @p0", tab))
        ReloadGrid(user, node, tab)
        ' After the reload, the third row's VALUE1 is changed to 33; exactly one stored row may
        ' then hold 33.
        cells(2) = "Row3|33|"
        Assert.Equal("", save())
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0 AND VALUE1 = 33", tab))
    End Sub

    ''' <summary>The script's New row: Addrow gives back the saved rows first, whose boxes keep what was typed; Save stores both rows.</summary>
    <Fact>
    Public Sub DataGridDataEntry_SavesWhatWasTypedBeforeNewRow()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("NEWROWUSER", user, node)
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME, VALUE1) VALUES (@p0, 'I', 'a', @p1, 'A', 3)", tab, node)
        ' The reload puts stored row a on the grid before Addrow, as the page does on load.
        ReloadGrid(user, node, tab)
        Dim added As String = AddRow(user, node, tab, 1)
        Assert.Contains("<row id=""1""><cell>A</cell>", added)
        Assert.Contains("<row id=""2""><cell></cell>", added)
        ' A|7||B|2| changes row a's VALUE1 from 3 to 7 and adds row B with 2.
        Assert.Equal("", SaveRows(user, node, tab, "A|7||B|2|"))
        Assert.Equal(7D, CDec(Db.Scalar("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND ID = 'a'", tab)))
        Assert.Equal(2D, CDec(Db.Scalar("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND NAME = 'B'", tab)))
    End Sub

    ''' <summary>The script on a change of VALUE1 in a saved row, with a new row added: CellCalculation, then Grid_Reload and Addrow again show the new VALUE2, which Save keeps.</summary>
    <Fact>
    Public Sub DataGridDataEntry_ShowsAndSavesTheRecalculatedCell()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("RECALCUSER", user, node)
        ' Row a starts out consistent: VALUE1 3 and VALUE2 6.
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME, VALUE1, VALUE2) VALUES (@p0, 'I', 'a', @p1, 'A', 3, 6)", tab, node)
        ReloadGrid(user, node, tab)
        AddRow(user, node, tab, 1)
        ' CellCalculation answers 1 for the new VALUE1 of 10.00 on row 1.
        Assert.Equal("1", Ajax(Grid, "CellCalculation", user, New With {.TableNO = tab, .RowId = 1, .ColId = 1, .Column_Name = "VALUE1", .Value = "10.00", .Format = "#"}))
        ReloadGrid(user, node, tab)
        ' The second Addrow reply must show row a as 10.0000 and 20.0000 ahead of the new row 2.
        Assert.Contains("<cell>A</cell><cell>10.0000</cell><cell>20.0000</cell></row><row id=""2"">", AddRow(user, node, tab, 1))
        ' Saving row a with the values shown plus a row B keeps VALUE2 at 20, with two rows in
        ' all.
        Assert.Equal("", SaveRows(user, node, tab, "A|10.00|20.0000|B|1|"))
        Assert.Equal(20D, CDec(Db.Scalar("SELECT VALUE2 FROM MMDATA WHERE TABLENO = @p0 AND ID = 'a'", tab)))
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", tab))
    End Sub

    <Fact>
    Public Sub DataSummary_ShowAllPostsBackTheGridAndListsEveryRow()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("SHOWALLUSER", user, node)
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME) VALUES (@p0, 'I', 'a', @p1, 'Alpha'), (@p0, 'I', 'b', @p1, 'Beta')", tab, node)
        ' hdnXmlString carries the grid as the page holds it, here only Alpha; Show all must still
        ' list every stored row.
        Dim r As HttpResponseMessage = PostBack("DataGridDataEntry/DataSummary.aspx?TabNo=" & tab, user, New Dictionary(Of String, String) From {{"hdnXmlString", "<rows><row id=""1""><cell>0</cell><cell>Alpha</cell></row></rows>"}, {"btnShowAll", "Show all"}})
        ' The postback answers 302 Found; the page it points to is fetched and HTML-decoded, so
        ' the XML cells embedded in it can be matched as text.
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Dim html As String = WebUtility.HtmlDecode(GetPage(r.Headers.Location.OriginalString.TrimStart("/"c), user))
        Assert.Contains("<cell>Alpha</cell>", html)
        Assert.Contains("<cell>Beta</cell>", html)
    End Sub

    <Fact>
    Public Sub TestPage_RowCalculationOpensRowCalc()
        Dim user As Integer = NewUser("ROWCALCLINKUSER")
        ' Button1 posts with no table chosen; the redirect must lead to the RowCalc page,
        ' recognised by its btnCalc control.
        Dim r As HttpResponseMessage = PostBack("Test.aspx", user, New Dictionary(Of String, String) From {{"Button1", "Row calculation"}})
        Assert.Contains("btnCalc", GetPage(r.Headers.Location.OriginalString.TrimStart("/"c), user))
    End Sub

    <Fact>
    Public Sub DataSummary_DeletesNoRowOfATableTheUserMayNotEdit()
        Dim owner, node As Integer
        Dim tab As Integer = NewTable("DELOWNER", owner, node)
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME) VALUES (@p0, 'I', 'a', @p1, 'Alpha')", tab, node)
        Dim other As Integer = NewUser("DELOTHER")
        GetPage("DataGridDataEntry/DataSummary.aspx?TabNo=" & tab, other)
        ' The reply is not checked, only that the owner's row is still there afterwards.
        Ajax(Summary, "Ajax_OnDelete", other, New With {.strDeleteRow = "1", .Cur_page = 1, .pageSize = 10, .intTabNo = tab})
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", tab))
    End Sub

    ''' <summary>Another user's save of an owner-only table is refused; the owner's save keeps the calculated cell.</summary>
    <Fact>
    Public Sub DataGridDataEntry_SavesNoCellTheUserMayNotEdit()
        Dim owner, node As Integer
        Dim tab As Integer = NewTable("SAVEOWNER", owner, node)
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME, VALUE1, VALUE2) VALUES (@p0, 'I', 'a', @p1, 'A', 3, 6)", tab, node)
        Dim other As Integer = NewUser("SAVEOTHER")
        ReloadGrid(other, node, tab)
        ' After the other user's reload, that user's save of one row is refused with the ownership
        ' error.
        Assert.Equal("ERROR: This does not belong to you.", SaveRows(other, node, tab, "A|9|"))
        ReloadGrid(owner, node, tab)
        ' The owner sends 99 for VALUE2, but the stored VALUE2 stays 6 while VALUE1 4 is kept, so
        ' the calculated column is not taken from the input.
        Assert.Equal("", SaveRows(owner, node, tab, "A|4|99"))
        Assert.Equal(4D, CDec(Db.Scalar("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0", tab)))
        Assert.Equal(6D, CDec(Db.Scalar("SELECT VALUE2 FROM MMDATA WHERE TABLENO = @p0", tab)))
    End Sub

    <Fact>
    Public Sub DataPages_TakeAColumnWithoutMaximumLength()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("NOMAXUSER", user, node)
        ' With VALUE1's maximum length NULL, the summary's Column_Validation must still answer,
        ' here with an empty reply for 3.5, and both pages must render.
        Db.Query("UPDATE MMCOLUMNDEF SET COLUMN_MAXLEN = NULL WHERE TABLENO = @p0 AND COLUMN_NAME = 'VALUE1'", tab)
        Assert.Equal("", Ajax(Summary, "Column_Validation", user, New With {.tabNo = tab, .ColumnName = "VALUE1", .CtrlText = "3.5"}))
        Assert.Contains("Amount", GetPage("DataGridDataEntry/DataSummary.aspx?TabNo=" & tab, user))
        Assert.Contains("Amount", GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user))
    End Sub

    ''' <summary>A literal in quotes amid the format: an entry is accepted and shown with it, and so is a value stored without it.</summary>
    <Fact>
    Public Sub DataGridDataEntry_ValidatesQuotedFormatsAndTimes()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("QUOTEUSER", user, node)
        ' check calls the grid's ajax_ValidEntry with a text, a format and a type; the reply is
        ' either the formatted text or an error.
        Dim check = Function(txt As String, format As String, type As String) Ajax(Grid, "ajax_ValidEntry", user, New With {.txt = txt, .format = format, .type = type})
        ' The format N"-"NN takes 1-23 with the dash in its place and returns it unchanged, while
        ' type T with HH:MM rejects 25:99.
        Assert.Equal("1-23", check("1-23", "N""-""NN", "FT"))
        Assert.Equal("Entry does not match format HH:MM", check("25:99", "HH:MM", "T"))
        ' Once NAME has that format, a stored 123 without the dash must be shown in the grid as
        ' 1-23.
        Db.Query("UPDATE MMCOLUMNDEF SET VALID_FORMAT = 'N""-""NN' WHERE TABLENO = @p0 AND COLUMN_NAME = 'NAME'", tab)
        Db.Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, NAME) VALUES (@p0, 'I', 'a', @p1, '123')", tab, node)
        Assert.Contains("<cell>1-23</cell>", ReloadGrid(user, node, tab))
    End Sub

    <Fact>
    Public Sub DataGridDataEntry_AddsARowToATableOfNodeRows()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("NODEROWUSER", user, node)
        ' With EDIT_TYPE 2 the table holds node rows; Addrow with intEditType 2 and RowCount 0
        ' must still give row 1, and Save stores one row.
        Db.Query("UPDATE MMTABLEDEF SET EDIT_TYPE = 2 WHERE TABLENO = @p0", tab)
        GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user)
        Assert.Contains("<row id=""1"">", Ajax(Grid, "Addrow", user, New With {.Table_No = tab, .intEditType = 2, .intOwnedBY = user, .Nodeno = node, .RowCount = 0}))
        Assert.Equal("", SaveRows(user, node, tab, "Bolts|3|"))
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", tab))
    End Sub

    <Fact>
    Public Sub DataGridDataEntry_SkipsAnEmptyRowBetweenFilledRows()
        Dim user, node As Integer
        Dim tab As Integer = NewTable("GAPUSER", user, node)
        GetPage("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & tab, user)
        ' Three rows are added so that the save can carry three rows.
        For i As Integer = 0 To 2
            AddRow(user, node, tab, i)
        Next
        ' A|1|||||B|2| is three rows of three cells with the middle row empty; it must be skipped
        ' without an error, though NAME is mandatory, and B still stored.
        Assert.Equal("", SaveRows(user, node, tab, "A|1|||||B|2|"))
        Assert.Equal(2D, CDec(Db.Scalar("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND NAME = 'B'", tab)))
    End Sub
End Class
