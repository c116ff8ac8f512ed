' Runs a licence rehost when constructed with a licence and stores the outcome in Rehosted. It
' reads the licence file through EncodeFile and turns its fixed line positions into readable
' report lines. It also picks out the line starting with "LORROTIX-" as a key. That key goes
' through CryptCaesar and its ClassesRoot subkey is removed, then a reversed key is written.
' Machine identifiers are appended and the licence file is deleted. The report is written through
' DecodeFile to RehostLicense.dat under the common Documents "Hexagon" folder.
Namespace AppLicensing
Public Class Rehost

    Private ReadOnly lic As Licensing.Attributes
    Private ReadOnly licenseFile As String
    Public Property Rehosted As Boolean

    ''' <summary>
    ''' Leaves lic and licenseFile as Nothing and Rehosted as False; no rehost work is done.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(license As Licensing.Attributes)
        lic = license
        licenseFile = license.LicenseFile.Name
        ' All of the rehost work runs here, so creating an instance with a licence changes the
        ' registry, deletes the licence file and shows UI.
        Rehosted = LicenseRehosted()
    End Sub

    ''' <summary>
    ''' Returns True only when the report exists and the licence file is gone afterwards. Any
    ''' exception, a missing licence file, or no line starting with "LORROTIX-" gives False.
    ''' </summary>
    Private Function LicenseRehosted() As Boolean


        Try

            Dim tmpKey As String = Nothing
            Dim keyDechiffrer As String
            Dim newKey As String
            Dim hostLines As New List(Of String)

            ' The report location is fixed per machine rather than per user, and it is also the
            ' folder opened in the shell later.
            Dim documentsPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).ToString,
                                                          "Hexagon")
            Dim rehostLicenseFile As String = IO.Path.Combine(documentsPath, "RehostLicense.dat")

            If IO.File.Exists(licenseFile) Then
                Dim dosya As String = EncodeFile(licenseFile)
                If dosya IsNot Nothing Then
                    Dim appVersion = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion
                    Dim pcdmisId = PcdmisEID()
                    hostLines.Add("//Log type         : Rehost")
                    hostLines.Add($"//Application      : {Reflection.Assembly.GetEntryAssembly().GetName().Name}")
                    hostLines.Add($"//App Version      : {appVersion}")
                    hostLines.Add($"//PC-DMIS EID      : {pcdmisId}")
                    ' Splitting on vbCr alone leaves any line feed at the start of the next piece,
                    ' which Trim removes. The index i counts every line, including skipped "//"
                    ' lines, so each Case is an absolute line position: i = 2 is always the third
                    ' line of the file.
                    For i = 0 To dosya.Split(vbCr).Length - 1
                        Dim line As String = dosya.Split(vbCr)(i).Trim
                        If Not line.StartsWith("//") Then
                            Select Case i
                                Case 2
                                    hostLines.Add($"Dongle ID: {line}")
                                Case 3
                                    hostLines.Add($"Order Number: {line}")
                                Case 4
                                    hostLines.Add($"License Version: {line}")
                                Case 5
                                    ' A field such as "3|x" gives partCount 2, and the raw "3" is
                                    ' written as the type. A lone "2" maps to the subscription
                                    ' text, while "4" or non-numeric text adds no line at all.
                                    Dim partCount = line.Split("|").Length
                                    If partCount <> 1 Then
                                        hostLines.Add($"License Type: {line.Split("|")(0)}")
                                    Else
                                        If Int32.TryParse(line, 0) Then
                                            Select Case Int32.Parse(line)
                                                Case 1
                                                    hostLines.Add("License Type: License with time limit (demo)")
                                                Case 2
                                                    hostLines.Add("License Type: License with time limit (subscription)")
                                                Case 3
                                                    hostLines.Add("License Type: License without time limit")
                                            End Select
                                        End If
                                    End If
                                Case 6
                                    If Int32.TryParse(line, 0) Then
                                        Select Case Int32.Parse(line)
                                            Case 1
                                                hostLines.Add("License Volume: Single user license")
                                            Case 2
                                                hostLines.Add("License Volume: Work license")
                                            Case 3
                                                hostLines.Add("License Volume: Group license")
                                        End Select
                                    End If
                                Case 7
                                    hostLines.Add($"Expire Date: {line}")
                                Case 8
                                    hostLines.Add($"Customer Name: {line}")
                                Case 9
                                    hostLines.Add($"City: {line}")
                                Case 10
                                    hostLines.Add($"Street: {line.Replace("|>", "")}")
                                Case 11
                                    hostLines.Add($"Zip Code: {line}")
                            End Select
                            ' This check runs for every non-comment line regardless of position;
                            ' if several lines match, the last one wins.
                            If line.StartsWith("LORROTIX-") Then tmpKey = line
                        End If
                    Next

                End If
            End If
            ' tmpKey stays Nothing when the licence file is missing, EncodeFile returns Nothing,
            ' or no key line exists; execution then falls through to Return False.
            If tmpKey IsNot Nothing Then
                keyDechiffrer = CryptCaesar(tmpKey)
                ' If the transformed key is not under ClassesRoot, Exit Function returns the
                ' default False before anything is changed. The DeleteRegKey result is not
                ' checked.
                If My.Computer.Registry.ClassesRoot.OpenSubKey(keyDechiffrer) IsNot Nothing Then
                    Dim DeleteRegKeySuccess = DeleteRegKey(keyDechiffrer)
                Else
                    Exit Function
                End If
                newKey = StringReverse(keyDechiffrer)
                ' The report is only built when the reversed key is both written and can be opened
                ' again.
                If WriteRegKey(newKey) Then
                    Dim hasNewControl = My.Computer.Registry.ClassesRoot.OpenSubKey(newKey)
                    If hasNewControl IsNot Nothing Then
                        Dim serial As String = GetMBoardSerial()
                        Dim pcinfo As String = FsoDriveInfo.GetPCInformations()
                        Dim volumeSerial As String = GetVolumeSerial("C")
                        Dim mAc = GetMACAddress(True)
                        If hostLines.Count > 0 Then
                            Dim rehostString As String = String.Empty
                            For Each item In hostLines
                                ' Each entry starts with a carriage return and is padded with
                                ' trailing spaces to at least 50 characters. For example, "Zip
                                ' Code: 12345" (15 characters) gains 35 spaces.
                                rehostString &= $"{vbCr}{item,-50}"
                            Next
                            ' Both "Exists" entries are evaluated after the delete and write
                            ' above, so they record the registry state after the rehost.
                            Dim otherHostInfo = New List(Of String) From {
                                $"//MainBoard Serial    : {serial}",
                                $"//PC Informations     : {pcinfo}",
                                $"//Volume0 Serial      : {volumeSerial}",
                                $"//MAC Address         : {mAc}",
                                $"//Old RegKey          : {keyDechiffrer}",
                                $"//Old RegKey Exists   : {My.Computer.Registry.ClassesRoot.OpenSubKey(keyDechiffrer) IsNot Nothing}",
                                $"//Rehost RegKey       : {newKey}",
                                $"//Rehost RegKey Exists: {My.Computer.Registry.ClassesRoot.OpenSubKey(newKey) IsNot Nothing}"
                            }

                            If lic.Options.Count > 0 Then
                                Dim optionKeys As List(Of String) = lic.Options?.Select(Function(x) x.Key).ToList()
                                ' Index 5 places the options line between "Old RegKey" and "Old
                                ' RegKey Exists".
                                otherHostInfo.Insert(5, $"//Old Product Options : {String.Join("|", lic.Options)}")
                            End If

                            For Each item In otherHostInfo
                                rehostString &= $"{vbCr}{item,-50}"
                            Next

                            ' The licence file is removed before the report is written. If
                            ' DecodeFile throws, the catch returns False with the licence file
                            ' already gone and the registry already changed.
                            If IO.File.Exists(licenseFile) Then
                                IO.File.Delete(licenseFile)
                            End If

                            DecodeFile(rehostString, rehostLicenseFile)

                            System.Diagnostics.Process.Start(New ProcessStartInfo With {.UseShellExecute = True, .FileName = documentsPath})
                            Dim mesaj = $"Rehost file successfully created{Environment.NewLine}<{rehostLicenseFile}>"
                            MessageBox.Show(mesaj, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1,
                                            MessageBoxOptions.DefaultDesktopOnly)


                            ' This is evaluated only after the blocking message box is closed, so
                            ' it reflects the files as they are at that point.
                            Return IO.File.Exists(rehostLicenseFile) AndAlso Not IO.File.Exists(licenseFile)

                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Reached after any exception and whenever a check above fails without exiting early.
        Return False
    End Function

End Class
End Namespace
