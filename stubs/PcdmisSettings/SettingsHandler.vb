' Stand-in for the measuring host's settings reader (namespace PcdmisSettings), as PCDSettings.vb
' calls it. It reads the settings of one host version from the registry:
'   Everyone    -> HKEY_LOCAL_MACHINE\SOFTWARE\PCDLRN\<version name>\<section>, value <entry>
'   CurrentUser -> HKEY_CURRENT_USER\Software\PCDLRN\<version name>\<section>, value <entry>
Imports Microsoft.Win32

Public Enum PcdmisSettingsLevel
    Everyone
    CurrentUser
End Enum

Public Class SettingsHandler
    Private ReadOnly VersionName As String

    Public Sub New(versionName As String)
        Me.VersionName = versionName
    End Sub

    ''' <summary>
    ''' Reads one entry of this version's settings. True and the value when the entry exists;
    ''' False and value unchanged when it (or the version name) is missing.
    ''' </summary>
    Public Function GetValue(level As PcdmisSettingsLevel, section As String, entry As String, ByRef value As String) As Boolean
        If String.IsNullOrEmpty(VersionName) Then Return False
        Dim root As RegistryKey = If(level = PcdmisSettingsLevel.Everyone, Registry.LocalMachine, Registry.CurrentUser)
        Using key As RegistryKey = root.OpenSubKey("Software\PCDLRN\" & VersionName & "\" & section)
            If key Is Nothing Then Return False
            Dim found As Object = key.GetValue(entry)
            If found Is Nothing Then Return False
            value = found.ToString
            Return True
        End Using
    End Function
End Class
