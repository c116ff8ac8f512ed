' Connects to the PCDLRN automation server over COM, either attaching to a running instance or
' starting one, and reads data from it: version and dongle strings, target and actual feature
' points and vectors, probe and tip calibration values, and trace-field and comment commands.
' PCDMISIsRunning stores the connection in PCD.App. GetDongleID checks that connection, and
' ListOfProbes fills it before opening or creating a part program. The command readers take a
' PCDLRN.Command from the caller and number their results from iDimensionCounter. The methods
' catch their own exceptions, pass the stack trace and settings folder to
' DebugdateiSchreibenUndSchliessen, and return Nothing, an empty string or an empty object.
Imports System.IO
Imports PCDLRN
Imports PcdmisSettings

#Disable Warning IDE1006 ' Naming Styles
Partial Public Class PCDMIS
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Read here only to number trace-field and comment results; a value of 4 gives DimensionNumber
    ''' 5.
    ''' </summary>
    Private iDimensionCounter As Integer
    Private iCounter As Integer
    Private Feature As FeatureValues
    Private IsthicknessGage As Boolean
    Private tmpID As String = ""
    Private tmpUnit As String = ""
    Private tmpOutputType As String = ""
    Private dimensionError As DimError
    Public Probes As List(Of Probe)
    Public DimensionParameters As DIMParameters

    Private FCF As FCFStructur
    Public FCFParameters As FCFStructur
    Private Geo As GeoStructur
    Public GeoParameters As GeoStructur
    Public WithEvents ProbeDataFromResultFile As New System.Timers.Timer

    ''' <summary>
    ''' Settings folder from the latest PCDMISIsRunning call; each call overwrites it.
    ''' </summary>
    Private sFolderAlleUserSettings As String
    Private ListOfExistingVariables As New List(Of Variables)


    ''' <summary>
    ''' Delegates to MatchTheRunningPcdmisVersionToTheCLSIDKey; an exception is logged and reported
    ''' as False, which is the same answer as a mismatch.
    ''' </summary>
    Public Function IsTheRunningPcdmisVersionMatchToTheCLSIDKey(Optional FolderAlleUserSettings As String = "") As Boolean
        Try
            Return MatchTheRunningPcdmisVersionToTheCLSIDKey(FolderAlleUserSettings)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return False 'Match not ok!
    End Function


    ''' <summary>
    ''' Reads the target-plane point and vector twice: once from the calculated dataset into the
    ''' T-prefixed fields, and once from the actual dataset into X/Y/Z and I/J/K. Any failure,
    ''' including one on Cmmd.FeatureCommand, is logged and gives Nothing, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Function GetFeatureValues(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command) As FeatureValues
        Try
            Dim Feature As New FeatureValues
            Dim FeatCmd As PCDLRN.FeatCmd = Cmmd.FeatureCommand
            Feature.ID = Cmmd.ID
            ' One PointData object is the buffer for all four reads, so each group of values has
            ' to be copied into Feature before the next GetPoint or GetVector call fills the
            ' buffer again.
            Dim InputPoint As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            'Target Plane TX,TY,TZ
            FeatCmd.GetPoint(FPOINT_TYPES.FPOINT_TARGETPLANE, FDATA_DATASET.FDATA_DATASET_CALC, InputPoint.X, InputPoint.Y, InputPoint.Z)
            Feature.TX = InputPoint.X
            Feature.TY = InputPoint.Y
            Feature.TZ = InputPoint.Z
            'Actual X,Y,Z
            FeatCmd.GetPoint(FPOINT_TYPES.FPOINT_TARGETPLANE, FDATA_DATASET.FDATA_DATASET_ACTUAL, InputPoint.X, InputPoint.Y, InputPoint.Z)
            Feature.X = InputPoint.X
            Feature.Y = InputPoint.Y
            Feature.Z = InputPoint.Z
            'Target Plane Direction TI,TJ,TK
            FeatCmd.GetVector(FVECTOR_TYPES.FVECTOR_TARGETPLANE, FDATA_DATASET.FDATA_DATASET_CALC, InputPoint.I, InputPoint.J, InputPoint.K)
            Feature.TI = InputPoint.I
            Feature.TJ = InputPoint.J
            Feature.TK = InputPoint.K
            'Actual Direction I,J,K
            FeatCmd.GetVector(FVECTOR_TYPES.FVECTOR_TARGETPLANE, FDATA_DATASET.FDATA_DATASET_ACTUAL, InputPoint.I, InputPoint.J, InputPoint.K)
            Feature.I = InputPoint.I
            Feature.J = InputPoint.J
            Feature.K = InputPoint.K
            Return Feature
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Prefers the string from GetLMSString and falls back to MdlFunktionen.DongleID; the fallback
    ''' value is read on every call, even when the LMS string is the one returned.
    ''' </summary>
    Public Function GetDongleID(FolderAlleUserSettings As String, Optional MSGBOXInfoString As String = Nothing) As String
        Dim DebugMode As Boolean = True
        Try
            'To Select the right congle in example more Lizenzen
            GetDongleID = Nothing
            Dim DongleID As String = Nothing
            Dim LMS_DongleID As String = Nothing
            DongleID = MdlFunktionen.DongleID(FolderAlleUserSettings, MSGBOXInfoString)
            ' GetLMSString is tried only when PCD.App holds a connection; without one, the
            ' MdlFunktionen.DongleID value is returned.
            If Not PCD.App Is Nothing Then LMS_DongleID = GetLMSString()
            ' DebugMode is always True here, so the second case matches whenever LMS_DongleID is
            ' Nothing. The select therefore returns the LMS string when one was read and the
            ' MdlFunktionen.DongleID value otherwise.
            Select Case IsNothing(LMS_DongleID)
                Case False
                    Return LMS_DongleID
                Case DebugMode
                    Return DongleID
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns whatever PCDVersion gives for the folder and the optional MajorOrMinor selector, or
    ''' Nothing after a logged exception.
    ''' </summary>
    Public Function GetPCDVersion(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            Return PCDVersion(FolderAlleUserSettings, MajorOrMinor)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the same PCDVersion call as GetPCDVersion, so both return the same string for the same
    ''' arguments.
    ''' </summary>
    Public Function GetPCDProcess(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            Return PCDVersion(FolderAlleUserSettings, MajorOrMinor)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return Nothing
    End Function

    Public Function GetLanguageInfoFile(FolderAlleUserSettings As String, Optional MajorOrMinor As String = Nothing) As String
        Try
            ' The folder from PCDLRNLanguageInfoFilePath is joined to the file name by plain
            ' concatenation, so it must already end with a path separator.
            Return PCDLRNLanguageInfoFilePath(FolderAlleUserSettings) & "Language.dat"
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Attaches to a running instance when APPOpen reports one; otherwise it creates one, but only
    ''' if StartPCDMISProcessIfDoesntExists is True. With a version string, the COM class name gets
    ''' the suffix from PCDLRNApplicationExtentionForRegistrie; for example, "2019 R2" selects
    ''' "PCDLRN.Application.14.2". The object is stored in PCD.App and returned after WaitUntilReady
    ''' has returned.
    ''' </summary>
    Public Function PCDMISIsRunning(FolderAlleUserSettings As String, StartPCDMISProcessIfDoesntExists As Boolean, PCDLRNVisible As Boolean, Optional PCDMISVersionForStart As String = Nothing) As PCDLRN.Application
        ' Name of the running method, taken from the current stack frame for the log lines below.
        Dim Methode As String = (New StackTrace).GetFrame(0).GetMethod.Name
        ' The probe data timer (ProbeDataFromResultFile) works in the caller's settings folder.
        sFolderAlleUserSettings = FolderAlleUserSettings
        Try
            If APPOpen(FolderAlleUserSettings, "PCDLRN") = True Then
                Try
                    Select Case PCDMISVersionForStart
                        Case Nothing
                            PCD.App = GetObject(, "PCDLRN.Application")
                        Case Else
                            PCD.App = GetObject(, "PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart))
                    End Select
                    PCD.App.WaitUntilReady(10)
                    Return PCD.App
                Catch ex As Exception
                    If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{Methode}: Error GetObject(PCDLRN)")
                    ' The second attempt repeats the same GetObject once. If it throws again, the
                    ' exception reaches the outer Catch, which logs the stack trace and returns
                    ' Nothing.
                    Select Case PCDMISVersionForStart
                        Case Nothing
                            PCD.App = GetObject(, "PCDLRN.Application")
                        Case Else
                            PCD.App = GetObject(, "PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart))
                    End Select
                    PCD.App.WaitUntilReady(10)
                    Return PCD.App
                End Try
            End If
            Try
                ' Reached only when APPOpen found no running instance; with
                ' StartPCDMISProcessIfDoesntExists False nothing is started and the result is
                ' Nothing.
                Select Case StartPCDMISProcessIfDoesntExists
                    Case False
                        Return Nothing
                    Case True
                        Select Case PCDMISVersionForStart
                            Case Nothing
                                ' Without a version the unversioned class is created. The empty
                                ' second argument creates the object on the local machine.
                                PCD.App = CreateObject("PCDLRN.Application", "")
                            Case Else
                                PCD.App = CreateObject("PCDLRN.Application" & PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings, PCDMISVersionForStart), "")
                        End Select
                        PCD.App.WaitUntilReady(10)
                        Return PCD.App
                    Case Else
                End Select
            Catch ex As Exception
                ' A failed CreateObject or WaitUntilReady returns Nothing here without reaching
                ' the outer Catch, so DebugdateiSchreibenUndSchliessen is not called.
                If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{Methode}: Error CreateObject(PCDLRN)")
                Return Nothing
            End Try
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns a version label into the suffix for the versioned COM class name. The suffix is the
    ''' last two digits of the part before the separator, minus 5, followed by the part after the
    ''' first separator. Cases are tested in order, so a label with a dot never reaches the R cases.
    ''' </summary>
    Public Function PCDLRNApplicationExtentionForRegistrie(FolderAlleUserSettings As String, PCDMISVersionString As String) As String
        Try
            Select Case True
                ' For "2019.1", Right("2019", 2) is "19" and 19 - 5 gives 14, so the result is
                ' ".14.1"; the subtraction binds tighter than &.
                Case PCDMISVersionString.Contains(".") : Return "." & CInt(Right(Split(PCDMISVersionString, ".")(0).Trim, 2)) - 5 & "." & Split(PCDMISVersionString, ".")(1)
                ' "2019 R2" splits on "R" into "2019 " and "2", giving ".14.2". Labels with "MR"
                ' are left to the next case, because splitting them on "R" would leave a trailing
                ' "M" in the year part.
                Case PCDMISVersionString.Contains("R") And Not PCDMISVersionString.Contains("MR") : Return "." & CInt(Right(Split(PCDMISVersionString, "R")(0).Trim, 2)) - 5 & "." & Split(PCDMISVersionString, "R")(1)
                ' "2017 MR1" splits on "MR" into "2017 " and "1", giving ".12.1".
                Case PCDMISVersionString.Contains("MR") : Return "." & CInt(Right(Split(PCDMISVersionString, "MR")(0).Trim, 2)) - 5 & "." & Split(PCDMISVersionString, "MR")(1)
                ' A bare year such as "2020" gives ".15", with no minor part.
                Case Else : Return "." & CInt(Right(PCDMISVersionString.Trim, 2)) - 5
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally
        End Try
        ' Reached when CInt cannot convert the two characters or the label is Nothing. Callers
        ' that append this empty suffix build the unversioned name "PCDLRN.Application".
        Return String.Empty
    End Function

    ''' <summary>
    ''' Connects without starting a new instance, hides the application while it reads, and restores
    ''' its previous visibility before returning. It returns one Probe for each probe with at least
    ''' one tip in the active or newly created part program. With no connection, or on error, it
    ''' returns an empty list.
    ''' </summary>
    Public Function ListOfProbes(FolderAlleUserSettings As String) As List(Of Probe)
        Dim Methode As String = (New StackTrace).GetFrame(0).GetMethod.Name
        PCD.App = PCDMISIsRunning(FolderAlleUserSettings, False, False, Nothing)
        Dim PCDLRNVisible As Boolean = False
        ' The visibility is read before the Try so that both return paths can put it back.
        If Not IsNothing(PCD.App) Then PCDLRNVisible = PCD.App.Visible
        Try
            If IsNothing(PCD.App) = False Then
                PCD.App.Visible = False
                PCD.Parts = PCD.App.PartPrograms
                PCD.Part = PCD.App.ActivePartProgram
                ' Without an active part program, a new one is created at PartProgram.prg in the
                ' settings folder so the probes can still be read; any file already at that path
                ' is deleted first.
                If IsNothing(PCD.Part) Then
                    If File.Exists(FolderAlleUserSettings & "PartProgram.prg") Then File.Delete(FolderAlleUserSettings & "PartProgram.prg")
                    Dim FilenameForRegistry As String = PCD.App.DefaultProbeFile
                    ' The probe file falls back from DefaultProbeFile to the LastProbeFile setting
                    ' read through PCDSettings, then to the same key in the application's
                    ' registry. "PRESET" is the default, and also the value used after any
                    ' exception.
                    If FilenameForRegistry = "" Then
                        Try
                            Dim PCMDSet As New PCDSettings
                            FilenameForRegistry = "PRESET"
                            Dim Result As Boolean = PCMDSet.GetPcdmisSetting(FolderAlleUserSettings, "LOCAL_MACHINE", "USER_Option", "LastProbeFile", FilenameForRegistry)
                            If Result = False Then FilenameForRegistry = PCD.App.GetRegistryString("USER_Option", "LastProbeFile", "PRESET")
                        Catch ex As Exception
                            FilenameForRegistry = "PRESET"
                        End Try
                    End If
                    ' Opens the part program in millimetres, with machine name "OFFLINE" and the
                    ' chosen probe file.
                    PCD.Part = PCD.Parts.Add(FolderAlleUserSettings & "PartProgram.prg", UNITTYPE.MM, "OFFLINE", FilenameForRegistry)
                End If
                If IsNothing(PCD.Part) = False Then
                    PCD.Probes = PCD.Part.Probes
                    PCD.Probes.Visible = False
                    Dim ProbeFilename As String = ""
                    PCD.Cmds = PCD.Part.Commands
                    ' Commands are indexed from 1; the scan stops at the first load-probe command
                    ' and keeps its file name.
                    For iCounter As Integer = 1 To PCD.Cmds.Count
                        PCD.Cmd = PCD.Cmds.Item(iCounter)
                        If PCD.Cmd.IsLoadProbe Then
                            ProbeFilename = PCD.Cmd.GetText(ENUM_FIELD_TYPES.FILE_NAME, 0)
                            Exit For
                        End If
                    Next
                    Dim ListOfProbesTmp As New List(Of Probe)
                    Dim Probe As New Probe
                    For iCounter As Integer = 1 To PCD.Probes.Count
                        PCD.Probe = PCD.Probes.Item(iCounter)
                        Probe.ID = PCD.Probe.Name
                        PCD.Tips = PCD.Probe.Tips
                        Probe.Tips = New List(Of TipParameters)
                        Dim TipParameters As New TipParameters
                        ' Each tip property is read in its own Try, so one failing read falls back
                        ' to "Unknown", "0" or 0.0 without losing the tip's other values.
                        For TipsIndex As Integer = 1 To PCD.Tips.Count
                            PCD.Tip = PCD.Tips.Item(TipsIndex)
                            TipParameters.ID = PCD.Tip.ID
                            TipParameters.NickName = PCD.Tip.Nickname
                            Try
                                TipParameters.CalDate = ConvertDateTimeToCulture(PCD.Tip.Date, "en-US", "en-US")
                            Catch ex As Exception
                                TipParameters.CalDate = "Unknown"
                            End Try
                            Try
                                TipParameters.CalTime = PCD.Tip.Time
                            Catch ex As Exception
                                TipParameters.CalTime = "Unknown"
                            End Try
                            Try
                                TipParameters.Diameter = PCD.Tip.diam.ToString
                            Catch ex As Exception
                                TipParameters.Diameter = "0"
                            End Try
                            TipParameters.Diam = New Diameters
                            Try
                                TipParameters.Diam.Nominal = PCD.Tip.diam
                            Catch ex As Exception
                                TipParameters.Diam.Nominal = 0.0
                            End Try
                            Try
                                ' The actual diameter adds twice PrbRdv to MeasDiam; for example,
                                ' MeasDiam 3.996 and PrbRdv 0.002 give 3.996 + 0.004 = 4.000.
                                TipParameters.Diam.Actual = PCD.Tip.MeasDiam + (2.0 * PCD.Tip.PrbRdv)
                            Catch ex As Exception
                                TipParameters.Diam.Actual = 0.0
                            End Try


                            TipParameters.Offsets = New Offset
                            Try
                                TipParameters.Offsets.X = PCD.Tip.XYZ.X
                            Catch ex As Exception
                                TipParameters.Offsets.X = 0.0
                            End Try
                            Try
                                TipParameters.Offsets.Y = PCD.Tip.XYZ.Y
                            Catch ex As Exception
                                TipParameters.Offsets.Y = 0.0
                            End Try
                            Try
                                TipParameters.Offsets.Z = PCD.Tip.XYZ.Z
                            Catch ex As Exception
                                TipParameters.Offsets.Z = 0.0
                            End Try
                            Probe.Tips.Add(TipParameters)
                        Next
                        ' Probes without tips are left out of the returned list.
                        If Probe.Tips.Count > 0 Then ListOfProbesTmp.Add(Probe)
                    Next
                    For JWCounter As Integer = 1 To PCD.Probes.Count
                        PCD.Probe = PCD.Probes.Item(JWCounter)
                        If PCD.Probe.Name = ProbeFilename Then
                            Exit For
                        End If
                    Next
                    ' The PCD tip and probe references are cleared, and the caller's visibility is
                    ' restored before the list is returned.
                    PCD.Tip = Nothing
                    PCD.Tips = Nothing
                    PCD.Probe = Nothing
                    PCD.Probes = Nothing
                    PCD.App.Visible = PCDLRNVisible
                    Return ListOfProbesTmp
                End If
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        ' Reached when there is no connection, no part program could be created, or an exception
        ' occurred. If PCD.App is Nothing, the property access throws, and only a debug-mode log
        ' line is written before the empty list is returned.
        Try
            PCD.App.Visible = PCDLRNVisible
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{Methode}: Error set PCDVisible")
        End Try
        Return New List(Of Probe)
    End Function

    ''' <summary>
    ''' Returns the name and value of a trace-field command, but only when AccessCode equals the
    ''' exact string tested below and Cmmd is a trace field. Any other input gives a new, empty
    ''' ClassTracefield.
    ''' </summary>
    Public Function TraceFieldCommand(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, Optional CommandIndex As Integer = -1, Optional AccessCode As String = "-1") As ClassTracefield
        Try
            Select Case AccessCode
                Case Is = "TRACEFIELD180464"
                    Select Case Cmmd.IsTraceField
                        Case True
                            Dim Result As New ClassTracefield
                            Dim pTraceField As TRACEFIELD = Cmmd.TraceFieldCommand
                            Result.Name = pTraceField.Name
                            Result.Value = pTraceField.Value
                            Result.DimensionNumber = iDimensionCounter + 1
                            Return Result
                    End Select
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return New ClassTracefield
    End Function

    ''' <summary>
    ''' Returns the comment's type, its lines and a dimension number, but only when AccessCode
    ''' matches and Cmmd is a comment. Otherwise, or after a logged exception, it returns a new,
    ''' empty ClassComment.
    ''' </summary>
    Public Function CommentCommand(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, Optional CommandIndex As Integer = -1, Optional AccessCode As String = "-1") As ClassComment
        Try
            Select Case AccessCode
                Case Is = "COMMENT180464"
                    Select Case Cmmd.IsComment
                        Case True
                            Dim Result As New ClassComment
                            Dim pComment As COMMENT = Cmmd.CommentCommand
                            Select Case pComment.CommentType
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_REPORT
                                    Result.Typ = "Report"
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                                    Result.Typ = "Documentation"
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_INPUT
                                    Result.Typ = "Input"
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_OPER
                                    Result.Typ = "Oper"
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_READOUT
                                    Result.Typ = "Readout"
                                Case ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_YESNO
                                    Result.Typ = "YesNo"
                            End Select
                            Dim CommentList As New List(Of String)
                            Dim iCounterCommentLine As Integer = 0
                            ' Lines are read from index 1 upward, and reading stops at the first
                            ' line that comes back empty, so a comment with no text gives an empty
                            ' list.
                            Do While True
                                iCounterCommentLine = iCounterCommentLine + 1
                                Select Case pComment.GetLine(iCounterCommentLine)
                                    Case Is = ""
                                        Exit Do
                                    Case Else
                                        CommentList.Add(pComment.GetLine(iCounterCommentLine))
                                End Select
                            Loop
                            ' A comment type not listed above keeps the enum member name.
                            If Result.Typ Is Nothing Then Result.Typ = pComment.CommentType.ToString
                            Result.Zeilen = CommentList
                            Result.DimensionNumber = iDimensionCounter + 1
                            ' Setting the function name and leaving with Exit Function returns
                            ' Result and skips the empty fallback below.
                            CommentCommand = Result
                            Exit Function
                    End Select
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return New ClassComment
    End Function
    ''' <summary>
    ''' Toggle values count from 1, and 0 means no choice. The toggle string is split on "|" and
    ''' entry value - 1 is returned; for example, "NO|YES" with value 2 gives "YES". A value beyond
    ''' the entries throws, is logged, and gives String.Empty.
    ''' </summary>
    Private Function GetShowedStringValue(FolderAlleUserSettings As String, ByVal PCDCommand As PCDLRN.Command, ByVal CommandEnum As PCDLRN.ENUM_FIELD_TYPES, ByVal CommandIndex As Integer) As String
        Try
            Select Case PCDCommand.GetToggleValue(CommandEnum, CommandIndex)
                Case 0 : Return String.Empty
                Case Else
                    Dim ReturnString() As String = Split(PCDCommand.GetToggleString(CommandEnum, CommandIndex), "|")
                    Return ReturnString(PCDCommand.GetToggleValue(CommandEnum, CommandIndex) - 1)
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        Finally

        End Try
        Return String.Empty 'Fehler
    End Function


End Class
