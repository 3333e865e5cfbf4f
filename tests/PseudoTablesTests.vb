''' <summary>
''' PseudoTables against the database, with its own table, node and rows (44xxx).
''' </summary>
Public Class PseudoTablesTests
    Private ReadOnly pt As New MM_PseudoTables.PseudoTables(Db.Provider, Db.Connection)

    <Fact>
    Public Sub SubGridUpdateWritesOneCell()
        ' Table number 44001 belongs to this test alone, and its rows are cleared first so reruns
        ' start clean.
        Db.Query("DELETE FROM MMDATA WHERE TABLENO=44001")
        Db.Query("INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NAME) VALUES(44001,'2026','7','Old'),(44001,'2025','7','Keep')")
        ' Only the cell for this table, ID and period changes. The other period's row with the
        ' same ID keeps its NAME.
        Assert.Equal(1, pt.UPDATE_SUBGRID("44001", "7", "2026", "NAME", "New"))
        Assert.Equal("New", Db.Scalar("SELECT NAME FROM MMDATA WHERE TABLENO=44001 AND TIMEPERIOD='2026'"))
        Assert.Equal("Keep", Db.Scalar("SELECT NAME FROM MMDATA WHERE TABLENO=44001 AND TIMEPERIOD='2025'"))
    End Sub

    <Fact>
    Public Sub TableDefinitionReads()
        Db.Query("DELETE FROM MMTABLEDEF WHERE TABLENO=44002")
        Db.Query("DELETE FROM MMCOLUMNDEF WHERE TABLENO=44002")
        Db.Query("DELETE FROM MMNODES WHERE NODE_NUM=44002")
        Db.Query("INSERT INTO MMTABLEDEF(TABLENO,TABLE_NAME,TIME_PERIOD,EDIT_TYPE,ACTIVE) VALUES(44002,'Visits','M',1,'Y')")
        ' NAME is mandatory, with a format and a maximum length of 20. REF1 is optional, with no
        ' format and a maximum length of 5.
        Db.Query("INSERT INTO MMCOLUMNDEF(TABLENO,COLUMN_NAME,COLUMN_MANDATORY,VALID_FORMAT,COLUMN_MAXLEN) VALUES(44002,'NAME','Y','DD/MM/YYYY',20),(44002,'REF1','N',NULL,5)")
        Db.Query("INSERT INTO MMNODES(NODE_NUM,NODE_DESC,OWNED_BY) VALUES(44002,'N',44009)")
        Assert.Equal("Visits", pt.GetTableDescription(44002))
        Assert.Equal("M", pt.GetTimePeriod(44002))
        Dim dt As DataTable = pt.SelectEditTypeAndStatus(44002)
        ' The edit type is in column 0 and the active flag in column 1, both compared as text.
        Assert.Equal("1", dt.Rows(0).Item(0).ToString)
        Assert.Equal("Y", dt.Rows(0).Item(1).ToString)
        Assert.Equal("44009", pt.SelectOwnedBy(44002).Rows(0).Item(0).ToString)
        Assert.Equal(2, pt.GetAllColumnsDefinitionForTable(44002).Rows.Count)
        Using dr As IDataReader = pt.SEL_DATA_FROM_MMCOLUMNDEF(44002, "NAME")
            Assert.True(dr.Read())
            Assert.Equal("Y", dr("Column_Mandatory"))
            Assert.Equal("DD/MM/YYYY", dr("Valid_Format"))
            ' Column_MaxLen must come back as the Integer 20 for this equality to pass.
            Assert.Equal(20, dr("Column_MaxLen"))
        End Using
    End Sub
End Class
