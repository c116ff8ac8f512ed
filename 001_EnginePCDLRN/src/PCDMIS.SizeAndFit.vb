' Turns PC-DMIS SIZE dimension commands into ClassDimension records and looks up fit tolerances in
' tab-separated tolerance tables. Both SIZE readers advance the shared counters iCounter and
' iDimensionCounter once per call and read per-dimension fields at index iCounter, so they must be
' called in the same order the commands are processed. The ISO reader takes its axis letter from
' GetSizeModifier and picks tolerances and symbol by the command's MODE_TYPE toggle, while the
' ASME reader computes the deviation itself. GetFitParameter splits a tolerance code into letters
' and grade and reads the matching row from a .tol file next to the executing assembly. Every
' method catches exceptions, writes the stack trace through DebugdateiSchreibenUndSchliessen and
' returns an empty object or a fallback string.
Imports System.IO
Imports PCDLRN

Partial Public Class PCDMIS

#Region "SIZE"
    ''' <summary>
    ''' Both counters advance before any field is read, so the fields at index iCounter belong to
    ''' this call; if an exception follows, the counters stay advanced even though an empty
    ''' ClassDimension is returned.
    ''' </summary>
    Private Function GetDataFrom_ISO_SIZE_COMMAND(ByVal FolderAlleUserSettings As String, ByRef Cmmd As Command, ByVal SizeType As Integer, Optional ByVal CommandIndex As Integer = -1) As ClassDimension
        Try
            iCounter += 1
            iDimensionCounter += 1
            Dim m_Dimension = New ClassDimension
            With m_Dimension
                .DimensionNumber = iDimensionCounter
                .DimensionAxisCounter = 1
                .ID = Cmmd.DisplayID
                .Feat1 = GetRefFeatID(Cmmd, 1)
                .Feat2 = GetRefFeatID(Cmmd, 2)
                .Feat3 = GetRefFeatID(Cmmd, 3)
                ' The datums come from the shared mdlVariablen.PCD.DimCmd object, not from Cmmd,
                ' so they reflect whatever that object currently holds.
                .Datum1 = mdlVariablen.PCD.DimCmd.Datum1
                .Datum2 = mdlVariablen.PCD.DimCmd.DATUM2
                .Datum3 = mdlVariablen.PCD.DimCmd.Datum3
                .Standard = Cmmd(ENUM_FIELD_TYPES.STANDARD, 0).ToString
                ' Toggle 1 gives INCH and 2 gives MM; any other value leaves Unit empty.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                    Case 1 : .Unit = "INCH"
                    Case 2 : .Unit = "MM"
                    Case Else : .Unit = ""
                End Select
                ' An output mode outside these four leaves OutputType at the ClassDimension
                ' default.
                Select Case mdlVariablen.PCD.DimCmd.OutputMode
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH : .OutputType = "BOTH"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE : .OutputType = "NONE"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT : .OutputType = "REPORT"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS : .OutputType = "STATS"
                End Select
                .Marked = Cmmd.Marked
                ' SizeType picks the modifier field: 1049 reads UPPER_MODIFIER, 340 and 1050 read
                ' LOWER_MODIFIER, and any other value leaves AxisLetter unset.
                Select Case SizeType

                    Case 1049
                        .AxisLetter = GetSizeModifier(Cmmd, PCDLRN.ENUM_FIELD_TYPES.UPPER_MODIFIER, FolderAlleUserSettings)

                    Case 340, 1050
                        .AxisLetter = GetSizeModifier(Cmmd, PCDLRN.ENUM_FIELD_TYPES.LOWER_MODIFIER, FolderAlleUserSettings)

                End Select
                ' AxisLetterEx receives the whole dimension, so it must run after AxisLetter has
                ' been assigned.
                .AxisLetterExtended = AxisLetterEx(m_Dimension)
                .OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, iCounter)
                .Skipped = Cmmd.Skipped
                .DimensionType = "SIZE"
                .IsSIZECommand = True
                .Deviation = Cmmd(ENUM_FIELD_TYPES.DIM_DEVIATION, iCounter)
                ' SizeType also serves as the field type for the measured value.
                .Measured = Cmmd(SizeType, iCounter)
                .Modifikator = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                .Range = Cmmd(ENUM_FIELD_TYPES.RANGE, 0)
                .Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, iCounter)
                .ToleranceCode = Cmmd(ENUM_FIELD_TYPES.TOLERANCE_CODE, iCounter)
                ' The MODE_TYPE toggle selects where the tolerances come from; a toggle other than
                ' 1, 2 or 3 leaves UTol, LTol and Symbol unset.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)

                    Case 1
                        .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter, False, "")
                        ' The upper tolerance is read as a number only when its text is numeric;
                        ' empty or non-numeric text gives 0.
                        Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter))
                            Case False : .UTol = 0.0R
                            Case True : .UTol = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                        End Select

                        ' "M" is what GetSizeModifier returns when no modifier text exists, so
                        ' that case goes to the legacy symbol; otherwise the symbol joins nominal
                        ' and modifier, e.g. nominal 10 and modifier "GG" give "⌕ 10 GG".
                        If m_Dimension.AxisLetter = "M" Then
                            .Symbol = GdtSymbolResolver.LegacySymbol(m_Dimension)
                        Else
                            .Symbol = String.Format("⌕ {0} {1}", .Nominal, .AxisLetter)
                        End If

                    Case 2

                        ' Mode 2 reads both tolerances as text; blank text becomes 0, but
                        ' non-blank text that CDbl cannot parse throws and ends in the outer
                        ' handler.
                        Dim m_UpperTolText As String = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                        Dim m_LowerTolText As String = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter)
                        .UTol = If(String.IsNullOrWhiteSpace(m_UpperTolText), 0.0R, CDbl(m_UpperTolText))
                        .LTol = If(String.IsNullOrWhiteSpace(m_LowerTolText), 0.0R, CDbl(m_LowerTolText))
                        ' In this mode the symbol shows the tolerance code instead of the
                        ' modifier.
                        .Symbol = String.Format("⌕ {0} {1}", .Nominal, .ToleranceCode)

                    Case 3

                        ' Mode 3 has no lower tolerance; the upper tolerance is the range field at
                        ' index iCounter, while .Range above was read at index 0.
                        .LTol = 0.0R
                        Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.RANGE, iCounter))
                            Case False : .UTol = 0.0R
                            Case True : .UTol = Cmmd(ENUM_FIELD_TYPES.RANGE, iCounter)
                        End Select
                        .Symbol = String.Format("⌕ {0} {1}", .Range, .AxisLetter)


                End Select
                .Counter = iCounter
                ' The command's unique ID is returned through the two ByRef arguments into UIDHigh
                ' and UIDLow.
                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
            End With
            Return m_Dimension
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        ' Reached only after an exception, with the counters already advanced.
        Return New ClassDimension
    End Function

    ''' <summary>
    ''' Joins every entry of the given modifier field, indices 1 to Count, with single spaces, e.g.
    ''' entries "A" and "B" give "A B". No entries, or the single text "__", yields "M", which the
    ''' ISO reader uses to choose the legacy symbol; "" is returned only after an exception.
    ''' </summary>
    Private Function GetSizeModifier(ByVal PcdCom As Command, ByVal CmdEnum As ENUM_FIELD_TYPES, ByVal FolderAlleUserSettings As String) As String
        Try
            Dim iCounter As Integer
            Dim Modifier As String = ""
            Dim Count As Integer = PcdCom.GetDataTypeCount(CmdEnum)
            For iCounter = 1 To Count
                If Modifier = "" Then
                    Modifier = PcdCom.GetText(CmdEnum, iCounter)
                Else
                    Modifier &= " " & PcdCom.GetText(CmdEnum, iCounter)
                End If
            Next
            If Modifier = "" OrElse Modifier = "__" Then
                Return "M"
            Else
                Return Modifier
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Same header, counter and unit handling as the ISO reader, but the axis letter is the first
    ''' MODIFIER_LIST entry for 1049 or the fixed "LOCAL" for 1050, and tolerances always come from
    ''' the lower and upper tolerance fields regardless of mode. SizeType 340 has no case here, so
    ''' AxisLetter stays unset for it.
    ''' </summary>
    Private Function GetDataFrom_ASME_SIZE_COMMAND(ByVal FolderAlleUserSettings As String, ByRef Cmmd As Command, ByVal SizeType As Integer, Optional ByVal CommandIndex As Integer = -1) As ClassDimension
        Try
            iCounter += 1
            iDimensionCounter += 1
            Dim m_Dimension = New ClassDimension
            With m_Dimension
                .DimensionNumber = iDimensionCounter
                .DimensionAxisCounter = 1
                .ID = Cmmd.DisplayID
                .Feat1 = GetRefFeatID(Cmmd, 1)
                .Feat2 = GetRefFeatID(Cmmd, 2)
                .Feat3 = GetRefFeatID(Cmmd, 3)
                .Datum1 = mdlVariablen.PCD.DimCmd.Datum1
                .Datum2 = mdlVariablen.PCD.DimCmd.DATUM2
                .Datum3 = mdlVariablen.PCD.DimCmd.Datum3
                .Standard = Cmmd(ENUM_FIELD_TYPES.STANDARD, 0).ToString
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0)
                    Case 1 : .Unit = "INCH"
                    Case 2 : .Unit = "MM"
                    Case Else : .Unit = ""
                End Select
                Select Case mdlVariablen.PCD.DimCmd.OutputMode
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_BOTH : .OutputType = "BOTH"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_NONE : .OutputType = "NONE"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_REPORT : .OutputType = "REPORT"
                    Case ENUM_DIM_OUTPUTTYPE.DIMOUTPUT_STATS : .OutputType = "STATS"
                End Select
                .Marked = Cmmd.Marked
                Select Case SizeType
                    Case 1049


                        .AxisLetter = Cmmd.GetText(ENUM_FIELD_TYPES.MODIFIER_LIST, 1)

                    Case 1050

                        .AxisLetter = "LOCAL"

                End Select
                .AxisLetterExtended = AxisLetterEx(m_Dimension)
                ' Unlike the ISO reader, the range is read at index iCounter.
                .Range = Cmmd(ENUM_FIELD_TYPES.RANGE, iCounter)
                .Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, iCounter)
                .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter, False, "")
                Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter))
                    Case False : .UTol = 0.0R
                    Case True : .UTol = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                End Select
                .OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, iCounter)
                .Skipped = Cmmd.Skipped
                .DimensionType = "SIZE"
                .IsSIZECommand = True
                .Measured = Cmmd(SizeType, iCounter)
                ' Deviation is computed here rather than read from the command, e.g. measured
                ' 25.03 and nominal 25.00 give 0.03.
                .Deviation = .Measured - .Nominal
                .Counter = iCounter
                ' ASME sizes always get this fixed symbol.
                .Symbol = "⌛"
                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
            End With
            Return m_Dimension
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return New ClassDimension
    End Function

