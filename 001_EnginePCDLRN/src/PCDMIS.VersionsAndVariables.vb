' Reads the PC-DMIS automation class registrations from the registry to list installed versions
' and to find the one registered last, turns dimension type codes into names, decides whether one
' of several related applications may start while others run, and checks the active part program
' for assignment variables, adding missing ones. The variable check talks to PC-DMIS through the
' PCD holder's App, Part, Cmds and Cmd members. It keeps its matches in the class field
' ListOfExistingVariables, which it resets before scanning, CreateListOfExistingVariables fills
' and CreateListOfNotExistingVariables reads. Errors pass their stack trace to
' DebugdateiSchreibenUndSchliessen and yield an empty or fallback result.
Partial Public Class PCDMIS
#Region "Variables"
#End Region

#Region "Functions"
    ''' <summary>
    ''' This function will return you list of all installed versions with the related CLSIDs from the registry
    ''' </summary>
    ''' <param name="FolderAlleUserSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListOfInstalledPCDMISVersionsWithCLSIDs(ByVal FolderAlleUserSettings As String) As List(Of PCDInformations)
        Try
            Dim ListOfInstalledPCDMISVersion As New List(Of PCDInformations)
            Dim PCDInformationen As New PCDInformations
            Dim MainVersion As Integer
            Dim ReleaseID As Integer

            ' Probes every combination of main version 8 to 150 and release 0 to 20 as a versioned
            ' ProgID under HKEY_CLASSES_ROOT, adding an entry for each key that has a CLSID, in
            ' ascending version order.
            For MainVersion = 8 To 150
                PCDInformationen = New PCDInformations
                For ReleaseID = 0 To 20
                    ' GetValue returns the default "No reg key" when the key exists without a
                    ' default value, and Nothing when the key itself is missing, so both cases are
                    ' tested below.
                    PCDInformationen.CLSID = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application." & MainVersion & "." & ReleaseID & "\CLSID", "", "No reg key")

                    If Not PCDInformationen.CLSID = "No reg key" And Not IsNothing(PCDInformationen.CLSID) Then
                        Select Case MainVersion
                            Case 8 To 11
                                If Not ReleaseID = 0 Then
                                Else
                                    ' Release 0 carries only the year, with 5 added to the main
                                    ' version before concatenation: main 10 gives "20" & 15 =
                                    ' "2015". Exit Select skips the MR label below.
                                    PCDInformationen.Version = "20" & MainVersion + 5
                                    ListOfInstalledPCDMISVersion.Add(PCDInformationen)
                                    Exit Select
                                End If
                                ' Nonzero releases of main versions 8 to 11 get an MR suffix, e.g.
                                ' 10.1 becomes "2015 MR1".
                                PCDInformationen.Version = "20" & MainVersion + 5 & " MR" & ReleaseID
                                ListOfInstalledPCDMISVersion.Add(PCDInformationen)
                            Case 12 To 15
                                If Not ReleaseID = 0 Then
                                Else
                                    PCDInformationen.Version = "20" & MainVersion + 5
                                    ListOfInstalledPCDMISVersion.Add(PCDInformationen)
                                    Exit Select
                                End If
                                ' Main versions 12 to 15 use an R suffix instead, e.g. 13.2
                                ' becomes "2018 R2", while 13.0 is just "2018".
                                PCDInformationen.Version = "20" & MainVersion + 5 & " R" & ReleaseID
                                ListOfInstalledPCDMISVersion.Add(PCDInformationen)
                            Case Else
                                ' From main version 16 on, the release is appended with a dot,
                                ' including release 0: 16.0 gives "2021.0" and 17.1 gives
                                ' "2022.1".
                                PCDInformationen.Version = "20" & MainVersion + 5 & "." & ReleaseID
                                ListOfInstalledPCDMISVersion.Add(PCDInformationen)
                        End Select
                    End If
                Next
            Next

            Return ListOfInstalledPCDMISVersion

        Catch ex As Exception
            ' An exception discards what was collected so far; the caller gets an empty list, the
            ' same result as when no version is found.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return New List(Of PCDInformations)
        End Try
    End Function
    ''' <summary>
    ''' This function tries to get the last used version of PC-DMIS
    ''' </summary>
    ''' <param name="FolderAlleUserSettings"></param>
    ''' <param name="GetVersionString">If true you will get a version string like 2015 MR1 otherwise you will get the main and release version like 10.1 for 2015 MR1</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastUsedPCDMISVersion(ByVal FolderAlleUserSettings As String, Optional ByVal GetVersionString As Boolean = True) As String
        Try
            Dim LastUsedCLSID As String
            Dim DetectedRegKeyCLSID As String
            Dim MainVersion As Integer
            Dim ReleaseID As Integer

            ' The unversioned ProgID holds the CLSID currently registered for PCDLRN.Application;
            ' it is matched against the versioned ProgIDs below to recover the version.
            LastUsedCLSID = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application\CLSID", "", "No reg key")

            Select Case LastUsedCLSID
                ' A missing key yields Nothing, and because VB string comparison treats Nothing
                ' like an empty string, an empty default value also ends here with String.Empty.
                Case "No reg key", Nothing
                    Return String.Empty
                Case Else
            End Select

            ' This scan is narrower than the installed-versions list: only main versions 8 to 50
            ' and releases 0 to 2 are tried, so a CLSID registered under a higher release gives
            ' String.Empty. The first matching key in ascending order wins.
            For MainVersion = 8 To 50
                For ReleaseID = 0 To 2
                    DetectedRegKeyCLSID = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application." & MainVersion & "." & ReleaseID & "\CLSID", "", "No reg key")
                    ' A missing versioned key returns Nothing, which never equals the non-empty
                    ' CLSID read above, so absent combinations are skipped.
                    If Not LastUsedCLSID = DetectedRegKeyCLSID Then Continue For

                    Select Case GetVersionString
                        Case False
                            ' The raw form joins the two numbers, e.g. main 10 release 1 gives
                            ' "10.1".
                            Return MainVersion & "." & ReleaseID
                        Case True
                            ' Labels follow the same scheme as
                            ' GetListOfInstalledPCDMISVersionsWithCLSIDs: "10.1" becomes "2015
                            ' MR1", "13.0" becomes "2018" and "16.2" becomes "2021.2".
                            Select Case MainVersion
                                Case 8 To 11
                                    If Not ReleaseID = 0 Then
                                    Else
                                        Return "20" & MainVersion + 5
                                    End If
                                    Return "20" & MainVersion + 5 & " MR" & ReleaseID
                                Case 12 To 15
                                    If Not ReleaseID = 0 Then
                                    Else
                                        Return "20" & MainVersion + 5
                                    End If
                                    Return "20" & MainVersion + 5 & " R" & ReleaseID
                                Case Else
                                    Return "20" & MainVersion + 5 & "." & ReleaseID
                            End Select
                    End Select
                Next
            Next

            Return String.Empty
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Turns the numeric type of a dimension command into a readable name by comparing Ecmd.Type
    ''' against fixed codes.
    ''' </summary>
    Private Function DimType(Ecmd As PCDLRN.Command) As String
        'DESCRIPTION OF Ecmd.Type = Get the type as an object. Open the dimension command and look at the DimensionTypeName. To call this function the command must be a dimension.

        'RETURNS Long The following is a partial list of types:

        ' 1002 = X_LOCATION
        ' 1003 = Y_LOCATION
        ' 1004 = Z_LOCATION
        ' 1005 = D_LOCATION
        ' 1006 = R_LOCATION
        ' 1007 = A_LOCATION
        ' 1008 = T_LOCATION
        ' 1009 = PR_LOCATION
        ' 1010 = PA_LOCATION
        ' 1011 = V_LOCATION
        ' 1012 = L_LOCATION
        ' 1013 = PD_LOCATION
        ' 1014 = RT_LOCATION
        ' 1015 = S_LOCATION
        ' 1016 = RS_LOCATION
        ' 1017 = H_LOCATION
        ' 1018 = FLATNESS_LOCATION
        ' 1019 = ROUNDNESS_LOCATION
        ' 1020 = STRAIGHTNESS_LOCATION
        ' 1100 = STRAIGHTNESS
        ' 1101 = CIRCULARITY
        ' 1102 = FLATNESS
        ' 1103 = PERPENDICULARITY
        ' 1104 = PARALLELISM
        ' 1105 = PROFILE
        ' 1106 = 3D_DISTANCE
        ' 1107 = 2D_DISTANCE
        ' 1108 = 3D_ANGLE
        ' 1109 = 2D_ANGLE
        ' 1110 = RUNOUT
        ' 1111 = CONCENTRICITY
        ' 1112 = ANGULARITY
        ' 1113 = KEYIN
        ' 1114 = COAXIALITY
        ' 1115 = SYMMETRY
        ' 1116 = CYLINDRICITY
        ' 1117 = CIRCULAR_RUNOUT
        ' 1118 = PROFILE_LINE    (Available in version 3.6 and later)
        ' 1120 = START_ROUGHNESS (Available in version 4.0 and later)
        ' 1121 = ROUGHNESS       (Available in version 4.0 and later)
        ' 1202 = TRUE_X_LOCATION
        ' 1203 = TRUE_Y_LOCATION
        ' 1204 = TRUE_Z_LOCATION
        ' 1205 = TRUE_DD_LOCATION
        ' 1206 = TRUE_DF_LOCATION
        ' 1207 = TRUE_PR_LOCATION
        ' 1208 = TRUE_PA_LOCATION
        ' 1209 = TRUE_DIAM_LOCATION
        ' 1210 = TRUE_LD_LOCATION
        ' 1211 = TRUE_WD_LOCATION
        ' 1212 = TRUE_LF_LOCATION
        ' 1213 = TRUE_WF_LOCATION
        ' 1214 = TRUE_D1_LOCATION
        ' 1215 = TRUE_D2_LOCATION
        ' 1216 = TRUE_D3_LOCATION
        ' 1217 = TRUE_FLATNESS_LOCATION
        ' 1218 = TRUE_ROUNDNESS_LOCATION
        ' 1219 = TRUE_STRAIGHTNESS_LOCATION
        ' 1220 = TRUE_LOCATION

        ' 401 = READ_PRESSURE     (Obsolete in version 4.0 and later)
        ' 402 = PRESSURE_SETTINGS (Obsolete in version 4.0 and later)
        ' 403 = LIGHT_SETTINGS    (Obsolete in version 4.0 and later)
        ' 404 = READ_TEMPERATURE
        ' 405 = X_TEMPERATURE
        ' 406 = Y_TEMPERATURE
        ' 407 = Z_TEMPERATURE
        ' 408 = PART_TEMPERATURE

        ' 2117 = DISTANCE_GAGE
        ' 2119 = THICKNESS_GAGE
        ' 2121 = DISTANCE_GAGE
        ' RIS Gage Command dated 01/06/2016
        Select Case Ecmd.Type
            ' Codes come in the blocks 1002 to 1020, 1100 to 1121 and 1202 to 1220; numbers in the
            ' gaps, such as 1021 or 1119, fall through to the unknown result.
            Case 1002 : Return "X_LOCATION"
            Case 1003 : Return "Y_LOCATION"
            Case 1004 : Return "Z_LOCATION"
            Case 1005 : Return "D_LOCATION"
            Case 1006 : Return "R_LOCATION"
            Case 1007 : Return "A_LOCATION"
            Case 1008 : Return "T_LOCATION"
            Case 1009 : Return "PR_LOCATION"
            Case 1010 : Return "PA_LOCATION"
            Case 1011 : Return "V_LOCATION"
            Case 1012 : Return "L_LOCATION"
            Case 1013 : Return "PD_LOCATION"
            Case 1014 : Return "RT_LOCATION"
            Case 1015 : Return "S_LOCATION"
            Case 1016 : Return "RS_LOCATION"
            Case 1017 : Return "H_LOCATION"
            Case 1018 : Return "FLATNESS_LOCATION"
            Case 1019 : Return "ROUNDNESS_LOCATION"
            Case 1020 : Return "STRAIGHTNESS_LOCATION"
            Case 1100 : Return "STRAIGHTNESS"
            Case 1101 : Return "CIRCULARITY"
            Case 1102 : Return "FLATNESS"
            Case 1103 : Return "PERPENDICULARITY"
            Case 1104 : Return "PARALLELISM"
            Case 1105 : Return "PROFILE"
            Case 1106 : Return "3D_DISTANCE"
            Case 1107 : Return "2D_DISTANCE"
            Case 1108 : Return "3D_ANGLE"
            Case 1109 : Return "2D_ANGLE"
            Case 1110 : Return "RUNOUT"
            Case 1111 : Return "CONCENTRICITY"
            Case 1112 : Return "ANGULARITY"
            Case 1113 : Return "KEYIN"
            Case 1114 : Return "COAXIALITY"
            Case 1115 : Return "SYMMETRY"
            Case 1116 : Return "CYLINDRICITY"
            Case 1117 : Return "CIRCULAR_RUNOUT"
            Case 1118 : Return "PROFILE_LINE"
            Case 1120 : Return "START_ROUGHNESS"
            Case 1121 : Return "ROUGHNESS"
            Case 1202 : Return "TRUE_X_LOCATION"
            Case 1203 : Return "TRUE_Y_LOCATION"
            Case 1204 : Return "TRUE_Z_LOCATION"
            Case 1205 : Return "TRUE_DD_LOCATION"
            Case 1206 : Return "TRUE_DF_LOCATION"
            Case 1207 : Return "TRUE_PR_LOCATION"
            Case 1208 : Return "TRUE_PA_LOCATION"
            Case 1209 : Return "TRUE_DIAM_LOCATION"
            Case 1210 : Return "TRUE_LD_LOCATION"
            Case 1211 : Return "TRUE_WD_LOCATION"
            Case 1212 : Return "TRUE_LF_LOCATION"
            Case 1213 : Return "TRUE_WF_LOCATION"
            Case 1214 : Return "TRUE_D1_LOCATION"
            Case 1215 : Return "TRUE_D2_LOCATION"
            Case 1216 : Return "TRUE_D3_LOCATION"
            Case 1217 : Return "TRUE_FLATNESS_LOCATION"
            Case 1218 : Return "TRUE_ROUNDNESS_LOCATION"
            Case 1219 : Return "TRUE_STRAIGHTNESS_LOCATION"
            Case 1220 : Return "TRUE_LOCATION"
            ' Only 404 to 408 of the 400 range have cases; 401, 402 and 403 from the list above
            ' return the unknown text.
            Case 404 : Return "READ_TEMPERATURE"
            Case 405 : Return "X_TEMPERATURE"
            Case 406 : Return "Y_TEMPERATURE"
            Case 407 : Return "Z_TEMPERATURE"
            Case 408 : Return "PART_TEMPERATURE"
            Case 2117 : Return "DISTANCE_GAGE"  'Taster für lange Achsen
            Case 2119 : Return "THICKNESS_GAGE"
            ' 2117 and 2121 map to the same name, so a caller cannot tell them apart from the
            ' returned string.
            Case 2121 : Return "DISTANCE_GAGE"
        End Select
        ' Every code without a case ends here instead of raising an error.
        Return "UNKNOWN DIMENSION TYPE"
    End Function
    ''' <summary>
    ''' This function checks if a application is already running
    ''' </summary>
    ''' <param name="ApplicationProcesID">The application process id which should be check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ApplicationCanBeStart(ByVal ApplicationProcesID As String) As Boolean
        Try
            ' The application's own name is checked first with the count argument 2, while the
            ' conflicting applications below are checked with 1. A positive result is reported
            ' through InfoApplicationCouldNotBeStarted and blocks the start.
            If ProcessGestartet(ApplicationProcesID, 2) Then
                InfoApplicationCouldNotBeStarted(ApplicationProcesID)
                Return False
            End If

            ' Each known application lists the others it cannot run beside, and only the first
            ' running one found is reported. The lists are not symmetric: Welnovia_CMM_Supervisor
            ' and PCDMIS_Preset & Measure do not check each other, so those two may run together,
            ' while every other pair blocks in both directions.
            Select Case ApplicationProcesID
                Case "CMM Check"
                    If ProcessGestartet("Welnovia_CMM_Supervisor", 1) Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS-Operator Interface", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "Welnovia_CMM_Supervisor"
                    If ProcessGestartet("CMM Check", 1) Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS-Operator Interface", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_Preset & Measure"
                    If ProcessGestartet("CMM Check", 1) Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS-Operator Interface", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_Preset & Measure-Inspection Planer"
                    If ProcessGestartet("CMM Check", 1) Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    ElseIf ProcessGestartet("Welnovia_CMM_Supervisor", 1) Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS-Operator Interface", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS-Operator Interface"
                    If ProcessGestartet("CMM Check", 1) Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    ElseIf ProcessGestartet("Welnovia_CMM_Supervisor", 1) Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_To_Pallet_Manager", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_To_Pallet_Manager")
                        Return False
                    End If
                Case "PCDMIS_To_Pallet_Manager"
                    If ProcessGestartet("CMM Check", 1) Then
                        InfoApplicationCouldNotBeStarted("CMM Check")
                        Return False
                    ElseIf ProcessGestartet("Welnovia_CMM_Supervisor", 1) Then
                        InfoApplicationCouldNotBeStarted("Welnovia_CMM_Supervisor")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS_Preset & Measure-Inspection Planer", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS_Preset & Measure-Inspection Planer")
                        Return False
                    ElseIf ProcessGestartet("PCDMIS-Operator Interface", 1) Then
                        InfoApplicationCouldNotBeStarted("PCDMIS-Operator Interface")
                        Return False
                    End If
            End Select
            ' Names not listed in the Select Case only get the self check above.
            Return True
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        ' An exception is logged with an empty folder, and the function then answers True, so the
        ' start is allowed.
        Return True
    End Function
    ''' <summary>
    ''' This function searches in a PC-DMIS part program for variables
    ''' </summary>
    ''' <param name="FolderAlleUserSettings"></param>
    ''' <param name="ListOfVariablesID">Variablen IDs which should be searched for</param>
    ''' <param name="WriteVariablesIfDoesntExist">If true the not exisiting variables will be written automatically inside of part program</param>
    ''' <returns>True: All variables wich were searched for are existing</returns>
    ''' <remarks></remarks>
    Public Function VariablesAreExistingInsideOfPartProgram(ByVal FolderAlleUserSettings As String, ByVal ListOfVariablesID As List(Of String), ByVal WriteVariablesIfDoesntExist As Boolean, Optional ByVal CheckUntilCommandIndex As Integer = -1, Optional ByVal InsertMissingVariablesAfter As Boolean = True) As Boolean
        Try
            Try
                ' GetObject with the path left out attaches to a running PC-DMIS instance and
                ' throws if none is registered as running.
                PCD.App = GetObject(, "PCDLRN.Application")
            Catch
                Try 'if the application wasn't already running, we need to start a new instance
                    PCD.App = CreateObject("PCDLRN.Application")
                Catch ex As Exception   'if PC-DMIS is not open then leave here
                    ' With no instance available, the method returns False without touching
                    ' ListOfExistingVariables.
                    PCD.App = Nothing
                End Try
            End Try

            If Not IsNothing(PCD.App) Then
                ' The class field is reset here because CreateListOfExistingVariables appends to
                ' it and CreateListOfNotExistingVariables reads it; matches from an earlier call
                ' would otherwise count as found.
                ListOfExistingVariables = New List(Of Variables)
                Dim LeftSideOfExpression As String = String.Empty

                PCD.Parts = PCD.App.PartPrograms
                ' Only the active part program is examined; if there is none, the method falls
                ' through to the final False.
                PCD.Part = PCD.App.ActivePartProgram

                If Not IsNothing(PCD.Part) Then
                    PCD.Cmds = PCD.Part.Commands
                    Dim MaxCmds As Integer
                    ' -1 means all commands; any other value is capped at the command count, e.g.
                    ' 80 with 50 commands gives 50. A value below 1 ends the loop before its first
                    ' pass, so every requested ID counts as missing.
                    Select Case CheckUntilCommandIndex
                        Case -1
                            MaxCmds = PCD.Cmds.Count
                        Case Else
                            If CheckUntilCommandIndex > PCD.Cmds.Count Then MaxCmds = PCD.Cmds.Count Else MaxCmds = CheckUntilCommandIndex
                    End Select
                    Dim CurrCmd As Integer

                    CurrCmd = 1
                    ' The loop stops after examining command MaxCmds itself, or earlier once no
                    ' requested ID is missing. Commands are indexed from 1.
                    Do Until CurrCmd > MaxCmds Or CreateListOfNotExistingVariables(ListOfVariablesID).Count = 0
                        PCD.Cmd = PCD.Cmds.Item(CurrCmd)

                        ' Only flow-control commands are considered; the left side of their
                        ' expression is taken as the variable name and compared exactly with the
                        ' requested IDs.
                        If PCD.Cmd.IsFlowControl Then
                            LeftSideOfExpression = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                            ' The helper appends to the same field it returns, so this assignment
                            ' keeps one list. Entries stay in command order, so the first entry is
                            ' the earliest match and the last is the latest.
                            ListOfExistingVariables = CreateListOfExistingVariables(ListOfVariablesID, LeftSideOfExpression, CurrCmd)
                        End If
                        CurrCmd += 1
                    Loop

                    Dim ListOfNotExistsingVariables As New List(Of String)
                    ListOfNotExistsingVariables = CreateListOfNotExistingVariables(ListOfVariablesID)

                    ' When every requested ID is found, nothing is written, whatever
                    ' WriteVariablesIfDoesntExist says.
                    If ListOfNotExistsingVariables.Count = 0 Then Return True

                    If WriteVariablesIfDoesntExist = True Then
                        Dim CountOfVariablesWhichDoesNotExist As Integer = ListOfNotExistsingVariables.Count - 1
                        For CurNotExistsingVariable = 0 To CountOfVariablesWhichDoesNotExist
                            ' The insertion point depends on where matches were found. With none,
                            ' new commands go after command 1; with matches at commands 12 and 30,
                            ' False places them after 11, just before the earliest match, and True
                            ' places them after 30.
                            Select Case ListOfExistingVariables.Count
                                Case 0
                                    PCD.Cmd = PCD.Cmds.Item(1)
                                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                Case Else
                                    Select Case InsertMissingVariablesAfter
                                        Case False
                                            ' Indices come from the scan before any insert; since
                                            ' every insert lands after this command, commands up
                                            ' to it keep their numbers, and later rounds still
                                            ' address the same command.
                                            PCD.Cmd = PCD.Cmds.Item(ListOfExistingVariables.Item(0).CommandIndex - 1)
                                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                        Case True
                                            PCD.Cmd = PCD.Cmds.Item(ListOfExistingVariables.Item(ListOfExistingVariables.Count - 1).CommandIndex)
                                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                                    End Select
                            End Select

                            PCD.Cmds = PCD.Part.Commands
                            ' Each missing name becomes a new assignment command, marked, with the
                            ' name as destination and the text of two double-quote characters as
                            ' the source expression.
                            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, True)
                            PCD.Cmd.Marked = True
                            PCD.Cmd.PutText(ListOfNotExistsingVariables(CurNotExistsingVariable), PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, 0)
                            PCD.Cmd.SetExpression(Chr(34) & Chr(34), PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, 0)
                            PCD.Cmd.ReDraw()
                        Next

                        ' True is returned once the commands are added; the program is not scanned
                        ' again to confirm them.
                        Return True
                    Else
                        If ListOfNotExistsingVariables.Count = 0 Then
                            Return True
                        Else
                            ' Reached only when IDs are missing and writing is off.
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Exceptions, including COM failures while reading commands, are logged with
            ' FolderAlleUserSettings and end in the False below.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns the requested IDs that have no entry of the same name in ListOfExistingVariables, in
    ''' the order they were requested; with the field empty, every ID is returned.
    ''' </summary>
    Private Function CreateListOfNotExistingVariables(ByVal ListOfVariablesID As List(Of String)) As List(Of String)
        Try
            Dim ListOfNotExistsingVariables As New List(Of String)
            Dim VariableFound As Boolean
            Dim CountOfListOfVariableID As Integer = ListOfVariablesID.Count - 1
            For CurrVar = 0 To CountOfListOfVariableID
                VariableFound = False
                Dim CountOfListOfExistingVariables As Integer = ListOfExistingVariables.Count - 1
                ' Every existing entry is checked even after a hit; the flag only records whether
                ' any of them matched.
                For CurExVariable = 0 To CountOfListOfExistingVariables
                    If ListOfVariablesID.Item(CurrVar) = ListOfExistingVariables.Item(CurExVariable).Name Then
                        VariableFound = True
                    End If
                Next
                If VariableFound = False Then ListOfNotExistsingVariables.Add(ListOfVariablesID.Item(CurrVar))
            Next
            Return ListOfNotExistsingVariables
        Catch ex As Exception
            ' On an exception the result is an empty list, which the calling loop and check read
            ' as no missing IDs.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        Return New List(Of String)
    End Function
    ''' <summary>
    ''' Records one match when VariablelID equals any requested ID, storing the command index where
    ''' it was seen, and returns the shared field it appended to.
    ''' </summary>
    Private Function CreateListOfExistingVariables(ByVal ListOfVariablesID As List(Of String), ByVal VariablelID As String, ByVal CurrentCommandIndex As Integer) As List(Of Variables)
        Try
            Dim ExistingVariable As New Variables
            Dim CountOfBasicVariables As Integer = ListOfVariablesID.Count - 1
            For CurBasicVariables = 0 To CountOfBasicVariables
                If VariablelID = ListOfVariablesID.Item(CurBasicVariables) Then
                    ExistingVariable = New Variables
                    ExistingVariable.Exists = True
                    ExistingVariable.Name = VariablelID
                    ExistingVariable.CommandIndex = CurrentCommandIndex
                    ListOfExistingVariables.Add(ExistingVariable)
                    ' Returning on the first equal ID keeps a command from being recorded twice
                    ' when the requested list holds the same ID twice.
                    Return ListOfExistingVariables
                End If
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        ' Without a match, or after an exception, the field comes back unchanged.
        Return ListOfExistingVariables
    End Function
#End Region
End Class
