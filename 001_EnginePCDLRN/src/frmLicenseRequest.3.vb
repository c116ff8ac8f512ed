' Builds a license request from the customer's details, the chosen license type and the hardware
' identification. On load the form fills its fields from the stored LicenseData and
' LicenseInformations, sets its labels from the language strings, fills the additional-options
' list and, for code keys 20 and 200, tries to read the EID. The options list and the EID panel
' stay linked through the list's change events. The create button checks the required fields,
' picks a dongle or product key, copies every field back into LicenseData, writes the request file
' and closes the form.
Imports PcdmisSettings
Imports System.IO
Imports System.Diagnostics

Public Class frmLicenseRequest
    Private Sub FrmLicenseRequestLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' The name of the running method is read from the first stack frame so that debug log
        ' lines can show where they came from.
        Dim strMethodenname As String = (New Diagnostics.StackTrace()).GetFrame(0).GetMethod.Name 'Aktueller Methoden (=Funktions-) Name
        Try
            With MSGBoxComments_ApplicationInformations_LanguageStrings
                ' A logo layout of None is shown stretched; every other layout from the settings
                ' is used as it is.
                Select Case .LogoImageLayout
                    Case ImageLayout.None
                        PictureBoxLogo.BackgroundImageLayout = ImageLayout.Stretch
                    Case Else
                        PictureBoxLogo.BackgroundImageLayout = .LogoImageLayout
                End Select
                WindowTheme(Me, MSGBoxComments_ApplicationInformations_LanguageStrings, PictureBoxLogo)
                ' The main form is hidden while this form is open; the null-conditional call skips
                ' this when no main form is set.
                .MainForm?.Hide()

                'Kundendaten (soweit vorhanden) übernehmen
                If LicenseData.CustomerName <> "Not used" Then txtKunde.Text = LicenseData.CustomerName 'Firmenname
                If LicenseData.Street <> "Not used" Then txtStreet.Text = LicenseData.Street
                If LicenseData.ZipCode <> "Not used" Then txtZipCode.Text = LicenseData.ZipCode
                If LicenseData.Plant <> "Not used" Then txtWerk.Text = LicenseData.Plant
                'Lizenz Auftragsnummer
                If LicenseData.OrderNumber <> "Not used" Then txtOrderNumber.Text = LicenseData.OrderNumber

                'Vorbelegen der Lizenzart
                Select Case LicenseInformations.File.LizenzArt 'alter Lizenztyp
                    Case 1 'Demolizenz
                        optDemolizenz.Checked = True
                        lblOrderNumber.Visible = False
                        panType.Visible = False
                    Case 2, 3  'Inhouselizenz
                        Select Case LicenseInformations.File.LizenzArt
                            Case 2 : optZeitlichUnbegrenzte.Checked = True
                            Case 3 : optZeitlichBegrenzte.Checked = True
                        End Select
                        lblOrderNumber.Visible = True
                        panType.Visible = True
                    Case Else
                        optDemolizenz.Checked = True
                        lblOrderNumber.Visible = False
                        panType.Visible = False
                End Select

                'Formularfelder entsprechend der Regionseinstellungen Beschriften
                Text = .LanguageStrings.LicenseRequest1
                frame_1.Text = .LanguageStrings.LicenseRequest2 'Kundendaten
                lblcaption1.Text = .LanguageStrings.LicenseRequest3 'Firmenname
                lblcaption2.Text = .LanguageStrings.LicenseRequest4 'Ort
                frame_Lizenz.Text = .LanguageStrings.LicenseRequest5 'Lizenztyp
                optDemolizenz.Text = .LanguageStrings.LicenseRequest6
                optZeitlichUnbegrenzte.Text = .LanguageStrings.LicenseRequest7
                optZeitlichBegrenzte.Text = .LanguageStrings.LicenseRequest15
                lblStreet.Text = .LanguageStrings.LicenseRequest16
                lblZipCode.Text = .LanguageStrings.LicenseRequest17
                lblOrderNumber.Text = .LanguageStrings.LicenseRequest8
                tbx_Help.Text = .LanguageStrings.LicenseRequest9
                butLizenzRequestErzeugen.Text = .LanguageStrings.LicenseRequest10
                butEnd.Text = .LanguageStrings.LicenseRequest11
                lblZusatzoptionen.Visible = String.Empty = .LanguageStrings.LicenseRequest12
                Optionsliste.Visible = lblZusatzoptionen.Visible
                lblZusatzoptionen.Text = .LanguageStrings.LicenseRequest12
                rbtSingle.Text = .LanguageStrings.LicenseRequest13
                rbtFloating.Text = .LanguageStrings.LicenseRequest14

                'Startposition oben links
                Top = 0 'oberer Bildschirmrand
                Left = 0 'linker Bildschirmrand

                'Zusatzoptionen
                With Optionsliste
                    .Items.Clear() 'alles entfernen
                    ' The list is shown only when at least one additional option exists; a null
                    ' list gives Nothing, and CBool turns that into False.
                    .Visible = CBool(MSGBoxComments_ApplicationInformations_LanguageStrings.LanguageStrings.AdditionalOptions?.Count > 0) 'Sichtbarkeit  Zusatzoptionen
                    Select Case MSGBoxComments_ApplicationInformations_LanguageStrings.SoftwareCodeKey
                        ' For code key 102206 the list stays empty; only the keys in the next case
                        ' fill it.
                        Case 102206
