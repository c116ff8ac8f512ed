' Finds which numbered PCDLRN release registered the application class, turns measurement
' dimension types into text labels, refuses to start one of several related tools while a
' conflicting one is running, makes sure named assignment variables exist in the active part
' program, and releases the held COM references. The variable check and the release both work on
' the shared PCD holder (App, Parts, Part, Cmds, Cmd and further objects). The variable helpers
' share the class field ListOfExistingVariables, which VariablesAreExistingInsideOfPartProgram
' resets before each scan. Every caught exception is passed with its stack trace to
' DebugdateiSchreibenUndSchliessen and turned into a neutral return value instead of being
' rethrown.
Imports System.Runtime.InteropServices

Partial Public Class PCDMIS

#Region "Check PCDMIS Version"
    ''' <summary>
    ''' Reads the CLSID registered under the version-independent ProgID, then walks the versioned
    ''' ProgIDs from 8.0 to 50.2 and returns the first whose CLSID matches. With GetVersionString
    ''' False the raw "major.minor" text is returned. Otherwise it is turned into a year label:
    ''' because &amp; binds looser than +, 20 &amp; VersionID + 5 yields "20" &amp; (VersionID + 5),
    ''' so 9.2 becomes "2014 MR2", 13.1 becomes "2018 R1", and 16.0 becomes "2021.0".
    ''' </summary>
    Public Function GetLastUsedPCDMISVersion(FolderAlleUserSettings As String, Optional GetVersionString As Boolean = True) As String
        Try
            ' Registry.GetValue returns the supplied default when the value is missing and Nothing
            ' when the key itself is missing, so the first Case covers both ways of not being
            ' registered.
            Dim USDir As String = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application\CLSID", "", "No reg key")
            Dim AktUSDir As String

            Select Case USDir
                Case "No reg key", Nothing
                    Return String.Empty
                Case Else
                    ' Majors ascend and minors run 0 to 2 inside each major, so if several
                    ' versioned keys share the CLSID the lowest version wins.
                    For VersionID = 8 To 50
                        For MinorVersionID = 0 To 2
                            AktUSDir = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application." & VersionID & "." & MinorVersionID & "\CLSID", "", "No reg key")
                            If USDir = AktUSDir Then
                                If GetVersionString = False Then
                                    Return VersionID & "." & MinorVersionID
                                Else
                                    Select Case True
                                        ' Majors 8 to 11 map to years 2013 to 2016, with a nonzero
                                        ' minor shown as " MR" plus the minor; a minor of 0 gives
                                        ' only the year, e.g. 10.0 gives "2015".
                                        Case VersionID >= 8 And VersionID <= 11
                                            '2013-2016 Version
                                            If MinorVersionID = 0 Then
                                                Return 20 & VersionID + 5
                                            Else
                                                Return 20 & VersionID + 5 & " MR" & MinorVersionID
                                            End If
                                        ' Majors 12 to 15 map to years 2017 to 2020, with a
                                        ' nonzero minor shown as " R" plus the minor, e.g. 15.2
                                        ' gives "2020 R2".
                                        Case VersionID >= 12 And VersionID <= 15
                                            '2017-2020 Version
                                            If MinorVersionID = 0 Then
                                                Return 20 & VersionID + 5
                                            Else
                                                Return 20 & VersionID + 5 & " R" & MinorVersionID
                                            End If
                                        ' From major 16 on, the minor is always appended after a
                                        ' dot, even when it is 0.
                                        Case Else
                                            Return 20 & VersionID + 5 & "." & MinorVersionID
                                    End Select
                                End If
                            End If
                        Next
                    Next
                    ' The CLSID exists but matches no versioned key in the scanned range.
                    Return String.Empty
            End Select
        Catch ex As Exception
            ' An empty string is also the not-registered result, so callers cannot tell a registry
            ' failure from a missing installation.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Get DimeType Identifikation String"
    ''' <summary>
    ''' Maps the dimension type of a command to a fixed label. Most labels copy the enum name, but
    ''' DISTANCE and ANGLE get a "3D_" prefix, the 2D variants get a "2D_" prefix, TIR becomes
    ''' "RUNOUT", TCR becomes "CIRCULAR_RUNOUT", UNKNOWN_NOMINAL becomes "KEYIN", and the SYSC
    ''' temperature types lose their prefix. Any other value gives "UNKNOWN DIMENSION TYPE".
    ''' </summary>
    Private Function DimType(ByVal Ecmd As PCDLRN.Command) As String
        Select Case Ecmd.Type
            Case PCDLRN.DIMTYPE.X_LOCATION : Return "X_LOCATION"
            Case PCDLRN.DIMTYPE.Y_LOCATION : Return "Y_LOCATION"
            Case PCDLRN.DIMTYPE.Z_LOCATION : Return "Z_LOCATION"
            Case PCDLRN.DIMTYPE.D_LOCATION : Return "D_LOCATION"
            Case PCDLRN.DIMTYPE.R_LOCATION : Return "R_LOCATION"
            Case PCDLRN.DIMTYPE.A_LOCATION : Return "A_LOCATION"
            Case PCDLRN.DIMTYPE.T_LOCATION : Return "T_LOCATION"
            Case PCDLRN.DIMTYPE.PR_LOCATION : Return "PR_LOCATION"
            Case PCDLRN.DIMTYPE.PA_LOCATION : Return "PA_LOCATION"
            Case PCDLRN.DIMTYPE.V_LOCATION : Return "V_LOCATION"
            Case PCDLRN.DIMTYPE.L_LOCATION : Return "L_LOCATION"
            Case PCDLRN.DIMTYPE.PD_LOCATION : Return "PD_LOCATION"
            Case PCDLRN.DIMTYPE.RT_LOCATION : Return "RT_LOCATION"
            Case PCDLRN.DIMTYPE.S_LOCATION : Return "S_LOCATION"
            Case PCDLRN.DIMTYPE.RS_LOCATION : Return "RS_LOCATION"
            Case PCDLRN.DIMTYPE.H_LOCATION : Return "H_LOCATION"
            Case PCDLRN.DIMTYPE.FLATNESS_LOCATION : Return "FLATNESS_LOCATION"
            Case PCDLRN.DIMTYPE.ROUNDNESS_LOCATION : Return "ROUNDNESS_LOCATION"
            Case PCDLRN.DIMTYPE.STRAIGHTNESS_LOCATION : Return "STRAIGHTNESS_LOCATION"
            Case PCDLRN.DIMTYPE.STRAIGHTNESS : Return "STRAIGHTNESS"
            Case PCDLRN.DIMTYPE.CIRCULARITY : Return "CIRCULARITY"
            Case PCDLRN.DIMTYPE.FLATNESS : Return "FLATNESS"
            Case PCDLRN.DIMTYPE.PERPENDICULARITY : Return "PERPENDICULARITY"
            Case PCDLRN.DIMTYPE.PARALLELISM : Return "PARALLELISM"
            Case PCDLRN.DIMTYPE.PROFILE : Return "PROFILE"
            Case PCDLRN.DIMTYPE.DISTANCE : Return "3D_DISTANCE"
            Case PCDLRN.DIMTYPE.DISTANCE_2D : Return "2D_DISTANCE"
            Case PCDLRN.DIMTYPE.ANGLE : Return "3D_ANGLE"
            Case PCDLRN.DIMTYPE.ANGLE_2D : Return "2D_ANGLE"
            Case PCDLRN.DIMTYPE.TIR : Return "RUNOUT"
            Case PCDLRN.DIMTYPE.CONCENTRICITY : Return "CONCENTRICITY"
            Case PCDLRN.DIMTYPE.ANGULARITY : Return "ANGULARITY"
            Case PCDLRN.DIMTYPE.UNKNOWN_NOMINAL : Return "KEYIN"
            Case PCDLRN.DIMTYPE.COAXIALITY : Return "COAXIALITY"
            Case PCDLRN.DIMTYPE.SYMMETRY : Return "SYMMETRY"
            Case PCDLRN.DIMTYPE.CYLINDRICITY : Return "CYLINDRICITY"
            Case PCDLRN.DIMTYPE.TCR : Return "CIRCULAR_RUNOUT"
            Case PCDLRN.DIMTYPE.PROFILE_LINE : Return "PROFILE_LINE"
            Case PCDLRN.DIMTYPE.START_ROUGHNESS : Return "START_ROUGHNESS"
            Case PCDLRN.DIMTYPE.ROUGHNESS : Return "ROUGHNESS"
            Case PCDLRN.DIMTYPE.TRUE_X_LOCATION : Return "TRUE_X_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_Y_LOCATION : Return "TRUE_Y_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_Z_LOCATION : Return "TRUE_Z_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_DD_LOCATION : Return "TRUE_DD_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_DF_LOCATION : Return "TRUE_DF_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_PR_LOCATION : Return "TRUE_PR_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_PA_LOCATION : Return "TRUE_PA_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_DIAM_LOCATION : Return "TRUE_DIAM_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_LD_LOCATION : Return "TRUE_LD_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_WD_LOCATION : Return "TRUE_WD_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_LF_LOCATION : Return "TRUE_LF_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_WF_LOCATION : Return "TRUE_WF_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_D1_LOCATION : Return "TRUE_D1_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_D2_LOCATION : Return "TRUE_D2_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_D3_LOCATION : Return "TRUE_D3_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_FLATNESS_LOCATION : Return "TRUE_FLATNESS_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_ROUNDNESS_LOCATION : Return "TRUE_ROUNDNESS_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_STRAIGHTNESS_LOCATION : Return "TRUE_STRAIGHTNESS_LOCATION"
            Case PCDLRN.DIMTYPE.TRUE_LOCATION : Return "TRUE_LOCATION"
            Case PCDLRN.DIMTYPE.SYSC_READ_TEMPERATURE : Return "READ_TEMPERATURE"
            Case PCDLRN.DIMTYPE.SYSC_TEMP_COMP_X_TEMPERATURE : Return "X_TEMPERATURE"
            Case PCDLRN.DIMTYPE.SYSC_TEMP_COMP_Y_TEMPERATURE : Return "Y_TEMPERATURE"
            Case PCDLRN.DIMTYPE.SYSC_TEMP_COMP_Z_TEMPERATURE : Return "Z_TEMPERATURE"
            Case PCDLRN.DIMTYPE.SYSC_TEMP_COMP_PART_TEMPERATURE : Return "PART_TEMPERATURE"
            ' VIRTUAL_GAGE_DISTANCE and VIRTUAL_GAGE_DISTANCE2 both give "DISTANCE_GAGE", so the
            ' label cannot be turned back into a single type.
            Case PCDLRN.DIMTYPE.VIRTUAL_GAGE_DISTANCE : Return "DISTANCE_GAGE"
            Case PCDLRN.DIMTYPE.VIRTUAL_GAGE_THICKNESS : Return "THICKNESS_GAGE"
            Case PCDLRN.DIMTYPE.VIRTUAL_GAGE_DISTANCE2 : Return "DISTANCE_GAGE"
            Case Else : Return "UNKNOWN DIMENSION TYPE"
        End Select
    End Function
#End Region

#Region "Check If Application Is Startable & If other dependent applications are already running"
    ''' <summary>
    ''' Returns False, after calling InfoApplicationCouldNotBeStarted with the blocking name, when
    ''' the requested tool is already running or when a tool from its conflict list is running.
    ''' Checks stop at the first hit. An ID outside the six known names gets only the self check.
    ''' </summary>
    Public Function ApplicationCanBeStart(ApplicationProcesID As String) As Boolean
        Try
            ' The self check passes 2 to ProcessGestartet, while every conflict check below passes
            ' 1.
            If ProcessGestartet(ApplicationProcesID, 2) = True Then
                'Process is Already Running Terminate Function 
                InfoApplicationCouldNotBeStarted(ApplicationProcesID)
                Return False
            End If
            ' "CMM Check", the Inspection Planer, the Operator Interface and the Pallet Manager
            ' conflict with all five other tools. Welnovia_CMM_Supervisor and "PCDMIS_Preset &
            ' Measure" do not list each other, so those two can run together.
            Select Case ApplicationProcesID
                Case "CMM Check"
                    If ProcessGestartet("Welnovia_CMM_Supervisor", 1) = True Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS-Operator Interface", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "Welnovia_CMM_Supervisor"
                    If ProcessGestartet("CMM Check", 1) = True Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS-Operator Interface", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_Preset & Measure"
                    If ProcessGestartet("CMM Check", 1) = True Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS-Operator Interface", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_Preset & Measure-Inspection Planer"
                    If ProcessGestartet("CMM Check", 1) = True Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    End If
                    If ProcessGestartet("Welnovia_CMM_Supervisor", 1) = True Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS-Operator Interface", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS-Operator Interface"
                    If ProcessGestartet("CMM Check", 1) = True Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    End If
                    If ProcessGestartet("Welnovia_CMM_Supervisor", 1) = True Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_To_Pallet_Manager"
                    If ProcessGestartet("CMM Check", 1) = True Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    End If
                    If ProcessGestartet("Welnovia_CMM_Supervisor", 1) = True Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    End If
                    If ProcessGestartet("PCDMIS-Operator Interface", 1) = True Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
            End Select
            Return True
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
            Return True
        End Try
    End Function
