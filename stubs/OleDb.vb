' Stand-in for System.Data.OleDb, whose Mono build only throws "OleDb is not implemented" (the
' OLE DB providers are Windows DLLs). Just the members the forum calls, handed on to
' MySqlConnector against MariaDB; it binds ? by position, whatever the parameter names.
Imports MySqlConnector

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Friend ReadOnly Inner As MySqlConnection

        Public Sub New(connectionString As String)
            Inner = New MySqlConnection(connectionString)
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose()
            Inner.Dispose()
        End Sub
    End Class

    Friend Class OleDbCommand
        Friend ReadOnly Inner As New MySqlCommand()
        Public ReadOnly Parameters As New OleDbParameterCollection(Inner.Parameters)

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public WriteOnly Property Connection As OleDbConnection
            Set(value As OleDbConnection)
                ' Setting Nothing here throws on value.Inner, unlike OleDbCommand.Connection,
                ' which accepts Nothing. It also cannot be read back here.
                Inner.Connection = value.Inner
            End Set
        End Property

        Public Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Inner.ExecuteReader())
        End Function
    End Class

    Friend Class OleDbParameter
        Friend ReadOnly Inner As MySqlParameter

        Public Sub New(name As String, value As Object)
            Inner = New MySqlParameter(name, value)
        End Sub
    End Class

    Friend Class OleDbParameterCollection
        Private ReadOnly inner As MySqlParameterCollection

        Friend Sub New(parameters As MySqlParameterCollection)
            inner = parameters
        End Sub

        ' The type is left to the server, which converts the value as the column needs.
        Public Function Add(name As String, type As OleDbType) As MySqlParameter
            ' The real overload creates a parameter of the given OleDbType. Here that type is
            ' dropped and the value starts as Nothing.
            Return inner.Add(New MySqlParameter(name, Nothing))
        End Function

        Public Function Add(parameter As OleDbParameter) As MySqlParameter
            Return inner.Add(parameter.Inner)
        End Function

        Public Function AddWithValue(name As String, value As Object) As MySqlParameter
            Return inner.AddWithValue(name, value)
        End Function

        Public Sub Clear()
            inner.Clear()
        End Sub
    End Class

    Friend Class OleDbDataReader
        Private ReadOnly inner As MySqlDataReader

        Friend Sub New(reader As MySqlDataReader)
            inner = reader
        End Sub

        Public Function Read() As Boolean
            Return inner.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return inner(name)
            End Get
        End Property

        Public Sub Close()
            inner.Close()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Public SelectCommand As OleDbCommand

        Public Function Fill(dataSet As DataSet, Optional srcTable As String = "Table") As Integer
            Return New MySqlDataAdapter(SelectCommand.Inner).Fill(dataSet, srcTable)
        End Function
    End Class

End Namespace