#End Region

#Region "FIT"
    ''' <summary>
    ''' Returns the fit deviations for a tolerance code such as "H7" at a given nominal size, in
    ''' table units divided by 1000, or 0 tolerances when no file or row matches.
    ''' </summary>
    Private Function GetFitParameter(ByVal FolderAlleUserSettings As String, ByVal ToleranceCode As String, ByVal Nominal As Double) As FitParameter_
        Dim m_LowerTol As Double
        Dim m_UpperTol As Double
        Try
            Dim m_FitPar = New FitParameter_
            ' Every non-digit character is collected into TK; for "H7" TK becomes "H" and Index
            ' takes the remaining last character, "7", which assumes letters precede the grade
            ' digits.
            For s As Integer = 1 To ToleranceCode.Length
                If Not IsNumeric(Mid(ToleranceCode, s, 1)) Then
                    m_FitPar.TK &= Mid(ToleranceCode, s, 1)
                End If
            Next s
            m_FitPar.Index = Right(ToleranceCode, ToleranceCode.Length - m_FitPar.TK.Length)
            Dim m_ToleranceTablePath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"
            If Right(m_ToleranceTablePath, 1) <> "\" Then m_ToleranceTablePath = m_ToleranceTablePath & "\"

            ' The table file is the lowercased letter part plus ".tol" in the Files folder beside
            ' the executing assembly, e.g. Files\h.tol for both "H7" and "h7".
            Dim m_TKFilePath = m_ToleranceTablePath & "Files\" & m_FitPar.TK.ToLower & ".tol"
            If IO.File.Exists(m_TKFilePath) Then
                Dim aLines() As String = IO.File.ReadAllLines(m_TKFilePath)
                Dim i As Integer = 0
                Dim aCurrentLine As String
                ' The first two lines are read and discarded as header rows before the row loop
                ' starts.
                If i < aLines.Length Then aCurrentLine = aLines(i) : i += 1
                If i < aLines.Length Then aCurrentLine = aLines(i) : i += 1
                While i < aLines.Length
                    aCurrentLine = aLines(i) : i += 1
                    ' Column 0 is the lower and column 1 the upper bound of the nominal range; a
                    ' non-numeric column 0 means an open lower bound, matching any positive
                    ' nominal up to column 1. The first matching row wins.
                    Select Case IsNumeric((Split(aCurrentLine, vbTab)(0)))
                        Case False

                            If Nominal > 0.0R Then
                                If Nominal <= CDbl(Split(aCurrentLine, vbTab)(1)) Then
                                    'MM Lower
                                    Try
                                        ' For grade Index, column 2*Index holds the upper and
                                        ' column 2*Index+1 the lower deviation, divided by 1000;
                                        ' e.g. Index 7 reads columns 14 and 15, and 25 becomes
                                        ' 0.025. A missing or non-numeric column gives 0 through
                                        ' the local handler.
                                        Select Case IsNumeric(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index) + 1))
                                            Case False : m_LowerTol = 0
                                            Case True : m_LowerTol = CDbl(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index) + 1)) / 1000
                                        End Select
                                    Catch ex As Exception
                                        m_LowerTol = 0
                                    End Try
                                    'MM Upper

                                    Try
                                        Select Case IsNumeric(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index)))
                                            Case False : m_UpperTol = 0
                                            Case True : m_UpperTol = CDbl(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index))) / 1000
                                        End Select
                                    Catch ex As Exception
                                        m_UpperTol = 0
                                    End Try

                                    ' A letter part that is already lowercase keeps the deviations
                                    ' as read; otherwise they are negated and swapped, e.g. upper
                                    ' 0.025 and lower 0 give LTol -0.025 and UTol 0.
                                    Select Case If(m_FitPar.TK.ToLower = m_FitPar.TK, True, False)
                                        Case True
                                            'Einheitsbohrung
                                            m_FitPar.LTol = m_LowerTol
                                            m_FitPar.UTol = m_UpperTol
                                        Case False
                                            'Einheitswelle
                                            m_FitPar.LTol = -m_UpperTol
                                            m_FitPar.UTol = -m_LowerTol
                                    End Select
                                    Return m_FitPar
                                End If
                            End If

                        Case True
                            ' Numeric lower bound: the row matches only when lower < Nominal <=
                            ' upper, so a nominal equal to a boundary falls into the lower row.
                            If Nominal > CDbl(Split(aCurrentLine, vbTab)(0)) Then
                                If Nominal <= CDbl(Split(aCurrentLine, vbTab)(1)) Then

                                    'MM Lower
                                    Try
                                        Select Case IsNumeric(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index) + 1))
                                            Case False : m_LowerTol = 0
                                            Case True : m_LowerTol = CDbl(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index) + 1)) / 1000
                                        End Select
                                    Catch ex As Exception
                                        m_LowerTol = 0
                                    End Try
                                    'MM Upper

                                    Try
                                        Select Case IsNumeric(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index)))
                                            Case False : m_UpperTol = 0
                                            Case True : m_UpperTol = CDbl(Split(aCurrentLine, vbTab)(2 * (m_FitPar.Index))) / 1000
                                        End Select
                                    Catch ex As Exception
                                        m_UpperTol = 0
                                    End Try

                                    ' Same mirroring rule as in the open-bound branch above.
                                    Select Case If(m_FitPar.TK.ToLower = m_FitPar.TK, True, False)
                                        Case True
                                            'Einheitsbohrung
                                            m_FitPar.LTol = m_LowerTol
                                            m_FitPar.UTol = m_UpperTol
                                        Case False
                                            'Einheitswelle
                                            m_FitPar.LTol = -m_UpperTol
                                            m_FitPar.UTol = -m_LowerTol
                                    End Select

                                    Return m_FitPar
                                End If
                            End If

                    End Select
                End While
                ' No row matched, including any nominal at or below 0 that reaches only open-bound
                ' rows, so both tolerances are 0 while TK and Index are kept.
                m_FitPar.LTol = 0
                m_FitPar.UTol = 0

            Else
                ' A missing table file also yields zero tolerances.
                m_FitPar.LTol = 0
                m_FitPar.UTol = 0
            End If
            Return m_FitPar
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        ' After an exception, such as a non-numeric column 1, a fresh FitParameter_ is returned,
        ' losing TK and Index.
        Return New FitParameter_
    End Function

