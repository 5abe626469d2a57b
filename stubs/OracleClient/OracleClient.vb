' Stand-in for the Oracle client (System.Data.OracleClient). The Oracle server can't be had here, so
' each member the project calls hands on to Npgsql and a local PostgreSQL. Only those members exist.
Imports Npgsql

Namespace System.Data.OracleClient

    Public NotInheritable Class OracleConnection

        Friend ReadOnly mNpg As New NpgsqlConnection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return mNpg.ConnectionString
            End Get
            Set(ByVal value As String)
                mNpg.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mNpg.State
            End Get
        End Property

        Public Sub Open()
            mNpg.Open()
        End Sub

        Public Sub Close()
            mNpg.Close()
        End Sub
    End Class

    Public NotInheritable Class OracleCommand
        Implements IDisposable

        Friend ReadOnly mNpg As New NpgsqlCommand()
        Public ReadOnly Property Parameters As New OracleParameterCollection(mNpg)

        Public Sub New(ByVal commandText As String, ByVal connection As OracleConnection)
            mNpg.CommandText = commandText
            mNpg.Connection = connection.mNpg
        End Sub

        ''' <summary>
        ''' Values come back as Npgsql maps PostgreSQL types, which need not match what OracleClient
        ''' returns for the same column.
        ''' </summary>
        Public Function ExecuteScalar() As Object
            Return mNpg.ExecuteScalar()
        End Function

        Public Sub Cancel()
            mNpg.Cancel()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mNpg.Dispose()
        End Sub
    End Class

    Public NotInheritable Class OracleParameterCollection
        Private ReadOnly mNpg As NpgsqlCommand

        Friend Sub New(ByVal cmd As NpgsqlCommand)
            mNpg = cmd
        End Sub

        ' Oracle names its parameters :name; Npgsql takes the same placeholders without the colon.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            mNpg.Parameters.AddWithValue(parameterName.TrimStart(":"c), value)
        End Sub
    End Class

    Public NotInheritable Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly mNpg As NpgsqlDataAdapter

        Public Sub New(ByVal selectCommand As OracleCommand)
            mNpg = New NpgsqlDataAdapter(selectCommand.mNpg)
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return mNpg.Fill(dataTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mNpg.Dispose()
        End Sub
    End Class

End Namespace
