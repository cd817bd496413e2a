' Stand-in for ADO (ADODB), which is not to be had here: a Connection that hands its SQL on to
' PostgreSQL through Npgsql, and a forward-only Recordset that reads all its rows when executed,
' so that several stay open on one connection.
Imports Npgsql

Namespace ADODB
    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Private mConn As NpgsqlConnection

        Public Sub Open(ByVal ConnectionString As String)
            mConn = New NpgsqlConnection(ConnectionString)
            mConn.Open()
        End Sub

        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Using oCmd As New NpgsqlCommand(CommandText, mConn), oReader As NpgsqlDataReader = oCmd.ExecuteReader()
                Execute = New Recordset(oReader)
                RecordsAffected = oReader.RecordsAffected
            End Using
        End Function

        Public Sub Close()
            mConn.Close()
        End Sub
    End Class

    Public Class Recordset
        Private ReadOnly mNomes As New List(Of String)
        Private ReadOnly mLinhas As New List(Of Object())
        Private mPos As Integer
        Private mState As ObjectStateEnum = ObjectStateEnum.adStateOpen

        Friend Sub New(ByVal oReader As NpgsqlDataReader)
            For i As Integer = 0 To oReader.FieldCount - 1
                mNomes.Add(oReader.GetName(i))
            Next
            While oReader.Read()
                Dim aLinha(oReader.FieldCount - 1) As Object
                oReader.GetValues(aLinha)
                mLinhas.Add(aLinha)
            End While
        End Sub

        Public ReadOnly Property EOF() As Boolean
            Get
                Return mPos >= mLinhas.Count
            End Get
        End Property

        Public Sub MoveNext()
            mPos += 1
        End Sub

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                Return mState
            End Get
        End Property

        Public Sub Close()
            mLinhas.Clear()
            mState = ObjectStateEnum.adStateClosed
        End Sub

        ' Field names are matched without regard to case, as ADO does; NULL reads as DBNull.
        Public ReadOnly Property Fields(ByVal Nome As String) As Field
            Get
                Return New Field(mLinhas(mPos)(mNomes.FindIndex(Function(n) String.Equals(n, Nome, StringComparison.OrdinalIgnoreCase))))
            End Get
        End Property
    End Class

    Public Class Field
        Public ReadOnly Value As Object

        Friend Sub New(ByVal oValue As Object)
            Value = oValue
        End Sub
    End Class
End Namespace
