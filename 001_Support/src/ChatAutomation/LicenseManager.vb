' Derives a machine fingerprint, stores a license record and checks it locally and against a
' remote service. SaveLicense hashes the program name, email and serial together with two entries
' from AppUtility.ToHashtable through ComputeLicenseCode, and serializes a Hashtable built from
' them to a file. LoadLicenseCode recomputes the code from the file's email and serial, and
' LoadStoredCode reads the saved value back; IsLicenseValid and CheckLicenseAndStart compare the
' two. On a match, ValidateLicenseOnline sends the email, serial and BuildMachineCode result to a
' URL built from AppResources. Shared fields cache the email and serial last read by
' LoadStoredLicense.
Imports Microsoft.Win32
Imports System.IO
Imports Utilities

Namespace ChatAutomation
Public Class LicenseManager

    ''' <summary>
    ''' Ansi marshals both strings as single-byte text, and sRegNumber is passed ByRef so the native
    ''' side can write into it.
    ''' </summary>
    Private Declare Ansi Function GetSerialNumber Lib "GoScripted.dll" Alias "GetSerialNumber" (ByVal DriveNo As Short, ByRef sRegNumber As String) As String
    Private Shared licenseTag As String = ""
    Private Shared email As String = ""
    Private Shared serial As String = ""
    Private Shared code As String = ""
    ''' <summary>
    ''' Evaluated once, when the class is first used. ClearStoredLicense and LoadStoredLicense use
    ''' this cached path, while SaveLicense and the Load functions rebuild the path on every call.
    ''' </summary>
    Private Shared licenseFilePath As String = AppUtility.GetClipboardText() & ""

    ''' <summary>
    ''' Starts from a fixed prefix and appends a value looked up in the Hashtable from
    ''' AppUtility.ToHashtable. It then upper-cases the text and strips or substitutes characters to
    ''' give the code. If the lookup throws, the prefix alone is kept; if anything else throws, the
    ''' result is empty.
    ''' </summary>
    Public Shared Function BuildMachineCode() As String
        Dim nid As String = ""
        Dim fid As String
        Dim fileName As String
        Dim cwyx As Collections.Hashtable
        Try
            fileName = ""
            nid = "Ùð`?" & fileName
            Try
                cwyx = AppUtility.ToHashtable()
                nid = CStr(nid & ("Ë" & cwyx("")))
            Catch ex As Exception
                nid = nid & ""
            End Try

        Catch ex As Exception
            nid = ""
        End Try
        ' UCase runs before the Replace calls, so their patterns are matched against upper-cased
        ' text.
        fid = UCase(nid)
        ' Start 1 and count -1 make each Replace act on every occurrence in the whole string,
        ' comparing characters by binary value.
        fid = Replace(fid, "·", "", 1, -1, CompareMethod.Binary)
        fid = Replace(fid, "½", "", 1, -1, CompareMethod.Binary)
        fid = Replace(fid, "¼", "", 1, -1, CompareMethod.Binary)
        fid = Replace(fid, "±", "Î", 1, -1, CompareMethod.Binary)
        fid = Replace(fid, "", "", 1, -1, CompareMethod.Binary)
        fid = Replace(fid, "", "", 1, -1, CompareMethod.Binary)
        Return fid
    End Function

    Public Shared Function GetMachineCode() As String
        Return BuildMachineCode()
    End Function

    ''' <summary>
    ''' Joins the physical addresses of all network interfaces, sorted so the result does not depend
    ''' on the order in which interfaces are enumerated. GetAllNetworkInterfaces sits outside the
    ''' Try, so a failure there reaches the caller.
    ''' </summary>
    Public Shared Function GetNetworkAddresses() As String
        Dim allNetworkInterfaces() As Net.NetworkInformation.NetworkInterface = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim arrStrMac As Generic.List(Of String) = New Generic.List(Of String)
        Dim ar() As String
        Try
            For Each nic As Net.NetworkInformation.NetworkInterface In allNetworkInterfaces
                Dim strMac As String = nic.GetPhysicalAddress().ToString()
                arrStrMac.Add(strMac)
            Next
        Catch ex As Exception
            ' A failure partway through discards the partial list, so the result becomes a single
            ' entry.
            arrStrMac = New Generic.List(Of String)
            arrStrMac.Add("")
        End Try
        ar = arrStrMac.ToArray()
        Array.Sort(ar)
        Return String.Join("í", ar)
    End Function

#Region "Key Code"

    ''' <summary>
    ''' Splits the text from AppUtility.GetClipboardText on a separator and treats the first piece
    ''' as the drive passed to GetVolumeSerial. Any exception leaves the fixed default value as the
    ''' result.
    ''' </summary>
    Public Shared Function GetAppDriveSerial() As String
        Dim puk As String = "Ôía?à"
        Dim injectedIdentify As String
        Dim crystalID() As String
        Try
            injectedIdentify = AppUtility.GetClipboardText()
            crystalID = Split(injectedIdentify, "Í", -1, CompareMethod.Binary)
            puk = GetVolumeSerial(crystalID(0))
        Catch ex As Exception
        End Try
        Return puk
    End Function

    ''' <summary>
    ''' Normalizes the drive argument, calls NativeWindowApi.yc, and returns the integer written
    ''' into result as text, or an empty string when the call returns 0. A one-character input gets
    ''' a two-character suffix, so length 1 becomes 3. A two-character input ending in the separator
    ''' gets one more character, and any other input passes unchanged.
    ''' </summary>
    Public Shared Function GetVolumeSerial(drive As String) As String
        Dim super_user_name As String = ""
        Dim result As Integer = 0
        Dim unique As String
        Dim cuid As String
        Dim nr As Integer
        Dim size_vi As Integer = 0
        Dim vi As String = Nothing
        Dim DrivType As Integer = 0
        Dim dlgt As Boolean = False
        Dim objCounmap As Boolean
        Dim supreme As Boolean
        nr = 0
        unique = drive
        objCounmap = Len(unique) = 1
        supreme = Len(unique) = 2 And Right(unique, 1) = "«"
        If objCounmap = True Then
            unique = unique & "«ã"
        ElseIf supreme = True Then
            unique = unique & "Í"
        End If
        cuid = unique
        ' super_user_name is empty and vi is Nothing, so both length arguments passed here are 0.
        dlgt = NativeWindowApi.yc(cuid, super_user_name, Len(super_user_name), result, size_vi, DrivType, vi, Len(vi)) = 0
        If dlgt = True Then
            Return ""
        Else
            Return result.ToString
        End If

    End Function


    ''' <summary>
    ''' Inputs are trimmed before hashing, so surrounding whitespace does not change the code.
    ''' LoadLicenseCode later recomputes the code with AppResources.ank as the program name, so a
    ''' saved license matches only when programName trims to that value.
    ''' </summary>
    Public Shared Sub SaveLicense(uniqueKey As String, programName As String, email As String, serialText As String)
        Dim prefix As String
        Dim hashCode As Collections.Hashtable
        email = Trim(email)
        serialText = Trim(serialText)
        programName = Trim(programName)
        prefix = CStr(ComputeLicenseCode(programName, email, serialText))
        hashCode = New Collections.Hashtable
        hashCode.Add("", email)
        hashCode("") = serialText
        hashCode("") = prefix
        FileHelper.SerializeToFile(hashCode, AppUtility.GetClipboardText() & "")
    End Sub

    ''' <summary>
    ''' Opens the chosen hive's subkey for writing, creates it if absent, and stores the value as a
    ''' string. Any exception yields False instead of propagating, including the one raised when a
    ''' hive outside the listed cases leaves ParentKey as Nothing.
    ''' </summary>
    Public Shared Function WriteRegistryValue(ParentKeyHive As RegistryHive, SubKeyName As String,
                              ValueName As String, Value As Object) As Boolean
        Dim ParentKey As RegistryKey = Nothing
        Dim SubKey As RegistryKey = Nothing
        Dim keyHive As RegistryHive

        Try

            keyHive = ParentKeyHive

            Select Case keyHive
                Case RegistryHive.ClassesRoot
                    ParentKey = Registry.ClassesRoot

                Case RegistryHive.CurrentConfig
                    ParentKey = Registry.CurrentConfig

                Case RegistryHive.CurrentUser
                    ParentKey = Registry.CurrentUser

                Case RegistryHive.DynData
                    ParentKey = Registry.DynData

                Case RegistryHive.LocalMachine
                    ParentKey = Registry.LocalMachine

                Case RegistryHive.PerformanceData
                    ParentKey = Registry.PerformanceData

                Case RegistryHive.Users
                    ParentKey = Registry.Users
            End Select

            ' Passing True requests write access. The call returns Nothing when the subkey does
            ' not exist, which the next check handles.
            SubKey = ParentKey.OpenSubKey(SubKeyName, True)


            If SubKey Is Nothing Then
                SubKey = ParentKey.CreateSubKey(SubKeyName)
            End If

            ' CStr converts the value first, so the registry always receives a string value.
            SubKey.SetValue(ValueName, CStr(Value))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Concatenates two ToHashtable entries with the program name, email and serial, then returns
    ''' the MD5 hex from CryptoHelper in upper case. Only the hash output is upper-cased, so any
    ''' difference in the inputs' case or whitespace changes the code.
    ''' </summary>
    Private Shared Function ComputeLicenseCode(programName As String, email As String, serialText As String)
        Dim cwyx As Collections.Hashtable
        Dim crystalID As String
        cwyx = AppUtility.ToHashtable()
        crystalID = cwyx("Þì") & cwyx("") & programName & email & serialText
        crystalID = UCase(CryptoHelper.ComputeMd5Hex(crystalID))
        Return crystalID
    End Function

    ''' <summary>
    ''' Pairs with LoadStoredCode: this recomputes the expected code from the email and serial read
    ''' back from the license file.
    ''' </summary>
    Public Shared Function LoadLicenseCode(uniqueKey As String) As String
        Dim cwyx As Collections.Hashtable
        Dim serialText As String
        Dim email As String
        cwyx = FileHelper.DeserializeFromFile(AppUtility.GetClipboardText() & "")
        email = cwyx("")
        serialText = CStr(cwyx(""))
        Return ComputeLicenseCode(Support.AppResources.ank, email, serialText)
    End Function

    ''' <summary>
    ''' Read registry. The ErrInfo parameter is optional. If an error occurs it will return it.
    ''' The result value will be a blank string if an error happens.
    ''' </summary>
    Public Shared Function ReadRegistryValue(Hive As RegistryHive, Key As String, ValueName As String, Optional ByRef ErrInfo As String = "") As String
        Dim uniqueKeyHive As RegistryKey = Nothing
        Dim myKey As RegistryKey = Nothing
        Dim strResult As String = ""
        Select Case Hive
            Case RegistryHive.ClassesRoot
                uniqueKeyHive = Registry.ClassesRoot

            Case RegistryHive.CurrentConfig
                uniqueKeyHive = Registry.CurrentConfig

            Case RegistryHive.CurrentUser
                uniqueKeyHive = Registry.CurrentUser

            Case RegistryHive.DynData
                uniqueKeyHive = Registry.DynData

            Case RegistryHive.LocalMachine
                uniqueKeyHive = Registry.LocalMachine

            Case RegistryHive.PerformanceData
                uniqueKeyHive = Registry.PerformanceData

            Case RegistryHive.Users
                uniqueKeyHive = Registry.Users
        End Select
        Try
            myKey = uniqueKeyHive.OpenSubKey(Key)
            If Not myKey Is Nothing Then
                ' A missing value gives Nothing, which CStr turns into an empty string.
                strResult = CStr(myKey.GetValue(ValueName))
            End If
        Catch ex As Exception
            ErrInfo = ex.Message
        Finally
            If ErrInfo = "" And strResult = "" Then ErrInfo = ""
        End Try
        Return strResult
    End Function

#End Region

    ''' <summary>
    ''' Returns an entry of the deserialized license Hashtable; IsLicenseValid and
    ''' CheckLicenseAndStart compare it against the LoadLicenseCode result.
    ''' </summary>
    Public Shared Function LoadStoredCode() As String
        Dim cwyx As Collections.Hashtable
        Dim idPro As String

        cwyx = FileHelper.DeserializeFromFile(AppUtility.GetClipboardText() & "")
        idPro = cwyx("")
        Return idPro
    End Function

    ''' <summary>
    ''' Exceptions from either load propagate to the caller rather than producing False.
    ''' </summary>
    Public Shared Function IsLicenseValid(uniqueKey As String) As Boolean
        Dim specialKey As String = LoadLicenseCode(uniqueKey)
        Dim vertex As String = LoadStoredCode()
        Dim kes As Boolean = ( _
                            specialKey = vertex)
        If kes = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reloads the shared fields from the license file before copying them out. If the file is
    ''' absent, the values from an earlier load, or the fields' initial values, are returned.
    ''' </summary>
    Public Shared Sub GetLicenseDetails(uniqueKey As String, ByRef email As String, ByRef serial As String, ByRef uniqueCompSerialNumber As String)
        LoadStoredLicense()
        email = LicenseManager.email
        serial = LicenseManager.serial
        uniqueCompSerialNumber = BuildMachineCode()
    End Sub

    ''' <summary>
    ''' Three writes to LocalMachine under a subkey built from the trimmed program name.
    ''' WriteRegistryValue returns False instead of throwing, so registry errors never escape this
    ''' Sub.
    ''' </summary>
    Public Shared Sub RemoveRegistryEntries(programName As String)
        Dim result As Boolean
        programName = Trim(programName)
        result = WriteRegistryValue(RegistryHive.LocalMachine, "" & programName & "Í", "", "")
        result = WriteRegistryValue(RegistryHive.LocalMachine, "" & programName & "Í", "", "")
        result = WriteRegistryValue(RegistryHive.LocalMachine, "" & programName & "Í", "", "")
    End Sub

    ''' <summary>
    ''' Uses the path cached at class initialization and does nothing if the file is absent.
    ''' </summary>
    Public Shared Sub ClearStoredLicense()
        Dim Challenge As Boolean = File.Exists(licenseFilePath)
        If Challenge = True Then
            File.Delete(licenseFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Fills the shared email, serial and code fields. When the file is absent, the fields keep
    ''' whatever they held before.
    ''' </summary>
    Private Shared Sub LoadStoredLicense()
        Dim cwyx As Collections.Hashtable
        Dim secretKey As Boolean = File.Exists(licenseFilePath)
        If secretKey = True Then
            cwyx = FileHelper.DeserializeFromFile(licenseFilePath)
            email = cwyx("")
            serial = CStr(cwyx(""))
            code = ComputeLicenseCode(Support.AppResources.ank, email, serial)
        End If
    End Sub

    Public Shared Sub GetStoredCredentials(ByRef email As String, ByRef serial As String)
        LoadStoredLicense()
        email = LicenseManager.email
        serial = LicenseManager.serial
    End Sub

    Public Shared Sub CheckLicenseAndStart(frmMain As Windows.Forms.Form)
        Dim key1 As String = ""
        Dim key2 As String = ""
        ' Exceptions while loading are swallowed, so the comparison below still runs with whatever
        ' values were assigned.
        Try
            key1 = LoadLicenseCode(Support.AppResources.ano)
            key2 = LoadStoredCode()
        Catch ex As Exception
        End Try
        If key1 = key2 Then

            ValidateLicenseOnline(frmMain)

        Else
            AppUtility.ShowInfoPopup(frmMain)
        End If
    End Sub

    ''' <summary>
    ''' Builds a request URL from AppResources, the program name, email, serial and machine code,
    ''' then downloads it with a timeout argument of 60. If the reply lacks the expected marker, it
    ''' retries once with a prefixed URL. No marker after the retry shows the popup and returns
    ''' False.
    ''' </summary>
    Public Shared Function ValidateLicenseOnline(frmMain As Windows.Forms.Form) As Boolean
        Dim str As String
        Dim parseStr() As String
        Dim [connection] As String
        Dim userEmail As String = ""
        Dim userSerial As String = ""
        Dim machineCode As String = ""
        ' GetLicenseDetails rereads the license file, so the URL carries the currently saved email
        ' and serial.
        GetLicenseDetails(Support.AppResources.ano, userEmail, userSerial, machineCode)
        [connection] = Support.AppResources.anq & "" & Support.AppResources.ank & "" & userEmail & "" & userSerial & "" & machineCode

        str = AppUtility.DownloadPage([connection], 60, "")
        If str.Contains("íáO") = False Then str = AppUtility.DownloadPage("" & [connection], 60, "")
        If str.Contains("íáO") = False Then
            AppUtility.ShowInfoPopup(frmMain)
            Return False
        End If
        parseStr = AppUtility.SplitByDelimiter(str)
        ' The second field is converted to Boolean for the comparison, so a field such as "False"
        ' or "0" counts as rejected.
        If parseStr(1) = False Then
            RemoveRegistryEntries(Support.AppResources.ank)
            AppUtility.ShowInfoPopup(frmMain)
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
