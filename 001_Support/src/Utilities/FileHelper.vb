' Wraps file and folder work: BinaryWriter and BinaryFormatter persistence, text appends,
' directory listings, WinForms open and save dialogs, and string-based path splitting. Writers and
' readers pair up: SaveObjectToFile with ReadTextFromFile when the object is a String, and
' SerializeToFile with DeserializeFromFile. The dialog and path helpers hand back a
' StringDecryptor value on cancel or on an exception instead of throwing.
Imports System.IO
Namespace Utilities
Public Class FileHelper
    ' 二進位讀寫- File
    ' 寫入 Binary File, 會根據 Class 等多種類型自動決定格式
    Public Shared Sub SaveObjectToFile(ByVal obj As Object, ByVal filePath As String)
        ' File.Create overwrites any existing file; the Finally block closes writer and stream
        ' even when Write throws.
        Dim fs As FileStream = File.Create(filePath)
        Dim bw As BinaryWriter = New BinaryWriter(fs)

        Try
            bw.Write(obj)
        Finally
            bw.Close()
            fs.Close()
        End Try
    End Sub

    '讀位元檔案為字串
    Public Shared Function ReadTextFromFile(ByVal filePath As String) As String
        '二進位檔案
        Dim bytes As FileStream = File.OpenRead(filePath)
        Dim binaryData As BinaryReader = New BinaryReader(bytes)
        Try
            ' ReadString expects the length-prefixed layout that BinaryWriter.Write(String)
            ' produces, so a file written from another type is misread or ends in
            ' EndOfStreamException.
            Return binaryData.ReadString()
        Finally
            binaryData.Close()
            bytes.Close()
        End Try
    End Function

    ' 二進位讀寫- Class
    ' 把對象序列化, 為 Binary
    Public Shared Sub SerializeToFile(ByVal obj As Object, ByVal filePath As String)
        Dim fs As FileStream = File.Create(filePath)
        Dim binFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        ' BinaryFormatter requires obj's runtime type, and every object it references, to be
        ' marked serializable, or Serialize throws.
        binFormatter.Serialize(fs, obj)
        fs.Close()
    End Sub

    ' 把 Binary 反序列化為對象
    Public Shared Function DeserializeFromFile(ByVal filePath As String) As Object
        ' A missing file and a failed deserialization both give Nothing, so callers cannot tell
        ' the two apart.
        If File.Exists(filePath) = False Then Return Nothing
        Dim binFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim fs As New System.IO.FileStream(filePath, System.IO.FileMode.Open)
        Dim obj As Object = Nothing

        Try
            obj = binFormatter.Deserialize(fs)
        Catch ex As Exception
        End Try
        fs.Close()
        Return obj
    End Function

    ' 使用 Stream Writer 追加字串到 File 之中
    Public Shared Sub AppendLineToFile(ByVal filePath As String, ByVal text As String)
        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(filePath)
        sw.WriteLine(text)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Returns full paths of the files directly inside the directory, not in subfolders;
    ''' FileListFromPath does exactly the same.
    ''' </summary>
    Public Shared Function FileListFromName(ByVal filename As String) As String()
        Return Directory.GetFiles(filename)
    End Function

    Public Shared Function FileListFromPath(ByVal filename As String) As String()
        Return Directory.GetFiles(filename)
    End Function

    ''' <summary>
    ''' The returned array is never empty: OK with multiSelect gives all chosen names, OK without it
    ''' gives FileName alone, and any other result gives the decrypted fallback, which lets
    ''' PickOpenFile read element 0 unchecked.
    ''' </summary>
    Private Shared Function ShowOpenFileDialog(Optional ByVal defaultExtension As String = "", Optional ByVal filter As String = "All Files|*.*", Optional ByVal multiSelect As Boolean = False) As String()
        Dim fd As New System.Windows.Forms.OpenFileDialog
        With fd
            .DefaultExt = defaultExtension
            .Filter = filter
            .Multiselect = multiSelect
        End With

        If (fd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            If multiSelect Then Return fd.FileNames
        Else
            Return {StringDecryptor.Decrypt("")}
        End If

        Return {fd.FileName}

    End Function

    Public Shared Function PickOpenFile(Optional ByVal defaultExtension As String = "", Optional ByVal filter As String = "All Files|*.*") As String
        Dim strFilenames() As String = FileHelper.ShowOpenFileDialog(defaultExtension, filter, False)
        Return strFilenames(0)
    End Function

    'Save Dialog
    Public Shared Function PickSaveFile(Optional ByVal defaultFilename As String = "", Optional ByVal filter As String = "All Files|*.*") As String
        Dim strFilename As String

        Dim fd As New System.Windows.Forms.SaveFileDialog
        fd.FileName = defaultFilename
        fd.Filter = filter
        If (fd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            strFilename = fd.FileName
        Else
            strFilename = StringDecryptor.Decrypt("")
        End If
        Return strFilename
    End Function

    ' 获取在指定目录中匹配文件掩码的文件名的列表.
    Public Shared Function GetFilesInDirectory(ByVal dirPath As String, Optional ByVal ext As String = "*.*") As System.IO.FileInfo()
        Dim di As New DirectoryInfo(dirPath)
        ' ext is a search pattern matched only in dirPath itself; the default matches every file.
        Return di.GetFiles(ext)
    End Function

    Public Shared Function SearchFilesByExtension(ByVal folder As String, ByVal includeSubFolders As Boolean, ByVal extensions As String) As List(Of System.IO.FileInfo)
        Dim finder As New App.Chat.FileSearcher()
        Dim lst As New ArrayList()
        Dim ext As String = LCase(extensions)

        ' The list is lowercased, stripped of two decrypted substrings and split on a decrypted
        ' separator, and the pieces go to FileSearcher, whose search builds the result.
        ext = Replace(ext, StringDecryptor.Decrypt("»"), StringDecryptor.Decrypt(""), 1, -1, CompareMethod.Binary)
        ext = Replace(ext, StringDecryptor.Decrypt("±"), StringDecryptor.Decrypt(""), 1, -1, CompareMethod.Binary)

        lst.AddRange(Split(ext, StringDecryptor.Decrypt("ª"), -1, CompareMethod.Binary))
        finder.SetExtensions(lst)
        finder.SetRecursive(includeSubFolders)

        Return finder.search(folder)
    End Function
    ' 回傳 Path
    Public Shared Function GetDirectoryPath(ByVal path As String) As String
        Dim retVal As String

        Try
            ' Everything up to and including the last separator is kept: a separator at index 6
            ' returns the first 7 characters. With none, -1 + 1 = 0 makes Substring(0, 0) return
            ' an empty string; a Nothing path throws and falls back to the decrypted value.
            retVal = path.Substring(0, path.LastIndexOf(StringDecryptor.Decrypt("Í")) + 1)
        Catch ex As Exception
            retVal = StringDecryptor.Decrypt("")
        End Try

        Return retVal
    End Function

    ' 回傳File Name : Path 不含File Name
    Public Shared Function GetFileNameFromPath(ByVal path As String) As String
        Dim retVal As String
        Try
            ' With no separator, -1 + 1 = 0 returns the whole path.
            retVal = path.Substring(path.LastIndexOf(StringDecryptor.Decrypt("Í")) + 1)
        Catch ex As Exception
            retVal = StringDecryptor.Decrypt("")
        End Try

        Return retVal
    End Function

    ' 辅助 File/Path Function, 將 Folder Name 移除了
    Public Shared Function GetFileNameWithoutExtension(ByVal path As String) As String
        Dim retVal As String, strFilePath As String, intFileExtPos As Integer

        Try
            strFilePath = path.Substring(path.LastIndexOf(StringDecryptor.Decrypt("Í")) + 1)
            ' The extension marker is sought only in the name left after the folder is stripped,
            ' so a marker inside a folder name is ignored; a marker at index 4 keeps the name's
            ' first 4 characters.
            intFileExtPos = strFilePath.LastIndexOf(StringDecryptor.Decrypt("¿"))
            If intFileExtPos <> -1 Then
                retVal = strFilePath.Substring(0, intFileExtPos)
            Else
                retVal = strFilePath
            End If
        Catch ex As Exception
            retVal = StringDecryptor.Decrypt("")
        End Try
        Return retVal
    End Function

    ' 辅助 File/Path Function, 僅取 Extension, 包含 .
    Public Shared Function GetExtensionFromPath(ByVal path As String) As String
        Dim retVal As String, intFileExtPos As Integer
        Try
            ' Unlike GetFileNameWithoutExtension, this searches the whole path, so the result runs
            ' from the last marker anywhere in it, marker included.
            intFileExtPos = path.LastIndexOf(StringDecryptor.Decrypt("¿"))
            If intFileExtPos <> -1 Then
                retVal = path.Substring(intFileExtPos)
            Else
                retVal = StringDecryptor.Decrypt("")
            End If
        Catch ex As Exception
            retVal = StringDecryptor.Decrypt("")
        End Try
        Return retVal
    End Function
End Class
End Namespace
