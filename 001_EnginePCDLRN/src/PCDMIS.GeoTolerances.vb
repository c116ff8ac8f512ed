' Reads the tolerance fields of one geometric-tolerance command and turns them into a flat list of
' ClassDimension records, one per reported value. The caller switches sections on by flags: size,
' datum, segment, per-axis summary and profile segment. Each section reads its values from the
' command with GetTextEx, and numeric segment text passes through CheckDouble. Shared class state
' links the parts. GeoParameters supplies every loop count, iCounter and iDimensionCounter carry
' numbering across calls, and dimensionError collects the conversion failures that CheckDouble
' records and GetGeoTolValues reports at the end.
Imports System.Runtime.CompilerServices
Imports PCDLRN
Imports System.Math

Partial Public Class PCDMIS

    ''' <summary>
    ''' Geothols auslesen und in die Klasse übertragen
    ''' </summary>
    ''' <param name="Cmmd">Command</param>
    ''' <remarks></remarks>
    Private Function GetGeoTolValues(
ByVal FolderAlleUserSettings As String,
ByRef Cmmd As Command,
ByVal gUnit As String,
ByVal gOutType As String,
ByVal UseSize As Boolean,
Optional UseDatum As Boolean = False,
Optional UseSegment As Boolean = False,
Optional UseGeoSummary As Boolean = False,
Optional UseProfileSegment As Boolean = False,
Optional CommandIndex As Integer = -1
) As List(Of ClassDimension)

        ' Sections are appended in a fixed order: size, datum, segment, summary, then profile
        ' segment, so a caller that enables several flags gets them in that order.
        ' currentDimensionID is handed to CheckDouble and CheckString so that any conversion
        ' failure is tagged with the command's display ID.
        Dim currentDimensionID As String = Nothing
        dimensionError = New DimError() 'We have to reset this. Otherwise we would have dimensions twice or thrice
        Try

            'are there more than one datum refs?
            Dim isTruePosGeoT As Boolean = False

            ' GeoParamLesen fills the shared GeoParameters, and every loop bound below is read
            ' from it (element, datum, segment and axis counts), so this call must come first.
            GeoParameters = GeoParamLesen(Cmmd)
            Dim geoDimension As New List(Of ClassDimension)
            Dim dim1 As New ClassDimension
            '############################# SIZE ###################################
            'size
            If UseSize Then
                ' The size section is taken only when the command's USE_SIZE field reads 1. Val
                ' turns empty or non-numeric text into 0, so such commands produce no size
                ' records.
                If CInt(Val(Cmmd.GetFieldValueEx(ENUM_FIELD_TYPES.USE_SIZE, 1, "SIZE"))) = 1 Then
                    ' Fields are read at index i + iX. iX and datCounter are declared inside the
                    ' loop without an initializer, so in VB they keep their values from one pass
                    ' to the next. With a modifier present, each pass emits two records: for i = 1
                    ' the indices are 1 and 2, and for i = 2 they are 3 and 4, because iX has
                    ' grown to 1 and then to 2.
                    For i As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente
                        Dim hasModifier As Boolean
                        ' The modifier test always looks at index 0 of the modifier list, so it
                        ' gives the same answer on every pass of the loop.
                        If Cmmd.GetTextEx(ENUM_FIELD_TYPES.MODIFIER_LIST, 0, "SIZE") <> "" Then
                            hasModifier = True
                        Else
                            hasModifier = False
                        End If
                        dim1 = New ClassDimension
                        With dim1
                            ' iCounter and iDimensionCounter are shared fields that this method
                            ' never resets, so record numbers continue from whatever earlier
                            ' commands left.
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1
                        End With
                        Dim datCounter As Integer
                        datCounter += 1
                        GetDFExten(Cmmd, datCounter)
                        Dim iX As Integer
                        With dim1
                            .ID = Cmmd.DisplayID
                            currentDimensionID = .ID
                            .Feat1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.MODIFIER_LIST, i + iX, "SIZE")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked
                            .AxisLetter = "DF"
                            .AxisLetterExtended = AxisLetterEx(dim1)
                            .IsGEOTOLCommand = True
                            .DimensionType = "TRUE_DF_LOCATION"
                            .Nominal = Cmmd.GetTextEx(ENUM_FIELD_TYPES.SIZE_NOMINAL, i + iX, "SIZE")
                            .Measured = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MEASURED, i + iX, "SIZE")
                            .UTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.UPPER_TOLERANCE, i + iX, "SIZE")
                            ' Lower tolerance is taken through DimensionMinusTolerance rather than
                            ' raw field text, as in every section that sets LTol.
                            .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, i + iX, True, "SIZE")
                            .Deviation = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_DEVIATION, i + iX, "SIZE")
                            .OutOfTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_OUTTOL, i + iX, "SIZE")
                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter
                            ' The size symbol is the fixed prefix followed by the nominal text as
                            ' read.
                            .Symbol = $"⌕ {.Nominal}"
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        geoDimension.Add(dim1)
                        ' The second record repeats the first but reads one index further, because
                        ' iX is raised before its fields are read.
                        If hasModifier Then
                            dim1 = New ClassDimension
                            With dim1
                                iX += 1
                                iCounter += 1
                                iDimensionCounter += 1
                                .DimensionNumber = iDimensionCounter
                                .DimensionAxisCounter = 1
                            End With
                            datCounter += 1
                            GetDFExten(Cmmd, datCounter)
                            With dim1
                                .ID = Cmmd.DisplayID
                                currentDimensionID = .ID
                                .Feat1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.MODIFIER_LIST, i + iX, "SIZE")
                                .Unit = gUnit
                                .OutputType = gOutType
                                .Marked = Cmmd.Marked
                                .AxisLetter = "DF"
                                .AxisLetterExtended = AxisLetterEx(dim1)
                                .IsGEOTOLCommand = True
                                .DimensionType = "TRUE_DF_LOCATION"
                                .Nominal = Cmmd.GetTextEx(ENUM_FIELD_TYPES.SIZE_NOMINAL, i + iX, "SIZE")
                                .Measured = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MEASURED, i + iX, "SIZE")
                                .UTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.UPPER_TOLERANCE, i + iX, "SIZE")
                                .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, i + iX, True, "SIZE")
                                .Deviation = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_DEVIATION, i + iX, "SIZE")
                                .OutOfTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_OUTTOL, i + iX, "SIZE")
                                .Skipped = Cmmd.Skipped
                                .Counter = iCounter
                                .Symbol = $"⌕ {.Nominal}"
                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                            End With
                            geoDimension.Add(dim1)
                        End If
                    Next
                End If
            End If
            '############################# DATUM ###################################
            If UseDatum Then
                ' Datum size records are emitted only when the SHOW_OPTIONS toggle of the
                ' DATUMSIZE block equals 2; any other value skips this section.
                If Cmmd.GetToggleValueEx(ENUM_FIELD_TYPES.SHOW_OPTIONS, 0, "DATUMSIZE") = 2 Then
                    ' One record is made per datum j, with axis letters D1, D2 and so on.
                    ' TypeGeoPos derives the dimension type from that letter.
                    For j As Integer = 1 To GeoParameters.AnzahlGesetztenBezuege 'für jeden Bezug
                        dim1 = New ClassDimension
                        With dim1
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1
                            .ID = Cmmd.DisplayID
                            currentDimensionID = .ID
                            .Feat1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_FEATNAME, j, "SIZE")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked
                            .AxisLetter = "D" & j
                            .AxisLetterExtended = AxisLetterEx(dim1)
                            .IsGEOTOLCommand = True
                            .DimensionType = TypeGeoPos(.AxisLetter)
                            .Nominal = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_NOMINAL, j, "SIZE")
                            .Measured = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_MEAS, j, "SIZE")
                            .UTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_PLUSTOL, j, "SIZE")
                            .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.DATUM_FOS_MINUSTOL, j, True, "SIZE")
                            .Deviation = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_DEV, j, "SIZE")
                            .OutOfTol = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_FOS_OUTTOL, j, "SIZE")
                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter
                            .Symbol = MdlGdtSymbol.LegacySymbol(dim1)
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        geoDimension.Add(dim1)
                    Next
                End If
            End If
            '############################# Segment ###################################
            If UseSegment Then
                'GEOTOL SEGMENT
                For i As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando
                    ' The nested loops give segments × elements records; for example, 2 segments
                    ' and 3 elements give 6. Each record is read with the segment key SEG=i and
                    ' element index j. The three datum IDs and the modifier depend only on the
                    ' segment, so they repeat across j.
                    For j As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente
                        dim1 = New ClassDimension
                        With dim1
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1
                            .ID = Cmmd.DisplayID
                            currentDimensionID = .ID
                            .Feat1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REF_ID, j, $"SEG={i}")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked
                            .Datum1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={i}")
                            .Datum2 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={i}")
                            .Datum3 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={i}")
                            .Modifikator = Cmmd.GetTextEx(ENUM_FIELD_TYPES.TP_MODIFIER, 1, $"SEG={i}")
                            ' Empty text and the placeholder "__" both become an empty modifier;
                            ' any other text is kept as read.
                            Select Case .Modifikator
                                Case "", "__"
                                    .Modifikator = ""
                                Case Else
                                    .Modifikator = .Modifikator
                            End Select
                            .AxisLetter = "M"
                            .AxisLetterExtended = AxisLetterEx(dim1)
                            .IsGEOTOLCommand = True
                            .DimensionType = GeoDimType(Cmmd)
                            .Nominal = CheckDouble(currentDimensionID, "NOM", Cmmd.GetTextEx(ENUM_FIELD_TYPES.NOMINAL, j, $"SEG={i}"))
                            ' Nominal, measured and tolerance values go through CheckDouble, so
                            ' unreadable text becomes 0 and is listed in the debug log.
                            .Measured = CheckDouble(currentDimensionID, "MEAS", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MEASURED, j, $"SEG={i}"))
                            .UTol = CheckDouble(currentDimensionID, "UTOL", Cmmd.GetTextEx(ENUM_FIELD_TYPES.UPPER_TOLERANCE, j, $"SEG={i}"))
                            .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, j, True, $"SEG={i}")
                            .Deviation = CheckDouble(currentDimensionID, "DEV", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_DEVIATION, j, $"SEG={i}"))
                            .OutOfTol = CheckDouble(currentDimensionID, "OOT", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_OUTTOL, j, $"SEG={i}"))
                            .Min = CheckDouble(currentDimensionID, "MIN", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MIN, j, $"SEG={i}"))
                            .Max = CheckDouble(currentDimensionID, "MAX", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MAX, j, $"SEG={i}"))
                            .Bonus = CheckDouble(currentDimensionID, "BONUS", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_BONUS, j, $"SEG={i}"))
                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter
                            ' GdtSymbol is given the segment number i along with the command and
                            ' the record being built.
                            .Symbol = MdlGdtSymbol.GdtSymbol(Cmmd, dim1, i)
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        geoDimension.Add(dim1)
                    Next
                Next
            End If
            '############################# Geosummary ###################################
            If UseGeoSummary Then
                ' The summary section makes one record per segment, element and axis row.
                For i As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando
                    For j As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente
                        ' AnzahlAchsen is an inclusive upper bound counted from 0. A value of 2
                        ' yields rows 0, 1 and 2, so three records with DimensionAxisCounter 1 to
                        ' 3, while -1 yields none.
                        If GeoParameters.AnzahlAchsen > -1 Then
                            For r As Integer = 0 To GeoParameters.AnzahlAchsen 'für jede Achse
                                dim1 = New ClassDimension
                                With dim1
                                    iCounter += 1
                                    iDimensionCounter += 1
                                    .DimensionNumber = iDimensionCounter
                                    .DimensionAxisCounter = r + 1
                                    .ID = Cmmd.DisplayID
                                    currentDimensionID = .ID
                                    .Feat1 = GetFeatID(Cmmd, j, i)
                                    .Unit = gUnit
                                    .OutputType = gOutType
                                    .Marked = Cmmd.Marked
                                    Try
                                        ' Each report-label field holds one line per axis,
                                        ' separated by line feeds, and row r picks this axis. If
                                        ' the text has fewer lines, the index exception is
                                        ' swallowed and the property keeps its default. Nominal is
                                        ' zeroed later by the cleanup pass, while Deviation and
                                        ' AxisLetter are not.
                                        .Nominal = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_NOMINAL, j, $"SEG={i}").Split(vbLf)(r)
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        .Measured = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_MEAS, j, $"SEG={i}").Split(vbLf)(r)
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        .Deviation = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_DEV, j, $"SEG={i}").Split(vbLf)(r)
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        .AxisLetter = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_AXIS, j, $"SEG={i}").Split(vbLf)(r)
                                    Catch ex As Exception
                                    End Try
                                    .AxisLetterExtended = AxisLetterEx(dim1)
                                    ' The axis label decides what the record carries. X, Y, Z, PR
                                    ' and PA rows get a position type and the legacy symbol. The
                                    ' TP row also gets tolerances, bonus, datums and modifier
                                    ' together with the GD&T symbol. Any other label gets neither
                                    ' a type nor a symbol from this method.
                                    Select Case .AxisLetter
                                        Case "X", "Y", "Z", "PR", "PA"
                                            .DimensionType = TypeGeoPos(.AxisLetter)
                                            .Symbol = MdlGdtSymbol.LegacySymbol(dim1) 'gdt pos
                                        Case "TP" 'rest does not matter because it is all in one line

                                            ' Plus tolerance, out-of-tolerance and bonus come from
                                            ' the report-label fields, while LTol still comes from
                                            ' DimensionMinusTolerance on the plain lower-tolerance
                                            ' field.
                                            .UTol = CheckDouble(currentDimensionID, "UTOL", Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_PLUSTOL, j, $"SEG={i}"))
                                            .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, j, True, $"SEG={i}")
                                            .OutOfTol = CheckDouble(currentDimensionID, "OOT", Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_OUTTOL, j, $"SEG={i}"))
                                            .Bonus = CheckDouble(currentDimensionID, "BONUS", Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_BONUS, j, $"SEG={i}"))
                                            .Datum1 = CheckString(currentDimensionID, "DATUM1", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={i}"))
                                            .Datum2 = CheckString(currentDimensionID, "DATUM2", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={i}"))
                                            .Datum3 = CheckString(currentDimensionID, "DATUM3", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={i}"))
                                            .Modifikator = CheckString(currentDimensionID, "MODIFICATOR", Cmmd.GetTextEx(ENUM_FIELD_TYPES.TP_MODIFIER, 1, $"SEG={i}"))
                                            Select Case .Modifikator
                                                Case "", "__"
                                                    .Modifikator = ""
                                                Case Else
                                                    .Modifikator = .Modifikator
                                            End Select
                                            .DimensionType = GeoDimType(Cmmd)
                                            .Symbol = MdlGdtSymbol.GdtSymbol(Cmmd, dim1, i)
                                            isTruePosGeoT = True
                                    End Select
                                    .IsGEOTOLCommand = True
                                    ' Min and Max are read for every axis row, whatever its label.
                                    .Min = CheckDouble(currentDimensionID, "MIN", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MIN, j, $"SEG={i}"))
                                    .Max = CheckDouble(currentDimensionID, "MAX", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MAX, j, $"SEG={i}"))
                                    .Skipped = Cmmd.Skipped
                                    .Counter = iCounter
                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                                End With
                                geoDimension.Add(dim1)
                            Next
                        End If
                    Next
                Next
            End If
            '############################# Profile Segment ###################################
            If UseProfileSegment Then
                ' This uses the same segment × element loop as the segment section, but Feat1 is
                ' always the first reference feature. LTol, Bonus and the modifier are not read
                ' here, so they leave the cleanup pass as 0 or empty.
                For i As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando
                    For j As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente
                        dim1 = New ClassDimension
                        With dim1
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1
                            .ID = Cmmd.DisplayID
                            currentDimensionID = .ID
                            .Feat1 = GetRefFeatID(Cmmd, 1)
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked
                            .Datum1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={i}")
                            .Datum2 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={i}")
                            .Datum3 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={i}")
                            .AxisLetter = "M"
                            .AxisLetterExtended = AxisLetterEx(dim1)
                            .IsGEOTOLCommand = True
                            .DimensionType = GeoDimType(Cmmd)
                            .Nominal = CheckDouble(currentDimensionID, "NOM", Cmmd.GetTextEx(ENUM_FIELD_TYPES.NOMINAL, j, $"SEG={i}"))
                            .Measured = CheckDouble(currentDimensionID, "MEAS", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MEASURED, j, $"SEG={i}"))
                            .UTol = CheckDouble(currentDimensionID, "UTOL", Cmmd.GetTextEx(ENUM_FIELD_TYPES.UPPER_TOLERANCE, j, $"SEG={i}"))
                            .OutOfTol = CheckDouble(currentDimensionID, "OOT", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_OUTTOL, j, $"SEG={i}"))
                            .Min = CheckDouble(currentDimensionID, "MIN", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MIN, j, $"SEG={i}"))
                            .Max = CheckDouble(currentDimensionID, "MAX", Cmmd.GetTextEx(ENUM_FIELD_TYPES.DIM_MAX, j, $"SEG={i}"))
                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter
                            .Symbol = MdlGdtSymbol.GdtSymbol(Cmmd, dim1, i)
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        geoDimension.Add(dim1)
                    Next
                Next
            End If
            '############################ Set Empty Double 0/String Nothing ###############################
            geoDimension.ForEach(
                Sub([dim])
                    ' The cleanup pass runs over all records built above: fields still equal to
                    ' Nothing get 0.0 or an empty string. Deviation, AxisLetter and Symbol are
                    ' left as they are.
                    If [dim].Min = Nothing Then [dim].Min = 0.0
                    If [dim].Max = Nothing Then [dim].Max = 0.0
                    If [dim].Nominal = Nothing Then [dim].Nominal = 0.0
                    If [dim].Measured = Nothing Then [dim].Measured = 0.0
                    If [dim].UTol = Nothing Then [dim].UTol = 0.0
                    If [dim].LTol = Nothing Then [dim].LTol = 0.0
                    If [dim].OutOfTol = Nothing Then [dim].OutOfTol = 0.0
                    If [dim].Bonus = Nothing Then [dim].Bonus = 0.0
                    If [dim].Datum1 = Nothing Then [dim].Datum1 = ""
                    If [dim].Datum2 = Nothing Then [dim].Datum2 = ""
                    If [dim].Datum3 = Nothing Then [dim].Datum3 = ""
                    If [dim].Modifikator = Nothing Then [dim].Modifikator = ""

                End Sub
            )
            ' dimensionError.ID is set only by the first recorded failure, so a non-empty ID means
            ' at least one value failed to convert in this call. The report itself is built only
            ' in debug mode.
            If dimensionError.ID IsNot Nothing Then
                If (MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode) Then
                    If (dimensionError.Doubles.Items.Count > 0) Or (dimensionError.Strings.Items.Count > 0) Then
                        Dim newLine As String = Environment.NewLine
                        Dim errorMsg As String = $"DIMENSION ERROR: {dimensionError.ID}{newLine}"
                        If (dimensionError.Doubles.Items.Count > 0) Then
                            Dim localValues = If(dimensionError.Doubles.Items.Count > 1, "values", "value")
                            ' The message gives the first exception text, then one line per failed
                            ' value in the form property, tab, original text in parentheses, for
                            ' example MEAS followed by (abc). The word "value" or "values" follows
                            ' the item count.
                            errorMsg = $"{errorMsg}// {dimensionError.Doubles.Ex}{newLine}{String.Join(newLine, dimensionError.Doubles.Items)}"
                            errorMsg = $"{errorMsg}{newLine}The {localValues} will be set to 0"
                        End If
                        If (dimensionError.Strings.Items.Count > 0) Then
                            Dim localValues = If(dimensionError.Strings.Items.Count > 1, "values", "value")
                            errorMsg = $"{errorMsg}// {dimensionError.Strings.Ex}{newLine}{String.Join(newLine, dimensionError.Strings.Items)}"
                            errorMsg = $"{errorMsg}{newLine}The {localValues} will be set to nothing"
                        End If
                        ' dim1 is the last record created here, or the empty initial one if no
                        ' section produced any, so its Marked and Skipped flags decide whether the
                        ' log is written. Line breaks are turned into "; " so that the entry stays
                        ' on one log line.
                        If dim1.Marked AndAlso (Not dim1.Skipped) Then
                            WriteLogFile(errorMsg.Replace(newLine, "; "))
                        End If
                    End If
                End If
            End If

            Return geoDimension

        Catch ex As Exception
            ' On any exception, the stack trace goes to the debug file and an empty list is
            ' returned, so records already built are dropped. iCounter and iDimensionCounter keep
            ' the increments made before the failure.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        Return New List(Of ClassDimension)
    End Function

    ''' <summary>
    ''' The warning form is opened modelessly with Show, so the call returns at once without waiting
    ''' for the user.
    ''' </summary>
    Private Sub ShowCustomMessage(msg As String)
        Dim customBox As New FrmWarning(msg)
        customBox.Show()
    End Sub

    ''' <summary>
    ''' Converts a field's text to Double. Text that parses directly, using the current culture, is
    ''' returned as is. Otherwise the text is treated as a table of lines and its last line, trimmed
    ''' of spaces, is parsed, and an empty last line gives 0.0. For example, "0.10" &amp; vbLf &amp;
    ''' "0.25" fails the first parse and yields 0.25.
    ''' </summary>
    Private Function CheckDouble(curDimId As String, curProp As String, sVal As String) As Double
        Try
            Dim newDoubleVal As Double = 0
            If Double.TryParse(sVal, newDoubleVal) Then
                Return Double.Parse(sVal)
            Else
                ' Splitting on line feeds and taking the UBound index picks the last line. A
                ' single-line value that cannot be parsed, such as "abc", therefore reaches
                ' Double.Parse unchanged and throws.
                Dim lastItemInTable As String = sVal.Split(vbLf)(UBound(sVal.Split(vbLf), 1)).Trim(" ")
                Return If(String.IsNullOrEmpty(lastItemInTable), 0.0, Double.Parse(lastItemInTable))
            End If
        Catch ex As System.Exception
            ' Any failure, including a Nothing input that makes Split throw, is recorded in the
            ' shared dimensionError. The first failure sets the ID and the exception text, and
            ' every failure adds a "property<tab>(text)" item. The function then returns 0.0 so
            ' the caller carries on.
            If dimensionError Is Nothing Then dimensionError = New DimError()
            If dimensionError.ID Is Nothing Then dimensionError.ID = curDimId
            If dimensionError.Doubles.Ex Is Nothing Then dimensionError.Doubles.Ex = ex.Message
            dimensionError.Doubles.Items.Add($"{curProp}{vbTab}({sVal})")
            Return 0.0
        End Try
    End Function

End Class
