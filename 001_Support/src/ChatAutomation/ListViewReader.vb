Imports System.Runtime.InteropServices
Imports System.Text

Namespace ChatAutomation
''' <summary>
''' Reads and selects the items of another program's list-view (SysListView32) by its window handle
''' (user32 and kernel32; Windows only). A message can't carry a pointer into another process, so each
''' item structure and its text buffer are written into the list-view's own process and read back.
''' </summary>
Public Class ListViewReader
    ''' <summary>
    ''' List-view messages are LVM_FIRST (&amp;H1000) plus their offsets; the A variants work with
    ''' ANSI text, which is why texts are decoded with Encoding.Default.
    ''' </summary>
    Private Const LVM_GETITEMCOUNT As Integer = &H1004
    Private Const LVM_GETITEMA As Integer = &H1005
    Private Const LVM_GETNEXTITEM As Integer = &H100C
    Private Const LVM_SETITEMSTATE As Integer = &H102B
    Private Const LVM_GETITEMTEXTA As Integer = &H102D
    Private Const LVNI_SELECTED As Integer = 2
    Private Const LVIF_IMAGE As Integer = 2
    Private Const LVIS_FOCUSED As Integer = 1
    Private Const LVIS_SELECTED As Integer = 2
    ''' <summary>
    ''' PROCESS_VM_OPERATION, VM_READ and VM_WRITE together, the rights that VirtualAllocEx,
    ''' WriteProcessMemory and ReadProcessMemory need.
    ''' </summary>
    Private Const PROCESS_VM_ACCESS As Integer = &H8 Or &H10 Or &H20
    Private Const MEM_COMMIT As Integer = &H1000
    Private Const MEM_RELEASE As Integer = &H8000
    Private Const PAGE_READWRITE As Integer = 4
    ''' <summary>
    ''' Bytes reserved in the other process for an item's text, including its terminating zero;
    ''' longer texts come back cut off.
    ''' </summary>
    Private Const TEXT_SIZE As Integer = 512

    ''' <summary>
    ''' Only stored and returned by SetIsEnabled and GetIsEnabled; no reading method looks at it.
    ''' </summary>
    Private isEnabled As Boolean = False

    ''' <summary>
    ''' Sequential layout makes Marshal copy the fields in declaration order. Because pszText and
    ''' lParam are IntPtr, the size and offsets follow this process's bitness, which must match the
    ''' list-view's process.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure LVITEM
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As IntPtr
    End Structure

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As IntPtr, ByRef processId As Integer) As Integer
    Private Declare Function OpenProcess Lib "kernel32" (ByVal access As Integer, ByVal inherit As Boolean, ByVal processId As Integer) As IntPtr
    Private Declare Function VirtualAllocEx Lib "kernel32" (ByVal process As IntPtr, ByVal address As IntPtr, ByVal size As IntPtr, ByVal allocationType As Integer, ByVal protect As Integer) As IntPtr
    Private Declare Function VirtualFreeEx Lib "kernel32" (ByVal process As IntPtr, ByVal address As IntPtr, ByVal size As IntPtr, ByVal freeType As Integer) As Boolean
    Private Declare Function WriteProcessMemory Lib "kernel32" (ByVal process As IntPtr, ByVal address As IntPtr, ByVal buffer As Byte(), ByVal size As IntPtr, ByRef written As IntPtr) As Boolean
    Private Declare Function ReadProcessMemory Lib "kernel32" (ByVal process As IntPtr, ByVal address As IntPtr, ByVal buffer As Byte(), ByVal size As IntPtr, ByRef read As IntPtr) As Boolean
    Private Declare Function CloseHandle Lib "kernel32" (ByVal handle As IntPtr) As Boolean

    ''' <summary>
    ''' Instance entry point to the shared count, taking the handle as an Integer.
    ''' </summary>
    Public Function GetItemCount(ByVal hwnd As Integer) As Integer
        Return CountItems(hwnd)
    End Function

    ' the texts of all items
    Public Shared Function GetAllListItems(ByVal hwnd As Integer) As ArrayList
        ' One cross-process round trip per item. An item that can't be read adds "", so each
        ' position still matches its list-view index.
        Dim items As New ArrayList
        For index As Integer = 0 To CountItems(hwnd) - 1
            items.Add(ReadItemText(hwnd, index))
        Next
        Return items
    End Function

    ' the texts of the items that have one
    Public Shared Function GetListItems(ByVal hwnd As Integer) As ArrayList
        ' Empty texts are dropped, so positions in the result no longer match list-view indexes.
        Dim items As New ArrayList
        For Each text As String In GetAllListItems(hwnd)
            If text <> "" Then items.Add(text)
        Next
        Return items
    End Function

    ' the text of the item at index; without an index, of the selected item
    Public Function GetItemText(ByVal hwnd As Integer, Optional ByVal index As Integer = -1) As String
        ' Any negative index asks for the selection. When nothing is selected, LVM_GETNEXTITEM
        ' gives -1 and "" is returned.
        If index < 0 Then index = GetSelectedIndex(hwnd)
        If index < 0 Then Return ""
        Return ReadItemText(hwnd, index)
    End Function

    ' the index of the item with that text (case aside) after the start index, -1 when there is none
    Public Function FindItemIndex(ByVal hwnd As Integer, ByVal text As String, Optional ByVal start As Integer = -1) As Integer
        ' The search begins after start, so the default -1 begins at item 0, and passing a found
        ' index continues with the next match. The whole text is compared ordinally, ignoring
        ' case, so a text longer than the buffer can never match.
        For index As Integer = start + 1 To CountItems(hwnd) - 1
            If String.Equals(ReadItemText(hwnd, index), text, StringComparison.OrdinalIgnoreCase) Then Return index
        Next
        Return -1
    End Function

    Public Function ContainsItem(ByVal hwnd As Integer, ByVal text As String) As Boolean
        Return FindItemIndex(hwnd, text) >= 0
    End Function

    Public Sub SetIsEnabled(ByVal enabled As Boolean)
        isEnabled = enabled
    End Sub

    Public Function GetIsEnabled() As Boolean
        Return isEnabled
    End Function

    Public Function GetSelectedIndex(ByVal hwnd As Integer) As Integer
        ' Starting from -1, the first item with the selected state is found; the result is its
        ' index, or -1.
        Return SendMessage(New IntPtr(hwnd), LVM_GETNEXTITEM, New IntPtr(-1), New IntPtr(LVNI_SELECTED)).ToInt32()
    End Function

    ' the image the list shows beside the item, which tells the user's mode
    Public Function GetSubItemCount(ByVal hwnd As Long, ByVal index As Integer) As Integer
        ' Only the image index of the main item is requested. If the process can't be opened,
        ' SendItem leaves the item untouched and 0 is returned. CInt throws OverflowException for
        ' a handle beyond Integer range.
        Dim item As New LVITEM With {.mask = LVIF_IMAGE, .iItem = index}
        SendItem(CInt(hwnd), LVM_GETITEMA, index, item)
        Return item.iImage
    End Function

    ' unselects every item
    Public Sub ClearItemStates(ByVal hwnd As Integer)
        ' State 0 with the selected and focused bits in stateMask clears both bits, and index -1
        ' in LVM_SETITEMSTATE applies that to every item.
        Dim item As New LVITEM With {.stateMask = LVIS_SELECTED Or LVIS_FOCUSED}
        SendItem(hwnd, LVM_SETITEMSTATE, -1, item)
    End Sub

    ' selects and focuses the item at index alone
    Public Sub SetItemSelectionInternal(ByVal hwnd As Integer, ByVal index As Integer)
        ' Clearing first means only this item ends up selected, even in a multi-select list.
        ClearItemStates(hwnd)
        Dim item As New LVITEM With {.state = LVIS_SELECTED Or LVIS_FOCUSED, .stateMask = LVIS_SELECTED Or LVIS_FOCUSED}
        SendItem(hwnd, LVM_SETITEMSTATE, index, item)
    End Sub

    Private Shared Function CountItems(ByVal hwnd As Integer) As Integer
        Return SendMessage(New IntPtr(hwnd), LVM_GETITEMCOUNT, IntPtr.Zero, IntPtr.Zero).ToInt32()
    End Function

    Private Shared Function ReadItemText(ByVal hwnd As Integer, ByVal index As Integer) As String
        ' LVM_GETITEMTEXTA reads iSubItem, which is 0 here for the main column, and fills the
        ' buffer that SendItem places and decodes.
        Dim item As New LVITEM With {.iItem = index}
        Return SendItem(hwnd, LVM_GETITEMTEXTA, index, item)
    End Function

    ' sends msg with an LVITEM and a text buffer placed in the list-view's process; reads both back
    Private Shared Function SendItem(ByVal hwnd As Integer, ByVal msg As Integer, ByVal index As Integer, ByRef item As LVITEM) As String
        Dim processId As Integer
        ' The owner's process id is needed to put memory where the list-view can read it.
        GetWindowThreadProcessId(New IntPtr(hwnd), processId)
        Dim process As IntPtr = OpenProcess(PROCESS_VM_ACCESS, False, processId)
        ' Without access rights the result is "" and the item is left unchanged; nothing was
        ' allocated yet.
        If process = IntPtr.Zero Then Return ""
        Dim itemSize As Integer = Marshal.SizeOf(GetType(LVITEM))
        ' One block holds the LVITEM with the text buffer right after it. In a 32-bit process the
        ' item is 36 bytes, so the text starts at remote+36 and 548 bytes are requested.
        Dim remote As IntPtr = VirtualAllocEx(process, IntPtr.Zero, New IntPtr(itemSize + TEXT_SIZE), MEM_COMMIT, PAGE_READWRITE)
        Dim moved As IntPtr
        Try
            ' pszText must be an address valid in the other process, so it points into the same
            ' block just past the item.
            item.pszText = New IntPtr(remote.ToInt64() + itemSize)
            item.cchTextMax = TEXT_SIZE
            ' The structure becomes bytes through unmanaged memory because WriteProcessMemory
            ' takes a byte array.
            Dim bytes(itemSize - 1) As Byte
            Dim local As IntPtr = Marshal.AllocHGlobal(itemSize)
            Marshal.StructureToPtr(item, local, False)
            Marshal.Copy(local, bytes, 0, itemSize)
            WriteProcessMemory(process, remote, bytes, New IntPtr(itemSize), moved)
            ' SendMessage waits until the list-view has handled the message, so the remote memory
            ' holds its answer by the time it returns.
            SendMessage(New IntPtr(hwnd), msg, New IntPtr(index), remote)
            ' The item is read back because some messages, such as LVM_GETITEMA, write their
            ' results into it, and ByRef item carries those results to the caller.
            ReadProcessMemory(process, remote, bytes, New IntPtr(itemSize), moved)
            Marshal.Copy(bytes, 0, local, itemSize)
            item = CType(Marshal.PtrToStructure(local, GetType(LVITEM)), LVITEM)
            Marshal.FreeHGlobal(local)
            Dim text(TEXT_SIZE - 1) As Byte
            ReadProcessMemory(process, New IntPtr(remote.ToInt64() + itemSize), text, New IntPtr(TEXT_SIZE), moved)
            ' The bytes are decoded with Encoding.Default and cut at the first zero byte, so
            ' whatever is left in the buffer after the text is dropped.
            Return Encoding.Default.GetString(text).Split(ChrW(0))(0)
        Finally
            ' Runs after the Return inside Try as well. A size of 0 with MEM_RELEASE frees the
            ' whole block.
            VirtualFreeEx(process, remote, IntPtr.Zero, MEM_RELEASE)
            CloseHandle(process)
        End Try
    End Function
End Class
End Namespace
