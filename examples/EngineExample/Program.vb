' Example caller of part 001 (the engine library): what a measuring program does with it.
'   1. starts the host (here the stand-in stubs/PCDLRN) on the part program file given on the
'      command line, and opens that file in the host's Application;
'   2. makes the licence check a calling program makes, and prints its result;
'   3. attaches through the library, lists the probes and tips, and prints for every command what
'      DimensionCommand, CommentCommand and TraceFieldCommand give;
'   4. ends the host.
Module Program
    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: EngineExample <part-program-file>")
            Return 2
        End If
        Dim programFile As String = IO.Path.GetFullPath(args(0))
        ' The library's folder for its settings and log files; it must end with a separator.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "EngineExample") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)

        ' 1. The host's part: the host process, and the program opened in its Application.
        Dim hostProcess As Process = PCDLRN.Host.Start(programFile)
        Try
            Dim hostApp As Object = Interaction.CreateObject("PCDLRN.Application")
            hostApp.PartPrograms.Open(programFile)

            ' 2. The licence check, as a calling program makes it at its start.
            Dim appInfo As New License.MSGBoxComments_ApplicationInformations With {
                .FolderAlleUserSettings = folder,
                .ApplicationPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & IO.Path.DirectorySeparatorChar,
                .LicenseOrLicenseRequestFile = "EngineExample.lic",
                .CodeKeyForReadLicenseOrLicenseRequest = 100,
                .ApplicationMajorVersion = 1}
            Dim licence As New AppLicensing.Licensing(appInfo, False, False)
            Console.WriteLine("Licence valid: {0} {1}", licence.License.Valid, licence.License.ErrorText)

            ' 3. Attach through the library and read the program.
            Dim engine As New PCDMIS
            Dim app As PCDLRN.Application = engine.PCDMISIsRunning(folder, False, False)
            If app Is Nothing Then
                Console.WriteLine("No host found.")
                Return 1
            End If
            Console.WriteLine("Host {0}, program {1}", app.VersionString, programFile)
            For Each probe As PCDMIS.Probe In engine.ListOfProbes(folder)
                Console.WriteLine("Probe {0}", probe.ID)
                For Each tip As PCDMIS.TipParameters In probe.Tips
                    Console.WriteLine("  Tip {0} ({1}) diameter {2} / {3}, calibrated {4} {5}, offset {6} {7} {8}",
                                      tip.ID, tip.NickName, tip.Diam.Nominal, tip.Diam.Actual, tip.CalDate, tip.CalTime,
                                      tip.Offsets.X, tip.Offsets.Y, tip.Offsets.Z)
                Next
            Next
            Dim commands As PCDLRN.Commands = app.ActivePartProgram.Commands
            For index As Integer = 1 To commands.Count
                Dim cmd As PCDLRN.Command = commands.Item(index)
                Dim dimensions As List(Of ClassDimension) = engine.DimensionCommand(folder, cmd, index, "DIMENSIONS180464", "GEOTOL010321")
                If dimensions IsNot Nothing Then
                    For Each d As ClassDimension In dimensions
                        Console.WriteLine("Dimension {0} {1} axis {2}: nominal {3} measured {4} tol +{5}/{6} deviation {7}",
                                          d.ID, d.DimensionType, d.AxisLetter, d.Nominal, d.Measured, d.UTol, d.LTol, d.Deviation)
                    Next
                End If
                Dim comment As ClassComment = engine.CommentCommand(folder, cmd, index, "COMMENT180464")
                If comment.Zeilen IsNot Nothing Then Console.WriteLine("Comment ({0}): {1}", comment.Typ, String.Join(" / ", comment.Zeilen))
                Dim trace As ClassTracefield = engine.TraceFieldCommand(folder, cmd, index, "TRACEFIELD180464")
                If trace.Name IsNot Nothing Then Console.WriteLine("Trace field {0} = {1}", trace.Name, trace.Value)
            Next
            Return 0
        Finally
            ' 4. End the host.
            hostProcess.Kill()
            hostProcess.WaitForExit()
        End Try
    End Function
End Module
