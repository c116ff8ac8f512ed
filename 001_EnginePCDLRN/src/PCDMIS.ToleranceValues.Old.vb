' Reads the nominal and the plus and minus tolerances of a PCDLRN ISO size dimension command into
' a TolValues object. If the command has no tolerance code, the tolerances come straight from its
' tolerance fields, chosen by the command's mode toggle. If it has a code,
' GetDataFrom_ISO_SIZE_COMMAND passes the code and the nominal to GetFitParameter. That function
' opens the matching .tol table next to the executing assembly, finds the row whose nominal range
' holds the value, and reads the column pair for the grade. On an exception, each function writes
' the stack trace to the debug file and returns Nothing.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.IO
Imports PCDLRN
Imports PcdmisSettings
Imports System.Management

Imports PcdmisSettings.Enums
Imports PcdmisSettings.Constants

Imports Engine
Imports Engine.Enums.Calypso


Partial Public Class PCDMIS

    ''' <summary>
    ''' Builds TolValues from Cmmd. SizeType is matched against three eMODUS values. Any other value
    ''' skips the modifier block and leaves AxisLetter unset.
    ''' </summary>
    Private Function GetDataFrom_ISO_SIZE_COMMAND(ByRef Cmmd As PCDLRN.Command, SizeType As Integer, Optional CommandIndex As Integer = -1) As TolValues

        Dim TolValues As PCDMIS.TolValues

        Dim AddTolMinus As String
        Dim AddTolPlus As String

        Dim sLINE As String


        Dim FunctionName As String
        ' Frame 0 is this method, so FunctionName holds its own name. It is used only in the debug
        ' log message.
        FunctionName = New StackTrace().GetFrame(0).GetMethod.Name

        Try

            TolValues = New PCDMIS.TolValues


            Select Case SizeType

                ' For each size type, modifier toggles 1 and 2 are turned into text. A numeric
                ' toggle value picks an entry of the pipe-separated toggle string, and 0 and 1
                ' both give the first entry. A non-numeric value falls back to the field's text.
                ' Example: value 3 with toggle string "A|B|C" gives index 2, so "C".
                Case eMODUS.ISO_SIZEL_MINISO_SIZEL_MAX
                    AddTolMinus = ""
                    AddTolPlus = ""
                    Dim LTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1))
                    Dim UTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2))
                    Dim vToggles = Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1).Split("|"c)
                    Select Case IsNumeric(LTOL_Modifier)
                        Case True
                            If LTOL_Modifier = "0" Then
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1), "|")(0)
                            Else
                                ' Val then CInt turns the toggle value into a 1-based position. A
                                ' value past the last entry throws, and control goes to the catch
                                ' below.
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1), "|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_MODIFIER, 1)
                    End Select

                    Select Case IsNumeric(UTOL_Modifier)
                        Case True
                            If UTOL_Modifier = "0" Then
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2), "|")(0)
                            Else
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2), "|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_MODIFIER, 2)
                    End Select

                    ' All three handled size types set AxisLetter to "M".
                    TolValues.AxisLetter = "M"


                ' Same resolution as above, but it reads the LOWER_MODIFIER fields.
                Case eMODUS.ISO_SIZEL_MINISO_SIZEL_MIN
                    AddTolMinus = ""
                    AddTolPlus = ""
                    Dim LTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1))
                    Dim UTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2))
                    Select Case IsNumeric(LTOL_Modifier)
                        Case True
                            If LTOL_Modifier = "0" Then
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1), "|")(0)
                            Else
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1), "|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    End Select

                    Select Case IsNumeric(UTOL_Modifier)
                        Case True
                            If UTOL_Modifier = "0" Then
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2), "|")(0)
                            Else
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2), "|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    End Select

                    TolValues.AxisLetter = "M"

                ' Reads the same LOWER_MODIFIER fields as the previous case.
                Case eMODUS.SIZEL_MIN

                    AddTolMinus = ""
                    AddTolPlus = ""
                    Dim LTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1))
                    Dim UTOL_Modifier = CStr(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2))
                    Select Case IsNumeric(LTOL_Modifier)
                        Case True
                            If LTOL_Modifier = "0" Then
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1), "|")(0)
                            Else
                                AddTolMinus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1), "|")(CInt(Val(LTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolMinus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 1)
                    End Select

                    Select Case IsNumeric(UTOL_Modifier)
                        Case True
                            If UTOL_Modifier = "0" Then
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2), "|")(0)
                            Else
                                AddTolPlus = Split(Cmmd.GetToggleString(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2), "|")(CInt(Val(UTOL_Modifier)) - 1)
                            End If
                        Case False
                            AddTolPlus = Cmmd.GetText(ENUM_FIELD_TYPES.LOWER_MODIFIER, 2)
                    End Select

                    TolValues.AxisLetter = "M"
            End Select


            ' The nominal comes from the command's default indexer. It is also the value
            ' GetFitParameter uses to choose a table row.
            TolValues.Nominal = Cmmd(ENUM_FIELD_TYPES.NOMINAL, 0)

            ' Empty tolerance code means a plain tolerance band read from the fields. Any other
            ' text is treated as a fit code such as "h7".
            sLINE = Cmmd.GetText(ENUM_FIELD_TYPES.TOLERANCE_CODE, 0)
            Select Case sLINE
                Case ""
                    Select Case Cmmd.GetToggleValue(ENUM_FIELD_TYPES.MODE_TYPE, 0)
                        ' Modes 1 and 2 take the minus value from DimensionMinusTolerance. The
                        ' plus value is the upper field if it is numeric, otherwise 0. Modes other
                        ' than 1, 2 and 3 leave Plus and Minus as TolValues was constructed.
                        Case 1, 2

                            ' Nur Toleranzband
                            TolValues.Minus = DimensionMinusTolerance(Cmmd, ENUM_FIELD_TYPES.LOWER_TOLERANCE, 0, False, "")

                            Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0))
                                Case False
                                    TolValues.Plus = 0
                                Case True
                                    TolValues.Plus = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                            End Select


                        ' Mode 3 forces the minus value to 0 and reads only the plus value.
                        Case 3
                            ' ISO Toleranzzone Modus
                            TolValues.Minus = 0

                            Select Case IsNumeric(Cmmd.GetText(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0))
                                Case False
                                    TolValues.Plus = 0
                                Case True
                                    TolValues.Plus = Cmmd(ENUM_FIELD_TYPES.UPPER_TOLERANCE, 0)
                            End Select
                    End Select

                Case Else
                    Dim Param As New FitParameter_
                    ' If the code's table or nominal row is not found, GetFitParameter returns 0
                    ' for both deviations, so Plus and Minus become 0.
                    Param = GetFitParameter(sLINE, TolValues.Nominal)
                    TolValues.Plus = Param.UTol
                    TolValues.Minus = Param.LTol
            End Select

            Return TolValues

        Catch ex As Exception

            ' The log line is written only in debug mode. The stack trace is always written, and
            ' execution then falls through to Return Nothing.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then
                WriteLogFile(String.Format("{0}: Error reading ISO Size command data", FunctionName))
            End If

            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)

        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Splits a fit code into its letter part (TK) and grade number (Index). It then looks up the
    ''' deviations for Nominal in the table file named after the letters, and returns them in the
    ''' units of the table cells divided by 1000.
    ''' </summary>
    Private Function GetFitParameter(ToleranceCode As String, Nominal As Double) As FitParameter_

        Dim LTol As Double
        Dim UTol As Double
        Dim RibbretIdx As Integer
        Dim LibFile As String
        Dim FreeFileNr As Integer
        Dim Lesezeile As String


        Try
            '
            '   Die Libraries für die jeweilige Toleranzklasse suchen und die Passung etc. pp. auslesen
            '
            GetFitParameter = New FitParameter_


            ' Indexnummer der Toleranz bestimmen mulitplikator
            For RibbretIdx = 1 To ToleranceCode.Length
                ' Every non-digit character is appended to TK, wherever it appears in the code.
                If Not IsNumeric(Mid(ToleranceCode, RibbretIdx, 1)) Then
                    GetFitParameter.TK &= Mid(ToleranceCode, RibbretIdx, 1)
                End If
            Next
            ' Index is taken as the trailing characters after TK's length. Example: "h7" gives TK
            ' "h", and Right("h7", 1) gives "7", so Index is 7. A code with no digits leaves an
            ' empty string, so CInt throws and the catch returns Nothing.
            GetFitParameter.Index = CInt(Right(ToleranceCode, ToleranceCode.Length - GetFitParameter.TK.Length))

            ' The table files are looked up in the folder of the executing assembly.
            LibFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\"

            If Right(LibFile, 1) <> "\" Then LibFile &= "\"


            ' The file name is TK in lower case, so "H7" and "h7" both read h.tol. They differ
            ' only by the sign mirroring further down.
            If File.Exists(LibFile & GetFitParameter.TK.ToLower & ".tol") Then


                ' Toleranzklasse gefunden
                FreeFileNr = FreeFile()
                ' Uses the legacy VB file-number I/O. The number must be closed on every exit
                ' path, which happens after a match, after the loop, and in the catch.
                FileOpen(FreeFileNr, LibFile & GetFitParameter.TK.ToLower & ".tol", OpenMode.Input)

                '' STANDARD_ISO14405 oder DIN_7421 in Kommentarzeile
                Lesezeile = LineInput(FreeFileNr)
                ' Tabellenköpfe
                Lesezeile = LineInput(FreeFileNr)

                ' Each data row is tab-separated. Column 0 is the lower bound of the nominal
                ' range, column 1 is the upper bound, and the following columns hold one pair per
                ' grade.
                Do Until EOF(FreeFileNr)
                    Lesezeile = LineInput(FreeFileNr)

                    ' A non-numeric column 0 marks a row with an open lower bound. That row
                    ' matches any positive nominal up to column 1, so a nominal of 0 or less can
                    ' never match it.
                    Select Case IsNumeric(Split(Lesezeile, vbTab)(0))
                        Case False
                            If Nominal > 0 Then
                                ' Ablesen der Plus- und Minustoleranz
                                If Nominal <= CType(Split(Lesezeile, vbTab)(1), Double) Then

                                    Try
                                        ' Column 2*Index+1 holds the lower deviation and column
                                        ' 2*Index the upper one. For Index 7 these are columns 15
                                        ' and 14. A row too short for these columns throws, and
                                        ' the inner catch sets the value to 0.
                                        Select Case IsNumeric(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index + 1))
                                            Case False
                                                LTol = 0
                                            Case True
                                                ' Cells are micrometres divided by 1000, so a cell
                                                ' of -21 gives -0.021.
                                                LTol = CType(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index + 1), Double) / 1000
                                        End Select
                                    Catch ex As Exception
                                        LTol = 0
                                    End Try

                                    Try
                                        Select Case IsNumeric(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index))
                                            Case False
                                                UTol = 0
                                            Case True
                                                UTol = CType(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index), Double) / 1000
                                        End Select
                                    Catch ex As Exception
                                        UTol = 0
                                    End Try

                                    ' The file is closed here because Exit Function skips the
                                    ' close after the loop.
                                    FileClose(FreeFileNr)

                                    ' An all-lower-case TK keeps the values as read. Any other TK
                                    ' mirrors them. Example: upper cell -7 and lower cell -20 give
                                    ' -0.007/-0.020 for "g6". For "G6" they give LTol 0.007 and
                                    ' UTol 0.020.
                                    Select Case GetFitParameter.TK.ToLower = GetFitParameter.TK
                                        Case True
                                            GetFitParameter.LTol = LTol
                                            GetFitParameter.UTol = UTol
                                        Case False
                                            GetFitParameter.LTol = -UTol
                                            GetFitParameter.UTol = -LTol
                                    End Select


                                    ' Exit Function returns whatever was assigned to the
                                    ' function-name variable GetFitParameter.
                                    Exit Function
                                End If
                            End If
                        Case True
                            ' A numeric column 0 makes the range half-open, (col0, col1]. With
                            ' rows 3–6 and 6–10, a nominal of exactly 6 matches the 3–6 row.
                            If Nominal > CType(Split(Lesezeile, vbTab)(0), Double) Then
                                ' Ablesen der Plus- und Minustoleranz
                                If Nominal <= CType(Split(Lesezeile, vbTab)(1), Double) Then

                                    Try
                                        Select Case IsNumeric(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index + 1))
                                            Case False
                                                LTol = 0
                                            Case True
                                                ' Uses the same scaling and fallback to 0 as the
                                                ' open-lower-bound branch.
                                                LTol = CType(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index + 1), Double) / 1000
                                        End Select
                                    Catch ex As Exception
                                        LTol = 0
                                    End Try

                                    Try
                                        Select Case IsNumeric(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index))
                                            Case False
                                                UTol = 0
                                            Case True
                                                UTol = CType(Split(Lesezeile, vbTab)(2 * GetFitParameter.Index), Double) / 1000
                                        End Select
                                    Catch ex As Exception
                                        UTol = 0
                                    End Try

                                    FileClose(FreeFileNr)

                                    Select Case GetFitParameter.TK.ToLower = GetFitParameter.TK
                                        Case True
                                            GetFitParameter.LTol = LTol
                                            GetFitParameter.UTol = UTol
                                        Case False
                                            GetFitParameter.LTol = -UTol
                                            GetFitParameter.UTol = -LTol
                                    End Select


                                    Exit Function
                                End If
                            End If
                    End Select
                Loop
                ' End of file with no matching row gives 0 for both deviations.
                GetFitParameter.LTol = 0
                GetFitParameter.UTol = 0
                FileClose(FreeFileNr)

            Else
                ' Toleranzklasse nicht gefunden

                GetFitParameter.LTol = 0
                ' A missing table file gives 0 for both deviations without opening any file.
                GetFitParameter.UTol = 0
            End If

            Return GetFitParameter

        Catch ex As Exception

            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
            ' FreeFileNr is still 0 if the error came before a file number was taken, so nothing
            ' is closed then. The function then returns Nothing.
            If FreeFileNr > 0 Then FileClose(FreeFileNr)
        End Try

        Return Nothing

    End Function


End Class
