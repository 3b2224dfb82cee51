' Wraps a Support.SettingsRepository holding named string settings, forwarding add, delete, update
' and fetch-all calls to it. SaveSettings writes a whole Hashtable by trying an update per key and
' falling back to an add when the update throws.
Namespace ChatAutomation
Public Class SettingsManager

    Private key As Support.SettingsRepository
    Public Sub New(Optional [connectionString] As String = "DataConnectionString")
        key = New Support.SettingsRepository(connectionString)
    End Sub
    Public Sub AddSetting(key As String, value As String)
        Me.key.add(key, value)
    End Sub
    Public Sub delete(key As String)
        Me.key.delete(key)
    End Sub
    Public Sub update(key As String, value As String)
        Me.key.update(key, value)
    End Sub
    Public Function GetSettings() As Collections.Hashtable
        Return key.GetAllSettings()
    End Function
    ''' <summary>
    ''' An exception outside the per-key fallback, such as from AddSetting or a non-string key,
    ''' shows a message box and returns False. Keys written before the failure stay written.
    ''' </summary>
    Public Function SaveSettings(mapSetting As Collections.Hashtable) As Boolean
        Try
            For Each pkey As String In mapSetting.Keys
                Try
                    update(pkey, mapSetting(pkey))
                Catch ex As Exception
                    AddSetting(pkey, mapSetting(pkey))
                End Try
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function
End Class
End Namespace
