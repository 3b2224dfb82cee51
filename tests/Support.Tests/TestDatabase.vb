Imports App.Data
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestDatabase
    ''' <summary>
    ''' Makes a new current directory with the database that the DataConnectionString setting names:
    ''' the file through MdbManager.CreateDatabase, its tables from the part's schema.sql.
    ''' </summary>
    Function Fresh() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "support-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Dim databaseFile As String = Path.Combine(folder, "Support.mdb")
        Assert.True(New MdbManager().CreateDatabase(databaseFile))
        Using connection As New SqliteConnection("Data Source=" & databaseFile)
            connection.Open()
            Using command As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        Return folder
    End Function

    ' one value read straight from the current test database
    Function Scalar(sql As String) As Object
        Using connection As New SqliteConnection("Data Source=" & Path.GetFullPath("Support.mdb"))
            connection.Open()
            Return New SqliteCommand(sql, connection).ExecuteScalar()
        End Using
    End Function
End Module
