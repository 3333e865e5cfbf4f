' Lets the browser assign a group name and group order to one column of the shared table layout.
' Page_Load registers the page with AjaxPro so script can call Ajax_UpdateSharedTable. That method
' checks the order against other groups, then writes to two tables held on SharedValues, which
' every request shares.
Imports System.Data

Partial Public Class Table_GroupOrderNo
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_GroupOrderNo))
        If IsPostBack = False Then
            'store item in a hidden field
            hdnItem.Value = Request.QueryString.Item("Item")
        End If
    End Sub
    <AjaxPro.AjaxMethod()> Public Function Ajax_UpdateSharedTable(ByVal ColumnName As String, ByVal Groupname As String, ByVal Grouporder As String) As String
        Dim IsInvalid As Boolean = False
        Dim grouprow As DataRow
        'for manual editing purpose- for sharedtablelayoutdt(INCLUDED FIELD IN DATASHEET) and shared grouplayoutdt( INCLUDED GROUP NAME AND GROUP ORDER)
        For i As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
            ' A group order counts as taken when a row of a different group already holds it. For
            ' example, rows in group A with order 1 make a request for group B with order 1
            ' invalid, while a request for group A with order 1 passes.
            If Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(i).Item("GROUP_NAME")) Then
                If SharedValues.SharedTableLayoutdt.Rows(i).Item("GROUP_NAME").ToString <> Groupname And SharedValues.SharedTableLayoutdt.Rows(i).Item("GROUP_ORDER") = Grouporder Then
                    IsInvalid = True

                End If
            End If
        Next
        If IsInvalid = False Then
            For k As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
                If SharedValues.SharedTableLayoutdt.Rows(k).Item("COLUMN_NAME").ToString = ColumnName Then
                    SharedValues.SharedTableLayoutdt.Rows(k).Item("GROUP_NAME") = Groupname
                    SharedValues.SharedTableLayoutdt.Rows(k).Item("GROUP_ORDER") = Grouporder
                    Exit For
                End If
            Next
            SharedValues.SharedTableLayoutdt.AcceptChanges()

            ' This runs even when no row matched ColumnName, and it adds a new row without looking
            ' for one that is already there.
            grouprow = SharedValues.SharedGroupNamedt.NewRow
            grouprow.Item("GROUP_NAME") = Groupname
            grouprow.Item("GROUP_ORDER") = Grouporder
            SharedValues.SharedGroupNamedt.Rows.Add(grouprow)
            SharedValues.SharedGroupNamedt.AcceptChanges()

            ' The Integer is converted to the String return type, so the caller gets "1" on
            ' success and "0" when the order was taken.
            Return 1
        Else
            Return 0
        End If

    End Function

End Class
