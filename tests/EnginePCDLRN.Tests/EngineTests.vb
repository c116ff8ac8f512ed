Imports System.Diagnostics
Imports System.Linq
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' A stand-in host for one test: a running process named PCDLRN and, in this process, its
''' Application with the given commands and probes open as its part program.
''' </summary>
Friend Class TestHost
    Implements IDisposable
    ''' <summary>
    ''' This is the Application created in this process. Tests that attach through PCDMIS expect to
    ''' get this very object back (Assert.Same).
    ''' </summary>
    Public ReadOnly App As PCDLRN.Application
    ''' <summary>
    ''' The folder name is unique for each host, and the path ends in a separator. File and folder
    ''' names such as "prog.xml" and "probes" are therefore appended with &amp; alone.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    ''' <summary>
    ''' This list holds every PCDLRN process this host started. Dispose kills all of them.
    ''' </summary>
    Private ReadOnly Procs As New List(Of Process)

    ''' <summary>
    ''' The process starts before the Application opens the program. With withProcess False, no
    ''' process named PCDLRN exists, so attaching through GetObject finds no running host.
    ''' </summary>
    Public Sub New(program As String, Optional withProcess As Boolean = True)
        Directory.CreateDirectory(Folder)
        ' The fixed Host element (version name "2019 R1", major 14, minor 1) is what the version,
        ' major-number and registry tests expect. Only the commands and probes vary per test.
        File.WriteAllText(Folder & "prog.xml", $"<PartProgram><Host VersionString=""2019 R1"" MajorVersion=""14"" MinorVersion=""1"" />{program}</PartProgram>")
        If withProcess Then StartProcess()
        App = New PCDLRN.Application
        ' Opening the program gives the Application its ActivePartProgram. Cmd and the tests read
        ' commands from that program.
        App.PartPrograms.Open(Folder & "prog.xml")
    End Sub

    ''' <summary>
    ''' Each call adds one more process named PCDLRN. ToolMayNotStartTwice calls it a second time to
    ''' get two such processes.
    ''' </summary>
    Public Sub StartProcess()
        Procs.Add(PCDLRN.Host.Start(Folder & "prog.xml"))
    End Sub

    ''' <summary>
    ''' This looks a command up by its ID in the open program, such as "CIR1" or "DIST1".
    ''' </summary>
    Public Function Cmd(id As String) As PCDLRN.Command
        Return App.ActivePartProgram.Commands.Item(id)
    End Function

    ''' <summary>
    ''' Waiting for each killed process to exit means the next test's process lookup by name finds
    ''' none of them. The folder is then deleted recursively, including any "probes" subfolder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Procs
            p.Kill() : p.WaitForExit()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>Registry keys of one registered host version "2019 R1" (14.1), removed again at the end.</summary>
