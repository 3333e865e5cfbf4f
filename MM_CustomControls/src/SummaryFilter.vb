''' <summary>
''' The filter boxes of the data summary: a labelled text box (class "mmfilter", title the column
''' name) per column of the table, which the page's script reads for its filter call.
''' </summary>
Public Class SummaryFilter
    Inherits DataSheetDataEntry

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        If Provider Is Nothing Then Return
        writer.Write("<table class=""filter"">")
        For Each col As DataRow In Run("SEL_COLUMNS_MMCOLUMNDEF").Rows
            writer.Write(String.Format("<tr><td>{0}</td><td><input type=""text"" class=""mmfilter"" title=""{1}"" /></td></tr>", System.Web.HttpUtility.HtmlEncode(col("COLUMN_LABEL").ToString), col("COLUMN_NAME")))
        Next
        writer.Write("</table>")
    End Sub
End Class
