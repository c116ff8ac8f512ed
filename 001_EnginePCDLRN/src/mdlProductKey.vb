Imports System.IO
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Security.Principal

''' <summary>
''' Helpers of the licence code: this PC's IDs, the registry marks of product keys, licence and
''' request files, the host's EID and the licence messages. Written from their callers. The hidden
''' parts of the licence format (the cipher of licence files, the making of product keys) are not
''' written here: no licence file is ever decoded, so none is ever accepted.
''' </summary>
Module mdlProductKey

    ''' <summary>The ID of this PC a product key stands for: main board serial and the application's
    ''' major version (the current one when MajorVersion is Nothing), in plain text; no key is made
    ''' from it here. Nothing when the board serial cannot be read.</summary>
    Public Function ProductKey(ByVal MajorVersion As String) As String
        Dim serial As String = GetMBoardSerial()
        If String.IsNullOrWhiteSpace(serial) Then Return Nothing
        If MajorVersion Is Nothing Then MajorVersion = CStr(MSGBoxComments_ApplicationInformations_LanguageStrings.ApplicationMajorVersion)
        Return $"{serial.Trim()}|{MajorVersion}"
    End Function

    ''' <summary>Shifts each letter and digit of Text forward (one way only; there is no reverse
    ''' here), giving the registry key name of a product key. Nothing stays Nothing.</summary>
    Public Function CryptCaesar(ByVal Text As String) As String
        If Text Is Nothing Then Return Nothing
        Dim chars As Char() = Text.ToCharArray()
        For i As Integer = 0 To chars.Length - 1
            Dim c As Char = chars(i)
            If c >= "A"c AndAlso c <= "Z"c Then chars(i) = ChrW(65 + (AscW(c) - 65 + 5) Mod 26)
            If c >= "a"c AndAlso c <= "z"c Then chars(i) = ChrW(97 + (AscW(c) - 97 + 5) Mod 26)
            If c >= "0"c AndAlso c <= "9"c Then chars(i) = ChrW(48 + (AscW(c) - 48 + 5) Mod 10)
        Next
        Return New String(chars)
    End Function

    Public Function StringReverse(ByVal Text As String) As String
        Return StrReverse(Text)
    End Function

    ''' <summary>Creates key KeyName under HKEY_CLASSES_ROOT; True when it exists afterwards.</summary>
    Public Function WriteRegKey(ByVal KeyName As String) As Boolean
        Try
            Using key = My.Computer.Registry.ClassesRoot.CreateSubKey(KeyName)
                Return key IsNot Nothing
            End Using
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>Deletes key KeyName and its subkeys under HKEY_CLASSES_ROOT; True when it is gone.</summary>
    Public Function DeleteRegKey(ByVal KeyName As String) As Boolean
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(KeyName, False)
            Return My.Computer.Registry.ClassesRoot.OpenSubKey(KeyName) Is Nothing
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>True when key KeyName exists under HKEY_CLASSES_ROOT and the licence's ID is this PC's product key.</summary>
    Public Function RegKeyExistsAndMatch(ByVal KeyName As String, ByVal LicID As String, ByVal ProdKey As String) As Boolean
        Try
            Return My.Computer.Registry.ClassesRoot.OpenSubKey(KeyName) IsNot Nothing AndAlso String.Equals(LicID, ProdKey)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>The text of licence file FileName. The file is read, but its cipher is not written
    ''' here, so nothing is decoded and Nothing is returned: no licence file is accepted.</summary>
    Public Function EncodeFile(ByVal FileName As String) As String
        Try
            File.ReadAllBytes(FileName)
            WriteLogFile($"{NameOf(EncodeFile)}: licence file not decoded <{FileName}>")
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>Writes Text as file FileName (a request or rehost file). Errors are logged, or
    ''' thrown to the caller when ThrowOnError.</summary>
    Public Sub DecodeFile(ByVal Text As String, ByVal FileName As String, Optional ByVal ThrowOnError As Boolean = False)
        Try
            File.WriteAllText(FileName, Text)
        Catch ex As Exception
            If ThrowOnError Then Throw
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
    End Sub

    ''' <summary>The main board's serial number (WMI); Nothing when it cannot be read.</summary>
    Public Function GetMBoardSerial() As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT SerialNumber FROM Win32_BaseBoard")
                For Each board In searcher.Get()
                    Return CStr(board("SerialNumber"))
                Next
            End Using
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{NameOf(GetMBoardSerial)}: Error reading main board serial - {ex.Message}")
        End Try
        Return Nothing
    End Function

    ''' <summary>The serial number of drive Drive ("C") as 8 hex digits; Nothing when it cannot be read.</summary>
    Public Function GetVolumeSerial(ByVal Drive As String) As String
        Try
            Return LORROTIX.WinAPI.GetVolumeSerialNumber($"{Drive}:\").ToString("X8")
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{NameOf(GetVolumeSerial)}: Error reading volume serial - {ex.Message}")
        End Try
        Return Nothing
    End Function

    ''' <summary>The MAC address of the first network adapter that is no loopback (and is up, when
    ''' OnlyActive); Nothing when there is none.</summary>
    Public Function GetMACAddress(ByVal OnlyActive As Boolean) As String
        Try
            Return NetworkInterface.GetAllNetworkInterfaces().
                Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso (Not OnlyActive OrElse n.OperationalStatus = OperationalStatus.Up)).
                Select(Function(n) n.GetPhysicalAddress().ToString()).FirstOrDefault(Function(a) a <> "")
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{NameOf(GetMACAddress)}: Error reading MAC address - {ex.Message}")
        End Try
        Return Nothing
    End Function

    ''' <summary>The EID of the running host's licence; Nothing when no host runs or it cannot be asked.</summary>
    Public Function PcdmisEID() As String
        Return DongleID(MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings)
    End Function

    ''' <summary>The handle of the running host's main window; 0 when there is none.</summary>
    Public Function WindowPcd() As Integer
        For Each p In Process.GetProcessesByName("PCDLRN")
            If p.MainWindowHandle <> IntPtr.Zero Then Return p.MainWindowHandle.ToInt32()
        Next
        Return 0
    End Function

    Public Sub PcdmisEidCantBeDetected()
        MessageBox.Show($"The EID of the measuring software's licence cannot be detected.{Environment.NewLine}Start it with the same user rights as this application.",
                        DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
    End Sub

    ''' <summary>Shows why the licence is not valid in the licence warning window and waits until it is closed.</summary>
    Public Sub InfoLicenseFalse(ByVal Msg As String, Optional ByVal Owner As IWin32Window = Nothing)
        Using frm As New FrmLicWarning
            frm.Text = DLLInfo
            frm.Lbl_Msg.Text = Msg
            frm.ShowDialog(Owner)
        End Using
    End Sub

    Public Function IsAdmin() As Boolean
        Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>In the light layout, gives the form and all its controls the light layout's colours
    ''' (as WindowTheme does).</summary>
    Public Sub SetLayoutOptionLightStyle(ByVal frm As Form, ByVal LayoutOptionLight As Boolean)
        If Not LayoutOptionLight Then Return
        For Each ctrl As Control In ListControls(frm).Prepend(frm)
            ctrl.BackColor = Color.FromArgb(240, 240, 240)
            ctrl.ForeColor = Color.Black
        Next
    End Sub

End Module
