' Stand-in for the measuring host program itself: `mono PCDLRN.exe [<program-file>]` runs as a
' process named PCDLRN, opens the part program file (ProgramFile.vb format) when one is given and
' waits until it is ended. While it runs, GetObject (HostObject.vb) attaches callers to their host Application.
' Mono names a process after the runtime binary it runs on (and a parent keeps the name it started),
' so on Linux the host runs on a copy of the runtime named PCDLRN beside PCDLRN.exe: Main goes on
' through it (same process id), and Start launches it that way as a child process.
Imports System.Runtime.InteropServices

Public NotInheritable Class Host
    <DllImport("libc", SetLastError:=True)>
    Private Shared Function execv(path As String, argv As String()) As Integer
    End Function

    Public Shared Function Main(args As String()) As Integer
        If IO.File.Exists("/proc/self/cmdline") AndAlso IO.Path.GetFileName(IO.File.ReadAllText("/proc/self/cmdline").Split(ChrW(0))(0)) <> "PCDLRN" Then
            execv(RuntimeCopy(), {RuntimeCopy(), ExePath()}.Concat(args.Take(1)).Concat({Nothing}).ToArray())
        End If
        If args.Length = 0 Then
            Console.WriteLine("PCDLRN host stand-in: no program open")
        Else
            Dim app As New Application
            Dim part As PartProgram = app.PartPrograms.Open(args(0))
            Console.WriteLine("PCDLRN host stand-in: {0} opened, {1} commands, {2} probes", args(0), part.Commands.Count, part.Probes.Count)
        End If
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>
    ''' Starts the host stand-in on a program file (with none: no program open) as a child process
    ''' named PCDLRN and returns it once the host has opened the file; throws when the host ends instead.
    ''' </summary>
    Public Shared Function Start(Optional programFile As String = Nothing) As Process
        Dim arguments As String = If(programFile Is Nothing, "", " """ & programFile & """")
        Dim info As ProcessStartInfo
        If IO.File.Exists("/proc/self/exe") Then
            info = New ProcessStartInfo(RuntimeCopy(), """" & ExePath() & """" & arguments)
        Else
            info = New ProcessStartInfo(ExePath(), arguments)
        End If
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim hostProcess As Process = Process.Start(info)
        If hostProcess.StandardOutput.ReadLine() Is Nothing Then
            hostProcess.WaitForExit()
            Throw New InvalidOperationException("The host stand-in ended with exit code " & hostProcess.ExitCode & " on " & programFile)
        End If
        Return hostProcess
    End Function

    Private Shared Function ExePath() As String
        Return Reflection.Assembly.GetExecutingAssembly().Location
    End Function

    ''' <summary>The runtime this process runs on, copied once beside PCDLRN.exe under the name PCDLRN.</summary>
    Private Shared Function RuntimeCopy() As String
        Dim copy As String = IO.Path.Combine(IO.Path.GetDirectoryName(ExePath()), "PCDLRN")
        If Not IO.File.Exists(copy) Then
            Try
                IO.File.Copy("/proc/self/exe", copy)
            Catch ex As IO.IOException
                ' Another process made the copy at the same time.
            End Try
        End If
        Return copy
    End Function
End Class
