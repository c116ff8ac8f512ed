' Finds a name for the host application, trying three sources from most to least specific and
' falling back to a fixed text.
Option Strict On
Option Explicit On

Imports Engine_PCDLRN.LORROTIX
Imports System.Diagnostics

Module MdlSystemInfo  '>>> GetPCInformations(), GetHostApplicationName()

#If False Then ' Left out of the build: FsoDriveInfo.GetPCInformations is the one its callers use.
    Public Function GetPCInformations() As String

        Dim PCInformations As String
        Dim StackTraceFunction As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try

            Dim VolumeC_SerialNumber As Integer = WinAPI.GetVolumeSerialNumber("C:\")
            Dim VolumeD_SerialNumber As Integer = WinAPI.GetVolumeSerialNumber("D:\")

            ' For example, a machine named WS01 with serials 123 and 456 gives "WS01|123|456".
            PCInformations = String.Format("{0}|{1}|{2}", Environment.MachineName, VolumeC_SerialNumber, VolumeD_SerialNumber)

        Catch ex As Exception

            Try

                If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then
                    WriteLogFile($"{StackTraceFunction}: Error reading PC informations - {ex.Message}")
                End If

            Catch 'could not write into logfile, but don't trigger an exception
            End Try

            PCInformations = Nothing
        End Try

        Return PCInformations

    End Function '<<< GetPCInformations()
#End If

    '>>> GetHostApplicationName()
    Public Function GetHostApplicationName() As String

        ' GetEntryAssembly returns Nothing when unmanaged code started the process, so the process
        ' name is tried next.
        Try
            Dim asm = Reflection.Assembly.GetEntryAssembly
            If asm IsNot Nothing Then Return asm.GetName.Name
        Catch : End Try

        ' Each attempt has its own empty Catch, so a failure simply moves on to the next source.
        Try
            Dim HostName = Diagnostics.Process.GetCurrentProcess.ProcessName
            If Not String.IsNullOrEmpty(HostName) Then Return HostName
        Catch : End Try

        Try
            Dim asm = Reflection.Assembly.GetExecutingAssembly
            If asm IsNot Nothing Then Return asm.GetName.Name
        Catch : End Try

        ' Returned only when all three sources fail or give nothing usable.
        Return "UnknownHost"

    End Function

End Module '<<< GetPCInformations(), GetHostApplicationName()
