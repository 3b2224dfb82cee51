' Manages OleDb database files: it lists the tables of the file behind Connection2, creates a new
' database file through ADOX, and runs one statement, generated from a column map, against a file
' given by path. GetTableNames works on the constructor's Connection2. CreateDatabase and
' CreateTables build their own connection strings from a file path and a password, so they do not
' depend on the constructor. Both creation methods report failure by showing a message box and
' returning False instead of throwing.
Imports System.Data.OleDb
Imports Schema
Imports Support
Imports Utilities

Namespace App.Data
    Public Class MdbManager
        Inherits OleDbRepositoryBase

        ''' <summary>
        ''' The name is resolved through AppUtility.GetConnectionString, and only GetTableNames uses
        ''' the resulting connection.
        ''' </summary>
        Public Sub New(Optional connectionString As String = "DataConnectionString")
            MyBase.ConnectionString2 = connectionString
            Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
        End Sub

        ''' <summary>
        ''' Check table name
        ''' </summary>
        Private Function IsExistTable(tableName As String) As Boolean
            ' Each call reopens the file through GetTableNames. If that fails, it returns an empty
            ' list, so the answer here is False.
            Dim lists As List(Of String) = GetTableNames() 'get all table name in file
            ' List.Contains compares strings ordinally, so a name that differs only in case is not
            ' found.
            If lists.Contains(tableName) Then 'check table name is exist or not
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Get all table name in your file
        ''' </summary>
        ''' <returns>The table List</returns>
        Public Function GetTableNames() As List(Of String)
            Dim dt As DataTable
            Dim tables As New List(Of String)

            Try

                Connection2.Open()
                ' Of the four restrictions for the Tables schema (catalog, schema, name, type),
                ' only the fourth is set, to a decrypted value.
                dt = Connection2.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, StringDecryptor.Decrypt("Åþq<÷")})
                Dim count As Integer = dt.Rows.Count - 1
                For index As Integer = 0 To count
                    tables.Add(CStr(dt.Rows(index)(StringDecryptor.Decrypt("Åþq<÷¤1w¨U"))))
                Next
                Connection2.Close()
            Catch ex As Exception
                ' Any failure, including one from Open, ends up here. The list then keeps whatever
                ' names were added before the error.
                Connection2.Close()
            End Try
            Return tables
        End Function

        ''' <summary>
        ''' Create new mdb file
        ''' </summary>
        ''' <param name="newMdbFilename">New file path</param>
        ''' <param name="password">The database password</param>
        Public Function CreateDatabase(newMdbFilename As String, Optional password As String = "") As Boolean
            Dim catalog As ADOX.Catalog = New ADOX.CatalogClass
            ' The connection string is a decrypted prefix, the file path, a decrypted middle part
            ' and the password, joined without escaping.
            Dim conn As String = StringDecryptor.Decrypt("") & newMdbFilename & StringDecryptor.Decrypt("") & password

            Try
                Try
                    catalog.Create(conn)
                Catch ex As Exception
                    ' The error is shown to the user and swallowed, so callers see only False.
                    MsgBox(ex.Message & StringDecryptor.Decrypt("") & ex.StackTrace, MsgBoxStyle.OkOnly)
                    Return False
                End Try
            Finally
                ' This Finally runs even after the Return False above.
                catalog = Nothing
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Update table to your file
        ''' </summary>
        ''' <param name="mdbFileName">The database file</param>
        ''' <param name="mapDataStructure">The mapping table define</param>
        ''' <param name="password">The database password</param>
        Public Function CreateTables(mdbFileName As String, mapDataStructure As Dictionary(Of String, ColumnDefinition), Optional password As String = "") As Boolean
            ' The statement runs against mdbFileName through its own connection, not against
            ' Connection2.
            Dim conn As String = StringDecryptor.Decrypt("") & mdbFileName & StringDecryptor.Decrypt("") & password
            Dim updateString As String
            Dim strData As String = StringDecryptor.Decrypt("")

            ' Column fragments appear in the order the dictionary enumerates its keys.
            For Each item In mapDataStructure.Keys
                Dim definition As ColumnDefinition = mapDataStructure(item)
                ' Types containing the decrypted marker take a separate shape that repeats the key
                ' and skips the not-null and default handling.
                If definition.GetDataType().Contains(StringDecryptor.Decrypt("Òðf>æ¾-")) Then
                    strData = strData & StringDecryptor.Decrypt("Ê") & item & StringDecryptor.Decrypt("") & definition.GetDataType() & StringDecryptor.Decrypt("") & item & StringDecryptor.Decrypt("")
                Else
                    strData = strData & StringDecryptor.Decrypt("Ê") & item & StringDecryptor.Decrypt("") & definition.GetDataType() & StringDecryptor.Decrypt("±")
                    If definition.GetIsNotNull() Then
                        strData = strData & StringDecryptor.Decrypt("ßðgPü®3zÅ")
                    End If
                    ' The default is added only when it differs from the decrypted comparison
                    ' value.
                    If definition.GetDefaultValue() <> StringDecryptor.Decrypt("") Then
                        strData = strData & StringDecryptor.Decrypt("") & definition.GetDefaultValue()
                    End If
                    strData &= StringDecryptor.Decrypt("½")
                End If
            Next

            'To remove the last character
            strData = strData.Remove(strData.Length - 1)

            'To query update
            updateString = StringDecryptor.Decrypt("") & strData & StringDecryptor.Decrypt("¸")

            'Create new Connection
            Dim connecition As OleDbConnection = New OleDbConnection(conn)
            Dim comm As OleDbCommand = New OleDbCommand(updateString, connecition)

            'To excute update table
            Try
                ' Any error from Open or ExecuteNonQuery is shown in a message box and turned into
                ' False. Any changes the statement made before failing are not undone here.
                Try
                    'Open connection
                    connecition.Open()
                    'Update table
                    comm.ExecuteNonQuery()
                    'Close connection
                    connecition.Close()
                Catch error_area As Exception
                    MsgBox(error_area.Message & StringDecryptor.Decrypt("") & error_area.StackTrace, MsgBoxStyle.OkOnly)
                    Return False
                End Try
            Finally
                ' The Finally block disposes the connection and the command on both the success
                ' path and the error path.
                If connecition IsNot Nothing Then
                    connecition.Dispose()
                    connecition = Nothing
                End If
                If comm IsNot Nothing Then
                    comm.Dispose()
                    comm = Nothing
                End If
            End Try

            Return True
        End Function

    End Class
End Namespace
