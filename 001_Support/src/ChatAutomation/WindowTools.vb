Namespace ChatAutomation
''' <summary>
''' Window calls used by the part's own forms and rich text boxes (user32; Windows only)
''' </summary>
Public Class WindowTools
    ' sends a message to the window and returns its answer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ' brings the window to the front
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Boolean
End Class
End Namespace
