Imports Utilities

Namespace Support
''' <summary>
''' The application's own names, addresses and switches. Each is read from the settings file under its
''' member's name (empty when the file has none); no value is written here.
''' </summary>
Public Class AppResources
    Public Shared ReadOnly ann As String = AppUtility.ReadAppSetting("ann")
    Public Shared ReadOnly anl As String = AppUtility.ReadAppSetting("anl")
    Public Shared ReadOnly anq As String = AppUtility.ReadAppSetting("anq")
    Public Shared ReadOnly ank As String = AppUtility.ReadAppSetting("ank")
    Public Shared ReadOnly ano As String = AppUtility.ReadAppSetting("ano")
    Public Shared ReadOnly ApplicationName As String = AppUtility.ReadAppSetting("ApplicationName")
    Public Shared ReadOnly WindowName As String = AppUtility.ReadAppSetting("WindowName")
    Public Shared ReadOnly ProductName As String = AppUtility.ReadAppSetting("ProductName")
    Public Shared ReadOnly Edition As String = AppUtility.ReadAppSetting("Edition")
    Public Shared ReadOnly FeedbackPath As String = AppUtility.ReadAppSetting("FeedbackPath")
    Public Shared ReadOnly AppTitle As String = AppUtility.ReadAppSetting("AppTitle")
    Public Shared ReadOnly vipFreeManual As String = AppUtility.ReadAppSetting("vipFreeManual")
    Public Shared ReadOnly AdsDisabled As Boolean = AppUtility.ReadAppSetting("AdsDisabled").Equals("true", StringComparison.OrdinalIgnoreCase)

    Public Class sel
        Public Shared ReadOnly sqlrs As String = AppUtility.ReadAppSetting("sel.sqlrs")
    End Class
End Class
End Namespace
