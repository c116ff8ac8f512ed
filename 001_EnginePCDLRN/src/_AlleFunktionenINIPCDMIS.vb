' Shared data structures and helper routines for a PCDMIS partial class that talks to the PCDLRN
' COM automation interface. Release code frees the COM references held in PCD, child objects first
' and the application last, and can quit PCDMIS before the final release. Two mirror-image
' functions translate between release names such as "2019 R2" and version numbers such as "14.2".
' The minus-tolerance readers attach to a running PCDLRN.Application when PCD.App is empty and
' refresh PCD.Part from its active part program, so they change the shared state the release
' routine later frees. Most failures are either logged through DebugdateiSchreibenUndSchliessen or
' swallowed, and a default value is returned.
Imports PCDLRN
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Net.NetworkInformation
Imports Microsoft.VisualBasic.FileIO
Imports Engine_PCDLRN.PCDMIS

Partial Public Class PCDMIS

#Region "Structures"
    Public Structure PCDInformations
        Public Version As String
        Public CLSID As String
    End Structure

    ''' <summary>
    ''' Structures cannot initialise their fields, so Tips stays Nothing until the caller assigns a
    ''' list.
    ''' </summary>
    Public Structure Probe
        Public ID As String
        Public Tips As List(Of TipParameters)
    End Structure

    ''' <summary>
    ''' The diameter is held twice: as raw text in Diameter and as numbers in Diam.
    ''' </summary>
    Public Structure TipParameters
        Public ID As String
        Public CalDate As String
        Public CalTime As String
        Public Diameter As String
        Public Diam As Diameters
        Public Offsets As Offset
        Public NickName As String
    End Structure

    Public Structure Diameters
        Public Nominal As Double
        Public Actual As Double
    End Structure

    Public Structure Offset
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' Holds one reference per level of the PCDLRN object model; the COM fields match the ones that
    ''' ReleasePCDMISObjects releases on PCD, and VersionName is plain text.
    ''' </summary>
    Public Structure PCD_
        Public App As PCDLRN.Application
        Public Part As PCDLRN.PartProgram
        Public Parts As PCDLRN.PartPrograms
        Public Cmds As PCDLRN.Commands
        Public Cmd As PCDLRN.Command
        Public Com As PCDLRN.Comment
        Public Probes As PCDLRN.Probes
        Public Probe As PCDLRN.Probe
        Public Tips As PCDLRN.Tips
        Public Tip As PCDLRN.Tip
        Public DimCmd As PCDLRN.DimensionCmd
        Public Events As PCDLRN.ApplicationObjectEvents
        Public VersionName As String
    End Structure

    Public Structure Variables
        Public Name As String
        Public Exists As Boolean
        Public CommandIndex As Integer
    End Structure

    Public Structure GeoStructur
        Public AnzahlAusgegebenenElemente As Integer
        Public AnzahlSegmenteImKommando As Integer
        Public AnzahlGesetztenBezuege As Integer
        Public AnzahlAchsen As Integer
    End Structure

    Public Structure FCFStructur
        Public AnzahlDerAusgegebenenElemente As Integer
        Public AnzahlDerAusgegebenenAchsen As AchsenAnzahl
        Public AnzahlDerGesetztenBezuege As Integer
    End Structure

    Public Structure AchsenAnzahl
        Public Zusammen As Integer
        Public Merkmal As Integer
        Public Element As ElementAchsen
    End Structure

    Public Structure ElementAchsen
        Public HauptAchsen As Integer
        Public ErweiterteAchsen As Integer
    End Structure

    Public Structure Tol
        Public Upper As String
        Public Lower As String
    End Structure

    Public Structure DIMParameters
        Public ID As String
        Public AxisLetter As String
        Public Tolerance As Tol
    End Structure

    ''' <summary>
    ''' As with Probe, Tips is Nothing until a list is assigned.
    ''' </summary>
    Public Structure CalProbeData
        Public ID As String
        Public Date_ As String
        Public Time_ As String
        Public Tips As List(Of String)
    End Structure

    Public Structure FeatureValues
        Public ID As String
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public I As Double
        Public J As Double
        Public K As Double
        Public TX As Double
        Public TY As Double
        Public TZ As Double
        Public TI As Double
        Public TJ As Double
        Public TK As Double
    End Structure

    Public Structure FitParameter_
        Public TK As String
        Public Index As Integer
        Public UTol As Double
        Public LTol As Double
    End Structure

    Public Structure TolValues
        Public Nominal As Double
        Public Ueber As Double
        Public Bis As Double
        Public Minus As Double
        Public Plus As Double
        Public AxisLetter As String
    End Structure

