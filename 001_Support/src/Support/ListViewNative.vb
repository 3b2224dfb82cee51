Imports System.Runtime.InteropServices

Namespace Support
Public Class ListViewNative
    'Windows Messages
    Private Const LVM_GETITEMTEXT As UInteger = &H1073
    Private Const LVM_GETITEMCOUNT As UInteger = &H1004
    Private Const LVM_GETHEADER As UInteger = &H101F
    Private Const HDM_GETITEMCOUNT As UInteger = &H1200
    Private Declare Unicode Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure ListViewItemData
        Public Mask As Integer
        Public Item As Integer
        Public SubItem As Integer
        Public State As Integer
        Public StateMask As Integer
        Public Text As IntPtr
        Public TextMax As Integer
        Public Image As Integer
        Public Param As IntPtr
        Public Indent As Integer
        Public GroupId As Integer
        Public ColumnCount As Integer
        Public ColumnsPointer As IntPtr
    End Structure
    Public Shared Function GetItemTexts(ByVal listViewHandle As IntPtr, ByVal itemIndex As Integer) As String()
        Dim count As Integer = ListViewNative.getColumnCount(listViewHandle)
        Dim col As Integer = count - 1
        Dim res(col) As String
        For i = 0 To col
            res(i) = ListViewNative.getText(listViewHandle, itemIndex, i)
        Next
        Return res
    End Function
    ''' <summary>
    ''' To get the number of columns of a given ListView
    ''' </summary>
    Private Shared Function getColumnCount(ByVal listViewHandle As IntPtr) As Integer
        ' obtain the header control of the ListView
        Dim ipListView As IntPtr = SendMessage(listViewHandle, LVM_GETHEADER, IntPtr.Zero, IntPtr.Zero)
        'The HDM_GETITEMCOUNT message returns the number of columns in the header.
        Return CInt(SendMessage(ipListView, HDM_GETITEMCOUNT, IntPtr.Zero, IntPtr.Zero))
    End Function
    ''' <summary>
    ''' To get a text from SystemListView32 of a given item and subitem
    ''' </summary>
    Private Shared Function getText(ByVal listViewHandle As IntPtr, ByVal itemIndex As Integer, ByVal subItemIndex As Integer) As String
        Dim lvitem As New ListViewItemData
        lvitem.SubItem = subItemIndex
        lvitem.TextMax = 256
        lvitem.Text = Marshal.AllocHGlobal(lvitem.TextMax * 2)

        ' Put the item structure into the buffer
        Dim ipLvItem As IntPtr
        ipLvItem = Marshal.AllocHGlobal(Marshal.SizeOf(lvitem))
        Marshal.StructureToPtr(lvitem, ipLvItem, False)

        'The LVM_GETITEMTEXT message copies the text of a given subitem to a buffer.
        SendMessage(listViewHandle, LVM_GETITEMTEXT, New IntPtr(itemIndex), ipLvItem)
        Dim sText As String = Marshal.PtrToStringUni(CType(Marshal.PtrToStructure(ipLvItem, GetType(ListViewItemData)), ListViewItemData).Text)

        'We don't need it anymore.
        Marshal.FreeHGlobal(lvitem.Text)
        Marshal.FreeHGlobal(ipLvItem)

        Return sText
    End Function
End Class
End Namespace
