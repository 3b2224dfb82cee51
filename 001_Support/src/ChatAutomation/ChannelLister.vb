Imports Support

Namespace ChatAutomation
''' <summary>
''' The channels in the list-view of a chat window, one "column|column|..." text per item (Windows only)
''' </summary>
Public Class ChannelLister
    Private Declare Ansi Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal parent As IntPtr, ByVal after As IntPtr, ByVal className As String, ByVal windowName As String) As IntPtr

    Public Shared Function GetChannels(ByVal hwnd As IntPtr) As String()
        Dim listHwnd As IntPtr = FindWindowEx(hwnd, IntPtr.Zero, "SysListView32", Nothing)
        Dim channels As New List(Of String)
        For index As Integer = 0 To New ListViewReader().GetItemCount(listHwnd.ToInt32()) - 1
            channels.Add(String.Join("|", ListViewNative.GetItemTexts(listHwnd, index)))
        Next
        Return channels.ToArray()
    End Function
End Class
End Namespace
