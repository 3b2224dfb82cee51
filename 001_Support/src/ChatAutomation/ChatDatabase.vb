Namespace ChatAutomation
''' <summary>
''' The chat application the automation works with, once activated, and the messenger that writes into
''' its windows.
''' </summary>
Public Class ChatDatabase
    Private Shared applicationDBName As String = ""

    Public Shared Sub Activate(ByVal applicationDBName As String)
        ChatDatabase.applicationDBName = applicationDBName
    End Sub

    ' the name last activated ("" before)
    Public Shared Function ReadValue() As String
        Return applicationDBName
    End Function

    Public Shared Function GetMessenger() As Messenger
        Return New Messenger()
    End Function

    Public Class Messenger
        ' types the text into the window of that title and sends it
        Public Sub Write(ByVal text As String, ByVal title As String)
            Call New LegacyChatTransport().SendText(title, text, "")
        End Sub
    End Class
End Class
End Namespace
