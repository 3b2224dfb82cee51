Namespace ChatAutomation
''' <summary>
''' A chat room shown in a browser window, which has no edit controls of its own: the text is pasted into
''' the focused window and sent with Enter (user32; Windows only).
''' </summary>
Public Class WebChatTransport
    Private Const VK_RETURN As Byte = 13
    Private Const VK_CONTROL As Byte = &H11
    Private Const VK_V As Byte = &H56
    Private Const KEYEVENTF_KEYUP As Integer = 2

    Private Declare Sub keybd_event Lib "user32" (ByVal key As Byte, ByVal scan As Byte, ByVal flags As Integer, ByVal extraInfo As Integer)

    Public Sub SendText(ByVal room As String, ByVal text As String, ByVal nickReplacement As String)
        Dim roomHwnd As IntPtr = NativeWindowApi.FindWindow(Nothing, room)
        If roomHwnd = IntPtr.Zero OrElse text = "" Then Return
        WindowTools.SetForegroundWindow(roomHwnd)
        Clipboard.SetText(text)
        keybd_event(VK_CONTROL, 0, 0, 0)
        keybd_event(VK_V, 0, 0, 0)
        keybd_event(VK_V, 0, KEYEVENTF_KEYUP, 0)
        keybd_event(VK_CONTROL, 0, KEYEVENTF_KEYUP, 0)
        keybd_event(VK_RETURN, 0, 0, 0)
        keybd_event(VK_RETURN, 0, KEYEVENTF_KEYUP, 0)
    End Sub
End Class
End Namespace