#End Region
#Region "PCDMIS"

    ''' <summary>
    ''' Works on the shared PCD fields rather than on its own parameters. It returns True when
    ''' release finishes or when PCD.App is already Nothing, and returns False after logging the
    ''' stack trace of an exception.
    ''' </summary>
    Public Function ReleasePCDMISObjects(ByVal FolderAlleUserSettings As String,
                                         ByVal QuitPCDMIS As Boolean,
                                         ByRef Objects As PCD_) As Boolean
        Try
            If Not IsNothing(PCD.App) Then
                ' Each reference is released and then cleared, so a second call finds Nothing and
                ' skips it. Children are freed before Cmds, Part, Parts and finally App.
                If Not IsNothing(PCD.DimCmd) Then Marshal.ReleaseComObject(PCD.DimCmd)
                If Not IsNothing(PCD.DimCmd) Then PCD.DimCmd = Nothing
                If Not IsNothing(PCD.Com) Then Marshal.ReleaseComObject(PCD.Com)
                If Not IsNothing(PCD.Com) Then PCD.Com = Nothing
                If Not IsNothing(PCD.Probes) Then Marshal.ReleaseComObject(PCD.Probes)
                If Not IsNothing(PCD.Probes) Then PCD.Probes = Nothing
                If Not IsNothing(PCD.Probe) Then Marshal.ReleaseComObject(PCD.Probe)
                If Not IsNothing(PCD.Probe) Then PCD.Probe = Nothing
                If Not IsNothing(PCD.Tips) Then Marshal.ReleaseComObject(PCD.Tips)
                If Not IsNothing(PCD.Tips) Then PCD.Tips = Nothing
                If Not IsNothing(PCD.Tip) Then Marshal.ReleaseComObject(PCD.Tip)
                If Not IsNothing(PCD.Tip) Then PCD.Tip = Nothing
                If Not IsNothing(PCD.Events) Then Marshal.ReleaseComObject(PCD.Events)
                If Not IsNothing(PCD.Events) Then PCD.Events = Nothing
                If Not IsNothing(PCD.Cmd) Then Marshal.ReleaseComObject(PCD.Cmd)
                If Not IsNothing(PCD.Cmd) Then PCD.Cmd = Nothing
                If Not IsNothing(PCD.Cmds) Then Marshal.ReleaseComObject(PCD.Cmds)
                If Not IsNothing(PCD.Cmds) Then PCD.Cmds = Nothing
                If Not IsNothing(PCD.Part) Then Marshal.ReleaseComObject(PCD.Part)
                If Not IsNothing(PCD.Part) Then PCD.Part = Nothing
                If Not IsNothing(PCD.Parts) Then Marshal.ReleaseComObject(PCD.Parts)
                If Not IsNothing(PCD.Parts) Then PCD.Parts = Nothing
                ' Quit has its own Try, so a failing Quit still lets App be released and cleared
                ' below.
                Try
                    If QuitPCDMIS And Not IsNothing(PCD.App) Then
                        PCD.App.Quit()
                    End If
                Catch ex As Exception
                End Try
                If Not IsNothing(PCD.App) Then Marshal.ReleaseComObject(PCD.App)
                If Not IsNothing(PCD.App) Then PCD.App = Nothing
                ' Waits three seconds after releasing the application before returning.
                Thread.Sleep(3000)
            End If
            Return True
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Turns a release name into "major.minor". Only majors 8 to 50 and minors 0 to 2 are tried,
    ''' and an unmatched or empty name gives String.Empty.
    ''' </summary>
    Public Function ConvertPCDMISVersionStringToVersion(ByVal FolderAlleUserSettings As String,
                                                       ByVal VersionString As String) As String
        Try
            For i As Integer = 8 To 50
                For j As Integer = 0 To 2
                    Select Case i
                        Case 8, 9, 10, 11
                            If j = 0 Then
                                ' In VB, + binds tighter than &, so this builds "20" & (i + 5).
                                ' For i = 8 that is "2013": "2013" gives "8.0" and "2013 MR1"
                                ' gives "8.1".
                                If VersionString = "20" & i + 5 Then
                                    Return i & "." & j
                                End If
                            Else
                                If VersionString = "20" & i + 5 & " MR" & j Then
                                    Return i & "." & j
                                End If
                            End If
                        Case 12, 13, 14, 15
                            If j = 0 Then
                                If VersionString = "20" & i + 5 Then
                                    Return i & "." & j
                                End If
                            Else
                                ' For majors 12 to 15 the suffix is " R", so "2019 R2" matches at
                                ' i = 14, j = 2 and returns "14.2".
                                If VersionString = "20" & i + 5 & " R" & j Then
                                    Return i & "." & j
                                End If
                            End If
                        Case Else
                            ' From major 16 on, the name is dotted and needs an explicit minor:
                            ' "2021.1" gives "16.1", and only "2021.0" (not "2021") gives "16.0".
                            If VersionString = "20" & i + 5 & "." & j Then
                                Return i & "." & j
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

    ''' <summary>
    ''' The inverse of the function above, over the same ranges. "8.0" gives "2013", "10.2" gives
    ''' "2015 MR2", "14.1" gives "2019 R1" and "16.0" gives "2021.0". A version outside 8.0 to 50.2
    ''' gives String.Empty.
    ''' </summary>
    Public Function ConvertPCDMISVersionToVersionString(ByVal FolderAlleUserSettings As String,
                                                       ByVal Version As String) As String
        Try
            For i As Integer = 8 To 50
                For j As Integer = 0 To 2
                    Select Case i
                        Case 8, 9, 10, 11
                            If j = 0 Then
                                If Version = i & "." & j Then
                                    Return "20" & i + 5
                                End If
                            Else
                                If Version = i & "." & j Then
                                    Return "20" & i + 5 & " MR" & j
                                End If
                            End If
                        Case 12, 13, 14, 15
                            If j = 0 Then
                                If Version = i & "." & j Then
                                    Return "20" & i + 5
                                End If
                            Else
                                If Version = i & "." & j Then
                                    Return "20" & i + 5 & " R" & j
                                End If
                            End If
                        Case Else
                            If Version = i & "." & j Then
                                Return "20" & i + 5 & "." & j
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

    ''' <summary>
    ''' Reads field pcdEnum at index ii from pcdCmd, via GetFieldValueEx with content when useEx is
    ''' set, otherwise via the command's indexer. It returns 0 when no application or part program
    ''' is available, when the text is not a number, or on any exception.
    ''' </summary>
    Private Function DimensionMinusTolerance(ByVal pcdCmd As PCDLRN.Command, ByVal pcdEnum As ENUM_FIELD_TYPES, ByVal ii As Integer,
                                             Optional ByVal useEx As Boolean = False, Optional ByVal content As String = "") As Double
        Try
            Dim dimVal As String = Nothing

            ' Attaches to an already running PCDMIS instance and keeps it in the shared PCD.App.
            If PCD.App Is Nothing Then PCD.App = GetObject(, "PCDLRN.Application")

            ' PCD.Part is overwritten on every call with whatever part program is active now.
            PCD.Part = PCD.App?.ActivePartProgram

            If Not PCD.App Is Nothing Then
                If Not PCD.Part Is Nothing Then

                    Select Case useEx
                        Case True
                            dimVal = pcdCmd.GetFieldValueEx(pcdEnum, ii, content).ToString()

                        Case Else
                            dimVal = pcdCmd(pcdEnum, ii).ToString()

                    End Select

                    Dim tempVal As Double

                    ' TryParse guards the conversion, so text such as an empty field falls through
                    ' to the 0 return instead of throwing.
                    If Double.TryParse(dimVal, tempVal) Then
                        Dim value As Double = Convert.ToDouble(dimVal)

                        ' When the part program setting is 0, the sign is flipped. For example, a
                        ' field reading 0.05 is returned as -0.05, and -0.05 becomes 0.05.
                        If PCD.App.ActivePartProgram.PartProgramSettings.MinusTolerancesShowNegative = 0 Then
                            value *= -1
                        End If

                        Return value
                    End If

                End If
            End If
            Return 0
        Catch ex As Exception
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Returns the F_MINUS_TOL value at index 0 of cmd, negated according to the installed PCDMIS
    ''' version and the part program setting. If cmd is Nothing, the value is 0.
    ''' </summary>
    Private Function DimensionMinusToleranceDependsPcdVersion(ByVal cmd As PCDLRN.Command, ByVal major As Integer,
                                                              ByVal minor As Integer, Optional ByVal build As Integer = 0) As Double
        ' This read runs before the Try, so an exception from the command reaches the caller. If
        ' there is no active part program or an exception occurs, the value read here is returned
        ' unchanged.
        Dim value As Double = If(cmd Is Nothing, Nothing, cmd(ENUM_FIELD_TYPES.F_MINUS_TOL, 0))
        Dim isNegativeNeeded As Boolean

        Try

            If PCD.App Is Nothing Then PCD.App = GetObject(, "PCDLRN.Application")

            PCD.Part = PCD.App?.ActivePartProgram
            If Not PCD.Part Is Nothing Then

                ' Compares the running application to the given threshold. For example, with major
                ' 14, minor 1 and build 100: 15.x passes, 14.2 passes, 14.1 passes only at build
                ' 100 or above, and 14.0 fails. With build 0 the build is ignored and 14.1 or
                ' higher passes.
                If PCD.App.MajorVersion > major Then
                    isNegativeNeeded = True
                Else
                    If PCD.App.MajorVersion = major Then
                        If build > 0 Then
                            If PCD.App.MinorVersion = minor Then
                                If PCD.App.BuildNumber >= build Then
                                    isNegativeNeeded = True
                                End If
                            ElseIf PCD.App.MinorVersion >= minor Then
                                isNegativeNeeded = True
                            End If
                        Else
                            If PCD.App.MinorVersion >= minor Then
                                isNegativeNeeded = True
                            End If
                        End If
                    End If
                End If

                ' At or above the threshold, the value is always negated and the setting below is
                ' not consulted.
                If isNegativeNeeded Then
                    Return -1 * value
                End If

                ' Below the threshold, the sign flips only when the setting is -1. If
                ' PartProgramSettings is Nothing, the null-conditional comparison is not True and
                ' the value is kept.
                If PCD.Part.PartProgramSettings?.MinusTolerancesShowNegative = -1 Then
                    value *= -1
                End If
                Return value
            End If

        Catch ex As Exception

        End Try
        Return value
    End Function

#End Region
End Class

#Region "Defined Types"
''' <summary>
''' Groups an ID with two item lists. The constructor creates both lists empty, so callers can Add
''' to them at once.
''' </summary>
Friend Class DimError
    Public Property ID As String
    Public Property Doubles As ClsDoubles
    Public Property Strings As ClsStrings

    Public Sub New()
        ID = Nothing
        Doubles = New ClsDoubles With {.Ex = Nothing, .Items = New List(Of String)}
        Strings = New ClsStrings With {.Ex = Nothing, .Items = New List(Of String)}
    End Sub
End Class

Friend Class ClsDoubles
    Public Property Ex As String
    Public Property Items As List(Of String)

End Class

Friend Class ClsStrings
    Public Property Ex As String
    Public Property Items As List(Of String)

End Class
#End Region
