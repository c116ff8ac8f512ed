Imports System.IO
Imports System.Globalization

''' <summary>
''' Shared helpers of the engine and the licence dialogs: debug and log files, process checks,
''' file search, date conversion and the host's version, language folder and licence strings.
''' </summary>
Module MdlFunktionen

    ''' <summary>Writes Text with date and time into Debug.txt of Folder (the temp folder when
    ''' Folder is empty), appending or overwriting, and closes the file.</summary>
    Public Sub DebugdateiSchreibenUndSchliessen(ByVal Text As String, Optional ByVal Folder As String = "", Optional ByVal Anhaengen As Boolean = True)
        Try
            If String.IsNullOrEmpty(Folder) OrElse Not Directory.Exists(Folder) Then Folder = Path.GetTempPath()
            Using sw As New StreamWriter(Path.Combine(Folder, "Debug.txt"), Anhaengen)
                sw.WriteLine($"{Now:yyyy-MM-dd HH:mm:ss} {Reflection.Assembly.GetExecutingAssembly().GetName().Name}")
                sw.WriteLine(Text)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Appends one line with date and time to the library's log file in the temp folder.</summary>
    Public Sub WriteLogFile(ByVal Text As String)
        Try
            File.AppendAllText(Path.Combine(Path.GetTempPath(), Reflection.Assembly.GetExecutingAssembly().GetName().Name & ".log"),
                               $"{Now:yyyy-MM-dd HH:mm:ss} {Text}{Environment.NewLine}")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>True when a process named ProcessName runs.</summary>
    Public Function APPOpen(ByVal FolderAlleUserSettings As String, ByVal ProcessName As String) As Boolean
        Try
            Return ProzesGestartet(ProcessName)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>True when a process named ProcessName runs.</summary>
    Public Function ProzesGestartet(ByVal ProcessName As String) As Boolean
        Return ProcessGestartet(ProcessName, 1)
    End Function

    ''' <summary>True when at least Anzahl processes named ProcessName run (2 for the own name,
    ''' since the caller itself is one of them).</summary>
    Public Function ProcessGestartet(ByVal ProcessName As String, ByVal Anzahl As Integer) As Boolean
        Return Process.GetProcessesByName(ProcessName).Length >= Anzahl
    End Function

    ''' <summary>Tells the user, without waiting, that a tool cannot start while ApplicationName runs.</summary>
    Public Sub InfoApplicationCouldNotBeStarted(ByVal ApplicationName As String)
        WriteLogFile($"Application could not be started: {ApplicationName} is running")
        Dim frm As New FrmWarning($"The application could not be started because {ApplicationName} is already running.")
        frm.Show()
    End Sub

    ''' <summary>Files matching Muster in SuchVerzeichnis (and its subfolders when Unterordner),
    ''' leaving out folders below Ausnahme. An empty or missing folder gives an empty list.</summary>
    Public Function DirDurchsuchen(ByVal FolderAlleUserSettings As String, ByVal Ausnahme As String, ByVal Muster As String,
                                   ByVal SuchVerzeichnis As String, Optional ByVal Unterordner As Boolean = True,
                                   Optional ByVal FehlerProtokollieren As Boolean = True) As List(Of String)
        Dim Dateien As New List(Of String)
        If String.IsNullOrEmpty(SuchVerzeichnis) OrElse Not Directory.Exists(SuchVerzeichnis) Then Return Dateien
        If Not String.IsNullOrEmpty(Ausnahme) AndAlso Path.GetFullPath(SuchVerzeichnis).StartsWith(Path.GetFullPath(Ausnahme), StringComparison.OrdinalIgnoreCase) Then Return Dateien
        Try
            Dateien.AddRange(Directory.GetFiles(SuchVerzeichnis, Muster))
            If Unterordner Then
                For Each Ordner As String In Directory.GetDirectories(SuchVerzeichnis)
                    Dateien.AddRange(DirDurchsuchen(FolderAlleUserSettings, Ausnahme, Muster, Ordner, True, FehlerProtokollieren))
                Next
            End If
        Catch ex As Exception
            If FehlerProtokollieren Then DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        Return Dateien
    End Function

    ''' <summary>Reads Value as a date/time of culture VonKultur and gives it back written in
    ''' culture NachKultur; throws when Value is no date.</summary>
    Public Function ConvertDateTimeToCulture(ByVal Value As String, ByVal VonKultur As String, ByVal NachKultur As String) As String
        Return Date.Parse(Value, New CultureInfo(VonKultur)).ToString(New CultureInfo(NachKultur))
    End Function

    ''' <summary>The running host's Application, or Nothing when no host process runs.</summary>
    Private Function RunningHost(ByVal FolderAlleUserSettings As String) As Object
        If Not APPOpen(FolderAlleUserSettings, "PCDLRN") Then Return Nothing
        Return GetObject(, "PCDLRN.Application")
    End Function

    ''' <summary>The running host's version: "Major" or "Minor" gives that number, otherwise its
    ''' version name. Nothing when no host runs.</summary>
    Public Function PCDVersion(ByVal FolderAlleUserSettings As String, Optional ByVal MajorOrMinor As String = Nothing) As String
        Dim App As Object = RunningHost(FolderAlleUserSettings)
        If App Is Nothing Then Return Nothing
        Select Case MajorOrMinor
            Case "Major" : Return CStr(App.MajorVersion)
            Case "Minor" : Return CStr(App.MinorVersion)
            Case Else : Return App.VersionString
        End Select
    End Function

    ''' <summary>The host's program folder (ending with a path separator), where its language file
    ''' lies: the folder of the server registered for the running version's ProgId (for the plain
    ''' ProgId when no host runs). Nothing when it is not registered.</summary>
    Public Function PCDLRNLanguageInfoFilePath(ByVal FolderAlleUserSettings As String) As String
        Dim ProgId As String = "PCDLRN.Application"
        Dim App As Object = RunningHost(FolderAlleUserSettings)
        If App IsNot Nothing Then ProgId &= $".{App.MajorVersion}.{App.MinorVersion}"
        Dim Clsid As Object = My.Computer.Registry.GetValue($"HKEY_CLASSES_ROOT\{ProgId}\CLSID", "", Nothing)
        If Clsid Is Nothing Then Return Nothing
        Dim Server As String = My.Computer.Registry.GetValue($"HKEY_CLASSES_ROOT\CLSID\{Clsid}\LocalServer32", "", Nothing)
        If String.IsNullOrEmpty(Server) Then Return Nothing
        ' The entry may be quoted and carry arguments, e.g. "C:\Prog\PCDLRN.exe" /Automation.
        Server = If(Server.StartsWith(""""), Server.Split(""""c)(1), Server.Split(" "c)(0))
        Return Path.GetDirectoryName(Server) & Path.DirectorySeparatorChar
    End Function

    ''' <summary>True when the CLSID of the running host's versioned ProgId is the one the plain
    ''' ProgId "PCDLRN.Application" points to in the registry.</summary>
    Public Function MatchTheRunningPcdmisVersionToTheCLSIDKey(ByVal FolderAlleUserSettings As String) As Boolean
        Dim App As Object = RunningHost(FolderAlleUserSettings)
        If App Is Nothing Then Return False
        Dim Aktiv As Object = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\PCDLRN.Application\CLSID", "", Nothing)
        Dim Laufend As Object = My.Computer.Registry.GetValue($"HKEY_CLASSES_ROOT\PCDLRN.Application.{App.MajorVersion}.{App.MinorVersion}\CLSID", "", Nothing)
        Return Aktiv IsNot Nothing AndAlso String.Equals(Aktiv, Laufend)
    End Function

    ''' <summary>The licence (dongle) ID the running host reports; shows MSGBOXInfoString when
    ''' there is none and a text is given.</summary>
    Public Function DongleID(ByVal FolderAlleUserSettings As String, Optional ByVal MSGBOXInfoString As String = Nothing) As String
        Dim ID As String = Nothing
        Try
            Dim App As Object = RunningHost(FolderAlleUserSettings)
            If App IsNot Nothing Then ID = App.LicenseID
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try
        If String.IsNullOrEmpty(ID) AndAlso Not String.IsNullOrEmpty(MSGBOXInfoString) Then
            MessageBox.Show(MSGBOXInfoString, "DongleID", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return ID
    End Function

    ''' <summary>The licence-manager string ("LMS | ...") of the running host, Nothing without one.</summary>
    Public Function GetLMSString() As String
        Try
            Dim App As Object = RunningHost("")
            If App IsNot Nothing Then Return App.LMSString
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        Return Nothing
    End Function

End Module
