Imports System.IO
Imports System.Text
Imports Utilities

Namespace ChatAutomation
''' <summary>
''' Reads and writes a chat room window through its edit controls (user32; Windows only): the first one
''' holds the conversation, the last one is where text is typed.
''' </summary>
Public Class LegacyChatTransport
    Protected Const WM_SETTEXT As Integer = 12
    Private Const WM_GETTEXT As Integer = 13
    Private Const WM_GETTEXTLENGTH As Integer = 14
    Protected Const WM_KEYDOWN As Integer = 256
    Protected Const WM_KEYUP As Integer = 257
    Protected Const VK_RETURN As Integer = 13
    Private Const GW_HWNDNEXT As Integer = 2
    Private Const GW_CHILD As Integer = 5

    Private Declare Ansi Function SendMessageText Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As Integer

    ''' <summary>
    ''' The last line added to the conversation since it was lastTextLength long ("" when nothing was added).
    ''' The conversation is cleared once longer than autoClear (when above 0), and what was added is appended
    ''' to the room's log beside the program when saveLog is set.
    ''' </summary>
    Public Function GetText(ByRef lastTextLength As Long, ByVal room As String, ByVal autoClear As Integer, ByVal saveLog As Boolean) As String
        Dim edits As List(Of IntPtr) = EditControls(room)
        If edits.Count = 0 Then Return ""
        Dim length As Integer = WindowTools.SendMessage(edits(0), WM_GETTEXTLENGTH, 0, 0)
        If length = lastTextLength Then Return ""
        Dim buffer As New StringBuilder(length + 1)
        SendMessageText(edits(0), WM_GETTEXT, length + 1, buffer)
        Dim added As String = buffer.ToString()
        If lastTextLength > 0 AndAlso lastTextLength < added.Length Then added = added.Substring(CInt(lastTextLength))
        lastTextLength = length
        If saveLog Then FileHelper.AppendLineToFile(Path.Combine(Application.StartupPath, room & ".log"), added)
        If autoClear > 0 AndAlso length > autoClear Then
            SendMessageText(edits(0), WM_SETTEXT, 0, New StringBuilder(""))
            lastTextLength = 0
        End If
        Dim lines() As String = added.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If lines.Length = 0 Then Return ""
        Return Trim(lines(lines.Length - 1))
    End Function

    ''' <summary>
    ''' Types the text into the room and presses Enter (the text comes with its nick already put in).
    ''' </summary>
    Public Overridable Sub SendText(ByVal room As String, ByVal text As String, ByVal nickReplacement As String)
        Dim edits As List(Of IntPtr) = EditControls(room)
        If edits.Count = 0 Then Return
        SendMessageText(edits(edits.Count - 1), WM_SETTEXT, 0, New StringBuilder(text))
        PressEnter(edits(edits.Count - 1))
    End Sub

    Protected Shared Sub PressEnter(ByVal hwnd As IntPtr)
        WindowTools.SendMessage(hwnd, WM_KEYDOWN, VK_RETURN, 0)
        WindowTools.SendMessage(hwnd, WM_KEYUP, VK_RETURN, 0)
    End Sub

    ' the edit controls of the room window, in window order
    Protected Shared Function EditControls(ByVal room As String) As List(Of IntPtr)
        Dim edits As New List(Of IntPtr)
        Dim roomHwnd As IntPtr = NativeWindowApi.FindWindow(Nothing, room)
        If roomHwnd <> IntPtr.Zero Then CollectEdits(roomHwnd, edits)
        Return edits
    End Function

    Private Shared Sub CollectEdits(ByVal parent As IntPtr, ByVal edits As List(Of IntPtr))
        Dim child As IntPtr = NativeWindowApi.GetWindow(parent, GW_CHILD)
        Do While child <> IntPtr.Zero
            Dim className As String = Space(256)
            className = Left(className, NativeWindowApi.GetClassName(child.ToInt32(), className, 255))
            If className.Contains("Edit") Then edits.Add(child)
            CollectEdits(child, edits)
            child = NativeWindowApi.GetWindow(child, GW_HWNDNEXT)
        Loop
    End Sub
End Class
End Namespace
