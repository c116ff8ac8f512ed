' Writes new upper and lower tolerances into one dimension or feature control frame command of the
' PCDLRN part program that is currently active. ChangeTolerances attaches to the running
' application and finds the command by ID. It keeps the command, dimension and part objects in the
' shared mdlVariablen.PCD fields, so SetLineChangeTolerances and GetDataFrom_ASME_SIZE_COMMAND
' work on whatever command ChangeTolerances last stored there. Each path compares an axis letter
' read from the command with DimensionParameter.AxisLetter, where an empty letter matches
' anything. The first match wins: it writes the values and returns True.
Imports Engine_PCDLRN.mdlFunktionen
Imports Engine_PCDLRN.mdlVariablen
Imports System.Math
Imports PCDLRN
Imports PcdmisSettings
Imports System.Windows.Forms

Partial Public Class PCDMIS

    ''' <summary>
    ''' Returns True as soon as one tolerance pair is written and False otherwise, including when an
    ''' exception is caught. Nothing is changed unless a part program is active and AccessCode
    ''' equals the literal in the first If. FolderAlleUserSettings is not read here.
    ''' </summary>
    Public Function ChangeTolerances(FolderAlleUserSettings As String, ByRef DimensionParameter As DIMParameters, Optional ByVal CommandIndex As Integer = -1, Optional ByVal AccessCode As String = "-1") As Boolean
        ' Holds the current method's name, which the Catch block puts into the debug log message.
        Dim strProcedureName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' With an empty path, GetObject attaches to an already running PCDLRN.Application. If
            ' none is running it raises an error, which the Catch turns into a False result.
            mdlVariablen.PCD.App = GetObject(, "PCDLRN.Application")
            Dim TolValues As New TolValues
            mdlVariablen.PCD.Part = mdlVariablen.PCD.App.ActivePartProgram
            ' The non-short-circuit And evaluates both sides. The code below is reached only when
            ' an active part program exists and the access code matches exactly.
            If Not IsNothing(mdlVariablen.PCD.Part) And AccessCode = "DIMENSIONS180464" Then
                mdlVariablen.PCD.Cmds = mdlVariablen.PCD.Part.Commands
                ' Selects the target command by DimensionParameter.ID. Every later step reads and
                ' writes through this shared PCD.Cmd field.
                mdlVariablen.PCD.Cmd = mdlVariablen.PCD.Cmds.Item(DimensionParameter.ID)
                If Not IsNothing(mdlVariablen.PCD.Cmd) Then
                    ' Constructed-feature commands other than datum definitions are tried here
                    ' first. If nothing in this block returns, control continues to the generic
                    ' path below with the same command.
                    If mdlVariablen.PCD.Cmd.IsConstructedFeature And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND Then
                        mdlVariablen.PCD.DimCmd = mdlVariablen.PCD.Cmd.DimensionCommand
                        Select Case mdlVariablen.PCD.Cmd.Type
                            Case OBTYPE.ISO_SIZE_COMMAND
                                ' All three ISO size modes are empty here, so ISO size commands
                                ' are always written later by SetLineChangeTolerances.
                                Select Case mdlVariablen.PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                                    Case 1 'For "Diameter" type

                                    Case 2 'For "Dist Diameter" type

                                    Case 3 'For "Local size" type

                                End Select
                            Case OBTYPE.ASME_SIZE_COMMAND
                                ' CommandIndex is passed straight through as the toggle index, -1
                                ' when the caller omits it. A size type of 1050 hits the empty
                                ' case and falls through to the generic path.
                                Select Case mdlVariablen.PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.SIZE_TYPE, CommandIndex)
                                    Case 1049 ' For "Diameter" type
                                        ' For 1049, AxisLetter comes from the command's first
                                        ' modifier text, so the caller's letter must match that
                                        ' modifier.
                                        TolValues = GetDataFrom_ASME_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1049)

                                        ' An empty DimensionParameter.AxisLetter acts as a
                                        ' wildcard, so the first branch reached writes the
                                        ' tolerances.
                                        If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                            Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                            Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                            ' When the part program stores minus tolerances
                                            ' unsigned (setting 0), the caller's lower value is
                                            ' negated before writing. For example, "0.05" becomes
                                            ' "-0.05". A non-numeric Lower makes CDbl throw, so
                                            ' the method returns False.
                                            If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                TolLower = (CDbl(TolLower) * -1).ToString
                                            End If

                                            mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                                            mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0)
                                            Return True
                                        End If
                                        ' If the modifier letter did not match, the command is
                                        ' read again as size type 1050, whose AxisLetter is always
                                        ' "LOCAL". A caller passing "LOCAL" therefore still
                                        ' reaches the write below.
                                        TolValues = GetDataFrom_ASME_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1050)

                                        If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                            Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                            Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                            If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                TolLower = (CDbl(TolLower) * -1).ToString
                                            End If

                                            mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                                            mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0)
                                            Return True
                                        End If
                                    Case 1050 'For "Local size" type

                                End Select
                            Case Else
                                ' A location dimension is written only for the axis letters listed
                                ' below. Any other letter falls through to the following checks
                                ' and then to the generic path.
                                If mdlVariablen.PCD.DimCmd.IsLocationAxis Then ' special case of dimCMD - Location

                                    TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                                    TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                                    TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                                    TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                                    If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                        Select Case TolValues.AxisLetter
                                            ' Upper goes into F_PLUS_TOL and the possibly negated
                                            ' lower into F_MINUS_TOL, both at index 0.
                                            Case "X", "Y", "Z", "PR", "D", "R", "T"
                                                Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                                Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                                If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                    TolLower = (CDbl(TolLower) * -1).ToString
                                                End If

                                                mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                                mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                                Return True

                                        End Select
                                    End If

                                End If
                                ' True position axes are handled only for the letters "DF" and
                                ' "TP". Other letters fall through without writing.
                                If mdlVariablen.PCD.DimCmd.IsTruePosAxis Then ' special case of dimCMD - TruePosAxis
                                    TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                                    TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                                    TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                                    TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                                    If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                        Select Case TolValues.AxisLetter
                                            Case "DF", "TP"
                                                Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                                Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                                If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                    TolLower = (CDbl(TolLower) * -1).ToString
                                                End If

                                                mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                                mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                                Return True
                                        End Select

                                    End If
                                End If
                                ' Catches dimensions that are neither location nor true position
                                ' axes and are not the start of a location or true-position block.
                                ' Here any matching letter, not only a listed one, is written.
                                If Not mdlVariablen.PCD.DimCmd.IsLocationAxis And Not mdlVariablen.PCD.DimCmd.IsTruePosAxis And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DIMENSION_START_LOCATION And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DIMENSION_TRUE_START_POSITION Then 'CircularityOutline, SquarenessOutline, ConeAngle, WedgeAngle, LocationFeature
                                    TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                                    TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                                    TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                                    TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                                    If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                        Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                        Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                        If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                            TolLower = (CDbl(TolLower) * -1).ToString
                                        End If

                                        mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                        mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                        Return True
                                    End If
                                End If
                        End Select
                        'Case END {If mdlVariablen.PCD.Cmd.IsConstructedFeature And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND }
                    End If
                    ' Generic path for every non-FCF command, reached whenever the
                    ' constructed-feature block above did not return.
                    If mdlVariablen.PCD.Cmd.Type <> OBTYPE.FEATURE_CONTROL_FRAME Then
                        Select Case mdlVariablen.PCD.Cmd.Type = OBTYPE.DIMENSION_START_LOCATION Or mdlVariablen.PCD.Cmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION
                            Case True

                                ' Do Until tests before each pass, so the start command itself is
                                ' skipped. The first Next moves to the first axis line, and the
                                ' loop exits only after the command it lands on is an end-location
                                ' or end-position command. That end command has already been
                                ' offered to SetLineChangeTolerances.
                                Do Until mdlVariablen.PCD.Cmd.Type = OBTYPE.DIMENSION_END_LOCATION Or mdlVariablen.PCD.Cmd.Type = OBTYPE.DIMENSION_TRUE_END_POSITION
                                    mdlVariablen.PCD.Cmd.Next()
                                    ' SetLineChangeTolerances reads the shared PCD.Cmd, which Next
                                    ' has just moved to the next line of the block. The first line
                                    ' whose letter matches ends the search.
                                    If SetLineChangeTolerances(DimensionParameter) Then Return True
                                Loop
                            Case Else
                                ' Any other command is handled in a single attempt, and its result
                                ' becomes this method's result.
                                Return SetLineChangeTolerances(DimensionParameter)
                        End Select

                    End If
                    ' After the loop above, PCD.Cmd points at an end command, so this check only
                    ' sees commands that were an FCF from the start.
                    If mdlVariablen.PCD.Cmd.Type = OBTYPE.FEATURE_CONTROL_FRAME Then
                        ' Overwrites the shared FCFParameters with the row and axis counts that
                        ' the loops below use as index ranges.
                        FCFParameters = FCFParameterLesen(mdlVariablen.PCD.Cmd)
                        mdlVariablen.PCD.DimCmd = mdlVariablen.PCD.Cmd.DimensionCommand

                        ' The GD&T symbol is read from toggle index 1. Symbols other than 2, 6, 17
                        ' and 7 write nothing, and the method ends with False.
                        Select Case mdlVariablen.PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1)
                            Case 2, 6, 17 ' Runout Feature Control frames 
                                ' Feature rows are numbered from 1. With zero reported elements
                                ' the loop is skipped and only the axis rows below are searched.
                                For I = 1 To FCFParameters.AnzahlDerAusgegebenenElemente
                                    TolValues = New TolValues
                                    TolValues.Nominal = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.NOMINAL, I)
                                    TolValues.Minus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.F_MINUS_TOL, I)
                                    TolValues.Plus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.F_PLUS_TOL, I)
                                    ' Maps the row's size symbol toggle to a letter: 1 gives "D",
                                    ' 2 gives "R", 3 gives "W", anything else gives "M". Only "D"
                                    ' and "R" rows are written below.
                                    Select Case mdlVariablen.PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.SIZE_SYMBOL, I)
                                        Case 1
                                            TolValues.AxisLetter = "D"
                                        Case 2
                                            TolValues.AxisLetter = "R"
                                        Case 3
                                            TolValues.AxisLetter = "W"
                                        Case Else
                                            TolValues.AxisLetter = "M"
                                    End Select

                                    ' With an empty letter, the first "D" or "R" row is changed. A
                                    ' "W" or "M" row passes this test but writes nothing, and the
                                    ' loop continues.
                                    If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                        Select Case TolValues.AxisLetter
                                            ' Writes go to row I, the same row whose size symbol
                                            ' was tested.
                                            Case "D", "R"
                                                Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                                Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                                If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                    TolLower = (CDbl(TolLower) * -1).ToString
                                                End If

                                                mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, I)
                                                mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, I)
                                                Return True
                                        End Select
                                    End If
                                Next 'all rows has the same composite FCF symbol 

                                ' Axis rows follow the combined axes and feature rows. For
                                ' example, with Zusammen = 3 and 2 elements, rows 6 through 8 are
                                ' scanned.
                                Dim from = (FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen + FCFParameters.AnzahlDerAusgegebenenElemente + 1)
                                Dim until = FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen + 2 * FCFParameters.AnzahlDerAusgegebenenElemente + 1

                                For I = from To until
                                    TolValues = New TolValues
                                    TolValues.Nominal = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.AXIS_NOMINAL, I)
                                    TolValues.Minus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.AXIS_MINUS_TOL, I)
                                    TolValues.Plus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.AXIS_PLUS_TOL, I)
                                    TolValues.AxisLetter = "DF"

                                    ' Rows with neither an axis plus nor an axis minus tolerance
                                    ' field are skipped, so only rows that carry axis tolerances
                                    ' can be changed.
                                    If mdlVariablen.PCD.Cmd.HasField(ENUM_FIELD_TYPES.AXIS_PLUS_TOL, I) Or mdlVariablen.PCD.Cmd.HasField(ENUM_FIELD_TYPES.AXIS_MINUS_TOL, I) Then
                                        If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                            Select Case TolValues.AxisLetter
                                                Case "DF"
                                                    Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                                                    Dim TolLower As String = DimensionParameter.Tolerance.Lower
                                                    If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                                                        TolLower = (CDbl(TolLower) * -1).ToString
                                                    End If

                                                    mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.AXIS_PLUS_TOL, I)
                                                    mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.AXIS_MINUS_TOL, I)

                                            End Select
                                            ' Every axis row is labelled "DF", so once the letter
                                            ' test passes the Select always writes, and the first
                                            ' qualifying row ends the search.
                                            Return True
                                        End If
                                    End If
                                Next 'all rows has the same composite FCF symbol '

                            ' For concentricity, the row is labelled "M" and only index 0 is
                            ' considered.
                            Case 7 ' Concentricity 
                                TolValues = New TolValues

                                TolValues.Nominal = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.NOMINAL, 0)
                                TolValues.Minus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                TolValues.Plus = mdlVariablen.PCD.Cmd(ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                TolValues.AxisLetter = "M"

                                If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                    Select Case TolValues.AxisLetter
                                        Case "M"
                                            ' Only the upper value is written, into LINE2_TOL. The
                                            ' caller's lower value and the sign setting are not
                                            ' used here.
                                            mdlVariablen.PCD.Cmd.PutText(DimensionParameter.Tolerance.Upper, ENUM_FIELD_TYPES.LINE2_TOL, 0)
                                    End Select
                                    Return True

                                End If
                        End Select
                        'Case END {If mdlVariablen.PCD.Cmd.Type = OBTYPE.FEATURE_CONTROL_FRAME Then}
                    End If
                    'Case END {If Not IsNothing(mdlVariablen.PCD.Cmd) Then}
                End If
                'Case END {If Not IsNothing(mdlVariablen.PCD.Part) And AccessCode = "DIMENSIONS180464" Then}
            End If

        Catch ex As Exception
            ' Every exception is handled the same way: an optional log line, then the stack trace
            ' is passed to DebugdateiSchreibenUndSchliessen, and execution falls through to Return
            ' False.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then
                WriteLogFile(String.Format("{0}: Error changing tolerances", strProcedureName))
            End If
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        ' Reached on a wrong access code, a missing part or command, no matching letter or symbol,
        ' or any caught exception.
        Return False
    End Function

    ''' <summary>
    ''' Works on the command currently in the shared PCD.Cmd, which the caller must set beforehand.
    ''' It returns True only after writing one tolerance pair. CommandIndex and AccessCode are not
    ''' read in its body.
    ''' </summary>
    Private Function SetLineChangeTolerances(ByRef DimensionParameter As DIMParameters, Optional ByVal CommandIndex As Integer = -1, Optional ByVal AccessCode As String = "-1") As Boolean
        Dim strProcedureName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim TolValues As New TolValues
            ' Only dimension commands that are not datum definitions are considered. Anything else
            ' returns False without writing.
            If mdlVariablen.PCD.Cmd.IsDimension And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND Then
                mdlVariablen.PCD.DimCmd = mdlVariablen.PCD.Cmd.DimensionCommand
                ' Both values are prepared once, before the type is examined. A non-numeric Lower
                ' therefore throws for every command type and yields False, even when the letter
                ' would not match.
                Dim TolUpper As String = DimensionParameter.Tolerance.Upper
                Dim TolLower As String = DimensionParameter.Tolerance.Lower
                ' Same sign rule as in ChangeTolerances: with setting 0, a Lower of "0.02" is
                ' written as "-0.02".
                If mdlVariablen.PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                    TolLower = (CDbl(TolLower) * -1).ToString
                End If
                Select Case mdlVariablen.PCD.Cmd.Type
                    Case OBTYPE.ISO_SIZE_COMMAND
                        Select Case mdlVariablen.PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                            ' Modes 1 and 2 share one branch and write the same index-0 upper and
                            ' lower fields.
                            Case 1, 2 'For "Diameter" or "Dist Diameter" type
                                TolValues = GetDataFrom_ISO_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1049)
                                ' This second call replaces the 1049 result, so the letter
                                ' comparison below uses only the 1050 data.
                                TolValues = GetDataFrom_ISO_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1050)

                                If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                    mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                                    mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0)
                                    Return True
                                End If
                            ' Local size mode reads its data as type 340 and writes the same upper
                            ' and lower fields as the other modes.
                            Case 3 'For "Local size" type
                                TolValues = GetDataFrom_ISO_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 340)

                                If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                    mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                                    mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0)
                                    Return True
                                End If
                        End Select
                    ' Unlike ChangeTolerances, this path does not read the SIZE_TYPE toggle. It
                    ' tries the modifier letter first and then "LOCAL".
                    Case OBTYPE.ASME_SIZE_COMMAND
                        TolValues = GetDataFrom_ASME_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1049)
                        ' Unless the modifier letter of 1049 matches, the result for 1050
                        ' (AxisLetter "LOCAL") replaces it.
                        If TolValues.AxisLetter <> DimensionParameter.AxisLetter Then TolValues = GetDataFrom_ASME_SIZE_COMMAND(mdlVariablen.PCD.Cmd, 1050)

                        If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                            mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                            mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0)
                            Return True
                        End If
                    Case Else
                        ' This letter list also contains "L" and "H", which the
                        ' constructed-feature path in ChangeTolerances does not accept.
                        If mdlVariablen.PCD.DimCmd.IsLocationAxis Then ' special case of dimCMD - Location

                            TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                            TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                            TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                            TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                            If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                Select Case TolValues.AxisLetter
                                    ' A location letter outside this list writes nothing here and
                                    ' falls through to the checks below, which skip location axes,
                                    ' so the result is False.
                                    Case "X", "Y", "Z", "PR", "D", "R", "T", "L", "H"
                                        mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                        mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                        Return True
                                End Select
                            End If

                        End If
                        ' Same true-position rule as in ChangeTolerances: only "DF" and "TP" are
                        ' written.
                        If mdlVariablen.PCD.DimCmd.IsTruePosAxis Then ' special case of dimCMD - TruePosAxis
                            TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                            TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                            TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                            TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                            If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                Select Case TolValues.AxisLetter
                                    Case "DF", "TP"

                                        mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                        mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                        Return True
                                End Select

                            End If
                        End If
                        ' Catch-all for other dimension kinds. In ChangeTolerances, start-location
                        ' and true-start commands never reach this method directly because the
                        ' loop advances past them first.
                        If Not mdlVariablen.PCD.DimCmd.IsLocationAxis And Not mdlVariablen.PCD.DimCmd.IsTruePosAxis And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DIMENSION_START_LOCATION And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DIMENSION_TRUE_START_POSITION Then 'CircularityOutline, SquarenessOutline, ConeAngle, WedgeAngle, LocationFeature
                            TolValues.Nominal = mdlVariablen.PCD.DimCmd.NOMINAL
                            TolValues.Minus = -mdlVariablen.PCD.DimCmd.Minus
                            TolValues.Plus = mdlVariablen.PCD.DimCmd.Plus
                            TolValues.AxisLetter = mdlVariablen.PCD.DimCmd.AxisLetter

                            ' An empty letter writes to any command that reaches this point,
                            ' whatever its own axis letter is.
                            If TolValues.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                mdlVariablen.PCD.Cmd.PutText(TolUpper, ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                mdlVariablen.PCD.Cmd.PutText(TolLower, ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
                                Return True
                            End If
                        End If
                End Select
                'Select END {Select Case mdlVariablen.PCD.Cmd.Type}
            End If
            'If END {If mdlVariablen.PCD.Cmd.IsDimension And mdlVariablen.PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND Then}

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then
                WriteLogFile(String.Format("{0}: Error set line change tolerances", strProcedureName))
            End If
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
            ' An exception returns False here, so the caller's loop moves on to the next command
            ' instead of stopping.
            Return False
        End Try
        ' No branch matched, or the command was not a dimension.
        Return False

    End Function

    ''' <summary>
    ''' Builds a TolValues record for an ASME size command. The record carries the letter used for
    ''' matching, the nominal, the minus tolerance computed by DimensionMinusTolerance, and the plus
    ''' tolerance. On an exception it returns Nothing after logging. CommandIndex is not read.
    ''' </summary>
    Private Function GetDataFrom_ASME_SIZE_COMMAND(ByRef Cmmd As PCDLRN.Command, ByVal SizeType As Integer, Optional ByVal CommandIndex As Integer = -1) As TolValues
        Dim strProcedureName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim TolValues As New TolValues

            ' Only 1049 and 1050 set AxisLetter. Any other size type leaves it at the value a new
            ' TolValues starts with.
            Select Case SizeType
                Case 1049 ' For "Diameter" type
                    TolValues.AxisLetter = Cmmd.GetText(ENUM_FIELD_TYPES.MODIFIER_LIST, 1)
                Case 1050 ' For "Local size" type
                    TolValues.AxisLetter = "LOCAL"

            End Select
            ' Reads the nominal through the command's default indexer, field NOMINAL at index 0.
            TolValues.Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, 0)
            ' The minus value is produced by DimensionMinusTolerance from the LOWER_TOLERANCE
            ' field at index 0, not read directly.
            TolValues.Minus = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0, False, "")
            ' A non-numeric upper text, such as an empty field, gives a plus of 0 instead of a
            ' conversion error.
            Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0))
                Case False
                    TolValues.Plus = 0
                Case True
                    TolValues.Plus = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
            End Select

            Return TolValues

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then
                WriteLogFile(String.Format("{0}: Error reading ASME Size command data", strProcedureName))
            End If
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
            ' Returns Nothing after logging, and the caller then reads AxisLetter from this
            ' result.
            Return Nothing
        End Try
    End Function
End Class
