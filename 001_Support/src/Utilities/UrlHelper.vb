' Gives shared URL helpers; downloading passes the address and local path straight to
' AppUtility.SaveUrlToFile, which does the transfer.
Option Explicit On

Imports System.Security.Permissions

Imports System.Windows.Forms
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Automation


Namespace Utilities
Public Class UrlHelper

    Public Shared Sub PostUrl(url As String, map As Dictionary(Of String, Object))
    End Sub

    ''' <summary>
    ''' download file tool
    ''' </summary>
    ''' <param name="url">http地址</param>
    ''' <param name="saveToPath">本地存放路径</param>
    Public Shared Sub DownloadToFile(ByVal url As String, ByVal saveToPath As String)
        ' No checks are made here, so any error in the address or path comes from
        ' AppUtility.SaveUrlToFile.
        AppUtility.SaveUrlToFile(url, saveToPath)
    End Sub

    Public Shared Sub OpenUrl(ByVal url As String)
    End Sub

End Class


End Namespace
