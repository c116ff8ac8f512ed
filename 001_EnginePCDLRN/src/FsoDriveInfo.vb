' Builds a text fingerprint of the PC: the machine name, then the volume serial numbers of drives
' C and D, read through the late-bound Scripting.FileSystemObject COM object. A drive gives its
' serial only when WinAPI.DriveType reports 3 and the drive is ready. Any other case, or any
' failure, gives -1 for that drive. A typical result is "NAME|12345|-1". A failure outside the
' per-drive handling returns Nothing.
Imports System.Management

Module FsoDriveInfo
    Public Function GetPCInformations() As String
        Dim MethodName As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim serial As Integer

            Dim fso As Object = Nothing
            Dim oDrv As Object = Nothing

            Dim SerialNumbers As String = Nothing

            fso = CreateObject("Scripting.FileSystemObject")

            ' There are two passes: pass 0 reads C:\ and pass 1 reads D:\. oDrv is reset on each
            ' pass so that a drive found for C is never read again for D.
            For i As Integer = 0 To 1
                oDrv = Nothing
                Dim WinAPI As New LORROTIX.WinAPI
                Select Case i
                    Case 0
                        Try
                            Dim DriveType As Integer = LORROTIX.WinAPI.DriveType("C:\")
                            If DriveType = 3 Then
                                oDrv = fso.GetDrive(fso.GetDriveName("C:\"))
                            Else
                                serial = -1
                            End If
                        Catch ex As Exception
                            serial = -1
                        End Try
                    Case 1
                        Try
                            Dim DriveType As Integer = LORROTIX.WinAPI.DriveType("D:\")
                            If DriveType = 3 Then
                                oDrv = fso.GetDrive(fso.GetDriveName("D:\"))
                            Else
                                serial = -1
                            End If
                        Catch ex As Exception
                            serial = -1
                        End Try
                End Select
                ' The serial depends only on whether oDrv was set above. A set, ready drive gives
                ' its SerialNumber; an unset or not-ready drive, or an exception, gives -1.
                Try
                    If oDrv IsNot Nothing Then
                        If oDrv.IsReady Then
                            serial = oDrv.SerialNumber
                        Else
                            serial = -1
                        End If
                    Else
                        serial = -1
                    End If
                Catch ex As Exception
                    serial = -1
                End Try
                ' Pass 0 starts the string and pass 1 appends to it after "|". The result
                ' therefore always holds exactly two drive fields, for example "12345|-1".
                Select Case i
                    Case 0
                        SerialNumbers = serial.ToString
                    Case 1
                        SerialNumbers &= "|" & serial
                End Select

            Next
            SerialNumbers = System.Environment.MachineName & "|" & SerialNumbers
            Return SerialNumbers
        Catch ex As Exception
            ' The error is logged only in debug mode. Callers receive Nothing, which the &
            ' operator in the license log turns into empty text.
            If mdlVariablen.MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(MethodName & ": Error reading PC informations")
            Return Nothing
        End Try
    End Function

 End Module
