Imports App.Chat
Imports App.Data

Namespace ChatAutomation
    ''' <summary>
    ''' Service class for the language texts, over LanguageRepository.
    ''' </summary>
    Public Class LanguageService

        ''' <summary>
        ''' The repository every call of this service is passed to, created once per service.
        ''' </summary>
        Private languageDAO As LanguageRepository

        ''' <summary>
        ''' The setting name is handed unchanged to LanguageRepository; the default is the same
        ''' setting name UserRepository uses.
        ''' </summary>
        Public Sub New(Optional connectionString As String = "DataConnectionString")
            Me.languageDAO = New LanguageRepository(connectionString)
        End Sub

        Public Sub Add(ByVal languageId As String, ByVal languageText As String)
            Me.languageDAO.InsertLanguage(languageId, languageText)
        End Sub

        ''' <summary>
        ''' A fresh LanguageEntry carries only the id and the text, so the update receives no other
        ''' field of an existing entry.
        ''' </summary>
        Public Sub Update(ByVal languageId As String, ByVal languageText As String)
            Dim language As New LanguageEntry()
            language.SetLanguageId(languageId)
            language.SetLanguageText(languageText)
            Me.languageDAO.UpdateLanguage(language)
        End Sub

        Public Function GetLanguages() As List(Of LanguageEntry)
            ' The list is returned as the repository gives it.
            Return Me.languageDAO.GetLanguages()
        End Function

    End Class
End Namespace
