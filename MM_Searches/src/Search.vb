' Builds text SQL searches over node, document, table-definition, user, node-type, document-class
' and data records, and returns each result as a DataTable. The constructor picks an Oracle or SQL
' Server helper and records the provider name. Each query method passes that name into a new
' DataRequest and hands the request to the shared helper's ExecuteDataTable. Search words and
' dates have their quotes doubled by EscapeSql before they go into LIKE and BETWEEN literals, and
' caller-supplied ID lists are checked by CheckInList before they are pasted into IN clauses.
' Helper functions turn DataTable columns into ArrayLists and ArrayLists into comma-joined lists,
' so the rows of one search can feed the ID list of the next.
Imports MM_DataRequest
Imports System.Text.RegularExpressions
Public Class Search
    Implements IDisposable
    ''' <summary>
    ''' Declared without a type, so it holds an Object and every member call on it, such as
    ''' ConnectionString and ExecuteDataTable, is bound at run time against whichever helper the
    ''' constructor created.
    ''' </summary>
    Private _Helper
    ''' <summary>
    ''' Provider name passed into every DataRequest this class builds; set only by the constructor.
    ''' </summary>
    Private _Provider As String
    Sub New(ByVal Provider As String, ByVal connection As String)


        ' Only the exact strings "Oracle" and "SqlServer" are matched, case included; any other
        ' value leaves both _Provider and _Helper unset.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien; LIKE wildcards such as % and _ are left untouched.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the list unchanged when it is null or empty, otherwise requires it to be a
    ''' comma-separated list of numbers or single-quoted strings and throws ArgumentException when
    ''' it is not.
    ''' </summary>
    Private Function CheckInList(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Return value
        ' Each item is an optionally negative integer or decimal, or a quoted string whose inner
        ' quotes are doubled, with spaces, tabs or line breaks allowed around each item; e.g. "1,
        ' 2.5,'a''b'" passes while "1;2" or "1 2" throws.
        If Not Regex.IsMatch(value, "^[ \t\r\n]*(?:-?[0-9]+(?:\.[0-9]+)?|'(?:[^']|'')*')[ \t\r\n]*(?:,[ \t\r\n]*(?:-?[0-9]+(?:\.[0-9]+)?|'(?:[^']|'')*')[ \t\r\n]*)*\z") Then
            Throw New ArgumentException("Invalid list of values.")
        End If
        Return value
    End Function

    ''' <summary>
    ''' Finds nodes whose description contains the search word, limited to status A and to the node
    ''' numbers in NodeList.
    ''' </summary>
    Function Match_Node_Result(ByVal NodeList As String, ByVal SearchWord As String) As DataTable
        ' Validation runs before any SQL is built, so a bad list throws without reaching the
        ' database.
        NodeList = CheckInList(NodeList)
        Dim dt As New DataTable
        Dim sCommand As String = ""
        Dim NodReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,SYNOPSIS"
        sCommand += " FROM MMNODES WHERE NODE_DESC LIKE '%" & SearchWord & "%' AND NODE_STATUS='A' AND NODE_NUM IN("
        sCommand += NodeList & ")"
        NodReq.RequestCommand = sCommand
        NodReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(NodReq)
        Return dt
    End Function
    ''' <summary>
    ''' Advanced node search: the description match always applies, and the status, owner and date
    ''' filters are added only when their arguments ask for them.
    ''' </summary>
    Function Match_Node_AdvResult(ByVal NodeList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean, _
    ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, ByVal FDate As String, ByVal SDate As String) As DataTable
        NodeList = CheckInList(NodeList)
        Dim dt As New DataTable
        Dim sCommand As String = ""
        Dim NodReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        FDate = EscapeSql(FDate)
        SDate = EscapeSql(SDate)
        sCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,SYNOPSIS"
        sCommand += " FROM MMNODES WHERE NODE_DESC LIKE '%" & SearchWord & "%'"
        ' When IncludeDeleted is True no status condition is added, so nodes of every status can
        ' match.
        If IncludeDeleted = False Then sCommand += " AND NODE_STATUS='A'"
        ' An OwnedBy of zero or less adds no owner filter.
        If OwnedBy > 0 Then sCommand += "AND OWNED_BY=" & OwnedBy
        ' The date range is applied only when both bounds are non-empty; supplying just one bound
        ' adds no date condition at all.
        If FDate <> "" And SDate <> "" Then
            ' CREATE_DATE is cast to an 11-character string and back to smalldatetime, which keeps
            ' only the date part, so BETWEEN compares whole days against the caller's date
            ' strings.
            sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sCommand += " AND NODE_NUM IN("
        sCommand += NodeList & ")"
        ' SQL gives AND priority over OR, so the result is nodes matching the description branch
        ' or the parenthesised synopsis branch, each carrying its own copy of the status, owner,
        ' date and NODE_NUM filters.
        If SearchSynopsis = True Then
            sCommand += "OR (SYNOPSIS LIKE '%" & SearchWord & "%'"
            If IncludeDeleted = False Then sCommand += " AND NODE_STATUS='A'"
            If OwnedBy > 0 Then sCommand += "AND OWNED_BY=" & OwnedBy
            If FDate <> "" And SDate <> "" Then
                sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
            End If
            sCommand += " AND NODE_NUM IN("
            sCommand += NodeList & "))"
        End If
        NodReq.RequestCommand = sCommand
        NodReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(NodReq)
        Return dt
    End Function

    ''' <summary>
    ''' Matches documents by description or by reference, skipping status D. Because AND binds
    ''' tighter than OR, each branch repeats the status and NODE_NUM conditions. Here the list holds
    ''' node numbers, not document numbers.
    ''' </summary>
    Function Match_Doc_Result(ByVal DocList As String, ByVal SearchWord As String) As DataTable
        DocList = CheckInList(DocList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim DocReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,DOC_STATUS,VERSION,SYNOPSIS"
        sCommand += " FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND NODE_NUM IN(" & _
        DocList & ") OR (DOC_REF LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' "
        sCommand += "AND NODE_NUM IN("
        sCommand += DocList & "))"
        DocReq.RequestCommand = sCommand
        DocReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DocReq)
        Return dt
    End Function

    ''' <summary>
    ''' Same description-or-reference match as Match_Doc_Result, but the list is compared with
    ''' DOC_NO, so callers pass document numbers instead of node numbers.
    ''' </summary>
    Function Match_Doc_SpecResult(ByVal DocList As String, ByVal SearchWord As String) As DataTable
        DocList = CheckInList(DocList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim DocReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,DOC_STATUS,VERSION,SYNOPSIS"
        sCommand += " FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND DOC_NO IN(" & _
        DocList & ") OR (DOC_REF LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' "
        sCommand += "AND DOC_NO IN("
        sCommand += DocList & "))"
        DocReq.RequestCommand = sCommand
        DocReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DocReq)
        Return dt
    End Function

    ''' <summary>
    ''' Builds up to three OR branches, one each for description, reference and, when SearchSynopsis
    ''' is True, synopsis. Each branch repeats the optional status, owner and date filters and the
    ''' NODE_NUM list. For documents the owner argument is compared with CREATED_BY.
    ''' </summary>
    Function Match_Doc_AdvResult(ByVal DocList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean, _
     ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, ByVal FDate As String, ByVal SDate As String) As DataTable
        DocList = CheckInList(DocList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim DocReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        FDate = EscapeSql(FDate)
        SDate = EscapeSql(SDate)
        sCommand = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,DOC_STATUS,VERSION,SYNOPSIS"
        sCommand += " FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%'"
        If IncludeDeleted = False Then sCommand += " AND DOC_STATUS <>'D'"
        If OwnedBy > 0 Then sCommand += "AND CREATED_BY=" & OwnedBy
        If FDate <> "" And SDate <> "" Then
            sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sCommand += " AND NODE_NUM IN("
        sCommand += DocList & ") "
        ' The reference branch opens a parenthesis that is closed together with its IN list two
        ' lines further down.
        sCommand &= "OR (DOC_REF LIKE '%" & SearchWord & "%' "
        If IncludeDeleted = False Then sCommand += " AND DOC_STATUS <>'D'"
        If OwnedBy > 0 Then sCommand += "AND CREATED_BY=" & OwnedBy
        If FDate <> "" And SDate <> "" Then
            sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sCommand += " AND NODE_NUM IN("
        sCommand += DocList & ")) "
        ' The synopsis branch is optional; without it only description and reference matches are
        ' returned.
        If SearchSynopsis = True Then
            sCommand &= "OR (SYNOPSIS LIKE '%" & SearchWord & "%' "
            If IncludeDeleted = False Then sCommand += " AND DOC_STATUS <>'D'"
            If OwnedBy > 0 Then sCommand += "AND CREATED_BY=" & OwnedBy
            If FDate <> "" And SDate <> "" Then
                sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND '" & SDate & "'"
            End If
            sCommand += " AND NODE_NUM IN("
            sCommand += DocList & "))"
        End If
        DocReq.RequestCommand = sCommand
        DocReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DocReq)
        Return dt
    End Function

    ''' <summary>
    ''' Returns active table definitions whose name contains the word and whose NODE_NO is in the
    ''' list.
    ''' </summary>
    Function Match_Tab_Result(ByVal TabList As String, ByVal SearchWord As String) As DataTable
        TabList = CheckInList(TabList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim TabReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        sCommand += " FROM MMTABLEDEF WHERE TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y' AND NODE_NO IN("
        sCommand += TabList & ")"
        ' This OR branch carries no list condition, so any active table marked sharable with a
        ' matching name is returned whatever node it belongs to.
        sCommand += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y')"
        TabReq.RequestCommand = sCommand
        TabReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(TabReq)
        Return dt
    End Function

    ''' <summary>
    ''' Same as Match_Tab_Result except the list is compared with TABLENO, so callers pass table
    ''' numbers rather than node numbers.
    ''' </summary>
    Function Match_Tab_SpecResult(ByVal TabList As String, ByVal SearchWord As String) As DataTable
        TabList = CheckInList(TabList)

        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim TabReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        sCommand += " FROM MMTABLEDEF WHERE TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y' AND TABLENO IN("
        sCommand += TabList & ")"
        sCommand += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y')"
        TabReq.RequestCommand = sCommand
        TabReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(TabReq)
        Return dt
    End Function

    ''' <summary>
    ''' Matches users whose code or name contains the word; no list restriction is applied.
    ''' </summary>
    Function Match_User_SpecResult(ByVal SearchWord As String) As DataTable
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim UsrReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT USER_ID,USER_NAME,USER_CODE"
        sCommand += " FROM MMUSER WHERE USER_CODE LIKE '%" & SearchWord & "%' "
        sCommand += "OR (USER_NAME LIKE '%" & SearchWord & "%')"
        UsrReq.RequestCommand = sCommand
        UsrReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(UsrReq)
        Return dt
    End Function

    ''' <summary>
    ''' Matches node types whose code or description contains the word, across all node types.
    ''' </summary>
    Function Match_NodeType_SpecResult(ByVal SearchWord As String) As DataTable
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim NodTypReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT TYPE_CODE,TYPE_DESC"
        sCommand += " FROM MMNODETYPE WHERE TYPE_CODE LIKE '%" & SearchWord & "%' "
        sCommand += "OR (TYPE_DESC LIKE '%" & SearchWord & "%')"
        NodTypReq.RequestCommand = sCommand
        NodTypReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(NodTypReq)
        Return dt
    End Function

    ''' <summary>
    ''' The class list is compared with DOC_CLASS, and MakeDocClassList produces it as quoted,
    ''' escaped strings, or "0" when empty.
    ''' </summary>
    Function Match_DocClass_SpecResult(ByVal DocClassList As String, ByVal SearchWord As String) As DataTable
        DocClassList = CheckInList(DocClassList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim DocClassReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT DOC_CLASS,CLASS_DESC"
        ' Each side of the OR repeats the IN condition, so a class must both match the word, by
        ' code or by description, and appear in the list.
        sCommand += " FROM MMDOCCLASS WHERE DOC_CLASS LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & DocClassList & ")"
        sCommand += "OR (CLASS_DESC LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & DocClassList & "))"
        DocClassReq.RequestCommand = sCommand
        DocClassReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DocClassReq)
        Return dt
    End Function

    ''' <summary>
    ''' The advanced table search ORs together a description branch, an optional synopsis branch and
    ''' a sharable branch. Owner filtering uses TABLE_OWNER, with zero or less meaning no filter,
    ''' and dates apply only when both bounds are given.
    ''' </summary>
    Function Match_Tab_AdvResult(ByVal TabList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean _
    , ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, ByVal FDate As String, ByVal SDate As String) As DataTable
        TabList = CheckInList(TabList)
        Dim dt As DataTable
        Dim sCommand As String = ""
        Dim TabReq As New DataRequest(_Provider)
        SearchWord = EscapeSql(SearchWord)
        FDate = EscapeSql(FDate)
        SDate = EscapeSql(SDate)
        sCommand = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        ' The name match is wrapped in its own parentheses so the filters that follow are ANDed
        ' onto it.
        sCommand += " FROM MMTABLEDEF WHERE (TABLE_NAME LIKE '%" & SearchWord & "%'"
        sCommand += ")"
        If IncludeDeleted = False Then sCommand += " AND ACTIVE='Y' "
        If OwnedBy > 0 Then sCommand += "AND TABLE_OWNER=" & OwnedBy
        If FDate <> "" And SDate <> "" Then
            sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sCommand += " AND NODE_NO IN("
        sCommand += TabList & ")"
        ' The synopsis branch places its ACTIVE condition after the NODE_NO list, but the effect
        ' is the same AND inside its parentheses.
        If SearchSynopsis = True Then
            sCommand += "OR (SYNOPSIS LIKE '%" & SearchWord & "%'"
            If OwnedBy > 0 Then sCommand += "AND TABLE_OWNER=" & OwnedBy
            If FDate <> "" And SDate <> "" Then
                sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND '" & SDate & "'"
            End If
            sCommand += " AND NODE_NO IN("
            sCommand += TabList & ")"
            If IncludeDeleted = False Then sCommand += " AND ACTIVE='Y' "

            sCommand += ")"
        End If
        ' The sharable branch is always added, ignores TabList, and requires ACTIVE='Y' even when
        ' IncludeDeleted is True, so sharable inactive tables are never returned through it.
        sCommand += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%'"
        If OwnedBy > 0 Then sCommand += "AND TABLE_OWNER=" & OwnedBy
        If FDate <> "" And SDate <> "" Then
            sCommand &= " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sCommand += " AND ACTIVE='Y'"
        sCommand += ")"
        TabReq.RequestCommand = sCommand
        TabReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(TabReq)
        Return dt
    End Function

    ''' <summary>
    ''' Searches MMDATA names within the given table numbers. MakeTableList joins and validates the
    ''' list and turns an empty list into "0", which matches no real table number only if no table
    ''' is numbered 0.
    ''' </summary>
    Function Match_MMData_Result(ByVal TableList As ArrayList, ByVal SearchWord As String) As DataTable
        Dim dt As DataTable
        Dim sCommand As String
        Dim DataReq As New DataRequest(_Provider)
        Dim sTables As String = MakeTableList(TableList)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT TABLENO,NAME,TIMEPERIOD,ID"
        sCommand += " FROM MMDATA WHERE NAME LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sCommand += sTables & ")"
        DataReq.RequestCommand = sCommand
        DataReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DataReq)
        Return dt
    End Function

    ''' <summary>
    ''' Checks the word against NAME and fifteen further columns (ADDRESS1-5, NOTES1-5, REF1-5).
    ''' Each OR branch repeats the TABLENO list, so a row must match one column and belong to a
    ''' listed table.
    ''' </summary>
    Function Match_MMData_AdvResult(ByVal TableList As ArrayList, ByVal SearchWord As String) As DataTable
        Dim dt As DataTable
        Dim sCommand As String
        Dim DataReq As New DataRequest(_Provider)
        Dim sTables As String = MakeTableList(TableList)
        SearchWord = EscapeSql(SearchWord)
        sCommand = "SELECT TABLENO,NAME,TIMEPERIOD,ID,NODE_NO,NAME "
        sCommand += " FROM MMDATA WHERE NAME LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & ")"
        sCommand += " OR(ADDRESS1 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(ADDRESS2 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(ADDRESS3 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(ADDRESS4 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(ADDRESS5 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(NOTES1 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(NOTES2 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(NOTES3 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(NOTES4 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(NOTES5 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(REF1 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(REF2 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(REF3 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(REF4 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        sCommand += " OR(REF5 LIKE '%" & SearchWord & "%' AND TABLENO IN(" & sTables & "))"
        DataReq.RequestCommand = sCommand
        DataReq.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(DataReq)
        Return dt
    End Function

    ''' <summary>
    ''' Runs the stored procedure SEL_MMUSER_ALL with no parameters and no filtering.
    ''' </summary>
    Function GetAllUser() As DataTable
        Dim dt As DataTable
        Dim UsrReq As New DataRequest(_Provider)
        UsrReq.RequestCommand = "SEL_MMUSER_ALL"
        UsrReq.RequestCommandType = CommandType.StoredProcedure
        dt = _Helper.ExecuteDataTable(UsrReq)
        Return dt
    End Function

    ''' <summary>
    ''' Collects the first column of every row into an ArrayList, returning an empty list for a null
    ''' table; this output suits MakeNodeList or MakeTableList.
    ''' </summary>
    Function GetSerchItem(ByVal itemList As DataTable) As ArrayList
        Dim sItem As New ArrayList
        If IsNothing(itemList) = False Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                sItem.Add(itemList.Rows(i).Item(0))
            Next
        End If
        Return sItem
    End Function

    ''' <summary>
    ''' Same as GetSerchItem but takes the second column of each row.
    ''' </summary>
    Function GetSerchTab(ByVal itemList As DataTable) As ArrayList
        Dim sItem As New ArrayList
        If IsNothing(itemList) = False Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                sItem.Add(itemList.Rows(i).Item(1))
            Next
        End If
        Return sItem
    End Function

    ''' <summary>
    ''' Same as GetSerchItem but takes the third column of each row.
    ''' </summary>
    Function GetDocClassTemp(ByVal itemList As DataTable) As ArrayList
        Dim sItem As New ArrayList
        If IsNothing(itemList) = False Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                sItem.Add(itemList.Rows(i).Item(2))
            Next
        End If
        Return sItem
    End Function

    ''' <summary>
    ''' Joins the first column of each row into a comma-separated string with no quoting, e.g. rows
    ''' 4, 7, 9 give "4,7,9"; a null or empty table gives "".
    ''' </summary>
    Function GetChildDoc(ByVal itemList As DataTable) As String
        Dim DocList As String = ""
        If IsNothing(itemList) = False Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                If i > 0 Then
                    DocList = DocList & "," & itemList.Rows(i).Item(0)
                Else
                    DocList = DocList & itemList.Rows(i).Item(0)
                End If
            Next
        End If
        Return DocList
    End Function

    ''' <summary>
    ''' Joins items with commas and no quoting, returning "" for an empty list; ItemList must not be
    ''' null, because its Count is read directly.
    ''' </summary>
    Function MakeNodeList(ByVal ItemList As ArrayList) As String
        Dim NodeList As String = ""
        For i As Integer = 0 To ItemList.Count - 1
            If i > 0 Then
                NodeList = NodeList & "," & ItemList.Item(i)
            Else
                NodeList = NodeList & ItemList.Item(i)
            End If
        Next
        Return NodeList
    End Function

    ''' <summary>
    ''' Wraps each item in single quotes after doubling any quotes inside it; appending "" turns a
    ''' null item into an empty string. For example, A and O'K give 'A','O''K'.
    ''' </summary>
    Function MakeDocClassList(ByVal ItemList As ArrayList) As String
        Dim DocClassList As String = ""
        If ItemList IsNot Nothing Then
            For i As Integer = 0 To ItemList.Count - 1
                If i > 0 Then
                    DocClassList = DocClassList & ",'" & EscapeSql(ItemList.Item(i) & "") & "'"
                Else
                    DocClassList = DocClassList & "'" & EscapeSql(ItemList.Item(i) & "") & "'"
                End If
            Next
        End If
        ' An empty or null input yields "0" rather than "", so the IN clause built from it still
        ' has one value.
        If DocClassList = "" Then DocClassList = "0"
        Return DocClassList
    End Function

    ''' <summary>
    ''' Joins table numbers with commas, replaces an empty result with "0" and then validates it
    ''' with CheckInList, so a non-numeric, unquoted item throws here.
    ''' </summary>
    Private Function MakeTableList(ByVal TabList As ArrayList) As String
        Dim Tablelist As String = ""
        For i As Integer = 0 To TabList.Count - 1
            If i > 0 Then
                Tablelist = Tablelist & "," & TabList.Item(i)
            Else
                Tablelist = Tablelist & TabList.Item(i)
            End If
        Next
        ' Ensures the IN clause is never empty; e.g. an empty list gives "0" and then passes
        ' validation.
        If Tablelist = "" Then Tablelist = "0"
        Return CheckInList(Tablelist)
    End Function

    ''' <summary>
    ''' Returns only the tableno column for the tables under the given nodes, a shape that
    ''' GetSerchItem can turn back into an ArrayList.
    ''' </summary>
    Function Sel_TableList(ByVal NodeList As ArrayList) As DataTable
        Dim sNodeList As String = CheckInList(MakeNodeList(NodeList))
        ' CheckInList returns an empty string unchanged, so the "0" replacement must come after it
        ' to keep the IN clause non-empty.
        If sNodeList = "" Then sNodeList = "0"
        Dim tReq As New DataRequest(_Provider)
        tReq.RequestCommand = "select tableno from mmtabledef where node_no in (" & sNodeList & ")"
        tReq.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(tReq)
    End Function
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call with disposing True clears the helper; later calls do nothing,
        ' because the flag is already set.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) will not clear
        ' the helper.
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Calls Dispose(True) to clear the helper, then SuppressFinalize tells the runtime not to
        ' finalize this object.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
