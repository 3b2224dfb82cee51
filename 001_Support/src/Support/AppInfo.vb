Namespace Support
''' <summary>
''' The captions and switches of the editor dialogs
''' </summary>
Public Class AppInfo
    Public Shared title As String = AppResources.AppTitle
    Public Shared ComName As String = AppResources.ProductName
    'texts are saved to the database
    Public Shared bUseDB As Boolean = True
    Public Shared APP_DEBUG As Boolean = False
End Class
End Namespace