#End Region

    ''' <summary>
    ''' Maps feature-control-frame type numbers 2 to 19 to their names; any other number, including
    ''' 0 and 1, returns "UNKNOWN DIMENSION TYPE".
    ''' </summary>
    Public Function FctSelectFCFType(ByVal iFCFTypeNumber As Integer, ByVal FolderAlleUserSettings As String) As String
        Try
            Select Case iFCFTypeNumber
                Case 2 : Return "TRUE_DIAM_LOCATION"
                Case 3 : Return "DISTANCE"
                Case 4 : Return "ANGLE_BETWEEN"
                Case 5 : Return "CONCENTRICITY"
                Case 6 : Return "COAXIALITY"
                Case 7 : Return "CIRCULARITY"
                Case 8 : Return "CYLINDRICITY"
                Case 9 : Return "STRAIGHTNESS"
                Case 10 : Return "FLATNESS"
                Case 11 : Return "PERPENDICULARITY"
                Case 12 : Return "PARALLELISM"
                Case 13 : Return "TOTAL_RUNOUT"
                Case 14 : Return "CIRCULAR_RUNOUT"
                Case 15 : Return "PROFILE_SURFACE"
                Case 16 : Return "PROFILE_LINE"
                Case 17 : Return "ANGULARITY"
                Case 18 : Return "SYMMETRY"
                Case 19 : Return "KEYIN"
                Case Else : Return "UNKNOWN DIMENSION TYPE"
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return "UNKNOWN DIMENSION TYPE"
    End Function
End Class
