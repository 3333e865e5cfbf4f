''' <summary>
''' Row calculation of a whole table: lists the user's tables and, on Calculate, works out the
''' calculated columns of every row of the chosen one.
''' </summary>
Public Class Table_RowCalc
    Inherits System.Web.UI.Page

    Protected WithEvents drpTabNo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnCalc As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblResult As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Both settings are read when each page instance is created, once per request.
    ''' </summary>
    Dim Provider As String = ConfigurationManager.AppSettings("Provider")
    Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The login name is converted with CInt, so it must be numeric. The list is bound only
            ' on the first request.
            drpTabNo.DataSource = New Data_Grid_Data_Entry(Provider, Connection).GetTblNAme(CInt(User.Identity.Name))
            drpTabNo.DataTextField = "TABLE_NAME"
            drpTabNo.DataValueField = "TABLENO"
            drpTabNo.DataBind()
        End If
    End Sub

    Protected Sub btnCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalc.Click
        Dim oRowCalc As New RowCalculation(Provider, Connection)
        Dim TableNo As Integer = CInt(drpTabNo.SelectedValue)
        ' Only the first calculation column's name is used. Every row returned for the table is
        ' passed, with that column's current value, to Start_RowCalculation.
        Dim ColCalc As DataTable = oRowCalc.GetColumnCalc(TableNo)
        Dim count As Integer = 0
        If ColCalc.Rows.Count > 0 Then
            Dim col As String = ColCalc.Rows(0)("COLUMN_NAME").ToString
            For Each row As DataRow In New Data_Grid_Data_Entry(Provider, Connection).SelMMData(TableNo, col, "", 0, 0, "").Rows
                oRowCalc.Start_RowCalculation(TableNo, row("TAB_ID").ToString, row("TAB_TIMEPERIOD").ToString, col, row(col).ToString, "")
                count = count + 1
            Next
        End If
        ' The count is 0 when the table has no calculation columns.
        lblResult.Text = count & " rows calculated."
    End Sub
End Class
