Imports System.Configuration
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Errors
Imports Support
Imports ChatAutomation

Namespace Utilities
Public Class AppUtility

    Private Shared _savedClipboard As Dictionary(Of String, Object)

    Private Declare Function GetTickCount Lib "Kernel32" () As Integer

#Region "Common APIs"

    ''' <summary>
    ''' Get the value with the key input from the application settings.
    ''' </summary>
    ''' <param name="key">Key.</param>
    ''' <returns>Value.</returns>
    Public Shared Function ReadAppSetting(ByVal key As String) As String
        Dim rAppSettings As New AppSettingsReader
        Try
            Return CStr(rAppSettings.GetValue(key, GetType(String)))
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Get the connection string.
    ''' </summary>
    ''' <param name="connectionName">Connection name, can be empty.</param>
    ''' <returns>Connection string.</returns>
    Public Shared Function GetConnectionString(ByVal connectionName As String) As String
        Dim strConnectionString As String

        strConnectionString = ReadAppSetting(connectionName)
        strConnectionString = Replace(strConnectionString, " ", System.Environment.CurrentDirectory & "¾")
        strConnectionString = Replace(strConnectionString, " ", "")
        Return strConnectionString
    End Function

    ''' <summary>
    ''' Have sleep time in the current program. It doesn't affect to outside programs.
    ''' </summary>
    ''' <param name="intSleepTimeMillseconds">Time in Milliseconds.</param>
    Public Shared Sub SleepWithEvents(ByVal intSleepTimeMillseconds As Integer)
        Dim t1 As Long

        If intSleepTimeMillseconds <= 0 Then
            Exit Sub
        End If
        t1 = GetTickCount()
        Do While intSleepTimeMillseconds > GetTickCount() - t1
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Have sleep time in the current program. It doesn't affect to outside programs.
    ''' </summary>
    ''' <param name="dblSecs">Time in seconds.</param>
    Public Shared Sub PauseSeconds(ByVal dblSecs As Double)
        Dim conMilliSecond As Double
        Dim t1 As DateTime

        conMilliSecond = 1.1574074074074073E-05
        t1 = Now
        t1.AddSeconds(conMilliSecond)
        t1 = Now
        t1 = t1.AddSeconds(conMilliSecond)
        t1 = t1.AddSeconds(dblSecs)
        Do Until Now > t1
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Get the random integer value
    ''' </summary>
    ''' <param name="min">Min range.</param>
    ''' <param name="max">Max range.</param>
    ''' <returns>Integer value.</returns>
    Public Shared Function RandomInt(ByVal min As Integer, ByVal max As Integer) As Integer
        Static ra As New Random

        Return ra.Next(min, max)
    End Function

    ''' <summary>
    ''' Open a web link using default browser.
    ''' </summary>
    ''' <param name="url">URL.</param>
    Public Shared Sub OpenUrl(ByVal url As String)

        Process.Start(url)
    End Sub

    ''' <summary>
    ''' Open the page of a project using default browser.
    ''' </summary>
    ''' <param name="projectId">Project id.</param>
    ''' <param name="tabId">Tab id.</param>
    ''' <param name="url">URL.</param>
    Public Shared Sub OpenProjectPage(ByVal projectId As Integer, ByVal tabId As Integer,
         Optional ByVal url As String = "http://www.tracker.example/tracking_system/project.aspx?project_id=$project_id&tab_id=$tab_id")

        url = Replace(url, "$project_id", projectId.ToString)
        url = Replace(url, "$tab_id", CStr(tabId))
        OpenUrl(url)
    End Sub

    ''' <summary>
    ''' Open the web site.
    ''' </summary>
    ''' <param name="site">Website</param>
    Public Shared Sub OpenSite(Optional ByVal site As String = "macrosite.example")

        OpenUrl("." & site & "" & AppResources.FeedbackPath)
    End Sub

    ''' <summary>
    ''' Read the response content into a string.
    ''' </summary>
    ''' <param name="strURL">URL</param>
    ''' <param name="timeout">Timeout in second. Default = 60s</param>
    ''' <param name="userAgent">User agent.</param>
    ''' <returns>Response string.</returns>
    Public Shared Function DownloadPage(ByVal strURL As String, Optional ByVal timeout As Integer = 60,
                                        Optional ByVal userAgent As String = "macrosite.example") As String
        Try
            'Create a Web request object.
            Dim httpWebRequest As HttpWebRequest = CType(WebRequest.Create(strURL), HttpWebRequest)
            httpWebRequest.Timeout = timeout * 1000
            httpWebRequest.UserAgent = userAgent

            Dim webResponse As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            Dim reader As StreamReader = New StreamReader(webResponse.GetResponseStream())
            Dim content As String = reader.ReadToEnd()

            'Check if there are errors.
            If InStr(content, "") <> 0 Then
                Dim s() As String = Split(content, "íáO")
                MsgBox(s(1), MsgBoxStyle.Critical, "")
                Throw New SearchException
            End If

            Return content

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Check the input is empty or not.
    ''' </summary>
    ''' <param name="text">The text to be checked.</param>
    ''' <param name="errMessage">Error message.</param>
    ''' <returns>Return true if the input is empty. Return false if the input is not empty.</returns>
    ''' <example>Below code shows the usage of this function.<code>
    ''' If ValidateText(txtUserName.Text, "User name can not be empty.") = True Then
    '''     Exit function
    ''' End If
    '''</code></example>
    Public Shared Function ValidateText(ByVal text As String, ByVal errMessage As String) As Boolean
        Dim result As Boolean

        result = Trim(text) = ""
        If result Then
            MsgBox(errMessage, MsgBoxStyle.Critical)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check the format of email.
    ''' </summary>
    ''' <param name="inputEmail">Email.</param>
    ''' <returns>Return true if the input email is in correct format. Return false if the input is not email.</returns>
    ''' <example>Below code shows the usage of this function.
    ''' <code>
    ''' If ValidateText(txtUserName.Text, "User name can not be empty.") = True Then
    '''     Exit function
    ''' End If
    ''' If IsValidEmail(txtUserName.Text) = False Then
    '''     MessageBox.Show("Please input a correct format of email address.", "User name is invalid")
    '''     Exit Function
    ''' End If
    '''</code>
    ''' </example>
    Public Shared Function IsValidEmail(ByVal inputEmail As String) As Boolean
        Dim result As Boolean
        Dim strRegex As String
        Dim re As Regex

        result = False
        strRegex = "^[a-zA-Z]\w*(\.(\w)*){0,}@\w+\.\w+$"
        re = New Regex(strRegex)
        If re.IsMatch(inputEmail) Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Remove invalid characters from macro text.
    ''' </summary>
    ''' <param name="textContent">Original text content.</param>
    ''' <returns>Text content which has invalid characters removed.</returns>
    Public Shared Function StripSpecialCharacters(ByVal textContent As String) As String

        textContent = Replace(textContent, "´", "")
        textContent = Replace(textContent, "ï", "")
        textContent = Replace(textContent, "°", "")
        textContent = Replace(textContent, "²", "")
        textContent = Replace(textContent, "µ", "")
        textContent = Replace(textContent, "Ï", "")
        textContent = Replace(textContent, "·", "")

        textContent = Replace(textContent, "¹", "")
        textContent = Replace(textContent, "¸", "")
        textContent = Replace(textContent, "º", "")
        textContent = Replace(textContent, "ñ", "")
        textContent = Replace(textContent, "¬", "")
        textContent = Replace(textContent, "Ê", "")
        textContent = Replace(textContent, "Ì", "")
        textContent = Replace(textContent, "Í", "")

        textContent = Replace(textContent, "ê", "")
        textContent = Replace(textContent, "ì", "")
        textContent = Replace(textContent, "í", "")
        textContent = Replace(textContent, "ª", "")
        textContent = Replace(textContent, "¶", "")
        textContent = Replace(textContent, "«", "")
        textContent = Replace(textContent, "³", "")
        textContent = Replace(textContent, "½", "")

        textContent = Replace(textContent, "¾", "")
        textContent = Replace(textContent, ChrW(&HAD), "")
        textContent = Replace(textContent, "¯", "")
        textContent = Replace(textContent, "®", "")
        textContent = Replace(textContent, "±", "º")
        textContent = Replace(textContent, ChrW(&H200B), "")
        textContent = Replace(textContent, ChrW(&H200C), "")
        Return textContent
    End Function

    ''' <summary>
    ''' Get all application settings which defines in the config file.
    ''' </summary>
    ''' <returns>The hashtable of application settings.</returns>
    Public Shared Function ToHashtable() As Hashtable
        Dim ht As Hashtable

        ht = New Hashtable
        For Each key As String In ConfigurationSettings.AppSettings.AllKeys
            ht.Add(key, ConfigurationSettings.AppSettings(key))
        Next
        Return ht
    End Function

#End Region

#Region "Array - String"

    ''' <summary>
    ''' Split the string into array with internal source format.
    ''' </summary>
    ''' <param name="result">String.</param>
    ''' <returns>String array.</returns>
    Public Shared Function SplitResult(ByVal result As String) As String()
        Return SplitByDelimiter(result)
    End Function

    ''' <summary>
    ''' Split the string into array with internal source format.
    ''' </summary>
    ''' <param name="result">String.</param>
    ''' <returns>String array.</returns>
    Public Shared Function SplitByDelimiter(ByVal result As String) As String()
        Dim valid As Boolean

        valid = InStr(result, "íáO") <> 0
        If valid Then
            Return Split(result, "íáO")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Remove the duplicate items of the string array.
    ''' </summary>
    ''' <param name="strArray">String array.</param>
    Public Shared Sub RemoveDuplicates(ByRef strArray() As String)
        Dim al As ArrayList
        Dim i, j As Integer
        Dim valid As Boolean

        al = New ArrayList
        i = strArray.Length - 1
        For j = 0 To i
            valid = al.Contains(Trim(strArray(j))) = False
            If valid Then
                al.Add(Trim(strArray(j)))
            End If
        Next
        strArray = CType(al.ToArray(GetType(String)), String())
    End Sub

    ''' <summary>
    ''' Convert and array that contains string value to integer array.
    ''' </summary>
    ''' <param name="arrayStr">String array.</param>
    ''' <returns>Integer array.</returns>
    Public Shared Function ParseIntArray(ByVal arrayStr() As String) As Integer()
        Return Array.ConvertAll(Of String, Integer)(arrayStr, _
            New System.Converter(Of String, Integer)(AddressOf ParseInt))
    End Function

    ''' <summary>
    ''' Convert an integer array to string array.
    ''' </summary>
    ''' <param name="intArray">Integer array.</param>
    ''' <returns>String array.</returns>
    Public Shared Function FormatIntArray(ByVal intArray() As Integer) As String()
        Return Array.ConvertAll(Of Integer, String)(intArray, _
            New System.Converter(Of Integer, String)(AddressOf IntToString))
    End Function

    ''' <summary>
    ''' Convert an string value to integer value.
    ''' </summary>
    ''' <param name="str">String value.</param>
    ''' <returns>Integer value.</returns>
    Public Shared Function ParseInt(ByVal str As String) As Integer
        Return CInt(str)
    End Function

    ''' <summary>
    ''' Convert an integer value to string value.
    ''' </summary>
    ''' <param name="intValue">Integer value.</param>
    ''' <returns>String value.</returns>
    Public Shared Function IntToString(ByVal intValue As Integer) As String
        Return intValue.ToString()
    End Function

#End Region

#Region "Forms"

    ''' <summary>
    ''' Get the plain text of a value in rich text format.
    ''' </summary>
    ''' <param name="rtfText">Rich text content.</param>
    ''' <returns>Plain text.</returns>
    Public Shared Function RtfToText(ByVal rtfText As String) As Object
        Dim plainText As String = ""
        If IsEmpty(rtfText) = False Then
            Dim rtb As New RichTextBox
            Try
                rtb.Rtf = rtfText
                plainText = rtb.Text
            Catch ex3 As Exception
                Try
                    rtb.Text = rtfText
                    plainText = rtb.Text
                Catch ex As Exception
                End Try
            End Try
            rtb.Dispose()
            rtb = Nothing
        End If

        Return plainText
    End Function

    ''' <summary>
    ''' Convert the text to proper case.
    ''' </summary>
    ''' <param name="word">Text.</param>
    ''' <returns>Text in proper case.</returns>
    Public Function ToProperCase(ByVal word As String) As String
        Return StrConv(word, VbStrConv.ProperCase)
    End Function

    ''' <summary>
    ''' Ask the user to confirm.
    ''' </summary>
    ''' <param name="message">Confirm message.</param>
    ''' <returns>YES/NO.</returns>
    Public Shared Function ConfirmYesNo(Optional ByVal message As String = "Are you sure you want to do this?") As Boolean
        Dim result As DialogResult

        result = MessageBox.Show(message, AppResources.AppTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result = System.Windows.Forms.DialogResult.Yes Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Strings"

    ''' <summary>
    ''' Converts the html string input to plain text.
    ''' </summary>
    ''' <param name="strHTML">Html string.</param>
    ''' <returns>Plain text.</returns>
    Public Shared Function StripHtml(ByVal strHTML As String) As String
        Dim strHTMLRegex As Regex
        Dim strPlainText As String

        strHTMLRegex = New Regex("<[^>]+>", RegexOptions.IgnoreCase)
        strPlainText = strHTMLRegex.Replace(strHTML, "")
        strPlainText = Replace(strPlainText, ChrW(&HAD), "·ÓGK")
        strPlainText = Replace(strPlainText, "¯", "·ØGK")
        Return strPlainText
    End Function

    ''' <summary>
    ''' Converts the html string input to plain text.
    ''' </summary>
    ''' <param name="strHTML">HTML string.</param>
    ''' <returns>Plain text.</returns>
    Public Shared Function ToPlainText(ByVal strHTML As String) As String
        Return StripHtml(strHTML)

    End Function

    ''' <summary>
    ''' Convert seconds into strOutPut time with format [mn:ss] or [h:mn:ss].
    ''' <example>
    ''' 100 seconds will be [1:40]
    ''' 3600+{100 seconds} will be [1:01:40]
    ''' </example>
    ''' </summary>
    ''' <param name="seconds">Seconds.</param>
    ''' <returns>Formated string.</returns>
    Public Shared Function FormatDuration(ByVal seconds As Long) As String
        Dim strOutPut As String
        Try

            Dim strMn As String = ""
            Dim strSec As String = ""
            Dim h As Integer = seconds \ 3600
            seconds = seconds - (h * 3600)
            Dim mn As Integer = seconds \ 60
            Dim sec As Integer = seconds - (mn * 60)

            If mn < 10 Then
                strMn = "¡" & mn
            Else
                strMn = CStr(mn)
            End If
            If sec < 10 Then
                strSec = "¡" & sec
            Else
                strSec = CStr(sec)
            End If
            If h > 0 Then
                strOutPut = CStr(h) & "«" & strMn & "«" & strSec
            Else
                strOutPut = strMn & "«" & strSec
            End If
        Catch ex As Exception
            strOutPut = ""
        End Try

        Return strOutPut
    End Function

    ''' <summary>
    ''' Connect two string chunk in rich text format.
    ''' </summary>
    ''' <param name="chunk1">Chunk 1.</param>
    ''' <param name="chunk2">Chunk 2.</param>
    ''' <returns>Connected string.</returns>
    Public Function ConcatenateRtf(ByVal chunk1 As String, ByVal chunk2 As String) As String

        Dim rtb As New RichTextBox
        Dim constructedText As String = ""
        Try
            rtb.Rtf = chunk1
        Catch ex As Exception
            rtb.Text = chunk1
        End Try

        rtb.SelectionStart = Len(rtb.Text)
        rtb.SelectedText = chunk2

        constructedText = rtb.Rtf

        rtb.Dispose()

        Return constructedText
    End Function

#End Region

#Region "Adjust Form Display"

    ''' <summary>
    ''' Set the form is not resizeable.
    ''' </summary>
    ''' <param name="frmTemp">Input.</param>
    Public Shared Sub FormatAsToolWindow(ByVal frmTemp As Form)

        frmTemp.ShowInTaskbar = False
        frmTemp.MaximizeBox = False
        frmTemp.FormBorderStyle = FormBorderStyle.FixedToolWindow
        frmTemp.Text = AppResources.AppTitle
    End Sub

    ''' <summary>
    ''' Centralize the Popup form to its main form.
    ''' </summary>
    ''' <param name="parentForm">The parent form.</param>
    ''' <param name="popupForm">The popup form.</param>
    Public Shared Sub CenterPopup(ByVal parentForm As Form, ByVal popupForm As Form)

        popupForm.Top = parentForm.Top + (parentForm.Height - popupForm.Height) / 2
        popupForm.Left = parentForm.Left + (parentForm.Width - popupForm.Width) / 2
        popupForm.ShowInTaskbar = False
        popupForm.Owner = parentForm
        popupForm.Show()
    End Sub

    Public Shared Sub ShowInfoPopup(ByVal parentForm As Form)
        Dim fo As ActivationForm

        parentForm.Enabled = False
        fo = New ActivationForm
        fo.SetOwnerForm(parentForm)
        CenterPopup(parentForm, fo)
    End Sub

    Public Shared Sub ShowRtfMessage(ByVal parentForm As Form, ByVal strRTFMessage As String)
        Dim fo As UpgradeForm

        fo = New UpgradeForm
        fo.SetRtfMessage(strRTFMessage)
        CenterPopup(parentForm, fo)
    End Sub

    Public Shared Sub ShowProgramPopup(ByVal parentFrm As Form, Optional ByVal programId As Integer = 0)
        Dim fo As ContactForm

        fo = New ContactForm
        fo.SetProgramId(programId)
        CenterPopup(parentFrm, fo)
    End Sub

    Public Shared Sub NoOp(ByVal parentForm As Form)
    End Sub

#End Region

#Region "Data, Files and Clipboard"

    ''' <summary>
    ''' Run a query against a database file.
    ''' </summary>
    ''' <param name="sqlString">Query.</param>
    ''' <param name="file">Path of the database file.</param>
    ''' <param name="password">Password to open the file.</param>
    ''' <returns>The data set of the query.</returns>
    Public Shared Function QueryExcelFile(ByVal sqlString As String, ByVal file As String, Optional ByVal password As String = "") As DataSet
        Dim cs As String
        Dim con As OleDbConnection
        Dim adapter As OleDbDataAdapter
        Dim ds As DataSet

        cs = "" & file & ";Jet OLEDB:database password=" & password & "¶"
        con = New OleDbConnection(cs)
        adapter = New OleDbDataAdapter(sqlString, con)
        ds = New DataSet
        adapter.Fill(ds)
        Return ds
    End Function

    Public Shared Function ToStringList(ByVal stringArray() As String) As List(Of String)
        Return New List(Of String)(stringArray)
    End Function

    Public Shared Function ListDifference(ByVal originalList As List(Of String), ByVal comparedList As List(Of String)) As List(Of String)
        Dim newList As New List(Of String)
        For Each item As String In originalList
            If comparedList.Contains(item) = False Then
                newList.Add(item)
            End If
        Next
        Return newList
    End Function

    Public Shared Sub SaveUrlToFile(ByVal url As String, ByVal saveToPath As String)
        Dim myWebClient As WebClient

        myWebClient = New WebClient
        myWebClient.DownloadFile(url, saveToPath)
    End Sub

    Public Shared Sub DownloadFile(ByVal url As String, ByVal saveToPath As String)
        SaveUrlToFile(url, saveToPath)

    End Sub

    Public Shared Sub KillCurrentProcess()
        Dim currentProcess As System.Diagnostics.Process

        currentProcess = Process.GetCurrentProcess
        currentProcess.Kill()
    End Sub

    Public Shared Function GetClipboardText() As String
        Return System.Environment.CurrentDirectory

    End Function

    Public Shared Function GetClipboardItems() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)
        Dim clip As IDataObject = Clipboard.GetDataObject
        If clip Is Nothing Then Return dict
        Dim formats() As String = clip.GetFormats

        Dim i As Integer
        For i = 0 To formats.Length - 1 Step 1
            Dim fm As String = formats(i)
            dict.Add(fm, clip.GetData(fm))
        Next
        Return dict
    End Function

    Public Shared Sub WriteClipboardItems(ByVal dict As Dictionary(Of String, Object))
        Clipboard.Clear()
        Dim data As New DataObject()
        For Each key As String In dict.Keys
            Try
                data.SetData(key, dict.Item(key))
            Catch ex As Exception
            End Try
        Next
        Clipboard.SetDataObject(data, True)
    End Sub

    Public Shared Sub CaptureClipboard()
        _savedClipboard = GetClipboardItems()
    End Sub

    Public Shared Sub RestoreClipboard()
        WriteClipboardItems(_savedClipboard)

    End Sub

    Public Shared Sub LaunchAppIfExists()
        Dim configFilePath As String

        configFilePath = Application.ExecutablePath & ""
        If File.Exists(configFilePath) Then
            Process.Start(Application.StartupPath & "")
            Return
        End If
        MsgBox("", MsgBoxStyle.Information, LanguageManager.GetCaption())
    End Sub

#End Region

End Class
End Namespace
