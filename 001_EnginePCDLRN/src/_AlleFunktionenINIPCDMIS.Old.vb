' Converts between PC-DMIS release names and short release.revision numbers, defines plain data
' structures for probes, tips, tolerances, features and the PCDLRN COM objects, and reads
' minus-tolerance values from dimension commands. The two converters walk the same grid of
' releases 8 to 50 and revisions 0 to 2 in opposite directions, so any value one returns is
' matched by the other. Both tolerance readers attach to a running PCDLRN.Application through
' GetObject when the shared PCD.App is empty. They re-read PCD.Part from its active part program
' on every call, then set the sign of the result from the version or the part program settings.
Imports PCDLRN
Imports Calc
Imports System.Xml.XPath
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Engine_PCDLRN.UserControlValueForm

Partial Public Class PCDMIS
    ''' <summary>
    ''' Liefert die Kurzfassung für die PCD Version
    ''' </summary>
    ''' <param name="FolderAlleUserSettings">Der Pfad zu den Einstellungen</param>
    ''' <param name="VersionString"> z.B. 2013 MR1</param>
    Public Function ConvertPCDMISVersionStringToVersion(ByVal FolderAlleUserSettings As String,
                                                  ByVal VersionString As String) As String
        ' Builds each candidate name and compares it to the input. The year is the text "20"
        ' followed by Release+5, because + binds tighter than &, so Release 8 gives "2013".
        ' Releases 8 to 11 append " MR" and the revision, 12 to 15 append " R", and revision 0 of
        ' either range has no suffix: "2013 MR1" returns "8.1" and "2017" returns "12.0".
        Try
            For Release As Integer = 8 To 50
                For Revision As Integer = 0 To 2
                    Select Case Release
                        Case 8 To 11
                            If Revision = 0 Then
                                If VersionString = 20 & Release + 5 Then
                                    Return (Release & "." & Revision)
                                End If
                            Else
                                If VersionString = 20 & Release + 5 & " MR" & Revision Then
                                    Return (Release & "." & Revision)
                                End If
                            End If
                        Case 12 To 15
                            If Revision = 0 Then
                                If VersionString = 20 & Release + 5 Then
                                    Return (Release & "." & Revision)
                                End If
                            Else
                                If VersionString = 20 & Release + 5 & " R" & Revision Then
                                    Return (Release & "." & Revision)
                                End If
                            End If
                        Case Else
                            ' From release 16 on, the revision is always written after a dot, even
                            ' when it is zero, so "2021.0" returns "16.0" while a bare "2021"
                            ' matches nothing.
                            If VersionString = 20 & Release + 5 & "." & Revision Then
                                Return (Release & "." & Revision)
                            End If
                    End Select
                Next
            Next

            ' Names outside the grid, such as a revision above 2 or a year past 2055, fall through
            ' to an empty string.
            Return String.Empty
        Catch ex As Exception
            ' The stack trace goes to DebugdateiSchreibenUndSchliessen with the settings folder,
            ' and the caller still receives an empty string.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        Return String.Empty
    End Function
    ''' <summary>
    ''' Inverse of the converter above: the input must equal "Release.Revision" exactly, so "12.2"
    ''' returns "2017 R2" and "16.0" returns "2021.0", while "12" or "12.20" return an empty string.
    ''' </summary>
    Public Function ConvertPCDMISVersionToVersionString(ByVal FolderAlleUserSettings As String,
                                                        ByVal Version As String) As String
        Try
            For Release As Integer = 8 To 50
                For Revision As Integer = 0 To 2
                    Select Case Release
                        Case 8 To 11
                            If Revision = 0 Then
                                If Version = Release & "." & Revision Then
                                    Return (20 & Release + 5)
                                End If
                            Else
                                If Version = Release & "." & Revision Then
                                    Return (20 & Release + 5 & " MR" & Revision)
                                End If
                            End If
                        Case 12 To 15
                            If Revision = 0 Then
                                If Version = Release & "." & Revision Then
                                    Return (20 & Release + 5)
                                End If
                            Else
                                If Version = Release & "." & Revision Then
                                    Return (20 & Release + 5 & " R" & Revision)
                                End If
                            End If
                        Case Else
                            If Version = Release & "." & Revision Then
                                Return (20 & Release + 5 & "." & Revision)
                            End If
                    End Select
                Next
            Next

            Return String.Empty
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        Return String.Empty
    End Function

    Public Structure Variables
        Dim Name As String
        Dim Exists As Boolean
        Dim CommandIndex As Integer
    End Structure

    Public Structure CalProbeData
        Dim ID As String
        Dim Date_ As String
        Dim Time_ As String
        Dim Tips As List(Of String)
    End Structure


    Public Structure GeoStructur
        Dim AnzahlAusgegebenenElemente As Integer
        Dim AnzahlSegmenteImKommando As Integer
        Dim AnzahlGesetztenBezuege As Integer
        Dim AnzahlAchsen As Integer
    End Structure

    Public Structure FCFStructur
        Dim AnzahlDerAusgegebenenElemente As Integer
        Dim AnzahlDerAusgegebenenAchsen As AchsenAnzahl
        Dim AnzahlDerGesetztenBezuege As Integer
    End Structure

    ''' <summary>
    ''' Nested inside FCFStructur, it splits the axis count into a combined total, a feature part
    ''' and the element's main and extended axes.
    ''' </summary>
    Public Structure AchsenAnzahl
        Dim Zusammen As Integer
        Dim Merkmal As Integer
        Dim Element As ElementAchsen
    End Structure

    Public Structure ElementAchsen
        Dim HauptAchsen As Integer
        Dim ErweiterteAchsen As Integer
    End Structure
    Public Structure TolValues
        Dim Nominal As Double
        Dim Ueber As Double
        Dim Bis As Double
        Dim Minus As Double
        Dim Plus As Double
        Dim AxisLetter As String
    End Structure
    Public Structure FitParameter_
        Dim TK As String
        Dim Index As Integer
        Dim UTol As Double
        Dim LTol As Double
    End Structure

    Public Structure PCDInformations
        Dim Version As String
        Dim CLSID As String
    End Structure

    Public Structure Tol
        Dim Upper As String
        Dim Lower As String
    End Structure

    Public Structure DIMParameters
        Dim ID As String
        Dim AxisLetter As String
        Dim Tolerance As Tol
    End Structure

    Public Structure Offset
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure

    Public Structure Diameters
        Dim Nominal As Double
        Dim Actual As Double
    End Structure

    Public Structure TipParameters
        Dim ID As String
        Dim CalDate As String
        Dim CalTime As String
        Dim Diameter As String
        Dim Diam As Diameters
        Dim Offsets As Offset
        Dim NickName As String
    End Structure

    Public Structure Probe
        Dim ID As String
        Dim Tips As List(Of TipParameters)
    End Structure

    ''' <summary>
    ''' Holds one reference for each level of the PCDLRN COM object model, from application and part
    ''' programs down to probe, tip and dimension command, plus a version name.
    ''' </summary>
    Public Structure PcdComObjects
        Dim App As PCDLRN.Application
        Dim Part As PartProgram
        Dim Parts As PartPrograms
        Dim Cmds As Commands
        Dim Cmd As Command
        Dim Com As Comment
        Dim Probes As Probes
        Dim Probe As PCDLRN.probe
        Dim Tips As Tips
        Dim Tip As Tip
        Dim DimCmd As DimensionCmd
        Dim Events As ApplicationObjectEvents
        Dim VersionName As String
    End Structure

    Public Structure FeatureValues
        Dim ID As String
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim I As Double
        Dim J As Double
        Dim K As Double
        Dim TX As Double
        Dim TY As Double
        Dim TZ As Double
        Dim TI As Double
        Dim TJ As Double
        Dim TK As Double
    End Structure

    ''' <summary>
    ''' Read the minus Tolerance value for a PCD-DimensionCommand.Dimension with ID pcdEnum and index ii
    ''' </summary>
    ''' <param name="pcdCmd">PCD-DimensionCommand</param>
    ''' <param name="pcdEnum">ENUM_FIELD_TYPE</param>
    ''' <param name="ii">Index</param>
    Private Function DimensionMinusTolerance(pcdCmd As PCDLRN.Command, pcdEnum As PCDLRN.ENUM_FIELD_TYPES, ii As Integer,
                                             Optional useEx As Boolean = False, Optional content As String = "") As Double
        ' Constant True, used only as the Select Case test below: useEx True reads through
        ' GetFieldValueEx with content, and useEx False reads through Dimension.
        Dim useMinusTolerancesShowNegative As Boolean = True
        Try
            Dim sdouble As String = Nothing
            ' Attaches to an already running PCDLRN.Application only when none is cached, and
            ' re-reads the active part program on every call so that a switched program is picked
            ' up.
            If PCD.App Is Nothing Then PCD.App = GetObject(, "PCDLRN.Application")
            PCD.Part = PCD.App?.ActivePartProgram
            If PCD.App IsNot Nothing AndAlso PCD.Part IsNot Nothing Then

                Select Case useEx
                    Case useMinusTolerancesShowNegative
                        sdouble = pcdCmd.GetFieldValueEx(pcdEnum, ii, content).ToString()
                    Case Else
                        sdouble = pcdCmd.Dimension(pcdEnum, ii).ToString()
                End Select
                Dim dd As Double
                ' Text that does not parse as a Double falls through to 0.0, just as a failed read
                ' does.
                If Double.TryParse(sdouble, dd) Then

                    Dim dret = Convert.ToDouble(sdouble)
                    ' Negates when the part program setting is 0, so a stored 0.05 is returned as
                    ' -0.05, while any other setting returns 0.05 unchanged.
                    If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                        dret *= -1
                    End If
                    Return dret
                End If
            End If
        Catch ex As Exception

        End Try
        ' A missing application or part program and any exception all end here, so the caller
        ' cannot tell them apart from a real zero tolerance.
        Return 0.0
    End Function

    Private Function DimensionMinusToleranceDependsPcdVersion(cmd As PCDLRN.Command, major As Integer, minor As Integer, Optional build As Integer = 0) As Double
        ' The raw minus tolerance at index 0 is read before the version check, so it is returned
        ' unchanged when no part program is open or a later step throws.
        Dim ret As Double = cmd?.Dimension(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        Dim ItDepends As Boolean
        Try
            If PCD.App Is Nothing Then PCD.App = GetObject(, "PCDLRN.Application")
            PCD.Part = PCD.App?.ActivePartProgram
            If PCD.Part IsNot Nothing Then
                Debug.Print($"App.MajorVersion:{PCD.App.MajorVersion}")
                Debug.Print($"App.MinorVersion:{PCD.App.MinorVersion}")
                ' ItDepends is set when the running version is at least major.minor. When build is
                ' given and the minor numbers are equal, the build number must also reach it: with
                ' major 5, minor 1 and build 200, a running 5.1 build 150 fails, while 5.1 build
                ' 250, 5.2 and 6.0 all pass.
                If PCD.App.MajorVersion > major Then
                    ItDepends = True
                ElseIf PCD.App.MajorVersion = major Then
                    If build > 0 Then
                        If PCD.App.MinorVersion = minor Then
                            If PCD.App.BuildNumber >= build Then ItDepends = True
                        ElseIf PCD.App.MinorVersion >= minor Then
                            ItDepends = True
                        End If
                    Else
                        If PCD.App.MinorVersion >= minor Then
                            ItDepends = True
                        End If
                    End If

                End If


                ' A version at or past the threshold always negates the raw value without
                ' consulting the part program setting.
                If ItDepends Then
                    Return -ret
                End If

                ' Below the threshold, the sign is flipped only when the setting is -1, whereas
                ' DimensionMinusTolerance flips on 0. A missing settings object makes the
                ' comparison Nothing, which leaves the sign alone.
                If PCD.Part.PartProgramSettings?.MinusTolerancesShowNegative = -1 Then
                    ret *= -1
                End If
                Return ret
            End If
        Catch ex As Exception

        End Try
        ' Reached when no part program is active or an exception occurred, and returns the value
        ' exactly as read.
        Return ret


    End Function
End Class
