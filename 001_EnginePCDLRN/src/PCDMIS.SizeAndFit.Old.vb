' Turns PC-DMIS size dimension commands into ClassDimension report records, one reader for ISO and
' one for ASME. It also reads fit tolerances for an ISO fit code from tab-separated .tol tables
' and maps feature control frame type numbers to names. Both size readers advance the shared
' iCounter and iDimensionCounter before reading anything. The new iCounter is the data index for
' most field reads, so the order of calls decides which index each record uses. Datums and output
' mode come from [PCD].DimCmd rather than from the passed command. Failures are logged through
' DebugdateiSchreibenUndSchliessen and give an empty result object.
Imports Hexagon.CM.DML
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports PCDLRN
Imports System.Drawing
Partial Public Class PCDMIS

#Region "VBVariablen"


#End Region

    ''' <summary>
    ''' Both shared counters are advanced before the Try body does any work, so a call that ends in
    ''' the Catch still leaves them incremented. The new iCounter indexes every per-axis read below,
    ''' while STANDARD and the first RANGE read use index 0.
    ''' </summary>
    Private Function GetDataFrom_ISO_SIZE_COMMAND(ByVal FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, ByVal SizeType As Integer, Optional ByVal CommandIndex As Integer = -1) As ClassDimension
        Try
            iCounter += 1
            iDimensionCounter += 1
            GetDataFrom_ISO_SIZE_COMMAND = New ClassDimension
            With GetDataFrom_ISO_SIZE_COMMAND
                .DimensionNumber = iDimensionCounter
                .DimensionAxisCounter = 1

                .ID = Cmmd.DisplayID
                .Feat1 = GetRefFeatID(Cmmd, 1)
                .Feat2 = GetRefFeatID(Cmmd, 2)
                .Feat3 = GetRefFeatID(Cmmd, 3)
                .Datum1 = [PCD].DimCmd.Datum1
                .Datum2 = [PCD].DimCmd.DATUM2
                .Datum3 = [PCD].DimCmd.Datum3
                .Standard = Cmmd(ENUM_FIELD_TYPES.STANDARD, 0).ToString

                ' Unit toggle 1 gives inches and 2 gives millimetres; any other toggle value
                ' stores an empty unit string.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                    Case 1
                        .Unit = "INCH"
                    Case 2
                        .Unit = "MM"
                    Case Else
                        .Unit = ""
                End Select

                ' The output mode is taken from [PCD].DimCmd, not from Cmmd; a mode not listed
                ' here leaves OutputType at its default.
                Select Case [PCD].DimCmd.OutputMode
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
                ' The modifier field depends on the size type: 1049 reads the upper modifier,
                ' while 340 and 1050 read the lower one. Any other type leaves AxisLetter unset.
                ' GetSizeModifier returns "M" when the field is empty or reads "__".
                Select Case SizeType
                    Case 1049
                        .AxisLetter = GetSizeModifier(Cmmd, ENUM_FIELD_TYPES.UPPER_MODIFIER, FolderAlleUserSettings)
                    Case 340, 1050
                        .AxisLetter = GetSizeModifier(Cmmd, ENUM_FIELD_TYPES.LOWER_MODIFIER, FolderAlleUserSettings)
                End Select

                ' This must come after the AxisLetter assignment, because AxisLetterEx receives
                ' the half-built record.
                .AxisLetterExtended = AxisLetterEx(GetDataFrom_ISO_SIZE_COMMAND)
                .OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, iCounter)
                .Skipped = Cmmd.Skipped
                .DimensionType = "SIZE"


                .IsSIZECommand = True
                .Deviation = Cmmd(ENUM_FIELD_TYPES.DIM_DEVIATION, iCounter)
                ' SizeType also serves as the field type of the measured value, which is read at
                ' the current counter index.
                .Measured = Cmmd(SizeType, iCounter)
                .Modifikator = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE)
                .Range = Cmmd(ENUM_FIELD_TYPES.RANGE, 0)
                .Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, iCounter)
                .ToleranceCode = Cmmd(ENUM_FIELD_TYPES.TOLERANCE_CODE, iCounter)
                ' The mode toggle selects how the tolerances and the symbol text are derived. Mode
                ' 1 uses separate lower and upper tolerances, mode 2 parses both from text, and
                ' mode 3 puts the range into the upper tolerance with a zero lower tolerance.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE)

                    Case 1 'bidirektional
                        .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter, False, "")
                        ' A non-numeric upper tolerance text is stored as 0 instead of being
                        ' converted.
                        Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter))
                            Case True
                                .UTol = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                            Case False
                                .UTol = 0.0#
                        End Select


                        ' "M" is also the fallback that GetSizeModifier returns for an empty
                        ' modifier, so an unmodified command takes the legacy symbol path. Any
                        ' other letter is put into the formatted symbol, for example nominal 20
                        ' with letter "E" gives "⌕ 20 E".
                        If .AxisLetter = "M" Then
                            .Symbol = MdlGdtSymbol.LegacySymbol(GetDataFrom_ISO_SIZE_COMMAND)
                        Else
                            .Symbol = String.Format("⌕ {0} {1}", .Nominal, .AxisLetter)
                        End If

                    Case 2
                        Dim sBuffer As String = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                        Dim sBuffer2 As String = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter)

                        ' Blank text gives 0. Non-blank text that is not a number makes CDbl
                        ' throw, which sends control to the Catch and returns an empty
                        ' ClassDimension.
                        .UTol = If(Not String.IsNullOrWhiteSpace(sBuffer), CDbl(sBuffer), 0.0)
                        .LTol = If(Not String.IsNullOrWhiteSpace(sBuffer2), CDbl(sBuffer2), 0.0)
                        ' The symbol shows the nominal and the tolerance code, for example nominal
                        ' 20 with code H7 gives "⌕ 20 H7".
                        .Symbol = String.Format("⌕ {0} {1}", .Nominal, .ToleranceCode)
                    Case 3
                        .LTol = 0.0#
                        Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.RANGE, iCounter))
                            Case True
                                ' This reads the range at the current counter index, whereas
                                ' .Range above was read at index 0, so the two values can differ.
                                .UTol = Cmmd(ENUM_FIELD_TYPES.RANGE, iCounter)
                            Case False
                                .UTol = 0.0#
                        End Select

                        .Symbol = String.Format("⌕ {0} {1}", .Range, .AxisLetter)
                End Select
                .Counter = iCounter
                ' GetUniqueID writes both halves of the command's unique ID into the record
                ' through its arguments.
                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)

            End With

        Catch ex As Exception
            'Handle some exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            ' The record returned here has none of its fields filled, although the counters have
            ' already moved on.
            Return New ClassDimension
        End Try
    End Function

    ''' <summary>
    ''' Joins every entry of the given modifier field, indexes 1 to GetDataTypeCount, with single
    ''' spaces; for example, entries "X" and "Y" give "X Y".
    ''' </summary>
    Private Function GetSizeModifier(ByVal PcdCom As PCDLRN.Command, ByVal CmdEnum As ENUM_FIELD_TYPES, ByVal FolderAlleUserSettings As String) As String
        Try
            Dim iCount As Integer
            Dim iCount2 As Integer
            Dim sBuffer As String = ""
            iCount2 = PcdCom.GetDataTypeCount(CmdEnum)
            For iCount = 1 To iCount2
                If sBuffer = "" Then
                    sBuffer = PcdCom.GetText(CmdEnum, iCount)
                Else
                    sBuffer = String.Concat(sBuffer, " ", PcdCom.GetText(CmdEnum, iCount))
                End If
            Next iCount

            ' No entries at all, or the literal text "__", both become "M". On an exception "" is
            ' returned instead, which the ISO reader treats as a non-"M" letter.
            If sBuffer = "" Or sBuffer = "__" Then
                Return "M"
            End If

            Return sBuffer
        Catch ex As Exception
            'Handle some exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' ASME counterpart of the ISO reader, with the same counter handling and catch behaviour. It
    ''' reads RANGE at the counter index, ignores the mode toggle, always uses the lower/upper
    ''' tolerance scheme and sets a fixed symbol.
    ''' </summary>
    Private Function GetDataFrom_ASME_SIZE_COMMAND(ByVal FolderAlleUserSettings As String, ByRef Cmmd As PCDLRN.Command, ByVal SizeType As Integer, Optional ByVal CommandIndex As Integer = -1) As ClassDimension
        Try

            iCounter += 1
            iDimensionCounter += 1

            GetDataFrom_ASME_SIZE_COMMAND = New ClassDimension
            With GetDataFrom_ASME_SIZE_COMMAND
                .DimensionNumber = iDimensionCounter
                .DimensionAxisCounter = 1

                .ID = Cmmd.DisplayID
                .Feat1 = GetRefFeatID(Cmmd, 1)
                .Feat2 = GetRefFeatID(Cmmd, 2)
                .Feat3 = GetRefFeatID(Cmmd, 3)
                .Datum1 = [PCD].DimCmd.Datum1
                .Datum2 = [PCD].DimCmd.DATUM2
                .Datum3 = [PCD].DimCmd.Datum3
                .Standard = Cmmd(ENUM_FIELD_TYPES.STANDARD, 0).ToString

                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE)
                    Case 1
                        .Unit = "INCH"
                    Case 2
                        .Unit = "MM"
                    Case Else
                        .Unit = ""
                End Select

                Select Case [PCD].DimCmd.OutputMode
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

                ' 1049 takes the first modifier-list entry and 1050 is fixed to "LOCAL". Other
                ' size types, including 340, leave AxisLetter unset.
                Select Case SizeType
                    Case 1049
                        .AxisLetter = Cmmd.GetText(ENUM_FIELD_TYPES.MODIFIER_LIST, 1)
                    Case 1050
                        .AxisLetter = "LOCAL"
                End Select


                .AxisLetterExtended = AxisLetterEx(GetDataFrom_ASME_SIZE_COMMAND)
                .Range = Cmmd(ENUM_FIELD_TYPES.RANGE, iCounter)
                .Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, iCounter)
                .LTol = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, iCounter, False, "")
                Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter))
                    Case True
                        .UTol = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, iCounter)
                    Case False
                        .UTol = 0.0#
                End Select

                .OutOfTol = Cmmd(ENUM_FIELD_TYPES.DIM_OUTTOL, iCounter)
                .Skipped = Cmmd.Skipped
                .DimensionType = "SIZE"
                .IsSIZECommand = True
                .Measured = Cmmd(SizeType, iCounter)
                ' The deviation is computed here rather than read from the command; for example,
                ' measured 10.02 against nominal 10 gives 0.02.
                .Deviation = .Measured - .Nominal
                .Counter = iCounter
                .Symbol = "⌛"
                Cmmd.GetUniqueID(.UIDHigh, .UIDLow)
            End With

        Catch ex As Exception
            'Handle some exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            Return New ClassDimension
        End Try
    End Function

