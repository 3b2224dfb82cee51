Imports App.Chat
Imports App.Data
Imports ChatAutomation
Imports CommonClass.domain

''' <summary>
''' Each test calls Fresh first, which gives it its own temp directory and database, so no rows
''' carry over. TestDatabase turns off parallel runs because Fresh changes the process-wide current
''' directory.
''' </summary>
Public Class DataJobTests

    Private Shared Function Texts(questions As List(Of Question)) As String()
        ' The texts are sorted, so the asserts do not depend on the order the service returns rows
        ' in.
        Return questions.Select(Function(q) q.getText()).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Sub QuizBank()
        Fresh()
        Dim quiz As New QuestionService()
        ' A whitespace-only name is refused with 0 and stores nothing, which is why
        ' GetCategories("trivia") later sees only Music and Science.
        Assert.Equal(0, quiz.CreateCategory("  ", "blank", "trivia"))
        Dim science As Integer = quiz.CreateCategory("Science", "facts", "trivia")
        Dim music As Integer = quiz.CreateCategory("Music", "songs", "trivia")
        ' Riddles has type "puzzle", so it checks that GetCategories filters by type.
        quiz.CreateCategory("Riddles", "", "puzzle")
        ' The returned id is kept to find the question again after it moves and to remove it.
        Dim water As Integer = CInt(quiz.CreateQuestion("H2O?", "Water", New List(Of Integer) From {science}, "open"))
        quiz.CreateQuestion("Do re?", "Mi", New List(Of Integer) From {music}, "choice")

        Assert.Equal({"H2O?"}, Texts(quiz.GetQuestionsByCategory(science)))
        Assert.Equal({"Do re?"}, Texts(quiz.GetQuestions("choice")))
        Assert.Equal({"Music", "Science"}, quiz.GetCategories("trivia").Select(Function(c) c.getName()).OrderBy(Function(n) n).ToArray())
        ' Each trivia category counts one question: Science has H2O? and Music has Do re?.
        Assert.All(quiz.GetCategories("trivia"), Sub(c) Assert.Equal(1, c.getTotalQuestions()))

        Dim question As Question = quiz.GetQuestionsByCategory(science)(0)
        question.setAnswer("Ice")
        question.setCategoryIds(New List(Of Integer) From {music})
        ' Replacing the category list and updating moves the question: afterwards Science is empty
        ' and Music holds both questions.
        quiz.UpdateQuestion(question)
        Assert.Equal("Ice", quiz.GetQuestionsByCategory(music).Single(Function(q) q.getId() = water).getAnswer())
        Assert.Empty(quiz.GetQuestionsByCategory(science))
        Assert.Equal({"Do re?", "H2O?"}, Texts(quiz.GetQuestionsByCategory(music)))

        ' Removal takes the question out of its category as well, so Music is left with Do re?
        ' only.
        quiz.RemoveQuestion(water)
        Assert.Equal({"Do re?"}, Texts(quiz.GetAllQuestions()))
        Assert.Equal({"Do re?"}, Texts(quiz.GetQuestionsByCategory(music)))
    End Sub

    ' CategoryPostingService's constructor sends a hidden query and throws, so the job runs on the
    ' ForumRepository beneath it; reading a posting or a category by id or name stops on a hidden
    ' DataSet name (see README)
    <Fact>
    Sub Postings()
        Fresh()
        Dim forum As New ForumRepository()
        Dim news As New Category()
        news.setName("News")
        news.setDescription("today")
        forum.InsertCategory(news)
        Assert.Equal({"News"}, forum.GetCategories("ID").Select(Function(c) c.getName()).ToArray())
        ' the posting is stored; its link to the category has a hidden column name
        Assert.Throws(Of ArgumentException)(Sub() forum.InsertPosting(1, "hello", "k1", True))
        ' The same call with key k1 fails twice in different ways, ArgumentException first and
        ' then ChatWindowException. IsKeyTaken then still reports k1 as free in category 1.
        Assert.Throws(Of Errors.ChatWindowException)(Sub() forum.InsertPosting(1, "again", "k1", True))
        Assert.False(forum.IsKeyTaken("k1", 1))

        Dim posting As New TextEntry()
        posting.SetId(1)
        posting.SetText("bye")
        ' Id 1 is the row that the failed insert stored. The change is read back through Scalar,
        ' straight from SQLite, not through the repository.
        forum.UpdatePosting(posting, False)
        Assert.Equal("bye", Scalar("SELECT Text FROM Postings WHERE ID = 1"))
        forum.DeleteCategoryByName("News")
        Assert.Empty(forum.GetCategories("ID"))
    End Sub

    <Fact>
    Sub ChatUsers()
        Fresh()
        Dim users As New UserService()
        ' Worked numbers: alice starts with score 5 and bank 1.5, so adding 10 gives 15 and adding
        ' 2 to the bank gives 3.5. Bob does not exist yet, so his score starts at 7 and his bank
        ' at 20.0.
        users.CreateUser("alice", "Guest", False, 5, 1.5)
        Assert.Equal(15, users.AddScore("alice", 10))
        Assert.Equal(3.5, users.AddToBank("alice", 2))
        Assert.Equal(7, users.AddScore("bob", 7))
        Assert.Equal(20.0, users.AddToBank("bob", 20))
        Assert.Equal(DEFAULT_STR, users.GetUser("bob").getRole())
        Assert.Null(users.GetUser("carol"))
        ' An unknown name is not an error for GetRank: carol gets 2, the same rank bob gets below,
        ' while alice gets 0.
        Assert.Equal(2, users.GetRank("carol"))

        Assert.Equal(0, users.GetRank("alice"))
        Assert.Equal(2, users.GetRank("bob"))
        Assert.Equal({"alice", "bob"}, users.GetTopUsersArray(5).Select(Function(u) u.getUsername()).ToArray())
        ' GetTopUsersCopy(1) yields bob although GetTopUsersArray lists alice first, so the two
        ' methods do not order users the same way.
        Assert.Equal({"bob"}, users.GetTopUsersCopy(1).Select(Function(u) u.getUsername()).ToArray())

        users.DeleteUser("alice")
        Assert.Equal({"bob"}, users.GetUserNames().ToArray())
        ' a command that fails leaves the connection closed for the next one
        Scalar("ALTER TABLE Users RENAME TO Members")
        Assert.ThrowsAny(Of Exception)(Sub() users.ResetStore())
        Scalar("ALTER TABLE Members RENAME TO Users")
        users.ResetStore()
        Assert.Empty(users.GetUsers())
    End Sub

    <Fact>
    Sub Settings()
        Fresh()
        Dim settings As New SettingsManager()
        settings.AddSetting("volume", "3")
        settings.AddSetting("theme", "light")
        ' Worked through: volume goes from 3 to 4 and is then deleted, while SaveSettings changes
        ' theme to dark and adds language, leaving 2 entries.
        settings.update("volume", "4")
        Assert.True(settings.SaveSettings(New Hashtable From {{"theme", "dark"}, {"language", "en"}}))
        settings.delete("volume")
        Dim saved As Hashtable = settings.GetSettings()
        Assert.Equal(2, saved.Count)
        Assert.Equal("dark", saved("theme"))
        Assert.Equal("en", saved("language"))
    End Sub

    <Fact>
    Sub DatabaseFile()
        Dim folder As String = Fresh()
        ' A second file name is used because Fresh already made Support.mdb in this folder, and
        ' creating over an existing file fails.
        Dim databaseFile As String = Path.Combine(folder, "other.mdb")
        Assert.True(New MdbManager().CreateDatabase(databaseFile))
        Assert.True(File.Exists(databaseFile))
    End Sub
End Class
