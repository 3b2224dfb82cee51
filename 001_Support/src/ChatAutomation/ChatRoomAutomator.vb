Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Automation
Imports Support
Imports Utilities

Namespace ChatAutomation
Public Class ChatRoomAutomator
    Private Const WM_GETTEXT As Integer = 13
    Private Const WM_SETTEXT As Integer = 12
    Private Const WM_KEYUP As Integer = 257
    Private Const WM_KEYDOWN As Integer = 256
    Private Const EM_GETSEL As Integer = 176
    Private Const EM_SETSEL As Integer = 177
    Private Const WM_CUT As Integer = 768
    Private Const WM_PASTE As Integer = 770
    Private Const VK_RETURN As Integer = 13
    Private Const VK_SPACE As Integer = 32
    Private Const VK_LEFT As Integer = 37
    Private Const VK_UP As Integer = 38
    Private Const VK_RIGHT As Integer = 39
    Private Const VK_DOWN As Integer = 40
    Private Const VK_BACK As Integer = 8
    Private Const VK_MENU As Integer = 18
    Private Const VK_A As Integer = 65
    Private Const VK_R As Integer = 82
    Private Const VK_L As Integer = 76
    Private Const VK_P As Integer = 80
    Private Const KEYEVENTF_KEYUP As Integer = 2
    Private Const EM_GETLINECOUNT As Integer = 186
    Private Const SW_SHOW As Integer = 5
    Private Const WM_GETTEXTLENGTH As Integer = 14
    Private Const EM_GETLINE As Integer = 196
    Private Const WM_LBUTTONDOWN As Integer = 513
    Private Const WM_LBUTTONUP As Integer = 514
    Private Const CB_FINDSTRING As Integer = 332
    Private Const CB_FINDSTRINGEXACT As Integer = 344
    Private Const CB_SELECTSTRING As Integer = 333
    Private Const GW_HWNDNEXT As Integer = 2
    Private Const GW_CHILD As Integer = 5
    Private Const WM_COMMAND As Integer = 273
    Private Const WM_CLOSE As Integer = 16
    Private Const BM_CLICK As Integer = 245
    Private Const WM_ACTIVATE As Integer = 6
    Private Const SW_SHOWNORMAL As Integer = 1

#Region "Variables"
    Private ownerGroupChatVB6 As Long = 0
    Private ownerChatName As String = ""
    Private groupChatName As String = ""
    Private processList As New ArrayList
    Private listRoom As New ArrayList
    Private membersVB6Title As String = ""
    Private roomTextLength As Long = 0
    Private groupChatCounter As Integer = 0
    Private groupChatMaxCounter As Integer = 31
    Private groupChatText As String = CryptoHelper.DecryptDes("", "") & "" & CryptoHelper.DecryptDes("", "")
    Private roomEditHWND As Long = 0
    Private roomTypingHwnd As Long = 0
    Private roomSystemListViewHwnd As Long = 0
    Private objSysList As New ListViewReader
    Private roomID As Long = 0
    Private roomMemberListHWND As Long = 0
    Private richEdit20AVB6HWND As Long = 0
    Private mapRoomComponent As New Hashtable
    Private listClientHwnds As List(Of String)
    Private isExtendedMode As Boolean = False
    Private isExtendedMode2 As Boolean = False
    Private hasPMWindows As Boolean = False
    Private chatGroupVTDDEVB6 As LegacyChatTransport = Nothing
    Private chatGroupLPDDEVB6 As ModernChatTransport = Nothing
    Private chatGroupDDEVB6 As WebChatTransport = Nothing
    Private lastUserNames As New List(Of String)
    Private prevUserCount As Integer = 0
    Private roomHandleName As String
