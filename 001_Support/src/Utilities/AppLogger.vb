' Each method builds a string from a StringDecryptor value, in two of them followed by the
' application name from Support.AppResources, and passes it to AppUtility.OpenUrl.
Namespace Utilities
Public Class AppLogger
    Public Shared Sub LogApplicationName()
        Dim strPath As String = StringDecryptor.Decrypt("") & Support.AppResources.ApplicationName
        AppUtility.OpenUrl(strPath)
    End Sub

    Public Shared Sub LogBlankLine()
        AppUtility.OpenUrl(StringDecryptor.Decrypt(""))
    End Sub

    Public Shared Sub LogResourceName()
        AppUtility.OpenUrl(StringDecryptor.Decrypt("") & Support.AppResources.ApplicationName)
    End Sub

End Class
End Namespace
