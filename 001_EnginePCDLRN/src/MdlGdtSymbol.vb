' Returns the text shown as a dimension's GD&T symbol for a PC-DMIS command. GdtSymbol tries three
' sources in order. First it takes the callout of the requested segment of a tolerance command.
' Next it takes the first non-blank of the three callout text lines. Last it falls back to
' LegacySymbol, which maps the dimension type name to a fixed glyph, usually in brackets. A
' Nothing command returns Nothing at once, without using the fallback.
Imports System.Linq

Module MdlGdtSymbol
    ''' <summary>
    ''' segmentIndex is used both to pick the tolerance segment and as the index passed to every
    ''' GetText call. With the default of 0, the first segment and its text are read.
    ''' </summary>
    Public Function GdtSymbol(cmmd As PCDLRN.Command, cDim As ClassDimension, Optional segmentIndex As Integer = 0) As String
        Try
            If cmmd Is Nothing Then
                Return Nothing
            End If
            ' A failure on the late-bound tolerance path, or no callout there, falls through to
            ' reading the three callout text lines instead.
            Try
                If CObj(cmmd).IsToleranceCommand Then
                    Dim tolerance As Object = CObj(cmmd).ToleranceCommand
                    If tolerance IsNot Nothing Then
                        ' The callout is read whenever segmentIndex is not greater than
                        ' SegmentCount. For example, a SegmentCount of 2 lets indices 0, 1 and 2
                        ' through. Any exception raised by SegmentCallout is swallowed by the
                        ' empty Catch below.
                        If Not tolerance.SegmentCount < segmentIndex Then
                            Return tolerance.SegmentCallout(segmentIndex).ToString
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Dim fields = {PCDLRN.ENUM_FIELD_TYPES.LINE1_CALLOUT, PCDLRN.ENUM_FIELD_TYPES.LINE2_CALLOUT, PCDLRN.ENUM_FIELD_TYPES.LINE3_CALLOUT}
            ' FirstOrDefault checks LINE1, then LINE2, then LINE3, and returns the first field
            ' whose text is not blank. When all three are blank it returns the enum's default
            ' value, 0.
            Dim myField = fields.FirstOrDefault(Function(x) Not String.IsNullOrWhiteSpace(cmmd.GetText(x, segmentIndex)))
            ' The > 0 test catches the default value returned when no line had text. In that case
            ' control falls through to LegacySymbol.
            If myField > 0 Then
                Return cmmd.GetText(myField, segmentIndex)
            End If
        Catch ex As Exception
            ' Execution breaks here only when a debugger is attached. Otherwise the error is
            ' dropped and the legacy mapping supplies the symbol.
            If Debugger.IsAttached Then Stop
        End Try
        Return LegacySymbol(cDim)
    End Function

    ''' <summary>
    ''' Matching ignores case because the type name is upper-cased first. A Nothing cDim or
    ''' DimensionType throws, which returns Nothing. A type not listed leaves the Select and gets
    ''' the generic "⌜".
    ''' </summary>
    Public Function LegacySymbol(cDim As ClassDimension) As String
        Try
            Select Case cDim.DimensionType.ToUpper
                Case "ANGULARITY"
                    Return "[⌧]"
                Case "PERPENDICULARITY"
                    Return "[⌨]"
                Case "FLATNESS", "FLATNESS_LOCATION", "TRUE_FLATNESS_LOCATION"
                    Return "[⌡]"
                Case "PROFILE", "PROFILE_SURFACE"
                    Return "[⌥]"
                Case "ROUNDNESS", "CIRCULARITY", "ROUNDNESS_LOCATION", "TRUE_ROUNDNESS_LOCATION"
                    Return "[⌢]"
                Case "PARALLELISM"
                    Return "[〈]"
                Case "CYLINDRICITY"
                    Return "[⌣]"
                Case "RUNOUT", "CIRCULAR_RUNOUT"
                    Return "[⌭]"
                Case "SYMMETRY"
                    Return "[⌬]"
                Case "POSITION", "TRUE_DIAM_LOCATION"
                    Return "[〉]"
                Case "PROFILE_LINE"
                    Return "[⌤]"
                Case "D_LOCATION", "TRUE_D1_LOCATION", "TRUE_D2_LOCATION", "TRUE_D3_LOCATION", "TRUE_DF_LOCATION"
                    ' These location types return a glyph followed by cDim.Nominal converted to
                    ' text, so the result carries the value as well as the symbol.
                    Return "⌕ " & cDim.Nominal

                Case "CONCENTRICITY"
                    Return "[⌫]"
                Case "COAXIALITY"
                    Return "[⌶]"
                Case "SIZE"
                    Return "⌛"
                Case "TOTAL_RUNOUT"
                    Return "[⌮]"
                Case "STRAIGHTNESS", "STRAIGHTNESS_LOCATION", "TRUE_STRAIGHTNESS_LOCATION"
                    Return "[⌠]"
                Case "THICKNESS_GAGE"
                    Return "⍕"

                ' All five temperature kinds share one glyph, so the output does not tell which
                ' axis or source was read.
                Case "READ_TEMPERATURE", "X_TEMPERATURE", "Y_TEMPERATURE", "Z_TEMPERATURE", "PART_TEMPERATURE"
                    Return "⌿"

                Case "A_LOCATION"
                    Return "⌘"
                Case "2D_ANGLE"
                    Return "2D ⌘"
                Case "3D_ANGLE"
                    Return "3D ⌘"

                Case "DISTANCE_GAGE", "CALIPER"
                    Return "⌞"
                Case "2D_DISTANCE"
                    Return "2D ⭰⭲"
                Case "3D_DISTANCE"
                    Return "3D ⭰⭲"
                Case "KEYIN"
                    Return "⌝"
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
        Return "⌜"
    End Function
End Module
