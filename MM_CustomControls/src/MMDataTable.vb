''' <summary>A grid of any DataTable: one column per column of its DataSource.</summary>
Public Class MMDataTable
    Inherits GridView
End Class
