Imports System.Data.OleDb
Imports Utilities

Namespace Support
    ''' <summary>
    ''' The key and value pairs of the Settings table
    ''' </summary>
    Public Class SettingsRepository
        Inherits OleDbRepositoryBase

        ''' <summary>
        ''' The argument is not opened directly: it goes through AppUtility.GetConnectionString, and
        ''' that result opens the OleDbConnection, while ConnectionString2 keeps the argument as
        ''' given.
        ''' </summary>
        Public Sub New(Optional ByVal connectionString As String = "DataConnectionString")
            Me.ConnectionString2 = connectionString
            Me.Connection2 = New OleDbConnection(AppUtility.GetConnectionString(connectionString))
        End Sub

        Public Sub add(ByVal key As String, ByVal value As String)
            ExecuteWithValues("INSERT INTO Settings (SettingKey, SettingValue) VALUES (@SettingKey, @SettingValue)", Pair(key, value))
        End Sub

        Public Sub delete(ByVal key As String)
            ' Pair always builds both keys, so the table also carries a SettingValue entry set to
            ' Nothing, although only @SettingKey appears in this SQL.
            ExecuteWithValues("DELETE FROM Settings WHERE SettingKey = @SettingKey", Pair(key, Nothing))
        End Sub

        'updates a setting; throws when there is no such key
        Public Sub update(ByVal key As String, ByVal value As String)
            UpdateFirstRow("UPDATE Settings SET SettingValue = @SettingValue WHERE SettingKey = @SettingKey", Pair(key, value))
        End Sub

        Public Function GetAllSettings() As Hashtable
            Dim settings As New Hashtable
            For Each row As DataRow In GetRows("SELECT * FROM Settings")
                ' Hashtable.Add throws ArgumentException on a key it already holds, so two
                ' Settings rows with the same SettingKey make this whole read fail.
                settings.Add(row("SettingKey"), row("SettingValue"))
            Next
            Return settings
        End Function

        Private Shared Function Pair(ByVal key As String, ByVal value As String) As Hashtable
            ' The keys match the @ names in the SQL text, without the @ sign.
            Return New Hashtable From {{"SettingKey", key}, {"SettingValue", value}}
        End Function
    End Class
End Namespace