#End Region

    ' Use keybd_event api to simulate keydown
    Private Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Long, ByVal dwExtraInfo As Long)
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long
    Private Declare Function IsIconic Lib "user32" (ByVal hwnd As Long) As Long
    Private Declare Function EnumWindows Lib "user32" (ByVal x As WindowEnumProc, ByVal y As Integer) As Integer
    ' Find handle to window with specified class and window name
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As IntPtr, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Private Declare Function CloseWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ' Destroy window
    Private Declare Function DestroyWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ' Change the position and dimensions of the specified window
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    Private Declare Sub SetWindowPos Lib "User32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
#Region "Workings to Findout Active Programs - Window"
    ' Get handle of active window
    Private Declare Function GetActiveWindow Lib "user32" () As IntPtr
    ' Get handle of window under a specified point
    Private Declare Function WindowFromPoint Lib "user32" (ByVal xPoint As Integer, ByVal yPoint As Integer) As IntPtr
    ' Get HDC of complete window area
    Private Declare Function GetWindowDC Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ' Find window-title of the window
    <DllImport("user32", EntryPoint:="GetWindowText", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function GetWindowText(ByVal hWnd As IntPtr, <Out(), MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, ByVal nMaxCount As Integer) As Integer
    End Function
    ' Get length of window text
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As IntPtr) As Integer
    ' Get window_class_string
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
#End Region
#Region "Messaging"
    ' 32 bit msg
    Private Declare Function SendMessage Lib "USER32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
                            (ByVal hWnd As IntPtr, ByVal Msg As Int32, _
                            ByVal wParam As IntPtr, ByRef lParam As IntPtr) As IntPtr
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
                            (ByVal hWnd As IntPtr, ByVal Msg As Int32, _
                            ByVal wParam As Int32, ByRef lParam As IntPtr) As Int32
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" _
                            (ByVal hwnd As IntPtr, ByVal wMsg As Integer, _
                            ByVal wparam As Integer, ByVal lparam As System.Text.StringBuilder) As IntPtr
    Private Declare Auto Function SendMessageA Lib "user32.dll" _
                            (ByVal hWnd As IntPtr, ByVal Msg As Int32, _
                             ByVal wParam As IntPtr, ByRef lParam As IntPtr) As IntPtr
    <DllImport("User32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessageStringBuilder(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wparam As Integer, ByVal lparam As System.Text.StringBuilder) As IntPtr
    End Function
#End Region

    Public Sub JoinRoom(Optional ByVal room As String = "")
        roomTypingHwnd = 0
        Dim roomHwnd As IntPtr = NativeWindowApi.FindWindow(Nothing, room)
        If roomHwnd.ToInt32 <> 0 Then
            GetChildWindowListWithHWND(roomHwnd, listClientHwnds, True)
            Dim lines() As String
            Dim caption As String = ""
            Dim hwnd As Long = 0
            Dim cntForTypingCheck As Boolean = False
            Dim isEditFound As Boolean = False
            Dim isMemberFound As Boolean = False
            Dim cntForCheck As Integer = 0
            Dim isListFound As Boolean = False

            Dim tmpSysHwnds As New List(Of Integer)
            Dim retstr As String
            Dim lpString As Long

            For Each item As String In listClientHwnds

                lines = Split(item, "")
                caption = lines(1)
                hwnd = CLng(lines(2))

                If caption.Contains("") Then
                    isExtendedMode = True
                    chatGroupVTDDEVB6 = New LegacyChatTransport()
                    Exit Sub
                ElseIf caption.Contains("") Then
                    isExtendedMode2 = True
                    chatGroupLPDDEVB6 = New ModernChatTransport()
                    Exit Sub
                ElseIf caption.Contains("") Then
                    hasPMWindows = True
                    chatGroupDDEVB6 = New WebChatTransport()
                    Exit Sub
                End If

                If lines(0) = "" Then
                    isMemberFound = True
                End If

                If caption.Contains("") Then
                    tmpSysHwnds.Add(CInt(hwnd))

                    If isMemberFound And Not isEditFound Then
                        cntForCheck += 1
                        If cntForCheck = 2 Then
                            roomTypingHwnd = hwnd
                            isEditFound = True
                        End If
                    End If

                    If cntForTypingCheck = False Then
                        Dim tmpHwnd As IntPtr = New IntPtr(hwnd)
                        lpString = 0

                        retstr = GetRoomMessage(tmpHwnd, lpString)
                        If InStr(retstr, "") <> 0 Then
                            retstr = Replace(retstr, "", "")
                            If Len(retstr) > 0 Then
                                isExtendedMode = False
                                isExtendedMode2 = False
                                hasPMWindows = False
                                chatGroupVTDDEVB6 = Nothing
                                chatGroupLPDDEVB6 = Nothing
                                chatGroupDDEVB6 = Nothing
                                roomEditHWND = hwnd
                                roomHandleName = caption
                                cntForTypingCheck = True
                            End If
                        End If
                    End If

                End If

                If Not isListFound Then
                    If objSysList.GetItemCount(CInt(hwnd)) > 0 Then
                        roomSystemListViewHwnd = hwnd
                        isListFound = True
                    End If
                End If

            Next
            If roomTypingHwnd = 0 Then
                Try
                    roomTypingHwnd = tmpSysHwnds.Item(0)
                Catch ex As Exception
                End Try
            End If
            LoadRoomMenuCommands(roomHwnd.ToInt64())
        End If

    End Sub
    Public Function IsAdsActive() As Boolean
        Return isExtendedMode2
    End Function
    Public Function GetAdsCounter() As Integer
        Return groupChatCounter
    End Function
    Public Sub SetAdsCounter(adsCounter As Integer)
        groupChatCounter = adsCounter
    End Sub
    Public Function GetAdsMaxCounter() As Integer
        Return groupChatMaxCounter
    End Function
    Public Sub SetAdsMaxCounter(adsMaxCounter As Integer)
        groupChatMaxCounter = adsMaxCounter
    End Sub
    Public Function GetAdsMessage() As String
        Dim adsText As String
        adsText = groupChatText
        adsText = Replace(adsText, "", AppResources.ProductName)
        If AppResources.Edition = "" Then
            adsText = Replace(adsText, "", "")
        End If
        If AppResources.Edition = "" Then
            adsText = Replace(adsText, "", "")
        End If
        Return adsText
    End Function
    Public Sub SetAdsText(adsText As String)
        groupChatText = adsText
    End Sub
    Public Sub New(room As String)
        If Not String.IsNullOrEmpty(room) Then
            JoinRoom("")
        End If
    End Sub
    Public Sub New(room As String, applicationDBName As String)
        If Not String.IsNullOrEmpty(room) Then
            JoinRoom("")
        End If
        ChatDatabase.Activate(applicationDBName)
    End Sub
    Public Sub SendKeys(room As String, keys As String)

    End Sub
    Private Sub CloseRoomWindow(hwnd As Integer)

    End Sub
    Public Function ReadRoomText(room As String) As String
        Return ReadUserEntry(room, 0)
    End Function
    Public Sub ApplyUserActivation(room As String, username As String, ByRef activated As Boolean)
        activated = False
        Dim userIndex As Integer = -1
        Dim currentUser As String = ReadRoomText(room)
        Dim isOtherUser As Boolean = currentUser <> username
        If Not isOtherUser Then
            Return
        End If
        If TryFindUser(currentUser, room, userIndex) Then
            If GetModeType(userIndex) = UserRole.Operator Then
                ActivateRoom(room)
                activated = True
            End If
        End If
        RefreshRoomWindow(room)
    End Sub
    Public Sub RefreshRoom(ByVal room As String)
        RefreshRoomWindow(room)
    End Sub
    Public Sub ExecuteRoomAction(ByVal room As String)
        ExecuteRoomActionCore(room)
    End Sub
    Public Sub PostRoomCommand(ByVal room As String)
        Dim roomHwnd As Integer
        roomHwnd = GetRoomHandleId(room)
        PostCommand(roomHwnd, CInt(mapRoomComponent("")))
    End Sub
    Public Sub RefreshRoomWindow(ByVal room As String)
        ExecuteRoomActionCore(room)
        Dim roomHwnd As Integer = GetRoomHandleId(room)
        PostCommand(roomHwnd, CInt(mapRoomComponent("")))
    End Sub
    Public Sub ExecuteRoomActionCore(ByVal room As String)
        Dim roomHwnd As Integer
        roomHwnd = GetRoomHandleId(room)
        PostCommand(roomHwnd, CInt(mapRoomComponent("")))
    End Sub
    Public Sub FocusRoomWindow(ByVal room As String)
        Dim roomHwnd As Integer
        roomHwnd = GetRoomHandleId(room)
        PostCommand(roomHwnd, CInt(mapRoomComponent("")))
        AppUtility.SleepWithEvents(100)
        PostCommand(roomHwnd, CInt(mapRoomComponent("")))
    End Sub
    Private Sub ShowAndFocusWindow(ByVal hwnd As Integer)
        ShowWindow(New IntPtr(hwnd), SW_SHOW)
        SetForegroundWindow(hwnd)
    End Sub
    Public Sub GetUserCounts(ByVal room As String, ByRef totalUsers As Integer, ByRef totalOps As Integer, ByRef totalRegs As Integer, Optional ByVal username As String = "", Optional ByRef isOp As Boolean = False)
        Dim userList As ArrayList = GetUserList(room)
        Dim user As String
        totalUsers = userList.Count
        totalOps = 0
        For Each user In userList
            If InStr(user, "") <> 0 Then
                totalOps += 1
                If LCase(user) = LCase("" & username) Then
                    isOp = True
                End If
            End If
        Next
        totalRegs = totalUsers - totalOps
    End Sub
    Public Function CountUsers(ByVal room As String, Optional ByRef hwndSystemListView As Integer = 0) As Integer
        Return objSysList.GetItemCount(CInt(FindRoomHandle(room, hwndSystemListView)))
    End Function
    Public Function GetUserList(ByVal room As String, Optional ByRef hwndSystemListView As Integer = 0) As ArrayList
        Select Case hasPMWindows
            Case True
                Return ListViewReader.GetAllListItems(CInt(FindRoomHandle(room, hwndSystemListView)))
            Case Else
                Return ListViewReader.GetListItems(CInt(FindRoomHandle(room, hwndSystemListView)))
        End Select
    End Function
    Public Function GetUserNames(ByVal room As String, Optional ByRef hwndSystemListView As Integer = 0) As List(Of String)
        Dim userList As ArrayList = GetUserList(room, hwndSystemListView)
        Return New List(Of String)(CType(userList.ToArray(GetType(String)), String()))
    End Function
    Public Function GetRoomCaption(ByVal room As String) As String
        Dim caption As String = objSysList.GetItemText(CInt(FindRoomHandle(room)))
        If caption = "" Then
            caption = objSysList.GetItemText(CInt(FindRoomHandle(room)), 0)
        End If
        caption = Replace(caption, "", "")
        Return Trim(caption)
    End Function
    Public Function TryFindUser(ByVal username As String, ByVal room As String, Optional ByRef userIndex As Integer = -1) As Boolean
        username = Replace(username, "", "")
        Dim userListHwnd As Long = FindRoomHandle(room)
        Dim ret As Integer = -1
        ret = objSysList.FindItemIndex(CInt(userListHwnd), username, 0)
        objSysList.SetIsEnabled(True)
        If ret < 0 Then
            ret = objSysList.FindItemIndex(CInt(userListHwnd), username)
            objSysList.SetIsEnabled(False)
        End If
        Dim found As Boolean = ret >= 0
        If found Then
            userIndex = ret
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub GetChildWindowListWithHWND(ByVal roomHwnd As IntPtr, ByRef listHwnds As List(Of String), Optional ByVal isGetText As Boolean = True)
        listHwnds = New List(Of String)
        CollectChildWindows(roomHwnd, 1, listHwnds, isGetText)
    End Sub
    Private Sub LoadRoomMenuCommands(ByVal roomHwnd As Long)
        If mapRoomComponent.Count > 0 Then
            Return
        End If
        mapRoomComponent.Clear()
        Dim hMenu As IntPtr = NativeWindowApi.GetMenu(New IntPtr(roomHwnd))
        Dim menuCount As Integer = NativeWindowApi.GetMenuItemCount(hMenu)
        Dim length As Integer = 0
        Dim menuText As String = ""
        Dim commandId As IntPtr
        For menuIndex As Integer = 0 To menuCount - 1
            menuText = Space(100)
            length = NativeWindowApi.GetMenuString(hMenu.ToInt32(), menuIndex, menuText, 100, 1024)
            menuText = Left(menuText, length)
            Dim itemId As IntPtr = New IntPtr(NativeWindowApi.GetMenuItemID(hMenu.ToInt32(), menuIndex))
            If itemId = New IntPtr(-1) Then
                Dim hSubMenu As IntPtr = New IntPtr(NativeWindowApi.GetSubMenu(hMenu, menuIndex))
                Dim subCount As Long = NativeWindowApi.GetMenuItemCount(hSubMenu)
                For subIndex As Integer = 0 To CInt(subCount - 1)
                    menuText = Space(100)
                    length = NativeWindowApi.GetMenuString(hSubMenu.ToInt32(), subIndex, menuText, 100, 1024)
                    menuText = Left(menuText, length)
                    commandId = New IntPtr(NativeWindowApi.GetMenuItemID(hSubMenu.ToInt32(), subIndex))
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                    If menuText.Contains("") Then mapRoomComponent.Add("", commandId.ToInt32())
                Next
            End If
        Next
        If mapRoomComponent.Count = 0 Then
            Return
        End If
        mapRoomComponent.Add("", MessageIds.MessageIdChat)
        mapRoomComponent.Add("", MessageIds.MessageIdChat)
        mapRoomComponent.Add("", MessageIds.MessageIdRoom)
        mapRoomComponent.Add("", MessageIds.MessageIdRoom)
        mapRoomComponent.Add("", MessageIds.MessageIdTyping)
        mapRoomComponent.Add("", MessageIds.MessageIdClick)
        mapRoomComponent.Add("", MessageIds.MessageIdPaste)
    End Sub
    Public Function FindRoomHandle(ByVal room As String, Optional ByRef hwndSystemListView As Integer = 0) As Long
        If hwndSystemListView <> 0 Then
            Return hwndSystemListView
        End If
        Dim hwndGroupChat As IntPtr = NativeWindowApi.FindWindow(Nothing, room)
        If hwndGroupChat = New IntPtr(0) Then
            Return 0
        End If

        Dim listClientHwnds As New List(Of String)
        Dim lines() As String
        Dim caption As String
        Dim cHwnd As Long

        GetChildWindowListWithHWND(hwndGroupChat, listClientHwnds, False)

        cHwnd = -1
        For Each item As String In listClientHwnds
            lines = Split(item, "")
            caption = lines(1)
            cHwnd = CLng(lines(2))

            If objSysList.GetItemCount(CInt(cHwnd)) > 0 Then
                hwndSystemListView = CInt(cHwnd)
                Return cHwnd
            End If
        Next
        Return 0
    End Function
    Public Function ReadChatText(room As String, Optional autoClearText As Integer = 0, Optional saveLog As Boolean = False) As String
        Return ReadChatText(roomTextLength, room, autoClearText, saveLog)
    End Function
    Public Function ReadChatText(ByRef lastTextLength As Long, room As String, Optional autoClearTextLength As Integer = 0, Optional saveLog As Boolean = False) As String
        If isExtendedMode Then
            Return chatGroupVTDDEVB6.GetText(lastTextLength, room, 0, False)
        End If
        If isExtendedMode2 Then
            Return chatGroupLPDDEVB6.GetText(lastTextLength, room)
        End If

        Dim out_Text As String = ""
        Dim retstr As String = ""
        Dim pos As Long
        Dim res As Boolean
        Dim shouldSaveLog As Boolean

        If roomEditHWND = 0 Then
            If GetRoomHandleId(room) = 0 Then
                Return "" ' Exit When not Room Open
            End If
            JoinRoom(room)
        End If

        retstr = GetRoomMessage(New IntPtr(roomEditHWND), lastTextLength)
        If retstr <> "" Then
            pos = InStrRev(retstr, "")
            res = pos > 0
            If res Then
                retstr = Left(retstr, CInt(pos - 1))
                pos = InStrRev(retstr, "")
                If pos > 0 Then
                    out_Text = Trim(Right(retstr, CInt(Len(retstr) - (pos + 1))))
                End If
            End If
        End If

        If autoClearTextLength > 0 And lastTextLength > autoClearTextLength Then
            NativeWindowApi.SendMessageText(New IntPtr(roomEditHWND), WM_SETTEXT, 256, New System.Text.StringBuilder(""))
            lastTextLength = 0
            shouldSaveLog = saveLog
        End If

        If shouldSaveLog Then
            Dim logName As String = System.Windows.Forms.Application.StartupPath & ""
            If Not Directory.Exists(logName) Then
                Directory.CreateDirectory(logName)
            End If
            Dim strNow As String = Now.ToString("yyyy_MM_dd") & ""
            FileHelper.AppendLineToFile(logName & "" & strNow, retstr)
        End If

        Return out_Text
    End Function
    Private Function GetLastRoomUserHwnd(ByVal title As String) As Long
        Dim Chat_User As Long = 0
        Dim hwndRoom As IntPtr = NativeWindowApi.FindWindow("", title)
        If hwndRoom = New IntPtr(0) Then
            Return Chat_User
        End If
        Dim listHwnds As New List(Of String)
        Dim lines() As String
        Dim caption As String
        Dim hwnd As Long
        Dim numUsers As Integer
        GetChildWindowListWithHWND(hwndRoom, listHwnds, True)
        numUsers = 0
        For Each item As String In listHwnds
            lines = Split(item, "")
            caption = lines(1)
            hwnd = CLng(lines(2))
            If caption.Contains("") Then
                numUsers += 1
                If numUsers = 1 Then
                    Return hwnd
                End If
            End If
        Next
        Return Chat_User
    End Function
    Public Sub GetWindowHandles(title As String, ByRef hwndChatMessage As Long, ByRef hwndChatMessageName As String, ByRef hwndTyping As Long, ByRef hwndTypingName As String, ByRef systemListViewHwnd As Long)
        Dim Chat_User As Long = 0
        Dim hwndRoom As IntPtr = NativeWindowApi.FindWindow("", title)
        Dim found As Boolean = False
        If hwndRoom <> New IntPtr(0) Then
            Dim listHwnds As New List(Of String)
            Dim lines() As String
            Dim caption As String
            Dim hwndName As String
            Dim hwnd As Long
            Dim rightCaption As String
            Dim numUsers As Integer
            GetChildWindowListWithHWND(hwndRoom, listHwnds, True)
            numUsers = -1
            hwndName = ""
            For Each item As String In listHwnds
                lines = Split(item, "")
                caption = lines(1)
                hwnd = CLng(lines(2))
                rightCaption = lines(3)
                If caption.Contains("") Then
                    numUsers = numUsers + 1
                End If
                If Not numUsers < 0 Then
                    If caption.Contains("") Then
                        numUsers = numUsers + 1
                    End If
                End If
                If numUsers = 2 Then
                    numUsers = -1000
                    hwndTyping = hwnd
                    hwndTypingName = caption
                End If
                If rightCaption.Contains("") Then
                    rightCaption = Replace(rightCaption, "", "")
                    If Len(rightCaption) > 0 Then
                        hwndChatMessage = hwnd
                        hwndChatMessageName = caption
                    End If
                End If
                If found = False Then
                    If objSysList.GetItemCount(CInt(hwnd)) > 0 Then
                        systemListViewHwnd = hwnd
                        found = True
                    End If
                End If
            Next
        End If
    End Sub
    Private Function GetLastRoomTypingUserHwnd21(ByVal title As String, Optional ByRef handleName As String = "RichEdit20A") As Long
        Dim Chat_User As Long = 0
        Dim hwndRoom As IntPtr = NativeWindowApi.FindWindow(Nothing, title)
        If hwndRoom = New IntPtr(0) Then
            Return Chat_User
        End If
        Dim listHwnds As New List(Of String)
        Dim lines() As String
        Dim caption As String
        Dim hwnd As Long
        Dim numUsers As Integer
        GetChildWindowListWithHWND(hwndRoom, listHwnds, False)
        numUsers = -1
        handleName = ""
        For Each item As String In listHwnds
            lines = Split(item, "")
            caption = lines(1)
            hwnd = CLng(lines(2))
            If caption.Contains("") Then
                numUsers = 0
            End If
            If Not numUsers < 0 Then
                If caption.Contains("") Then
                    numUsers = numUsers + 1
                End If
            End If
            If numUsers = 2 Then
                handleName = caption
                Chat_User = hwnd
                Exit For
            End If
        Next
        Return Chat_User
    End Function
    Private Function GetMultiValuesMembersTitle(ByVal title As String) As Long
        Dim multiList(6) As Long
        Dim hwndMembers As Long = NativeWindowApi.FindWindow(Nothing, title).ToInt64()
        multiList(1) = FindWindowEx(New IntPtr(hwndMembers), 0, "Edit", "")
        multiList(2) = FindWindowEx(New IntPtr(multiList(1)), 0, "ComboBox", "")
        multiList(3) = FindWindowEx(New IntPtr(multiList(2)), 0, "Edit", "")
        multiList(3) = FindWindowEx(New IntPtr(multiList(3)), 0, "", "")
        If multiList(3) = 0 Then
            multiList(3) = FindWindowEx(New IntPtr(multiList(2)), 0, "Edit", "")
        End If
        MsgBox(ownerChatName)
        multiList(4) = FindWindowEx(New IntPtr(multiList(3)), 0, ownerChatName, "")
        multiList(5) = FindWindowEx(New IntPtr(multiList(4)), 0, membersVB6Title, "")
        If multiList(5) = 0 Then
            For ctr As Integer = 0 To processList.Count - 1
                multiList(4) = FindWindowEx(New IntPtr(multiList(3)), 0, CStr(processList(ctr)), "")
                multiList(5) = FindWindowEx(New IntPtr(multiList(4)), 0, membersVB6Title, "")
                If multiList(5) <> 0 Then
                    ownerChatName = CStr(processList(ctr))
                    Exit For
                End If
            Next
        End If
        multiList(6) = FindWindowEx(New IntPtr(multiList(5)), CInt(multiList(6)), membersVB6Title, "")
        multiList(6) = FindWindowEx(New IntPtr(multiList(5)), 0, "", "")
        If multiList(6) = 0 Then
            hwndMembers = NativeWindowApi.FindWindow("", title).ToInt64()
            multiList(1) = FindWindowEx(New IntPtr(hwndMembers), 0, "", "")
            Return multiList(1)
        Else
            Return multiList(6)
        End If
    End Function
    Private Function GetRoomMessage(ByVal intPtrRich32Hwnd As IntPtr, Optional ByRef lastTextLength As Long = 0) As String
        Dim textLength As IntPtr = SendMessageA(intPtrRich32Hwnd, WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero)
        If textLength.ToInt32() < 1 Then
            roomEditHWND = 0
            Return ""
        End If
        If lastTextLength = textLength.ToInt32() Then
            Return ""
        End If
        lastTextLength = textLength.ToInt32()
        Dim buffer As New System.Text.StringBuilder(textLength.ToInt32() + 1)
        SendMessageStringBuilder(intPtrRich32Hwnd, WM_GETTEXT, textLength.ToInt32() + 1, buffer)
        Return buffer.ToString()
    End Function
    Private Sub EnumerateChildWindowNames(ByRef mapHwnds As Hashtable, ByVal hwndParent As IntPtr, ByVal level As Long)
        Dim windowText As String = ""
        Dim className As String = ""
        Dim length As Long
        Dim childHwnd As IntPtr
        If level = 0 Then
            childHwnd = hwndParent
        Else
            childHwnd = NativeWindowApi.GetWindow(hwndParent, GW_CHILD)
        End If
        Do While childHwnd <> New IntPtr(0)
            windowText = Space(256)
            length = GetWindowText(childHwnd, windowText, 255)
            windowText = Left(windowText, CInt(length))
            className = Space(256)
            length = GetClassName(childHwnd.ToInt32(), className, 255)
            className = Left(className, CInt(length))
            EnumerateChildWindowNames(mapHwnds, childHwnd, level + 1)
            childHwnd = NativeWindowApi.GetWindow(childHwnd, GW_HWNDNEXT)
        Loop
    End Sub
    Private Sub CollectChildWindows(ByVal hwndParent As IntPtr, ByVal level As Long, ByRef myList As List(Of String), Optional ByVal isGetText As Boolean = False)
        Dim windowText As String = ""
        Dim className As String = ""
        Dim length As Long
        Dim childHwnd As IntPtr
        If level = 0 Then
            childHwnd = hwndParent
        Else
            childHwnd = NativeWindowApi.GetWindow(hwndParent, GW_CHILD)
        End If
        Dim childText As String = ""
        Do While childHwnd <> New IntPtr(0)
            windowText = Space(256)
            length = NativeWindowApi.GetWindowText(childHwnd, windowText, 255)
            windowText = Left(windowText, CInt(length))
            className = Space(256)
            length = NativeWindowApi.GetClassName(childHwnd.ToInt32(), className, 255)
            className = Left(className, CInt(length))
            If isGetText Then
                childText = Trim(GetRoomMessage(childHwnd))
            End If
            myList.Add(windowText & "" & className & "" & CStr(childHwnd.ToInt32()) & "" & childText)
            CollectChildWindows(childHwnd, level + 1, myList, isGetText)
            childHwnd = NativeWindowApi.GetWindow(childHwnd, GW_HWNDNEXT)
        Loop
    End Sub
    Public Sub ClearUserOps(room As String)
        Dim hwndSystemListView As Integer = 0
        Dim roomHwnd As Long = GetRoomHandleId(room)
        Dim checkBlock As Boolean = roomHwnd = 0

        If checkBlock Then : Exit Sub : End If
        Dim totalUsers As Integer = CountUsers(room, hwndSystemListView)
        Dim count As Integer = totalUsers - 1

        For ctr As Integer = 0 To count
            UpdateUserEntry(hwndSystemListView, ctr)
            PostCommand(CInt(roomHwnd), MessageIds.MessageIdPaste)
        Next
    End Sub
    Private Sub ScanChildWindows(ByVal hwndParent As IntPtr, ByVal level As Long)
        Dim windowText As String = ""
        Dim className As String = ""
        Dim length As Long
        Dim childHwnd As IntPtr
        If level = 0 Then
            childHwnd = hwndParent
        Else
            childHwnd = NativeWindowApi.GetWindow(hwndParent, GW_CHILD)
        End If
        Dim isEditFound As Boolean = False
        Dim isMemberFound As Boolean = False
        Dim foundTexts As New List(Of String)
        Dim isListFound As Boolean = False
        Do While childHwnd <> New IntPtr(0)
            windowText = Space(256)
            length = GetWindowText(childHwnd, windowText, 255)
            windowText = Left(windowText, CInt(length))
            className = Space(256)
            length = GetClassName(childHwnd.ToInt32(), className, 255)
            className = Left(className, CInt(length))
            If InStr(className, "") <> 0 Then processList.Add(className)
            If InStr(className, "") <> 0 Then membersVB6Title = className
            If className.Contains("") And Not isMemberFound Then
                Dim memberText As String = GetRoomMessage(childHwnd)
                If Trim(memberText) <> "" Then foundTexts.Add(memberText)
            End If
            If className.Contains("") Then
                foundTexts.Add(className & "" & CStr(childHwnd.ToInt32()))
                If Not isEditFound Then
                    Dim editText As String = GetRoomMessage(childHwnd)
                    If InStr(editText, "") <> 0 Then
                        editText = Replace(editText, "", "")
                        If Len(editText) > 0 Then
                            roomEditHWND = childHwnd.ToInt64()
                            isEditFound = True
                        End If
                    End If
                End If
            End If
            If Not isListFound Then
                If objSysList.GetItemCount(childHwnd.ToInt32()) > 0 Then
                    roomSystemListViewHwnd = childHwnd.ToInt64()
                    isListFound = True
                End If
            End If
            ScanChildWindows(childHwnd, level + 1)
            childHwnd = NativeWindowApi.GetWindow(childHwnd, GW_HWNDNEXT)
        Loop
    End Sub
    Public Function GetRoomHandle(ByVal room As String) As Long
        Dim roomHwnd As Long
        roomHwnd = NativeWindowApi.FindWindow(Nothing, room).ToInt64()
        Return SearchChildWindow(New IntPtr(roomHwnd), "", 0)
    End Function
    Private Function SearchChildWindow(ByVal hwndParent As IntPtr, ByVal findChildName As String, Optional ByVal level As Integer = 0) As Long
        Dim windowText As String = ""
        Dim className As String = ""
        Dim result As Long = 0
        Dim length As Long
        Dim childHwnd As IntPtr
        If level = 0 Then
            childHwnd = hwndParent
        Else
            childHwnd = NativeWindowApi.GetWindow(hwndParent, GW_CHILD)
        End If
        Do While childHwnd <> New IntPtr(0)
            windowText = Space(256)
            length = GetWindowText(childHwnd, windowText, 255)
            windowText = Left(windowText, CInt(length))
            className = Space(256)
            length = GetClassName(childHwnd.ToInt32(), className, 255)
            className = Left(className, CInt(length))
            Debug.WriteLine(className)
            SearchChildWindow(childHwnd, findChildName, level + 1)
            childHwnd = NativeWindowApi.GetWindow(childHwnd, GW_HWNDNEXT)
        Loop
        Return result
    End Function
    Public Sub ParseChatLine(ByRef username As String, ByRef userCommand As String, ByRef userText As String, ByVal lastLine As String)
        Dim parts() As String
        If isExtendedMode2 Then
            If lastLine.Contains("") Then
                Dim pos As Long = InStr(lastLine, "") + 2
                If pos > 0 Then
                    userText = Trim(Right(lastLine, CInt(Len(lastLine) - pos)))
                    If userText.Contains("") Then
                        parts = Split(userText, "")
                        userCommand = Trim(parts(0))
                    Else
                        userCommand = Trim(userText)
                    End If
                    username = Trim(Left(lastLine, InStr(lastLine, "") - 1))
                End If
            ElseIf lastLine.Contains("") Then
                parts = Split(lastLine, "")
                username = parts(0)
            ElseIf lastLine.Contains("") Then
                parts = Split(lastLine, "")
                username = parts(0)
            End If
        Else
            username = ExtractUsername(lastLine)
            userText = ExtractMessageText(lastLine, username)
            userCommand = ExtractCommand(userText)
        End If
    End Sub
    Public Function ExtractCommandArgs(ByVal userText As String, ByVal userCommand As String) As Object
        If userCommand <> "" Then
            Return Trim(Right(userText, Len(userText) - Len(userCommand)))
        Else
            Return ""
        End If
    End Function
    Public Function ExtractUsername(ByVal lastLine As String) As String
        Dim parts() As String
        Dim username As String = ""
        Dim pos As Long = InStr(lastLine, "")
        If pos > 0 Then
            parts = Split(lastLine, "")
            lastLine = Trim(parts(1))
        End If
        If InStr(lastLine, "") Or InStr(lastLine, "") Then
            If InStr(lastLine, "") <> 0 Then
                parts = Split(lastLine, "")
            Else
                parts = Split(lastLine, "")
            End If
            parts = Split(parts(0), "")
            If UBound(parts, 1) > 0 Then
                username = Trim(parts(1))
            Else
                username = ""
            End If
        End If
        If InStr(lastLine, "") > 0 Then
            username = Left(lastLine, InStr(lastLine, "") - 1)
        End If
        username = Replace(username, "", "")
        username = Replace(username, "", "")
        Return username
    End Function
    Public Function ExtractMessageText(ByVal lastLine As String, Optional ByVal nickname As String = "") As String
        If lastLine = "" Then
            Return ""
        End If
        If nickname = "" Then
            nickname = ExtractUsername(lastLine)
            If nickname = "" Then
                Return ""
            End If
        End If
        Dim parts() As String = Split(lastLine, nickname & "")
        If UBound(parts, 1) > 0 Then
            Return Trim(parts(1))
        Else
            Return ""
        End If
    End Function
    Public Function ExtractCommand(ByVal userText As String) As String
        Dim parts() As String = Split(userText, "")
        Return parts(0)
    End Function
    Public Sub SendUserMessage(ByVal text As String, ByVal username As String, Optional ByVal nickReplacement As String = "")
        Dim [handles](2) As Long
        text = Replace(text, "", CStr(Now))
        text = Replace(text, "", nickReplacement)
        Dim userHwnd As Long = GetLastRoomUserHwnd(username)
        Dim isOpen As Boolean = userHwnd <> 0
        If Not isOpen Then
            Return
        End If
        [handles](1) = FindWindowEx(New IntPtr(userHwnd), 0, "", "")
        [handles](2) = FindWindowEx(New IntPtr(userHwnd), CInt([handles](1)), "", "")
        SendMessageStringBuilder(New IntPtr([handles](2)), WM_SETTEXT, 256, New System.Text.StringBuilder(text))
        SendMessage(New IntPtr([handles](2)), WM_KEYDOWN, VK_RETURN, IntPtr.Zero)
        SendMessage(New IntPtr([handles](2)), WM_KEYUP, VK_RETURN, IntPtr.Zero)
    End Sub
    Public Sub SendTextToWindow(ByVal hwnd As Long, ByVal handleName As String, ByVal text As String, ByVal sendAsUnicode As Boolean, ByVal args As Object())
        If args IsNot Nothing Then
            Dim argIndex As Integer = 0
            For Each arg As Object In args
                argIndex += 1
                text = Replace(text, "" & CStr(argIndex) & "", CStr(arg))
            Next
        End If
        If sendAsUnicode Then
            NativeWindowApi.SendMessageUnicode(New IntPtr(hwnd), WM_SETTEXT, New IntPtr(256), New System.Text.StringBuilder(text))
        Else
            Select Case handleName
                Case ""
                    NativeWindowApi.SendMessageAnsi(New IntPtr(hwnd), WM_SETTEXT, New IntPtr(256), New System.Text.StringBuilder(text))
                Case Else
                    SendMessageStringBuilder(New IntPtr(hwnd), WM_SETTEXT, 256, New System.Text.StringBuilder(text))
            End Select
        End If
        SendMessage(New IntPtr(hwnd), WM_KEYDOWN, VK_RETURN, IntPtr.Zero)
        SendMessage(New IntPtr(hwnd), WM_KEYUP, VK_RETURN, IntPtr.Zero)
    End Sub
    Public Sub SendToTitledWindow(text As String, title As String, Optional nickReplacement As String = "")
        text = text.Replace("", nickReplacement)
        ChatDatabase.GetMessenger().Write(text, title)
    End Sub
    Public Function GetNewUsers(room As String, Optional ByRef hwndSystemListView As Integer = 0) As List(Of String)
        Dim listResult As New List(Of String)
        Dim count As Integer = CountUsers(room, hwndSystemListView)
        Dim userList As List(Of String)
        If count = 0 Then
            Return listResult
        End If
        If count <> prevUserCount Then
            prevUserCount = count
            userList = GetUserNames(room, hwndSystemListView)
            For Each it As String In userList
                If Me.lastUserNames.Contains(it) = False Then
                    listResult.Add(it)
                End If
            Next
            Me.lastUserNames = userList
        End If
        Return listResult
    End Function
    Public Sub SendRoomMessage(text As String, room As String, Optional nickReplacement As String = "", Optional fromWindowTitle As Boolean = False, Optional isWhisper As Boolean = False, Optional formatTime As String = "HH:mm:ss", Optional formatDate As String = "MM/dd/yyyy", Optional formatDateTime As String = "MM/dd/yyyy HH:mm:ss", Optional sendAsUnicode As Boolean = False, Optional args As Object() = Nothing)
        If AppResources.AdsDisabled = False Then
            If groupChatMaxCounter >= 0 Then
                If groupChatCounter < groupChatMaxCounter Then
                    groupChatCounter += 1
                Else
                    groupChatCounter = 0

                    If isExtendedMode2 Then
                        AppUtility.SleepWithEvents(1500)
                    End If
                    SendRoomMessage(GetAdsMessage(), room)

                    If isExtendedMode2 Then
                        AppUtility.SleepWithEvents(1500)
                    End If
                End If
            End If
        End If

        Dim roomtmp As String = room
        roomtmp = Replace(roomtmp, "", "")
        roomtmp = Replace(roomtmp, "", "")
        roomtmp = Replace(roomtmp, "", "")
        roomtmp = Trim(roomtmp)

        text = text.Replace("", nickReplacement)
        text = text.Replace("", roomtmp)
        text = Replace(text, "", Now.ToString(AppUtility.RtfToText(formatDate)))
        text = Replace(text, "", Now.ToString(AppUtility.RtfToText(formatDateTime)))
        text = Replace(text, "", Now.ToString(AppUtility.RtfToText(formatTime)))

        If isExtendedMode Then
            chatGroupVTDDEVB6.SendText(room, text, nickReplacement)
            Exit Sub
        End If

        If isExtendedMode2 Then
            chatGroupLPDDEVB6.SendText(room, text, nickReplacement)
            Exit Sub
        End If

        If hasPMWindows Then
            chatGroupDDEVB6.SendText(room, text, nickReplacement)
            Exit Sub
        End If

        If isWhisper Then
            Dim rtbMessage As New System.Windows.Forms.RichTextBox
            rtbMessage.Text = text
            rtbMessage.AppendText("" & nickReplacement & "")
            text = rtbMessage.Text
            rtbMessage.Dispose()
        End If

        If room.Contains("") = False Then
            fromWindowTitle = True
        End If

        If fromWindowTitle = True Then
            SendToTitledWindow(text, room, nickReplacement)
        Else
            Dim textLength As IntPtr
            textLength = SendMessageA(New IntPtr(roomTypingHwnd), WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero)
            If textLength <> New IntPtr(0) Then
                SendMessageA(New IntPtr(roomTypingHwnd), EM_SETSEL, IntPtr.Zero, textLength)
                SendMessageA(New IntPtr(roomTypingHwnd), WM_CUT, IntPtr.Zero, IntPtr.Zero)
            End If
            SendTextToWindow(roomTypingHwnd, roomHandleName, text, sendAsUnicode, args)
            If textLength <> New IntPtr(0) Then
                SendMessageA(New IntPtr(roomTypingHwnd), WM_PASTE, IntPtr.Zero, IntPtr.Zero)
                SendMessage(New IntPtr(roomTypingHwnd), WM_KEYDOWN, VK_BACK, IntPtr.Zero)
                SendMessage(New IntPtr(roomTypingHwnd), WM_KEYUP, VK_BACK, IntPtr.Zero)
            End If
        End If
    End Sub
    Public Function ListChatRooms(Optional ByVal addPMWindows As Boolean = False) As ArrayList
        listRoom = New ArrayList
        EnumWindows(AddressOf EnumerateWindow, 0)
        Dim rootElement As AutomationElement = AutomationElement.RootElement
        Dim elements As AutomationElementCollection = rootElement.FindAll(TreeScope.Children, Condition.TrueCondition)
        For Each element As Object In elements
            If Not CBool(CallByName(CallByName(CallByName(CallByName(element, "", CallType.Get), "", CallType.Get), "", CallType.Get), "", CallType.Method, "") Or CStr(CallByName(CallByName(element, "", CallType.Get), "", CallType.Get)).ToLower().Contains("")) Then
                If CallByName(CallByName(element, "", CallType.Get), "", CallType.Get) = "" AndAlso CallByName(CallByName(element, "", CallType.Get), "", CallType.Get) = "" Then
                    If Not listRoom.Contains(CallByName(CallByName(element, "", CallType.Get), "", CallType.Get)) Then
                        listRoom.Add(CallByName(CallByName(element, "", CallType.Get), "", CallType.Get))
                    End If
                End If
            End If
        Next
        If listRoom.Count > 0 Then
            listRoom.Sort()
        End If
        If Not addPMWindows Then
            Dim filteredRooms As New ArrayList
            For Each roomName As String In listRoom
                If roomName.Contains("") Or roomName.Contains("") Or roomName.Contains("") Then
                    If roomName.Contains("") Then
                        Dim channels() As String = ChannelLister.GetChannels(NativeWindowApi.FindWindow("", ""))
                        For Each channel As String In channels
                            If channel.Contains("") Then
                                filteredRooms.Add(channel.Split(New Char() {"|"c})(0))
                            End If
                        Next
                    Else
                        filteredRooms.Add(roomName)
                    End If
                End If
            Next
            listRoom = filteredRooms
        End If
        Return listRoom
    End Function
    Private Function EnumerateWindow(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
        Dim className As String = ""
        Dim length As Long
        className = Space(256)
        length = GetClassName(hwnd, className, 255)
        className = Left(className, CInt(length))
        Dim title As String = ""
        If className.Contains("") Or className.Contains("") Or className.Contains("") Or className.Contains("") Or className.Contains("") Or className.Contains("") Then
            title = Space(256)
            length = GetWindowText(New IntPtr(hwnd), title, 255)
            title = Left(title, CInt(length))
            If Not listRoom.Contains(title) Then
                listRoom.Add(title)
            End If
        End If
        Return True
    End Function
    Public Sub ResetUserList()
        Dim hwndWindow As Long
        Dim hwndList As Integer
        hwndWindow = NativeWindowApi.FindWindow("", "").ToInt64()
        hwndList = FindWindowEx(New IntPtr(hwndWindow), 0, "", Nothing)
        objSysList.ClearItemStates(hwndList)
    End Sub
    Public Sub ResetTimestamp()
        roomEditHWND = 0
    End Sub
    Public Sub PostCommand(ByVal hwnd As Integer, ByVal wmCommandCode As Integer)
        Dim isValid As Boolean = hwnd <> 0
        If Not isValid Then
            Return
        End If
        SendMessage(hwnd, WM_COMMAND, wmCommandCode, 0)
    End Sub
    Public Sub PostCloseMessage(ByVal hwnd As Integer)
        SendMessage(hwnd, WM_CLOSE, 0, 0)
    End Sub
    Public Function GetRoomHandleId(ByVal room As String) As Integer
        Return NativeWindowApi.FindWindow(Nothing, room).ToInt32()
    End Function
    Public Sub CloseUserWindow(ByVal username As String)
        Dim hwnd As Integer
        hwnd = GetRoomHandleId(username)
        If hwnd = 0 Then
            Return
        End If
        SendMessage(hwnd, WM_CLOSE, 0, 0)
    End Sub
    Public Sub SendMenuCommand(ByVal lblRoom As String)
        Dim hwnd As Integer
        hwnd = GetRoomHandleId(lblRoom)
        PostCommand(hwnd, 32901)
    End Sub
    Public Function TryOpenGroup(groupOwner As String, code As Integer) As Boolean
        If groupOwner = "" Then
            Return False
        End If
        If Len(CStr(code)) < 4 Then
            Return False
        End If
        Dim hwndRoom As IntPtr = NativeWindowApi.FindWindow("", "")
        If hwndRoom = New IntPtr(0) Then
            Dim objthread As New System.Threading.Thread(AddressOf ReconnectToChatGroup)
            objthread.Start()
            AppUtility.SleepWithEvents(1000)
            hwndRoom = NativeWindowApi.FindWindow("", "")
        End If
        Dim multiList(4) As Long
        multiList(0) = hwndRoom.ToInt64()
        If multiList(0) <> 0 Then
            multiList(1) = FindWindowEx(New IntPtr(multiList(0)), 0, "Button", "")
            multiList(4) = FindWindowEx(New IntPtr(multiList(1)), 0, "ListBox", "")
            multiList(2) = FindWindowEx(New IntPtr(multiList(0)), 0, "Button", "")
            multiList(3) = FindWindowEx(New IntPtr(multiList(0)), 0, "", "")
            If NativeWindowApi.SendMessageString(CInt(multiList(1)), CB_SELECTSTRING, -1, New System.Text.StringBuilder(groupOwner)) > -1 Then
                SendMessage(New IntPtr(multiList(3)), BM_CLICK, IntPtr.Zero, IntPtr.Zero)
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    Private Sub ReconnectToChatGroup()
        Dim The_Handle As IntPtr
        The_Handle = NativeWindowApi.FindWindow("", Nothing)
        PostCommand(The_Handle.ToInt32(), 33236)
    End Sub
    Public Function IsUserOperator(ByVal username As String, ByVal room As String) As Boolean
        If TryFindUser(username, room) Then
            RemoveUserEntries(username, room)
            Return CBool(GetOperatorStatus(room))
        End If
        Return False
    End Function
    Public Function GetOperatorStatus(ByVal room As String) As Object
        Dim selected As Integer
        selected = CountUsersInRoom(room)
        If selected = 1 Then
            Return True
        End If
        Return False
    End Function
    Public Function CountUsersInRoom(ByVal room As String) As Integer
        Return objSysList.GetSelectedIndex(CInt(roomSystemListViewHwnd))
    End Function
    Public Function GetUserFlags(ByVal username As String, ByVal room As String) As Integer
        Dim userIndex As Integer
        userIndex = objSysList.FindItemIndex(CInt(roomSystemListViewHwnd), username)
        Return objSysList.GetSubItemCount(roomSystemListViewHwnd, userIndex)
    End Function
    Public Function IsUserPresent(ByVal username As String, ByVal syslistViewHwnd As Long) As Boolean
        Return objSysList.ContainsItem(CInt(syslistViewHwnd), username)
    End Function
    Public Function IsUserPresent(ByVal username As String, ByVal room As String) As Boolean
        Dim syslistViewHwnd As Long = Me.FindRoomHandle(room)
        Return IsUserPresent(username, syslistViewHwnd)
    End Function
    Public Function IsUserPresent(ByVal username As String) As Boolean
        Return IsUserPresent(username, roomSystemListViewHwnd)
    End Function
    Public Sub ApplyUserMode(ByVal username As String, ByVal room As String)
        Dim userIndex As Integer = -1
        Dim found As Boolean = TryFindUser(username, room, userIndex)
        If Not found Then
            Return
        End If
        UpdateUserEntry(roomSystemListViewHwnd, userIndex)
        If GetModeType(userIndex) <> UserRole.None Then
            SendRoomCommand(room)
        End If
    End Sub
    Private Function GetModeType(ByVal index As Integer) As UserRole
        Dim flags As Integer = objSysList.GetSubItemCount(roomSystemListViewHwnd, index)
        If objSysList.GetIsEnabled() = True Then
            Select Case flags
                Case 5
                    Return UserRole.None
                Case 10
                    Return UserRole.Operator
                Case 20
                    Return UserRole.Founder
                Case Else
                    Return UserRole.Regular
            End Select
        Else
            Select Case flags
                Case 1
                    Return UserRole.None
                Case 10
                    Return UserRole.Operator
                Case 20
                    Return UserRole.Founder
                Case Else
                    Return UserRole.Regular
            End Select
        End If
    End Function
    Public Sub ApplyUserRole(ByVal username As String, ByVal room As String)
        Dim userIndex As Integer = -1
        Dim found As Boolean = TryFindUser(username, room, userIndex)
        If Not found Then
            Return
        End If
        UpdateUserEntry(roomSystemListViewHwnd, userIndex)
        If GetModeType(userIndex) = UserRole.None Then
            SendRoomCommand(room)
        End If
    End Sub
    Public Sub RemoveUser(ByVal username As String, ByVal room As String)
        Dim userIndex As Integer = -1
        If Not TryFindUser(username, room, userIndex) Then
            Return
        End If
        UpdateUserEntry(roomSystemListViewHwnd, userIndex)
        OpenRoomWindow(room)
    End Sub
    Public Sub OpenRoomWindow(ByVal room As String)
        Dim caption As String = GetRoomCaption(room)
        Dim commandThread As New System.Threading.Thread(AddressOf PerformRoomCommand)
        commandThread.Start(room)
        AppUtility.SleepWithEvents(200)
        Dim dialogHwnd As Integer = NativeWindowApi.FindWindow("", "" & caption).ToInt32()
        Dim editHwnd As Integer = FindWindowEx(New IntPtr(dialogHwnd), 0, "", Nothing)
        SendMessageStringBuilder(New IntPtr(editHwnd), WM_SETTEXT, 0, New System.Text.StringBuilder(""))
        Dim buttonHwnd As Integer = FindWindowEx(New IntPtr(dialogHwnd), 0, "", "")
        SendMessage(buttonHwnd, WM_KEYDOWN, VK_SPACE, 0)
        SendMessage(buttonHwnd, WM_KEYUP, VK_SPACE, 0)
    End Sub
    Private Sub PerformRoomCommand(ByVal room As String)
        RunRoomCommand(room.ToString(), CInt(mapRoomComponent("")))
    End Sub
    Public Sub SendRoomCommand(ByVal room As String)
        RunRoomCommand(room, CInt(mapRoomComponent("")))
    End Sub
    Public Sub ActivateRoom(ByVal room As String)
        UpdateUserEntry(roomSystemListViewHwnd, 0)
        SendRoomCommand(room)
    End Sub
    Public Sub ClearActiveUser(ByVal room As String)
        UpdateUserEntry(roomSystemListViewHwnd, 0)
    End Sub
    Public Sub ClearAndOpenRoom(ByVal room As String)
        ClearActiveUser(room)
        OpenRoomWindow(room)
    End Sub
    Public Function ReadUserEntry(ByVal room As String, ByVal index As Integer) As String
        UpdateUserEntry(roomSystemListViewHwnd, index)
        Return GetRoomCaption(room)
    End Function
    Public Sub RemoveUserEntries(ByVal username As String, ByVal room As String)
        Dim userIndex As Integer
        userIndex = objSysList.FindItemIndex(CInt(roomSystemListViewHwnd), username)
        If userIndex < 0 Then
            Return
        End If
        UpdateUserEntry(roomSystemListViewHwnd, userIndex)
    End Sub
    Public Sub UpdateUserEntry(ByVal hwndSysListView32 As Long, ByVal index As Integer)
        Dim useDefault As Boolean = hwndSysListView32 = 0
        If useDefault Then
            hwndSysListView32 = roomSystemListViewHwnd
        End If
        objSysList.SetItemSelectionInternal(CInt(hwndSysListView32), index)
    End Sub
    Private Sub RunRoomCommand(ByVal room As String, ByVal wmCommand As Integer)
        Dim roomHwnd As Integer
        roomHwnd = GetRoomHandleId(room)
        If roomHwnd = 0 Then
            Return
        End If
        PostCommand(roomHwnd, wmCommand)
    End Sub
    Public Function GetActiveWindowTitle() As String
        Dim hwnd As Long = NativeWindowApi.GetForegroundWindow().ToInt64()
        Dim length As Long = GetWindowTextLength(New IntPtr(hwnd))
        If length > 0 Then
            Dim title As String = Space(CInt(length + 1))
            length = GetWindowText(New IntPtr(hwnd), title, CInt(length + 1))
            title = Left(title, CInt(length))
            Dim lowerTitle As String = LCase(title)
            If lowerTitle.Contains("") Or lowerTitle.Contains("") Or lowerTitle.Contains("") Then
                Return title
            End If
            Dim className As String = Space(255)
            GetClassName(CInt(hwnd), className, 255)
            If className.Contains("") Or className.Contains("") Or className.Contains("") Or className.Contains("") Then
                Return title
            End If
        End If
        Return ""
    End Function
    Public Sub CloseRoomHandle()
        Dim hwnd As Integer = NativeWindowApi.FindWindow(Nothing, "").ToInt32()
        Dim notFound As Boolean = hwnd = 0
        If notFound Then
            hwnd = NativeWindowApi.FindWindow(Nothing, "").ToInt32()
        End If
        If hwnd = 0 Then
            Return
        End If
        NativeWindowApi.CloseWindowHandle(hwnd)
    End Sub

    Public Delegate Function WindowEnumProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

    Private Enum UserRole As Integer
        None = 0
        Regular = 1
        [Operator] = 2
        Founder = 3
    End Enum
End Class
End Namespace
