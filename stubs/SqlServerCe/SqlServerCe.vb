' Stand-in for System.Data.SqlServerCe, the SQL Server CE engine of the Pocket PC, which is
' Windows-only native code. It hands the work on to SQLite through Mono.Data.Sqlite, with only the
' members that the program calls.
Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Friend Module Origen
        ''' <summary>
        ''' Turns "data source=\My Documents\x.sdf" into the SQLite connection string of the file
        ''' that the program's own file calls see under MONO_IOMAP=all, /My Documents/x.sdf.
        ''' </summary>
        Function Sqlite(ByVal connectionString As String) As String
            Dim ruta As String = connectionString.Substring(connectionString.IndexOf("=") + 1).Trim()
            Return "Data Source=" & ruta.Replace("\", "/")
        End Function
    End Module

    Public Class SqlCeEngine
        Private mvarConexion As String

        Public Sub New(ByVal connectionString As String)
            mvarConexion = connectionString
        End Sub

        Public Sub CreateDatabase()
            Using Conex As New SqliteConnection(Sqlite(mvarConexion))
                Conex.Open()
                Using Comando As New SqliteCommand("PRAGMA user_version = 0", Conex)
                    Comando.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

    Public Class SqlCeConnection
        Friend Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Sqlite = New SqliteConnection(Origen.Sqlite(connectionString))
        End Sub

        ''' <summary>
        ''' SQLite opens lazily: reading the schema makes a file that is not a database throw here,
        ''' as SQL Server CE does.
        ''' </summary>
        Public Sub Open()
            Sqlite.Open()
            Using Comando As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master", Sqlite)
                Comando.ExecuteScalar()
            End Using
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class SqlCeParameter
        Friend Sqlite As SqliteParameter

        Public Sub New(ByVal name As String, ByVal value As Object)
            Sqlite = New SqliteParameter(name, value)
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Private mvarComando As SqliteCommand

        Friend Sub New(ByVal Comando As SqliteCommand)
            mvarComando = Comando
        End Sub

        Public Function Add(ByVal value As SqlCeParameter) As SqlCeParameter
            mvarComando.Parameters.Add(value.Sqlite)
            Return value
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlCeParameter
            Return Add(New SqlCeParameter(parameterName, value))
        End Function
    End Class

    Public Class SqlCeCommand
        Private mvarComando As SqliteCommand
        Private mvarParametros As SqlCeParameterCollection

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            mvarComando = New SqliteCommand(commandText, connection.Sqlite)
            mvarParametros = New SqlCeParameterCollection(mvarComando)
        End Sub

        Public Property CommandType() As CommandType
            Get
                Return mvarComando.CommandType
            End Get
            Set(ByVal Value As CommandType)
                mvarComando.CommandType = Value
            End Set
        End Property

        Public ReadOnly Property Parameters() As SqlCeParameterCollection
            Get
                Return mvarParametros
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mvarComando.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            Return New SqlCeDataReader(mvarComando.ExecuteReader())
        End Function
    End Class

    Public Class SqlCeDataReader
        Private mvarDatos As SqliteDataReader

        Friend Sub New(ByVal Datos As SqliteDataReader)
            mvarDatos = Datos
        End Sub

        Public Function Read() As Boolean
            Return mvarDatos.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mvarDatos(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return mvarDatos(index)
            End Get
        End Property

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return mvarDatos.FieldCount
            End Get
        End Property

        Public Sub Close()
            mvarDatos.Close()
        End Sub
    End Class

    Public Class SqlCeDataAdapter
        Friend Sqlite As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlCeConnection)
            Sqlite = New SqliteDataAdapter(selectCommandText, selectConnection.Sqlite)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Fill(dataSet, srcTable)
        End Function

        Public Function Update(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Update(dataSet, srcTable)
        End Function
    End Class

    ''' <summary>
    ''' Gives the adapter its insert, update and delete commands. Rows are found by their key
    ''' alone, so that an edit or a delete also reaches rows that hold a date or a REAL.
    ''' </summary>
    Public Class SqlCeCommandBuilder
        Private mvarBuilder As SqliteCommandBuilder

        Public Sub New(ByVal adapter As SqlCeDataAdapter)
            mvarBuilder = New SqliteCommandBuilder(adapter.Sqlite)
            mvarBuilder.ConflictOption = ConflictOption.OverwriteChanges
        End Sub
    End Class

End Namespace
