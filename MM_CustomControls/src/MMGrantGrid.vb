''' <summary>
''' The grant list of Common/Grant.aspx: one row per grant of DataSource (User_Code, User_Name,
''' Grant_Level, Grant_Down) with a user choice from UserDataSource (user_code, user_name), a level
''' and a flow-down choice, and links to the page script GrantModify(row, oldUserCode) and
''' GrantDelete(userCode). It renders without a page, so AjaxMethods can return its HTML.
''' </summary>
Public Class MMGrantGrid
    Inherits Control

    Public DataSource As DataTable
    Public UserDataSource As DataTable
    Private _Rows As DataTable
    Private _Users As DataTable

    Public Shared ReadOnly Levels As String() = {"R", "Read", "W", "Write", "F", "Full"}
    Public Shared ReadOnly Flows As String() = {"N", "No", "Y", "Yes"}

    Public Overrides Sub DataBind()
        If DataSource IsNot Nothing Then _Rows = DataSource
        If UserDataSource IsNot Nothing Then _Users = UserDataSource
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.Write("<table class=""gGridText""><tr class=""gGridHeader""><th>User</th><th>Level</th><th>Flow down</th><th></th></tr>")
        If _Rows IsNot Nothing Then
            For i As Integer = 0 To _Rows.Rows.Count - 1
                Dim code As String = _Rows.Rows(i)("User_Code").ToString
                Dim users As New List(Of String)
                If _Users IsNot Nothing Then
                    For Each u As DataRow In _Users.Rows
                        users.Add(u("user_code").ToString)
                        users.Add(u("user_name").ToString)
                    Next
                End If
                If Not users.Contains(code) Then users.InsertRange(0, {code, _Rows.Rows(i)("User_Name").ToString})
                Dim js As String = System.Web.HttpUtility.HtmlAttributeEncode(System.Web.HttpUtility.JavaScriptStringEncode(code, True))
                writer.Write("<tr><td>" & SelectHtml("gUser" & i, users.ToArray, code) & "</td><td>" & SelectHtml("gLevel" & i, Levels, _Rows.Rows(i)("Grant_Level").ToString) &
                    "</td><td>" & SelectHtml("gFlow" & i, Flows, _Rows.Rows(i)("Grant_Down").ToString) & "</td><td><a href=""#"" onclick=""GrantModify(" & i & ", " & js &
                    "); return false;"">Change</a> <a href=""#"" onclick=""GrantDelete(" & js & "); return false;"">Remove</a></td></tr>")
            Next
        End If
        writer.Write("</table>")
    End Sub

    ''' <summary>A select of (value, text) pairs with the value given chosen.</summary>
    Private Shared Function SelectHtml(ByVal id As String, ByVal pairs As String(), ByVal chosen As String) As String
        Dim sb As New Text.StringBuilder("<select id=""" & id & """>")
        For i As Integer = 0 To pairs.Length - 2 Step 2
            sb.Append("<option value=""" & System.Web.HttpUtility.HtmlAttributeEncode(pairs(i)) & """" & If(pairs(i) = chosen, " selected=""selected""", "") & ">" & System.Web.HttpUtility.HtmlEncode(pairs(i + 1)) & "</option>")
        Next
        Return sb.Append("</select>").ToString
    End Function

End Class
