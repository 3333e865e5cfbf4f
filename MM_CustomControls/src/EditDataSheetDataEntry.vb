''' <summary>The data sheet of one saved row of a table (MMDATA_ID, TIMEPERIOD), its values in the boxes.</summary>
Public Class EditDataSheetDataEntry
    Inherits DataSheetDataEntry

    Public NODE_NO As Integer
    Public MMDATA_ID As String
    Public TIMEPERIOD As String

    Protected Overrides Function RowValues() As DataRow
        Dim dt As DataTable = Run("SEL_MMDATA_ROW", "ID", MMDATA_ID, "TIMEPERIOD", TIMEPERIOD)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
    End Function
End Class
