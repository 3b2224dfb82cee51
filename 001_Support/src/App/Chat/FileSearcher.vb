' Scans a folder for files whose extension is in a configured list, going into subfolders while
' recursion is on, and either returns the matches or passes them to FinishedSearching listeners.
' The extension list, recursion flag and path are set first through their setters, and SetPath
' must run before the parameterless search. A folder that cannot be listed is reported and
' skipped, so the caller gets a partial list rather than an exception.
Imports CommonClass.tool

Namespace App.Chat
Public Class FileSearcher
    ''' <summary>
    ''' Matched against System.IO.Path.GetExtension output after StringTool.ToLower, so entries need
    ''' the leading dot, e.g. ".txt"; while the list is empty, no file matches.
    ''' </summary>
    Private extensions As ArrayList = New ArrayList()
    Private isRecursive As Boolean = True
    Private files As List(Of IO.FileInfo) = New List(Of IO.FileInfo)
    Private path As String
    Public Delegate Sub SearchFinishedHandler(ByVal files As List(Of IO.FileInfo))
    Public Event FinishedSearching As SearchFinishedHandler
    ''' <summary>
    ''' To get the list of file extensions
    ''' </summary>
    Public Function GetExtensions() As ArrayList
        Return extensions
    End Function
    ''' <summary>
    ''' To set list of file extensions
    ''' </summary>
    Public Sub SetExtensions(ByVal extensions As ArrayList)
        Me.extensions = extensions
    End Sub
    ''' <summary>
    ''' Is recursive enabled or not?
    ''' </summary>
    Public Function GetRecursive() As Boolean
        Return isRecursive
    End Function
    ''' <summary>
    ''' To enable recursive scan for subfolders
    ''' </summary>
    Public Sub SetRecursive(ByVal recursive As Boolean)
        Me.isRecursive = recursive
    End Sub
    ''' <summary>
    ''' To scan a folder to find a collection of files
    ''' </summary>
    Public Function search(ByVal path As String) As List(Of IO.FileInfo)
        Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(path)
        Dim rs As List(Of IO.FileInfo) = New List(Of IO.FileInfo)
        Try
            Dim arrFI() As IO.FileInfo = dirInfo.GetFiles()
            For Each fi As IO.FileInfo In arrFI
                Dim type As String = IO.Path.GetExtension(fi.FullName)
                If extensions.Contains(StringTool.ToLower(type)) Then
                    rs.Add(fi)
                End If
            Next
        Catch ex As Exception
            ErrorMessager.ReportError()
        End Try
        ' This is a separate Try so that a folder whose files cannot be listed still has its
        ' subfolders scanned.
        Try
            If isRecursive Then
                Dim arrDR() As IO.DirectoryInfo = dirInfo.GetDirectories()
                For Each dr As IO.DirectoryInfo In arrDR
                    ' Each recursive call catches its own errors, so one unreadable subfolder does
                    ' not end this loop; a folder's own matches come before those of its
                    ' subfolders.
                    rs.AddRange(search(dr.FullName))
                Next
            End If
        Catch ex As Exception
            ErrorMessager.ReportError()
        End Try
        Return rs
    End Function
    Public Sub search()
        ' Scans the path field; the result goes only to the event, which runs synchronously, and
        ' is not stored in files, which changes only through SetFoundFiles.
        Dim result = search(path)
        RaiseEvent FinishedSearching(result)
    End Sub
    Public Function GetPath() As String
        Return path
    End Function
    Public Sub SetPath(ByVal path As String)
        Me.path = path
    End Sub
    Public Function GetFoundFiles() As List(Of IO.FileInfo)
        Return files
    End Function
    Public Sub SetFoundFiles(ByVal files As List(Of IO.FileInfo))
        Me.files = files
    End Sub
End Class
End Namespace
