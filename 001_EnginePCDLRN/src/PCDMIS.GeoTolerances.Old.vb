' Turns one PCDLRN tolerance command's results into a list of ClassDimension report records.
' GetGeoTolValues reads the command's parameter counts once. It then runs up to five independent
' blocks, chosen by its Use… flags, in a fixed order: size, datum size, segments, geo summary and
' profile segments, each appending records to the same list. Numeric text goes through
' CheckDouble, which returns 0 for unreadable input and logs the failure in the shared
' dimensionError. The main function turns that error into a log line in debug mode. The counters
' iCounter and iDimensionCounter are not declared here, so their numbering carries on across
' calls.
Imports PcdAutomation
Imports Microsoft.Scripting.Utils
Imports PcdLib
Imports PCDLRN
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Partial Public Class PCDMIS

    ''' <summary>
    ''' Builds the records for one command. The flags pick which blocks run, and records appear in
    ''' block order. FolderAlleUserSettings is used only for the debug file written when an
    ''' exception escapes. Any such exception discards everything built so far, and the caller gets
    ''' an empty list.
    ''' </summary>
    Private Function GetGeoTolValues(FolderAlleUserSettings As String, ByRef Cmmd As Command, gUnit As String, gOutType As String, UseSize As Boolean, Optional UseDatum As Boolean = False,
                            Optional UseSegment As Boolean = False, Optional UseGeoSummary As Boolean = False, Optional UseProfileSegment As Boolean = False, Optional CommandIndex As Integer = -1) As List(Of ClassDimension)
        ' Offset added to the field index in the size block. It grows by one each time an extra
        ' record is produced. With a non-empty modifier list, i=1 reads index 1, the offset
        ' becomes 1 and the extra record reads index 2; then i=2 reads index 3, so no entry is
        ' read twice.
        Dim iAnzahlSetCalcModfiers As Integer = 0
        ' Running count of DF records in this call, passed to GetDFExten so each record gets its
        ' own position.
        Dim dfCounter As Integer = 0
        Dim dimensionId As String = Nothing

        ' A fresh error holder per call keeps CheckDouble failures from one command out of the
        ' next command's report.
        dimensionError = New DimError()
        Try
            Dim TruePositionFlag = False
            'parameter hole werte
            GeoParameters = GeoParamLesen(Cmmd)
            Dim bMultipleFirstElement As Boolean
            Dim dfExtension As String

            Dim xDimensionList As New List(Of ClassDimension)  'Geometry Objekt
            Dim xDimension = New ClassDimension 'Geometry Objekt

            '' TRUE DF (5.bt)
            If UseSize Then
                ' Val gives 0 for non-numeric text, so the size block runs only when the field
                ' reads as 1.
                If CInt(Val(Cmmd.GetFieldValueEx(PCDLRN.ENUM_FIELD_TYPES.USE_SIZE, 1, "SIZE"))) = 1 Then

                    For i As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente

                        ' The list is read at the fixed index 0, so every iteration sees the same
                        ' text and makes the same one-or-two-records choice.
                        Dim ModifierList As String = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.MODIFIER_LIST, 0, "SIZE")
                        If ModifierList <> "" Then
                            bMultipleFirstElement = True
                        Else
                            bMultipleFirstElement = False
                        End If

                        xDimension = New ClassDimension

                        With xDimension
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1

                            dfCounter += 1
                            dfExtension = GetDFExten(Cmmd, dfCounter)

                            .ID = Cmmd.DisplayID
                            dimensionId = .ID
                            ' Index i plus the offset, so entries used by earlier extra records
                            ' are skipped.
                            .Feat1 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.MODIFIER_LIST, i + iAnzahlSetCalcModfiers, "SIZE")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked

                            .AxisLetter = "DF"

                            ' AxisLetterEx receives the whole record, so AxisLetter must already
                            ' be set here.
                            .AxisLetterExtended = AxisLetterEx(xDimension)

                            .IsGEOTOLCommand = True

                            .DimensionType = "TRUE_DF_LOCATION"

                            .Nominal = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.SIZE_NOMINAL, i + iAnzahlSetCalcModfiers, "SIZE")
                            .Measured = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED, i + iAnzahlSetCalcModfiers, "SIZE")
                            .UTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.UPPER_TOLERANCE, i + iAnzahlSetCalcModfiers, "SIZE")
                            ' The lower tolerance comes from DimensionMinusTolerance rather than
                            ' raw text like the other fields; the final True argument is passed
                            ' unchanged in every block.
                            .LTol = DimensionMinusTolerance(Cmmd, PCDLRN.ENUM_FIELD_TYPES.LOWER_TOLERANCE, i + iAnzahlSetCalcModfiers, True, "SIZE")
                            .Deviation = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_DEVIATION, i + iAnzahlSetCalcModfiers, "SIZE")
                            .OutOfTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL, i + iAnzahlSetCalcModfiers, "SIZE")

                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter

                            ' Built from Nominal, so it must follow the Nominal assignment above.
                            .Symbol = $"⌕ {xDimension.Nominal}"

                            ' Fills UIDHigh and UIDLow through ByRef arguments, tying the record
                            ' to the command.
                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        xDimensionList.Add(xDimension)

                        ' A non-empty modifier list yields a second DF record per element, filled
                        ' from the next index.
                        If bMultipleFirstElement = True Then
                            xDimension = New ClassDimension
                            With xDimension
                                ' Incremented before any field is read, so this record takes the
                                ' entry after the one just used.
                                iAnzahlSetCalcModfiers += 1
                                iCounter += 1
                                iDimensionCounter += 1
                                .DimensionNumber = iDimensionCounter
                                .DimensionAxisCounter = 1

                                dfCounter += 1
                                dfExtension = GetDFExten(Cmmd, dfCounter)

                                .ID = Cmmd.DisplayID
                                dimensionId = .ID
                                .Feat1 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.MODIFIER_LIST, i + iAnzahlSetCalcModfiers, "SIZE")
                                .Unit = gUnit
                                .OutputType = gOutType
                                .Marked = Cmmd.Marked
                                .AxisLetter = "DF"

                                .AxisLetterExtended = AxisLetterEx(xDimension)

                                .IsGEOTOLCommand = True

                                .DimensionType = "TRUE_DF_LOCATION"

                                .Nominal = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.SIZE_NOMINAL, i + iAnzahlSetCalcModfiers, "SIZE")
                                .Measured = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED, i + iAnzahlSetCalcModfiers, "SIZE")
                                .UTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.UPPER_TOLERANCE, i + iAnzahlSetCalcModfiers, "SIZE")
                                .LTol = DimensionMinusTolerance(Cmmd, PCDLRN.ENUM_FIELD_TYPES.LOWER_TOLERANCE, i + iAnzahlSetCalcModfiers, True, "SIZE")
                                .Deviation = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_DEVIATION, i + iAnzahlSetCalcModfiers, "SIZE")
                                .OutOfTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL, i + iAnzahlSetCalcModfiers, "SIZE")

                                .Skipped = Cmmd.Skipped
                                .Counter = iCounter

                                .Symbol = $"⌕ {xDimension.Nominal}"

                                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                            End With
                            xDimensionList.Add(xDimension)
                        End If
                    Next i


                End If
            End If

            ''''hole werte out Datum
            If UseDatum Then
                ' Datum size records are produced only when the SHOW_OPTIONS toggle of the
                ' DATUMSIZE group equals 2.
                If Cmmd.GetToggleValueEx(PCDLRN.ENUM_FIELD_TYPES.SHOW_OPTIONS, 0, "DATUMSIZE") = 2 Then
                    For i As Integer = 1 To GeoParameters.AnzahlGesetztenBezuege

                        xDimension = New ClassDimension
                        With xDimension
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1

                            .ID = Cmmd.DisplayID
                            dimensionId = .ID
                            .Feat1 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_FEATNAME, i, "SIZE")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked
                            ' Letters run D1, D2 and so on by datum position. TypeGeoPos and
                            ' LegacySymbol both work from this letter.
                            .AxisLetter = "D" & i
                            .AxisLetterExtended = AxisLetterEx(xDimension)
                            .IsGEOTOLCommand = True
                            .DimensionType = TypeGeoPos(.AxisLetter)

                            .Nominal = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_NOMINAL, i, "SIZE")
                            .Measured = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_MEAS, i, "SIZE")
                            .UTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_PLUSTOL, i, "SIZE")
                            .LTol = DimensionMinusTolerance(Cmmd, PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_MINUSTOL, i, True, "SIZE")
                            .Deviation = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_DEV, i, "SIZE")
                            .OutOfTol = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_FOS_OUTTOL, i, "SIZE")

                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter

                            .Symbol = LegacySymbol(xDimension)

                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        xDimensionList.Add(xDimension)
                    Next i
                End If
            End If

            ''hole werte datum
            If UseSegment Then

                ' Segments form the outer loop and elements the inner one. For 2 segments and 3
                ' elements this gives 6 records, ordered segment 1 elements 1–3, then segment 2
                ' elements 1–3.
                For j As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando

                    For i As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente

                        xDimension = New ClassDimension
                        With xDimension
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1
                            .ID = Cmmd.DisplayID
                            dimensionId = .ID
                            ' The "SEG=j" argument picks the segment; i picks the element within
                            ' it.
                            .Feat1 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REF_ID, i, $"SEG={j}")
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked

                            ' The three datum slots are read per segment, not per element, so
                            ' every element of a segment shares them.
                            .Datum1 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={j}")
                            .Datum2 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={j}")
                            .Datum3 = Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={j}")

                            .Modifikator = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.TP_MODIFIER, 1, $"SEG={j}")

                            ' "__" and an empty string both become an empty modifier.
                            Select Case .Modifikator
                                Case String.Empty, "__"
                                    .Modifikator = ""
                                Case Else
                                    .Modifikator = .Modifikator
                            End Select

                            .AxisLetter = "M"
                            .AxisLetterExtended = AxisLetterEx(xDimension)
                            .IsGEOTOLCommand = True

                            .DimensionType = GeoDimType(Cmmd)

                            ' Each value carries a short tag, so a parse failure names the
                            ' property it came from in the error report.
                            .Nominal = CheckDouble(dimensionId, "NOM", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.NOMINAL, i, $"SEG={j}"))
                            .Measured = CheckDouble(dimensionId, "MEAS", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED, i, $"SEG={j}"))
                            .UTol = CheckDouble(dimensionId, "UTOL", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.UPPER_TOLERANCE, i, $"SEG={j}"))
                            .LTol = DimensionMinusTolerance(Cmmd, PCDLRN.ENUM_FIELD_TYPES.LOWER_TOLERANCE, i, True, $"SEG={j}")
                            .Deviation = CheckDouble(dimensionId, "DEV", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_DEVIATION, i, $"SEG={j}"))
                            .OutOfTol = CheckDouble(dimensionId, "OOT", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL, i, $"SEG={j}"))
                            .Min = CheckDouble(dimensionId, "MIN", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MIN, i, $"SEG={j}"))
                            .Max = CheckDouble(dimensionId, "MAX", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MAX, i, $"SEG={j}"))
                            .Bonus = CheckDouble(dimensionId, "BONUS", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_BONUS, i, $"SEG={j}"))
                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter
                            ' The segment number is passed so the symbol matches this segment.
                            .Symbol = GdtSymbol(Cmmd, xDimension, j)

                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        xDimensionList.Add(xDimension)
                    Next i 'alle Elemente bef√ºllt (max 4, z.B. X, Y, Z, M)

                Next j 'alle Segmente bef√ºllt
            End If

            ''hole Werte CGGEOSUM
            If UseGeoSummary = True Then 'GEOTOLSUM

                For j As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando

                    For i As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente

                        ' An axis count of -1 produces no records for the element. The loop runs 0
                        ' to AnzahlAchsen inclusive, so a count of 3 yields 4 records with
                        ' tolIndex 0–3.
                        If GeoParameters.AnzahlAchsen > -1 Then

                            For tolIndex As Integer = 0 To GeoParameters.AnzahlAchsen

                                xDimension = New ClassDimension


                                With xDimension
                                    iCounter += 1
                                    iDimensionCounter += 1
                                    .DimensionNumber = iDimensionCounter
                                    ' DimensionAxisCounter is 1-based, while tolIndex is 0-based.
                                    .DimensionAxisCounter = tolIndex + 1
                                    .ID = Cmmd.DisplayID
                                    dimensionId = .ID
                                    .Feat1 = GetFeatID(Cmmd, i, j)
                                    .Unit = gUnit
                                    .OutputType = gOutType
                                    .Marked = Cmmd.Marked
                                    Try

                                        ' Report label fields hold one line-feed-separated value
                                        ' per axis, and tolIndex picks the line. If there are
                                        ' fewer lines, the index throws, the catch ignores it, and
                                        ' the property keeps its default.
                                        .Nominal = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_NOMINAL, i, $"SEG={j}").Split(Chr(10))(tolIndex)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        .Measured = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_MEAS, i, $"SEG={j}").Split(Chr(10))(tolIndex)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        .Deviation = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_DEV, i, $"SEG={j}").Split(Chr(10))(tolIndex)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' If this read fails, AxisLetter stays at its default and
                                        ' the Select below matches no case, leaving DimensionType
                                        ' and Symbol unset.
                                        .AxisLetter = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_AXIS, i, $"SEG={j}").Split(Chr(10))(tolIndex)
                                    Catch ex As Exception

                                    End Try
                                    .AxisLetterExtended = AxisLetterEx(xDimension)

                                    ' X, Y, Z, PR and PA get only a positional type and symbol.
                                    ' Only TP also gets tolerances, bonus, datums and modifier.
                                    Select Case .AxisLetter

                                        Case "X", "Y", "Z", "PR", "PA"

                                            .DimensionType = TypeGeoPos(.AxisLetter)

                                            .Symbol = LegacySymbol(xDimension)

                                        Case "TP"

                                            .UTol = CheckDouble(dimensionId, "UTOL", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_PLUSTOL, i, $"SEG={j}"))
                                            ' Unlike the report-label reads around it, the lower
                                            ' tolerance comes from LOWER_TOLERANCE for element i,
                                            ' so every axis line of an element gets the same
                                            ' value.
                                            .LTol = DimensionMinusTolerance(Cmmd, PCDLRN.ENUM_FIELD_TYPES.LOWER_TOLERANCE, i, True, $"SEG={j}")
                                            .OutOfTol = CheckDouble(dimensionId, "OOT", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_OUTTOL, i, $"SEG={j}"))
                                            .Bonus = CheckDouble(dimensionId, "BONUS", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_BONUS, i, $"SEG={j}"))
                                            ' CheckString is used here, so failures on these
                                            ' fields fall under the string side of the error
                                            ' report.
                                            .Datum1 = CheckString(dimensionId, "DATUM1", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={j}"))
                                            .Datum2 = CheckString(dimensionId, "DATUM2", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={j}"))
                                            .Datum3 = CheckString(dimensionId, "DATUM3", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={j}"))
                                            .Modifikator = CheckString(dimensionId, "MODIFICATOR", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.TP_MODIFIER, 1, $"SEG={j}"))

                                            Select Case .Modifikator
                                                Case String.Empty, "__"
                                                    .Modifikator = ""
                                                Case Else
                                                    .Modifikator = .Modifikator
                                            End Select
                                            .DimensionType = GeoDimType(Cmmd)

                                            'CGPROFILE gilt auch für ein Segment als PROFILE
                                            .Symbol = GdtSymbol(Cmmd, xDimension, j)


                                            ' Once any TP axis is seen, this flag is true for the
                                            ' rest of the call and feeds the pass after the
                                            ' blocks.
                                            TruePositionFlag = True

                                    End Select

                                    .IsGEOTOLCommand = True
                                    ' Min and Max are read per element, so every axis record of
                                    ' that element carries the same pair.
                                    .Min = CheckDouble(dimensionId, "MIN", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MIN, i, $"SEG={j}"))
                                    .Max = CheckDouble(dimensionId, "MAX", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MAX, i, $"SEG={j}"))
                                    .Skipped = Cmmd.Skipped
                                    .Counter = iCounter

                                    Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

                                End With

                                xDimensionList.Add(xDimension)
                            Next
                        End If
                    Next i 'alle Elemente befüllt (max 4, z.B. X, Y, Z, M)

                Next j 'alle Segmente befüllt
            End If

            ''hole werte für Profil segment
            If UseProfileSegment = True Then

                ' Same segment-by-element layout as the segment block. It adds no modifier, lower
                ' tolerance or bonus.
                For j As Integer = 1 To GeoParameters.AnzahlSegmenteImKommando
                    For i As Integer = 1 To GeoParameters.AnzahlAusgegebenenElemente

                        xDimension = New ClassDimension
                        With xDimension
                            iCounter += 1
                            iDimensionCounter += 1
                            .DimensionNumber = iDimensionCounter
                            .DimensionAxisCounter = 1

                            .ID = Cmmd.DisplayID
                            dimensionId = .ID
                            ' The reference feature is always taken at index 1, so all records of
                            ' this block share one Feat1.
                            .Feat1 = GetRefFeatID(Cmmd, 1)
                            .Unit = gUnit
                            .OutputType = gOutType
                            .Marked = Cmmd.Marked

                            .Datum1 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 1, $"SEG={j}")
                            .Datum2 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 2, $"SEG={j}")
                            .Datum3 = Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DATUM_ID, 3, $"SEG={j}")

                            .AxisLetter = "M"
                            .AxisLetterExtended = AxisLetterEx(xDimension)
                            .IsGEOTOLCommand = True

                            .DimensionType = GeoDimType(Cmmd)
                            .Nominal = CheckDouble(dimensionId, "NOM", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.NOMINAL, i, $"SEG={j}"))
                            .Measured = CheckDouble(dimensionId, "MEAS", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MEASURED, i, $"SEG={j}"))
                            .UTol = CheckDouble(dimensionId, "UTOL", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.UPPER_TOLERANCE, i, $"SEG={j}"))
                            .OutOfTol = CheckDouble(dimensionId, "OOT", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_OUTTOL, i, $"SEG={j}"))
                            .Min = CheckDouble(dimensionId, "MIN", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MIN, i, $"SEG={j}"))
                            .Max = CheckDouble(dimensionId, "MAX", Cmmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.DIM_MAX, i, $"SEG={j}"))


                            .Skipped = Cmmd.Skipped
                            .Counter = iCounter

                            .Symbol = GdtSymbol(Cmmd, xDimension, j)


                            Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
                        End With
                        xDimensionList.Add(xDimension)
                    Next i 'alle Elemente bef√ºllt (max 4, z.B. X, Y, Z, M)

                Next j 'alle Segmente bef√ºllt
            End If

            ' Runs after every block, so a TP axis found in the geo summary marks every record of
            ' this call, including size and datum records.
            xDimensionList.ForEach(Sub(ClassDimension)
                                       ClassDimension.ProfileSegment = TruePositionFlag
                                   End Sub)

            ' An ID is set only when CheckDouble, or a helper that fills the same holder, recorded
            ' a failure during this call.
            If dimensionError.ID IsNot Nothing Then
                If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then
                    ' Either collection being non-empty is enough. Each section below is appended
                    ' only for a collection that has entries.
                    If dimensionError.Doubles.Items.Count > 0 Or dimensionError.Strings.Items.Count > 0 Then
                        Dim nl = Environment.NewLine
                        Dim displayErrorMessage As String = String.Format("DIMENSION ERROR: {0}{1}", dimensionError.ID, nl)
                        If dimensionError.Doubles.Items.Count > 0 Then
                            Dim value As String
                            ' Picks singular or plural wording from the item count.
                            If dimensionError.Doubles.Items.Count > 1 Then
                                value = "values"
                            Else
                                value = "value"
                            End If

                            ' For ID "DIM1" and one failure "NOM<tab>(abc)", the text becomes
                            ' "DIMENSION ERROR: DIM1", the exception message after "//", the item,
                            ' then "The value will be set to 0", each on its own line.
                            displayErrorMessage = $"{displayErrorMessage}// {dimensionError.Doubles.Ex}{nl}{String.Join(nl, dimensionError.Doubles.Items)}"
                            ' The 0 matches what CheckDouble returns for an unreadable value.
                            displayErrorMessage = $"{displayErrorMessage}{nl}The {value} will be set to 0"
                        End If
                        If dimensionError.Strings.Items.Count > 0 Then
                            Dim value As String
                            If dimensionError.Strings.Items.Count > 1 Then
                                value = "values"
                            Else
                                value = "value"
                            End If

                            displayErrorMessage = $"{displayErrorMessage}// {dimensionError.Strings.Ex}{nl}{String.Join(nl, dimensionError.Strings.Items)}"
                            displayErrorMessage = $"{displayErrorMessage}{nl}The {value} will be set to nothing"
                        End If
                        ' Marked and Skipped come from the last record built, not from the failing
                        ' one. Newlines become "; " so the entry fits on one log line.
                        If xDimension.Marked AndAlso Not xDimension.Skipped Then WriteLogFile(displayErrorMessage.Replace(nl, "; "))
                    End If
                End If
            End If
            Return xDimensionList
        Catch ex As Exception
            ' Only the stack trace is written. Records already collected are dropped, and the
            ' empty list below is returned.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return New List(Of ClassDimension)
    End Function

    ''' <summary>
    ''' Show is non-modal, so the call returns at once and the form stays open independently of the
    ''' caller.
    ''' </summary>
    Private Sub ShowCustomMessage(msg As String)
        ' Instantiate the dialog box
        Dim dlg As FrmWarning
        dlg = New FrmWarning(msg)

        ' Open the dialog box
        dlg.Show()
    End Sub

    ''' <summary>
    ''' Parses the whole text first, using the current culture's number format. If that fails, it
    ''' takes the last line-feed-separated part, trimmed of spaces: "1.5"+LF+"2.25 " gives 2.25. An
    ''' empty last part gives 0. Anything still unparseable, including Nothing, which throws on
    ''' Split, is caught and recorded, and 0 is returned.
    ''' </summary>
    Private Function CheckDouble(curDimId As String, curProp As String, sVal As String) As Double
        Dim d As Double
        Dim curFunc = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim mydouble As Double = 0.0
            If Double.TryParse(sVal, mydouble) Then
                Return Double.Parse(sVal)
            Else
                ' UBound of the split array is the last index, so only the final line is parsed.
                Dim curVal = sVal.Split(Chr(10))(UBound(sVal.ToString.Split(Chr(10)))).Trim(" "c)

                If Not String.IsNullOrEmpty(curVal) Then
                    Return Double.Parse(curVal)
                Else
                    Return 0.0
                End If
            End If
        Catch ex As Exception
            ' Covers calls made before GetGeoTolValues has created a holder.
            If dimensionError Is Nothing Then
                dimensionError = New DimError()
            End If
            ' Only the first failing dimension's ID is kept. Later failures in the same call are
            ' listed under it.
            If dimensionError.ID Is Nothing Then
                dimensionError.ID = curDimId
            End If
            ' Only the first exception message is kept for the double section.
            If dimensionError.Doubles.Ex Is Nothing Then
                dimensionError.Doubles.Ex = ex.Message
            End If

            ' Every failure adds one item: the property tag, a tab, and the raw text in
            ' parentheses.
            dimensionError.Doubles.Items.Add($"{curProp}{vbTab}({sVal})")


        End Try

        ' Reached only through the catch, so failed values become 0.
        Return 0.0
    End Function
End Class
