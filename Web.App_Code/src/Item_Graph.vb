' Builds graph data for the node ID held in the session. The Item_Graph constructor passes that ID
' to Matrix.FindData. It turns each returned row into a SelectGraph, whose values are converted to
' Integer. Callers then fetch the finished list through Get_Graph_Item. Rows go into a private
' list rather than the List(Of SelectGraph) that Item_Graph inherits, so the inherited list stays
' empty.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports MM_Matrix
Imports System.Configuration
Imports System.Web
Imports System.Web.HttpContext

Public Class Item_Graph

    'a generic list to store the result of the query in the Item_Graph class
    Inherits List(Of SelectGraph)

    ''' <summary>
    ''' Holds the rows the constructor builds. Get_Graph_Item returns this same list object rather
    ''' than a copy, so changes a caller makes are seen by anyone else holding this Item_Graph.
    ''' </summary>
    Private m_ListGraph As New List(Of SelectGraph)

    ''' <summary>
    ''' Both values are read once per instance from the same AppSettings keys that the Connection
    ''' module exposes.
    ''' </summary>
    Dim Connection As String = ConfigurationSettings.AppSettings("ConnectionString")
    Dim Provider As String = ConfigurationSettings.AppSettings("Provider")

    ''' <summary>
    ''' The query runs as the object is created, so each new Item_Graph costs one FindData call. It
    ''' reflects whichever node the session holds at that moment.
    ''' </summary>
    Public Sub New()

        Dim Matrix As New Matrix(Provider, Connection)
        Dim dt As New DataTable()
        ' FindData takes its query parameters as an ArrayList, and here that list holds only the
        ' node ID.
        Dim param As New ArrayList()
        Dim NodeNumber As String
        ' This needs a current HTTP context with session state: the node NodalDisplay.aspx keeps.
        ' A missing node becomes an empty string, which is still passed to FindData.
        NodeNumber = Convert.ToString(System.Web.HttpContext.Current.Session("NodalID"))
        param.Add(NodeNumber)
        dt = Matrix.FindData(param)

        ' If no rows come back, m_ListGraph stays an empty list rather than Nothing.
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Column 0 becomes MetaName and columns 1 to 6 become Val1 to Val6, so the table
                ' needs at least seven columns. Each value is turned into text first; a DBNull is
                ' passed as Nothing, which leaves its field unset.
                m_ListGraph.Add(New SelectGraph(IIf(IsDBNull(dt.Rows(i).Item(1)), Nothing, dt.Rows(i).Item(1).ToString()) _
                , IIf(IsDBNull(dt.Rows(i).Item(2)), Nothing, dt.Rows(i).Item(2).ToString()) _
                , IIf(IsDBNull(dt.Rows(i).Item(3)), Nothing, dt.Rows(i).Item(3).ToString()) _
                , IIf(IsDBNull(dt.Rows(i).Item(4)), Nothing, dt.Rows(i).Item(4).ToString()) _
                , IIf(IsDBNull(dt.Rows(i).Item(5)), Nothing, dt.Rows(i).Item(5).ToString()) _
                , IIf(IsDBNull(dt.Rows(i).Item(6)), Nothing, dt.Rows(i).Item(6).ToString()) _
                , dt.Rows(i).Item(0).ToString()))
            Next
        End If


    End Sub

    Public Function Get_Graph_Item() As List(Of SelectGraph)

        ' Returns the private list filled by the constructor, not the inherited list, which
        ' nothing here adds to.
        Return m_ListGraph

    End Function

End Class

Public Class SelectGraph

    ' ==============================================================
    '  Declare all Private variables
    ' ==============================================================
    Private _Val1 As Object
    Private _Val2 As Object
    Private _Val3 As Object
    Private _Val4 As Object
    Private _Val5 As Object
    Private _Val6 As Object

    Private _Val7 As Object
    Private _Val8 As Object
    Private _Val9 As Object
    Private _Val10 As Object

    Private _Val11 As Object
    Private _Val12 As Object
    Private _Val13 As Object
    Private _Val14 As Object
    Private _Val15 As Object
    Private _Val16 As Object

    Private _Val17 As Object
    Private _Val18 As Object
    Private _Val19 As Object
    Private _Val20 As Object

    Private _MetaName As String

    ''' <summary>
    ''' Each value that is not Nothing goes through CInt, so the text "12" becomes 12. A decimal
    ''' string such as "2.5" rounds to the even neighbour 2, while "3.5" becomes 4. Non-numeric text
    ''' throws InvalidCastException. MetaName1 is stored unchanged.
    ''' </summary>
    Public Sub New(ByVal value1 As Object, ByVal value2 As Object, ByVal value3 As Object, ByVal value4 As Object, ByVal value5 As Object, ByVal value6 As Object, ByVal MetaName1 As String)

        If Not value1 Is Nothing Then
            Val1 = CInt(value1)
        End If

        If Not value2 Is Nothing Then
            Val2 = CInt(value2)
        End If

        If Not value3 Is Nothing Then
            Val3 = CInt(value3)
        End If

        If Not value4 Is Nothing Then
            Val4 = CInt(value4)
        End If

        If Not value5 Is Nothing Then
            Val5 = CInt(value5)
        End If

        If Not value6 Is Nothing Then
            Val6 = CInt(value6)
        End If

        MetaName = MetaName1

    End Sub


    Public Property MetaName As String
        Get
            Return _MetaName
        End Get

        Set(ByVal value As String)
            _MetaName = value
        End Set
    End Property


    ''' <summary>
    ''' This getter and those of Val2 to Val6 convert the stored Object back with CType. A value
    ''' never set is Nothing, which converts to 0, so a DBNull column and a real 0 read the same.
    ''' </summary>
    Public Property Val1() As Integer

        Get
            Val1 = CType(_Val1, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val1 = value
        End Set

    End Property

    Public Property Val2() As Integer

        Get
            Val2 = CType(_Val2, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val2 = value
        End Set

    End Property

    Public Property Val3() As Integer

        Get
            Val3 = CType(_Val3, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val3 = value
        End Set

    End Property

    Public Property Val4() As Integer

        Get
            Val4 = CType(_Val4, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val4 = value
        End Set

    End Property

    Public Property Val5() As Integer

        Get
            Val5 = CType(_Val5, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val5 = value
        End Set

    End Property

    Public Property Val6() As Integer

        Get
            Val6 = CType(_Val6, Integer)
        End Get

        Set(ByVal value As Integer)
            _Val6 = value
        End Set

    End Property

End Class
'************************ Revision Log **************************************
'2. ?/22/2007            Coded item graph which will record the value of varaibles
'                        in the item and graph table
'***************************************************************************************
