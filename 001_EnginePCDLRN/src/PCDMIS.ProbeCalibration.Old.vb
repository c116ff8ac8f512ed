' Finds the calibration results that the PCDLRN application writes into *.Results files beside
' .PRB probe files, and merges the newest calibration date and time of each tip into a shared
' probe list. A timer tick drives the work: it attaches to the running application over COM, calls
' GetProbeCalibrationData to parse the files into CalProbeData records, then passes them to
' UpdateCalibrationData to update the probes. The two results are kept in the class fields
' ProbesCalDataFromResultFile and ProbeDataFromProbes, which the public getters return without
' further work. The IsInRun flag stops a second parse from starting while one is running. A
' separate registry scan builds display names for the installed application versions.
Imports System.IO
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Reflection
Imports Engine

Partial Public Class PCDMIS

#Region "PCDMIS IMPORT FILE auslesen"

    ''' <summary>
    ''' Returns one CalProbeData per *.Results file that has a matching .PRB file and a complete
    ''' header line. The record holds the probe ID, the date and time from the last header line, and
    ''' the tip names from the coordinate rows that follow. Probes not yet in ProbeDataFromProbes
    ''' are appended to it as placeholders. On any error, or when the guard below fails, the list
    ''' from the previous pass is returned.
    ''' </summary>
    Private Function GetProbeCalibrationData(ByVal FolderAlleUserSettings As String) As List(Of CalProbeData)

        Dim Methodenname As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            Try
                ' Attaches to a running application first and starts one only if that fails. When
                ' both fail, App stays Nothing and the guard below skips the parse.
                If IsNothing(PCD.App) Then

                    Try
                        PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                    Catch ex As Exception
                        Try
                            PCD.App = CType(CreateObject("PCDLRN.Application"), PCDLRN.Application)
                        Catch ex2 As Exception
                            PCD.App = Nothing
                        End Try
                    End Try
                End If

                Dim PCDMISProbeListe As New List(Of CalProbeData)
                Dim ExpCalData As New CalProbeData
                Dim CalDataRowScanner As Integer
                ' Parsing runs only with an application object and when no other pass has set
                ' IsInRun. Otherwise control falls through to the end and the earlier list is
                ' returned.
                If Not IsNothing(PCD.App) And IsInRun = False Then

                    Dim UserSearchDirectory As String = String.Empty

                    Dim _PcdmisSettings As New PCDSettings
                    Dim SucceedGetUserSearchDirectory As Boolean = _PcdmisSettings.GetPcdmisSetting(FolderAlleUserSettings, "CURRENT_USER", "Option", "LoadProbeUserSearchDirectory", UserSearchDirectory)

                    ' The per-user settings file takes priority. The application's registry value,
                    ' with an empty default, is only the fallback.
                    If SucceedGetUserSearchDirectory = False Then

                        UserSearchDirectory = PCD.App.GetRegistryString("Option", "LoadProbeUserSearchDirectory", "")
                    End If

                    Dim ResultFiles As List(Of String) = DirDurchsuchen(FolderAlleUserSettings, "c:\windows\", "*.Results", UserSearchDirectory, True, False)
                    For ResultfilesScanner As Integer = 0 To ResultFiles.Count - 1

                        ' Example: "C:\P\P1.Results" splits on ".Results" into "C:\P\P1", giving
                        ' "C:\P\P1.PRB". A result file is used only when this .PRB file exists.
                        Dim PrbFilename As String = Split(Path.GetFullPath(ResultFiles(ResultfilesScanner)), ".Results")(0) & ".PRB"
                        If (File.Exists(PrbFilename) = True) Then

                            Dim Fencing As New List(Of String)
                            Dim FileNumResults As Integer = FreeFile()
                            Dim TCPIPVerbindungQuerySchreiben As New TCPIPConnection
                            Dim TCPIPVerbindung As New TCPIPConnection

                            ' Blocks the calling thread and re-checks every 500 ms until
                            ' WaitUntilFileNotInUse reports the file free.
                            While TCPIPVerbindung.WaitUntilFileNotInUse(ResultFiles(ResultfilesScanner)) = False

                                Threading.Thread.Sleep(500)
                            End While

                            ' Set before reading. It is cleared after the loop over all files or
                            ' in the inner Catch.
                            IsInRun = True

                            ' Reads every line into Fencing through the file-number API. FreeFile
                            ' supplies a number that is not yet open.
                            FileOpen(FileNumResults, ResultFiles(ResultfilesScanner), OpenMode.Input)
                            While Not EOF(FileNumResults)

                                Fencing.Add(LineInput(FileNumResults))
                            End While
                            FileClose(FileNumResults)

                            Dim RowScanner As Integer = Fencing.Count - 1
                            ' Searches from the bottom, so the last header line in the file wins.
                            ' A header line holds "=" plus the file's base name (compared in upper
                            ' case) and exactly three "=" signs. Example: "PROBE=P1=<date>
                            ' <rest>=<time>" splits into four parts.
                            While RowScanner > -1 AndAlso Not (Fencing(RowScanner).ToUpper.Contains("=" & Path.GetFileNameWithoutExtension(ResultFiles(ResultfilesScanner)).ToUpper) And Split(Fencing(RowScanner), "=").Length = 4)

                                RowScanner -= 1
                            End While

                            If Not RowScanner = -1 Then

                                Dim MySubstring As String = Fencing(RowScanner).ToUpper
                                Dim SearchString As String = "=" & Path.GetFileNameWithoutExtension(ResultFiles(ResultfilesScanner)).ToUpper
                                Dim MyParts As System.Array = Split(Split(MySubstring, SearchString)(1), "=")

                                '---------------------------------------------------------------------------------------------------------------------------
                                ExpCalData = New CalProbeData With {.ID = Path.GetFileNameWithoutExtension(ResultFiles(ResultfilesScanner).ToUpper)}
                                ' Parts 2 and 3 of the header line hold the date and the time.
                                Dim sTippParam() As String = Fencing(RowScanner).Split("="c)
                                If sTippParam.Length = 4 Then

                                    ' The date is taken only when three spaces follow it inside
                                    ' part 2. Otherwise Date_ stays unset and the check below
                                    ' skips this probe.
                                    If Split(sTippParam(2), "   ").Length > 1 Then ExpCalData.Date_ = Split(sTippParam(2), "   ")(0).ToString.Trim

                                    If sTippParam(3) <> String.Empty Then ExpCalData.Time_ = sTippParam(3).ToString.Trim

                                    ' Both the date and the time must have been found. Otherwise
                                    ' nothing is recorded for this file, not even the probe ID.
                                    If Not IsNothing(ExpCalData.Time_) And Not IsNothing(ExpCalData.Date_) Then

                                        ExpCalData.Tips = New List(Of String)
                                        ' Tip rows are searched from the header line down to the
                                        ' end of the file.
                                        For CalDataRowScanner = RowScanner To Fencing.Count - 1

                                            ' ipos2 is the coordinate row itself. Its first
                                            ' 15 characters, with trailing white space removed (an
                                            ' empty TrimEnd array trims white space), become the
                                            ' tip name.
                                            Dim ipos2 As Integer = GetCalibrationDataRow(FolderAlleUserSettings, Fencing, CalDataRowScanner)

                                            'TIPP NICKNAME
                                            If Not ipos2 = -1 Then

                                                ' ipos2 is -1 when no row from here to the end
                                                ' matches, so later calls in this loop find nothing
                                                ' either.
                                                If CalDataRowScanner <= Fencing.Count Then

                                                    If Not Fencing(ipos2) = String.Empty Then

                                                        ' A name is added only when it differs from the last
                                                        ' one added. So tips A, A, B, A become A, B, A:
                                                        ' repeated rows of the same tip collapse, but a tip
                                                        ' that reappears later is listed again.
                                                        If ExpCalData.Tips.Count = 0 Then

                                                            ExpCalData.Tips.Add(Strings.Left(Fencing(ipos2), 15).ToString.TrimEnd({}))

                                                        ElseIf Not ExpCalData.Tips(ExpCalData.Tips.Count - 1) = Strings.Left(Fencing(ipos2), 15).ToString.TrimEnd({}) Then

                                                            ExpCalData.Tips.Add(Strings.Left(Fencing(ipos2), 15).ToString.TrimEnd({}))
                                                        End If
                                                    End If
                                                    ' The For increment follows this, so the next search
                                                    ' starts at ipos2 + 1.
                                                    CalDataRowScanner = ipos2
                                                End If
                                            End If
                                        Next

                                        ' The record is added even when no tip row was found.
                                        PCDMISProbeListe.Add(ExpCalData)

                                        ' A probe not yet known gets a placeholder entry. Each of
                                        ' its tips carries the raw date and time strings from the
                                        ' file, diameter "0", an empty nickname and zero offsets,
                                        ' so UpdateCalibrationData can find it by ID.
                                        If IndexProbe(FolderAlleUserSettings, ExpCalData.ID, ProbeDataFromProbes) = -1 Then

                                            Dim NewProbe As New Probe
                                            NewProbe.Tips = New List(Of TipParameters)
                                            NewProbe.ID = ExpCalData.ID.ToUpper

                                            Dim NewTip As New TipParameters
                                            For TipScanner As Integer = 0 To ExpCalData.Tips.Count - 1

                                                NewTip = New TipParameters With {.CalDate = ExpCalData.Date_,
                                                                                 .CalTime = ExpCalData.Time_,
                                                                                 .Diameter = "0",
                                                                                 .ID = ExpCalData.Tips(TipScanner),
                                                                                 .NickName = String.Empty,
                                                                                 .Offsets = New Offset}
                                                NewTip.Offsets.X = 0
                                                NewTip.Offsets.Y = 0
                                                NewTip.Offsets.Z = 0
                                                NewProbe.Tips.Add(NewTip)
                                            Next

                                            ProbeDataFromProbes.Add(NewProbe)
                                        End If
                                    End If
                                End If
                                '---------------------------------------------------------------------------------------------------------------------------
                            End If
                        End If
                    Next
                    IsInRun = False
                    Return PCDMISProbeListe
                End If
            Catch ex As Exception
                IsInRun = False
                Return ProbesCalDataFromResultFile
            End Try
        Catch ex As Exception
            ' Logs only when DebugMode is on.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then WriteLogFile(String.Format("{0}: Error detecting Probe Calibration Data", Methodenname))
        End Try

        IsInRun = False
        Return ProbesCalDataFromResultFile

    End Function

    ''' <summary>
    ''' Returns the index of the first row at or after StartRow that reads as a coordinate row, or
    ''' -1 if there is none. Both Select cases return, so the outer For body runs once and the inner
    ''' While does the scanning. StartRow is not changed.
    ''' </summary>
    Private Function GetCalibrationDataRow(ByVal FolderAlleUserSettings As String, ByVal Eintraege As List(Of String), ByRef StartRow As Integer) As Integer

        Dim Methodenname As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            For t = StartRow To Eintraege.Count - 1

                Dim X As Boolean = False
                Dim Y As Boolean = False
                Dim Z As Boolean = False
                Dim EX As Boolean = False
                Dim EY As Boolean = False
                Dim EZ As Boolean = False
                ' Each pass judges the row at t; t advances until one row passes all six tests or
                ' the rows run out.
                While Not ((X And Y And Z And EX And EY And EZ) Or t >= Eintraege.Count)

                    Try
                        ' Each test has its own Try, so one failing Split does not stop the
                        ' others. A split throws only when its letter is missing from the row.
                        ' That row's Contains flag is then already False, so a flag left over from
                        ' an earlier row cannot make the row pass.
                        X = Eintraege.Item(t).Contains("X")
                    Catch exc As Exception

                    End Try

                    Try
                        Y = Eintraege.Item(t).Contains("Y")
                    Catch exc As Exception

                    End Try

                    Try
                        Z = Eintraege.Item(t).Contains("Z")
                    Catch exc As Exception

                    End Try

                    Try
                        ' The text between the first "X" and the next "Y" must be numeric.
                        ' Example: "T1A0B0  X 10.5 Y -3.2 Z 150.0 D 4.0" gives " 10.5 ", which
                        ' IsNumeric accepts, so EX is True.
                        EX = IsNumeric(Split(Split(Eintraege.Item(t), "X")(1), "Y")(0))
                    Catch exc As Exception

                    End Try

                    Try
                        EY = IsNumeric(Split(Split(Eintraege.Item(t), "Y")(1), "Z")(0))
                    Catch exc As Exception

                    End Try

                    Try
                        ' The Z value ends at the first "D" after it. With no "D", the whole rest
                        ' of the row must be numeric, so "Z 150.0" alone passes.
                        EZ = IsNumeric(Split(Split(Eintraege(t), "Z")(1), "D")(0))
                    Catch exc As Exception

                    End Try

                    t += 1

                End While

                'var nicht belegt, daher wird kein Eintrag hinzugefügt
                Select Case (X And Y And Z And EX And EY And EZ) = False
                    Case True
                        Return -1
                    Case False
                        ' t has already been advanced past the row that passed all six tests, so
                        ' that row is t - 1. A match on the last row counts too.
                        Return t - 1
                End Select
            Next

            ' Reached only when StartRow is already past the last row.
            Return -1
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then WriteLogFile(String.Format("{0}: Error detecting Calibration Data Row", Methodenname))
        End Try
        Return -1

    End Function

