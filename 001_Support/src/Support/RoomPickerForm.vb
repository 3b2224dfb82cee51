' A picker window fills a list box with room names and writes the chosen name into a label passed
' in by the caller. Configure must run before the form loads, because Load starts a refresh that
' reads the private-chat flag and the automator. Refresh picks its source by connection state:
' RoomDirectory when in a room, otherwise a ChatRoomAutomator that is created on first need.
' Choosing by button or double-click copies the text into the label and closes the window.
Imports Shareable.ArrayExtensions
Imports ChatAutomation

Namespace Support
Public Class RoomPickerForm
    Private lblRoom As Label
    Private paltalkChatService As ChatRoomAutomator
    Private includePrivateChats As Boolean = True

    ''' <summary>
    ''' Refresh reuses the caller's automator; passing Nothing leaves its creation to the first
    ''' refresh made outside a room.
    ''' </summary>
    Public Sub Configure(ByVal lblRoom As Label, ByVal paltalkChatService As ChatRoomAutomator, Optional ByVal includePms As Boolean = False)
        Me.lblRoom = lblRoom
        Me.paltalkChatService = paltalkChatService
        Me.includePrivateChats = includePms
    End Sub

    ''' <summary>
    ''' Leaves the automator field unchanged, so a refresh made outside a room builds one itself.
    ''' </summary>
    Public Sub Configure(ByVal lblRoom As Label, ByVal includePMs As Boolean)
        Me.lblRoom = lblRoom
        Me.includePrivateChats = includePMs
    End Sub

    Private Sub Window_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub Window_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        MyBase.Dispose()
    End Sub

    Private Sub Window_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TopMost = True
        ShowInTaskbar = False
        Text = AppResources.WindowName
        ' Calling the refresh handler directly fills the list before the user sees the window.
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Call SelectRoom()
    End Sub

    Private Sub SelectRoom()
        ' SelectedIndex is -1 when nothing is chosen, so the method returns and the window stays
        ' open.
        Dim hasIndex = listRoom.SelectedIndex >= 0

        If Not hasIndex Then
            Exit Sub
        End If

        lblRoom.Text = CStr(listRoom.Items(listRoom.SelectedIndex))
        CloseWindow()
    End Sub

    Private Sub listRoom_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listRoom.MouseDoubleClick
        SelectRoom()
    End Sub

    Private Sub CloseWindow()
        Close()
    End Sub

    Private Sub listRoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listRoom.SelectedIndexChanged

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Clearing first makes each refresh replace the entries instead of adding to them.
        listRoom.Items.Clear()
        Dim rooms As String()

        Select Case LanguageManager.GetConnectionState()
            Case ConnectionState.InRoom
                If includePrivateChats Then
                    rooms = RoomDirectory.EnumChatChildren()
                Else
                    rooms = RoomDirectory.EnumRooms()
                End If

                For Each room As String In rooms
                    listRoom.Items.Add(room)
                Next

            Case Else
                If paltalkChatService Is Nothing Then
                    ' The new automator is stored in the field, so later refreshes reuse it.
                    paltalkChatService = New ChatRoomAutomator("Name,Title", ChatDatabase.ReadValue())
                End If

                Dim lst = paltalkChatService.ListChatRooms(includePrivateChats).ToArray()

                For Each item In lst
                    ' Each item becomes a String, which SelectRoom reads back with CStr.
                    Dim room = CStr(item)
                    listRoom.Items.Add(room)
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Closes without touching the label, so it keeps its previous text.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CloseWindow()
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
End Namespace
