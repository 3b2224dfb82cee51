Imports App.Chat
Imports App.Data
Imports ChatAutomation
Imports Stubs
Imports Support
Imports Utilities

Public Class DialogTests
    Implements IDisposable

    ' texts of the message boxes answered, and errors the forms' events raised
    Private ReadOnly boxes As New List(Of String)
    Private ReadOnly errors As New List(Of Exception)
    Private ReadOnly answerer As New Timer With {.Interval = 50}
    Private ReadOnly main As New Form()

    Public Sub New()
        Fresh()
        AddHandler Application.ThreadException, AddressOf OnThreadException
        AddHandler answerer.Tick, AddressOf AnswerBoxes
        answerer.Start()
        main.Show()
    End Sub

    Private Sub OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
        errors.Add(e.Exception)
    End Sub

    ' closes each message box (a modal form) and keeps its text
    Private Sub AnswerBoxes(sender As Object, e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
            Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            boxes.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
            box.Close()
        Next
    End Sub

    Private Shared Function Opened(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Private Shared Sub Click(form As Form, name As String)
        form.Controls.Find(name, True).OfType(Of Button)().Single().PerformClick()
    End Sub

    Private Shared Function Field(form As Form, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Stop()
        RemoveHandler Application.ThreadException, AddressOf OnThreadException
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            form.Dispose()
        Next
    End Sub

    <Fact>
    Sub PostingEditorStoresAndRefillsTheList()
        Dim forum As New ForumRepository()
        Dim news As New CommonClass.domain.Category()
        news.setName("News")
        forum.InsertCategory(news)
        ' CategoryPostingService's constructor stops on a hidden query (README): the test makes the service
        ' without it and gives it the ForumRepository that the constructor makes
        Dim service As CategoryPostingService = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(CategoryPostingService)), CategoryPostingService)
        GetType(CategoryPostingService).GetField("forumDAO", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(service, forum)
        Dim postings As New ListBox()

        service.ShowPostingDialog("EditItem", 1, postings, main, service)
        Dim editor As EditorForm = Opened(Of EditorForm)()
        Assert.NotNull(CType(Field(editor, "btnBold"), Button).Image)
        Click(editor, "btnSubmit")
        Assert.Single(boxes)
        Field(editor, "rtfBox").Text = "hello"
        Click(editor, "btnSubmit")
        ' stored; its link to the category has a hidden column name, which the editor reports and stays open
        Assert.Contains("hello", CStr(Scalar("SELECT Text FROM Postings WHERE ID = 1")))
        Assert.True(editor.Visible)
        Assert.Equal(2, boxes.Count)

        ' linked by the test; edited, the posting is stored and the list refilled
        Scalar("INSERT INTO Categories_Postings VALUES (1, 1)")
        Dim posting As New TextEntry()
        posting.SetId(1)
        service.ShowPostingDialog("EditText", 1, postings, main, service, posting)
        editor = Application.OpenForms.OfType(Of EditorForm)().Last()
        Field(editor, "rtfBox").Text = "bye"
        Click(editor, "btnSubmit")
        Assert.True(editor.IsDisposed)
        Assert.Contains("bye", postings.Items.Cast(Of TextEntry)().Single().GetText())
        Assert.Equal(2, boxes.Count)

        ' opened on a posting, the editor adds it again as a new one
        posting.SetText("again")
        service.ShowPostingDialog("", 1, postings, main, service, posting)
        editor = Application.OpenForms.OfType(Of EditorForm)().Last()
        Click(editor, "btnAddAsNew")
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Postings"))
        Assert.Empty(errors)
    End Sub

    <Fact>
    Sub DialogsOpenFromTheirCalls()
        AppUtility.ShowRtfMessage(main, "{\rtf1 Hello \b bold\b0}")
        Assert.Equal("Hello bold", Field(Opened(Of UpgradeForm)(), "txtUpgrade").Text)

        AppUtility.ShowProgramPopup(main, 3)
        Dim contact As ContactForm = Opened(Of ContactForm)()
        Assert.Same(main, contact.Owner)
        Assert.Equal(New Point(CInt(main.Left + (main.Width - contact.Width) / 2), CInt(main.Top + (main.Height - contact.Height) / 2)), contact.Location)

        ' a group code shorter than four digits is refused before any window is looked for
        Assert.False(New ChatRoomAutomator("").TryOpenGroup("mira", 12))

        ' no chat program here: the chat-window classes' first user32 call fails while the list is filled
        Dim picker As New RoomPickerForm()
        picker.Configure(New Label(), False)
        picker.Show()
        Application.DoEvents()
        Assert.Empty(CType(Field(picker, "listRoom"), ListBox).Items)
        Assert.NotEmpty(errors)

        ' the language editor hands its text to LanguageService, whose hidden SQL fails: it says so and stays
        Dim languages As New LanguageEditorForm()
        languages.BindLanguage(New ListBox(), New LanguageService(), New Hashtable(), "")
        languages.Show()
        Click(languages, "btnLangSave")
        Field(languages, "txtLangId").Text = "en"
        Field(languages, "rtfLanguage").Text = "English"
        Click(languages, "btnLangSave")
        Assert.Equal(2, boxes.Count)
        Assert.True(languages.Visible)
        Assert.All(errors, Sub(e) Assert.IsType(Of EntryPointNotFoundException)(e))
    End Sub

    <Fact>
    Sub LicenceCheckIsRefusedAndOpensActivation()
        ' the licence file's path is a hidden literal: the current directory itself
        Assert.Throws(Of UnauthorizedAccessException)(Sub() LicenseManager.SaveLicense("", "app", "ann@mail.example", "1234567890ABCD"))
        Dim email As String = "?", serial As String = "?"
        LicenseManager.GetStoredCredentials(email, serial)
        Assert.Equal({"", ""}, {email, serial})
        Assert.Throws(Of NullReferenceException)(Sub() LicenseManager.IsLicenseValid(""))

        Using server As New LicenseServer(AppResources.anq)
            LicenseManager.CheckLicenseAndStart(main)
            ' asked twice with the machine code; each refusal's second field is shown
            Assert.Equal(2, server.Requests.Length)
            Assert.All(server.Requests, Sub(request) Assert.Equal("/licence/" & LicenseManager.GetMachineCode(), Uri.UnescapeDataString(request)))
            Assert.Equal({"False", "False"}, boxes)
            Assert.False(main.Enabled)
            Dim activation As ActivationForm = Opened(Of ActivationForm)()
            ' its Load stops on a user32 call (SetForegroundWindow)
            Assert.NotEmpty(errors)
            Assert.All(errors, Sub(e) Assert.IsType(Of EntryPointNotFoundException)(e))

            ' refused before the server is asked: an empty order id, a short serial, and (hidden text) any order id
            boxes.Clear()
            Click(activation, "btnActivate")
            Field(activation, "txtOrderId").Text = "order-1"
            Field(activation, "txtSerial").Text = "short"
            Click(activation, "btnActivate")
            Field(activation, "txtSerial").Text = "1234567890ABCD"
            Click(activation, "btnActivate")
            Assert.Equal(3, boxes.Count)
            Assert.Contains("at least", boxes(1))
            Assert.Equal(2, server.Requests.Length)
            Assert.True(activation.Visible)

            Assert.False(New SessionChecker().IsTimedOut())
            ' an address that is not HTTP answers nothing, as an unreachable one
            Assert.Equal("", AppUtility.DownloadPage("file:///tmp/"))
            Assert.Equal("/session/dataSource", server.Requests.Last())
        End Using
    End Sub
End Class
