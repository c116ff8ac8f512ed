' Writes new upper and lower tolerances into one dimension or feature control frame command of the
' part program open in a running PC-DMIS instance. ChangeTolerances attaches through COM, picks
' the command by DimensionParameter.ID and dispatches by command type. It handles
' constructed-feature type 2117 and feature control frames itself, and sends ordinary dimensions,
' and each line of a start/end location block, to SetLineChangeTolerances. Both methods work
' through the shared PCD object: ChangeTolerances sets App, Part, Cmds, Cmd and DimCmd, and the
' helper reads Cmd and App, so the helper may only run after PCD.Cmd points at a command. An entry
' is written only when its axis letter equals DimensionParameter.AxisLetter or that letter is
' empty, and each write path returns True at once, so with an empty letter the first writable
' entry in scan order is the one changed.
Imports PCDLRN


Partial Public Class PCDMIS

    ''' <summary>
    ''' Returns True once tolerance text has been put into a matching entry, and False when the part
    ''' program is missing, AccessCode differs from the fixed code, nothing matched, or an exception
    ''' was logged. DimensionParameter is passed ByRef but is only read by the shown code.
    ''' </summary>
    Public Function ChangeTolerances(ByVal FolderAlleUserSettings As String,
                                     ByRef DimensionParameter As DIMParameters,
                                     Optional ByVal CommandIndex As Integer = -1,
                                     Optional ByVal AccessCode As String = "-1") As Boolean

        ' Name of the running method, used only to prefix the debug log message in the Catch
        ' block.
        Dim MethodenName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            ' GetObject with an empty path and a class name attaches to an already running
            ' PC-DMIS; if none is running the call throws and the method ends in the Catch with
            ' False.
            PCD.App = GetObject("", "PCDLRN.Application")

            Dim Tol As New TolValues
            Tol = Nothing
            Dim Error_Renamed As String = vbNullString
            PCD.Part = PCD.App.ActivePartProgram

            ' Nothing is read or written unless a part program is active and the caller passed the
            ' exact access code; any other AccessCode, including the default "-1", falls straight
            ' to Return False.
            If Not IsNothing(PCD.Part) And AccessCode = "DIMENSIONS180464" Then
                PCD.Cmds = PCD.Part.Commands
                ' The command is looked up by DimensionParameter.ID; a lookup that yields Nothing
                ' skips every branch below.
                PCD.Cmd = PCD.Cmds.Item(DimensionParameter.ID)
                If Not IsNothing(PCD.Cmd) Then
                    ' Constructed features other than datum definitions try the type 2117 route
                    ' first; when that does not return, control still continues to the non-FCF and
                    ' FCF checks below.
                    If PCD.Cmd.IsConstructedFeature And PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND Then
                        PCD.DimCmd = PCD.Cmd.DimensionCommand

                        ' Compared as a raw integer type code; every other constructed-feature
                        ' type does nothing here.
                        Select Case CInt(PCD.Cmd.Type)

                            Case 2117

                                Tol.Nominal = PCD.Cmd(ENUM_FIELD_TYPES.NOMINAL)
                                Tol.Plus = PCD.Cmd(ENUM_FIELD_TYPES.F_PLUS_TOL)
                                Tol.Minus = -PCD.Cmd(ENUM_FIELD_TYPES.F_MINUS_TOL)
                                ' A type 2117 entry always carries the letter "M", so a request
                                ' for any other non-empty letter leaves it untouched.
                                Tol.AxisLetter = "M"

                                If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                    Dim Upper = DimensionParameter.Tolerance.Upper
                                    Dim Lower = DimensionParameter.Tolerance.Lower

                                    ' When the program shows minus tolerances as positive values,
                                    ' the requested lower value is negated before writing, e.g. a
                                    ' Lower of -0.05 is written as 0.05.
                                    If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = False Then
                                        Lower = CDbl(Lower) * -1
                                        Lower = CStr(Lower)
                                    End If

                                    ' The strings returned by PutText are kept in Error_Renamed
                                    ' but not inspected, so True means both writes were issued.
                                    Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.F_PLUS_TOL)
                                    Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.F_MINUS_TOL)
                                    Return True
                                End If

                            Case Else


                        End Select

                    End If


                    'if not an FCF then change simple Dimension tolerances
                    If PCD.Cmd.Type <> OBTYPE.FEATURE_CONTROL_FRAME Then
                        ' Select Case on a Boolean: True for a start location or true start
                        ' position command, which opens a block of axis lines closed by the
                        ' matching end command.
                        Select Case (PCD.Cmd.Type = OBTYPE.DIMENSION_START_LOCATION Or PCD.Cmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION)
                            Case True
                                ' Because Next runs before the helper call, the end command
                                ' reached last is also passed to SetLineChangeTolerances before
                                ' the loop condition stops the walk.
                                Do Until (PCD.Cmd.Type = OBTYPE.DIMENSION_END_LOCATION Or PCD.Cmd.Type = OBTYPE.DIMENSION_TRUE_END_POSITION)
                                    PCD.Cmd.Next()
                                    ' Each step moves the shared PCD.Cmd, which the helper reads;
                                    ' the first line that gets written ends the method with True,
                                    ' otherwise the walk ends and the method returns False at the
                                    ' bottom.
                                    If SetLineChangeTolerances(DimensionParameter) = True Then Return True

                                Loop
                            ' Any other non-FCF command is handed to the helper, and its result is
                            ' the final answer, so the FCF branch below is never reached for it.
                            Case Else
                                ' True is returned here only when the helper changed the line.
                                Return SetLineChangeTolerances(DimensionParameter)
                        End Select

                    End If


                    'Feature control frame
                    If PCD.Cmd.Type = OBTYPE.FEATURE_CONTROL_FRAME Then
                        ' FCFParameters is a class-level member filled here and then read for the
                        ' number of output segments and axes used by both loops below.
                        FCFParameters = FCFParameterLesen(PCD.Cmd)
                        PCD.DimCmd = PCD.Cmd.DimensionCommand

                        ' The GDT symbol at index 1 selects the branch; symbols not listed here
                        ' write nothing and end in Return False.
                        Select Case PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1)
                            Case GDTTyp.Positionstolleranz, GDTTyp.Geradheitstoleranz, GDTTyp.Parallelitaetstoleranz
                                Dim AnzahlDimensionen As Integer = FCFParameters.AnzahlDerAusgegebenenElemente
                                ' Segments are numbered from 1; a count of zero skips this loop
                                ' and goes straight to the axis rows.
                                For intFCF As Integer = 1 To AnzahlDimensionen
                                    Tol = Nothing

                                    Tol.Nominal = PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.NOMINAL, intFCF)
                                    Tol.Minus = -PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.F_MINUS_TOL, intFCF)
                                    Tol.Plus = +PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.F_PLUS_TOL, intFCF)
                                    ' The size symbol toggle maps 1 to "D", 2 to "R", 3 to "W" and
                                    ' any other value to "M".
                                    Select Case PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.SIZE_SYMBOL, intFCF)
                                        Case 1
                                            Tol.AxisLetter = "D"
                                        Case 2
                                            Tol.AxisLetter = "R"
                                        Case 3
                                            Tol.AxisLetter = "W"
                                        Case Else
                                            Tol.AxisLetter = "M"
                                    End Select


                                    ' Only D and R rows are written; a matching W or M row is
                                    ' passed over.
                                    If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                        Select Case Tol.AxisLetter

                                            Case "D", "R"
                                                Dim Upper = DimensionParameter.Tolerance.Upper
                                                Dim Lower = DimensionParameter.Tolerance.Lower

                                                If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = False Then
                                                    Lower = CDbl(Lower) * -1
                                                    Lower = CStr(Lower)
                                                End If

                                                ' The segment index intFCF selects which row of the
                                                ' frame gets the new plus and minus text.
                                                Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.F_PLUS_TOL, intFCF)
                                                Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.F_MINUS_TOL, intFCF)
                                                Return True
                                            Case Else

                                        End Select
                                    End If
                                Next intFCF

                                'axis
                                For Rowt = FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen + FCFParameters.AnzahlDerAusgegebenenElemente + 1 To FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen + 2 * FCFParameters.AnzahlDerAusgegebenenElemente + 1
                                    ' The loop covers rows Zusammen + Elemente + 1 through
                                    ' Zusammen + 2 × Elemente + 1, i.e. one row per output element
                                    ' after the axis rows, e.g. Zusammen 3 and Elemente 2 give
                                    ' rows 6 to 8.
                                    Tol = Nothing

                                    Tol.Nominal = PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.AXIS_NOMINAL, Rowt)
                                    Tol.Minus = -PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.AXIS_MINUS_TOL, Rowt)
                                    Tol.Plus = +PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.AXIS_PLUS_TOL, Rowt)

                                    ' Every axis row is labelled "DF", so only a request for "DF"
                                    ' or an empty letter can change these rows.
                                    Tol.AxisLetter = "DF"

                                    ' Rows that have neither an axis plus nor an axis minus field
                                    ' are passed over.
                                    If PCD.Cmd.HasField(ENUM_FIELD_TYPES.AXIS_PLUS_TOL, Rowt) Or PCD.Cmd.HasField(ENUM_FIELD_TYPES.AXIS_MINUS_TOL, Rowt) Then
                                        If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                            Select Case Tol.AxisLetter
                                                Case "DF"

                                                    Dim Upper = DimensionParameter.Tolerance.Upper
                                                    Dim Lower = DimensionParameter.Tolerance.Lower

                                                    If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = False Then
                                                        Lower = CDbl(Lower) * -1
                                                        Lower = CStr(Lower)
                                                    End If

                                                    Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.AXIS_PLUS_TOL, Rowt)
                                                    Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.AXIS_MINUS_TOL, Rowt)
                                                Case Else

                                            End Select
                                            ' Returns after the first row that passes both checks,
                                            ' so at most one axis row is changed per call.
                                            Return True
                                        End If
                                    End If
                                Next Rowt
                            ' For this symbol a single entry labelled "M" is written.
                            Case GDTTyp.SchiefeinSTollerance

                                Tol = New TolValues
                                Tol.Nominal = PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.NOMINAL)
                                Tol.Minus = -PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.F_MINUS_TOL)
                                Tol.Plus = +PCD.Cmd.GetNumericValue(ENUM_FIELD_TYPES.F_PLUS_TOL)
                                Tol.AxisLetter = "M"

                                If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                                    Select Case Tol.AxisLetter

                                        Case "M"
                                            ' Only the upper value is written, into the LINE2_TOL
                                            ' field; the lower value and the sign setting are not
                                            ' used in this branch.
                                            Error_Renamed = PCD.Cmd.PutText(DimensionParameter.Tolerance.Upper, ENUM_FIELD_TYPES.LINE2_TOL)
                                        Case Else

                                    End Select
                                    Return True
                                End If

                        End Select

                    End If

                End If
            End If
        Catch ex As Exception

            ' Errors are logged only in debug mode, but the stack trace is always handed to
            ' DebugdateiSchreibenUndSchliessen.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error changing tolerances", MethodenName))
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)

        End Try

        ' Reached when no branch wrote anything or after an exception was handled.
        Return False

    End Function


    ''' <summary>
    ''' Changes the command currently held in PCD.Cmd, which the caller must set first, and returns
    ''' True after writing the first matching entry. Size commands of types 1320 and 1321 use the
    ''' UPPER_TOLERANCE/LOWER_TOLERANCE fields, while all other dimensions use
    ''' F_PLUS_TOL/F_MINUS_TOL.
    ''' </summary>
    Private Function SetLineChangeTolerances(ByRef DimensionParameter As DIMParameters,
                                             Optional ByVal CommandIndex As Integer = -1,
                                             Optional ByVal AccessCode As String = "-1") As Boolean

        Dim MethodenName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            Dim Tol As New TolValues
            Tol = Nothing
            Dim Error_Renamed As String = vbNullString

            ' Commands that are not dimensions, and datum definitions, fall through to Return
            ' False.
            If PCD.Cmd.IsDimension And PCD.Cmd.Type <> OBTYPE.DATDEF_COMMAND Then

                PCD.DimCmd = PCD.Cmd.DimensionCommand

                Dim Upper = DimensionParameter.Tolerance.Upper
                Dim Lower = DimensionParameter.Tolerance.Lower

                ' The sign conversion is done once here, so every branch below writes the same
                ' Upper and Lower text.
                If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = False Then
                    Lower = CDbl(Lower) * -1
                    Lower = CStr(Lower)
                End If

                Select Case CInt(PCD.Cmd.Type)
                    Case 1320
                        Dim Temp As New TolValues

                        ' The mode toggle at index 0 chooses which size type codes are read; mode
                        ' values other than 1, 2 and 3 write nothing.
                        Select Case PCD.Cmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                            Case 1, 2
                                Temp = GetDataFrom_ISO_SIZE_COMMAND(PCD.Cmd, 1049, -1)
                                Temp = GetDataFrom_ISO_SIZE_COMMAND(PCD.Cmd, 1050, -1)
                                Tol.Nominal = Temp.Nominal
                                Tol.Plus = Temp.Plus
                                Tol.Minus = Temp.Minus
                                Tol.AxisLetter = Temp.AxisLetter

                                If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                    Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.UPPER_TOLERANCE)
                                    Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.LOWER_TOLERANCE)
                                    Return True
                                End If

                            Case 3
                                Temp = GetDataFrom_ISO_SIZE_COMMAND(PCD.Cmd, 340, -1)
                                Tol.Nominal = Temp.Nominal
                                Tol.Plus = Temp.Plus
                                Tol.Minus = Temp.Minus
                                Tol.AxisLetter = Temp.AxisLetter
                                If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                    Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.UPPER_TOLERANCE)
                                    Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.LOWER_TOLERANCE)
                                    Return True
                                End If
                        End Select

                    Case 1321
                        Dim Temp As New TolValues

                        ' First reads the letter from modifier list entry 1 and rereads with 1050
                        ' only when it differs from the request, e.g. a request for "LOCAL" fails
                        ' the first read and matches "LOCAL" on the second; an empty request
                        ' usually takes the second read too and then passes the empty-letter
                        ' check.
                        Temp = GetDataFrom_ASME_SIZE_COMMAND(PCD.Cmd, 1049)
                        If Temp.AxisLetter <> DimensionParameter.AxisLetter Then Temp = GetDataFrom_ASME_SIZE_COMMAND(PCD.Cmd, 1050)
                        Tol.Nominal = Temp.Nominal
                        Tol.Plus = Temp.Plus
                        Tol.Minus = Temp.Minus
                        Tol.AxisLetter = Temp.AxisLetter
                        If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then
                            Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.UPPER_TOLERANCE)
                            Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.LOWER_TOLERANCE)
                            Return True
                        End If

                    Case Else
                        'X-ax.
                        If PCD.DimCmd.IsLocationAxis Then

                            Tol.Nominal = PCD.DimCmd.NOMINAL
                            Tol.Minus = -PCD.DimCmd.Minus
                            Tol.Plus = +PCD.DimCmd.Plus

                            Tol.AxisLetter = PCD.DimCmd.AxisLetter

                            If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then


                                Select Case Tol.AxisLetter

                                    Case "PR", "X", "Y", "Z", "D", "R", "L", "H", "T"

                                        Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.F_PLUS_TOL)
                                        Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.F_MINUS_TOL)
                                        Return True

                                    Case Else


                                End Select
                            End If
                        End If

                        'true position
                        If PCD.DimCmd.IsTruePosAxis Then

                            ' True position axes are written only for the letters "DF" and "TP".
                            Tol.Nominal = PCD.DimCmd.NOMINAL
                            Tol.Minus = -PCD.DimCmd.Minus
                            Tol.Plus = +PCD.DimCmd.Plus
                            Tol.AxisLetter = PCD.DimCmd.AxisLetter
                            If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                Select Case Tol.AxisLetter

                                    Case "DF", "TP"

                                        Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.F_PLUS_TOL)
                                        Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.F_MINUS_TOL)
                                        Return True

                                    Case Else

                                End Select
                            End If
                        End If

                        'simple dimension
                        If Not PCD.DimCmd.IsLocationAxis And Not PCD.DimCmd.IsTruePosAxis And PCD.Cmd.Type <> OBTYPE.DIMENSION_START_LOCATION And PCD.Cmd.Type <> OBTYPE.DIMENSION_TRUE_START_POSITION Then

                            ' Any remaining dimension that is neither a location nor a true
                            ' position axis, and not a start row, is written whenever its letter
                            ' matches or the request is empty.
                            Tol.Nominal = PCD.DimCmd.NOMINAL
                            Tol.Minus = -PCD.DimCmd.Minus
                            Tol.Plus = +PCD.DimCmd.Plus
                            Tol.AxisLetter = PCD.DimCmd.AxisLetter
                            If Tol.AxisLetter = DimensionParameter.AxisLetter Or DimensionParameter.AxisLetter = String.Empty Then

                                Error_Renamed = PCD.Cmd.PutText(Upper, ENUM_FIELD_TYPES.F_PLUS_TOL)
                                Error_Renamed = PCD.Cmd.PutText(Lower, ENUM_FIELD_TYPES.F_MINUS_TOL)

                                Return True
                            End If
                        End If
                End Select
            End If
            ' No entry matched the requested letter.
            Return False
        Catch ex As Exception

            ' Exceptions from COM access are logged like those in ChangeTolerances and reported as
            ' False.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error set line change tolerances", MethodenName))
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Builds a TolValues for an ASME size command. SizeType 1049 takes the letter from modifier
    ''' list entry 1, and 1050 labels the result "LOCAL". Any other value leaves the letter as reset
    ''' by Tole = Nothing.
    ''' </summary>
    Private Function GetDataFrom_ASME_SIZE_COMMAND(ByRef Cmmd As Command,
                                                   ByVal SizeType As Integer,
                                                   Optional ByVal CommandIndex As Integer = -1) As TolValues

        Dim MethodenName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            Dim Tole As New TolValues
            Tole = Nothing

            Select Case SizeType
                Case 1049
                    Tole.AxisLetter = Cmmd.GetText(ENUM_FIELD_TYPES.MODIFIER_LIST, 1)
                Case 1050
                    Tole.AxisLetter = "LOCAL"
            End Select

            ' The nominal comes from the command's default indexed property with the NOMINAL
            ' field.
            Tole.Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL)
            ' The minus value is delegated to DimensionMinusTolerance with the lower tolerance
            ' field.
            Tole.Minus = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0, False, "")

            ' Non-numeric upper tolerance text gives Plus = 0.0 instead of a failed conversion,
            ' e.g. text "ABC" yields 0.0.
            Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE))
                Case False

                    Tole.Plus = 0.0
                Case True

                    Tole.Plus = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE)
            End Select

            Return Tole

        Catch ex As Exception

            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading ASME Size command data", MethodenName))
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)

        End Try

        ' Reached only after an exception; the caller then reads fields of Nothing, which for a
        ' class type raises inside the caller's Try.
        Return Nothing

    End Function


End Class
