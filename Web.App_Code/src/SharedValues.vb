' Holds program-wide state in Shared fields: node relationship tables, access and grant tables,
' document review data, search lists and column definitions. Shared fields exist once per
' application domain, so every request and every user reads and writes the same values. A value
' stays until some code overwrites it.
Imports System
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Math

Public Class SharedValues
    Public Shared Content As String
    Public Shared ImageData() As Byte
    Public Shared NodeNum As Integer
    Public Shared TempNodesTable As DataTable

    Public Shared TempChildTable As DataTable
    Public Shared TempParentTable As DataTable
    Public Shared TempSiblingTable As DataTable

    Public Shared TempAvailableSibling As DataTable
    Public Shared TempAvailableParent As DataTable
    Public Shared TempAvailableChild As DataTable

    Public Shared NewNodeTable As DataTable
    Public Shared CurrentNode As Integer

    Public Shared TempMMGrant As DataTable
    Public Shared TempNewTblDef As DataTable

    Public Shared SharedDocReviewApprovalDt As DataTable
    Public Shared SharedDocReviewMaxCommentNo As Integer = 0
    Public Shared SharedDocRejectionApprovalDt As DataTable
    Public Shared SharedGroupNamedt As DataTable
    Public Shared SharedTableLayoutdt As DataTable

    Public Shared SharedSearchNode As ArrayList
    Public Shared SharedSearchTab As ArrayList
    ''' <summary>
    ''' This is the only list created up front. The other ArrayList and DataTable fields start as
    ''' Nothing until assigned, so code that reads them before any assignment gets Nothing.
    ''' </summary>
    Public Shared SharedSearchDoc As New ArrayList
    Public Shared SharedSearchUser As ArrayList
    Public Shared SharedDocClass As ArrayList
    Public Shared SharedDocClassTemp As ArrayList
    Public Shared SharedSessionAbandonedReqd As Boolean = False

    Public Shared SharedChildDoc As DataTable
    Public Shared SharedNodeIAcess As DataTable

    Public Shared SharedDgDe As DataTable

    Public Shared SharedDataSummary As DataTable

    Public Shared ShMMColumnDefData As DataTable
    Public Shared SharedDDColumnNameList As String
    Public Shared SharedDDColumnContentList As String
    Public Shared SharedDDTableName As String
    Public Shared ShIDList As String

    Public Shared ShTblListGroupByMeta As DataTable

    Public Shared SharedDFieldColumn As ArrayList

End Class