#End Region

#Region "PCDMIS TIMER EVents"

    ''' <summary>
    ''' Runs one read-and-merge pass each time the ProbeDataFromResultFile timer elapses.
    ''' </summary>
    Private Sub ProbeDataFromResultFile_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProbeDataFromResultFile.Elapsed

        Try

            ' Stopping the timer keeps another Elapsed from starting the same work while this pass
            ' runs.
            ProbeDataFromResultFile.Stop()

            ' Nothing happens unless a process named PCDLRN is running.
            If ProzesGestartet("PCDLRN") = True Then

                If IsNothing(PCD.App) Then

                    Try
                        PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                    Catch ex As Exception
                        Try
                            PCD.App = CType(CreateObject("PCDLRN.Application"), PCDLRN.Application)
                        Catch ex2 As Exception
                            PCD.App = Nothing
                        End Try
                    End Try
                End If

                ' Parsing must come first, because the merge consumes its result.
                ' ProbeDataFromProbes is passed ByRef and also receives the returned list.
                ProbesCalDataFromResultFile = GetProbeCalibrationData(sFolderAlleUserSettings)
                ProbeDataFromProbes = UpdateCalibrationData(sFolderAlleUserSettings, ProbesCalDataFromResultFile, ProbeDataFromProbes)
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, sFolderAlleUserSettings, True)
        End Try
        ' Placed outside the Try, so the timer resumes even after an error.
        ProbeDataFromResultFile.Start()
    End Sub


#End Region

#Region "PCDMIS DATEN Auslesen und verarbeiten Funktionen"

    ''' <summary>
    ''' Returns the list stored by the last timer pass; no file is read here.
    ''' </summary>
    Public Function GetProbesCalDataFromResultFile(ByVal FolderAlleUserSettings As String) As List(Of CalProbeData)

        Try
            Return ProbesCalDataFromResultFile
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return ProbesCalDataFromResultFile

    End Function

    ''' <summary>
    ''' Returns the probe list as the last timer pass left it; no merge happens in this call.
    ''' </summary>
    Public Function UpdateProbesCalDataWithDataFromResultFile(ByVal FolderAlleUserSettings As String) As List(Of Probe)

        Try
            Return ProbeDataFromProbes
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return ProbeDataFromProbes

    End Function

    ''' <summary>
    ''' For each parsed record, finds the probe with the same ID and updates each named tip. An
    ''' existing tip gets the result-file date and time when those are later than its own, or when
    ''' its stored values do not parse. A tip not yet present is appended. Records whose date or
    ''' time cannot be converted are skipped. The list is updated in place and also returned.
    ''' </summary>
    Private Function UpdateCalibrationData(ByVal FolderAlleUserSettings As String, ByVal DataProbesFromFile As List(Of CalProbeData), ByRef myProbes As List(Of Probe)) As List(Of Probe)

        Dim Methodenname As String = (New StackTrace).GetFrame(0).GetMethod.Name
        ' The culture name captured here is restored on both the normal path and the error path.
        Dim IstCultureName As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim NewCulture As Globalization.CultureInfo
        Dim _CultureInfo As New CultureInfo

        Try
            If Not IsNothing(DataProbesFromFile) And Not IsNothing(myProbes) Then

                For ProbeDataScanner As Integer = 0 To DataProbesFromFile.Count - 1

                    Dim ProbeDataFromResultfile As New CalProbeData
                    ProbeDataFromResultfile = DataProbesFromFile.Item(ProbeDataScanner)

                    If Not IsNothing(ProbeDataFromResultfile) Then

                        Dim DateFromResultfile As Date
                        Dim TimeFromResultfile As Date
                        Dim ResultfileDateString As String = Nothing
                        Dim ResultfileTimeString As String = Nothing
                        Dim TimeAndDateConvertable As Boolean = False

                        Try

                            ' Converts the file's strings from the current culture to en-US and
                            ' then to Date. Any failure leaves TimeAndDateConvertable False, and
                            ' the whole record is skipped.
                            ResultfileDateString = ConvertDateTimeToCulture(ProbeDataFromResultfile.Date_, System.Globalization.CultureInfo.CurrentCulture.Name, "en-US")
                            ResultfileTimeString = ConvertDateTimeToCulture(ProbeDataFromResultfile.Time_, System.Globalization.CultureInfo.CurrentCulture.Name, "en-US")

                            DateFromResultfile = CType(ConvertDateTimeToCulture(ResultfileDateString, "en-US", "en-US"), Date)
                            TimeFromResultfile = CType(ConvertDateTimeToCulture(ResultfileTimeString, "en-US", "en-US"), Date)
                            TimeAndDateConvertable = True
                        Catch ex As Exception
                            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then WriteLogFile(String.Format("{0}: Error update Calibration Data", Methodenname))
                        End Try
                        If (TimeAndDateConvertable = True) Then

                            'PCDMIS Probe mit selber ID finden
                            Dim ProbeIndex As Integer = IndexProbe(FolderAlleUserSettings, ProbeDataFromResultfile.ID, myProbes)
                            If Not ProbeIndex = -1 Then

                                Dim JustCultureName As String = System.Globalization.CultureInfo.CurrentCulture.Name
                                For ResultfileTipScanner As Integer = 0 To ProbeDataFromResultfile.Tips.Count - 1

                                    ' Tips are matched by name, ignoring case.
                                    Dim TipIndex As Integer = IndexTip(FolderAlleUserSettings, ProbeIndex, ProbeDataFromResultfile.Tips.Item(ResultfileTipScanner), myProbes)
                                    If Not TipIndex = -1 Then

                                        Dim TipDateConvertable As Boolean = False
                                        Try
                                            ' Stored values are kept as en-US strings and
                                            ' converted to the current culture before IsDate tests
                                            ' them.
                                            If IsDate(ConvertDateTimeToCulture(myProbes.Item(ProbeIndex).Tips.Item(TipIndex).CalDate, "en-US", JustCultureName)) = True And
                                               IsDate(ConvertDateTimeToCulture(myProbes.Item(ProbeIndex).Tips.Item(TipIndex).CalTime, "en-US", JustCultureName)) = True Then TipDateConvertable = True

                                        Catch ex As Exception
                                            TipDateConvertable = False
                                        End Try

                                        If TipDateConvertable = True Then

                                            Dim DateInventary As Date = CType(ConvertDateTimeToCulture(myProbes.Item(ProbeIndex).Tips.Item(TipIndex).CalDate, "en-US", JustCultureName), Date)
                                            Dim TimeInventary As Date = CType(ConvertDateTimeToCulture(myProbes.Item(ProbeIndex).Tips.Item(TipIndex).CalTime, "en-US", JustCultureName), Date)

                                            ' Compares each date plus its time's hour and minute;
                                            ' seconds are ignored. Stored 14:05 against a result
                                            ' of 14:05 on the same day is not newer, so nothing
                                            ' changes; 14:06 is newer and replaces it.
                                            If (DateInventary.AddHours(TimeInventary.Hour).AddMinutes(TimeInventary.Minute) < DateFromResultfile.AddHours(TimeFromResultfile.Hour).AddMinutes(TimeFromResultfile.Minute)) Then

                                                ' The updated tip is removed and added again, so it
                                                ' moves to the end of the probe's Tips list.
                                                Dim NewTip As TipParameters = myProbes.Item(ProbeIndex).Tips.Item(TipIndex)
                                                ' Written back in en-US form, the same form the
                                                ' reads above convert from.
                                                NewTip.CalDate = ConvertDateTimeToCulture(DateFromResultfile.ToString, JustCultureName, "en-US")
                                                NewTip.CalTime = ConvertDateTimeToCulture(TimeFromResultfile.ToString, JustCultureName, "en-US")
                                                NewTip.ID = myProbes.Item(ProbeIndex).Tips.Item(TipIndex).ID
                                                NewTip.NickName = myProbes.Item(ProbeIndex).Tips.Item(TipIndex).NickName

                                                myProbes.Item(ProbeIndex).Tips.Remove(myProbes.Item(ProbeIndex).Tips.Item(TipIndex))
                                                myProbes.Item(ProbeIndex).Tips.Add(NewTip)
                                            End If
                                        Else
                                            'HINZUFÜGEN DER NEUEN WERTE :Nicht moeglich da Daten nicht konvertierbar sind
                                            Dim NewTip As TipParameters = myProbes.Item(ProbeIndex).Tips.Item(TipIndex)
                                            ' When the stored values cannot be read, the
                                            ' result-file values replace them without any
                                            ' comparison.
                                            NewTip.CalDate = ConvertDateTimeToCulture(DateFromResultfile.ToString, JustCultureName, "en-US")
                                            NewTip.CalTime = ConvertDateTimeToCulture(TimeFromResultfile.ToString, JustCultureName, "en-US")
                                            NewTip.ID = myProbes.Item(ProbeIndex).Tips.Item(TipIndex).ID
                                            NewTip.NickName = myProbes.Item(ProbeIndex).Tips.Item(TipIndex).NickName

                                            myProbes.Item(ProbeIndex).Tips.Remove(myProbes.Item(ProbeIndex).Tips.Item(TipIndex))
                                            myProbes.Item(ProbeIndex).Tips.Add(NewTip)
                                        End If
                                    Else
                                        'HINZUFÜGEN DER NEUEN WERTE
                                        Dim NewTip As New TipParameters
                                        ' Only date, time and ID are set. Diameter, nickname and
                                        ' offsets keep whatever New TipParameters gives them,
                                        ' unlike the placeholders built in
                                        ' GetProbeCalibrationData.
                                        NewTip.CalDate = ConvertDateTimeToCulture(DateFromResultfile.ToString, JustCultureName, "en-US")
                                        NewTip.CalTime = ConvertDateTimeToCulture(TimeFromResultfile.ToString, JustCultureName, "en-US")
                                        NewTip.ID = ProbeDataFromResultfile.Tips.Item(ResultfileTipScanner)
                                        myProbes.Item(ProbeIndex).Tips.Add(NewTip)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

            End If
            NewCulture = _CultureInfo.SetCulture("", IstCultureName)
            Return myProbes
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode = True Then WriteLogFile(String.Format("{0}: Error update Calibration Data", Methodenname))
        End Try
        NewCulture = _CultureInfo.SetCulture("", IstCultureName)
        Return myProbes
    End Function

    ''' <summary>
    ''' Linear search with case-insensitive IDs that returns the first match. No match, or an
    ''' exception such as a Nothing list, gives -1.
    ''' </summary>
    Private Function IndexProbe(ByVal FolderAlleUserSettings As String, ByVal ProbeID As String, ByVal FromProbes As List(Of Probe)) As Integer

        Try
            For t = 0 To FromProbes.Count - 1

                If FromProbes(t).ID.ToString.ToUpper = ProbeID.ToUpper Then Return t
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' ProbeIndex must be a valid index into FromProbes. An out-of-range index throws, is logged,
    ''' and gives -1.
    ''' </summary>
    Private Function IndexTip(ByVal FolderAlleUserSettings As String, ByVal ProbeIndex As Integer, ByVal TipID As String, ByVal FromProbes As List(Of Probe)) As Integer

        Try
            For t = 0 To FromProbes.Item(ProbeIndex).Tips.Count - 1

                If FromProbes.Item(ProbeIndex).Tips.Item(t).ID.ToString.ToUpper = TipID.ToUpper Then Return t
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return -1
    End Function

#End Region

#Region "zusammengeführte Listen der installierten PCDMIS versionen erstellen"
    ''' <summary>
    ''' Liste der ältesten PCDMIS versioen ist vor der liste der neuesten. Diese beiden Listen werden aus der Registry in einer Gemeinsamen Liste zusammengefügt
    ''' </summary>
    Public Function GetListOfInstalledPCDMISVersions(ByVal FolderAlleUserSettings As String) As List(Of String)

        Try
            Dim ListOfInstalledPCDMISVersions As New List(Of String)

            Dim j1 As String
            ' Tries every key PCDLRN.Application.t.t1 for t 8 to 150 and t1 0 to 20, which is 3003
            ' registry reads. The loop order puts older versions first.
            For t = 8 To 150

                For t1 = 0 To 20 'Major Reversion

                    ' GetValue gives Nothing when the key is missing and "No reg key" when the key
                    ' has no default value. Both cases are skipped.
                    j1 = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application." & t & "." & t1 & "\CLSID", "", "No reg key")
                    If Not j1 = "No reg key" And Not IsNothing(j1) Then

                        ' Because + binds tighter than &, the year is 20 followed by t + 5.
                        ' Examples: t=9, t1=2 gives "2014 MR2"; t=13, t1=1 gives "2018 R1"; t=17,
                        ' t1=0 gives "2022.0".
                        Select Case t

                            Case 8, 9, 10, 11
                                If t1 = 0 Then

                                    ListOfInstalledPCDMISVersions.Add("20" & t + 5)

                                Else

                                    ListOfInstalledPCDMISVersions.Add("20" & t + 5 & " MR" & t1)
                                End If

                            Case 12, 13, 14, 15
                                If t1 = 0 Then

                                    ListOfInstalledPCDMISVersions.Add("20" & t + 5)

                                Else

                                    ListOfInstalledPCDMISVersions.Add("20" & t + 5 & " R" & t1)
                                End If

                            Case Else

                                ListOfInstalledPCDMISVersions.Add("20" & t + 5 & "." & t1)
                        End Select

                    End If

                Next

            Next

            Return ListOfInstalledPCDMISVersions

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        ' On any error, an empty list is returned instead of the partial one.
        Dim NewList As New List(Of String)
        Return NewList
    End Function

#End Region

End Class
