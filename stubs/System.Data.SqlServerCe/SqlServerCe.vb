' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which runs on Windows only.
' It hands the work on to SQLite through Mono.Data.Sqlite and turns the SQL Server Compact
' dialect that the project's SQL uses into SQLite's. Only the members that the project calls.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeException
        Inherits DbException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class SqlCeConnection
        Implements IDisposable

        Private m_connection_string As String
        Friend Sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            m_connection_string = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return m_connection_string
            End Get
            Set(ByVal Value As String)
                m_connection_string = Value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property

        ''' <summary>
        ''' The file named by Data Source must exist, as SQL Server Compact wants it.
        ''' </summary>
        Public Sub Open()
            Dim con As New SqliteConnection("Data Source=" & FilePath(m_connection_string) & ";FailIfMissing=True")
            Try
                con.Open()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
            ' Calling Open on a connection that is already open makes a second SQLite connection
            ' and replaces the first one here without closing it, while SQL Server Compact, like
            ' other ADO.NET providers, throws InvalidOperationException.
            Sqlite = con
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
            Sqlite = Nothing
        End Sub

        Public Function CreateCommand() As SqlCeCommand
            Return New SqlCeCommand("", Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' The Data Source of a connection string, with |DataDirectory| and backslashes resolved.
        ''' </summary>
        Friend Shared Function FilePath(ByVal connectionString As String) As String
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            Dim path As String = CStr(builder("Data Source")).Trim()
            Dim data_directory As Object = AppDomain.CurrentDomain.GetData("DataDirectory")
            If data_directory Is Nothing Then data_directory = AppDomain.CurrentDomain.BaseDirectory
            path = path.Replace("|DataDirectory|", CStr(data_directory) & "\")
            Return path.Replace("\", "/").Replace("//", "/")
        End Function
    End Class

    Public Class SqlCeParameter
        Private m_direction As ParameterDirection = ParameterDirection.Input

        Public Property ParameterName() As String
        Public Property Value() As Object

        Public Property Direction() As ParameterDirection
            Get
                Return m_direction
            End Get
            Set(ByVal Value As ParameterDirection)
                m_direction = Value
            End Set
        End Property
    End Class

    Public Class SqlCeParameterCollection
        Inherits List(Of SqlCeParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlCeParameter
            Dim parameter As New SqlCeParameter With {.ParameterName = parameterName, .Value = value}
            Add(parameter)
            Return parameter
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal parameterName As String) As SqlCeParameter
            Get
                Dim parameter As SqlCeParameter = Find(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
                If parameter Is Nothing Then Throw New IndexOutOfRangeException("No parameter " & parameterName)
                Return parameter
            End Get
        End Property
    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Public Property CommandText() As String
        Public Property CommandType() As CommandType = CommandType.Text
        Public Property Connection() As SqlCeConnection
        Public ReadOnly Property Parameters() As New SqlCeParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' The result also goes into a parameter whose Direction is ReturnValue.
        ''' </summary>
        Public Function ExecuteScalar() As Object
            Dim result As Object
            Try
                result = ToSqlite().ExecuteScalar()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
            For Each parameter As SqlCeParameter In Parameters
                If parameter.Direction = ParameterDirection.ReturnValue Then parameter.Value = result
            Next
            Return result
        End Function

        Friend Function ToSqlite() As SqliteCommand
            Dim sql As String = Translate(CommandText)
            Dim command As New SqliteCommand(sql, Connection.Sqlite)
            For Each parameter As SqlCeParameter In Parameters
                Dim name As String = parameter.ParameterName
                If Not name.StartsWith("@") Then name = "@" & name
                If parameter.Direction <> ParameterDirection.ReturnValue AndAlso sql.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    command.Parameters.AddWithValue(name, If(parameter.Value, DBNull.Value))
                End If
            Next
            Return command
        End Function

        ''' <summary>
        ''' Holds nothing to release: each run makes its SQLite command afresh.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' SQL Server Compact's IsNull, + beside a string literal, INSERT without INTO and a number
        ''' run into a keyword, as SQLite reads them; string literals stay as they are.
        ''' </summary>
        Friend Shared Function Translate(ByVal sql As String) As String
            Dim parts As String() = Regex.Split(sql, "('(?:[^']|'')*')")
            For i As Integer = 0 To parts.Length - 1 Step 2
                Dim part As String = parts(i)
                part = Regex.Replace(part, "\bIsNull\s*\(", "IfNull(", RegexOptions.IgnoreCase)
                part = Regex.Replace(part, "\bINSERT\s+(?!INTO\b)", "INSERT INTO ", RegexOptions.IgnoreCase)
                part = Regex.Replace(part, "(?<![\w.@])(\d+(?:\.\d+)?)(?=[A-Za-z])", "$1 ")
                If i > 0 Then part = Regex.Replace(part, "^(\s*)\+", "$1||")
                If i < parts.Length - 1 Then part = Regex.Replace(part, "\+(\s*)$", "||$1")
                parts(i) = part
            Next
            Return String.Concat(parts)
        End Function
    End Class

    Public Class SqlCeDataAdapter
        Private m_command As SqlCeCommand

        Public Sub New(ByVal selectCommand As SqlCeCommand)
            m_command = selectCommand
        End Sub

        ''' <summary>
        ''' Opens a closed connection and closes it again; an open one stays open.
        ''' </summary>
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Dim opened As Boolean = m_command.Connection.State = ConnectionState.Closed
            If opened Then m_command.Connection.Open()
            Try
                Return New SqliteDataAdapter(m_command.ToSqlite()).Fill(dataSet)
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            Finally
                If opened Then m_command.Connection.Close()
            End Try
        End Function
    End Class

    Public Class SqlCeEngine
        Implements IDisposable

        Public Property LocalConnectionString() As String

        Public Sub CreateDatabase()
            Dim path As String = SqlCeConnection.FilePath(LocalConnectionString)
            If File.Exists(path) Then Throw New SqlCeException("The database file already exists: " & path, Nothing)
            SqliteConnection.CreateFile(path)
        End Sub

        ''' <summary>
        ''' Dispose does nothing in this stub, while the real SqlCeEngine releases the engine here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
