Imports System.Text

Namespace ChatAutomation
''' <summary>
''' A chat room window of the newer kind: read as the older kind is, typed into in Unicode (Windows only).
''' </summary>
Public Class ModernChatTransport
    Inherits LegacyChatTransport

    Public Overloads Function GetText(ByRef lastTextLength As Long, ByVal room As String) As String
        Return GetText(lastTextLength, room, 0, False)
    End Function

    Public Overrides Sub SendText(ByVal room As String, ByVal text As String, ByVal nickReplacement As String)
        Dim edits As List(Of IntPtr) = EditControls(room)
        If edits.Count = 0 Then Return
        NativeWindowApi.SendMessageUnicode(edits(edits.Count - 1), WM_SETTEXT, IntPtr.Zero, New StringBuilder(text))
        PressEnter(edits(edits.Count - 1))
    End Sub
End Class
End Namespace
