''' <summary>
''' Builds the header of a license log as a list of "//Label : value" lines, with the layout chosen
''' by the code key in the shared language settings. Key 100 gives a request log and key 200 an
''' upgrade log. Each log records the application name and file version, DLL info, the PC-DMIS EID
''' and versions, and hardware identifiers from mdlProductKey and GetPCInformations. For key 200 the
''' classes root of the registry is probed for product keys of earlier major versions, newest first.
''' The first key found gives an upgrade log; if none is found, a request-style log with the new
''' key's registry state is returned.
''' </summary>
Module MdlLicenseLog
    ''' <summary>
    ''' This field is set once, when the module is first used. If mdlVariablen later replaces its
    ''' settings object, msgLang keeps pointing at the original one.
    ''' </summary>
    Dim msgLang As License.MSGBoxComments_ApplicationInformations = mdlVariablen.MSGBoxComments_ApplicationInformations_LanguageStrings

    Function LicenseLogInformations(licID As String, pcdEID As String, options As List(Of String), fileOptions As List(Of String), pcdVersions As List(Of String)) As List(Of String)
        Try
            Dim codeKey As Integer = msgLang.CodeKeyForReadLicenseOrLicenseRequest
            Dim appName As String = System.Reflection.Assembly.GetEntryAssembly.GetName().Name
            Dim AppVersion As String = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion
            Dim MBSerial As String = mdlProductKey.GetMBoardSerial()
            ' GetPCInformations returns "machine|C serial|D serial", or Nothing if it fails.
            ' Either way the value is written unchanged into the "PC Informations" line.
            Dim HDSerial As String = GetPCInformations()
            Dim HardDriveSerialNumber As String = mdlProductKey.GetVolumeSerial("C")
            Dim MacAddress As String = mdlProductKey.GetMACAddress(True)
            ' A Nothing list is replaced by an empty one, so the Count checks and String.Join
            ' calls below can always run.
            If options Is Nothing Then options = New List(Of String) From {}
            If fileOptions Is Nothing Then fileOptions = New List(Of String) From {}
            If pcdVersions Is Nothing Then pcdVersions = New List(Of String) From {}
            Select Case codeKey
                Case 100 'LICENSE REQUEST
                    Dim LinesLog As New List(Of String) From {
                        "//Log type        : Request",
                        "//Application     : " & appName,
                        "//App Version     : " & AppVersion,
                        "//DLL             : " & mdlVariablen.DLLInfo,
                        "//PC-DMIS EID     : " & pcdEID,
                        "//PC-DMIS Versions: " & String.Join("|", pcdVersions),
                        "//MainBoard Serial: " & MBSerial,
                        "//PC Informations : " & HDSerial,
                        "//Volume0 Serial  : " & HardDriveSerialNumber,
                        "//MAC Address     : " & MacAddress
                    }
                    ' Index 6 puts the options line right after "PC-DMIS Versions" (index 5) and
                    ' before "MainBoard Serial". The line is added only when there is at least one
                    ' option.
                    If options.Count > 0 Then LinesLog.Insert(6, "//Product Options : " & String.Join("|", options))
                    Return LinesLog

                Case 200 'UPGRADE
                    ' The registry subkey name is the CryptCaesar form of licID. OpenSubKey
                    ' returns Nothing when the subkey is absent, so regKeyExist is False in that
                    ' case.
                    Dim prodKey As String = mdlProductKey.CryptCaesar(licID)
                    Dim regKeyExist As Boolean = My.Computer.Registry.ClassesRoot.OpenSubKey(prodKey) IsNot Nothing
                    If msgLang.ApplicationMajorVersion > 1 Then
                        ' The loop runs from newest to oldest. For example,
                        ' ApplicationMajorVersion 3 checks version 2 and then version 1, and
                        ' returns at the first one whose key exists. Only the newest earlier
                        ' installation is ever reported.
                        For i As Integer = msgLang.ApplicationMajorVersion - 1 To 1 Step -1
                            Dim pdKey As String = mdlProductKey.ProductKey(i.ToString)
                            Dim pKey As String = mdlProductKey.CryptCaesar(pdKey)
                            Dim preRegKeyExist As Boolean = My.Computer.Registry.ClassesRoot.OpenSubKey(pKey) IsNot Nothing
                            If preRegKeyExist Then
                                Dim linesLUPg As New List(Of String) From {
                                    "//Log type            : Upgrade",
                                    "//Application         : " & appName,
                                    "//New App Version     : " & AppVersion,
                                    "//DLL                 : " & mdlVariablen.DLLInfo,
                                    "//Old App MajorVersion: " & i.ToString,
                                    "//PC-DMIS EID         : " & pcdEID,
                                    "//PC-DMIS Versions    : " & String.Join("|", pcdVersions),
                                    "//MainBoard Serial    : " & MBSerial,
                                    "//PC Informations     : " & HDSerial,
                                    "//Volume0 Serial      : " & HardDriveSerialNumber,
                                    "//MAC Address         : " & MacAddress,
                                    "//Old ProductKey      : " & pdKey,
                                    "//Old RegKey          : " & pKey,
                                    "//Old RegKey Exists   : " & preRegKeyExist.ToString,
                                    "//New ProductKey      : " & licID,
                                    "//New RegKey          : " & prodKey,
                                    "//New RegKey Exists   : " & regKeyExist.ToString
                                }
                                ' In the upgrade layout, index 7 falls after "PC-DMIS Versions"
                                ' and before "MainBoard Serial". This line lists fileOptions, not
                                ' options.
                                If fileOptions.Count > 0 Then linesLUPg.Insert(7, "//Old Product Options : " & String.Join("|", fileOptions))
                                Return linesLUPg
                            End If
                        Next
                    End If
                    ' This layout is reached when the major version is 1 or when no earlier key
                    ' was found. It is labelled "Request" but also records the new registry key
                    ' and whether it exists.
                    Dim linesL As New List(Of String) From {
                        "//Log type        : Request",
                        "//Application     : " & System.Reflection.Assembly.GetEntryAssembly.GetName().Name,
                        "//App Version     : " & AppVersion,
                        "//DLL             : " & mdlVariablen.DLLInfo,
                        "//PC-DMIS EID     : " & pcdEID,
                        "//PC-DMIS Versions: " & String.Join("|", pcdVersions),
                        "//MainBoard Serial: " & MBSerial,
                        "//PC Informations : " & HDSerial,
                        "//Volume0 Serial  : " & HardDriveSerialNumber,
                        "//MAC Address     : " & MacAddress,
                        "//RegKey          : " & prodKey,
                        "//RegKey Exists   : " & regKeyExist.ToString
                    }
                    If options.Count > 0 Then linesL.Insert(6, "//Product Options : " & String.Join("|", options))
                    Return linesL
            End Select
        Catch ex As Exception

        End Try
        ' This line is reached for any code key other than 100 or 200, and after any swallowed
        ' exception. Callers always receive a list, never Nothing.
        Return New List(Of String)
    End Function

End Module
