Imports System.Text

Namespace ChatAutomation
''' <summary>
''' user32 and kernel32 calls on other programs' windows (Windows only). A String buffer handed to a
''' Declare is copied back to the caller's variable.
''' </summary>
Public Class NativeWindowApi
    ''' <summary>
    ''' WM_CLOSE (&amp;H10); CloseWindowHandle posts it rather than sending it.
    ''' </summary>
    Private Const WM_CLOSE As Integer = 16

    ''' <summary>
    ''' Auto picks the ANSI or Unicode entry point. Nothing as the class name matches any class, so
    ''' only the title is compared, and when several windows share a title the first one found is
    ''' returned.
    ''' </summary>
    Public Declare Auto Function FindWindow Lib "user32" (ByVal className As String, ByVal windowName As String) As IntPtr
    Public Declare Function GetMenu Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer
    ''' <summary>
    ''' With these Ansi String buffers, the caller fills the string first, for example with
    ''' Space(256), and then cuts it to the returned length, as CollectEdits does with GetClassName.
    ''' </summary>
    Public Declare Ansi Function GetMenuString Lib "user32" Alias "GetMenuStringA" (ByVal hMenu As Integer, ByVal position As Integer, ByVal text As String, ByVal max As Integer, ByVal flags As Integer) As Integer
    Public Declare Function GetMenuItemID Lib "user32" (ByVal hMenu As Integer, ByVal position As Integer) As Integer
    Public Declare Function GetSubMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal position As Integer) As Integer
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal command As Integer) As IntPtr
    Public Declare Ansi Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As IntPtr, ByVal text As String, ByVal max As Integer) As Integer
    Public Declare Ansi Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal text As String, ByVal max As Integer) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    ''' <summary>
    ''' Both SendMessageText and SendMessageString rely on Auto to choose SendMessageA or
    ''' SendMessageW; they differ only in how the handle and the result are typed.
    ''' </summary>
    Public Declare Auto Function SendMessageText Lib "user32" Alias "SendMessage" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As IntPtr
    Public Declare Auto Function SendMessageString Lib "user32" Alias "SendMessage" (ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As Integer
    ''' <summary>
    ''' Unicode forces SendMessageW, so the StringBuilder goes over as UTF-16 and characters outside
    ''' the ANSI code page survive; ModernChatTransport types its text with this call.
    ''' </summary>
    Public Declare Unicode Function SendMessageUnicode Lib "user32" Alias "SendMessageW" (ByVal hwnd As IntPtr, ByVal msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As StringBuilder) As IntPtr
    ''' <summary>
    ''' The ANSI counterpart: text goes over in the system code page.
    ''' </summary>
    Public Declare Ansi Function SendMessageAnsi Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As StringBuilder) As IntPtr
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ' kernel32 GetVolumeInformation: the serial number of the volume at root; 0 when it fails
    Public Declare Ansi Function yc Lib "kernel32" Alias "GetVolumeInformationA" (ByVal root As String, ByVal volumeName As String, ByVal volumeNameSize As Integer, ByRef serial As Integer, ByRef maxComponentLength As Integer, ByRef fileSystemFlags As Integer, ByVal fileSystemName As String, ByVal fileSystemNameSize As Integer) As Integer

    ' asks the window to close
    Public Shared Sub CloseWindowHandle(ByVal hwnd As Integer)
        ' PostMessage returns without waiting, so the window may still be open, or may have
        ' refused to close, when this call returns.
        PostMessage(hwnd, WM_CLOSE, 0, 0)
    End Sub
End Class
End Namespace