#Region "PC-DMIS Core"
                        Case 25, 3568, 6453, 51172, 140509, 160476, 180464, 14061983, 14661921, 18041964, 19640418
                            For Each expr As String In If(MSGBoxComments_ApplicationInformations_LanguageStrings.LanguageStrings.AdditionalOptions, New List(Of String))
                                ' Entries that start with a brace are left out of the list, so
                                ' their positions are not counted as list indices.
                                If Not expr.StartsWith("{"c) AndAlso Not expr.StartsWith("}"c) Then
                                    'Texte ab { und } vorerst ausblenden.
                                    .Items.Add(expr)
                                End If
                            Next
#Region "Zusatzoptionen vorselektieren"
                            If Not IsNothing(LicenseData.AdditionalOptions) Then
                                Dim intI As Integer
                                For intI = 0 To LicenseData.AdditionalOptions.Count - 1
                                    Try
                                        .SelectedIndex = LicenseData.AdditionalOptions(intI)
                                    Catch exc As Exception
                                        'Kein gültiges Indexelement
                                    End Try
                                Next intI
                            End If
#End Region
#End Region
                    End Select
                End With

#Region "PC-DMIS EID bereitstellen"
                With MSGBoxComments_ApplicationInformations_LanguageStrings
                    Select Case .CodeKeyForReadLicenseOrLicenseRequest
                        ' Keys 10 and 100 need no EID, so the EID panel is hidden.
                        Case 10, 100 'PCDLRN aber Dongle ID oder Lizenzdatei
                            PanPcdEid.Visible = False
                        Case 20, 200 'PCDLRN aber PC-DMIS EID
                            Dim pcdlrnVers As Hexagon.Automation.IRegisteredPcdlrnVersions = Hexagon.Automation.RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions()
                            If .DebugMode Then WriteLogFile(strMethodenname & ": Registered PC-DMIS Versions count: " & pcdlrnVers.RegisterdVersions.Count)
                            ' The EID is read only when at least one version is registered and the
                            ' list has the entry that SelectPcdmisItem looks for. Selecting it
                            ' first raises SelectedValueChanged, which shows the EID panel, and
                            ' then HandlingPcdEid runs without the privilege check.
                            If pcdlrnVers.RegisterdVersions.Count > 0 Then
                                'PC-DMIS Eintrag wählen
                                If SelectPcdmisItem(Optionsliste) Then
                                    'Wenn Selektiert
                                    HandlingPcdEid()
                                End If
                            End If
                    End Select
                End With
