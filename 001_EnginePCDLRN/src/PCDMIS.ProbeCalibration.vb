' Collects tip calibration dates from the *.Results files that sit beside *.PRB probe files and
' merges them into the shared probe list. A timer handler attaches to the PCDLRN.Application COM
' object and calls GetProbeCalibrationData, which parses each results file into CalProbeData
' entries. It then passes that list to UpdateCalibrationData, which writes newer dates into
' ProbeDataFromProbes. Both lists live in class fields, and the two public getters only return
' what the last tick stored. IsInRun is set while a file is parsed, and a call that finds it set
' returns the stored list instead of scanning.
Imports System.Threading
Imports Microsoft.Win32
Imports System.IO
Imports System.Globalization

Partial Public Class PCDMIS
#Region "Properties"

#End Region

#Region "Methods"

#Region "Probes"
    ''' <summary>
    ''' Get from Result File (*.PRB) Information about Probes
    ''' </summary>
    ''' <param name="FolderAlleUserSettings"></param>
    ''' <returns>List of Probes with Calibration Dates</returns>
    ''' <remarks></remarks>
    Private Function GetProbeCalibrationData(ByVal FolderAlleUserSettings As String) As List(Of CalProbeData)
        ' The name of the running method is taken from stack frame 0 and is used only in the debug
        ' log message.
        Dim StackTrace As New StackTrace()
        Dim StackFrame As StackFrame = StackTrace.GetFrame(0)
        Dim MethodBase As System.Reflection.MethodBase = StackFrame.GetMethod()
        Dim FunktionName As String = MethodBase.Name

        Try
            Try
                ' Attaches to an already running PCDLRN.Application first and creates a new
                ' instance only if that fails. If both fail, PCD.App stays Nothing and the scan
                ' below is skipped.
                If IsNothing(PCD.App) Then
                    Try
                        PCD.App = GetObject(, "PCDLRN.Application")
                    Catch ex As Exception
                        Try
                            PCD.App = CreateObject("PCDLRN.Application")
                        Catch exs As Exception
                            PCD.App = Nothing
                        End Try
                    End Try
                End If

                Dim myResults As New List(Of CalProbeData)
                Dim myProbeData As New CalProbeData

                ' With no application, or with IsInRun already set, nothing is scanned. Control
                ' falls through to the end, which returns the list stored by the previous run.
                If IsNothing(PCD.App) = False And IsInRun = False Then
                    Dim LoadProbeUserSearchDirectory As String = String.Empty
                    Dim readINI As New PCDSettings
                    ' The search directory comes from the stored user settings first; the
                    ' application's registry value is read only when GetPcdmisSetting returns
                    ' False.
                    If readINI.GetPcdmisSetting(FolderAlleUserSettings, "CURRENT_USER", "Option", "LoadProbeUserSearchDirectory", LoadProbeUserSearchDirectory) = False Then
                        LoadProbeUserSearchDirectory = PCD.App.GetRegistryString("Option", "LoadProbeUserSearchDirectory")
                    End If

                    Dim RessourceDateien As List(Of String)
                    RessourceDateien = DirDurchsuchen(FolderAlleUserSettings, "c:\windows\", "*.Results", LoadProbeUserSearchDirectory, True)
                    For i As Integer = 0 To RessourceDateien.Count - 1
                        ' The .PRB path is the full results path cut at its first ".Results" with
                        ' ".PRB" appended, so ABC.Results gives ABC.PRB. Results files without a
                        ' matching probe file are skipped.
                        Dim PRBFile As String = Split(Path.GetFullPath(RessourceDateien(i)), ".Results")(0) & ".PRB"
                        If File.Exists(PRBFile) Then
                            Dim MeasureArray As New List(Of String)
                            Dim newConn As New TCPIPConnection
                            Dim newConnCheck As New TCPIPConnection
                            ' Polls every 500 ms until WaitUntilFileNotInUse returns True for the
                            ' results file, so the lines are read only after it reports the file
                            ' as free. The wait has no time limit and blocks the caller.
                            Do Until newConnCheck.WaitUntilFileNotInUse(RessourceDateien(i))
                                Thread.Sleep(500)
                            Loop
                            ' Marks the scan as running so that overlapping calls return the
                            ' stored list; every exit path below resets the flag.
                            IsInRun = True
                            MeasureArray.AddRange(File.ReadAllLines(RessourceDateien(i)))
                            ' Searches backwards from the last line for the header of the latest
                            ' calibration. That is a line containing "=" plus the file name, both
                            ' upper-cased, that splits into exactly four parts on "=". And binds
                            ' tighter than OrElse, so an empty file gives ii = -1 at once and the
                            ' loop ends without reading a line.
                            Dim ii As Integer = MeasureArray.Count - 1
                            Do Until ii = -1 OrElse MeasureArray(ii).ToUpper.Contains("=" & Path.GetFileNameWithoutExtension(RessourceDateien(i)).ToUpper) = True And Split(MeasureArray(ii), "=").Length = 4
                                ii = ii - 1
                                If ii = -1 Then
                                    Exit Do
                                End If
                            Loop
                            ' ii stays -1 when no header matches, and the file then contributes
                            ' nothing.
                            If ii <> -1 Then
                                myProbeData = New CalProbeData
                                myProbeData.ID = Path.GetFileNameWithoutExtension(RessourceDateien(i).ToUpper)
                                Dim Split_ As String() = MeasureArray(ii).Split("="c)
                                If Split_.Length = 4 Then
                                    '******************************************
                                    '                Date
                                    '******************************************
                                    If Split(Split_(2), "   ").Length > 1 Then myProbeData.Date_ = Split(Split_(2), "   ")(0).Trim
                                    If Split_(3) <> String.Empty Then myProbeData.Time_ = Split_(3).Trim
                                    ' Tips are collected only when both a date and a time were
                                    ' found.
                                    If IsNothing(myProbeData.Time_) = False And IsNothing(myProbeData.Date_) = False Then
                                        myProbeData.Tips = New List(Of String)

                                        ' Scans from the header to the end. Each call returns the
                                        ' next row at or after iii that has X, Y and Z with
                                        ' numeric values between them, or -1; on -1 the loop moves
                                        ' on one row and asks again.
                                        For iii As Integer = ii To MeasureArray.Count - 1
                                            Dim CalRowIndex As Integer = GetCalibrationDataRow(FolderAlleUserSettings, MeasureArray, iii)
                                            If CalRowIndex = -1 Then
                                                Continue For
                                            End If

                                            If iii > MeasureArray.Count Then Continue For

                                            If MeasureArray(CalRowIndex) <> String.Empty Then
                                                If myProbeData.Tips.Count <> 0 Then
                                                    ' The tip name is the first 15 characters of the
                                                    ' row, right-trimmed. A name equal to the last one
                                                    ' added is skipped, so a run of rows for one tip
                                                    ' gives one entry, but a name that comes back after
                                                    ' another tip is added again.
                                                    If myProbeData.Tips(myProbeData.Tips.Count - 1) <> Left(MeasureArray(CalRowIndex), 15).TrimEnd Then
                                                        myProbeData.Tips.Add(Left(MeasureArray(CalRowIndex), 15).TrimEnd)
                                                    End If
                                                Else
                                                    myProbeData.Tips.Add(Left(MeasureArray(CalRowIndex), 15).TrimEnd)
                                                End If
                                            End If
                                            ' The scan resumes after the row just handled: the
                                            ' index returned is the X/Y/Z row it matched, and Next
                                            ' adds one.
                                            iii = CalRowIndex
                                        Next

                                        ' The probe goes into the result list either way. A probe
                                        ' ID not yet in ProbeDataFromProbes is also added there,
                                        ' with one tip per collected name, the file's date and
                                        ' time, diameter "0", zero offsets and an empty nickname.
                                        ' Known probes are updated later by UpdateCalibrationData.
                                        myResults.Add(myProbeData)
                                        Dim the_ProbeIndex As Integer = IndexProbe(FolderAlleUserSettings, myProbeData.ID, ProbeDataFromProbes)
                                        If the_ProbeIndex = -1 Then
                                            Dim Probe As New Probe
                                            Dim Tip As New TipParameters
                                            Probe.Tips = New List(Of TipParameters)
                                            Probe.ID = myProbeData.ID.ToUpper
                                            For a As Integer = 0 To myProbeData.Tips.Count - 1
                                                Tip = New TipParameters
                                                Tip.CalDate = myProbeData.Date_
                                                Tip.CalTime = myProbeData.Time_
                                                Tip.Diameter = "0"
                                                Tip.ID = myProbeData.Tips(a)
                                                Tip.NickName = String.Empty
                                                Tip.Offsets = New Offset
                                                With Tip.Offsets
                                                    .X = 0
                                                    .Y = 0
                                                    .Z = 0
                                                End With
                                                Probe.Tips.Add(Tip)
                                            Next
                                            ProbeDataFromProbes.Add(Probe)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    IsInRun = False
                    Return myResults
                End If
            Catch ex As Exception
                ' Any failure while scanning ends the run and returns the list from the previous
                ' run, so whatever this run collected is dropped.
                IsInRun = False
                Return ProbesCalDataFromResultFile
            End Try
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error detecting Probe Calibration Data", FunktionName))
        End Try
        ' Reached when no application is attached or IsInRun was set on entry; IsInRun is cleared
        ' here as well.
        IsInRun = False
        Return ProbesCalDataFromResultFile
    End Function

    ''' <summary>
    ''' Gibt die Zeile in der die Kalibrierdaten gewechselt werden
    ''' Teilstring = X= ,Y= ,Z= ,Diameter?
    ''' </summary>
    ''' <param name="FolderAlleUserSettings"></param>
    ''' <param name="Eintraege">READ_MEASUREMENT_FILEARRAY(0)</param>
    ''' <param name="StartRow">ii(aktuelle Zeile)</param>
    ''' <returns>Integer -1 wenn keine Zeile über Abfrage gefunden wird</returns>
    ''' <remarks></remarks>
    Private Function GetCalibrationDataRow(ByVal FolderAlleUserSettings As String, ByVal Eintraege As List(Of String), ByRef StartRow As Integer) As Integer
        Dim StackTrace As New StackTrace()
        Dim StackFrame As StackFrame = StackTrace.GetFrame(0)
        Dim MethodBase As System.Reflection.MethodBase = StackFrame.GetMethod()
        Dim FunktionName As String = MethodBase.Name
        Try
            ' The Do loop ends either on a matching row or at the end of the list, and both
            ' outcomes return. The For body therefore runs once, and StartRow is only read, never
            ' changed.
            For ai = StartRow To Eintraege.Count - 1
                Dim readX As Boolean = False
                Dim readY As Boolean = False
                Dim readZ As Boolean = False
                Dim readXVal As Boolean = False
                Dim readYval As Boolean = False
                Dim readZval As Boolean = False
                ' Each pass tests one row and advances ai. A row matches when it contains X, Y and
                ' Z (case-sensitive) and the text between the first X and Y, between Y and Z, and
                ' between Z and the next D is numeric. For example, X1.5Y2.0Z-3.0D4 gives 1.5, 2.0
                ' and -3.0 and matches, while X1.5Y2.0 has no Z and does not.
                Do Until (readX And readY And readZ And readXVal And readYval And readZval) = True Or ai >= Eintraege.Count
                    Try
                        readX = Eintraege(ai).Contains("X")
                    Catch exq As Exception

                    End Try

                    Try
                        readY = Eintraege(ai).Contains("Y")
                    Catch exq As Exception

                    End Try
                    Try
                        readZ = Eintraege(ai).Contains("Z")
                    Catch exq As Exception

                    End Try
                    ' When a row lacks the letter, Split yields one element and index 1 throws.
                    ' The empty Catch then keeps the flag's value from the previous row.
                    Try
                        readXVal = IsNumeric(Split(Split(Eintraege(ai), "X")(1), "Y")(0))
                    Catch exq As Exception
                    End Try
                    Try
                        readYval = IsNumeric(Split(Split(Eintraege(ai), "Y")(1), "Z")(0))
                    Catch exq As Exception
                    End Try
                    Try
                        readZval = IsNumeric(Split(Split(Eintraege(ai), "Z")(1), "D")(0))
                    Catch exq As Exception
                    End Try
                    ai = ai + 1

                Loop

                ' The Select tests the negated result, so True means the list ended without a
                ' match.
                Select Case (readX And readY And readZ And readXVal And readYval And readZval) = False
                    Case True
                        Return -1
                    Case False
                        ' ai has been advanced past the matching row, so the match is ai - 1. The
                        ' result is -1 when the end is reached without a match.
                        Return ai - 1
                End Select
            Next
            Return -1
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error detecting Calibration Data Row", FunktionName))
        End Try
        Return -1
    End Function

    Private Sub ProbeDataFromResultFile_Tick(sender As Object, e As EventArgs) Handles ProbeDataFromResultFile.Elapsed
        Try
            ' The timer is stopped while the work runs so that ticks cannot overlap. It is
            ' restarted after the Try, so a failure does not stop later ticks.
            ProbeDataFromResultFile.Stop()
            If ProzesGestartet("PCDLRN") = True Then
                If IsNothing(PCD.App) Then
                    Try
                        PCD.App = GetObject(, "PCDLRN.Application")
                    Catch ex As Exception
                        Try
                            PCD.App = CreateObject("PCDLRN.Application")
                        Catch exs As Exception
                            PCD.App = Nothing
                        End Try
                    End Try
                End If
                ' Parsing must come first, because UpdateCalibrationData merges the freshly stored
                ' file data into ProbeDataFromProbes. That list is both passed ByRef and
                ' reassigned from the result.
                ProbesCalDataFromResultFile = GetProbeCalibrationData(FolderAlleUserSettings:=sFolderAlleUserSettings)
                ProbeDataFromProbes = UpdateCalibrationData(sFolderAlleUserSettings, DataProbesFromFile:=ProbesCalDataFromResultFile, myProbes:=ProbeDataFromProbes)
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, sFolderAlleUserSettings)
        End Try
        ProbeDataFromResultFile.Start()
    End Sub

    ''' <summary>
    ''' Returns the list last stored by the timer tick without rescanning; the folder argument is
    ''' used only for the debug file.
    ''' </summary>
    Public Function GetProbesCalDataFromResultFile(ByVal FolderAlleUserSettings As String) As List(Of CalProbeData)
        Try
            Return ProbesCalDataFromResultFile
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings)
        End Try
        Return ProbesCalDataFromResultFile
    End Function

    ''' <summary>
    ''' Returns ProbeDataFromProbes as last merged by the timer tick; this call performs no merge of
    ''' its own.
    ''' </summary>
    Public Function UpdateProbesCalDataWithDataFromResultFile(ByVal FolderAlleUserSettings As String) As List(Of Probe)
        Try
            Return ProbeDataFromProbes
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings)
        End Try
        Return ProbeDataFromProbes
    End Function

    ''' <summary>
    ''' Merges parsed file data into myProbes in place and returns the same list. Only probes
    ''' already present are touched; unknown probe IDs are ignored here, since
    ''' GetProbeCalibrationData adds them. Dates and times are stored as en-US text.
    ''' </summary>
    Private Function UpdateCalibrationData(ByVal FolderAlleUserSettings As String, ByVal DataProbesFromFile As List(Of CalProbeData), ByRef myProbes As List(Of Probe)) As List(Of Probe)
        Dim StackTrace As New StackTrace()
        Dim StackFrame As StackFrame = StackTrace.GetFrame(0)
        Dim MethodBase As System.Reflection.MethodBase = StackFrame.GetMethod()
        Dim FunktionName As String = MethodBase.Name
        Try
            ' When either list is Nothing, no work is done and myProbes is returned as given.
            If IsNothing(DataProbesFromFile) = False And IsNothing(myProbes) = False Then
                For i As Integer = 0 To DataProbesFromFile.Count - 1
                    Dim ProbeData As New CalProbeData
                    ProbeData = DataProbesFromFile(i)

                    If IsNothing(ProbeData) = True Then
                        Continue For
                    End If

                    Dim DateStr As String = Nothing
                    Dim TimeStr As String = Nothing
                    Dim ConversionOK As Boolean = False
                    Dim DateOk As Date
                    Dim TimeOk As Date
                    Try
                        ' The file's date and time are read in the current culture, rewritten as
                        ' en-US text and then parsed again as dates. If any step throws, this
                        ' probe is skipped and its tips keep their stored dates.
                        DateStr = ConvertDateTimeToCulture(ProbeData.Date_, CultureInfo.CurrentCulture.Name, "en-US")
                        TimeStr = ConvertDateTimeToCulture(ProbeData.Time_, CultureInfo.CurrentCulture.Name, "en-US")

                        DateOk = ConvertDateTimeToCulture(DateStr, "en-US", "en-US")
                        TimeOk = ConvertDateTimeToCulture(TimeStr, "en-US", "en-US")
                        ConversionOK = True
                    Catch exs As Exception
                        If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error update Calibration Data", FunktionName))
                    End Try

                    If ConversionOK = True Then
                        Dim ProbeIndex As Integer = IndexProbe(FolderAlleUserSettings, ProbeData.ID, myProbes)

                        If ProbeIndex <> -1 Then
                            Dim CultureName As String = Globalization.CultureInfo.CurrentCulture.Name

                            ' IndexTip looks each tip up anew by ID, so moving a replaced tip to
                            ' the end of the list does not disturb later lookups.
                            For iii = 0 To ProbeData.Tips.Count - 1
                                Dim TipIndex As Integer = IndexTip(FolderAlleUserSettings, ProbeIndex, ProbeData.Tips(iii), myProbes)

                                If TipIndex <> -1 Then
                                    ' The flag starts True and turns False only when converting
                                    ' the stored values throws. Stored values that convert but
                                    ' fail IsDate still take the comparison path.
                                    Dim StoredDateConvertible As Boolean = True
                                    Try
                                        If IsDate(ConvertDateTimeToCulture(myProbes(ProbeIndex).Tips(TipIndex).CalDate, "en-US", CultureName)) And IsDate(ConvertDateTimeToCulture(myProbes(ProbeIndex).Tips(TipIndex).CalTime, "en-US", CultureName)) Then
                                            StoredDateConvertible = True
                                        End If
                                    Catch exs As Exception
                                        StoredDateConvertible = False
                                    End Try

                                    If StoredDateConvertible = True Then
                                        'Datum des Probes aus der globalen Liste, oder aus ProbeDataFile
                                        Dim TipDateFromGlobalProbeList As Date = ConvertDateTimeToCulture(myProbes(ProbeIndex).Tips(TipIndex).CalDate, "en-US", CultureName)
                                        'Zeit des Probes aus der globalen Liste, oder aus ProbeDataFile
                                        Dim TipTimeFromGlobalProbeList As Date = ConvertDateTimeToCulture(myProbes(ProbeIndex).Tips(TipIndex).CalTime, "en-US", CultureName)

                                        ' Compares date plus hour and minute on both sides, so
                                        ' seconds are ignored. On the same day, a stored 10:30
                                        ' against a file time of 10:45 is replaced, while 10:30:10
                                        ' against 10:30:50 counts as equal and the stored tip is
                                        ' kept. A newer stored time is never overwritten.
                                        If TipDateFromGlobalProbeList.AddHours(TipTimeFromGlobalProbeList.Hour).AddMinutes(TipTimeFromGlobalProbeList.Minute) < DateOk.AddHours(TimeOk.Hour).AddMinutes(TimeOk.Minute) Then
                                            Dim NewTipForSetting As TipParameters = myProbes(ProbeIndex).Tips(TipIndex)
                                            NewTipForSetting.CalDate = ConvertDateTimeToCulture(DateOk.ToString, CultureName, "en-US")
                                            NewTipForSetting.CalTime = ConvertDateTimeToCulture(TimeOk.ToString, CultureName, "en-US")
                                            NewTipForSetting.ID = myProbes(ProbeIndex).Tips(TipIndex).ID
                                            NewTipForSetting.NickName = myProbes(ProbeIndex).Tips(TipIndex).NickName
                                            ' The replacement tip is appended, so the tip order
                                            ' changes. It is a copy of the stored tip with the
                                            ' file's date and time.
                                            myProbes(ProbeIndex).Tips.Remove(myProbes(ProbeIndex).Tips(TipIndex))
                                            myProbes(ProbeIndex).Tips.Add(NewTipForSetting)
                                        End If
                                    Else
                                        ' Stored values that could not be converted are
                                        ' overwritten with the file's date and time without any
                                        ' comparison.
                                        Dim NewTipForSetting As TipParameters = myProbes(ProbeIndex).Tips(TipIndex)
                                        NewTipForSetting.CalDate = ConvertDateTimeToCulture(DateOk.ToString, CultureName, "en-US")
                                        NewTipForSetting.CalTime = ConvertDateTimeToCulture(TimeOk.ToString, CultureName, "en-US")
                                        NewTipForSetting.ID = myProbes(ProbeIndex).Tips(TipIndex).ID
                                        NewTipForSetting.NickName = myProbes(ProbeIndex).Tips(TipIndex).NickName
                                        myProbes(ProbeIndex).Tips.Remove(myProbes(ProbeIndex).Tips(TipIndex))
                                        myProbes(ProbeIndex).Tips.Add(NewTipForSetting)
                                    End If
                                Else
                                    ' A tip found in the file but not on the probe is appended
                                    ' with ID, date and time only. Unlike tips created in
                                    ' GetProbeCalibrationData, its diameter, nickname and offsets
                                    ' are not assigned here.
                                    Dim NewTipForSetting As New TipParameters
                                    NewTipForSetting.CalDate = ConvertDateTimeToCulture(DateOk.ToString, CultureName, "en-US")
                                    NewTipForSetting.CalTime = ConvertDateTimeToCulture(TimeOk.ToString, CultureName, "en-US")
                                    NewTipForSetting.ID = ProbeData.Tips(iii)
                                    myProbes(ProbeIndex).Tips.Add(NewTipForSetting)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            Return myProbes
        Catch ex As Exception
            ' On failure, myProbes is returned with whatever changes were made before the
            ' exception.
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error update Calibration Data", FunktionName))
        End Try

        Return myProbes
    End Function

    ''' <summary>
    ''' Finds the first probe whose ID matches ProbeID, ignoring case by upper-casing both. Returns
    ''' -1 when none matches or when the lookup throws, for example on a Nothing list, after writing
    ''' the stack trace to the debug file.
    ''' </summary>
    Private Function IndexProbe(ByVal FolderAlleUserSettings As String, ByVal ProbeID As String, ByVal FromProbes As List(Of Probe)) As Integer
        Try
            For i = 0 To FromProbes.Count - 1
                If FromProbes(i).ID.ToUpper = ProbeID.ToUpper Then
                    Return i
                End If
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings)
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Runs the same case-insensitive search over the tips of the probe at ProbeIndex, which must
    ''' be a valid index. An invalid index throws inside the Try and yields -1.
    ''' </summary>
    Private Function IndexTip(ByVal FolderAlleUserSettings As String, ByVal ProbeIndex As Integer, ByVal TipID As String, ByVal FromProbes As List(Of Probe)) As Integer
        Try
            For i = 0 To FromProbes(ProbeIndex).Tips.Count - 1
                If FromProbes(ProbeIndex).Tips(i).ID.ToUpper = TipID.ToUpper Then
                    Return i
                End If
            Next
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings)
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Probes HKEY_CLASSES_ROOT for PCDLRN.Application.&lt;major&gt;.&lt;minor&gt; keys that have a
    ''' CLSID, with majors 8 to 150 and minors 0 to 20, which is 3003 lookups in all. Returns one
    ''' label per key found, in ascending order; an exception returns an empty list.
    ''' </summary>
    Public Function GetListOfInstalledPCDMISVersions(ByVal FolderAlleUserSettings As String) As List(Of String)
        Try
            Dim MyProgramVersion As String
            Dim MyListOfVersions As New List(Of String)
            For i As Integer = 8 To 150
                For ii As Integer = 0 To 20
                    ' GetValue returns Nothing when the key is absent, and the "No reg key"
                    ' default when the key exists without a default value, so both cases are
                    ' excluded.
                    MyProgramVersion = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT" & "\" & "PCDLRN.Application." & i & "." & ii & "\CLSID", "", "No reg key")
                    If MyProgramVersion <> "No reg key" And IsNothing(MyProgramVersion) = False Then
                        ' The label is "20" followed by major + 5. Majors 8 to 11 add " MR" and
                        ' the minor unless it is 0, so 8.2 gives "2013 MR2". Majors 12 to 15 use "
                        ' R", so 12.1 gives "2017 R1". Later majors always append "." and the
                        ' minor, so 16.0 gives "2021.0".
                        If i = 8 Or i = 9 Or i = 10 Or i = 11 Then
                            If ii = 0 Then
                                MyListOfVersions.Add((20) & (i + 5))
                            Else
                                MyListOfVersions.Add((20) & (i + 5) & (" MR") & (ii))
                            End If
                        Else
                            If i = 12 Or i = 13 Or i = 14 Or i = 15 Then
                                If ii = 0 Then
                                    MyListOfVersions.Add((20) & (i + 5))
                                Else
                                    MyListOfVersions.Add((20) & (i + 5) & (" R") & (ii))
                                End If
                            Else
                                MyListOfVersions.Add((20) & (i + 5) & (".") & (ii))
                            End If
                        End If
                    End If
                Next
            Next

            Return MyListOfVersions
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings)
        End Try
        Return New List(Of String)
    End Function

#End Region

#End Region

End Class
