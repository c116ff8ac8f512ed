' Wraps the PC-DMIS automation interface for the rest of the engine. PCDMISIsRunning attaches to
' or starts PC-DMIS and stores the application in the shared mdlVariablen.PCD.App, which
' ListOfProbes and GetDongleID then read. Most other members read one part-program command and
' copy its values into plain result objects. Each public method catches its own exceptions, writes
' the stack trace to the debug file in the settings folder and returns a default value (False,
' Nothing, an empty string, an empty list or an empty result object), so callers get no exceptions
' from it.
Imports PCDLRNSCRIPTINGLib
Imports System.Threading
Imports PcdmisSettings
Imports System.ComponentModel.BackgroundWorker
Imports System.Management
Imports System.Globalization
Imports Engine.CultureInfo

Partial Public Class PCDMIS

    ''' <summary>
    ''' Public timer declared WithEvents; this file creates it but neither configures nor starts it.
    ''' </summary>
    Public WithEvents ProbeDataFromResultFile As Timers.Timer = New Timers.Timer

    ''' <summary>
    ''' Returns MdlFunktionen's version check; any exception is logged and turned into False.
    ''' </summary>
    Public Function IsTheRunningPcdmisVersionMatchToTheCLSIDKey(Optional FolderAlleUserSettings As String = "") As Boolean
        Try
            Return MdlFunktionen.MatchTheRunningPcdmisVersionToTheCLSIDKey(FolderAlleUserSettings)
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the theoretical and measured centre point and vector of a feature command. T-prefixed
    ''' fields get dataset 2 and the plain fields get dataset 3, both for the same point and vector
    ''' type. On any failure, including a command that is not a feature, it logs and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetFeatureValues(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command) As FeatureValues
        Try
            Dim values As FeatureValues
            values = Nothing
            Dim featCmd As PCDLRN.FeatCmd = Cmmd.FeatureCommand
            values.ID = Cmmd.ID
            ' pointData only holds the coordinates that GetPoint and GetVector write out. Its
            ' fields are copied into values right after each call because the next call overwrites
            ' them.
            Dim pointData As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

            featCmd.GetPoint(CType(8, PCDLRN.FPOINT_TYPES), CType(2, PCDLRN.FDATA_DATASET), pointData.X, pointData.Y, pointData.Z)
            values.TX = pointData.X
            values.TY = pointData.Y
            values.TZ = pointData.Z

            featCmd.GetPoint(CType(8, PCDLRN.FPOINT_TYPES), CType(3, PCDLRN.FDATA_DATASET), pointData.X, pointData.Y, pointData.Z)
            values.X = pointData.X
            values.Y = pointData.Y
            values.Z = pointData.Z

            featCmd.GetVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(2, PCDLRN.FDATA_DATASET), pointData.I, pointData.J, pointData.K)
            values.TI = pointData.I
            values.TJ = pointData.J
            values.TK = pointData.K

            featCmd.GetVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(3, PCDLRN.FDATA_DATASET), pointData.I, pointData.J, pointData.K)
            values.I = pointData.I
            values.J = pointData.J
            values.K = pointData.K

            Return values
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' DongleID is always queried, but a license string from the attached PC-DMIS wins whenever one
    ''' is returned. If no application is attached, lmsString stays Nothing and the dongle ID is the
    ''' result.
    ''' </summary>
    Public Function GetDongleID(FolderAlleUserSettings As String, Optional MSGBOXInfoString As String = Nothing) As String
        Try
            Dim dongle As String = Nothing
            Dim lmsString As String = Nothing
            dongle = MdlFunktionen.DongleID(FolderAlleUserSettings, MSGBOXInfoString)
            If mdlVariablen.PCD.App IsNot Nothing Then lmsString = MdlFunktionen.GetLMSString()
            Select Case IsNothing(lmsString)
                Case False
                    Return lmsString
                Case True
                    Return dongle
            End Select
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    Public Function GetPCDVersion(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            Return MdlFunktionen.PCDVersion(FolderAlleUserSettings, MajorOrMinor)
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    Public Function GetPCDProcess(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            Return MdlFunktionen.PCDVersion(FolderAlleUserSettings, MajorOrMinor)
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The file name is appended directly, so the folder returned by PCDLRNLanguageInfoFilePath
    ''' must already end with a path separator.
    ''' </summary>
    Public Function GetLanguageInfoFile(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            Return MdlFunktionen.PCDLRNLanguageInfoFilePath(FolderAlleUserSettings) & "Language.dat"
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the shared application object and also stores it in mdlVariablen.PCD.App, or returns
    ''' Nothing. If PCD-DMIS is already open, it attaches. Otherwise it starts a new instance only
    ''' when StartPCDMISProcessIfDoesntExists is True. In VB a string equal to "" also matches Case
    ''' Nothing, so an empty version selects the unversioned ProgID.
    ''' </summary>
    Public Function PCDMISIsRunning(FolderAlleUserSettings As String, StartPCDMISProcessIfDoesntExists As Boolean, PCDLRNVisible As Boolean, Optional PCDMISVersionForStart As String = Nothing) As PCDLRN.Application
        ' Frame 0 is this method, so methodName prefixes the debug log lines written below.
        Dim methodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Select Case MdlFunktionen.APPOpen(FolderAlleUserSettings, "PCDLRN")
                Case True
                    Try
                        Select Case PCDMISVersionForStart
                            Case Nothing
                                mdlVariablen.PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                            Case Else
                                mdlVariablen.PCD.App = CType(GetObject("", "PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart)), PCDLRN.Application)
                        End Select
                        mdlVariablen.PCD.App.WaitUntilReady(10)
                        Return mdlVariablen.PCD.App
                    Catch ex As Exception
                        If mdlVariablen.MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then MdlFunktionen.WriteLogFile(String.Format("{0}: Error GetObject(PCDLRN)", methodName))
                        Select Case PCDMISVersionForStart
                            Case Nothing
                                mdlVariablen.PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                            Case Else
                                mdlVariablen.PCD.App = CType(GetObject("", "PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart)), PCDLRN.Application)
                        End Select
                        mdlVariablen.PCD.App.WaitUntilReady(10)
                        Return mdlVariablen.PCD.App
                    End Try
            End Select

            Try
                Select Case StartPCDMISProcessIfDoesntExists
                    Case False
                        Return Nothing
                    Case True
                        Select Case PCDMISVersionForStart
                            Case Nothing
                                ' GetObject with an empty path name creates a new instance of the
                                ' unversioned ProgID. With a version given, CreateObject starts
                                ' the versioned ProgID instead.
                                mdlVariablen.PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                            Case Else
                                mdlVariablen.PCD.App = CType(CreateObject("PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart)), PCDLRN.Application)
                        End Select
                        ' Every successful path waits for the application to report ready before
                        ' handing it out.
                        mdlVariablen.PCD.App.WaitUntilReady(10)
                        Return mdlVariablen.PCD.App
                End Select
            Catch ex As Exception
                If mdlVariablen.MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then MdlFunktionen.WriteLogFile(String.Format("{0}: Error CreateObject(PCDLRN)", methodName))
                Return Nothing
            End Try
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns a version string into the suffix appended to "PCDLRN.Application". The last two digits
    ''' of the part before ".", "R" or "MR" are reduced by 5, then the part after the separator is
    ''' appended. For example, "2019R1" gives "19" - 5 = 14 and returns ".14.1". Without a
    ''' separator, "2019" returns ".14". Non-numeric input makes CInt throw, which is logged, and
    ''' String.Empty is returned.
    ''' </summary>
    Public Function PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings As String, PCDMISVersionString As String) As String
        Try
            Select Case True
                Case PCDMISVersionString.Contains(".")
                    Return "." & CStr(CInt(Right(Split(PCDMISVersionString, ".")(0).Trim(), 2)) - 5) & "." & Split(PCDMISVersionString, ".")(1)
                ' "MR" also contains "R", so this case excludes it and leaves MR strings to the
                ' next case. Otherwise a split on "R" would leave "M" in the first part.
                Case PCDMISVersionString.Contains("R") And Not PCDMISVersionString.Contains("MR")
                    Return "." & CStr(CInt(Right(Split(PCDMISVersionString, "R")(0).Trim(), 2)) - 5) & "." & Split(PCDMISVersionString, "R")(1)
                Case PCDMISVersionString.Contains("MR")
                    Return "." & CStr(CInt(Right(Split(PCDMISVersionString, "MR")(0).Trim(), 2)) - 5) & "." & Split(PCDMISVersionString, "MR")(1)
                Case Else
                    Return "." & CStr(CInt(Right(PCDMISVersionString.Trim(), 2)) - 5)
            End Select
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Collects every probe, and its tips, from the active part program of a PC-DMIS instance that
    ''' is already running, without starting one. The window is hidden while reading, and its
    ''' previous visibility and the culture captured on entry are restored on every path. An empty
    ''' list is returned when no application or part program is available, or when an error occurs.
    ''' </summary>
    Public Function ListOfProbes(FolderAlleUserSettings As String) As List(Of Probe)
        Dim methodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Dim currentCultureName As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim culture As System.Globalization.CultureInfo
        Dim cultureHelper As New Engine.CultureInfo
        mdlVariablen.PCD.App = PCDMISIsRunning(FolderAlleUserSettings, False, False, Nothing)
        Dim pcdVisible As Boolean = False
        If mdlVariablen.PCD.App IsNot Nothing Then pcdVisible = mdlVariablen.PCD.App.Visible
        Try
            If Not IsNothing(mdlVariablen.PCD.App) Then
                mdlVariablen.PCD.App.Visible = False
                mdlVariablen.PCD.Parts = mdlVariablen.PCD.App.PartPrograms
                mdlVariablen.PCD.Part = mdlVariablen.PCD.App.ActivePartProgram
                ' With no part program open, a temporary offline millimetre program is created in
                ' the settings folder. Any leftover file of that name is deleted first so
                ' Parts.Add does not meet an existing file.
                If IsNothing(mdlVariablen.PCD.Part) Then
                    If IO.File.Exists(FolderAlleUserSettings & "PartProgram.prg") Then Kill(FolderAlleUserSettings & "PartProgram.prg")
                    Dim probeFile As String = mdlVariablen.PCD.App.DefaultProbeFile
                    ' The probe file for the new program is chosen in order: the application's
                    ' default, then the LastProbeFile setting read by PCDSettings, then the same
                    ' key from the PC-DMIS registry, with "PRESET" as the final fallback.
                    If probeFile = "" Then
                        Try
                            Dim settings As New PCDSettings
                            probeFile = "PRESET"
                            Dim settingFound As Boolean = settings.GetPcdmisSetting(FolderAlleUserSettings, "LOCAL_MACHINE", "USER_Option", "LastProbeFile", probeFile)
                            If Not settingFound Then probeFile = mdlVariablen.PCD.App.GetRegistryString("USER_Option", "LastProbeFile", "PRESET")
                        Catch ex As Exception
                            probeFile = "PRESET"
                        End Try
                    End If
                    mdlVariablen.PCD.Part = mdlVariablen.PCD.Parts.Add(FolderAlleUserSettings & "PartProgram.prg", PCDLRN.UNITTYPE.MM, "OFFLINE", probeFile)
                End If
                If Not IsNothing(mdlVariablen.PCD.Part) Then
                    mdlVariablen.PCD.Probes = mdlVariablen.PCD.Part.Probes
                    mdlVariablen.PCD.Probes.Visible = False
                    Dim loadedProbeName As String = ""
                    mdlVariablen.PCD.Cmds = mdlVariablen.PCD.Part.Commands
                    Dim probeList As List(Of Probe)
                    Dim probeItem As Probe
                    ' Only the first load-probe command is used; its file name identifies the
                    ' loaded probe.
                    For cmdIndex As Integer = 1 To mdlVariablen.PCD.Cmds.Count
                        mdlVariablen.PCD.Cmd = mdlVariablen.PCD.Cmds.Item(cmdIndex)
                        If mdlVariablen.PCD.Cmd.IsLoadProbe Then
                            loadedProbeName = mdlVariablen.PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
                            Exit For
                        End If
                    Next
                    probeList = New List(Of Probe)
                    probeItem = Nothing
                    For probeIndex As Integer = 1 To mdlVariablen.PCD.Probes.Count
                        mdlVariablen.PCD.Probe = mdlVariablen.PCD.Probes.Item(probeIndex)
                        probeItem.ID = mdlVariablen.PCD.Probe.Name
                        mdlVariablen.PCD.Tips = mdlVariablen.PCD.Probe.Tips
                        ' A new Tips list is created for each probe, so tips from one probe never
                        ' end up in the next probe's entry.
                        probeItem.Tips = New List(Of TipParameters)
                        Dim tipItem As TipParameters = Nothing
                        For tipIndex As Integer = 1 To mdlVariablen.PCD.Tips.Count
                            mdlVariablen.PCD.Tip = mdlVariablen.PCD.Tips.Item(tipIndex)
                            tipItem.ID = mdlVariablen.PCD.Tip.ID
                            tipItem.NickName = mdlVariablen.PCD.Tip.Nickname
                            ' Each tip property is read in its own Try, so a single unreadable
                            ' property falls back to "Unknown" or 0 without losing the tip or the
                            ' whole list.
                            Try
                                tipItem.CalDate = MdlFunktionen.ConvertDateTimeToCulture(mdlVariablen.PCD.Tip.Date, "en-US", "en-US")
                            Catch ex As Exception
                                tipItem.CalDate = "Unknown"
                            End Try
                            Try
                                tipItem.CalTime = mdlVariablen.PCD.Tip.Time
                            Catch ex As Exception
                                tipItem.CalTime = "Unknown"
                            End Try
                            Try
                                tipItem.Diameter = mdlVariablen.PCD.Tip.diam.ToString()
                            Catch ex As Exception
                                tipItem.Diameter = "0"
                            End Try
                            ' Diam and Offsets are cleared before each tip, so no value from the
                            ' previous tip carries over.
                            tipItem.Diam = Nothing
                            Try
                                tipItem.Diam.Nominal = mdlVariablen.PCD.Tip.diam
                            Catch ex As Exception
                                tipItem.Diam.Nominal = 0
                            End Try
                            Try
                                ' The actual diameter adds twice PrbRdv to MeasDiam. For example,
                                ' MeasDiam 3.98 and PrbRdv 0.01 give 4.00.
                                tipItem.Diam.Actual = mdlVariablen.PCD.Tip.MeasDiam + 2 * mdlVariablen.PCD.Tip.PrbRdv
                            Catch ex As Exception
                                tipItem.Diam.Actual = 0
                            End Try
                            tipItem.Offsets = Nothing
                            Try
                                tipItem.Offsets.X = mdlVariablen.PCD.Tip.XYZ.X
                            Catch ex As Exception
                                tipItem.Offsets.X = 0
                            End Try
                            Try
                                tipItem.Offsets.Y = mdlVariablen.PCD.Tip.XYZ.Y
                            Catch ex As Exception
                                tipItem.Offsets.Y = 0
                            End Try
                            Try
                                tipItem.Offsets.Z = mdlVariablen.PCD.Tip.XYZ.Z
                            Catch ex As Exception
                                tipItem.Offsets.Z = 0
                            End Try
                            probeItem.Tips.Add(tipItem)
                        Next
                        ' Probes without any tips are left out of the result.
                        If probeItem.Tips.Count > 0 Then probeList.Add(probeItem)
                    Next
                    For probeIndex As Integer = 1 To mdlVariablen.PCD.Probes.Count
                        mdlVariablen.PCD.Probe = mdlVariablen.PCD.Probes.Item(probeIndex)
                        If mdlVariablen.PCD.Probe.Name = loadedProbeName Then
                            Exit For
                        End If
                    Next
                    ' The shared references to probes and tips are cleared, so later users of
                    ' mdlVariablen.PCD do not work with objects from this read.
                    mdlVariablen.PCD.Tip = Nothing
                    mdlVariablen.PCD.Tips = Nothing
                    mdlVariablen.PCD.Probe = Nothing
                    mdlVariablen.PCD.Probes = Nothing
                    mdlVariablen.PCD.App.Visible = pcdVisible
                    culture = cultureHelper.SetCulture("", currentCultureName)
                    Return probeList
                End If
            End If
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        ' This runs only on the failure or no-program paths. If App is Nothing, setting Visible
        ' throws, and that is logged only in debug mode.
        Try
            mdlVariablen.PCD.App.Visible = pcdVisible
        Catch ex As Exception
            If mdlVariablen.MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then MdlFunktionen.WriteLogFile(String.Format("{0}: Error set PCDVisible", methodName))
        End Try
        culture = cultureHelper.SetCulture("", currentCultureName)
        Return New List(Of Probe)
    End Function

    ''' <summary>
    ''' Returns the trace field's name and value only when AccessCode equals the fixed code and the
    ''' command is a trace field. In every other case it returns an empty ClassTracefield rather
    ''' than Nothing.
    ''' </summary>
    Public Function TraceFieldCommand(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, Optional CommandIndex As Integer = -1, Optional AccessCode As String = "-1") As ClassTracefield
        Try
            If AccessCode = "TRACEFIELD180464" Then
                If Cmmd.IsTraceField Then
                    Dim result As New ClassTracefield
                    Dim traceCmd As PCDLRN.TRACEFIELD = Cmmd.TraceFieldCommand
                    result.Name = traceCmd.Name
                    result.Value = traceCmd.Value
                    ' DimensionNumber is one more than the shared iDimensionCounter, which this
                    ' method reads but does not advance.
                    result.DimensionNumber = iDimensionCounter + 1
                    Return result
                End If
            End If
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return New ClassTracefield
    End Function

    ''' <summary>
    ''' Builds a ClassComment with the comment type and its text lines under the same access-code
    ''' rule as TraceFieldCommand, returning an empty object otherwise.
    ''' </summary>
    Public Function CommentCommand(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, Optional CommandIndex As Integer = -1, Optional AccessCode As String = "-1") As ClassComment
        Try
            If AccessCode = "COMMENT180464" Then
                If Cmmd.IsComment Then
                    Dim result As New ClassComment
                    Dim commentCmd As PCDLRN.Comment = Cmmd.CommentCommand
                    Select Case commentCmd.CommentType
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_REPORT
                            result.Typ = "Report"
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                            result.Typ = "Documentation"
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_INPUT
                            result.Typ = "Input"
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_OPER
                            result.Typ = "Oper"
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_READOUT
                            result.Typ = "Readout"
                        Case PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_YESNO
                            result.Typ = "YesNo"
                    End Select
                    Dim lines As New List(Of String)
                    Dim lineIndex As Integer = 0
                    ' Lines are read 1-based until the first empty line. An empty line inside a
                    ' comment therefore ends the list, and any lines after it are not returned.
                    Do
                        lineIndex += 1
                        If commentCmd.GetLine(lineIndex) = "" Then
                            Exit Do
                        End If
                        lines.Add(commentCmd.GetLine(lineIndex))
                    Loop
                    ' Comment types not mapped above fall back to the enum member's name.
                    If result.Typ Is Nothing Then result.Typ = commentCmd.CommentType.ToString()
                    result.Zeilen = lines
                    result.DimensionNumber = iDimensionCounter + 1
                    Return result
                End If
            End If
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return New ClassComment
    End Function

    ''' <summary>
    ''' Returns the label shown for a toggle field. A toggle value of 0 gives an empty string.
    ''' Otherwise the value is a 1-based index into the "|"-separated toggle string; for example,
    ''' "NO|YES" with value 2 gives "YES". An index beyond the list throws, which is logged, and an
    ''' empty string is returned.
    ''' </summary>
    Private Function GetShowedStringValue(FolderAlleUserSettings As String, PCDCommand As PCDLRN.Command, CommandEnum As PCDLRN.ENUM_FIELD_TYPES, CommandIndex As Integer) As String
        Try
            Select Case PCDCommand.GetToggleValue(CommandEnum, CommandIndex)
                Case 0
                    Return String.Empty
            End Select
            Return Split(PCDCommand.GetToggleString(CommandEnum, CommandIndex), "|")(PCDCommand.GetToggleValue(CommandEnum, CommandIndex) - 1)
        Catch ex As Exception
            MdlFunktionen.DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return String.Empty
    End Function
End Class