#End Region
                Me.Refresh()
            End With
        Catch ex As Exception
            ' Any error during loading is written to a debug file in the all-users settings
            ' folder; the other handlers pass an empty folder.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings)
        End Try
    End Sub

    Private Sub ButEnd_Click(sender As Object, e As EventArgs) Handles butEnd.Click
        Try
            Me.Close()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    Private Sub EntryMissed(descript As String, ctr As Control)
        Try
            ' A temporary top-most owner form keeps the message above other windows, and Using
            ' disposes of it afterwards. Focus then moves to the empty field so the user can fill
            ' it in.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, "Not all the required informations are available!" & vbCrLf &
                                      String.Format("<{0}>", descript), "Information missing", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Using
            ctr.Focus()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    ''' <summary>
    ''' Both checking and unchecking the demo option raise this handler, so the order-number field,
    ''' its label and the type panel are hidden for demo licenses and shown for any other license
    ''' type.
    ''' </summary>
    Private Sub OptDemolizenz_CheckedChanged(sender As Object, e As EventArgs) Handles optDemolizenz.CheckedChanged
        Try
            If optDemolizenz.Checked Then
                txtOrderNumber.Visible = False
                lblOrderNumber.Visible = False
                panType.Visible = False
            Else
                txtOrderNumber.Visible = True
                lblOrderNumber.Visible = True
                panType.Visible = True
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the order-number controls, which a time-limited license needs.
    ''' </summary>
    Private Sub OptZeitlichBegrenzte_CheckedChanged(sender As Object, e As EventArgs) Handles optZeitlichBegrenzte.CheckedChanged
        Try
            txtOrderNumber.Visible = True
            lblOrderNumber.Visible = True
            panType.Visible = True
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the order-number controls, which an unlimited license needs.
    ''' </summary>
    Private Sub OptZeitlichUnbegrenzte_CheckedChanged(sender As Object, e As EventArgs) Handles optZeitlichUnbegrenzte.CheckedChanged
        Try
            txtOrderNumber.Visible = True
            lblOrderNumber.Visible = True
            panType.Visible = True
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    Private Sub Optionsliste_VisibleChanged(sender As Object, e As EventArgs) Handles Optionsliste.VisibleChanged
        Try
            lblZusatzoptionen.Visible = Optionsliste.Visible  'Optionen je nach Sichtbarkeit des Controls
            ' Making the column as wide as the list puts all options in a single column, one below
            ' the other.
            Optionsliste.ColumnWidth = Optionsliste.Width 'soll alle Optionen untereinander anzeigen
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub

    Private Sub BtGetPcdEid_Click(sender As Object, e As EventArgs) Handles BtGetPcdEid.Click
        HandlingPcdEid(True)
    End Sub

    ''' <summary>
    ''' Clears the EID box, tries to read the EID and colours the box by the result. With
    ''' checkEqualPrivileg True, a running PCDLRN process with a visible window title gives the EID
    ''' only when EqualUserPrivileg passes; with an empty title the EID is read directly; with no
    ''' process the box stays empty. Without the flag, the EID is read only when WindowPcd returns a
    ''' positive value.
    ''' </summary>
    Private Sub HandlingPcdEid(Optional checkEqualPrivileg As Boolean = False)
        'Wenn checkEqualPrivileg = True dann prüfe die Userprivilegien, wenn ein PC-DMIS Fenster vorhanden ist
        Dim expr As Boolean = True
        Dim strMethodenname As String = (New Diagnostics.StackTrace()).GetFrame(0).GetMethod.Name 'Aktueller Methoden (=Funktions-) Name
        Try
            With TbPcdEid 'Initialisieren
                .Text = Nothing
                Select Case checkEqualPrivileg
                    Case expr
                        Dim pcdProcesses As Process() = Process.GetProcessesByName("PCDLRN")
                        If pcdProcesses.Length > 0 Then
                            Dim winTitle As String = pcdProcesses(0).MainWindowTitle
                            'Wenn PC-DMIS Fenster nicht gefunden, EID zeigen
                            If Not String.IsNullOrEmpty(winTitle) Then
                                If EqualUserPrivileg() Then .Text = PcdmisEID()
                            Else
                                .Text = PcdmisEID()
                            End If
                        End If
                    Case Else
                        If WindowPcd() > 0 Then .Text = PcdmisEID()
                End Select
                ' A filled box gets the dark theme colour. An empty box turns red and
                ' PcdmisEidCantBeDetected is called, which also happens when no process was found.
                If Not String.IsNullOrEmpty(.Text) Then
                    .BackColor = Color.FromArgb(31, 56, 63)
                Else
                    .BackColor = Color.Red
                    PcdmisEidCantBeDetected()
                End If
            End With
        Catch ex As Exception
            ' Unlike the other handlers, errors here are shown to the user with the method name
            ' and are not written to the debug file.
            MessageBox.Show(String.Format("Sub <{0}>", strMethodenname) & vbCrLf & ex.Message, AppInfo, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub Optionsliste_SelectedValueChanged(sender As Object, e As EventArgs) Handles Optionsliste.SelectedValueChanged
        ' The EID panel follows the list selection, so deselecting the entry hides it again.
        PanPcdEid.Visible = ShowPanel(Optionsliste)
    End Sub

    ''' <summary>
    ''' Returns True when any selected item's text is exactly "PC-DMIS", compared with case; any
    ''' exception gives False.
    ''' </summary>
    Private Function ShowPanel(lb As ListBox) As Boolean
        Try
            Dim res = From item In lb.SelectedItems
                Where item.ToString.Equals("PC-DMIS")
                Select item
            Return res.ToArray.Count > 0
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Selects the first item whose text matches "PC-DMIS" ignoring case and returns True. It
    ''' returns False when no item matches or an exception occurs. Other selections are left in
    ''' place.
    ''' </summary>
    Private Function SelectPcdmisItem(lb As ListBox) As Boolean
        Try
            For cnt As Integer = 0 To lb.Items.Count - 1 'Item suchen, dann wählen und beenden
                If lb.Items(cnt).ToString.Equals("PC-DMIS", StringComparison.InvariantCultureIgnoreCase) Then 'Wenn item gleich
                    lb.SetSelected(cnt, True)
                    Return True
                End If
            Next
        Catch
        End Try
        Return False
    End Function

    Private Sub ButLizenzRequestErzeugen_Click(sender As Object, e As EventArgs) Handles butLizenzRequestErzeugen.Click
        Dim expr As Boolean = True

        Try
            With MSGBoxComments_ApplicationInformations_LanguageStrings
#Region "prüfe Formulardaten auf ausgefüllt"
                ' The checks stop at the first empty field in this order: company, street, place,
                ' then the order number for non-demo licenses. EntryMissed names the field by its
                ' label text.
                If txtKunde.Text = "" Then
                    EntryMissed(lblcaption1.Text, txtKunde) 'Firmenname
                    Exit Sub
                End If
                If txtStreet.Text = "" Then
                    EntryMissed(lblStreet.Text, txtStreet) 'Straße
                    Exit Sub
                End If
                If txtWerk.Text = "" Then
                    EntryMissed(lblcaption2.Text, txtWerk) 'Ort
                    Exit Sub
                End If

                'Auftragsnummer nur, wenn Zeitlich Unbegrenzte Lizenz oder Zeitlich Begrenzte Lizenz
                If optZeitlichUnbegrenzte.Checked And txtOrderNumber.Text = "" Then
                    EntryMissed(lblOrderNumber.Text, txtOrderNumber) 'Auftragsnummer
                    Exit Sub
                End If
                If optZeitlichBegrenzte.Checked And txtOrderNumber.Text = "" Then
                    EntryMissed(lblOrderNumber.Text, txtOrderNumber) 'Auftragsnummer
                    Exit Sub
                End If
#End Region

                Select Case .CodeKeyForReadLicenseOrLicenseRequest
                    ' Only key 200 requires a filled EID box while the panel is visible, and it
                    ' takes the portlock ID from ProductKey. Every other key asks DongleID and,
                    ' when PCD.App exists, also reads the LMS string.
                    Case 200
#Region "Installation mit eindeutiger Dongle-ID"
                        'Wenn PC-DMIS EID Panel und kein Eintrag vorhanden dann brechen
                        If PanPcdEid.Visible AndAlso String.IsNullOrEmpty(TbPcdEid.Text) Then
                            EntryMissed(LblPcdEid.Text, TbPcdEid) 'PC-DMIS EID
                            Exit Sub
                        End If
                        LicenseInformations.Hardware.PortlockID = ProductKey(Nothing)
#End Region
                    Case Else
#Region "Standard Mesure Pak Hardware-Key"
                        LicenseInformations.Hardware.PortlockID = DongleID(.FolderAlleUserSettings, Nothing) 'Dongle-ID abfragen
                        If Not IsNothing(PCD.App) Then 'Bei gängigen PC-DMIS Versionen Dongleline abrufen
                            LicenseInformations.Hardware.PortlockIDLMS = GetLMSString() 'LMS | ... in einer Zeichenkette
                        End If
#End Region
                End Select
#Region "Lizenzdaten übernehmen"
                'Kundendaten zu LicenseDaten zuweisen
                With LicenseData
                    ' A non-null LMS string decides the stored dongle ID. An empty LMS string
                    ' falls back to the portlock ID, a filled one is used itself, and Nothing also
                    ' falls back to the portlock ID.
                    Select Case Not IsNothing(LicenseInformations.Hardware.PortlockIDLMS)
#Region "Neue Lizenzdateien als Request"
                        Case expr
                            Select Case LicenseInformations.Hardware.PortlockIDLMS
#Region "Dongle-ID hat kein Measuers.LMS Eintrag"
                                Case "" 'Measures.LMS ist nicht vorhanden bzw es hat keine dongle-ID
                                    .DongleID = LicenseInformations.Hardware.PortlockID
#End Region
                                Case Else
#Region "Dongle-ID hat ein Measuers.LMS Eintrag"
                                    'Wenn LicenseInformations.Hardware.PortlockIDLMS gefüllt, dann erfolgt als DongleID der Eintrag LicenseInformations.Hardware.PortlockIDLMS
                                    .DongleID = LicenseInformations.Hardware.PortlockIDLMS
#End Region
                            End Select
#End Region
                        Case Else
                            .DongleID = LicenseInformations.Hardware.PortlockID 'Alte Speicherung!
                    End Select
#Region "Lizenz-Auftragsnummer zuweisen"
                    .OrderNumber = txtOrderNumber.Text 'Lizenz Auftragsnummer
#End Region
#Region "Auftragtyp je nach Radiobutton bestimmen"
                    'Auftragtyp je nach radiobutton bestimmen
                    Select Case expr
                        Case optZeitlichUnbegrenzte.Checked
                            .ExpiryDate = "unbegrenzt" 'unbegrenzte Lizenz
                            .Type = CStr(2) 'Inhouse
                            Select Case expr
                                Case rbtSingle.Checked : .UnlimitedType = CStr(1) 'Single
                                Case rbtFloating.Checked : .UnlimitedType = CStr(2) 'Floating
                            End Select
                        Case optZeitlichBegrenzte.Checked
                            ' The time-limited request stores today's date as day.month.year with
                            ' two-digit day and month, so day 5 of month 3 becomes "05.03."
                            ' followed by the year.
                            .ExpiryDate = Today.Day.ToString.PadLeft(2, CChar("0")) & "." & Today.Month.ToString.PadLeft(2, CChar("0")) & "." & Today.Year
                            .Type = CStr(3) 'beschrankte Inhouse Lizenz 
                            Select Case expr
                                Case rbtSingle.Checked : .UnlimitedType = CStr(1) 'Single!
                                Case rbtFloating.Checked : .UnlimitedType = CStr(2) 'Floating!
                            End Select

                        Case optDemolizenz.Checked
                            .ExpiryDate = "" 'Demolizenz 
                            .Type = CStr(1)
                            .UnlimitedType = CStr(0) 'Kein Bezug!!!!!
                    End Select
#End Region

#Region "Alte Software- und Infos"
                    ' The software code key and the major version are stored as text, and the
                    ' volume is always "1".
                    .SoftwareKey = CStr(MSGBoxComments_ApplicationInformations_LanguageStrings.SoftwareCodeKey)
                    .Version = CStr(MSGBoxComments_ApplicationInformations_LanguageStrings.ApplicationMajorVersion)
                    .Volume = CStr(1)
#End Region

#Region "Kundendaten"
                    .CustomerName = txtKunde.Text 'Firmenname 
                    .Street = txtStreet.Text
                    .ZipCode = txtZipCode.Text

                    .Plant = txtWerk.Text
#End Region

#Region "Zusatzoptionen"

                    ' A new list replaces any options loaded earlier, so only the current
                    ' selection is sent.
                    .AdditionalOptions = New List(Of String)
                    With Optionsliste 'ListBox
                        Dim intSelectElements As Integer
                        Dim cntO As Integer

                        For intSelectElements = 0 To .SelectedItems.Count - 1 'Listbox Durchlaufen
                            For cntO = 0 To .Items.Count - 1
                                ' Each selected item is matched against all items and its position
                                ' is stored as text. For example, with items A, B and C and with B
                                ' and C selected, the stored options are "1" and "2". Items with
                                ' the same text would each add their own index.
                                If .Items(cntO) = .SelectedItems(intSelectElements) Then 'Wenn der aktuelle text in der Listbox ist dann Index einsetzen
                                    LicenseData.AdditionalOptions.Add(CStr(cntO))
                                End If
                            Next
                        Next
                    End With
#End Region
                    'Schreiben des Registry-Schlüssels
                    Select Case MSGBoxComments_ApplicationInformations_LanguageStrings.CodeKeyForReadLicenseOrLicenseRequest
                        Case 200
                            ' Only key 200 writes the registry key, and it stores the portlock ID
                            ' after it has passed through CryptCaesar.
                            WriteRegKey(CryptCaesar(LicenseInformations.Hardware.PortlockID)) 'Caesarchiffre mit LicenseInformations.Hardware.PortlockID
                    End Select
                End With
                'Schreibt das Licence Request File
                WriteNewLicenseRequestFile(Me, TbPcdEid.Text)
#End Region
                ' The form closes only after the request file is written; when any step throws,
                ' the error goes to the debug file and the form stays open.
                Me.Close()
            End With
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "")
        End Try
    End Sub
End Class
