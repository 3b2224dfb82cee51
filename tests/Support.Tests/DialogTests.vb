Imports App.Chat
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
    Sub DialogsOpenFromTheirCalls()
        ' the editor as CategoryPostingService.ShowPostingDialog opens it: its images load, an empty text is refused
        Dim postings As New ListBox()
        Dim editor As New EditorForm()
        editor.Configure("EditItem", 1, Nothing, postings, Nothing)
        AppUtility.CenterPopup(main, editor)
        Assert.NotNull(CType(Field(editor, "btnBold"), Button).Image)
        Click(editor, "btnSubmit")
        Assert.Single(boxes)
        Assert.True(editor.Visible)

        AppUtility.ShowRtfMessage(main, "{\rtf1 Hello \b bold\b0}")
        Assert.Equal("Hello bold", Field(Opened(Of UpgradeForm)(), "txtUpgrade").Text)

        AppUtility.ShowProgramPopup(main, 3)
        Assert.Same(main, Opened(Of ContactForm)().Owner)

        ' no chat program here: the room list stays empty
        Dim picker As New RoomPickerForm()
        picker.Configure(New Label(), False)
        picker.Show()
        Application.DoEvents()
        Assert.Empty(CType(Field(picker, "listRoom"), ListBox).Items)

        ' the language editor hands its text to LanguageService, whose hidden SQL fails: it says so and stays
        Dim languages As New LanguageEditorForm()
        languages.BindLanguage(New ListBox(), New LanguageService(), New Hashtable(), "")
        languages.Show()
        Field(languages, "txtLangId").Text = "en"
        Field(languages, "rtfLanguage").Text = "English"
        Click(languages, "btnLangSave")
        Assert.Equal(2, boxes.Count)
        Assert.True(languages.Visible)
    End Sub

    <Fact>
    Sub LicenceCheckIsRefusedAndOpensActivation()
        Using server As New LicenseServer(AppResources.anq)
            LicenseManager.CheckLicenseAndStart(main)
            Assert.NotEmpty(server.Requests)
            Assert.All(server.Requests, Sub(request) Assert.StartsWith("/licence/", request))
            Assert.False(main.Enabled)
            Dim activation As ActivationForm = Opened(Of ActivationForm)()

            ' refused before the server is asked
            Dim asked As Integer = server.Requests.Length
            boxes.Clear()
            Field(activation, "txtOrderId").Text = ""
            Click(activation, "btnActivate")
            Field(activation, "txtOrderId").Text = "order-1"
            Field(activation, "txtSerial").Text = "short"
            Click(activation, "btnActivate")
            Assert.Equal(2, boxes.Count)
            Assert.Contains("at least", boxes(1))
            Assert.Equal(asked, server.Requests.Length)

            Call New SessionChecker().IsTimedOut()
            Assert.Contains("/session/dataSource", server.Requests)
        End Using
    End Sub
End Class
