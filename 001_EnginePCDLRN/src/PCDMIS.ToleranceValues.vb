' Reads the nominal size and plus/minus tolerances of a PCDLRN dimension command into a TolValues,
' and exposes entry points that read dimension commands into ClassDimension lists. Explicit
' tolerances come from the command's fields, while an ISO fit code such as "H7" is resolved by
' GetFitParameter from a tab-separated "<letters>.tol" table in the executing assembly's folder.
' GetFitParameter runs only when the command carries a non-empty tolerance code, and it needs the
' nominal read first to pick the size range. Both dimension entry points delegate to
' ReadDimensionCommand. The offline one temporarily swaps application, routine and commands into
' the shared mdlVariablen.PCD and assigns the saved value back afterwards.
Imports System.IO
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.Reflection

Partial Public Class PCDMIS



    ''' <summary>
    ''' Builds one TolValues from an ISO size command. SizeType picks which modifier field is
    ''' consulted. The tolerance code decides between explicit tolerance fields and a fit-table
    ''' lookup. Any exception is logged, and Nothing is returned, so callers must test the result.
    ''' </summary>
    Private Function GetDataFrom_ISO_SIZE_COMMAND(ByRef Cmmd As Command, SizeType As Integer, Optional CommandIndex As Integer = -1) As TolValues
        Dim returnWert As TolValues = Nothing
        Dim FunctionName As String = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            returnWert = New TolValues
            Dim ToleranceCode As String
            ' SizeType 1049 reads the UPPER_MODIFIER field, while 1050 and 340 read
            ' LOWER_MODIFIER. Each of these three sets AxisLetter to "M". Any other value skips
            ' the block and leaves AxisLetter as a new TolValues holds it.
            Select Case SizeType
                Case 1049
                    Dim AddTolMinus As String = String.Empty
                    Dim AddTolPlus As String = String.Empty
                    Dim LTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1)
                    Dim UTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2)
                    Dim vToggles = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1).Split("|")
                    ' A non-numeric toggle value takes the field text. "0" takes the first
                    ' "|"-separated toggle entry, and n takes entry n-1, so "A|B|C" with value "2"
                    ' gives "B". A value larger than the entry count throws, which ends the whole
                    ' method with Nothing.
                    If Not IsNumeric(LTOL_Modifier) Then
                        AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1)
                    Else
                        If IsNumeric(LTOL_Modifier) = True Then
                            If LTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1).Split("|")(0)
                            Else
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1).Split("|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        End If
                    End If

                    If Not IsNumeric(UTOL_Modifier) Then
                        AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2)
                    Else
                        If IsNumeric(UTOL_Modifier) = True Then
                            If UTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2).Split("|")(0)
                            Else
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2).Split("|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        End If
                    End If
                    returnWert.AxisLetter = "M"
                Case 1050
                    Dim AddTolMinus As String = String.Empty
                    Dim AddTolPlus As String = String.Empty
                    Dim LTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    Dim UTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    If Not IsNumeric(LTOL_Modifier) Then
                        AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    Else
                        If IsNumeric(LTOL_Modifier) = True Then
                            If LTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1).Split("|")(0)
                            Else
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1).Split("|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        End If
                    End If

                    If Not IsNumeric(UTOL_Modifier) Then
                        AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    Else
                        If IsNumeric(UTOL_Modifier) = True Then
                            If UTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2).Split("|")(0)
                            Else
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2).Split("|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        End If
                    End If
                    returnWert.AxisLetter = "M"
                Case 340
                    Dim AddTolMinus As String = String.Empty
                    Dim AddTolPlus As String = String.Empty
                    Dim LTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    Dim UTOL_Modifier As String = Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    If Not IsNumeric(LTOL_Modifier) Then
                        AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    Else
                        If IsNumeric(LTOL_Modifier) = True Then
                            If LTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1).Split("|")(0)
                            Else
                                AddTolMinus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1).Split("|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        End If
                    End If

                    If Not IsNumeric(UTOL_Modifier) Then
                        AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    Else
                        If IsNumeric(UTOL_Modifier) = True Then
                            If UTOL_Modifier = "0" Then 'Text direkt übernehmen
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2).Split("|")(0)
                            Else
                                AddTolPlus = Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2).Split("|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        End If
                    End If
                    returnWert.AxisLetter = "M"
            End Select

            ' The nominal must be set before the fit lookup below, because GetFitParameter chooses
            ' its table row by this size.
            returnWert.Nominal = Cmmd.DoubleValue(ENUM_FIELD_TYPES.NOMINAL)
            ToleranceCode = Cmmd.GetText(ENUM_FIELD_TYPES.TOLERANCE_CODE)
            ' An empty code means the tolerances are typed on the command itself. Any other text
            ' is treated as an ISO fit designation.
            If ToleranceCode = "" Then
                ' Modes 1 and 2 take the minus side from DimensionMinusTolerance. Mode 3 forces
                ' minus to 0. All three read plus from UPPER_TOLERANCE. Other modes assign neither
                ' Plus nor Minus.
                Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE)
                    Case 1, 2
                        returnWert.Minus = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0, False, "")
                        ' Checking the text first turns an empty or non-numeric upper tolerance
                        ' into 0 instead of passing it to DoubleValue.
                        If Not IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE)) Then
                            returnWert.Plus = 0
                        Else
                            If IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE)) = True Then
                                returnWert.Plus = Cmmd.DoubleValue(ENUM_FIELD_TYPES.UPPER_TOLERANCE)
                            End If
                        End If
                    Case 3
                        returnWert.Minus = 0
                        If Not IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE)) Then
                            returnWert.Plus = 0
                        Else
                            If IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE)) = True Then
                                returnWert.Plus = Cmmd.DoubleValue(ENUM_FIELD_TYPES.UPPER_TOLERANCE)
                            End If
                        End If
                End Select
            Else
                Dim fitpara As FitParameter_
                ' For example, code "h6" with nominal 18 yields the deviations of the "h.tol" row
                ' whose range holds 18, at grade 6.
                fitpara = GetFitParameter(ToleranceCode, returnWert.Nominal)

                returnWert.Plus = fitpara.UTol
                returnWert.Minus = fitpara.LTol
            End If
            Return returnWert
        Catch ex As Exception
            ' The function name is logged only in debug mode. The stack trace is always written,
            ' and control then falls through to Return Nothing.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile($"{FunctionName}: Error reading ISO Size command data")
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Splits a fit code into its letters (TK) and grade (Index), then reads the matching table
    ''' file. It returns the tolerances of the first row whose size range contains the nominal. If
    ''' there is no file or no matching row, it returns zero tolerances. If an exception is thrown,
    ''' it returns Nothing.
    ''' </summary>
    Private Function GetFitParameter(ToleranceCode As String, Nominal As Double) As FitParameter_
        Try
            Dim FitPara As FitParameter_ = New FitParameter_
            ' Every non-digit character is appended to TK in order, so "js6" gives "js" and "H7"
            ' gives "H".
            For i As Integer = 1 To ToleranceCode.Length
                If Not IsNumeric(Mid(ToleranceCode, i, 1)) Then FitPara.TK += Mid(ToleranceCode, i, 1)
            Next
            ' The grade is read from the trailing characters, as many as the code has digits:
            ' Right("js6", 1) is "6". A code without digits makes CInt("") throw, and the outer
            ' Catch returns Nothing.
            FitPara.Index = CInt(Strings.Right(ToleranceCode, ToleranceCode.Length - FitPara.TK.Length))

            Dim LibFile As String = Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location) + "\"
            If Strings.Right(LibFile, 1) <> "\" Then LibFile += "\"

            ' The file name uses the lowercase letters, so "H7" and "h7" both open "h.tol". The
            ' letter case matters only for the sign handling further down.
            If System.IO.File.Exists($"{LibFile}{FitPara.TK.ToLower}.tol") Then
                Dim ISOFile() As String = File.ReadAllLines($"{LibFile}{FitPara.TK.ToLower}.tol")
                Dim j As Integer = 0
                Dim Line As String
                ' The first two lines are skipped as header lines. Each guard stops a file shorter
                ' than two lines from being indexed past its end.
                If j < ISOFile.Length Then
                    Line = ISOFile(j)
                    j += 1
                End If
                If j < ISOFile.Length Then
                    Line = ISOFile(j)
                    j += 1
                End If

                ' Rows are scanned top to bottom and the first match returns, so ranges must be
                ' listed in order without overlap.
                While j < ISOFile.Length
                    Line = ISOFile(j)
                    j += 1
                    ' Column 0 is the range's lower bound and column 1 is its inclusive upper
                    ' bound. A non-numeric column 0 marks an open first range that matches any
                    ' positive nominal up to column 1. A line with fewer than two columns throws
                    ' on index 1, which aborts the lookup with Nothing.
                    If Not IsNumeric(Strings.Split(Line, vbTab)(0)) Then
                        If Nominal > 0 Then
                            If Nominal <= CDbl(Strings.Split(Line, vbTab)(1)) Then
                                Dim LTol As Double
                                Dim UTol As Double
                                Try
                                    ' Grade n keeps its upper deviation in column 2n and its lower
                                    ' deviation in column 2n+1, both divided by 1000. Grade 7
                                    ' therefore uses columns 14 and 15, and a cell of 18 becomes
                                    ' 0.018. A missing or non-numeric cell yields 0 through the
                                    ' inner Try.
                                    If Not IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) Then LTol = 0 Else If IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) Then LTol = CDbl(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) / 1000
                                Catch ex As Exception
                                    LTol = 0
                                End Try

                                Try
                                    If Not IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index)) Then UTol = 0 Else If IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index)) Then UTol = CDbl(Strings.Split(Line, vbTab)(2 * FitPara.Index)) / 1000
                                Catch ex As Exception
                                    UTol = 0
                                End Try

                                ' An all-lowercase TK keeps the values as read. Any uppercase
                                ' letter mirrors them: read UTol -0.006 and LTol -0.017 become
                                ' LTol 0.006 and UTol 0.017.
                                Select Case If(FitPara.TK.ToLower = FitPara.TK, True, False)
                                    Case True
                                        FitPara.LTol = LTol
                                        FitPara.UTol = UTol
                                    Case False
                                        FitPara.LTol = -UTol
                                        FitPara.UTol = -LTol
                                End Select
                                Return FitPara
                            End If
                        End If
                    Else
                        If IsNumeric(Strings.Split(Line, vbTab)(0)) Then
                            ' Closed ranges exclude the lower bound and include the upper bound. A
                            ' nominal of 10 matches a row 6–10 but not a row 10–18.
                            If Nominal > CDbl(Strings.Split(Line, vbTab)(0)) Then
                                If Nominal <= CDbl(Strings.Split(Line, vbTab)(1)) Then
                                    Dim LTol As Double
                                    Dim UTol As Double
                                    Try
                                        If Not IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) Then LTol = 0 Else If IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) Then LTol = CDbl(Strings.Split(Line, vbTab)(2 * FitPara.Index + 1)) / 1000
                                    Catch ex As Exception
                                        LTol = 0
                                    End Try

                                    Try
                                        If Not IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index)) Then UTol = 0 Else If IsNumeric(Strings.Split(Line, vbTab)(2 * FitPara.Index)) Then UTol = CDbl(Strings.Split(Line, vbTab)(2 * FitPara.Index)) / 1000
                                    Catch ex As Exception
                                        UTol = 0
                                    End Try

                                    Select Case If(FitPara.TK.ToLower = FitPara.TK, True, False)
                                        Case True
                                            FitPara.LTol = LTol
                                            FitPara.UTol = UTol
                                        Case False
                                            FitPara.LTol = -UTol
                                            FitPara.UTol = -LTol
                                    End Select
                                    Return FitPara
                                End If
                            End If
                        End If
                    End If
                End While
                ' The file existed but no row matched, for instance a nominal above every range,
                ' so the result carries zero tolerances rather than Nothing.
                FitPara.LTol = 0
                FitPara.UTol = 0
            Else
                FitPara.LTol = 0
                FitPara.UTol = 0
            End If
            Return FitPara
        Catch ex As Exception
            ' Failures such as a digitless code or a short table line end here. The method then
            ' returns Nothing.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Reads the command against whatever mdlVariablen.PCD currently holds. False selects the
    ''' non-offline path of ReadDimensionCommand, and the two access codes keep their "-1" defaults
    ''' unless given.
    ''' </summary>
    Public Function DimensionCommand(FolderAlleUserSettings As String, ByRef Cmmd As Command, Optional CommandIndex As Integer = -1, Optional ByVal AccessCode As String = "-1", Optional ByVal AccesCodeISOTOLs As String = "-1") As List(Of ClassDimension)
        Return ReadDimensionCommand(FolderAlleUserSettings, Cmmd, AccessCode, AccesCodeISOTOLs, False)
    End Function

    ''' <summary>
    ''' Offline variant: the caller supplies the application, routine and command collection that
    ''' ReadDimensionCommand should work against. All three are required up front, before any shared
    ''' state is touched.
    ''' </summary>
    Public Function DimensionCommandForOfflineRoutine(ByVal FolderAlleUserSettings As String, ByRef Cmmd As Command, application As Application, routine As PartProgram, commands As Commands, ByVal AccessCode As String, AccesCodeISOTOLs As String) As List(Of ClassDimension)
        If application Is Nothing Then Throw New ArgumentNullException("application")
        If routine Is Nothing Then Throw New ArgumentNullException("routine")
        If commands Is Nothing Then Throw New ArgumentNullException("commands")

        ' The current value is saved so that Finally can assign it back even when
        ' ReadDimensionCommand throws. For the duration of the call, any code reading
        ' mdlVariablen.PCD sees the objects passed in here.
        Dim SavedPCD As PCD_ = mdlVariablen.PCD

        Try
            mdlVariablen.PCD.App = application
            mdlVariablen.PCD.Part = routine
            mdlVariablen.PCD.Cmds = commands

            ' True selects the offline path of ReadDimensionCommand, which runs against the
            ' objects assigned just above.
            Return ReadDimensionCommand(FolderAlleUserSettings, Cmmd, AccessCode, AccesCodeISOTOLs, True)
        Finally
            mdlVariablen.PCD = SavedPCD

        End Try
    End Function


End Class
