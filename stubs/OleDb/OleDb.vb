' Replacement for the System.Data.OleDb members that part 001 calls: Mono has no OLE DB provider.
' Compiled into 001_Support/src/App.vbproj when not building on Windows. It hands every call on to
' Mono.Data.Sqlite, so an "Access database" here is an SQLite file, and it turns the Access SQL that
' the part sends into SQLite's (a bare table name, DELETE * FROM, ISNULL(x), @@IDENTITY).
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Inner As SqliteConnection
        Private ReadOnly _connectionString As String
        Private ReadOnly _file As String

        ''' <summary>
        ''' A string with no Provider keyword is accepted here, while System.Data.OleDb throws
        ''' ArgumentException when Provider is missing.
        ''' </summary>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
            _file = DataSourceOf(connectionString)
            Inner = New SqliteConnection("Data Source=" & _file)
        End Sub

        ''' <summary>
        ''' Read-only here, while the real OleDbConnection.ConnectionString can also be set.
        ''' </summary>
        Public ReadOnly Property ConnectionString As String
            Get
                Return _connectionString
            End Get
        End Property

        ''' <summary>
        ''' The file named by Data Source; a string with no key=value pair is the file name itself.
        ''' </summary>
        Friend Shared Function DataSourceOf(connectionString As String) As String
            If String.IsNullOrWhiteSpace(connectionString) Then Return ""
            If Not connectionString.Contains("=") Then Return Path.GetFullPath(connectionString.Trim())
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            If Not builder.ContainsKey("Data Source") Then Throw New ArgumentException("No Data Source in the connection string.")
            Return Path.GetFullPath(CStr(builder("Data Source")))
        End Function

        Public Sub Open()
            ' A missing file gives FileNotFoundException here, whereas the Jet provider reports it
            ' as an OleDbException.
            If Not File.Exists(_file) Then Throw New FileNotFoundException("Could not find file '" & _file & "'.", _file)
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        ''' <summary>
        ''' The TABLES schema rowset: one row per table or view, filtered by the restrictions
        ''' (catalog, schema, name, type), Nothing matching anything.
        ''' </summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' Only the Tables rowset is answered, and with four columns; the real method serves
            ' many schema GUIDs and more columns.
            If schema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException(schema.ToString())
            Dim result As New DataTable("Tables")
            For Each name As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                result.Columns.Add(name, GetType(String))
            Next
            Dim command As New SqliteCommand("SELECT name, upper(type) FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%' ORDER BY name", Inner)
            Using reader As SqliteDataReader = command.ExecuteReader()
                While reader.Read()
                    Dim row As Object() = {Nothing, Nothing, reader.GetString(0), reader.GetString(1)}
                    Dim wanted As Boolean = True
                    For index As Integer = 0 To Math.Min(restrictions.Length, row.Length) - 1
                        If restrictions(index) IsNot Nothing AndAlso Not Object.Equals(restrictions(index), row(index)) Then wanted = False
                    Next
                    If wanted Then result.Rows.Add(row)
                End While
            End Using
            Return result
        End Function
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteCommand()

        Public Property CommandText As String
        Public Property Connection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' SQLite binds parameters by their names, whereas System.Data.OleDb binds them by position
        ''' and ignores the names.
        ''' </summary>
        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return Inner.Parameters
            End Get
        End Property

        ''' <summary>
        ''' Hands the text, as SQLite reads it, and the connection to the SQLite command.
        ''' </summary>
        Friend Function Prepared() As SqliteCommand
            If String.IsNullOrEmpty(CommandText) Then Throw New InvalidOperationException("The command's CommandText property has not been initialized.")
            ' Unlike System.Data.OleDb, which hands CommandText to the provider unchanged, the
            ' text is rewritten by AccessSql before it runs.
            Inner.CommandText = AccessSql.ToSqlite(CommandText)
            Inner.Connection = Connection.Inner
            Return Inner
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Prepared().ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Prepared().ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbRowUpdatedEventArgs
        Inherits RowUpdatedEventArgs

        Public Sub New(e As RowUpdatedEventArgs)
            MyBase.New(e.Row, e.Command, e.StatementType, e.TableMapping)
        End Sub
    End Class

    Public Delegate Sub OleDbRowUpdatedEventHandler(sender As Object, e As OleDbRowUpdatedEventArgs)

    Public Class OleDbDataAdapter
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteDataAdapter()

        Public Property SelectCommand As OleDbCommand
        Public Property UpdateCommand As OleDbCommand

        Public Event RowUpdated As OleDbRowUpdatedEventHandler

        Public Sub New()
            AddHandler Inner.RowUpdated, Sub(sender, e) RaiseEvent RowUpdated(Me, New OleDbRowUpdatedEventArgs(e))
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            Me.New()
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Friend Function Prepared() As SqliteDataAdapter
            Inner.SelectCommand = SelectCommand.Prepared()
            Return Inner
        End Function

        Public Function Fill(dataSet As DataSet) As Integer
            Return Prepared().Fill(dataSet)
        End Function

        ''' <summary>
        ''' Only SelectCommand is passed on, so an UpdateCommand that was set is ignored, unlike the
        ''' real adapter, which runs it.
        ''' </summary>
        Public Function Update(dataSet As DataSet) As Integer
            Return Prepared().Update(dataSet)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly Inner As SqliteCommandBuilder

        ''' <summary>
        ''' Writes the adapter's INSERT, UPDATE and DELETE commands from its SELECT.
        ''' </summary>
        Public Sub New(adapter As OleDbDataAdapter)
            Inner = New SqliteCommandBuilder(adapter.Prepared())
        End Sub
    End Class

    ''' <summary>
    ''' Access SQL as SQLite reads it.
    ''' </summary>
    Friend Module AccessSql
        Private ReadOnly BareTable As New Regex("^\s*(\[[^\]]+\]|[A-Za-z_]\w*)\s*;?\s*$")
        Private ReadOnly DeleteAll As New Regex("^(\s*DELETE)\s+\*\s+(FROM\b)", RegexOptions.IgnoreCase)
        Private ReadOnly IsNullCall As New Regex("\bISNULL\s*\(", RegexOptions.IgnoreCase)

        Function ToSqlite(sql As String) As String
            Dim table As Match = BareTable.Match(sql)
            If table.Success Then Return "SELECT * FROM " & table.Groups(1).Value
            sql = DeleteAll.Replace(sql, "$1 $2")
            sql = Regex.Replace(sql, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
            Dim found As Match = IsNullCall.Match(sql)
            While found.Success
                ' ISNULL(x) becomes ((x) IS NULL): find the closing parenthesis of the call
                Dim depth As Integer = 1
                Dim closing As Integer = found.Index + found.Length
                While depth > 0
                    If sql(closing) = "("c Then depth += 1
                    If sql(closing) = ")"c Then depth -= 1
                    closing += 1
                End While
                Dim argument As String = sql.Substring(found.Index + found.Length, closing - 1 - found.Index - found.Length)
                sql = sql.Substring(0, found.Index) & "((" & argument & ") IS NULL)" & sql.Substring(closing)
                found = IsNullCall.Match(sql)
            End While
            Return sql
        End Function
    End Module
End Namespace
