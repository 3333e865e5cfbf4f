' Stand-in for Oracle's Oracle.DataAccess.Types: only the typed nulls ElreRex.OracleDataHelper
' binds for a parameter without a value. OracleCommand sends each as SQL NULL.
Namespace Oracle.DataAccess.Types

    Public Structure OracleDecimal
        Implements INullable
        Public Shared ReadOnly Null As New OracleDecimal
        ''' <summary>
        ''' IsNull is fixed at True in this stub, so no instance carries a value; the ODP.NET types
        ''' also hold values, with IsNull true only for a null one.
        ''' </summary>
        Public ReadOnly Property IsNull As Boolean Implements INullable.IsNull
            Get
                Return True
            End Get
        End Property
    End Structure

    Public Structure OracleBinary
        Implements INullable
        Public Shared ReadOnly Null As New OracleBinary
        Public ReadOnly Property IsNull As Boolean Implements INullable.IsNull
            Get
                Return True
            End Get
        End Property
    End Structure

    Public Class OracleClob
        Implements INullable
        Public Shared ReadOnly Null As New OracleClob
        Public ReadOnly Property IsNull As Boolean Implements INullable.IsNull
            Get
                Return True
            End Get
        End Property
    End Class

    Public Structure OracleString
        Implements INullable
        Public Shared ReadOnly Null As New OracleString
        Public ReadOnly Property IsNull As Boolean Implements INullable.IsNull
            Get
                Return True
            End Get
        End Property
    End Structure

    Public Structure OracleTimeStamp
        Implements INullable
        Public Shared ReadOnly Null As New OracleTimeStamp
        Public ReadOnly Property IsNull As Boolean Implements INullable.IsNull
            Get
                Return True
            End Get
        End Property
    End Structure

End Namespace