#End Region

#Region "Check If Variable Do Exists Inside Of Part Program"
    ''' <summary>
    ''' Attaches to a running PCDLRN application, or starts one, and scans the active part program
    ''' for flow-control commands whose assigned name matches a requested ID. If
    ''' WriteVariablesIfDoesntExist is set, it adds each missing name as an assignment command. When
    ''' no part program is active, no Return statement is reached, so the Boolean default False is
    ''' returned.
    ''' </summary>
    Public Function VariablesAreExistingInsideOfPartProgram(FolderAlleUserSettings As String, ListOfVariablesID As List(Of String), WriteVariablesIfDoesntExist As Boolean, Optional CheckUntilCommandIndex As Integer = -1, Optional InsertMissingVariablesAfter As Boolean = True) As Boolean
        'Function Returns True If All Variables Exists or variables was written
        'Function Returns False If Not all variables written or not found !!!
        Dim iMaxCmds As Integer
        Try
            Try
                ' GetObject with an empty path attaches to an already running instance and throws
                ' if none is running; the CreateObject fallback then starts a new one.
                PCD.App = GetObject("", "PCDLRN.Application")
            Catch
                Try
                    PCD.App = CreateObject("PCDLRN.Application", "")
                Catch ex As Exception
                    PCD.App = Nothing
                End Try
            End Try
            If IsNothing(PCD.App) = False Then
                ' Resets the shared list so that names found in an earlier call do not count as
                ' present now.
                ListOfExistingVariables = New List(Of Variables)
                Dim SearchVariableName As String = String.Empty 'Like VariablenID, #LASTREALIST# etc.
                PCD.Parts = PCD.App.PartPrograms
                PCD.Part = PCD.App.ActivePartProgram
                If IsNothing(PCD.Part) = False Then
                    PCD.Cmds = PCD.Part.Commands
                    ' -1 scans every command. A larger limit is capped at the command count, so a
                    ' limit of 100 with 40 commands scans 1 to 40. A limit of 0 or another
                    ' negative value skips the scan, so every requested name counts as missing.
                    Select Case CheckUntilCommandIndex
                        Case -1 : iMaxCmds = PCD.Cmds.Count
                        Case Else
                            If CheckUntilCommandIndex > PCD.Cmds.Count Then
                                iMaxCmds = PCD.Cmds.Count
                            Else
                                iMaxCmds = CheckUntilCommandIndex
                            End If
                    End Select
                    Dim CommandRowNr As Integer = 1
                    ' Commands are read from index 1 up to iMaxCmds. The scan stops early once no
                    ' requested name is missing.
                    Do Until CommandRowNr > iMaxCmds Or CreateListOfNotExistingVariables(ListOfVariablesID).Count = 0 'If we already found all Variables than exit
                        PCD.Cmd = PCD.Cmds.Item(CommandRowNr)
                        If PCD.Cmd.IsFlowControl Then 'Find all Flowcontrol Variables (o.k becuase User Variables could only created Inside and Outside Of AutoExec)
                            ' The left side of the expression is the name being assigned, which is
                            ' compared as-is against the requested IDs.
                            SearchVariableName = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                            ' Commands are visited in ascending order, so the found entries are
                            ' ordered by CommandIndex: element 0 is the earliest match and the
                            ' last element is the latest. A name assigned twice can be recorded
                            ' twice.
                            ListOfExistingVariables = CreateListOfExistingVariables(ListOfVariablesID, SearchVariableName, CommandRowNr)
                        End If
                        CommandRowNr += 1
                    Loop
                    Dim ListOfNotExistingVariables As New List(Of String)
                    ListOfNotExistingVariables = CreateListOfNotExistingVariables(ListOfVariablesID)
                    If ListOfNotExistingVariables.Count <> 0 Then
                        If WriteVariablesIfDoesntExist = True Then
                            For i As Integer = 0 To ListOfNotExistingVariables.Count - 1
                                ' Chooses the insertion point. With no matches, it inserts after
                                ' command 1. With matches and InsertMissingVariablesAfter False,
                                ' it inserts after the command just before the first match; with
                                ' True, it inserts after the last match. For example, with matches
                                ' at commands 5 and 9, False inserts after 4 and True inserts
                                ' after 9.
                                Select Case ListOfExistingVariables.Count
                                    Case 0 'Does not Matter if Variable exists or not. If non of our variables exists in PCDMIS write after Autoexec Start Command
                                        PCD.Cmd = PCD.Cmds.Item(1)
                                        PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                    Case Else 'If Variable Exists
                                        Select Case InsertMissingVariablesAfter
                                            Case False
                                                PCD.Cmd = PCD.Cmds.Item(ListOfExistingVariables(0).CommandIndex - 1)
                                                PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                            Case True
                                                PCD.Cmd = PCD.Cmds.Item(ListOfExistingVariables(ListOfExistingVariables.Count - 1).CommandIndex)
                                                PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                        End Select
                                End Select
                                Dim sStringStatus As String = ""
                                PCD.Cmds = PCD.Part.Commands
                                ' Adds the assignment command at the insertion point set above.
                                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, True)
                                PCD.Cmd.Marked = True
                                ' The name is written as the destination expression. The source
                                ' expression is set to a pair of quote characters, which is an
                                ' empty text literal.
                                sStringStatus = PCD.Cmd.PutText(ListOfNotExistingVariables(i), PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, 0).ToString
                                sStringStatus = PCD.Cmd.SetExpression("""""", PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, 0).ToString
                                PCD.Cmd.ReDraw()
                            Next
                            ' This result does not depend on the PutText and SetExpression status
                            ' values, which are only stored in sStringStatus.
                            Return True 'Return True because all missing variables are written succesfully
                        Else
                            ' Missing names were found but writing was not requested, so False
                            ' reports that they are still absent.
                            Return False ' Return False because not all missing variables are writen succesfully
                        End If
                    Else
                        Return True 'Return True because no missing variables are found
                    End If
                End If
            Else
                ' No application object could be obtained by either attaching or creating.
                Return False
            End If
        Catch ex As Exception
            ' A COM failure at any step, including partway through inserting, is logged and
            ' reported as False. Commands added before the failure stay in the part program.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the requested IDs that have no entry of the same name in ListOfExistingVariables, in
    ''' request order. For example, a request of A, B, C with only B found gives A, C. A duplicated
    ''' missing ID appears twice. On an exception it returns an empty list, which the caller reads
    ''' as nothing missing.
    ''' </summary>
    Private Function CreateListOfNotExistingVariables(ListOfVariablesID As List(Of String)) As List(Of String)
        Try
            Dim ListOfNotExistingVariables As New List(Of String)
            Dim VarExists As Boolean
            For varNr = 0 To ListOfVariablesID.Count - 1
                VarExists = False
                For Varcount = 0 To ListOfExistingVariables.Count - 1
                    If ListOfVariablesID(varNr) = ListOfExistingVariables(Varcount).Name Then VarExists = True
                Next
                If VarExists = False Then ListOfNotExistingVariables.Add(ListOfVariablesID(varNr))
            Next
            Return ListOfNotExistingVariables
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' When VariablelID equals one of the requested IDs, adds one entry holding that name and the
    ''' command index to the shared list and stops at the first match. Without a match the list is
    ''' left unchanged. The shared list itself is returned, so the caller's assignment keeps the
    ''' same instance.
    ''' </summary>
    Private Function CreateListOfExistingVariables(ListOfVariablesID As List(Of String), VariablelID As String, CurrentCommandIndex As Integer) As List(Of Variables)
        ' Extract all Flowcontrol command until All Flowcontrol command is collected or till the end of part program
        Try
            Dim VarInfo As Variables = Nothing
            For VarID = 0 To ListOfVariablesID.Count - 1
                If VariablelID = ListOfVariablesID(VarID) Then 'Check if Flowcontrol command was created from App
                    VarInfo = New Variables
                    With VarInfo
                        .Exists = True
                        .Name = VariablelID
                        .CommandIndex = CurrentCommandIndex
                    End With
                    ListOfExistingVariables.Add(VarInfo)
                    Return ListOfExistingVariables
                End If
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        ' Also reached after a logged exception, so the caller always gets the shared list back.
        Return ListOfExistingVariables
    End Function
#End Region

#Region "Release PCDMIS Objects"
    ''' <summary>
    ''' Releases the held COM objects child-first: dimension command, Com, probes, probe, tips, tip,
    ''' events, command, commands, part and parts. It then optionally quits the application,
    ''' releases it, and blocks for 3000 ms before returning True. If PCD.App is already Nothing, no
    ''' field is touched, including child references.
    ''' </summary>
    Public Function ReleasePCDMISObjects(FolderAlleUserSettings As String, QuitPCDMIS As Boolean, ByRef Objects As PcdComObjects) As Boolean
        Try
            If IsNothing(PCD.App) = False Then
                ' Each field is set to Nothing right after its release, so a second call skips it
                ' instead of releasing the same wrapper again.
                If IsNothing(PCD.DimCmd) = False Then Marshal.ReleaseComObject(PCD.DimCmd)
                If IsNothing(PCD.DimCmd) = False Then PCD.DimCmd = Nothing
                If IsNothing(PCD.Com) = False Then Marshal.ReleaseComObject(PCD.Com)
                If IsNothing(PCD.Com) = False Then PCD.Com = Nothing
                If IsNothing(PCD.Probes) = False Then Marshal.ReleaseComObject(PCD.Probes)
                If IsNothing(PCD.Probes) = False Then PCD.Probes = Nothing
                If IsNothing(PCD.Probe) = False Then Marshal.ReleaseComObject(PCD.Probe)
                If IsNothing(PCD.Probe) = False Then PCD.Probe = Nothing
                If IsNothing(PCD.Tips) = False Then Marshal.ReleaseComObject(PCD.Tips)
                If IsNothing(PCD.Tips) = False Then PCD.Tips = Nothing
                If IsNothing(PCD.Tip) = False Then Marshal.ReleaseComObject(PCD.Tip)
                If IsNothing(PCD.Tip) = False Then PCD.Tip = Nothing
                If IsNothing(PCD.Events) = False Then Marshal.ReleaseComObject(PCD.Events)
                If IsNothing(PCD.Events) = False Then PCD.Events = Nothing
                If IsNothing(PCD.Cmd) = False Then Marshal.ReleaseComObject(PCD.Cmd)
                If IsNothing(PCD.Cmd) = False Then PCD.Cmd = Nothing
                If IsNothing(PCD.Cmds) = False Then Marshal.ReleaseComObject(PCD.Cmds)
                If IsNothing(PCD.Cmds) = False Then PCD.Cmds = Nothing
                If IsNothing(PCD.Part) = False Then Marshal.ReleaseComObject(PCD.Part)
                If IsNothing(PCD.Part) = False Then PCD.Part = Nothing
                If IsNothing(PCD.Parts) = False Then Marshal.ReleaseComObject(PCD.Parts)
                If IsNothing(PCD.Parts) = False Then PCD.Parts = Nothing
                ' A failure in Quit is swallowed so that the application reference is still
                ' released below.
                Try
                    If QuitPCDMIS = True And IsNothing(PCD.App) = False Then PCD.App.Quit()
                Catch ex As Exception

                End Try
                ' The application is released last, after every object obtained through it.
                If IsNothing(PCD.App) = False Then Marshal.ReleaseComObject(PCD.App)
                If IsNothing(PCD.App) = False Then PCD.App = Nothing
                ' The caller waits three seconds on every path that had an application object,
                ' whether or not Quit was requested.
                Threading.Thread.Sleep(3000)
            End If
            Return True
        Catch ex As Exception
            ' An exception stops the remaining releases, so later fields keep their references,
            ' and False is returned.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return False
        End Try
    End Function
#End Region

End Class
