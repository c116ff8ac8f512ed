' Collects customer and licence details on a form and turns them into a licence request file. On
' load the form fills its labels with localized text and pre-fills fields and option choices from
' the shared LicenseData and LicenseInformations objects. Depending on the request code key, it
' may pre-select the EID option and read an EID from a running external application. When the user
' confirms, the form checks the required fields and fills LicenseData. It then chooses a
' dongle/portlock ID and calls CreateLicenseRequest, which builds a carriage-return separated
' record of 50-character fields and hands it to DecodeFile. fileOptions and PcdVersions are filled
' during Load and reused later, so Load must run before the request is created.
Imports System.IO
Imports License

Public Class FrmLicenseRequest
#Region "Deklaration"
    ''' <summary>
    ''' Indexes (as strings) of the extra options stored in the existing licence file; an empty list
    ''' when the file has none.
    ''' </summary>
    Private fileOptions As List(Of String)
    Private msgInfo As MSGBoxComments_ApplicationInformations
    ''' <summary>
    ''' Registered versions of the external application, created in Load and re-created in
    ''' CreateLicenseRequest if still Nothing.
    ''' </summary>
    Private PcdVersions As Engine_PCDLRN.LORROTIX.Automation.RegisteredPcdlrnVersions
#End Region

#Region "Formular"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Formular "Lizenz Request" wird geladen.
    ''' </summary>
    Private Sub FrmLicenseRequestLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' The current method name is read from the stack trace so that log lines and error
        ' messages can name where they came from.
        Dim sMethodName As String = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            fileOptions = New List(Of String)
            msgInfo = MSGBoxComments_ApplicationInformations_LanguageStrings
            '--------------------------------------------------------------------------------------------------
            Dim SelectionMethod As Integer
#Region "Formularausrichtung"
            ' A layout value of 0 falls back to Stretch; any other value is cast directly to
            ' ImageLayout.
            Me.PictureBoxLogo.BackgroundImageLayout = If(msgInfo.LogoImageLayout = 0, ImageLayout.Stretch, msgInfo.LogoImageLayout)
            WindowTheme(Me, msgInfo, PictureBoxLogo)
#End Region

#Region "Initialisierung"
            'Allgemein
            Me.Top = 20
            Me.Left = 20
            ' The main form, if one is set, is hidden while this form is shown.
            msgInfo.MainForm?.Hide()

            'LayoutLizenzAnforderungGUI
            With msgInfo
                Me.Text = .LanguageStrings.LicenseRequest1
                Me.frame_1.Text = .LanguageStrings.LicenseRequest2
                Me.lblcaption1.Text = .LanguageStrings.LicenseRequest3
                Me.lblcaption2.Text = .LanguageStrings.LicenseRequest4
                Me.frame_Lizenz.Text = .LanguageStrings.LicenseRequest5
                Me.optDemolizenz.Text = .LanguageStrings.LicenseRequest6
                Me.optZeitlichUnbegrenzte.Text = .LanguageStrings.LicenseRequest7
                Me.optZeitlichBegrenzte.Text = .LanguageStrings.LicenseRequest15
                Me.lblStreet.Text = .LanguageStrings.LicenseRequest16
                Me.lblZipCode.Text = .LanguageStrings.LicenseRequest17
                Me.lblOrderNumber.Text = .LanguageStrings.LicenseRequest8
                Me.tbx_Help.Text = .LanguageStrings.LicenseRequest9
                Me.butLizenzRequestErzeugen.Text = .LanguageStrings.LicenseRequest10
                Me.butEnd.Text = .LanguageStrings.LicenseRequest11
                Me.lblZusatzoptionen.Visible = If(.LanguageStrings.LicenseRequest12 = String.Empty, True, False)
                Me.Optionsliste.Visible = Me.lblZusatzoptionen.Visible
                Me.lblZusatzoptionen.Text = .LanguageStrings.LicenseRequest12
                Me.rbtSingle.Text = .LanguageStrings.LicenseRequest13
                Me.rbtFloating.Text = .LanguageStrings.LicenseRequest14
            End With
#End Region

#Region "Datenbasis eines Lizenz-Requests"
            ' LizenzArt drives the radio buttons below: 1 (or any value under 2) checks the demo
            ' option, 2 the unlimited option and 3 the time-limited option. The order-number label
            ' and type panel are shown only for 2 or 3.
            SelectionMethod = LicenseInformations.File.LizenzArt
            If LicenseInformations.File.ZusatzOption IsNot Nothing Then
                fileOptions = LicenseInformations.File.ZusatzOption
            End If
            ' The literal "Not used" marks an empty stored value, so such fields are left blank
            ' instead of being shown.
            If LicenseData.CustomerName <> "Not used" Then Me.txtKunde.Text = LicenseData.CustomerName
            If LicenseData.Street <> "Not used" Then Me.txtStreet.Text = LicenseData.Street
            If LicenseData.ZipCode <> "Not used" Then Me.txtZipCode.Text = LicenseData.ZipCode
            If LicenseData.Plant <> "Not used" Then Me.txtWerk.Text = LicenseData.Plant
            If LicenseData.OrderNumber <> "Not used" Then Me.txtOrderNumber.Text = LicenseData.OrderNumber
            ' Setting Checked raises the CheckedChanged handlers, which also adjust the
            ' order-number and type panel visibility.
            Me.optDemolizenz.Checked = If(SelectionMethod >= 2, False, True)
            Me.optZeitlichBegrenzte.Checked = If(SelectionMethod = 3, True, False)
            Me.optZeitlichUnbegrenzte.Checked = If(SelectionMethod = 2, True, False)
            Me.panType.Visible = If(SelectionMethod = 2 Or SelectionMethod = 3, True, False)
            Me.lblOrderNumber.Visible = If(SelectionMethod = 2 Or SelectionMethod = 3, True, False)
            Optionsliste.Items.Clear()
            ' If AdditionalOptions is Nothing, the null-conditional Count yields Nothing, the
            ' comparison is not true, and the list is hidden.
            Optionsliste.Visible = If(msgInfo.LanguageStrings.AdditionalOptions?.Count > 0, True, False)
            If Optionsliste.Visible Then
                If msgInfo.LanguageStrings.AdditionalOptions IsNot Nothing Then
                    For Each string_option In msgInfo.LanguageStrings.AdditionalOptions
                        ' Entries that are wrapped in braces are meant to stay out of the visible
                        ' list.
                        If Not string_option.StartsWith("{") AndAlso Not string_option.EndsWith("}") Then
                            Optionsliste.Items.Add(string_option)
                        End If
                    Next
                End If
                'Optionenliste dimmen
                For iL = 0 To fileOptions.Count - 1
                    ' Each stored option is a numeric index string; OptionItemExists checks that
                    ' the entry at that index is listed before the same index is selected here.
                    ' For example, a stored "1" selects list row 1.
                    If Optionsliste.Items.Count > iL Then
                        If OptionItemExists(Optionsliste, fileOptions(iL)) Then
                            Optionsliste.SetSelected(CInt(fileOptions(iL)), True)
                        End If
                    End If
                Next
                ' For this one software key, a third list entry is pre-selected when
                ' AdditionalInformationString converts to True. Text that CBool cannot convert
                ' throws outside the inner Try and ends Load in the outer Catch.
                If msgInfo.SoftwareCodeKey = 102206 Then 'Standardmäßige Auswahl der Promotion Lizenz
                    If msgInfo.AdditionalInformationString IsNot Nothing AndAlso msgInfo.AdditionalInformationString <> String.Empty AndAlso CBool(msgInfo.AdditionalInformationString) Then
                        Try
                            If Optionsliste.Items.Count > 2 Then
                                Optionsliste.SetSelected(2, True)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

            'Lizenz mit PC-DMIS EID?
            PcdVersions = Engine_PCDLRN.LORROTIX.Automation.RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions()
            ' Code keys 10/100 hide the EID panel and try to read the EID only from an already
            ' open window. Keys 20/200 select the EID list item, which shows the panel through
            ' SelectedValueChanged, and then read the EID with the privilege check. That happens
            ' only if registered versions exist and the item is found.
            Select Case msgInfo.CodeKeyForReadLicenseOrLicenseRequest
                Case 10, 100
                    'Request / Read Lizenz ohne PC-DMIS ID
                    PanPcdEid.Visible = False
                    HandlingPcdEid(False)
                Case 20, 200 'Planview PC-DMIS, PCD-WSPNT (Planview PC-DMIS)
                    'Lizenzerstellung oder Lizenz-anforderung, PC-DMIS EID
                    If PcdVersions.RegisterdVersions.Count > 0 Then
                        If SelectPcdmisItem(Optionsliste) Then 'PC-DMIS Optionsliste
                            HandlingPcdEid(True)
                        End If
                    End If
            End Select

            ' In debug mode the registered version names are logged joined by "; ".
            If msgInfo.DebugMode Then
                Dim REGversions = PcdVersions.RegisterdVersions.Select(Function(x) x.PCDMISVersionName).ToList
                WriteLogFile($"{sMethodName}: Registered PC-DMIS Versions = {String.Join("; ", REGversions)}")
            End If
#End Region

        Catch ex As Exception
            ' Any load error is written with its stack trace to the all-users settings folder.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, msgInfo.FolderAlleUserSettings, True)
        Finally
            ' Validate runs whether or not loading succeeded.
            Validate()
        End Try
    End Sub
    ''' <summary>
    ''' FileOption is taken as an index into the localized AdditionalOptions. The option is reported
    ''' present when the text at that index equals any list item. A non-numeric or out-of-range
    ''' index throws inside the loop and returns False.
    ''' </summary>
    Private Function OptionItemExists(OptionsListItems As ListBox, FileOption As String) As Boolean
        Try
            For Each optionsString As String In OptionsListItems.Items
                Try
                    If msgInfo.LanguageStrings.AdditionalOptions(CInt(FileOption)) = optionsString Then
                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try
            Next
            Return False
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, msgInfo.FolderAlleUserSettings, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Shows a warning naming the missing field, given as its label text, then moves focus to the
    ''' control so the user can fill it in.
    ''' </summary>
    Private Sub EntryMissed(descript As String, ctr As Control)
        Try
            Dim msg As String = String.Format("Information missing:{0}Not all the required informations are available!{1}<{2}>", vbNewLine, vbNewLine, descript)
            Dim msgTitle As String = DLLInfo
            MessageBox.Show(msg, msgTitle, _
                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                           MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ctr.Focus()

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub
#End Region

#Region "Control Event"
    ''' <summary>
    ''' Only the demo licence hides the order number and licence-type panel; unchecking it shows
    ''' them again.
    ''' </summary>
    Private Sub OptDemolizenz_CheckedChanged(sender As Object, e As EventArgs) Handles optDemolizenz.CheckedChanged
        Try
            If optDemolizenz.Checked = True Then
                txtOrderNumber.Visible = False
                lblOrderNumber.Visible = False
                panType.Visible = False
            Else
                txtOrderNumber.Visible = True
                lblOrderNumber.Visible = True
                panType.Visible = True
            End If

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Both time-limited and unlimited licences need an order number and a single/floating choice,
    ''' so these are shown.
    ''' </summary>
    Private Sub OptZeitlichBegrenzte_CheckedChanged(sender As Object, e As EventArgs) Handles optZeitlichBegrenzte.CheckedChanged
        Try
            txtOrderNumber.Visible = True
            lblOrderNumber.Visible = True
            panType.Visible = True

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

    Private Sub OptZeitlichUnbegrenzte_CheckedChanged(sender As Object, e As EventArgs) Handles optZeitlichUnbegrenzte.CheckedChanged
        Try
            txtOrderNumber.Visible = True
            lblOrderNumber.Visible = True
            panType.Visible = True

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the caption in step with the list's visibility and makes a column span the full list
    ''' width.
    ''' </summary>
    Private Sub Optionsliste_VisibleChanged(sender As Object, e As EventArgs) Handles Optionsliste.VisibleChanged
        Try
            lblZusatzoptionen.Visible = Optionsliste.Visible
            Optionsliste.ColumnWidth = Optionsliste.Width

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

    Private Sub BtGetPcdEid_Click(sender As Object, e As EventArgs) Handles BtGetPcdEid.Click
        HandlingPcdEid(True)
    End Sub
    ''' <summary>
    ''' Clears the EID box, then fills it from PcdmisEID. With checkEqualPrivileg the call depends
    ''' on EqualPrivileg for the named process; without it, it depends on WindowPcd returning a
    ''' value above 0. A filled box turns dark teal. An empty one turns red, and
    ''' PcdmisEidCantBeDetected is started on a background task so the UI is not blocked.
    ''' </summary>
    Private Sub HandlingPcdEid(checkEqualPrivileg As Boolean)
        Dim sMethodName As String = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            With TbPcdEid
                .Text = Nothing
                If checkEqualPrivileg Then
                    Dim b = Engine_PCDLRN.LORROTIX.WinAPI.EqualPrivileg("PCDLRN", True)
                    If b Then
                        .Text = PcdmisEID()
                    End If
                Else
                    If WindowPcd() > 0 Then
                        .Text = PcdmisEID()
                    End If
                End If
                If Not String.IsNullOrEmpty(.Text) Then
                    .BackColor = Color.FromArgb(31, 56, 63)
                Else
                    .BackColor = Color.Red
                    Task.Run(Sub() PcdmisEidCantBeDetected())
                End If
            End With

        Catch ex As Exception
            ' Errors here are shown to the user with the method name rather than written to the
            ' debug file.
            Dim msg As String = String.Format("<{0}>{1}{2}", sMethodName, vbNewLine, ex.Message)
            Dim msgTitle As String = DLLInfo
            MessageBox.Show(msg, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End Try
    End Sub

    ''' <summary>
    ''' The EID panel is shown only while the EID item is among the selected options.
    ''' </summary>
    Private Sub Optionsliste_SelectedValueChanged(sender As Object, e As EventArgs) Handles Optionsliste.SelectedValueChanged
        PanPcdEid.Visible = ShowPanel(Optionsliste)
    End Sub
    'Liste des optionalen Felder
    'Überprüfe ob Wert "PC-DMIS" selected ist. Wenn ja, return true
    Private Function ShowPanel(lb As ListBox) As Boolean
        Try
            Dim iCount = (From item In lb.SelectedItems _
                          Where item.ToString.Equals("PC-DMIS") _
                          Select item).ToArray.Count
            Return If(iCount > 0, True, False)
        Catch ex As Exception
        End Try
        Return False
    End Function
    'Direkte auswahl PC-DMIS Item -> SetSelected
    Private Function SelectPcdmisItem(ByVal lb As ListBox) As Boolean
        Try
            For i = 0 To lb.Items.Count - 1
                If lb.Items(i).ToString.Equals("PC-DMIS", StringComparison.InvariantCultureIgnoreCase) Then
                    lb.SetSelected(i, True)
                    Return True
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Required fields are checked in a fixed order: customer, street, plant, and the order number
    ''' for the non-demo licences. The first gap shows a message and aborts; the zip code is not
    ''' required. The local msgInfo shadows the field with a fresh read of the same shared property.
    ''' </summary>
    Private Sub ButLizenzRequestErzeugen_Click(sender As Object, e As EventArgs) Handles butLizenzRequestErzeugen.Click
        Try
            Dim msgInfo As MSGBoxComments_ApplicationInformations = MSGBoxComments_ApplicationInformations_LanguageStrings
            'Arbeit mit der Datenbasis (LicensedData)
            If Me.txtKunde.Text = "" Then
                EntryMissed(lblcaption1.Text, txtKunde)
                Exit Sub
            End If
            If Me.txtStreet.Text = "" Then
                EntryMissed(lblStreet.Text, txtStreet)
                Exit Sub
            End If
            If Me.txtWerk.Text = "" Then
                EntryMissed(lblcaption2.Text, txtWerk)
                Exit Sub
            End If
            If Me.optZeitlichUnbegrenzte.Checked = True And Me.txtOrderNumber.Text = "" Then
                EntryMissed(lblOrderNumber.Text, txtOrderNumber)
                Exit Sub
            End If
            If Me.optZeitlichBegrenzte.Checked = True And Me.txtOrderNumber.Text = "" Then
                EntryMissed(lblOrderNumber.Text, txtOrderNumber)
                Exit Sub
            End If
            Select Case msgInfo.CodeKeyForReadLicenseOrLicenseRequest
                ' Key 200 needs a non-empty EID while its panel is visible. The portlock ID then
                ' comes from ProductKey. All other keys use DongleID, plus an LMS string when the
                ' external application object exists.
                Case 200 'Lizenzanforderung mit PC-DMIS EID
                    If PanPcdEid.Visible AndAlso String.IsNullOrEmpty(TbPcdEid.Text) Then
                        EntryMissed(LblPcdEid.Text, TbPcdEid)
                        Exit Sub
                    Else
                        LicenseInformations.Hardware.PortlockID = ProductKey(Nothing)
                    End If
                Case Else 'Lizenzanforderung
                    LicenseInformations.Hardware.PortlockID = DongleID(msgInfo.FolderAlleUserSettings, Nothing)
                    If PCD.App IsNot Nothing Then
                        LicenseInformations.Hardware.PortlockIDLMS = GetLMSString()
                    End If
            End Select

            With LicenseData
                Select Case msgInfo.CodeKeyForReadLicenseOrLicenseRequest
                    ' For keys 20/200 the portlock ID wins and the LMS string is the fallback. For
                    ' other keys a non-empty LMS string wins. Key 20 took the DongleID branch
                    ' above but uses this preference.
                    Case 20, 200 'Lizenzanforderung PC-DMIS mit PC-DMIS EID
                        If Not String.IsNullOrEmpty(LicenseInformations.Hardware.PortlockID) Then
                            .DongleID = LicenseInformations.Hardware.PortlockID
                        Else
                            .DongleID = LicenseInformations.Hardware.PortlockIDLMS
                        End If
                    Case Else
                        If LicenseInformations.Hardware.PortlockIDLMS Is Nothing Then
                            .DongleID = LicenseInformations.Hardware.PortlockID
                        ElseIf String.IsNullOrEmpty(LicenseInformations.Hardware.PortlockIDLMS) Then
                            .DongleID = LicenseInformations.Hardware.PortlockID
                        Else
                            .DongleID = LicenseInformations.Hardware.PortlockIDLMS
                        End If
                End Select
                .OrderNumber = Me.txtOrderNumber.Text
                ' Select Case True runs the first branch whose option is checked. Type becomes "2"
                ' for unlimited, "3" for limited and "1" for demo. UnlimitedType is "1" for
                ' single, "2" for floating and "0" for demo. It stays unset if neither single nor
                ' floating is checked.
                Select Case True
                    Case Me.optZeitlichUnbegrenzte.Checked
                        .ExpiryDate = "unbegrenzt"
                        .Type = "2"
                        Select Case True
                            Case Me.rbtSingle.Checked
                                .UnlimitedType = "1"
                            Case Me.rbtFloating.Checked
                                .UnlimitedType = "2"
                        End Select
                    Case Me.optZeitlichBegrenzte.Checked
                        ' The limited-licence expiry is today's date as day.month.year with day
                        ' and month zero-padded, so day 5 becomes "05".
                        .ExpiryDate = Today.Day.ToString.PadLeft(2, "0"c) & "." _
                                      & Today.Month.ToString.PadLeft(2, "0"c) & "." _
                                      & Today.Year
                        .Type = "3"
                        Select Case True
                            Case Me.rbtSingle.Checked
                                .UnlimitedType = "1"
                            Case Me.rbtFloating.Checked
                                .UnlimitedType = "2"
                        End Select
                    Case Me.optDemolizenz.Checked
                        .ExpiryDate = ""
                        .Type = "1"
                        .UnlimitedType = "0"
                End Select
                .SoftwareKey = msgInfo.SoftwareCodeKey.ToString
                .Version = msgInfo.ApplicationMajorVersion.ToString
                .Volume = "1"
                .CustomerName = Me.txtKunde.Text
                .Street = Me.txtStreet.Text
                .ZipCode = Me.txtZipCode.Text
                .Plant = Me.txtWerk.Text

                'Auswahl der Zusatzmodule --> Optionsliste
                .AdditionalOptions = New List(Of String)
                For iSelectedItems = 0 To Optionsliste.SelectedItems.Count - 1
                    For iItems = 0 To Optionsliste.Items.Count - 1
                        If Optionsliste.Items(iItems).ToString = Optionsliste.SelectedItems(iSelectedItems).ToString Then
                            LicenseData.AdditionalOptions.Add(iItems.ToString)
                        End If
                    Next
                Next
            End With
            ' For key 200 the portlock ID is passed through CryptCaesar and the result to
            ' WriteRegKey; neither return value is used.
            If msgInfo.CodeKeyForReadLicenseOrLicenseRequest = 200 Then
                Dim b = CryptCaesar(LicenseInformations.Hardware.PortlockID)
                Dim b1 = WriteRegKey(b)
            End If
            ' The request file is created before the form closes; a failure inside
            ' CreateLicenseRequest is handled there, and the form still closes.
            CreateLicenseRequest()
            Close()

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub
#End Region

#Region "License_Request"
    ''' <summary>
    ''' Writes the request to a fixed subfolder of the common documents folder. The file name is the
    ''' licence file's base name plus "Request.dat", so "Lic.lic" gives "LicRequest.dat". An
    ''' existing file is deleted first. Afterwards the folder is opened in the shell and a success
    ''' message is shown.
    ''' </summary>
    Private Sub CreateLicenseRequest()
        Dim sMethodName As String = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim appInfo = MSGBoxComments_ApplicationInformations_LanguageStrings
            Dim foldername As String = String.Format("{0}\Contoso\", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments))
            Dim filename As String = String.Format("{0}Request.dat", Path.GetFileNameWithoutExtension(MSGBoxComments_ApplicationInformations_LanguageStrings.LicenseOrLicenseRequestFile))
            Dim filepath As String = Path.Combine(foldername, filename)

            'Directory
            If Not Directory.Exists(foldername) Then
                Directory.CreateDirectory(foldername)
            End If

            'existing File delete
            If File.Exists(filepath) Then
                File.Delete(filepath)
            End If

            If PcdVersions Is Nothing Then
                PcdVersions = Engine_PCDLRN.LORROTIX.Automation.RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions()
            End If

            ' Version names go into the log block. If the external application is open and its
            ' version is registered, that version is moved to the front of the list.
            Dim REGversions = PcdVersions.RegisterdVersions.Select(Function(x) x.PCDMISVersionName).ToList


            'PCD Version, wenn open Anwenung "PCDLRN"
            Dim pcdVersionName As String
            If APPOpen(msgInfo.FolderAlleUserSettings, "PCDLRN") Then
                pcdVersionName = PCD.App?.VersionString
                If REGversions.Count > 0 AndAlso
                    Not String.IsNullOrEmpty(pcdVersionName) Then
                    If REGversions.Contains(pcdVersionName) Then
                        REGversions.Remove(pcdVersionName)
                        REGversions.Insert(0, pcdVersionName)
                    End If
                End If
            End If

            Dim sStartInfo As String = "Software Lizenzanfrage NET Version"
            Dim sRequest As String = String.Empty

            With LicenseInformations
                ' Every field is padded to 50 characters so each record line has a uniform width;
                ' longer values stay unshortened because PadRight never truncates.
                .sLizenzAnfrageStartInfo = sStartInfo.PadRight(50, " "c)
                .sSoftwareschluessel = LicenseData.SoftwareKey.PadRight(50, " "c)
                .sDongleID = LicenseData.DongleID.PadRight(50, " "c)
                .sOrderNumber = LicenseData.OrderNumber.PadRight(50, " "c)
                .sLizenzVersion = LicenseData.Version.PadRight(50, " "c)
                'Lizenzart und  Lizenztyp
                LicenseData.Type &= "|" & LicenseData.UnlimitedType
                .sLizenzArt = LicenseData.Type.PadRight(50, " "c)
                .sLizenzUmfang = LicenseData.Volume.PadRight(50, " "c)
                .sAblaufdatum = LicenseData.ExpiryDate.PadRight(50, " "c)
                .sKundenname = LicenseData.CustomerName.PadRight(50, " "c)
                .sWerk = LicenseData.Plant.PadRight(50, " "c)
                ' The street field carries a "|>" prefix inside its 50 characters.
                .sStreet = String.Concat("|>", LicenseData.Street).PadRight(50, " "c)
                .sZipCode = LicenseData.ZipCode.PadRight(50, " "c)
                .sZusatzOption = New List(Of String)
                For key = 0 To LicenseData.AdditionalOptions.Count - 1
                    .sZusatzOption.Add(LicenseData.AdditionalOptions(key).PadRight(50, " "c))
                Next

                ' Log lines are built from the portlock ID, the EID text, the newly chosen
                ' options, the options from the existing file and the ordered version list; they
                ' are appended after the option lines.
                .LogInfo = LicenseLogInformations(LicenseInformations.Hardware.PortlockID, TbPcdEid.Text, .sZusatzOption, .File.ZusatzOption, REGversions)

                ' Field order in the record is fixed: start info, software key, dongle ID, order
                ' number, version, type, volume, expiry, customer, plant, street and zip code.
                ' Then come one line per option and one per log entry, each separated by a
                ' carriage return.
                sRequest = .sLizenzAnfrageStartInfo
                sRequest &= vbCr & .sSoftwareschluessel
                sRequest &= vbCr & .sDongleID
                sRequest &= vbCr & .sOrderNumber
                sRequest &= vbCr & .sLizenzVersion
                sRequest &= vbCr & .sLizenzArt
                sRequest &= vbCr & .sLizenzUmfang
                sRequest &= vbCr & .sAblaufdatum
                sRequest &= vbCr & .sKundenname
                sRequest &= vbCr & .sWerk
                sRequest &= vbCr & .sStreet
                sRequest &= vbCr & .sZipCode

                For key = 0 To .sZusatzOption.Count - 1
                    sRequest &= vbCr & .sZusatzOption(key)
                Next

                If LicenseInformations.LogInfo?.Count > 0 Then
                    For Each text In LicenseInformations.LogInfo
                        Dim txt As String = text.PadRight(50, " "c)
                        sRequest &= vbCr & txt
                    Next
                End If

                ' The finished record and the target path are handed to DecodeFile, which produces
                ' the file on disk.
                DecodeFile(sRequest, filepath)
            End With

            'open windows explorer
            Process.Start(New ProcessStartInfo() With {.UseShellExecute = True, .FileName = foldername})
            'Message to user
            Dim msg As String = String.Format("License request successfully created{0}<{1}>", vbNewLine, filepath)
            Dim msgTitle As String = DLLInfo
            MessageBox.Show(msg, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

        Catch ex As UnauthorizedAccessException
            ' Missing write rights on the folder or file are reported to the user directly; other
            ' errors go to the debug file.
            Dim msg As String = String.Format("<{0}>{1}{2}", sMethodName, vbNewLine, ex.Message)
            Dim msgTitle As String = DLLInfo
            MessageBox.Show(msg, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then
                WriteLogFile($"{sMethodName}: Error writing license request file")
            End If
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
    End Sub

#End Region

End Class
