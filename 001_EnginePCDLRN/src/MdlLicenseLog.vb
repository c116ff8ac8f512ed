' Builds the header lines of a license log as a list of "//"-prefixed strings. A code key from the
' language settings picks the kind. Key 100 gives a request log. Key 200 looks for registry keys
' derived from product keys and gives an upgrade log when a key for an earlier major version
' exists, or otherwise a request log that adds the new key and whether it exists. Any other key,
' or any exception, gives an empty list. Machine identifiers are gathered once, up front, and
' shared by every variant.
Imports License
Imports System.Windows.Forms
Module MdlLicenseLog

   Private msgLang As MSGBoxComments_ApplicationInformations = MSGBoxComments_ApplicationInformations_LanguageStrings

   Public Function LicenseLogInformations(ByVal licID As String, ByVal pcdEID As String, ByVal options As List(Of String), ByVal fileOptions As List(Of String), ByVal pcdVersions As List(Of String)) As List(Of String)
      Try
         Dim licLogTyp As Integer = msgLang.CodeKeyForReadLicenseOrLicenseRequest

         ' All identifiers are read before the type check, so a failure in any of them ends in the
         ' empty Catch and an empty list, whatever the log type.
         Dim AppName As String = MdlSystemInfo.GetHostApplicationName
         Dim AppVers As String = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion
         Dim mboard As String = GetMBoardSerial()
         Dim pcInfo As String = GetPCInformations()
         Dim vol0Ser As String = GetVolumeSerial("C")
         Dim macAdr As String = GetMACAddress(True)

         ' Nothing lists become empty so the Count checks and String.Join calls below work without
         ' extra tests.
         If options Is Nothing Then options = New List(Of String)
         If fileOptions Is Nothing Then fileOptions = New List(Of String)
         If pcdVersions Is Nothing Then pcdVersions = New List(Of String)

         Select Case licLogTyp
            Case 100
               Dim newLog = New List(Of String) From
            {
            "//Log type        : " & "Request",
            "//Application     : " & AppName,
            "//App Version     : " & AppVers,
            "//DLL             : " & DLLInfo,
            "//PC-DMIS EID     : " & pcdEID,
            $"//PC-DMIS Versions: {(String.Join("|", pcdVersions))}",
            "//MainBoard Serial: " & mboard,
            "//PC Informations : " & pcInfo,
            "//Volume0 Serial  : " & vol0Ser,
            "//MAC Address     : " & macAdr
            }

               If options.Count > 0 Then
                  ' Index 6 puts the options after the versions line and before the board serial.
                  ' For example, options A and B give "//Product Options : A|B".
                  newLog.Insert(6, "//Product Options : " & (String.Join("|", options)))
               End If

               Return newLog


            Case 200

               ' The subkey name is whatever CryptCaesar returns for licID. Only whether that key
               ' exists under HKEY_CLASSES_ROOT is tested.
               Dim regKey As String = CryptCaesar(licID)
               Dim regKeyExists As Boolean = My.Computer.Registry.ClassesRoot.OpenSubKey(regKey) IsNot Nothing 'exists ?

               If msgLang.ApplicationMajorVersion > 1 Then
                  ' Walks major versions downward from one below the current one, so the newest
                  ' earlier version that has a key wins. For example, current major 4 tries 3,
                  ' then 2, then 1, and returns on the first hit.
                  For iMajor As Integer = msgLang.ApplicationMajorVersion - 1 To 1 Step -1
                     Dim oldkey As String = ProductKey(iMajor.ToString)
                     Dim oldregKey As String = CryptCaesar(oldkey)
                     Dim oldregKeyExists As Boolean = My.Computer.Registry.ClassesRoot.OpenSubKey(oldregKey) IsNot Nothing 'exists ?

                     If oldregKeyExists Then

                        Dim newLog = New List(Of String) From
                     {
                     "//Log type            : " & "Upgrade",
                     "//Application         : " & AppName,
                     "//New App Version     : " & AppVers,
                     "//DLL                 : " & DLLInfo,
                     "//Old App MajorVersion: " & iMajor.ToString,
                     "//PC-DMIS EID         : " & pcdEID,
            $"//PC-DMIS Versions    : {(String.Join("|", pcdVersions))}",
            "//MainBoard Serial    : " & mboard,
            "//PC Informations     : " & pcInfo,
            "//Volume0 Serial      : " & vol0Ser,
            "//MAC Address         : " & macAdr,
            "//Old ProductKey      : " & oldkey,
            "//Old RegKey          : " & oldregKey,
            "//Old RegKey Exists   : " & oldregKeyExists.ToString,
            "//New ProductKey      : " & licID,
            "//New RegKey          : " & regKey,
            "//New RegKey Exists   : " & regKeyExists.ToString
            }

                        If fileOptions.Count > 0 Then
                           ' Index 7 again falls after the versions line and before the board
                           ' serial, because the old major version line shifts everything down by
                           ' one.
                           newLog.Insert(7, "//Old Product Options : " & (String.Join("|", fileOptions)))
                        End If

                        Return newLog

                     End If
                  Next
               End If

               ' Reached for type 200 when no earlier version has a key, or when the current major
               ' version is 1.
               Dim newLogA = New List(Of String) From
            {
            "//Log type        : " & "Request",
            "//Application     : " & MdlSystemInfo.GetHostApplicationName,
            "//App Version     : " & AppVers,
            "//DLL             : " & DLLInfo,
            "//PC-DMIS EID     : " & pcdEID,
            $"//PC-DMIS Versions: {(String.Join("|", pcdVersions))}",
            "//MainBoard Serial: " & mboard,
            "//PC Informations : " & pcInfo,
            "//Volume0 Serial  : " & vol0Ser,
            "//MAC Address     : " & macAdr,
            "//RegKey          : " & regKey,
            "//RegKey Exists   : " & regKeyExists.ToString
            }

               If options.Count > 0 Then
                  newLogA.Insert(6, "//Product Options : " & (String.Join("|", options)))
               End If

               Return newLogA
            ' Unknown log types leave the Select and return the empty list below.
            Case Else

         End Select


      Catch ex As Exception

      End Try

      Return New List(Of String)
   End Function

End Module
