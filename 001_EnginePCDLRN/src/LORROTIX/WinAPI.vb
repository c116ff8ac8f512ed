Imports System.Runtime.InteropServices
Imports System.Text

Namespace LORROTIX
    ''' <summary>
    ''' Windows calls of the licence code: type and serial number of a drive, and whether a process
    ''' runs with the same rights as this one.
    ''' </summary>
    Public Class WinAPI

        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function GetVolumeInformation(lpRootPathName As String, lpVolumeNameBuffer As StringBuilder, nVolumeNameSize As Integer,
                                                     ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer,
                                                     ByRef lpFileSystemFlags As Integer, lpFileSystemNameBuffer As StringBuilder, nFileSystemNameSize As Integer) As Boolean
        End Function

        Public Sub New()
        End Sub

        ''' <summary>The type of the drive at Root ("C:\"), as in IO.DriveType: 3 is a fixed disk.</summary>
        Public Shared Function DriveType(ByVal Root As String) As Integer
            Return New IO.DriveInfo(Root).DriveType
        End Function

        ''' <summary>The serial number of the volume at Root ("C:\"); throws when it cannot be read.</summary>
        Public Shared Function GetVolumeSerialNumber(ByVal Root As String) As Integer
            Dim serial As Integer
            If Not GetVolumeInformation(Root, Nothing, 0, serial, 0, 0, Nothing, 0) Then Throw New ComponentModel.Win32Exception()
            Return serial
        End Function

        ''' <summary>True when a process named ProcessName runs and this process may open it with full
        ''' access, which it may not when the other runs with higher rights. With ShowMessage the user
        ''' is told when the rights differ.</summary>
        Public Shared Function EqualPrivileg(ByVal ProcessName As String, Optional ByVal ShowMessage As Boolean = False) As Boolean
            Dim processes As Process() = Process.GetProcessesByName(ProcessName)
            If processes.Length = 0 Then Return False
            Try
                Return processes(0).Handle <> IntPtr.Zero
            Catch ex As ComponentModel.Win32Exception
                If ShowMessage Then MessageBox.Show($"<{ProcessName}> runs with other user rights than this application.", DLLInfo,
                                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return False
        End Function

    End Class
End Namespace
