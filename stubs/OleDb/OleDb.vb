' Stand-in for System.Data.OleDb, which mono does not implement (even an unopened
' OleDbConnection throws from its finalizer). The program only reaches SQL Server through the
' SQLOLEDB provider, so these classes hand that connection string, less Provider and
' Persist Security Info, to System.Data.SqlClient and pass commands, readers and Fill through.
' They stand in the global namespace and again in namespace OleDb, so the program's names bind
' here before System.Data.OleDb.
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace Global.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly mSql As New SqlConnection()
        Private mConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' Keeps the OLE DB text as given and hands SqlClient the keys it knows.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(value As String)
                mConnectionString = value
                ' Any Provider named is dropped here, so every string goes to SqlClient whatever
                ' provider it names; a string with no Provider key is accepted as well, which the
                ' framework's OleDbConnection rejects.
                Dim builder As New DbConnectionStringBuilder()
                builder.ConnectionString = value
                builder.Remove("Provider")
                builder.Remove("Persist Security Info")
                mSql.ConnectionString = builder.ConnectionString
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mSql.State
            End Get
        End Property

        Public Sub Open()
            mSql.Open()
        End Sub

        Public Sub Close()
            mSql.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mSql.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly mSql As New SqlCommand()
        Private mConnection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(value As OleDbConnection)
                mConnection = value
                mSql.Connection = If(value Is Nothing, Nothing, value.mSql)
            End Set
        End Property

        Public Property CommandText As String
            Get
                Return mSql.CommandText
            End Get
            Set(value As String)
                mSql.CommandText = value
            End Set
        End Property

        Public Property CommandTimeout As Integer
            Get
                Return mSql.CommandTimeout
            End Get
            Set(value As Integer)
                mSql.CommandTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' SQLOLEDB opens another connection when one already has a result set open, so each reader
        ''' gets a connection of its own, closed with the reader.
        ''' </summary>
        Public Function ExecuteReader() As Global.OleDbDataReader
            ' Unlike the framework's OleDbCommand, which reads on the command's own connection and
            ' throws unless that connection is open, this opens a new SqlConnection from that
            ' connection's string, so the command's connection may even be closed.
            Dim readerConnection As New SqlConnection(mSql.Connection.ConnectionString)
            readerConnection.Open()
            Dim readerCommand As New SqlCommand(CommandText, readerConnection) With {.CommandTimeout = CommandTimeout}
            Return New Global.OleDbDataReader(readerCommand.ExecuteReader(CommandBehavior.CloseConnection))
        End Function

        Public Function ExecuteScalar() As Object
            Return mSql.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return mSql.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mSql.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        ''' <summary>
        ''' Opens a closed connection for the fill and closes it again, as the framework's does.
        ''' </summary>
        Public Function Fill(dataTable As DataTable) As Integer
            Using adapter As New SqlDataAdapter(SelectCommand.mSql)
                Return adapter.Fill(dataTable)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly mReader As SqlDataReader

        Friend Sub New(reader As SqlDataReader)
            mReader = reader
        End Sub

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mReader(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return mReader(ordinal)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mReader.FieldCount
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        Public Function GetName(ordinal As Integer) As String
            Return mReader.GetName(ordinal)
        End Function

        Public Function GetOrdinal(name As String) As Integer
            Return mReader.GetOrdinal(name)
        End Function

        Public Function IsDBNull(ordinal As Integer) As Boolean
            Return mReader.IsDBNull(ordinal)
        End Function

        Public Sub Close()
            mReader.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mReader.Dispose()
        End Sub
    End Class
End Namespace

Public Class OleDbConnection
    Inherits OleDb.OleDbConnection

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub
End Class

Public Class OleDbCommand
    Inherits OleDb.OleDbCommand

    Public Sub New()
    End Sub

    Public Sub New(commandText As String, connection As OleDb.OleDbConnection)
        MyBase.New(commandText, connection)
    End Sub
End Class

Public Class OleDbDataAdapter
    Inherits OleDb.OleDbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(selectCommand As OleDb.OleDbCommand)
        MyBase.New(selectCommand)
    End Sub
End Class

Public Class OleDbDataReader
    Inherits OleDb.OleDbDataReader

    Friend Sub New(reader As SqlDataReader)
        MyBase.New(reader)
    End Sub
End Class
