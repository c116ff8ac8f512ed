' Translates one PCDLRN command into zero or more ClassDimension rows, one row per reported axis,
' tolerance line or summary value. The single method branches on the command type, and each kind
' builds its rows differently: constructed caliper features, geometric tolerances, thread sizes,
' thickness-gage sequences, legacy location and true-position dimensions, standalone dimensions
' and feature control frames. Legacy multi-axis dimensions and thickness gages span several
' commands, so the caller must pass commands in program order. A header or plane command stores
' its ID, features, datums, units and output mode in class-level fields and returns Nothing, and
' the axis or distance commands after it read those fields. Class-level counters number rows and
' dimensions across all calls.
Imports System.Windows.Forms
Imports PCDLRN

Partial Public Class PCDMIS
    ''' <summary>
    ''' Returns Nothing for commands that only record state: the gage start, moves and planes inside
    ''' a gage, and legacy headers. Returns an empty list when the access code fails, a branch
    ''' rejects the command, no branch matches or an exception is caught. Otherwise it returns the
    ''' rows built. In online mode the PCD fields are re-read from the running application on every
    ''' call; in offline mode they are left as they are and only Cmmd is read.
    ''' </summary>
    Private Function ReadDimensionCommand(FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command,
                                             AccessCode As String, AccesCodeISOTOLs As String, useOfflineRoutine As Boolean) As List(Of ClassDimension)
        'Declare variables
        Try

            ' Holds the rows for this command only. Every branch that returns a list returns this
            ' instance, so each call starts from an empty list.
            Dim DimensionList As New List(Of ClassDimension)
            ' The class-level collection is replaced on every call, before the access code is even
            ' checked.
            MyDimensions = New CollectionDimensions

            ' Only this exact code opens reading. Any other value returns an empty list before the
            ' command is touched.
            If AccessCode = "DIMENSIONS180464" Then
                If Not useOfflineRoutine Then
                    ' GetObject with an empty path binds to an application instance that is
                    ' already running instead of starting one.
                    PCD.App = GetObject(, "PCDLRN.Application")
                    ' No application means nothing can be read, so the call ends with an empty
                    ' list rather than Nothing.
                    If PCD.App Is Nothing Then Return New List(Of ClassDimension)
                    PCD.Parts = PCD.App.PartPrograms
                    PCD.Part = PCD.App.ActivePartProgram
                    ' An application without an active part program also ends the call with an
                    ' empty list.
                    If PCD.Part Is Nothing Then Return New List(Of ClassDimension)
                    PCD.Cmds = PCD.Part.Commands
                End If
            Else
                Return New List(Of ClassDimension)
            End If
            ' This check runs before all others, so the gage flag is set whatever else the command
            ' is. IsthicknessGage stays True across later calls until a PROGRAM_STARTUP command
            ' clears it in the gage branch below. While it is set, non-dimension commands also
            ' enter the dimension branch.
            If Cmmd.Type = OBTYPE.THICKNESS_GAGE Then
                IsthicknessGage = True
                Return Nothing
            End If
            'SELECT STATEMENT FOR DIFFERENT DIMENSION HEADERS
            If Cmmd.IsConstructedFeature And Not Cmmd.Type = OBTYPE.DATDEF_COMMAND Then
                Select Case Cmmd.Type
                    ' A control curve or shell yields exactly one caliper row, built entirely from
                    ' its own fields with no header state involved.
                    Case OBTYPE.CONTROL_CURVE, OBTYPE.CONTROL_SHELL
                        'NEW CONSTRUCTED FEATURES CAN HOLD A DIMENSION
                        'THAT CAN BE STORED WITH PROPER FORMATTING HERE
                        'USING THE EXISTING DIMENSION KEYWORD.
                        iCounter += 1
                        ' iCounter counts every row emitted and iDimensionCounter counts
                        ' dimensions. Both are class fields that keep growing across calls, so a
                        ' multi-axis dimension shares one DimensionNumber while each of its rows
                        ' gets its own Counter.
                        iDimensionCounter += 1
                        Dim dimcalipercf As New ClassDimension With {
                            .DimensionNumber = iDimensionCounter,
                            .DimensionAxisCounter = 1,
                            .ID = Cmmd.DisplayID,
                            .Feat1 = GetRefFeatID(Cmmd, 1),
                            .Feat2 = GetRefFeatID(Cmmd, 2),
                            .Feat3 = GetRefFeatID(Cmmd, 3)
                        }
                        ' Unit toggle 1 maps to INCH, 2 maps to MM, and any other value maps to an
                        ' empty string. The same mapping is repeated in every branch below.
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                            Case 1
                                dimcalipercf.Unit = "INCH"
                            Case 2
                                dimcalipercf.Unit = "MM"
                            Case Else
                                dimcalipercf.Unit = ""
                        End Select
                        ' Unlike most output mappings here, this one has no Case Else. An
                        ' unexpected toggle value leaves OutputType at its ClassDimension initial
                        ' value.
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
                            Case 1
                                dimcalipercf.OutputType = "STATS"

                            Case 2
                                dimcalipercf.OutputType = "REPORT"

                            Case 3
                                dimcalipercf.OutputType = "BOTH"

                            Case 4
                                dimcalipercf.OutputType = "NONE"

                        End Select
                        dimcalipercf.Marked = Cmmd.Marked
                        ' Caliper rows from this branch always use axis letter M. AxisLetterEx
                        ' derives the extended letter from the row, so AxisLetter must be set
                        ' before it is called.
                        dimcalipercf.AxisLetter = "M"
                        dimcalipercf.AxisLetterExtended = AxisLetterEx(dimcalipercf)
                        dimcalipercf.Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, 0)
                        dimcalipercf.Measured = Cmmd(ENUM_FIELD_TYPES.DIM_MEASURED, 0)
                        dimcalipercf.UTol = Cmmd(ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                        ' The lower tolerance is stored negated: a minus tolerance field of 0.05
                        ' becomes LTol -0.05. UTol keeps the plus field exactly as read.
                        dimcalipercf.LTol = -CDbl(Cmmd(ENUM_FIELD_TYPES.F_MINUS_TOL, 0))
                        dimcalipercf.Deviation = Cmmd(ENUM_FIELD_TYPES.DIM_DEVIATION, 0)
                        dimcalipercf.OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, 0)
                        dimcalipercf.Skipped = Cmmd.Skipped
                        dimcalipercf.DimensionType = "CALIPER"
                        dimcalipercf.Counter = iCounter
                        dimcalipercf.Symbol = "⌞"
                        ' GetUniqueID writes the two halves of the command's unique ID into the
                        ' row's fields by reference, which ties each row back to its source
                        ' command.
                        Cmmd.GetUniqueID(dimcalipercf.UIDHigh, dimcalipercf.UIDLow)
                        DimensionList.Add(dimcalipercf)
                        '-----Dimension072504.7---------------------
                        '-----Dimension072504.7---------------------
                        Return DimensionList
                End Select
            End If
            ' While the gage flag is set, any non-datum command comes in here, not only
            ' dimensions. PCD.DimCmd is refreshed from this command and is read by the legacy
            ' header and axis branches below.
            If (Cmmd.IsDimension Or IsthicknessGage) And Not Cmmd.Type = OBTYPE.DATDEF_COMMAND Then
                'OPEN dimCMD AS PCD GUIDE COMMAND AND COPY MEM TO OUTPUT VEHICLE
                PCD.DimCmd = Cmmd.DimensionCommand
                Select Case Cmmd.Type
                    '-----Dimension080504.3---------------------
                    Case OBTYPE.GEO_TOLERANCE, OBTYPE.GEO_TOLERANCE_ASME
                        ' Geometric tolerances need the second access code. Without it the still
                        ' empty list is returned.
                        If AccesCodeISOTOLs <> "GEOTOL010321" Then Return DimensionList
                        Dim _UnitType As String
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                            Case 1
                                _UnitType = "INCH"

                            Case 2
                                _UnitType = "MM"

                            Case Else
                                _UnitType = ""

                        End Select
                        Dim _OutputType As String
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
                            Case 1
                                _OutputType = "STATS"

                            Case 2
                                _OutputType = "REPORT"

                            Case 3
                                _OutputType = "BOTH"

                            Case 4
                                _OutputType = "NONE"

                            Case Else
                                _OutputType = ""
                        End Select
                        Dim TPGeoTolereanzwerte As New List(Of ClassDimension)
                        ' The SEGMENT_TYPE toggle at index 1 picks which flag set is passed to
                        ' GetGeoTolValues. Value 7 uses one set, 8 and 9 use another, and 2 to 6
                        ' and 10 to 15 use a third. Any other value matches no case, so the list
                        ' stays empty and an empty list is returned.
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.SEGMENT_TYPE, 1)
                            Case 7 'Distanz
                                TPGeoTolereanzwerte = GetGeoTolValues(FolderAlleUserSettings, Cmmd, _UnitType, _OutputType, True, True, False, True, False, -1)
                            Case 8, 9 'Winkel
                                TPGeoTolereanzwerte = GetGeoTolValues(FolderAlleUserSettings, Cmmd, _UnitType, _OutputType, False, True, False, False, True, -1)
                            Case 2, 3, 4, 5, 6, 10 To 15
                                TPGeoTolereanzwerte = GetGeoTolValues(FolderAlleUserSettings, Cmmd, _UnitType, _OutputType, True, True, True, False, False, -1)
                        End Select
                        ' Rows from GetGeoTolValues are appended in the order that helper returns
                        ' them.
                        For x = 0 To TPGeoTolereanzwerte.Count - 1
                            DimensionList.Add(TPGeoTolereanzwerte(x))
                        Next
                        Return DimensionList

                    Case OBTYPE.THREAD_SIZE 'Read Thread Data
                        ' Modes 1 and 2 yield two rows and mode 3 yields one. The numeric argument
                        ' decides what GetDataFrom_ISO_SIZE_COMMAND reads and is passed through
                        ' unchanged. Any other mode returns an empty list.
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                            Case 1, 2
                                DimensionList.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, 1049, -1))
                                DimensionList.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, 1050, -1))
                            Case 3
                                DimensionList.Add(GetDataFrom_ISO_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, 340, -1))

                        End Select
                        Return DimensionList
                    Case OBTYPE.THREAD_SIZE_ASME
                        ' ASME thread commands always yield exactly two rows, with no mode check.
                        DimensionList.Add(GetDataFrom_ASME_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, 1049, -1))
                        DimensionList.Add(GetDataFrom_ASME_SIZE_COMMAND(FolderAlleUserSettings, Cmmd, 1050, -1))
                        Return DimensionList


                    ' Outside gage mode this case does nothing, and control falls through to the
                    ' legacy header test below.
                    Case Else
                        'thickness gage
                        If IsthicknessGage Then
                            Select Case Cmmd.Type
                                'If  is set, then this is that last line that needs to be ignored
                                Case OBTYPE.MOVE
                                    ' A move inside a gage sequence produces nothing and leaves
                                    ' the gage state unchanged.
                                    Return Nothing
                                Case OBTYPE.PROGRAM_STARTUP
                                    ' Program startup ends the gage sequence, so later commands
                                    ' take the normal paths again.
                                    IsthicknessGage = False
                                    Return Nothing
                                Case OBTYPE.CONSTRUCT_PLANE
                                    ' The plane's ID, features, unit and output mode are parked in
                                    ' class fields for the distance dimension that follows. The
                                    ' plane itself yields no row.
                                    tmpID = Cmmd.DisplayID
                                    sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                                    sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                                    sMyActualFeat3 = GetRefFeatID(Cmmd, 3)
                                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                                        Case 1
                                            tmpUnit = "INCH"
                                        Case 2
                                            tmpUnit = "MM"
                                        Case Else
                                            tmpUnit = ""
                                    End Select
                                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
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

                                ' A distance dimension inside a gage yields one caliper row. For
                                ' example, a plane PLN1 followed by a 2D distance gives a row
                                ' whose ID and features are PLN1's. Only a 3D distance overwrites
                                ' the parked values with its own.
                                Case OBTYPE.DIMENSION_3D_DISTANCE, OBTYPE.DIMENSION_GENERAL, OBTYPE.DIMENSION_2D_DISTANCE, OBTYPE.DIMENSION_NORMAL_DISTANCE
                                    '-----Dimension080504.3---------------------
                                    iCounter += 1
                                    iDimensionCounter += 1
                                    Dim dimcaliper As New ClassDimension
                                    With dimcaliper
                                        If Cmmd.Type = OBTYPE.DIMENSION_3D_DISTANCE Then
                                            tmpID = Cmmd.DisplayID
                                            sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                                            sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                                            sMyActualFeat3 = GetRefFeatID(Cmmd, 3)
                                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                                                Case 1
                                                    tmpUnit = "INCH"
                                                Case 2
                                                    tmpUnit = "MM"
                                                Case Else
                                                    tmpUnit = ""
                                            End Select

                                            Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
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
                                        ' The row takes the parked values as they stand, so a
                                        ' distance that arrives before any plane or 3D distance
                                        ' gets whatever earlier calls left in the tmp fields.
                                        .DimensionNumber = iDimensionCounter
                                        .DimensionAxisCounter = 1
                                        .ID = tmpID
                                        .Feat1 = sMyActualFeat1
                                        .Feat2 = sMyActualFeat2
                                        .Feat3 = sMyActualFeat3
                                        .Unit = tmpUnit
                                        .OutputType = tmpOutputType
                                        .Marked = Cmmd.Marked
                                        ' Here the axis letter is read from the command's AXIS
                                        ' field, not fixed as in the control curve branch.
                                        .AxisLetter = Cmmd(ENUM_FIELD_TYPES.AXIS, 0)
                                        .AxisLetterExtended = AxisLetterEx(dimcaliper)
                                        ' DimType derives the type from the command itself, not
                                        ' from the parked plane.
                                        .DimensionType = DimType(Cmmd)
                                        .Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, 0)
                                        .Measured = Cmmd(ENUM_FIELD_TYPES.DIM_MEASURED, 0)
                                        .UTol = Cmmd(ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
                                        .LTol = -CDbl(Cmmd(ENUM_FIELD_TYPES.F_MINUS_TOL, 0))
                                        .Deviation = Cmmd(ENUM_FIELD_TYPES.DIM_DEVIATION, 0)
                                        .OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, 0)
                                        .Skipped = Cmmd.Skipped
                                        .Counter = iCounter
                                        .Symbol = "⍕"
                                        Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                                    End With
                                    DimensionList.Add(dimcaliper)
                                    Return DimensionList
                                ' Any other command type inside a gage returns the still empty
                                ' list.
                                Case Else
                                    Return DimensionList
                            End Select
                        End If
                End Select
                '-----Dimension090304.1---------------
                'include block starting here
                'I am a start location label or an x y z
                If Cmmd.Type = OBTYPE.DIMENSION_START_LOCATION Or Cmmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION Or Cmmd.Type = OBTYPE.READ_TEMPERATURE Then
                    ' Start location, true start position and temperature commands act as headers.
                    ' Each one opens a new dimension number, restarts the axis count, and stores
                    ' the ID, features, datums, units and output mode that the following axis
                    ' commands copy.
                    iDimensionCounter += 1
                    iAxisCounter = 0
                    sMyActualDimensionID = Cmmd.DisplayID
                    sMyActualFeat1 = GetRefFeatID(Cmmd, 1)
                    sMyActualFeat2 = GetRefFeatID(Cmmd, 2)
                    sMyActualFeat3 = GetRefFeatID(Cmmd, 3)
                    ' Datums come from the dimension interface rather than the command fields, so
                    ' PCD.DimCmd must already hold this command.
                    sMyActualDatum1 = PCD.DimCmd.Datum1
                    sMyActualDatum2 = PCD.DimCmd.DATUM2
                    sMyActualDatum3 = PCD.DimCmd.Datum3
                    Select Case Cmmd.Type
                        Case OBTYPE.READ_TEMPERATURE
                            ' Temperature readings are always reported in C, whatever the
                            ' dimension unit setting.
                            sMyActualUnits = "C"
                        Case Else
                            '-----dimension091405.4-------------
                            '-----dimension091405.4-------------
                            Select Case PCD.DimCmd.Units
                                Case PCDLRN.UNITTYPE.INCH
                                    sMyActualUnits = "INCH"
                                Case PCDLRN.UNITTYPE.MM
                                    sMyActualUnits = "MM"
                                Case Else
                                    sMyActualUnits = ""
                            End Select
                    End Select

                    ' There is no Case Else here. An unmatched mode keeps the output value stored
                    ' by an earlier header.
                    Select Case PCD.DimCmd.OutputMode
                        Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH
                            sMyActualOutput = "BOTH"
                        Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE
                            sMyActualOutput = "NONE"
                        Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT
                            sMyActualOutput = "REPORT"
                        Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS
                            sMyActualOutput = "STATS"
                    End Select
                    ' The header emits no row and returns Nothing rather than an empty list, so
                    ' callers must handle both results.
                    Return Nothing
                    '-----DIMENSION 10-07-2003----
                    '-----DIMENSION 10-07-2003----
                End If
                'axis data is read here
                'include block starting here
                Select Case Cmmd.Type
                    ' Normal-location commands become X rows and diameter-location commands become
                    ' Y rows of the current header. iAxisCounter numbers them within that header:
                    ' after a header, the first axis gets 1 and the next gets 2, both under the
                    ' header's DimensionNumber.
                    Case OBTYPE.DIMENSION_NORMAL_LOCATION _
                    , OBTYPE.DIMENSION_DIAMETER_LOCATION _
                    , OBTYPE.DIMENSION_START_LOCATION _
                    , OBTYPE.DIMENSION_TRUE_START_POSITION '-----dimension081905.1
                        iCounter += 1
                        iAxisCounter += 1
                        Dim dimaxis As New ClassDimension
                        With dimaxis
                            .DimensionNumber = iDimensionCounter
                            .ID = sMyActualDimensionID
                            .DimensionAxisCounter = iAxisCounter
                            .OutputType = sMyActualOutput
                            .Unit = sMyActualUnits
                            .Marked = Cmmd.Marked
                            Select Case Cmmd.Type
                                Case OBTYPE.DIMENSION_NORMAL_LOCATION
                                    .AxisLetter = "X"
                                Case OBTYPE.DIMENSION_DIAMETER_LOCATION
                                    .AxisLetter = "Y"
                                Case OBTYPE.DIMENSION_START_LOCATION
                                    .AxisLetter = "Z"
                                Case OBTYPE.DIMENSION_TRUE_START_POSITION
                                    .AxisLetter = "PART"
                            End Select
                            .AxisLetterExtended = .AxisLetter
                            ' Feat1 holds the axis letter itself rather than the header's stored
                            ' feature.
                            .Feat1 = .AxisLetter
                            .Nominal = PCD.DimCmd.NOMINAL
                            .Measured = PCD.DimCmd.Measured
                            ' PCD.App may still be unset when the offline path skipped the lookup.
                            ' It is therefore attached here before the version-dependent minus
                            ' tolerance is read. The numeric arguments are passed to that helper
                            ' unchanged.
                            If PCD.App Is Nothing Then
                                PCD.App = GetObject(, "PCDLRN.Application")
                            End If
                            .LTol = DimensionMinusToleranceDependsPcdVersion(Cmmd, 18, 1, 356)
                            .UTol = PCD.DimCmd.Plus
                            .Deviation = PCD.DimCmd.Deviation
                            .OutOfTol = PCD.DimCmd.OutTol
                            .Skipped = Cmmd.Skipped
                            .DimensionType = DimType(Cmmd)
                            ' Min and Max are copied as reported by the dimension interface.
                            .Min = PCD.DimCmd.Min
                            .Max = PCD.DimCmd.Max
                            .Counter = iCounter
                            .Symbol = "⌿"
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        DimensionList.Add(dimaxis)
                        Return DimensionList
                    Case Else
                        '-----Dimension080404.1----
                        'end hit block
                        '-----dimension081905.1
                        'end hit block
                        If PCD.DimCmd.IsLocationAxis Then
                            ' A location axis of a legacy dimension copies every header field,
                            ' including the datums, and adds one axis row under the header's
                            ' DimensionNumber.
                            iCounter += 1
                            iAxisCounter += 1
                            Dim dimNormal As New ClassDimension
                            With dimNormal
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
                                .AxisLetterExtended = AxisLetterEx(dimNormal)
                                .Nominal = PCD.DimCmd.NOMINAL
                                .Measured = PCD.DimCmd.Measured
                                ' The minus tolerance is negated here as well, so LTol is at most
                                ' zero whenever the reported minus value is non-negative.
                                .LTol = -PCD.DimCmd.Minus
                                .UTol = PCD.DimCmd.Plus
                                .Deviation = PCD.DimCmd.Deviation
                                .OutOfTol = PCD.DimCmd.OutTol
                                .Skipped = Cmmd.Skipped
                                .DimensionType = DimType(Cmmd)
                                .Min = PCD.DimCmd.Min
                                .Max = PCD.DimCmd.Max
                                .Counter = iCounter
                                ' The symbol is resolved from the filled row, so this line must
                                ' follow AxisLetter, DimensionType and the other fields the
                                ' resolver may read.
                                .Symbol = GdtSymbolResolver.LegacySymbol(dimNormal)
                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                ' Commands of any type other than the four listed are flagged as
                                ' legacy.
                                Select Case Cmmd.Type
                                    Case OBTYPE.DIMENSION_NORMAL_LOCATION _
                                        , OBTYPE.DIMENSION_DIAMETER_LOCATION _
                                        , OBTYPE.DIMENSION_START_LOCATION _
                                        , OBTYPE.DIMENSION_TRUE_START_POSITION '-----dimension081905.1
                                    Case Else
                                        .IsLegacyCommand = True
                                End Select
                            End With
                            DimensionList.Add(dimNormal)
                            Return DimensionList
                            'include block starting here
                        ElseIf PCD.DimCmd.IsTruePosAxis Then
                            ' True-position axes follow the same header-based numbering as
                            ' location axes, and they are flagged both legacy and true position.
                            iCounter += 1
                            iAxisCounter += 1
                            Dim dimNormal As New ClassDimension
                            With dimNormal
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
                                .AxisLetterExtended = AxisLetterEx(dimNormal)
                                .Nominal = PCD.DimCmd.NOMINAL
                                .Measured = PCD.DimCmd.Measured
                                .LTol = -PCD.DimCmd.Minus
                                .UTol = PCD.DimCmd.Plus
                                .Deviation = PCD.DimCmd.Deviation
                                .OutOfTol = PCD.DimCmd.OutTol
                                Select Case Cmmd.Type
                                    Case OBTYPE.DIMENSION_TRUE_DIST_LOCATION,
                                         OBTYPE.DIMENSION_TRUE_DF_LOCATION,
                                         OBTYPE.DIMENSION_TRUE_DIAM_LOCATION,
                                         OBTYPE.DIMENSION_2D_CROSSHAIR_PT_CNT,
                                         OBTYPE.DIMENSION_3D_CIRCLE_LOCATION,
                                         OBTYPE.DIMENSION_POSITION
                                        ' Modifier text is read only for the TP, D1, D2, D3 and DF
                                        ' axes of the listed types. Bonus is read only when that
                                        ' text is non-empty, so every other row keeps Bonus at its
                                        ' initial value.
                                        Select Case .AxisLetter
                                            Case "TP", "D1", "D2", "D3", "DF"
                                                .Modifikator = Cmmd.GetText(ENUM_FIELD_TYPES.TP_MODIFIER, 0)
                                                If .Modifikator <> String.Empty Then
                                                    .Bonus = PCD.DimCmd.Bonus
                                                End If
                                        End Select
                                End Select
                                .Skipped = Cmmd.Skipped
                                .DimensionType = DimType(Cmmd)
                                .Min = PCD.DimCmd.Min
                                .Max = PCD.DimCmd.Max
                                .Counter = iCounter
                                .Symbol = GdtSymbolResolver.LegacySymbol(dimNormal)
                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)


                                .IsLegacyCommand = True
                                .IsTruePosition = True
                            End With
                            DimensionList.Add(dimNormal)
                            Return DimensionList
                        ElseIf Not PCD.DimCmd.IsLocationAxis And
                               Not PCD.DimCmd.IsTruePosAxis And
                               Not Cmmd.Type = OBTYPE.DIMENSION_START_LOCATION And
                               Not Cmmd.Type = OBTYPE.DIMENSION_TRUE_START_POSITION Then
                            ' Any other dimension stands alone. It opens a new dimension number
                            ' with axis counter 1 and reads its ID, features, datums, unit and
                            ' output from itself. It neither reads nor alters the header fields or
                            ' iAxisCounter.
                            iCounter += 1
                            iDimensionCounter += 1
                            Dim dimaxis As New ClassDimension
                            With dimaxis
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
                                    Case PCDLRN.UNITTYPE.INCH
                                        .Unit = "INCH"
                                    Case PCDLRN.UNITTYPE.MM
                                        .Unit = "MM"
                                    Case Else
                                        .Unit = ""
                                End Select
                                ' There is no Case Else here. An unmatched mode leaves OutputType
                                ' at its initial value.
                                Select Case PCD.DimCmd.OutputMode
                                    Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH
                                        .OutputType = "BOTH"
                                    Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE
                                        .OutputType = "NONE"
                                    Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT
                                        .OutputType = "REPORT"
                                    Case PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS
                                        .OutputType = "STATS"
                                End Select
                                .Marked = Cmmd.Marked
                                .AxisLetter = PCD.DimCmd.AxisLetter
                                .AxisLetterExtended = AxisLetterEx(dimaxis)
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
                                .Symbol = GdtSymbolResolver.LegacySymbol(dimaxis)
                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                                ' Standalone dimensions are flagged legacy but never true
                                ' position, even when the resolver gives them a position symbol.
                                .IsLegacyCommand = True
                            End With
                            DimensionList.Add(dimaxis)
                            Return DimensionList
                        End If
                End Select

                'end main if statement
                'Performance
            End If
            If Cmmd.Type = OBTYPE.FEATURE_CONTROL_FRAME Then
                ' Records whether any feature line of this frame resolves to TRUE_DIAM_LOCATION.
                ' The result is applied to all rows at the end.
                Dim frameState As New FcfState With {.TruePosition = False}

                ' FCFParameterLesen fills the class field whose element count and axis total bound
                ' the three loops below.
                FCFParameters = FCFParameterLesen(Cmmd)
                ' The dimension interface is re-read because the dimension branch above may not
                ' have run for this command.
                PCD.DimCmd = Cmmd.DimensionCommand
                ' Remembers that the previous width/length line became WF, so width/length lines
                ' alternate between WF and LF within this frame.
                Dim TempFlag As String = String.Empty
                ' The GDT symbol toggle at index 1 decides whether size lines are read. Only
                ' values 2, 6, 11, 12 and 17 produce them; other values go straight to the feature
                ' lines.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1) 'Werte Symbolname

                    Case 2, 6, 11, 12, 17
                        ' Indices 1 to twice the element count are scanned. An index produces a
                        ' row only when its LINE1 measured field converts to True, so a zero
                        ' measured value is skipped and counters advance only for emitted rows.
                        For u = 1 To FCFParameters.AnzahlDerAusgegebenenElemente * 2
                            Dim hasMeasurement As Boolean = Cmmd(ENUM_FIELD_TYPES.LINE1_MEAS, u)
                            If hasMeasurement Then
                                iCounter += 1
                                iDimensionCounter += 1
                                Dim dimcaliper As New ClassDimension
                                With dimcaliper
                                    .DimensionAxisCounter = 1
                                    .IsFCFCommand = True
                                    .ID = Cmmd.DisplayID
                                    .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.LINE1_FEATNAME, u)
                                    .Feat2 = ""
                                    .Feat3 = ""
                                    .Measured = Cmmd(ENUM_FIELD_TYPES.LINE1_MEAS, u)
                                    .Deviation = Cmmd(ENUM_FIELD_TYPES.LINE1_DEV, u)
                                    .Nominal = Cmmd(ENUM_FIELD_TYPES.LINE1_NOMINAL, u)
                                    .LTol = Cmmd(ENUM_FIELD_TYPES.LINE1_MINUSTOL, u)
                                    .UTol = Cmmd(ENUM_FIELD_TYPES.LINE1_PLUSTOL, u)
                                    .OutOfTol = Cmmd(ENUM_FIELD_TYPES.LINE1_OUTTOL, u)
                                    ' Size symbol 0 alternates: the first such line becomes WF,
                                    ' the next LF, and the third WF again. Symbol 1 gives D, 2
                                    ' gives R, 3 gives W, and anything else is treated as a
                                    ' location line with axis M.
                                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.SIZE_SYMBOL, u)
                                        Case 0 'Width/Length Command
                                            If TempFlag = "W" Then

                                                TempFlag = String.Empty
                                                .AxisLetter = "LF"
                                                .DimensionType = "TRUE_LF_LOCATION"
                                            Else
                                                TempFlag = "W"
                                                .AxisLetter = "WF"
                                                .DimensionType = "TRUE_WF_LOCATION"
                                            End If
                                        Case 1 'Diameter Command
                                            .AxisLetter = "D"
                                            .DimensionType = "TRUE_DF_LOCATION"
                                        Case 2 'radius Command
                                            .AxisLetter = "R"
                                            .DimensionType = "TRUE_LF_LOCATION"
                                        Case 3 'width Command
                                            .AxisLetter = "W"
                                            .DimensionType = "TRUE_WF_LOCATION"
                                        Case Else 'Location (True Position) Command
                                            .AxisLetter = "M"
                                            .DimensionType = "TRUE_LOCATION"
                                    End Select
                                    .AxisLetterExtended = AxisLetterEx(dimcaliper)
                                    Select Case .AxisLetter
                                        ' Bonus is read only when a modifier is present on a size
                                        ' axis. Location lines with axis M skip both fields.
                                        Case "D", "R", "W", "LF", "WF"
                                            .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, u)
                                            If .Modifikator <> String.Empty Then
                                                .Bonus = Cmmd(ENUM_FIELD_TYPES.LINE1_BONUS, u)
                                            End If
                                    End Select
                                    .Min = Cmmd(ENUM_FIELD_TYPES.LINE1_MIN, u)
                                    .Max = Cmmd(ENUM_FIELD_TYPES.LINE1_MAX, u)
                                    .Counter = iCounter
                                    ' Unit and output toggles are read per line index u, so lines
                                    ' of one frame may report different units or output modes.
                                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, u)
                                        Case 1
                                            .Unit = "INCH"
                                        Case 2
                                            .Unit = "MM"
                                        Case Else
                                            .Unit = ""
                                    End Select
                                    .Marked = Cmmd.Marked
                                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, u)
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
                                DimensionList.Add(dimcaliper)
                            End If
                        Next

                End Select

                ' Every feature line gets the type chosen from the GDT symbol at index 1. A
                ' TRUE_DIAM_LOCATION result is remembered in frameState for the whole frame.
                For z = 1 To FCFParameters.AnzahlDerAusgegebenenElemente
                    ' A feature line is emitted for every index, with no measurement check, and
                    ' each one gets its own dimension number.
                    iCounter += 1
                    iDimensionCounter += 1
                    Dim dimcaliper As New ClassDimension
                    With dimcaliper
                        .DimensionAxisCounter = 1
                        .DimensionType = FctSelectFCFType(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1), FolderAlleUserSettings)

                        If .DimensionType = "TRUE_DIAM_LOCATION" Then frameState.TruePosition = True

                        .ID = Cmmd.DisplayID
                        .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.LINE2_FEATNAME, z)
                        .Feat2 = ""
                        .Feat3 = ""
                        .IsFCFCommand = True
                        ' All feature lines share the frame's first three report datums.
                        .Datum1 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 1)
                        .Datum2 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 2)
                        .Datum3 = Cmmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 3)
                        .Measured = Cmmd(ENUM_FIELD_TYPES.LINE2_DEV, z)
                        .Deviation = Cmmd(ENUM_FIELD_TYPES.LINE2_DEV, z)
                        .Nominal = Cmmd(ENUM_FIELD_TYPES.LINE2_NOMINAL, z)
                        .LTol = Cmmd(ENUM_FIELD_TYPES.LINE2_MINUSTOL, z)
                        .UTol = Cmmd(ENUM_FIELD_TYPES.LINE2_PLUSTOL, z)
                        .OutOfTol = Cmmd(ENUM_FIELD_TYPES.LINE2_OUTTOL, z)
                        .AxisLetter = "M"
                        .AxisLetterExtended = AxisLetterEx(dimcaliper)
                        .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, z)
                        ' Bonus is read only when the modifier text is non-empty.
                        If .Modifikator <> String.Empty Then
                            .Bonus = Cmmd(ENUM_FIELD_TYPES.LINE2_BONUS, z)
                        End If
                        .Min = Cmmd(ENUM_FIELD_TYPES.LINE2_MIN, z)
                        .Max = Cmmd(ENUM_FIELD_TYPES.LINE2_MAX, z)
                        .Counter = iCounter
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, z)
                            Case 1
                                .Unit = "INCH"
                            Case 2
                                .Unit = "MM"
                            Case Else
                                .Unit = ""
                        End Select
                        .Marked = Cmmd.Marked
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, z)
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
                    DimensionList.Add(dimcaliper)
                Next
                '-----Dimension080504.5---------------------
                '-----Dimension080504.5---------------------
                Dim lastSummaryFeat = String.Empty
                ' One row is emitted per summary axis, with the count taken from the frame
                ' parameters.
                For w = 1 To FCFParameters.AnzahlDerAusgegebenenAchsen.Zusammen
                    iCounter += 1
                    iDimensionCounter += 1
                    Dim dimdatumachse As New ClassDimension
                    With dimdatumachse
                        .ID = Cmmd.DisplayID
                        ' A blank summary feature inherits the last non-blank name: lines CIR1,
                        ' blank, CIR2 give CIR1, CIR1, CIR2. The trimmed text decides whether a
                        ' line is blank, but the stored name is the untrimmed text.
                        Dim summaryFeat = Cmmd.GetText(ENUM_FIELD_TYPES.SUMMARY_FEAT, w).Trim
                        If summaryFeat = "" Then
                            .Feat1 = lastSummaryFeat
                        Else
                            .Feat1 = Cmmd.GetText(ENUM_FIELD_TYPES.SUMMARY_FEAT, w)
                            lastSummaryFeat = .Feat1
                        End If

                        .Feat2 = ""
                        .Feat3 = ""
                        .IsFCFCommand = True
                        .Measured = Cmmd(ENUM_FIELD_TYPES.SUMMARY_MEAS, w)
                        .Deviation = Cmmd(ENUM_FIELD_TYPES.SUMMARY_DEV, w)
                        .Nominal = Cmmd(ENUM_FIELD_TYPES.SUMMARY_NOMINAL, w)
                        .LTol = Cmmd(ENUM_FIELD_TYPES.SUMMARY_MINUSTOL, w)
                        .UTol = Cmmd(ENUM_FIELD_TYPES.SUMMARY_PLUSTOL, w)
                        .OutOfTol = Cmmd(ENUM_FIELD_TYPES.SUMMARY_OUTTOL, w)
                        .Min = Cmmd(ENUM_FIELD_TYPES.SUMMARY_MIN, w)
                        .Max = Cmmd(ENUM_FIELD_TYPES.SUMMARY_MAX, w)
                        .AxisLetter = Cmmd(ENUM_FIELD_TYPES.SUMMARY_AXIS, w)
                        .AxisLetterExtended = AxisLetterEx(dimdatumachse)
                        ' TypeGeoPos maps the summary axis letter to the dimension type, so
                        ' AxisLetter must be read first.
                        .DimensionType = TypeGeoPos(.AxisLetter)
                        ' Modifier and bonus are read only for axes other than X, Y, Z, PR, PA and
                        ' RN.
                        If .AxisLetter <> "X" And .AxisLetter <> "Y" And .AxisLetter <> "Z" And .AxisLetter <> "PR" And .AxisLetter <> "PA" And .AxisLetter <> "RN" Then
                            .Modifikator = Cmmd(ENUM_FIELD_TYPES.TP_MODIFIER, w)
                            If .Modifikator <> String.Empty Then

                                .Bonus = Cmmd(ENUM_FIELD_TYPES.SUMMARY_BONUS, w)
                            End If
                        End If

                        .Counter = iCounter
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, w)
                            Case 1
                                .Unit = "INCH"
                            Case 2
                                .Unit = "MM"
                            Case Else
                                .Unit = ""
                        End Select
                        .Marked = Cmmd.Marked
                        Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, w)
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
                    DimensionList.Add(dimdatumachse)

                Next
                ' This runs after every row exists, so the frame-wide true-position result also
                ' reaches rows created before the TRUE_DIAM_LOCATION line was found.
                DimensionList.ForEach(AddressOf frameState.SetTruePosition)
                Return DimensionList
                '-----Dimension080504.5---------------------
            End If
        Catch ex As Exception
            ' Any exception in any branch ends here. When debug mode is on, a log line names the
            ' online or offline routine. The stack trace is then written out, and the call falls
            ' through to return an empty list.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{If(useOfflineRoutine, "DimensionCommandForOfflineRoutine", "DimensionCommand")}: Error reading Dimension Commands")
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        ' This line is also reached by commands that no branch above handles, such as
        ' non-dimension commands outside a gage.
        Return New List(Of ClassDimension)

    End Function
 End Class
