Namespace ChatAutomation
''' <summary>
''' Window calls used by the part's own forms and rich text boxes (user32; Windows only)
''' </summary>
Public Class WindowTools
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    ' sends a message to the window and returns its answer
    Public Shared Function xl(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Return SendMessage(hwnd, msg, wParam, lParam)
    End Function

    ' brings the window to the front
    Public Shared Sub yj(ByVal hwnd As IntPtr)
        SetForegroundWindow(hwnd)
    End Sub
End Class
End Namespace
