Namespace App.Chat
''' <summary>
''' A command record of DataRepository
''' </summary>
Public Class CommandInfo
    ''' <summary>
    ''' Key, description and command text of one record, each set on its own by its setter; no
    ''' setter checks its value, so Nothing is stored as given.
    ''' </summary>
    Private _key As String
    Private _description As String
    Private _command As String
    Public Sub SetKey(ByVal key As String)
        _key = key
    End Sub
    Public Sub SetDescription(ByVal description As String)
        _description = description
    End Sub
    Public Sub SetCommand(ByVal command As String)
        _command = command
    End Sub
End Class
End Namespace
