' Pairs a language id with its text; both strings stay Nothing until set, and nothing checks that
' they belong together.
Namespace App.Chat
Public Class LanguageEntry
    Private _languageId As String
    Private _languageText As String
    Public Function GetLanguageId() As String
        Return _languageId
    End Function
    Public Sub SetLanguageId(ByVal languageId As String)
        _languageId = languageId
    End Sub
    Public Function GetLanguageText() As String
        Return _languageText
    End Function
    Public Sub SetLanguageText(ByVal langugaeText As String)
        _languageText = langugaeText
    End Sub
End Class
End Namespace