Friend Class TestRegistry
    Implements IDisposable

    ''' <summary>
    ''' probeDir becomes the host's LoadProbeUserSearchDirectory setting, where the timer test looks
    ''' for .PRB and .Results files. By default it is empty.
    ''' </summary>
    Public Sub New(Optional probeDir As String = "")
        ' The unversioned ProgId and the 14.1 ProgId share the CLSID {E1}. The CLSID check passes
        ' on this match and fails once the unversioned key is changed to {E2}.
        Registry.ClassesRoot.CreateSubKey("PCDLRN.Application\CLSID").SetValue("", "{E1}")
        Registry.ClassesRoot.CreateSubKey("PCDLRN.Application.14.1\CLSID").SetValue("", "{E1}")
        ' The server path carries a "/Automation" argument. The language test expects
        ' "/opt/host/Language.dat", a file beside the executable.
        Registry.ClassesRoot.CreateSubKey("CLSID\{E1}\LocalServer32").SetValue("", "/opt/host/PCDLRN.exe /Automation")
        ' The key name "2019 R1" equals the program's VersionString. The CURRENT_USER settings
        ' reads in RegisteredVersionsAndHostSettingsFromTheRegistry find Language = "DE" under it.
        With Registry.CurrentUser.CreateSubKey("Software\PCDLRN\2019 R1\Option")
            .SetValue("LoadProbeUserSearchDirectory", probeDir)
            .SetValue("Language", "DE")
        End With
    End Sub

    ''' <summary>
    ''' With False, DeleteSubKeyTree does not throw when a key is already gone. Removing all of
    ''' Software\PCDLRN lets the last-used version read "" afterwards.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each k As String In {"PCDLRN.Application", "PCDLRN.Application.14.1", "CLSID\{E1}"}
            Registry.ClassesRoot.DeleteSubKeyTree(k, False)
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\PCDLRN", False)
    End Sub
End Class

''' <summary>The engine (PCDMIS, PCDSettings) on the host stand-in.</summary>
<Collection("Host")>
Public Class EngineTests

    ''' <summary>
    ''' CIR1 has a nominal (CALC) point 1,2,3, an actual point with X 1.1 and a nominal vector with
    ''' K = 1. Other commands refer to it by this ID.
    ''' </summary>
    Private Const Feature As String = "<Command Type=""MOVE"" ID=""CIR1"">" &
        "<Point Type=""FPOINT_TARGETPLANE"" DataSet=""FDATA_DATASET_CALC"" X=""1"" Y=""2"" Z=""3"" />" &
        "<Point Type=""FPOINT_TARGETPLANE"" DataSet=""FDATA_DATASET_ACTUAL"" X=""1.1"" Y=""2"" Z=""3"" />" &
        "<Vector Type=""FVECTOR_TARGETPLANE"" DataSet=""FDATA_DATASET_CALC"" Z=""1"" /></Command>"
    ''' <summary>
    ''' DIST1 has axis M, nominal 25, measured 25.1, plus tolerance 0.2 and minus tolerance 0.1. The
    ''' minus tolerance is written positive here; tests expect LTol as -0.1.
    ''' </summary>
    Private Const Distance As String = "<Command Type=""DIMENSION_2D_DISTANCE"" ID=""DIST1"" IsDimension=""true"">" &
        "<Field Type=""AXIS"" Value=""M"" /><Field Type=""NOMINAL"" Value=""25"" /><Field Type=""DIM_MEASURED"" Value=""25.1"" />" &
        "<Field Type=""F_PLUS_TOL"" Value=""0.2"" /><Field Type=""F_MINUS_TOL"" Value=""0.1"" /></Command>"

    <Fact>
    Public Sub AttachesToTheRunningHostAndNamesItsProgId()
        Using h As New TestHost("")
            ' The arguments are the folder, no start and no visible window. A running PCDLRN
            ' process makes GetObject return this process's current Application, which is the one
            ' TestHost created.
            Assert.Same(h.App, New PCDMIS().PCDMISIsRunning(h.Folder, False, False))
        End Using
        ' The ProgId suffix comes from the version name alone, so no registry keys are needed:
        ' "2019 R1" gives ".14.1" and "2021.1" gives ".16.1".
        Assert.Equal(".14.1", New PCDMIS().PCDLRNApplicationExtentionForRegistrie("", "2019 R1"))
        Assert.Equal(".16.1", New PCDMIS().PCDLRNApplicationExtentionForRegistrie("", "2021.1"))
    End Sub

    <Fact>
    Public Sub StartsTheHostOfARegisteredVersionAndEndsItOnQuit()
        Dim folder As String = Path.GetTempPath()
        Dim p As New PCDMIS
        ' No PCDLRN.Application.15.2 key exists yet, so CreateObject falls back to
        ' Interaction.CreateObject. That call fails, and PCDMISIsRunning gives Nothing.
        Assert.Null(p.PCDMISIsRunning(folder, True, False, "2020 R2"))  ' version not registered
        ' An empty key is enough, because CreateObject checks only that a key with the ProgId's
        ' name exists.
        Registry.ClassesRoot.CreateSubKey("PCDLRN.Application.15.2").Dispose()
        Registry.ClassesRoot.CreateSubKey("PCDLRN.Application").Dispose()
        Try
            Dim app As PCDLRN.Application = p.PCDMISIsRunning(folder, True, False, "2020 R2")
            Assert.NotNull(app)
            Assert.NotEmpty(Process.GetProcessesByName("PCDLRN"))
            ' A later attach without starting finds the process that CreateObject started and
            ' returns the same Application.
            Assert.Same(app, p.PCDMISIsRunning(folder, False, False))
            ' Releasing with quit calls the Application's Quit, which ends the started host
            ' process. The next assertion checks that no PCDLRN process is left.
            Assert.True(p.ReleasePCDMISObjects(folder, True, New PCDMIS.PCD_))
            Assert.Empty(Process.GetProcessesByName("PCDLRN"))
            Assert.Null(p.PCDMISIsRunning(folder, False, False))
            Assert.NotNull(p.PCDMISIsRunning(folder, True, False))  ' without a version: the unversioned class
            Assert.True(p.ReleasePCDMISObjects(folder, True, New PCDMIS.PCD_))
        Finally
            ' The keys are removed even when an assertion fails. With False, a key that is already
            ' gone does not throw.
            Registry.ClassesRoot.DeleteSubKeyTree("PCDLRN.Application.15.2", False)
            Registry.ClassesRoot.DeleteSubKeyTree("PCDLRN.Application", False)
        End Try
    End Sub

    <Fact>
    Public Sub VersionLanguageFileLicenceIdAndClsid()
        Using h As New TestHost(""), r As New TestRegistry
            Dim p As New PCDMIS
            ' The version name and major number come from the Host element of the running host's
            ' program.
            Assert.Equal("2019 R1", p.GetPCDVersion(h.Folder))
            Assert.Equal("14", p.GetPCDProcess(h.Folder, "Major"))
            Assert.Equal("/opt/host/Language.dat", p.GetLanguageInfoFile(h.Folder))
            Assert.Null(p.GetDongleID(h.Folder))  ' the stand-in holds no licence
            ' The CLSID of the running version's ProgId (PCDLRN.Application.14.1) is compared with
            ' that of the unversioned ProgId; both are {E1} at this point.
            Assert.True(p.IsTheRunningPcdmisVersionMatchToTheCLSIDKey(h.Folder))
            Registry.ClassesRoot.CreateSubKey("PCDLRN.Application\CLSID").SetValue("", "{E2}")
            Assert.False(p.IsTheRunningPcdmisVersionMatchToTheCLSIDKey(h.Folder))
        End Using
    End Sub

    <Fact>
    Public Sub ListsProbesAndTips()
        ' PRB1 has a fully described tip and a tip with only an ID. EMPTY has no Tip elements.
        Using h As New TestHost("<Probe Name=""PRB1""><Tip ID=""T1A0B0"" Date=""12/01/2025"" Diam=""2"" MeasDiam=""1.996"" PrbRdv=""0.002"" Z=""-50"" /><Tip ID=""T1A90B0"" /></Probe><Probe Name=""EMPTY"" />")
            Dim probes As List(Of PCDMIS.Probe) = New PCDMIS().ListOfProbes(h.Folder)
            Assert.Equal("PRB1", probes.Single().ID)  ' a probe without tips is left out
            Assert.Equal({"T1A0B0", "T1A90B0"}, probes(0).Tips.Select(Function(t) t.ID))
            ' Diam.Actual comes from the Diam attribute 2 and is compared to 6 decimal places.
            Assert.Equal(2.0, probes(0).Tips(0).Diam.Actual, 6)
            ' The offset comes from the tip's XYZ, here Z = -50.
            Assert.Equal(-50.0, probes(0).Tips(0).Offsets.Z)
            ' "12/01/2025" is parsed into a date and formatted again. The expected text assumes a
            ' month-first culture with 12-hour time.
            Assert.Equal({"12/1/2025 12:00:00 AM", "Unknown"}, probes(0).Tips.Select(Function(t) t.CalDate))  ' a tip without a date
        End Using
    End Sub

    <Fact>
    Public Sub FeatureNominalAndActualPointAndVector()
        Using h As New TestHost(Feature)
            Dim v As PCDMIS.FeatureValues = New PCDMIS().GetFeatureValues(h.Folder, h.Cmd("CIR1"))
            ' TX, TY and TZ come from the CALC point (1, 2, 3). X comes from the ACTUAL point
            ' (1.1), and TK from the CALC vector's Z (1).
            Assert.Equal({1.0, 2.0, 3.0, 1.1, 1.0}, {v.TX, v.TY, v.TZ, v.X, v.TK})
        End Using
    End Sub

    <Fact>
    Public Sub TraceFieldAndCommentOnlyWithTheirAccessCodes()
        Using h As New TestHost("<Command Type=""MOVE"" ID=""TF1""><TraceField Name=""Operator"" Value=""Max"" /></Command>" &
                                "<Command Type=""MOVE"" ID=""C1""><Comment Type=""PCD_COMMENT_REPORT""><Line>a</Line><Line>b</Line><Line /><Line>c</Line></Comment></Command>")
            Dim p As New PCDMIS
            Dim tf As ClassTracefield = p.TraceFieldCommand(h.Folder, h.Cmd("TF1"), -1, "TRACEFIELD180464")
            Assert.Equal({"Operator", "Max"}, {tf.Name, tf.Value})
            Dim c As ClassComment = p.CommentCommand(h.Folder, h.Cmd("C1"), -1, "COMMENT180464")
            Assert.Equal({"a", "b"}, c.Zeilen)  ' an empty line ends the comment
            ' The comment type PCD_COMMENT_REPORT is given as "Report".
            Assert.Equal("Report", c.Typ)
            Assert.Null(p.TraceFieldCommand(h.Folder, h.Cmd("TF1")).Name)
            ' The wrong access code "COMMENT" gives a comment without lines rather than Nothing.
            Assert.Null(p.CommentCommand(h.Folder, h.Cmd("C1"), -1, "COMMENT").Zeilen)
        End Using
    End Sub

    <Fact>
    Public Sub DimensionsOfLocationLegacyAndGeometricToleranceCommands()
        Using h As New TestHost(Feature &
            "<Command Type=""DIMENSION_START_LOCATION"" ID=""LOC1"" IsDimension=""true""><Field Type=""REF_ID"" Index=""1"" Value=""CIR1"" /><Field Type=""UNIT_TYPE"" Toggle=""2"" /><Field Type=""OUTPUT_TYPE"" Toggle=""3"" /></Command>" &
            "<Command Type=""1002"" ID=""LOC1"" IsDimension=""true"" IsLocationAxis=""true""><Field Type=""AXIS"" Value=""X"" /><Field Type=""NOMINAL"" Value=""10"" /><Field Type=""DIM_MEASURED"" Value=""10.02"" /><Field Type=""F_MINUS_TOL"" Value=""0.05"" /></Command>" &
            Distance &
            "<Command Type=""GEO_TOLERANCE"" ID=""GEO1"" IsDimension=""true""><Field Type=""SEGMENT_TYPE"" Index=""1"" Toggle=""2"" /><Field Type=""GDT_SYMBOL"" Index=""1"" Toggle=""2"" />" &
            "<Field Type=""REF_ID"" Index=""1"" Ex=""SEG=1"" Value=""CIR1"" /><Field Type=""DATUM_ID"" Index=""1"" Ex=""SEG=1"" Value=""A"" />" &
            "<Field Type=""NOMINAL"" Index=""1"" Ex=""SEG=1"" Value=""0"" /><Field Type=""DIM_MEASURED"" Index=""1"" Ex=""SEG=1"" Value=""0.03"" /><Field Type=""UPPER_TOLERANCE"" Index=""1"" Ex=""SEG=1"" Value=""0.1"" /><Field Type=""LINE1_CALLOUT"" Index=""1"" Value=""POS 0.1 A"" /></Command>" &
            "<Command Type=""GEO_TOLERANCE"" ID=""GEO2"" IsDimension=""true""><Field Type=""SEGMENT_TYPE"" Index=""1"" Toggle=""7"" /><Field Type=""REF_ID"" Index=""1"" Ex=""SEG=1"" Value=""CIR1"" /><Field Type=""REF_ID"" Index=""2"" Ex=""SEG=1"" Value=""CIR1"" />" &
            "<Field Type=""REPORT_LABEL_AXIS"" Index=""1"" Ex=""SEG=1"" Value=""X&#10;TP"" /><Field Type=""REPORT_LABEL_AXIS"" Index=""2"" Ex=""SEG=1"" Value=""TP"" /></Command>" &
            "<Command Type=""GEO_TOLERANCE"" ID=""GEO3"" IsDimension=""true""><Field Type=""SEGMENT_TYPE"" Index=""1"" Toggle=""2"" /><Field Type=""REF_ID"" Index=""1"" Ex=""SEG=1"" Value=""CIR1"" /><Field Type=""NOMINAL"" Index=""1"" Ex=""SEG=1"" Value="""" /></Command>")
            Dim p As New PCDMIS
            ' Items by number: 1 CIR1, 2 the LOC1 header, 3 the LOC1 X axis, 4 DIST1, 5 GEO1, 6
            ' GEO2, 7 GEO3. The same PCDMIS instance reads them in this order.
            Dim cmds As PCDLRN.Commands = h.App.ActivePartProgram.Commands
            ' Both access codes are passed: one for dimensions, one for geometric tolerances.
            Dim read = Function(i As Integer) p.DimensionCommand(h.Folder, cmds.Item(i), -1, "DIMENSIONS180464", "GEOTOL010321")
            Assert.Null(read(2))  ' the location header only opens the dimension
            Dim x As ClassDimension = read(3).Single()
            ' The axis command takes its ID from the header and Feat1 from the header's REF_ID at
            ' index 1. It also takes the unit (UNIT_TYPE toggle 2 gives "MM") and the output
            ' (OUTPUT_TYPE toggle 3 gives "BOTH"), so the header must be read first.
            Assert.Equal({"LOC1", "CIR1", "X", "XA", "X_LOCATION", "MM", "BOTH"}, {x.ID, x.Feat1, x.AxisLetter, x.AxisLetterExtended, x.DimensionType, x.Unit, x.OutputType})
            ' With no plus tolerance given, only LTol is checked. It comes from F_MINUS_TOL 0.05
            ' with its sign flipped, giving -0.05.
            Assert.Equal({10.0, 10.02, -0.05}, {x.Nominal, x.Measured, x.LTol})
            Dim d As ClassDimension = read(4).Single()
            Assert.Equal({"DIST1", "2D_DISTANCE"}, {d.ID, d.DimensionType})
            Assert.True(d.IsLegacyCommand)
            ' Dimension numbers go on counting across calls on one PCDMIS instance, so DIST1 gets
            ' one more than the LOC1 axis.
            Assert.Equal(x.DimensionNumber + 1, d.DimensionNumber)
            Dim g As ClassDimension = read(5).Single()
            ' SEGMENT_TYPE toggle 2 gives TRUE_DIAM_LOCATION, the same name FctSelectFCFType gives
            ' for 2. Feature, datum, nominal, measured and tolerance come from the fields with Ex
            ' "SEG=1", and Symbol comes from LINE1_CALLOUT.
            Assert.Equal({"CIR1", "A", "TRUE_DIAM_LOCATION", "POS 0.1 A"}, {g.Feat1, g.Datum1, g.DimensionType, g.Symbol})
            Assert.Equal({0.03, 0.1}, {g.Measured, g.UTol})
            Assert.Empty(p.DimensionCommand(h.Folder, cmds.Item(5), -1, "DIMENSIONS180464", "-1"))  ' geometric tolerances need their code
            ' GEO2's first REPORT_LABEL_AXIS holds "X" and "TP" split at a line feed, and the
            ' second holds "TP". Four rows result.
            Assert.Equal({"X", "TP", "TP", Nothing}, read(6).Select(Function(r) r.AxisLetter))  ' the second feature's shorter axis list loses no rows
            Assert.Equal(0.0, read(7).Single().Nominal)  ' an empty segment nominal reads as 0
            ' The offline read gets the Application, program and commands handed in rather than
            ' attaching, and still gives DIST1's measured 25.1.
            Dim offline = p.DimensionCommandForOfflineRoutine(h.Folder, cmds.Item(4), h.App, h.App.ActivePartProgram, cmds, "DIMENSIONS180464", "-1")
            Assert.Equal(25.1, offline.Single().Measured)
        End Using
    End Sub

    <Fact>
    Public Sub FeatureControlFrameGivesItsFeatureAndSummaryRows()
        Using h As New TestHost(Feature & "<Command Type=""FEATURE_CONTROL_FRAME"" ID=""FCF1""><Field Type=""GDT_SYMBOL"" Toggle=""2"" /><Field Type=""GDT_SYMBOL"" Index=""1"" Toggle=""2"" />" &
            "<Field Type=""UNIT_TYPE"" Index=""1"" Toggle=""2"" /><Field Type=""DIM_RPT_DATUM"" Index=""1"" Value=""A"" /><Field Type=""LINE2_FEATNAME"" Index=""1"" Value=""CIR1:POS"" />" &
            "<Field Type=""LINE2_DEV"" Index=""1"" Value=""0.026"" /><Field Type=""LINE2_PLUSTOL"" Index=""1"" Value=""0.1"" /><Field Type=""SUMMARY_AXIS"" Index=""1"" Value=""TP"" />" &
            "<Field Type=""SUMMARY_FEAT"" Index=""1"" Value=""CIR1"" /><Field Type=""SUMMARY_MEAS"" Index=""1"" Value=""0.03"" /><Field Type=""SUMMARY_PLUSTOL"" Index=""1"" Value=""0.1"" /></Command>")
            ' The frame has one LINE2 feature row (CIR1:POS) and one SUMMARY row. Both rows are
            ' read from index 1.
            Dim rows = New PCDMIS().DimensionCommand(h.Folder, h.Cmd("FCF1"), -1, "DIMENSIONS180464", "GEOTOL010321")
            Assert.Equal({"FCF1", "FCF1"}, rows.Select(Function(r) r.ID))
            Assert.True(rows.All(Function(r) r.IsFCFCommand))
            ' The first row's measured value is LINE2_DEV (0.026); the summary row's is
            ' SUMMARY_MEAS (0.03).
            Assert.Equal({0.026, 0.03}, rows.Select(Function(r) r.Measured))
            Assert.Equal("TP", rows(1).AxisLetter)
        End Using
    End Sub

    <Fact>
    Public Sub ThicknessGageDistanceTakesThePlaneAndItsLowerToleranceNegative()
        ' The order matters: the thickness gage comes first, then the plane, then the distance,
        ' all read by one PCDMIS instance.
        Using h As New TestHost("<Command Type=""THICKNESS_GAGE"" ID=""TG1"" /><Command Type=""CONSTRUCT_PLANE"" ID=""PLN1""><Field Type=""UNIT_TYPE"" Toggle=""2"" /></Command>" & Distance)
            Dim p As New PCDMIS
            ' Only the dimension access code is passed here; no geometric-tolerance code is
            ' needed.
            Dim read = Function(id As String) p.DimensionCommand(h.Folder, h.Cmd(id), -1, "DIMENSIONS180464")
            ' The gage and the plane give no rows themselves. Reading them first is what makes
            ' DIST1 take PLN1 as its ID and its MM unit.
            Assert.Null(read("TG1"))
            Assert.Null(read("PLN1"))
            Dim d As ClassDimension = read("DIST1").Single()
            Assert.Equal({"PLN1", "MM"}, {d.ID, d.Unit})
            ' DIST1's F_MINUS_TOL 0.1 is given as -0.1.
            Assert.Equal(-0.1, d.LTol)
        End Using
    End Sub

    <Fact>
    Public Sub ChangesTolerancesInTheProgram()
        Using h As New TestHost(Feature & Distance & "<Command Type=""ASME_SIZE_COMMAND"" ID=""SZ1"" IsDimension=""true""><Field Type=""MODIFIER_LIST"" Index=""1"" Value=""LP"" /></Command>" &
            "<Command Type=""FEATURE_CONTROL_FRAME"" ID=""FCF1""><Field Type=""GDT_SYMBOL"" Index=""1"" Toggle=""2"" /><Field Type=""LINE2_FEATNAME"" Index=""1"" Value=""CIR1:M"" />" &
            "<Field Type=""LINE2_FEATNAME"" Index=""2"" Value=""CIR1:D"" /><Field Type=""SIZE_SYMBOL"" Index=""2"" Toggle=""1"" /></Command>")
            Dim p As New PCDMIS
            ' With an empty axis letter, DIST1 is written whatever its axis (M). Upper and lower
            ' are passed as text and written as given.
            Dim dp As New PCDMIS.DIMParameters With {.ID = "DIST1", .AxisLetter = "", .Tolerance = New PCDMIS.Tol With {.Upper = "0.3", .Lower = "-0.4"}}
            Assert.True(p.ChangeTolerances(h.Folder, dp, -1, "DIMENSIONS180464"))
            ' Both values are read back as field text at index 0.
            Assert.Equal({"0.3", "-0.4"}, {h.Cmd("DIST1").GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0), h.Cmd("DIST1").GetText(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)})
            dp.AxisLetter = "X"  ' DIST1's axis is M: nothing is written
            Assert.False(p.ChangeTolerances(h.Folder, dp, -1, "DIMENSIONS180464"))
            dp.ID = "SZ1" : dp.AxisLetter = "LP"  ' an ASME size by its modifier letter
            Assert.True(p.ChangeTolerances(h.Folder, dp, -1, "DIMENSIONS180464"))
            ' The ASME size takes the upper value in UPPER_TOLERANCE at index 0.
            Assert.Equal("0.3", h.Cmd("SZ1").GetText(PCDLRN.ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0))
            dp.ID = "FCF1" : dp.AxisLetter = ""  ' a runout frame whose first row is no D/R row
            Assert.True(p.ChangeTolerances(h.Folder, dp, -1, "DIMENSIONS180464"))
            ' Row 2 is CIR1:D with SIZE_SYMBOL toggle 1, and it takes the upper value in
            ' F_PLUS_TOL.
            Assert.Equal("0.3", h.Cmd("FCF1").GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 2))
        End Using
    End Sub

    <Fact>
    Public Sub NamesOfGdtSymbolNumbers()
        Dim p As New PCDMIS
        ' 2, 10 and 19 have names. 20 gives "UNKNOWN DIMENSION TYPE".
        Assert.Equal({"TRUE_DIAM_LOCATION", "FLATNESS", "KEYIN", "UNKNOWN DIMENSION TYPE"}, {2, 10, 19, 20}.Select(Function(n) p.FctSelectFCFType(n, "")))
    End Sub

    <Fact>
    Public Sub TimerReadsProbeCalibrationDatesFromResultsFiles()
        ' The registry points the probe search directory at this host's "probes" folder.
        Using h As New TestHost(""), r As New TestRegistry(h.Folder & "probes")
            Dim dir As String = Directory.CreateDirectory(h.Folder & "probes").FullName
            ' Each probe needs a .PRB file in that folder. PRB0 also gets an empty .Results file.
            For Each n As String In {"PRB0", "PRB1", "PRB2"} : File.WriteAllText(Path.Combine(dir, n & ".PRB"), "") : Next
            File.WriteAllText(Path.Combine(dir, "PRB0.Results"), "")  ' an empty results file spoils no other
            ' the tip ID starts each X/Y/Z row; two tip rows follow each other, the last row holds one
            File.WriteAllLines(Path.Combine(dir, "PRB1.Results"), {"Probe=PRB1=05/12/2023   cal=10:30:00", "T1A0B0         X 1.0 Y 2.0 Z 3.0 D 4.0", "T1A90B90       X 1.0 Y 2.0 Z 3.0 D 4.0"})
            ' PRB2's results file gives T1A0B0 a 2023 calibration, which is newer than the stored
            ' 01/01/2020.
            File.WriteAllLines(Path.Combine(dir, "PRB2.Results"), {"Probe=PRB2=05/12/2023   cal=10:30:00", "T1A0B0         X 1.0 Y 2.0 Z 3.0 D 4.0"})
            Dim p As New PCDMIS
            Dim stored As New PCDMIS.TipParameters With {.ID = "T1A0B0", .CalDate = "01/01/2020", .CalTime = "08:00:00", .Diameter = "4.0", .Offsets = New PCDMIS.Offset With {.X = 1}}
            ' Adding to the returned list seeds PRB2 with older data. The test relies on that list
            ' being kept by the PCDMIS instance for later calls.
            p.UpdateProbesCalDataWithDataFromResultFile(h.Folder).Add(New PCDMIS.Probe With {.ID = "PRB2", .Tips = New List(Of PCDMIS.TipParameters) From {stored}})
            ' The engine attaches to the running host before the timer starts.
            p.PCDMISIsRunning(h.Folder, False, False)
            p.ProbeDataFromResultFile.Start()
            Dim until As Date = Now.AddSeconds(20)
            ' The loop polls every 100 ms until PRB2's tip no longer shows the stored date, or
            ' until 20 s have passed. The assertions below then catch a timeout.
            Do Until p.UpdateProbesCalDataWithDataFromResultFile(h.Folder).Any(Function(pr) pr.ID = "PRB2" AndAlso pr.Tips.Any(Function(t) t.CalDate <> "01/01/2020")) OrElse Now > until : Thread.Sleep(100) : Loop
            p.ProbeDataFromResultFile.Stop()
            Dim cal As PCDMIS.CalProbeData = p.GetProbesCalDataFromResultFile(h.Folder).Single(Function(c) c.ID = "PRB1")
            ' Date and time come from the header line ("Probe=PRB1=05/12/2023   cal=10:30:00").
            ' The tip IDs come from the rows in file order.
            Assert.Equal({"05/12/2023", "10:30:00", "T1A0B0,T1A90B90"}, {cal.Date_, cal.Time_, String.Join(",", cal.Tips)})
            Dim tip As PCDMIS.TipParameters = p.UpdateProbesCalDataWithDataFromResultFile(h.Folder).Single(Function(pr) pr.ID = "PRB1").Tips(0)
            Assert.Equal({"T1A0B0", "05/12/2023"}, {tip.ID, tip.CalDate})
            tip = p.UpdateProbesCalDataWithDataFromResultFile(h.Folder).Single(Function(pr) pr.ID = "PRB2").Tips.Single()
            Assert.NotEqual("01/01/2020", tip.CalDate)
            Assert.Equal({"4.0", "1"}, {tip.Diameter, CStr(tip.Offsets.X)})  ' a newer calibration keeps diameter and offsets
        End Using
    End Sub

    <Fact>
    Public Sub RegisteredVersionsAndHostSettingsFromTheRegistry()
        Using r As New TestRegistry
            Dim p As New PCDMIS
            ' Only the version registered by TestRegistry is listed.
            Assert.Equal({"2019 R1"}, p.GetListOfInstalledPCDMISVersions(""))
            Assert.Equal("{E1}", p.GetListOfInstalledPCDMISVersionsWithCLSIDs("").Single(Function(v) v.Version = "2019 R1").CLSID)
            ' With the default argument, the last-used version is given as a name; with False, as
            ' a number.
            Assert.Equal({"2019 R1", "14.1"}, {p.GetLastUsedPCDMISVersion(""), p.GetLastUsedPCDMISVersion("", False)})
            ' "2019 R1" converts to "14.1"; "8.2" gives "2013 MR2" and "16.0" gives "2021.0".
            Assert.Equal({"14.1", "2013 MR2", "2021.0"}, {p.ConvertPCDMISVersionStringToVersion("", "2019 R1"), p.ConvertPCDMISVersionToVersionString("", "8.2"), p.ConvertPCDMISVersionToVersionString("", "16.0")})
            Dim value As String = "none"
            ' "CURRENT_USER" reads the Option\Language value that TestRegistry wrote under
            ' HKEY_CURRENT_USER.
            Assert.True(New PCDSettings().GetPcdmisSetting("", "CURRENT_USER", "Option", "Language", value))
            Assert.Equal("DE", value)
            Assert.False(New PCDSettings().GetPcdmisSetting("", "CURRENT_USER", "Option", "Missing", value))
            Assert.Equal("DE", value)  ' a missing setting leaves the value as it was
        End Using
        ' After TestRegistry is disposed, no version keys are left, so the last-used version is
        ' "".
        Assert.Equal("", New PCDMIS().GetLastUsedPCDMISVersion(""))
    End Sub

    <Fact>
    Public Sub ToolMayNotStartTwice()
        Using h As New TestHost("")
            Dim p As New PCDMIS
            Assert.True(p.ApplicationCanBeStart("PCDLRN"))  ' its own process counts once
            ' No process of that name runs, so starting is allowed.
            Assert.True(p.ApplicationCanBeStart("CMM Check"))
            h.StartProcess()
            ' After a second PCDLRN process starts, starting is refused.
            Assert.False(p.ApplicationCanBeStart("PCDLRN"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingVariablesAreInsertedAfterTheExistingOnes()
        ' A1 is the only assignment, of V1, and it sits between START and END.
        Using h As New TestHost("<Command Type=""MOVE"" ID=""START"" /><Command Type=""ASSIGNMENT"" ID=""A1"" IsFlowControl=""true""><Field Type=""DEST_EXPR"" Value=""V1"" /></Command><Command Type=""MOVE"" ID=""END"" />")
            Dim p As New PCDMIS
            ' With False, the missing V2 is only reported, not inserted.
            Assert.False(p.VariablesAreExistingInsideOfPartProgram(h.Folder, New List(Of String) From {"V1", "V2"}, False))
            Assert.True(p.VariablesAreExistingInsideOfPartProgram(h.Folder, New List(Of String) From {"V1", "V2"}, True))
            ' The new assignment is item 3, right after A1 and before END.
            Dim added As PCDLRN.Command = h.App.ActivePartProgram.Commands.Item(3)
            ' V2 is assigned an empty string literal, written as two quote characters.
            Assert.Equal({"V2", """"""}, {added.GetText(PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, 0), added.GetText(PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, 0)})
            Assert.True(p.VariablesAreExistingInsideOfPartProgram(h.Folder, New List(Of String) From {"V1", "V2"}, False))
        End Using
        Using h As New TestHost("<Command Type=""MOVE"" ID=""START"" /><Command Type=""ASSIGNMENT"" ID=""A1"" IsFlowControl=""true""><Field Type=""DEST_EXPR"" Value=""V1"" /></Command><Command Type=""ASSIGNMENT"" ID=""A2"" IsFlowControl=""true""><Field Type=""DEST_EXPR"" Value=""V1"" /></Command><Command Type=""ASSIGNMENT"" ID=""A3"" IsFlowControl=""true""><Field Type=""DEST_EXPR"" Value=""V2"" /></Command><Command Type=""MOVE"" ID=""END"" />")
            Assert.True(New PCDMIS().VariablesAreExistingInsideOfPartProgram(h.Folder, New List(Of String) From {"V1", "V2"}, False))  ' V1 assigned twice before V2
        End Using
    End Sub

    <Fact>
    Public Sub ReleasesTheHostAndQuitsIt()
        Using h As New TestHost("")
            Dim p As New PCDMIS
            ' The probes are listed first so that the PCDMIS instance holds host objects to
            ' release.
            p.ListOfProbes(h.Folder)
            Assert.True(p.ReleasePCDMISObjects(h.Folder, True, New PCDMIS.PCD_))
            ' Quitting leaves the Application without an open program.
            Assert.Null(h.App.ActivePartProgram)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorPaths_NoRunningHostUnknownCommandAndEmptyProgram()
        Using h As New TestHost(Distance, withProcess:=False)
            Dim p As New PCDMIS
            ' No PCDLRN process runs, so GetObject falls back to Interaction.GetObject. Every read
            ' below then gives Nothing or an empty result.
            Assert.Null(p.PCDMISIsRunning(h.Folder, False, False))
            Assert.Empty(p.ListOfProbes(h.Folder))
            Assert.Empty(p.DimensionCommand(h.Folder, h.Cmd("DIST1"), -1, "DIMENSIONS180464"))
            Assert.Null(p.GetPCDVersion(h.Folder))
        End Using
        Using h As New TestHost(Distance)
            Dim p As New PCDMIS
            ' No command has the ID NOPE, so nothing is written.
            Dim dp As New PCDMIS.DIMParameters With {.ID = "NOPE", .Tolerance = New PCDMIS.Tol With {.Upper = "1", .Lower = "1"}}
            Assert.False(p.ChangeTolerances(h.Folder, dp, -1, "DIMENSIONS180464"))
            dp.ID = "DIST1"
            Assert.False(p.ChangeTolerances(h.Folder, dp))  ' wrong access code
            Assert.Empty(p.DimensionCommand(h.Folder, h.Cmd("DIST1"), -1, "WRONG"))
        End Using
        Using h As New TestHost("")
            Dim p As New PCDMIS
            Assert.Empty(p.ListOfProbes(h.Folder))
            ' The program has no assignment, so V1 is not found and is not inserted.
            Assert.False(p.VariablesAreExistingInsideOfPartProgram(h.Folder, New List(Of String) From {"V1"}, True))
        End Using
    End Sub

End Class
