Imports System.IO
Imports App.Data
Imports ChatAutomation
Imports CommonClass.domain
Imports Mono.Data.Sqlite

' Part 001 example: a new database with the part's tables, a quiz category with questions, chat users' scores and settings.
Module SupportExample
    Sub Main()
        ' The folder is deleted first, so every run starts without Support.mdb. Creating a
        ' database over an existing file is an error.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "support-example")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        ' The services made below get no path to the database, so they depend on this folder being
        ' the current directory.
        Environment.CurrentDirectory = folder
        Dim databaseFile As String = Path.Combine(folder, "Support.mdb")
        ' CreateDatabase makes only an empty file. The tables come from schema.sql, which is read
        ' from the program's own folder and not from the temp folder, so schema.sql must sit
        ' beside the executable.
        Call New MdbManager().CreateDatabase(databaseFile)
        Using connection As New SqliteConnection("Data Source=" & databaseFile)
            connection.Open()
            ' The whole script is sent in one ExecuteNonQuery call.
            Call New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), connection).ExecuteNonQuery()
        End Using

        Dim quiz As New QuestionService()
        ' The returned category id links both questions below to Science.
        Dim science As Integer = quiz.CreateCategory("Science", "facts", "trivia")
        quiz.CreateQuestion("H2O?", "Water", New List(Of Integer) From {science}, "open")
        quiz.CreateQuestion("NaCl?", "Salt", New List(Of Integer) From {science}, "open")
        For Each question As Question In quiz.GetQuestionsByCategory(science)
            Console.WriteLine("quiz: " & question.getText() & " -> " & question.getAnswer())
        Next

        Dim users As New UserService()
        ' AddScore also accepts a name with no user yet; the tests show an unknown name getting
        ' its first score this way.
        users.AddScore("alice", 10)
        users.AddScore("bob", 25)
        For Each user As User In users.GetTopUsersArray(2)
            Console.WriteLine("top: " & user.getUsername() & " " & user.getScore())
        Next

        Dim settings As New SettingsManager()
        settings.AddSetting("theme", "dark")
        ' On this fresh database only the theme setting exists.
        Console.WriteLine("settings: " & settings.GetSettings().Count)
    End Sub
End Module
