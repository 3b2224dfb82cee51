' Holds the state kept for one chat room: a name, several window handles and their names, the last
' text length seen, and the last list of user names with the time it was set. It also holds UI
' Automation elements for the room, chat text, typing area and mic button. Nothing here reads a
' window; callers fill the fields and read them back. The reported room type depends on whether a
' room element has been set.
Imports CommonClass.domain
Imports System.Threading.Thread
Imports System.Windows.Automation
Imports System.Math
Imports Support

Namespace CommonClass.domain


<Serializable()>
Public Class Room
    Private name As String = ""
    ''' <summary>
    ''' Window handles are held as Long and start at 0; the m_ properties and the get/set methods
    ''' both read and write these same fields.
    ''' </summary>
    Private hwnd As Long = 0
    ''' <summary>
    ''' Stored as given; no code here derives it from the chat text element.
    ''' </summary>
    Private lastTextLength As Long = 0
    Private richTextTypingHwnd As Long = 0
    Private richTextTypingHwndName As String = ""
    Private richTextMessageHwnd As Long = 0
    Private richTextMessageHwndName As String = ""
    Private systemListViewHwnd As Long = 0
    ''' <summary>
    ''' Starts as an empty array, so getLastUserCount gives 0 before the first setLastUsers.
    ''' </summary>
    Private _lastUsers() As String = {}
    ''' <summary>
    ''' Nothing here means Date.MinValue until setLastUsers stamps the current time.
    ''' </summary>
    Private _lastUserDateTime As Date = Nothing
    ''' <summary>
    ''' These automation elements start as Nothing and are kept by reference; this class never
    ''' queries them.
    ''' </summary>
    Private _roomElement As AutomationElement = Nothing
    Private _roomChatText As AutomationElement = Nothing
    Private _roomTyping As AutomationElement = Nothing
    Private _roomMicButton As AutomationElement = Nothing
    Private _roomType As ToggleState = Nothing
    ''' <summary>
    ''' Once setRoomElement has stored a non-Nothing element, this returns ToggleState.YIM whatever
    ''' setRoomType stored. Only without an element does it return _roomType, which starts at that
    ''' type's default value.
    ''' </summary>
    Public Function getRoomType() As ToggleState
        If getRoomElement() IsNot Nothing Then
            Return ToggleState.YIM
        End If
        Return _roomType
    End Function
    Public Function setRoomType(ByVal roomType As ToggleState)
        _roomType = roomType
    End Function
    Public Function getLastUserDateTime() As Date
        Return _lastUserDateTime
    End Function
    Public Sub setLastUserDateTime(ByVal dt As Date)
        _lastUserDateTime = dt
    End Sub
    Public Function getRoomElement() As AutomationElement
        Return _roomElement
    End Function
    Public Sub setRoomElement(ByVal element As AutomationElement)
        _roomElement = element
    End Sub
    Public Function getRoomChatText() As AutomationElement
        Return _roomChatText
    End Function
    Public Sub setRoomChatText(ByVal element As AutomationElement)
        _roomChatText = element
    End Sub
    Public Overloads Function getRoomTyping() As AutomationElement
        Return _roomTyping
    End Function
    Public Overloads Sub setRoomTyping(ByVal element As AutomationElement)
        _roomTyping = element
    End Sub
    Public Function getRoomMicButton() As AutomationElement
        Return _roomMicButton
    End Function
    Public Function setRoomMicButton(ByVal element As AutomationElement)
        _roomMicButton = element
    End Function
    ''' <summary>
    ''' Forwards to getName and setName, so property access and method access stay in step; the
    ''' other m_ properties follow the same pattern.
    ''' </summary>
    Public Property m_name As String
        Get
            Return getName()
        End Get
        Set(value As String)
            setName(value)
        End Set
    End Property
    Public Function getName() As String
        Return name
    End Function
    Public Sub setName(ByVal name As String)
        Me.name = name
    End Sub
    Public Property m_hwnd As Long
        Get
            Return getHwnd()
        End Get
        Set(value As Long)
            setHwnd(value)
        End Set
    End Property
    Public Function getHwnd() As Long
        Return hwnd
    End Function
    Public Sub setHwnd(ByVal hwnd As Long)
        Me.hwnd = hwnd
    End Sub
    Public Property m_lastTextLength As Long
        Get
            Return getLastTextLength()
        End Get
        Set(value As Long)
            setLastTextLength(value)
        End Set
    End Property
    Public Function getLastTextLength() As Long
        Return lastTextLength
    End Function
    Public Sub setLastTextLength(ByVal lastTextLength As Long)
        Me.lastTextLength = lastTextLength
    End Sub
    Public Property m_richTextTypingHwnd As Long
        Get
            Return getRichTextTypingHwnd()
        End Get
        Set(value As Long)
            setRichTextTypingHwnd(value)
        End Set
    End Property
    Public Function getRichTextTypingHwnd() As Long
        Return richTextTypingHwnd
    End Function
    Public Sub setRichTextTypingHwnd(ByVal richTextTypingHwnd As Long)
        Me.richTextTypingHwnd = richTextTypingHwnd
    End Sub
    Public Property m_richTextTypingHwndName As String
        Get
            Return getRichTextTypingHwndName()
        End Get
        Set(value As String)
            setRichTextTypingHwndName(value)
        End Set
    End Property
    Public Function getRichTextTypingHwndName() As String
        Return richTextTypingHwndName
    End Function
    Public Sub setRichTextTypingHwndName(ByVal richTextTypingHwndName As String)
        Me.richTextTypingHwndName = richTextTypingHwndName
    End Sub
    Public Property m_richTextMessageHwnd As Long
        Get
            Return getRichTextMessageHwnd()
        End Get
        Set(value As Long)
            setRichTextMessageHwnd(value)
        End Set
    End Property
    Public Function getRichTextMessageHwnd() As Long
        Return richTextMessageHwnd
    End Function
    Public Sub setRichTextMessageHwnd(ByVal richTextMessageHwnd As Long)
        Me.richTextMessageHwnd = richTextMessageHwnd
    End Sub
    Public Property m_richTextMessageHwndName As String
        Get
            Return getRichTextMessageHwndName()
        End Get
        Set(value As String)
            setRichTextMessageHwndName(value)
        End Set
    End Property
    Public Function getRichTextMessageHwndName() As String
        Return richTextMessageHwndName
    End Function
    Public Sub setRichTextMessageHwndName(ByVal richTextMessageHwndName As String)
        Me.richTextMessageHwndName = richTextMessageHwndName
    End Sub
    Public Property m_systemListViewHwnd As Long
        Get
            Return getSystemListViewHwnd()
        End Get
        Set(value As Long)
            setSystemListViewHwnd(value)
        End Set
    End Property
    Public Function getSystemListViewHwnd() As Long
        Return systemListViewHwnd
    End Function
    Public Sub setSystemListViewHwnd(ByVal systemListViewHwnd As Long)
        Me.systemListViewHwnd = systemListViewHwnd
    End Sub
    ''' <summary>
    ''' Reads the Length of whatever array setLastUsers last stored, so that array must not be
    ''' Nothing.
    ''' </summary>
    Public Function getLastUserCount() As Integer
        Return _lastUsers.Length
    End Function
    Public Function getLastUsers() As String()
        Return _lastUsers
    End Function
    ''' <summary>
    ''' Also records Date.Now as the last user time, so each call refreshes it, even when the same
    ''' names are passed again.
    ''' </summary>
    Public Sub setLastUsers(ByVal lastUsers() As String)
        _lastUsers = lastUsers
        setLastUserDateTime(Date.Now)
    End Sub
End Class
End Namespace
