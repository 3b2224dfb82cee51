' Replacement for the ADOX catalog (ProgID ADOX.Catalog) that MdbManager creates database files with:
' there is no COM here. Part of the OleDb replacement beside it; the file it makes is an empty SQLite
' database, which that replacement opens.
Imports System.Data.OleDb
Imports System.IO
Imports Mono.Data.Sqlite

Namespace ADOX

    Public Interface Catalog
        Sub Create(connectString As String)
    End Interface

    Public Class CatalogClass
        Implements Catalog

        ''' <summary>
        ''' Makes the database file named by the connection string; an existing file is an error.
        ''' </summary>
        Public Sub Create(connectString As String) Implements Catalog.Create
            Dim databaseFile As String = OleDbConnection.DataSourceOf(connectString)
            If File.Exists(databaseFile) Then Throw New IOException("Database already exists: " & databaseFile)
            SqliteConnection.CreateFile(databaseFile)
        End Sub
    End Class
End Namespace
