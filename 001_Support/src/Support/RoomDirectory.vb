Imports ChatAutomation

Namespace Support
''' <summary>
''' The chat windows open on this desktop, as ChatRoomAutomator.ListChatRooms finds them
''' </summary>
Public Class RoomDirectory
    'rooms and private chats
    Public Shared Function EnumChatChildren() As String()
        Return ToNames(New ChatRoomAutomator("").ListChatRooms(True))
    End Function

    Public Shared Function EnumRooms() As String()
        Return ToNames(New ChatRoomAutomator("").ListChatRooms(False))
    End Function

    Private Shared Function ToNames(ByVal rooms As ArrayList) As String()
        Return CType(rooms.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
