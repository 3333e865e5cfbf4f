''' <summary>
''' The data sheet of one table: a labelled text box per column (maxlength COLUMN_MAXLEN, "*" when
''' mandatory). Each box calls the page's script ColumnChange(box, columnName) when it changes.
''' </summary>
Public Class DataSheetDataEntry
    Inherits WebControl

    Public TableNo As Integer
    Public Provider As String
    Public ConnectionString As String

    ''' <summary>The values shown in the boxes, by column name; none for a new row.</summary>
    Protected Overridable Function RowValues() As DataRow
        Return Nothing
    End Function

    Protected Function Run(ByVal Procedure As String, ByVal ParamArray Params() As Object) As DataTable
        Dim rqst As New DataRequest(Provider)
        rqst.RequestCommand = Procedure
        rqst.RequestCommandType = CommandType.StoredProcedure
        rqst.AddParameter("TABLENO", TableNo, DataRequest.datatype.typeInteger)
        For i As Integer = 0 To Params.Length - 1 Step 2
            rqst.AddParameter(Params(i), Params(i + 1), DataRequest.datatype.dtString)
        Next
        Dim h As Object
        If Provider = "SqlServer" Then h = New MM_Sql_DBConnection.SQLDataHelper Else h = New ElreRex.OracleDataHelper
        h.ConnectionString = ConnectionString
        Return h.ExecuteDataTable(rqst)
    End Function

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        If Provider Is Nothing Then Return
        Dim values As DataRow = RowValues()
        writer.Write("<table class=""datasheet"">")
        For Each col As DataRow In Run("SEL_ALL_MMCOLUMNDEF_FOR_TABLE").Rows
            Dim name As String = col("COLUMN_NAME").ToString
            Dim value As String = If(values Is Nothing, "", values(name).ToString)
            writer.Write(String.Format("<tr><td>{0}{1}</td><td><input type=""text"" id=""{2}_{3}"" maxlength=""{4}"" value=""{5}"" onchange=""return ColumnChange(this, '{3}')"" /></td></tr>",
                System.Web.HttpUtility.HtmlEncode(col("COLUMN_LABEL").ToString), If(col("COLUMN_MANDATORY").ToString = "Y", " *", ""), ClientID, name, col("COLUMN_MAXLEN"), System.Web.HttpUtility.HtmlAttributeEncode(value)))
        Next
        writer.Write("</table>")
    End Sub
End Class
