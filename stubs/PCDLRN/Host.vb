' Stand-in for the measuring host program itself: `mono PCDLRN.exe <program-file>` runs as a
' process named PCDLRN, opens the part program file (ProgramFile.vb format) and waits until it is
' ended. While it runs, GetObject (HostObject.vb) attaches callers to their host Application.
Module Host
    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: PCDLRN <program-file>")
            Return 2
        End If
        Dim app As New Application
        Dim part As PartProgram = app.PartPrograms.Open(args(0))
        Console.WriteLine("PCDLRN host stand-in: {0} opened, {1} commands, {2} probes", args(0), part.Commands.Count, part.Probes.Count)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function
End Module