#Region "Funktionen Unterprogramm"
#Region "Dimensionszuordnung"

    ''' <summary>
    ''' Turns a fit code into tolerance limits for a nominal size by looking up a per-letter table
    ''' file. The letters of the code pick the file and the digits pick a column pair. If there is
    ''' no file or no matching row, both limits are 0.
    ''' </summary>
    Private Function GetFitParameter(ByVal FolderAlleUserSettings As String, ByVal ToleranceCode As String, ByVal Nominal As Double) As FitParameter_
        Dim iPosAtIndex As Integer
        Dim sFile As String
        Dim pfad As String
        Dim filNum As Integer

        Try
            GetFitParameter = New FitParameter_
            With GetFitParameter
                'Daten auf die Dimensions Schablone anwenden
                'Übergebener Tolerance Code wird in die Bestandteile Zuweisungsbuchstabe und -zahl zerlegt
                For iPosAtIndex = 1 To ToleranceCode.Length
                    ' Every non-digit character goes into TK, so "H7" gives TK "H" and "js6" gives
                    ' "js".
                    If Not IsNumeric(Mid(ToleranceCode, iPosAtIndex, 1)) Then .TK = .TK & Mid(ToleranceCode, iPosAtIndex, 1)
                Next iPosAtIndex
                ' Index takes the trailing characters beyond TK's length, so the digits must
                ' follow the letters; for example, "H7" gives Index 7.
                .Index = Microsoft.VisualBasic.Right(ToleranceCode, ToleranceCode.Length - .TK.Length)

                'Pfad des Programms auslesen
                pfad = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"
                If Microsoft.VisualBasic.Right(pfad, 1) <> "\" Then pfad = String.Concat(pfad, "\")

                'File.Exists prüfen ob für den übergebenen Buchstaben eine Datei existiert.
                sFile = pfad & "Files\" & .TK.ToLower & ".tol"

                ' The table is Files\<letters in lower case>.tol beside the executing assembly, so
                ' "H" and "h" share one file, Files\h.tol.
                If System.IO.File.Exists(sFile) Then
                    ' filNum stays 0 until FreeFile runs, which lets the Catch close the file only
                    ' when one was opened.
                    filNum = FreeFile()
                    Dim sLine As String

                    'Datei öffnen und auslesen
                    FileOpen(filNum, sFile, OpenMode.Input)

                    'Zeile überlesen
                    sLine = LineInput(filNum)

                    'Zeile überlesen
                    sLine = LineInput(filNum)

                    ' The first two lines are skipped as headers; a file with fewer lines makes
                    ' LineInput throw, and the Catch returns empty parameters. Each data row is
                    ' tab-separated. Column 0 is the lower size bound, column 1 is the upper size
                    ' bound, and later columns hold upper and lower values per grade. Rows are
                    ' scanned in order, and the first matching row wins.
                    Do Until EOF(filNum)
                        'Zeile mit Nominal vergleichen
                        sLine = LineInput(filNum)
                        Dim nSplit() As String = Split(sLine, vbTab)

                        ' A non-numeric lower bound matches any positive nominal up to column 1. A
                        ' numeric lower bound matches nominals above it and up to column 1, so a
                        ' value equal to a bound belongs to the lower row, for example 10 falls in
                        ' the row 6–10 rather than 10–18.
                        Select Case IsNumeric(nSplit(0))
                            Case False
                                If Nominal > 0 AndAlso Nominal <= CDbl(nSplit(1)) Then
                                    Dim iLTol, iUTol As Double
                                    Try
                                        ' For Index 7 the lower value is in column 15 and the
                                        ' upper value in column 14. Table values are divided by
                                        ' 1000, so 25 becomes 0.025. A missing or non-numeric
                                        ' column gives 0 instead of failing the lookup.
                                        Select Case IsNumeric(nSplit(2 * .Index + 1))
                                            Case True
                                                iLTol = CDbl(nSplit(2 * .Index + 1)) / 1000
                                            Case False
                                                iLTol = 0
                                        End Select
                                    Catch ex As Exception
                                        iLTol = 0
                                    End Try
                                    Try
                                        Select Case IsNumeric(nSplit(2 * .Index))
                                            Case True
                                                iUTol = CDbl(nSplit(2 * .Index)) / 1000
                                            Case False
                                                iUTol = 0
                                        End Select
                                    Catch ex As Exception
                                        iUTol = 0
                                    End Try

                                    ' The file is closed before Exit Function, which returns
                                    ' GetFitParameter with TK, Index and both limits filled.
                                    FileClose(filNum)

                                    ' An all-lower-case TK keeps the values as read; otherwise the
                                    ' pair is swapped and negated. For example, a read upper of
                                    ' 0.021 and lower of 0 become LTol -0.021 and UTol 0.
                                    Select Case .TK.ToLower = .TK
                                        Case True
                                            .LTol = iLTol
                                            .UTol = iUTol
                                        Case False
                                            .LTol = -iUTol
                                            .UTol = -iLTol
                                    End Select
                                    Exit Function
                                End If
                            Case True
                                ' The nominal must strictly exceed column 0 and must not exceed
                                ' column 1; the extraction and sign handling below match the
                                ' branch above.
                                If Nominal > CDbl(nSplit(0)) Then
                                    If Nominal <= CDbl(nSplit(1)) Then
                                        Dim iLTol, iUTol As Double
                                        Try
                                            Select Case IsNumeric(nSplit(2 * .Index + 1))
                                                Case True
                                                    iLTol = CDbl(nSplit(2 * .Index + 1)) / 1000
                                                Case False
                                                    iLTol = 0
                                            End Select
                                        Catch ex As Exception
                                            iLTol = 0
                                        End Try
                                        Try
                                            Select Case IsNumeric(nSplit(2 * .Index))
                                                Case True
                                                    iUTol = CDbl(nSplit(2 * .Index)) / 1000
                                                Case False
                                                    iUTol = 0
                                            End Select
                                        Catch ex As Exception
                                            iUTol = 0
                                        End Try

                                        FileClose(filNum)
                                        Select Case .TK.ToLower = .TK
                                            Case True
                                                .LTol = iLTol
                                                .UTol = iUTol
                                            Case False
                                                .LTol = -iUTol
                                                .UTol = -iLTol
                                        End Select
                                        Exit Function
                                    End If
                                End If
                        End Select
                    Loop
                    ' This is reached when no row matched the nominal, so both limits fall back to
                    ' 0.
                    .LTol = 0
                    .UTol = 0
                    FileClose(filNum)
                Else
                    .LTol = 0
                    .UTol = 0
                End If
            End With
            Exit Function
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
            If filNum > 0 Then FileClose(filNum)
            ' An exception gives fresh parameters with no tolerances set, not the partly parsed
            ' code.
            Return New FitParameter_
        End Try
    End Function


#End Region
#Region "Befehle zuordnungen"

    ''' <summary>
    ''' Maps a feature control frame type number to a fixed name. Only 2 to 19 are known; any other
    ''' number, including 0 and 1, gives "UNKNOWN DIMENSION TYPE".
    ''' </summary>
    Function FctSelectFCFType(ByVal iFCFTypeNumber As Integer, ByVal FolderAlleUserSettings As String) As String
        'Name zuordnung des FCF Type
        Try

            Select Case iFCFTypeNumber
                Case 2
                    Return "TRUE_DIAM_LOCATION"
                Case 3
                    Return "DISTANCE"
                Case 4
                    Return "ANGLE_BETWEEN"
                Case 5
                    Return "CONCENTRICITY"
                Case 6
                    Return "COAXIALITY"
                Case 7
                    Return "CIRCULARITY"
                Case 8
                    Return "CYLINDRICITY"
                Case 9
                    Return "STRAIGHTNESS"
                Case 10
                    Return "FLATNESS"
                Case 11
                    Return "PERPENDICULARITY"
                Case 12
                    Return "PARALLELISM"
                Case 13
                    Return "TOTAL_RUNOUT"
                Case 14
                    Return "CIRCULAR_RUNOUT"
                Case 15
                    Return "PROFILE_SURFACE"
                Case 16
                    Return "PROFILE_LINE"
                Case 17
                    Return "ANGULARITY"
                Case 18
                    Return "SYMMETRY"
                Case 19
                    Return "KEYIN"
                Case Else
                    Return "UNKNOWN DIMENSION TYPE"
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        ' This is reached only after an exception has been logged in the Catch, and it gives the
        ' same text as an unknown type.
        Return "UNKNOWN DIMENSION TYPE"
    End Function


#End Region
#End Region
End Class
