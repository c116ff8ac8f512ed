' Stand-in for the measuring host's Application, PartPrograms, PartProgram and its settings (PCDLRN
' automation library). The host runs in the caller's process: the Application made last (New or
' CreateObject("PCDLRN.Application")) is the one GetObject attaches to while a process named
' PCDLRN runs (see HostObject.vb). Its program and probes come from the files it opens.
Imports System.Runtime.InteropServices
Imports PcdmisSettings

<ProgId("PCDLRN.Application"), ComVisible(True)>
Public Class Application
    Private Shared _current As Application
    Private _host As New HostData
    Private ReadOnly _parts As PartPrograms
    ''' <summary>The host process CreateObject started for this Application; Quit ends it.</summary>
    Friend HostProcess As Diagnostics.Process

    Public Sub New()
        _parts = New PartPrograms(Me)
        _current = Me
    End Sub

    ''' <summary>The host Application of this process, as GetObject hands it out.</summary>
    Friend Shared ReadOnly Property Current As Application
        Get
            If _current Is Nothing Then _current = New Application
            Return _current
        End Get
    End Property

    Public Property Visible As Boolean

    Public ReadOnly Property PartPrograms As PartPrograms
        Get
            Return _parts
        End Get
    End Property

    Public ReadOnly Property ActivePartProgram As PartProgram
        Get
            Return _parts.Active
        End Get
    End Property

    ''' <summary>The version data come from the Host element of the file opened last.</summary>
    Public ReadOnly Property VersionString As String
        Get
            Return _host.VersionString
        End Get
    End Property

    Public ReadOnly Property MajorVersion As Integer
        Get
            Return _host.MajorVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion As Integer
        Get
            Return _host.MinorVersion
        End Get
    End Property

    Public ReadOnly Property BuildNumber As Integer
        Get
            Return _host.BuildNumber
        End Get
    End Property

    Public ReadOnly Property DefaultProbeFile As String
        Get
            Return _host.DefaultProbeFile
        End Get
    End Property

    ''' <summary>The host's program folder: where PCDLRN.exe lies.</summary>
    Public ReadOnly Property Path As String
        Get
            Return IO.Path.GetDirectoryName(GetType(Application).Assembly.Location)
        End Get
    End Property

    ''' <summary>The licence side of the stand-in: it holds no licence, so it reports none.</summary>
    Public ReadOnly Property LicenseID As String
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property EID As String
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LMSString As String
        Get
            Return Nothing
        End Get
    End Property

    Friend Sub TakeHostData(host As HostData)
        If host IsNot Nothing Then _host = host
    End Sub

    ''' <summary>The file is read at once, so the host is ready as soon as it answers.</summary>
    Public Function WaitUntilReady(seconds As Integer) As Boolean
        Return True
    End Function

    ''' <summary>Reads one of this host version's settings (current user first, then everyone).</summary>
    Public Function GetRegistryString(section As String, entry As String, Optional defaultValue As String = "") As String
        Dim value As String = defaultValue
        Dim settings As New SettingsHandler(VersionString)
        If settings.GetValue(PcdmisSettingsLevel.CurrentUser, section, entry, value) Then Return value
        If settings.GetValue(PcdmisSettingsLevel.Everyone, section, entry, value) Then Return value
        Return defaultValue
    End Function

    ''' <summary>Closes the programs and ends the host process started for it; GetObject then hands
    ''' out a new, empty host.</summary>
    Public Sub Quit()
        _parts.Active = Nothing
        If _current Is Me Then _current = Nothing
        If HostProcess IsNot Nothing Then HostProcess.Kill() : HostProcess.WaitForExit() : HostProcess = Nothing
    End Sub
End Class

''' <summary>The host's event source; the stand-in raises no events.</summary>
Public Class ApplicationObjectEvents
End Class

Public Class PartPrograms
    Private ReadOnly _app As Application
    Friend Active As PartProgram

    Friend Sub New(app As Application)
        _app = app
    End Sub

    ''' <summary>Opens a part program file (ProgramFile format) and makes it the active one.</summary>
    Public Function Open(fileName As String, Optional machineName As String = "") As PartProgram
        Dim data As ProgramFile = ProgramFile.Read(fileName)
        ' A load-probe command's FILE_NAME names a probe file (beside the program) whose probes it loads.
        For Each loadProbe As CommandData In data.Commands.Where(Function(c) c.IsLoadProbe)
            Dim probeFile As String = New Command(Nothing, loadProbe).GetText(ENUM_FIELD_TYPES.FILE_NAME, 0)
            probeFile = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(fileName)), probeFile)
            If IO.File.Exists(probeFile) Then data.Probes.AddRange(ProgramFile.Read(probeFile).Probes)
        Next
        _app.TakeHostData(data.Host)
        Active = New PartProgram(fileName, data)
        Return Active
    End Function

    ''' <summary>
    ''' Makes a new, empty part program. Its probes are read from probeFile when that names an
    ''' existing file (ProgramFile format); otherwise it has none.
    ''' </summary>
    Public Function Add(fileName As String, units As UNITTYPE, machineName As String, probeFile As String) As PartProgram
        Dim data As New ProgramFile
        If Not String.IsNullOrEmpty(probeFile) AndAlso IO.File.Exists(probeFile) Then data.Probes = ProgramFile.Read(probeFile).Probes
        Active = New PartProgram(fileName, data)
        Return Active
    End Function
End Class

Public Class PartProgram
    Private ReadOnly _commands As Commands
    Private ReadOnly _probes As Probes
    Private ReadOnly _settings As PartProgramSettings

    Friend Sub New(fileName As String, data As ProgramFile)
        _commands = New Commands(data.Commands)
        _probes = New Probes(data.Probes)
        _settings = New PartProgramSettings With {.MinusTolerancesShowNegative = data.MinusTolerancesShowNegative}
    End Sub

    Public ReadOnly Property Commands As Commands
        Get
            Return _commands
        End Get
    End Property

    Public ReadOnly Property Probes As Probes
        Get
            Return _probes
        End Get
    End Property

    Public ReadOnly Property PartProgramSettings As PartProgramSettings
        Get
            Return _settings
        End Get
    End Property
End Class

Public Class PartProgramSettings
    Public Property MinusTolerancesShowNegative As Boolean
End Class
