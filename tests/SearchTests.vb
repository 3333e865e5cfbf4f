''' <summary>
''' Search against the database, with its own rows (43xxx) and a search word no other test uses.
''' </summary>
Public Class SearchTests
    Private ReadOnly srch As New MM_Searches.Search(Db.Provider, Db.Connection)

    Private Shared Function Nums(ByVal dt As DataTable) As Integer()
        ' Takes the first column of each row as an integer and sorts the values, so the assertions
        ' don't depend on row order.
        Return dt.Select().Select(Function(r) CInt(r(0))).OrderBy(Function(n) n).ToArray()
    End Function

    Private Shared Sub Setup()
        Db.Query("DELETE FROM MMNODES WHERE NODE_NUM IN (43001,43002,43003)")
        ' 43001 and 43003 have quokka in the description, and 43002 has it only in the synopsis.
        ' 43003 has status D and another owner.
        Db.Query("INSERT INTO MMNODES(NODE_NUM,NODE_DESC,NODE_STATUS,OWNED_BY,SYNOPSIS) VALUES(43001,'Quokka site','A',43001,''),(43002,'Other','A',43001,'about quokka'),(43003,'Quokka gone','D',43002,'')")
        Db.Query("DELETE FROM MMDOCUMENT WHERE DOC_NO IN (43001,43002)")
        ' Document 43001 matches by its reference and 43002 by its synopsis, and each has a
        ' different creator.
        Db.Query("INSERT INTO MMDOCUMENT(DOC_NO,DOC_DESC,DOC_REF,DOC_STATUS,NODE_NUM,CREATED_BY,SYNOPSIS) VALUES(43001,'Plan','QUOKKA-1','A',43001,43001,''),(43002,'Memo','M-2','A',43001,43002,'quokka notes')")
        Db.Query("DELETE FROM MMTABLEDEF WHERE TABLENO IN (43001,43002)")
        ' Table 43001 matches by its name and 43002 only by its synopsis.
        Db.Query("INSERT INTO MMTABLEDEF(TABLENO,TABLE_NAME,ACTIVE,SHARABLE,NODE_NO,TABLE_OWNER,SYNOPSIS) VALUES(43001,'Quokka counts','Y','N',43001,43001,''),(43002,'Sightings','Y','N',43001,43001,'quokka sightings')")
    End Sub

    <Fact>
    Public Sub NodesDocumentsAndTablesMatchByText()
        Setup()
        ' Plain node matching returns only 43001. Both 43002, a synopsis-only match, and 43003,
        ' with status D, are left out.
        Assert.Equal({43001}, Nums(srch.Match_Node_Result("43001,43002,43003", "quokka")))
        Assert.Equal({43001}, Nums(srch.Match_Doc_Result("43001", "quokka")))
        Assert.Equal({43001}, Nums(srch.Match_Doc_SpecResult("43001,43002", "quokka")))
        Assert.Equal({43001}, Nums(srch.Match_Tab_Result("43001", "quokka")))
        ' The table list for node 43001 is turned into a node list and searched again, which gives
        ' table 43001.
        Assert.Equal({43001}, Nums(srch.Match_Tab_SpecResult(srch.MakeNodeList(srch.GetSerchItem(srch.Sel_TableList(New ArrayList From {43001}))), "quokka")))
        ' An empty node list still gives a table with a tableno column and no rows.
        Dim noNodes As DataTable = srch.Sel_TableList(New ArrayList)
        Assert.True(noNodes.Columns.Contains("tableno") AndAlso noNodes.Rows.Count = 0)
    End Sub

    <Fact>
    Public Sub AdvancedSearchesFilterByOwnerAndSynopsis()
        Setup()
        ' With the first flag set and owner 43001, the synopsis match 43002 joins 43001.
        Assert.Equal({43001, 43002}, Nums(srch.Match_Node_AdvResult("43001,43002,43003", "quokka", True, False, 43001, "", "")))
        ' With only the second flag set and owner 43002, the result is that owner's 43003, even
        ' though its status is D.
        Assert.Equal({43003}, Nums(srch.Match_Node_AdvResult("43001,43002,43003", "quokka", False, True, 43002, "", "")))
        ' With the first flag set and creator 43002, only the synopsis-matched memo 43002 remains.
        Assert.Equal({43002}, Nums(srch.Match_Doc_AdvResult("43001", "quokka", True, False, 43002, "", "")))
        Assert.Equal({43001, 43002}, Nums(srch.Match_Tab_AdvResult("43001", "quokka", True, False, 43001, "", "")))
        ' Clearing the first flag drops the synopsis-only table 43002.
        Assert.Equal({43001}, Nums(srch.Match_Tab_AdvResult("43001", "quokka", False, False, 43001, "", "")))
    End Sub

    <Fact>
    Public Sub UsersNodeTypesAndDocumentClassesMatchByText()
        Db.Query("DELETE FROM MMUSER WHERE USER_ID=43001")
        Db.Query("INSERT INTO MMUSER(USER_ID,USER_CODE,USER_NAME) VALUES(43001,'WOMBAT1','Wally Wombat')")
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE='WMB'")
        Db.Query("INSERT INTO MMNODETYPE(TYPE_CODE,TYPE_DESC) VALUES('WMB','Wombat burrow')")
        Db.Query("DELETE FROM MMDOCCLASS WHERE DOC_CLASS IN ('WMBC','WMBD')")
        Db.Query("INSERT INTO MMDOCCLASS(DOC_CLASS,CLASS_DESC) VALUES('WMBC','Wombat class'),('WMBD','Wombat other')")
        ' Lower-case wombat finds the user whose code and name contain it in other cases.
        Assert.Equal("WOMBAT1", srch.Match_User_SpecResult("wombat").Rows(0)("USER_CODE"))
        Assert.Equal("WMB", srch.Match_NodeType_SpecResult("burrow").Rows(0)("TYPE_CODE"))
        ' Both classes contain wombat, but the class list limits the result to WMBC.
        Dim classes As DataTable = srch.Match_DocClass_SpecResult(srch.MakeDocClassList(New ArrayList From {"WMBC"}), "wombat")
        Assert.Equal("WMBC", Assert.Single(classes.Select())("DOC_CLASS"))
    End Sub
End Class
