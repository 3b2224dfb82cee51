Namespace CommonClass.domain
''' <summary>
''' The kind of a chat room (Room.getRoomType)
''' </summary>
Public Enum ToggleState
    None
    YIM
End Enum
End Namespace
