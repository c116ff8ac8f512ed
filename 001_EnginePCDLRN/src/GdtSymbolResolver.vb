' Produces the GD&T callout text for a measurement command by trying three sources in turn: the
' tolerance command's segment callout, then the first non-blank of three callout text fields, then
' a fixed symbol chosen from the dimension type. Option Strict Off lets the late-bound
' IsToleranceCommand and ToleranceCommand members resolve at run time through CObj.
Option Strict Off
Option Explicit On

Imports PCDLRN


Module GdtSymbolResolver

   Public Function GdtSymbol(cmmd As PCDLRN.Command, cDim As ClassDimension, Optional segmentIndex As Integer = 0) As String
      Try
         If cmmd Is Nothing Then Return Nothing

         ' The inner Try is separate so that a failure on the late-bound members still lets the
         ' text-field lookup run.
         Try
            If CBool(CObj(cmmd).IsToleranceCommand) Then
               Dim toleranceCmmd = CObj(cmmd).ToleranceCommand
               If toleranceCmmd IsNot Nothing AndAlso Not toleranceCmmd.SegmentCount < segmentIndex Then
                  Return toleranceCmmd.SegmentCallout(segmentIndex).ToString
               End If
            End If
         Catch ex As Exception
         End Try
         ' Runs when the tolerance path throws or finds no callout.
         Dim fType = {ENUM_FIELD_TYPES.LINE1_CALLOUT, ENUM_FIELD_TYPES.LINE2_CALLOUT, ENUM_FIELD_TYPES.LINE3_CALLOUT}.
                 FirstOrDefault(Function(x) Not String.IsNullOrWhiteSpace(cmmd.GetText(x, segmentIndex)))


         ' FirstOrDefault gives the enum's zero default when no field has text, so only a positive
         ' field value is read; otherwise control falls through to LegacySymbol.
         If CInt(fType) > 0 Then
            Return cmmd.GetText(fType, segmentIndex)

         End If
      Catch ex As Exception
         ' Unexpected errors break into an attached debugger, then fall back to the legacy symbol.
         If Debugger.IsAttached Then Debugger.Break()
      End Try

      Return LegacySymbol(cDim)
   End Function

   Public Function LegacySymbol(cDim As ClassDimension) As String
      Try
         ' ToUpper makes the match case-insensitive. A Nothing cDim or DimensionType throws into
         ' the empty Catch and yields the default glyph.
         Select Case cDim.DimensionType.ToUpper
            Case "ANGULARITY" : Return "[⌧]"
            Case "PERPENDICULARITY" : Return "[⌨]"
            Case "FLATNESS", "FLATNESS_LOCATION", "TRUE_FLATNESS_LOCATION" : Return "[⌡]"
            Case "PROFILE", "PROFILE_SURFACE" : Return "[⌥]"
            Case "ROUNDNESS", "CIRCULARITY", "ROUNDNESS_LOCATION", "TRUE_ROUNDNESS_LOCATION" : Return "[⌢]"
            Case "PARALLELISM" : Return "[〈]"
            Case "CYLINDRICITY" : Return "[⌣]"
            Case "RUNOUT", "CIRCULAR_RUNOUT" : Return "[⌭]"
            Case "SYMMETRY" : Return "[⌬]"
            Case "POSITION", "TRUE_DIAM_LOCATION" : Return "[〉]"
            Case "PROFILE_LINE" : Return "[⌤]"
            ' Only these location types append a value: the glyph, a space, then cDim.Nominal.
            Case "D_LOCATION", "TRUE_D1_LOCATION", "TRUE_D2_LOCATION", "TRUE_D3_LOCATION", "TRUE_DF_LOCATION" : Return String.Format("⌕ {0}", cDim.Nominal)
            Case "CONCENTRICITY" : Return "[⌫]"
            Case "COAXIALITY" : Return "[⌶]"
            Case "SIZE" : Return "⌛"
            Case "TOTAL_RUNOUT" : Return "[⌮]"
            Case "STRAIGHTNESS", "STRAIGHTNESS_LOCATION", "TRUE_STRAIGHTNESS_LOCATION" : Return "[⌠]"
            Case "THICKNESS_GAGE" : Return "⍕"
            Case "READ_TEMPERATURE", "X_TEMPERATURE", "Y_TEMPERATURE", "Z_TEMPERATURE", "PART_TEMPERATURE" : Return "⌿"
            Case "A_LOCATION" : Return "⌘"
            Case "2D_ANGLE" : Return "2D ⌘"
            Case "3D_ANGLE" : Return "3D ⌘"
            Case "DISTANCE_GAGE", "CALIPER" : Return "⌞"
            Case "2D_DISTANCE" : Return "2D ⭰⭲"
            Case "3D_DISTANCE" : Return "3D ⭰⭲"
            Case "KEYIN" : Return "⌝"
         End Select
      Catch ex As Exception
      End Try
      ' Reached for unlisted dimension types and on any error.
      Return "⌜"
   End Function
End Module
