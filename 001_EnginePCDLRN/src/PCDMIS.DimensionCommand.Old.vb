' Turns one measurement command, read through the PCDLRN automation interface, into a list of
' ClassDimension rows holding nominal, measured, tolerances, deviation, unit, output mode, feature
' names and unique IDs. A single method branches on the command type, and each of these gets its
' own path: caliper features, ISO and ASME size commands, thickness-gage sequences, legacy
' dimensions with their axis sub-commands, and feature control frames. Several values live outside
' the method and carry over between calls: the row, dimension and axis counters, the stored
' dimension header (ID, features, datums, unit, output) and the thickness-gage flag. Commands must
' therefore arrive in program order, with a legacy header before its axis commands and a
' thickness-gage command before the point and distance commands that follow it. Depending on the
' path, the caller gets a filled list, an empty list or Nothing.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Linq
Imports Engine_PCDLRN.ClassDimension
Imports PCDLRN
Imports PcdmisSettings

Partial Public Class PCDMIS


    '---------------------------------------------------
    ' Lesen der Kommandos
    '---------------------------------------------------

    Public Function DimensionCommand(FolderAlleUserSettings As String, ByRef Cmmd As Command, Optional ByVal CommandIndex As Integer = -1, Optional ByVal AccessCode As String = "-1", Optional ByVal AccesCodeISOTOLs As String = "-1") As List(Of ClassDimension)

        ' Frame 0 of a new stack trace is this method itself, so ClassName holds the method's own
        ' name, which is used only to label the debug log entry in the Catch block.
        Dim ClassName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        ' An exception anywhere below is caught and logged, and control then reaches the final
        ' Return, so a failing COM call ends in an empty list rather than reaching the caller.
        Try

            ' Collects the rows for this one command. Each path that returns a list returns this
            ' instance, except the early exits that return a fresh empty list or Nothing.
            Dim MyDimensionlistOut As List(Of ClassDimension) = New List(Of ClassDimension)
            ' The shared dimension collection is replaced with a new, empty one on every call,
            ' before any other check, so its contents never survive from one command to the next.
            MyDimensions = New CollectionDimensions

            ' All reading is gated on this fixed access code. With any other value, including the
            ' default "-1", the If is skipped and the method ends with an empty list.
            If AccessCode = "DIMENSIONS180464" Then


                ' Fetches the application object through COM by its class name on every call. If
                ' that reference or the active part program is Nothing, an empty list comes back
                ' before Cmmd is read at all.
                PCD.App = GetObject("", "PCDLRN.Application")
                If PCD.App Is Nothing Then Return New List(Of ClassDimension)
                PCD.Parts = PCD.App.PartPrograms
                PCD.Part = PCD.App.ActivePartProgram
                If PCD.Part Is Nothing Then Return New List(Of ClassDimension)
                ' Parts, Part and Cmds are stored on the shared PCD object and not used further
                ' here; everything below reads from Cmmd and from the dimension interface taken
                ' from it.
                PCD.Cmds = PCD.Part.Commands
                '------------------------------------------------------------------------------------------------------------------
                If Cmmd.Type = OBTYPE.THICKNESS_GAGE Then
                    IsthicknessGage = True
                    Return Nothing
                End If
                '------------------------------------------------------------------------------------------------------------------
                ' Start Ermittlung der Caliper-Dimensionen
                '------------------------------------------------------------------------------------------------------------------

                If Cmmd.IsConstructedFeature And Cmmd.Type <> OBTYPE.DATDEF_COMMAND Then

                    ' Only the two caliper types produce a row. Any other constructed feature
                    ' falls out of this Select and continues to the dimension test below.
                    Select Case Cmmd.Type
                        Case OBTYPE.CALIPER_FORM_UPPER_LOWER, OBTYPE.CALIPER
                            ' iCounter counts every emitted row and iDimensionCounter every
                            ' dimension. Both live outside this method and keep climbing across
                            ' calls: a caliper read right after dimension 4 becomes dimension 5,
                            ' with a row counter one higher than the previous row's.
                            iCounter += 1
                            iDimensionCounter += 1
                            Dim objDim As New ClassDimension


                            With objDim

                                .DimensionNumber = iDimensionCounter
                                .DimensionAxisCounter = 1
                                .ID = Cmmd.DisplayID
                                .Feat1 = GetRefFeatID(Cmmd, 1)
                                .Feat2 = GetRefFeatID(Cmmd, 2)
                                .Feat3 = GetRefFeatID(Cmmd, 3)

                                ' The unit toggle maps 1 to INCH and 2 to MM. Any other value
                                ' leaves the unit as an empty string.
                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                                    Case 1
                                        .Unit = "INCH"
                                    Case 2
                                        .Unit = "MM"
                                    Case Else
                                        .Unit = ""
                                End Select

                                ' The output toggle maps 1 to 4 onto STATS, REPORT, BOTH and NONE.
                                ' There is no Case Else, so any other value leaves OutputType at
                                ' whatever ClassDimension starts it with.
                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE)
                                    Case 1
                                        .OutputType = "STATS"
                                    Case 2
                                        .OutputType = "REPORT"
                                    Case 3
                                        .OutputType = "BOTH"
                                    Case 4
                                        .OutputType = "NONE"
                                End Select


                                .Marked = Cmmd.Marked
                                ' A caliper has a single result, so it is reported under axis
                                ' letter M with axis counter 1. AxisLetterEx is called only after
                                ' that letter is in place on objDim.
                                .AxisLetter = "M"
                                .AxisLetterExtended = AxisLetterEx(objDim)

                                'Specifics
                                .Nominal = Cmmd(PCDLRN.ENUM_FIELD_TYPES.NOMINAL)
                                .Measured = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED)
                                .UTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL)
                                ' The minus tolerance field is negated so that LTol carries its
                                ' sign: a field value of 0.05 becomes an LTol of -0.05, while UTol
                                ' keeps the plus field as it is.
                                .LTol = -Cmmd(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL)

                                .Deviation = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_DEVIATION)
                                .OutOfTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL)
                                .Skipped = Cmmd.Skipped
                                .DimensionType = "CALIPER"
                                .Counter = iCounter
                                .Symbol = "⌞"
                                ' GetUniqueID writes the command's unique ID into UIDHigh and
                                ' UIDLow, tying the row back to the command it came from.
                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                            End With

                            MyDimensionlistOut.Add(objDim)

                            ' A caliper command yields exactly one row and ends the call here.
                            Return MyDimensionlistOut

                    End Select

                End If

                ' End Ermittlung der Caliper-Dimensionen
                '----------------------------------------------------------------------

                If (Cmmd.IsDimension Or IsthicknessGage) And Cmmd.Type <> OBTYPE.DATDEF_COMMAND Then

                    ' The dimension interface is stored on the shared PCD object. The legacy paths
                    ' below read nominal, tolerances, datums, unit and output from it rather than
                    ' through the generic field accessor.
                    PCD.DimCmd = Cmmd.DimensionCommand


                    Select Case Cmmd.Type

                        Case OBTYPE.ISO_SIZE_COMMAND

                            ' ISO size results are read only when the second access code matches.
                            ' Otherwise the command yields an empty list.
                            If AccesCodeISOTOLs = "GEOTOL010321" Then

                                Dim UnitType As String
                                ' The unit and output strings are worked out once here and handed
                                ' to GetGeoTolValues, which builds the rows itself.
                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                                    Case 1
                                        UnitType = "INCH"
                                    Case 2
                                        UnitType = "MM"
                                    Case Else
                                        UnitType = ""
                                End Select
                                Dim OutputType As String
                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE)
                                    Case 1
                                        OutputType = "STATS"
                                    Case 2
                                        OutputType = "REPORT"
                                    Case 3
                                        OutputType = "BOTH"
                                    Case 4
                                        OutputType = "NONE"
                                    Case Else
                                        OutputType = ""
                                End Select
                                Dim MtgegeenenGeoTols As New List(Of ClassDimension)
                                ' The type of the first segment decides which combination of
                                ' Boolean flags GetGeoTolValues receives: pierced holes get one
                                ' set, slots and tabs another, and the group of steps, flanges,
                                ' walls and other shapes a third. A segment type not listed leaves
                                ' MtgegeenenGeoTols empty, so the call returns an empty list.
                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.SEGMENT_TYPE, 1)

                                    Case PcdmisCommandTypes.SegmentTypes.Pierced_Hole

                                        MtgegeenenGeoTols = GetGeoTolValues(FolderAlleUserSettings, Cmmd, UnitType, OutputType, True, True, False, True, False, -1)


                                    Case PcdmisCommandTypes.SegmentTypes.Slot, PcdmisCommandTypes.SegmentTypes.Tabs_ears

                                        MtgegeenenGeoTols = GetGeoTolValues(FolderAlleUserSettings, Cmmd, UnitType, OutputType, False, True, False, False, True, -1)

                                    Case PcdmisCommandTypes.SegmentTypes.internal_Step,
                                             PcdmisCommandTypes.SegmentTypes.flange,
                                             PcdmisCommandTypes.SegmentTypes.Default_flag,
                                             PcdmisCommandTypes.SegmentTypes.Wall_Thickness,
                                             PcdmisCommandTypes.SegmentTypes.Height_Depth_Level,
                                             PcdmisCommandTypes.SegmentTypes.Step,
                                             PcdmisCommandTypes.SegmentTypes.Thread,
                                             PcdmisCommandTypes.SegmentTypes.Overall_Size,
                                             PcdmisCommandTypes.SegmentTypes.Tapered_Height_Point_Point,
                                             PcdmisCommandTypes.SegmentTypes.Free_Style,
                                             PcdmisCommandTypes.SegmentTypes.Arc

                                        MtgegeenenGeoTols = GetGeoTolValues(FolderAlleUserSettings, Cmmd, UnitType, OutputType, True, True, True, False, False, -1)
                                End Select

                                ' Copies the GeoTol rows into the output list in their order,
                                ' without adding anything of its own.
                                For ic = 0 To MtgegeenenGeoTols.Count - 1
                                    MyDimensionlistOut.Add(MtgegeenenGeoTols.Item(ic))
                                Next
                                Return MyDimensionlistOut
                            Else
                                Return MyDimensionlistOut
                            End If


                        Case OBTYPE.ISO_TOP_BOTTOM_SIZE_COMMAND


                            ' The mode toggle decides how many rows a top/bottom ISO size command
                            ' gives. Modes 1 and 2 produce a top row followed by a bottom row,
                            ' mode 3 produces one plain size row, and any other value returns an
                            ' empty list.
                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE)

                                Case 1, 2

                                    MyDimensionlistOut.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, OBTYPE.ISO_TOP_SIZE_COMMAND, -1))
                                    MyDimensionlistOut.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, OBTYPE.ISO_BOTTOM_SIZE_COMMAND, -1))
                                Case 3
                                    MyDimensionlistOut.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, OBTYPE.ISO_JUST_SIZE_COMMAND, -1))

                            End Select


                            Return MyDimensionlistOut

                        ' An ASME top/bottom size command always yields two rows, top first and
                        ' then bottom, with no mode check.
                        Case OBTYPE.ASME_TOP_BOTTOM_SIZE_COMMAND

                            MyDimensionlistOut.Add(GetDataFrom_ASME_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, OBTYPE.ASME_TOP_SIZE_COMMAND, -1))

                            MyDimensionlistOut.Add(GetDataFrom_ASME_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, OBTYPE.ASME_BOTTOM_SIZE_COMMAND, -1))

                            Return MyDimensionlistOut

                        Case Else


                            ' Thickness-gage mode: the commands between the gage command and its
                            ' end point are handled here instead of as ordinary dimensions.
                            If IsthicknessGage Then

                                Select Case Cmmd.Type


                                    ' Touch features inside a gage sequence are ignored and return
                                    ' Nothing.
                                    Case OBTYPE.TOUCH_FEAT_COMMAND
                                        Return Nothing

                                    ' The end-point command closes the gage sequence, and clearing
                                    ' the flag sends later commands back through the normal paths.
                                    ' It also returns Nothing.
                                    Case OBTYPE.END_POINT_COMMAND
                                        IsthicknessGage = False
                                        Return Nothing

                                    ' A point feature yields no row. It stores its ID, referenced
                                    ' feature names, unit and output in shared fields so that a
                                    ' distance command after it can reuse them.
                                    Case OBTYPE.POINT_FEAT_COMMAND

                                        tmpID = Cmmd.DisplayID

                                        sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                                        sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                                        sMyActualFeat3 = GetRefFeatID(Cmmd, 3)
                                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                                            Case 1
                                                tmpUnit = "INCH"
                                            Case 2
                                                tmpUnit = "MM"
                                            Case Else
                                                tmpUnit = ""
                                        End Select

                                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE)
                                            Case 1
                                                tmpOutputType = "STATS"
                                            Case 2
                                                tmpOutputType = "REPORT"
                                            Case 3
                                                tmpOutputType = "BOTH"
                                            Case 4
                                                tmpOutputType = "NONE"
                                            Case Else
                                                tmpOutputType = ""
                                        End Select
                                        Return Nothing


                                    ' A 2D or 3D distance inside the gage sequence yields one row.
                                    ' A 3D distance first reloads the ID, features, unit and
                                    ' output from itself. A 2D distance uses the values left by
                                    ' the preceding point feature, or by whatever command last set
                                    ' them.
                                    Case OBTYPE.DIMENSION_2D_DISTANCE, OBTYPE.DIMENSION_3D_DISTANCE
                                        iCounter += 1
                                        iDimensionCounter += 1

                                        Dim objDim As New ClassDimension

                                        With objDim
                                            If Cmmd.Type = OBTYPE.DIMENSION_3D_DISTANCE Then

                                                tmpID = Cmmd.DisplayID
                                                sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                                                sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                                                sMyActualFeat3 = GetRefFeatID(Cmmd, 3)

                                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                                                    Case 1
                                                        tmpUnit = "INCH"
                                                    Case 2
                                                        tmpUnit = "MM"
                                                    Case Else
                                                        tmpUnit = ""
                                                End Select

                                                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE)
                                                    Case 1
                                                        tmpOutputType = "STATS"
                                                    Case 2
                                                        tmpOutputType = "REPORT"
                                                    Case 3
                                                        tmpOutputType = "BOTH"
                                                    Case 4
                                                        tmpOutputType = "NONE"
                                                    Case Else
                                                        tmpOutputType = ""
                                                End Select

                                            End If

                                            .DimensionNumber = iDimensionCounter
                                            .DimensionAxisCounter = 1
                                            .ID = tmpID
                                            .Feat1 = sMyActualFeat1
                                            .Feat2 = sMyActualFeat2
                                            .Feat3 = sMyActualFeat3
                                            .Unit = tmpUnit
                                            .OutputType = tmpOutputType
                                            .Marked = Cmmd.Marked
                                            ' The axis letter and the dimension type come from the
                                            ' command itself, and the row counts as a new
                                            ' dimension with axis counter 1.
                                            .AxisLetter = Cmmd(PCDLRN.ENUM_FIELD_TYPES.AXIS)
                                            .AxisLetterExtended = AxisLetterEx(objDim)
                                            .DimensionType = DimType(Cmmd)

                                            .Nominal = Cmmd(PCDLRN.ENUM_FIELD_TYPES.NOMINAL)
                                            .Measured = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED)
                                            .UTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL)
                                            .LTol = -Cmmd(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL)
                                            .Deviation = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_DEVIATION)
                                            .OutOfTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL)
                                            .Skipped = Cmmd.Skipped
                                            .Counter = iCounter
                                            .Symbol = "⍕"
                                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                        End With

                                        MyDimensionlistOut.Add(objDim)


                                End Select

                                ' In gage mode, a command type not matched above falls through to
                                ' here and yields the list as it stands. That list is empty for
                                ' every type except the two distance commands.
                                Return MyDimensionlistOut

                            End If

                            ' A start-location, true-start-position or temperature command is only
                            ' a header and returns Nothing. It starts a new dimension, resets the
                            ' axis counter to 0 and stores its ID, features, datums, unit and
                            ' output in shared fields. The axis commands that follow take those
                            ' stored values, so the header must be processed before them.
                            If Cmmd.Type = OBTYPE.DIMENSION_START_LOCATION Or Cmmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION Or Cmmd.Type = OBTYPE.READ_TEMPERATURE Then


                                ' The header raises the dimension number but not iCounter, because
                                ' it produces no row. If the header makes this dimension 7, its
                                ' following X, Y and Z axes become rows 7/1, 7/2 and 7/3.
                                iDimensionCounter += 1

                                iAxisCounter = 0

                                sMyActualDimensionID = Cmmd.DisplayID

                                sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                                sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                                sMyActualFeat3 = GetRefFeatID(Cmmd, 3)


                                ' The datums are read once from the header's dimension interface.
                                ' Location and true-position axis rows copy these stored datums
                                ' rather than reading their own.
                                sMyActualDatum1 = PCD.DimCmd.Datum1
                                sMyActualDatum2 = PCD.DimCmd.DATUM2
                                sMyActualDatum3 = PCD.DimCmd.Datum3


                                Select Case Cmmd.Type

                                    Case OBTYPE.READ_TEMPERATURE

                                        ' A temperature reading is always stored with unit C.
                                        ' Other headers map the dimension's unit to INCH, MM or an
                                        ' empty string.
                                        sMyActualUnits = "C"

                                    Case Else
                                        Select Case PCD.DimCmd.Units

                                            Case UNITTYPE.INCH
                                                sMyActualUnits = "INCH"
                                            Case UNITTYPE.MM
                                                sMyActualUnits = "MM"
                                            Case Else
                                                sMyActualUnits = ""

                                        End Select

                                End Select


                                ' The output mode maps to BOTH, NONE, REPORT or STATS. Any other
                                ' mode leaves sMyActualOutput as the previous header set it.
                                Select Case PCD.DimCmd.OutputMode

                                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH
                                        sMyActualOutput = "BOTH"
                                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE
                                        sMyActualOutput = "NONE"
                                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT
                                        sMyActualOutput = "REPORT"
                                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS
                                        sMyActualOutput = "STATS"

                                End Select

                                Return Nothing

                            End If


                            ' The four location-axis types each emit one row under the current
                            ' header. They take the stored ID, unit and output, add one to the
                            ' axis counter, and use their own letter (X, Y, Z or PART) as the
                            ' extended letter and as Feat1. Unlike the other axis paths, this one
                            ' copies no datums and no stored feature names.
                            If Cmmd.Type = OBTYPE.DIMENSION_XLOCATION Or Cmmd.Type = OBTYPE.DIMENSION_YLOCATION Or Cmmd.Type = OBTYPE.DIMENSION_ZLOCATION Or Cmmd.Type = OBTYPE.DIMENSION_PARTSURFACE_LOCATION Then


                                iCounter += 1
                                iAxisCounter += 1
                                Dim objDim As New ClassDimension

                                With objDim
                                    .DimensionNumber = iDimensionCounter
                                    .ID = sMyActualDimensionID
                                    .DimensionAxisCounter = iAxisCounter
                                    .OutputType = sMyActualOutput
                                    .Unit = sMyActualUnits
                                    .Marked = Cmmd.Marked

                                    Select Case Cmmd.Type
                                        Case OBTYPE.DIMENSION_XLOCATION
                                            .AxisLetter = "X"
                                        Case OBTYPE.DIMENSION_YLOCATION
                                            .AxisLetter = "Y"
                                        Case OBTYPE.DIMENSION_ZLOCATION
                                            .AxisLetter = "Z"
                                        Case OBTYPE.DIMENSION_PARTSURFACE_LOCATION
                                            .AxisLetter = "PART"
                                    End Select
                                    .AxisLetterExtended = .AxisLetter
                                    .Feat1 = .AxisLetter
                                    .Nominal = PCD.DimCmd.NOMINAL
                                    .Measured = PCD.DimCmd.Measured
                                    ' Reacquires the application object when the shared reference
                                    ' is Nothing, so that PCD.App is set before the minus
                                    ' tolerance is read through the version-dependent helper.
                                    If PCD.App Is Nothing Then PCD.App = GetObject("", "PCDLRN.Application")
                                    ' The lower tolerance comes from
                                    ' DimensionMinusToleranceDependsPcdVersion here. The other
                                    ' axis paths use -PCD.DimCmd.Minus instead.
                                    .LTol = DimensionMinusToleranceDependsPcdVersion(Cmmd, 18, 1, 356)
                                    .UTol = PCD.DimCmd.Plus
                                    .Deviation = PCD.DimCmd.Deviation
                                    .OutOfTol = PCD.DimCmd.OutTol
                                    .Skipped = Cmmd.Skipped
                                    .DimensionType = DimType(Cmmd)
                                    .Min = PCD.DimCmd.Min
                                    .Max = PCD.DimCmd.Max
                                    .Counter = iCounter
                                    .Symbol = "⌿"
                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                End With

                                MyDimensionlistOut.Add(objDim)

                                Return MyDimensionlistOut


                            ElseIf PCD.DimCmd.IsLocationAxis Then

                                iCounter += 1
                                iAxisCounter += 1
                                Dim objDim As New ClassDimension
                                With objDim
                                    .DimensionNumber = iDimensionCounter
                                    .ID = sMyActualDimensionID
                                    .Feat1 = sMyActualFeat1
                                    .Feat2 = sMyActualFeat2
                                    .Feat3 = sMyActualFeat3
                                    .Datum1 = sMyActualDatum1
                                    .Datum2 = sMyActualDatum2
                                    .Datum3 = sMyActualDatum3
                                    .DimensionAxisCounter = iAxisCounter
                                    .OutputType = sMyActualOutput
                                    .Unit = sMyActualUnits
                                    .Marked = Cmmd.Marked
                                    .AxisLetter = PCD.DimCmd.AxisLetter
                                    .AxisLetterExtended = AxisLetterEx(objDim)
                                    .Nominal = PCD.DimCmd.NOMINAL
                                    .Measured = PCD.DimCmd.Measured
                                    .LTol = -PCD.DimCmd.Minus
                                    .UTol = PCD.DimCmd.Plus
                                    .Deviation = PCD.DimCmd.Deviation
                                    .OutOfTol = PCD.DimCmd.OutTol
                                    .Skipped = Cmmd.Skipped
                                    .DimensionType = DimType(Cmmd)
                                    .Min = PCD.DimCmd.Min
                                    .Max = PCD.DimCmd.Max
                                    .Counter = iCounter
                                    ' LegacySymbol receives the row only after AxisLetter and
                                    ' DimensionType have been filled.
                                    .Symbol = LegacySymbol(objDim)
                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                    ' Rows on this path are marked as legacy commands unless their
                                    ' type is one of the four location-axis types.
                                    Select Case Cmmd.Type
                                        Case OBTYPE.DIMENSION_XLOCATION, OBTYPE.DIMENSION_YLOCATION, OBTYPE.DIMENSION_ZLOCATION, OBTYPE.DIMENSION_PARTSURFACE_LOCATION
                                        Case Else
                                            .IsLegacyCommand = True
                                    End Select

                                End With

                                MyDimensionlistOut.Add(objDim)

                                Return MyDimensionlistOut

                            ElseIf PCD.DimCmd.IsTruePosAxis Then

                                iCounter += 1
                                iAxisCounter += 1

                                Dim objDim As New ClassDimension
                                With objDim
                                    .DimensionNumber = iDimensionCounter
                                    .ID = sMyActualDimensionID
                                    .Feat1 = sMyActualFeat1
                                    .Feat2 = sMyActualFeat2
                                    .Feat3 = sMyActualFeat3
                                    .Datum1 = sMyActualDatum1
                                    .Datum2 = sMyActualDatum2
                                    .Datum3 = sMyActualDatum3

                                    .DimensionAxisCounter = iAxisCounter
                                    .OutputType = sMyActualOutput
                                    .Unit = sMyActualUnits
                                    .Marked = Cmmd.Marked
                                    .AxisLetter = PCD.DimCmd.AxisLetter
                                    .AxisLetterExtended = AxisLetterEx(objDim)
                                    .Nominal = PCD.DimCmd.NOMINAL
                                    .Measured = PCD.DimCmd.Measured
                                    .LTol = -PCD.DimCmd.Minus
                                    .UTol = PCD.DimCmd.Plus
                                    .Deviation = PCD.DimCmd.Deviation
                                    .OutOfTol = PCD.DimCmd.OutTol

                                    ' A material modifier is read only for the true-position
                                    ' family of types, and only on the TP, D1, D2, D3 and DF axes.
                                    ' The bonus is read only when that modifier is non-empty, so
                                    ' every other axis keeps the default bonus.
                                    Select Case Cmmd.Type
                                        Case OBTYPE.DIMENSION_TRUE_POSITION, OBTYPE.DIMENSION_TRUE_DIAM_LOCATION, OBTYPE.DIMENSION_TRUE_SYMMETRY, OBTYPE.DIMENSION_TRUE_CONCENTRICITY, OBTYPE.DIMENSION_TRUE_ANGULARITY

                                            Select Case .AxisLetter
                                                Case "TP", "D1", "D2", "D3", "DF"
                                                    .Modifikator = Cmmd.GetText(ENUM_FIELD_TYPES.TP_MODIFIER)
                                                    If .Modifikator <> String.Empty Then .Bonus = PCD.DimCmd.Bonus
                                            End Select

                                    End Select

                                    .Skipped = Cmmd.Skipped
                                    .DimensionType = DimType(Cmmd)
                                    .Min = PCD.DimCmd.Min
                                    .Max = PCD.DimCmd.Max
                                    .Counter = iCounter
                                    .Symbol = LegacySymbol(objDim)
                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                                    .IsLegacyCommand = True

                                    .IsTruePosition = True
                                End With

                                MyDimensionlistOut.Add(objDim)

                                Return MyDimensionlistOut
                            ElseIf Not PCD.DimCmd.IsLocationAxis And Not PCD.DimCmd.IsTruePosAxis And Not (Cmmd.Type = OBTYPE.DIMENSION_START_LOCATION) And Not (Cmmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION) Then
                                iCounter += 1
                                iDimensionCounter += 1
                                Dim objDim As New ClassDimension

                                With objDim
                                    .DimensionNumber = iDimensionCounter
                                    .DimensionAxisCounter = 1
                                    .ID = Cmmd.DisplayID
                                    .Feat1 = GetRefFeatID(Cmmd, 1)
                                    .Feat2 = GetRefFeatID(Cmmd, 2)
                                    .Feat3 = GetRefFeatID(Cmmd, 3)
                                    .Datum1 = PCD.DimCmd.Datum1
                                    .Datum2 = PCD.DimCmd.DATUM2
                                    .Datum3 = PCD.DimCmd.Datum3
                                    Select Case PCD.DimCmd.Units
                                        Case UNITTYPE.INCH
                                            .Unit = "INCH"
                                        Case UNITTYPE.MM
                                            .Unit = "MM"
                                        Case Else
                                            .Unit = ""
                                    End Select

                                    ' There is no Case Else, so an output mode not listed leaves
                                    ' OutputType at the ClassDimension default.
                                    Select Case PCD.DimCmd.OutputMode
                                        Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH
                                            .OutputType = "BOTH"
                                        Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE
                                            .OutputType = "NONE"
                                        Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT
                                            .OutputType = "REPORT"
                                        Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS
                                            .OutputType = "STATS"
                                    End Select
                                    .Marked = Cmmd.Marked
                                    .AxisLetter = PCD.DimCmd.AxisLetter
                                    .AxisLetterExtended = AxisLetterEx(objDim)

                                    'Specifics
                                    .Nominal = PCD.DimCmd.NOMINAL
                                    .Measured = PCD.DimCmd.Measured
                                    .LTol = -PCD.DimCmd.Minus
                                    .UTol = PCD.DimCmd.Plus
                                    .Deviation = PCD.DimCmd.Deviation
                                    .OutOfTol = PCD.DimCmd.OutTol
                                    .Skipped = Cmmd.Skipped
                                    .DimensionType = DimType(Cmmd)
                                    .Min = PCD.DimCmd.Min
                                    .Max = PCD.DimCmd.Max
                                    .Counter = iCounter
                                    .Symbol = LegacySymbol(objDim)
                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                                    .IsLegacyCommand = True

                                End With

                                MyDimensionlistOut.Add(objDim)

                                Return MyDimensionlistOut

                            End If

                    End Select

                End If

                ' A feature control frame produces up to three groups of rows, in this order: size
                ' rows from the first line (only for some symbols), one row per element from the
                ' second line, and one row per summary axis. FCFParameterLesen supplies the
                ' element and axis counts that bound these loops.
                If Cmmd.Type = OBTYPE.FEATURE_CONTROL_FRAME Then

                    ' dm turns True if any second-line row is a diameter location, and it is then
                    ' applied to the whole list at the end.
                    Dim dm As Boolean = False

                    FCFParameters = FCFParameterLesen(Cmmd)

                    PCD.DimCmd = Cmmd.DimensionCommand

                    ' Remembers whether the last width-type size row was reported as WF, so that
                    ' consecutive rows with size symbol 0 alternate between WF and LF.
                    Dim sMyActualFeatName As String = String.Empty


                    ' First-line size rows are read only for these values of the first GDT symbol
                    ' toggle. Other symbols go straight to the second-line loop.
                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1)

                        Case 2, 6, 11, 12, 17

                            ' Walks twice as many first-line slots as there are reported elements,
                            ' with 1-based indices. A slot whose measured value converts to False
                            ' under late binding, such as zero, is skipped and adds neither a row
                            ' nor a counter step.
                            For jc As Integer = 1 To FCFParameters.AnzahlDerAusgegebenenElemente * 2

                                If Cmmd(ENUM_FIELD_TYPES.LINE1_MEAS, jc) Then

                                    iCounter += 1
                                    iDimensionCounter += 1

                                    Dim objDim As New ClassDimension

                                    With objDim

                                        .DimensionAxisCounter = 1
                                        .IsFCFCommand = True
                                        .ID = Cmmd.DisplayID
                                        .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.LINE1_FEATNAME, jc)
                                        .Feat2 = ""
                                        .Feat3 = ""

                                        .Measured = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_MEAS, jc)
                                        .Deviation = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_DEV, jc)
                                        .Nominal = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_NOMINAL, jc)
                                        .LTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_MINUSTOL, jc)
                                        .UTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_PLUSTOL, jc)
                                        .OutOfTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_OUTTOL, jc)

                                        ' Size symbol 0 alternates through sMyActualFeatName: the
                                        ' first such row becomes WF, the next LF, the next WF
                                        ' again. For toggles 0, 1, 0, 0 the letters come out as
                                        ' WF, D, LF, WF. Values 1, 2 and 3 map to D, R and W, and
                                        ' anything else maps to M with TRUE_LOCATION.
                                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.SIZE_SYMBOL, jc)
                                            Case 0
                                                If sMyActualFeatName = "W" Then
                                                    sMyActualFeatName = String.Empty
                                                    .AxisLetter = "LF"
                                                    'Not correct. But actual no  TRUE_LF_LOCATION foreseen in te Testprocess
                                                    .DimensionType = "TRUE_LF_LOCATION"
                                                Else

                                                    sMyActualFeatName = "W"
                                                    .AxisLetter = "WF"
                                                    'Not correct. But actual no  TRUE_LF_LOCATION foreseen in te Testprocess
                                                    .DimensionType = "TRUE_WF_LOCATION"
                                                End If
                                            Case 1
                                                .AxisLetter = "D"
                                                'Not correct. But actual no  TRUE_DF_LOCATION foreseen in te Testprocess
                                                .DimensionType = "TRUE_DF_LOCATION"
                                            Case 2
                                                .AxisLetter = "R"
                                                'Not correct. But actual no  TRUE_LF_LOCATION foreseen in te Testprocess
                                                .DimensionType = "TRUE_LF_LOCATION"
                                            Case 3
                                                .AxisLetter = "W"
                                                'Not correct. But actual no  TRUE_WF_LOCATION foreseen in te Testprocess
                                                .DimensionType = "TRUE_WF_LOCATION"
                                            Case Else
                                                .AxisLetter = "M"
                                                .DimensionType = "TRUE_LOCATION"

                                        End Select

                                        .AxisLetterExtended = AxisLetterEx(objDim)

                                        ' Modifier and bonus are read only for the size-type
                                        ' letters, so M rows keep their defaults. The bonus is
                                        ' read only when the modifier text is non-empty.
                                        Select Case .AxisLetter
                                            Case "D", "R", "W", "LF", "WF"
                                                .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, jc)
                                                If .Modifikator <> String.Empty Then .Bonus = Cmmd(ENUM_FIELD_TYPES.LINE1_BONUS, jc)
                                        End Select

                                        .Min = Cmmd(ENUM_FIELD_TYPES.LINE1_MIN, jc)
                                        .Max = Cmmd(ENUM_FIELD_TYPES.LINE1_MAX, jc)

                                        .Counter = iCounter


                                        ' The unit and output toggles are read with the slot
                                        ' index, so each row takes its own settings. Units map 1/2
                                        ' to INCH/MM and outputs map 1 to 4 to STATS, REPORT, BOTH
                                        ' and NONE, with empty strings otherwise.
                                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, jc)
                                            Case 1
                                                .Unit = "INCH"
                                            Case 2
                                                .Unit = "MM"
                                            Case Else
                                                .Unit = ""
                                        End Select

                                        .Marked = Cmmd.Marked

                                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, jc)
                                            Case 1
                                                .OutputType = "STATS"
                                            Case 2
                                                .OutputType = "REPORT"
                                            Case 3
                                                .OutputType = "BOTH"
                                            Case 4
                                                .OutputType = "NONE"
                                            Case Else
                                                .OutputType = ""
                                        End Select


                                        .DimensionNumber = iDimensionCounter
                                        Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                    End With

                                    MyDimensionlistOut.Add(objDim)

                                End If

                            Next


                            '====================================================================================================

                    End Select

                    ' Emits one row per reported element from the second line. Each row is typed
                    ' by FctSelectFCFType from the first GDT symbol and the settings folder, gets
                    ' axis letter M, and carries the frame's first three reported datums.
                    For jc As Integer = 1 To FCFParameters.AnzahlDerAusgegebenenElemente

                        iCounter += 1
                        iDimensionCounter += 1

                        Dim objDim As New ClassDimension

                        With objDim

                            .DimensionAxisCounter = 1
                            .DimensionType = FctSelectFCFType(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1), FolderAlleUserSettings)
                            ' A single TRUE_DIAM_LOCATION result is enough to set dm for the whole
                            ' command.
                            If .DimensionType = "TRUE_DIAM_LOCATION" Then dm = True
                            .ID = Cmmd.DisplayID
                            .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.LINE2_FEATNAME, jc)
                            .Feat2 = ""
                            .Feat3 = ""
                            .IsFCFCommand = True
                            .Datum1 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 1)
                            .Datum2 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 2)
                            .Datum3 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 3)
                            .Measured = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEV, jc)
                            .Deviation = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEV, jc)
                            .Nominal = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_NOMINAL, jc)
                            .LTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_MINUSTOL, jc)
                            .UTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_PLUSTOL, jc)
                            .OutOfTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_OUTTOL, jc)
                            .AxisLetter = "M"
                            .AxisLetterExtended = AxisLetterEx(objDim)

                            ' The modifier is read for every second-line row, and the bonus only
                            ' when that modifier is non-empty.
                            .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, jc)
                            If .Modifikator <> String.Empty Then .Bonus = Cmmd(ENUM_FIELD_TYPES.LINE2_BONUS, jc)

                            .Min = Cmmd(ENUM_FIELD_TYPES.LINE2_MIN, jc)
                            .Max = Cmmd(ENUM_FIELD_TYPES.LINE2_MAX, jc)

                            .Counter = iCounter

                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, jc)
                                Case 1
                                    .Unit = "INCH"
                                Case 2
                                    .Unit = "MM"
                                Case Else
                                    .Unit = ""
                            End Select

                            .Marked = Cmmd.Marked

                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, jc)
                                Case 1
                                    .OutputType = "STATS"
                                Case 2
                                    .OutputType = "REPORT"
                                Case 3
                                    .OutputType = "BOTH"
                                Case 4
                                    .OutputType = "NONE"
                                Case Else
                                    .OutputType = ""
                            End Select

                            .DimensionNumber = iDimensionCounter
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                        End With

                        MyDimensionlistOut.Add(objDim)

                    Next

                    ' Carries the last non-blank summary feature name, so that summary axes listed
                    ' under one feature keep its name. For summary names CIR1, blank, blank, CIR2,
                    ' the Feat1 values become CIR1, CIR1, CIR1, CIR2.
                    Dim sMyActualFeatNameNext As String = ""
                    ' Emits one row per summary axis, up to the combined axis count from
                    ' FCFParameters.
                    For Ix1 As Integer = 1 To FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen

                        iCounter += 1
                        iDimensionCounter += 1

                        Dim objDim As New ClassDimension

                        With objDim

                            .ID = Cmmd.DisplayID

                            Dim c As String = Cmmd.GetText(ENUM_FIELD_TYPES.SUMMARY_FEAT, Ix1).ToString.Trim

                            If c = "" Then
                                .Feat1 = sMyActualFeatNameNext
                            Else
                                .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.SUMMARY_FEAT, Ix1)
                                sMyActualFeatNameNext = .Feat1
                            End If
                            .Feat2 = ""
                            .Feat3 = ""
                            .IsFCFCommand = True
                            .Measured = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_MEAS, Ix1)
                            .Deviation = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_DEV, Ix1)
                            .Nominal = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_NOMINAL, Ix1)
                            .LTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_MINUSTOL, Ix1)
                            .UTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_PLUSTOL, Ix1)
                            .OutOfTol = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_OUTTOL, Ix1)
                            .Min = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_MIN, Ix1)
                            .Max = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_MAX, Ix1)

                            '===================================================================================================
                            .AxisLetter = Cmmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_AXIS, Ix1)
                            .AxisLetterExtended = AxisLetterEx(objDim)
                            ' TypeGeoPos derives the dimension type from the summary axis letter,
                            ' once AxisLetterEx has been computed.
                            .DimensionType = TypeGeoPos(.AxisLetter)
                            ' The axis letters X, Y, Z, PR, PA and RN take no modifier or bonus.
                            ' Every other summary letter reads them, with the bonus read only when
                            ' a modifier is present.
                            If .AxisLetter <> "X" And .AxisLetter <> "Y" And .AxisLetter <> "Z" And
                             .AxisLetter <> "PR" And .AxisLetter <> "PA" And .AxisLetter <> "RN" Then
                                .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, Ix1)
                                If .Modifikator <> String.Empty Then .Bonus = Cmmd(ENUM_FIELD_TYPES.SUMMARY_BONUS, Ix1)
                            End If
                            '====================================================================================================

                            .Counter = iCounter

                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, Ix1)
                                Case 1
                                    .Unit = "INCH"
                                Case 2
                                    .Unit = "MM"
                                Case Else
                                    .Unit = ""
                            End Select

                            .Marked = Cmmd.Marked

                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, Ix1)
                                Case 1
                                    .OutputType = "STATS"
                                Case 2
                                    .OutputType = "REPORT"
                                Case 3
                                    .OutputType = "BOTH"
                                Case 4
                                    .OutputType = "NONE"
                                Case Else
                                    .OutputType = ""
                            End Select

                            .DimensionNumber = iDimensionCounter
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                        End With

                        MyDimensionlistOut.Add(objDim)

                    Next


                    ' If any second-line row was a diameter location, every row in the list is
                    ' flagged DiaPara. This includes the first-line rows added before that loop
                    ' and the summary rows added after it.
                    MyDimensionlistOut.ForEach(Sub(d) If dm Then d.DiaPara = True)

                    ' A feature control frame always ends here. A frame that reports no elements
                    ' and no axes returns an empty list.
                    Return MyDimensionlistOut

                End If
            End If

        Catch ex As Exception

            ' In debug mode the error is logged under the method name. The stack trace is always
            ' handed, together with the settings folder, to DebugdateiSchreibenUndSchliessen, and
            ' control then falls through to the empty-list return.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then MdlFunktionen.WriteLogFile(String.Format("{0}: Error reading Dimension Commands", ClassName))
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try


        ' Reached in three cases: the access code does not match, the command matches none of the
        ' branches above (such as a plain feature outside gage mode), or an exception was caught.
        ' On these paths callers get an empty list, never Nothing.
        Return New List(Of ClassDimension)

    End Function


End Class
