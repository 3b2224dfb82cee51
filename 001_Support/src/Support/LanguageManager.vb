Imports App.Chat
Imports ChatAutomation

Namespace Support
Public Class LanguageManager
    ''' <summary>
    ''' In a room once a chat application has been activated (ChatDatabase.Activate), idle before.
    ''' </summary>
    Public Shared Function GetConnectionState() As ConnectionState
        If ChatDatabase.ReadValue() <> "" Then
            Return ConnectionState.InRoom
        End If
        Return ConnectionState.Idle
    End Function

    ''' <summary>
    ''' Refills the list with the language ids and the map with id to language entry.
    ''' </summary>
    Public Shared Sub LoadLanguage(ByVal ls As LanguageService, ByVal list As ListBox, ByVal map As Hashtable)
        list.Items.Clear()
        map.Clear()
        For Each language As LanguageEntry In ls.GetLanguages()
            list.Items.Add(language.GetLanguageId())
            map(language.GetLanguageId()) = language
        Next
    End Sub

    Public Shared Function GetCaption() As String
        Return AppResources.AppTitle
    End Function
End Class
End Namespace
