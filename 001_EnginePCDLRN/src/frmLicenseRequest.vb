' Collects customer and license details, validates them and writes a license request file for this
' application, which it then opens in Explorer. On load, the form localizes its captions and fills
' its fields from the current license data and license file. It also reads the PC-DMIS EID
' according to the license code key. On the create button, the inputs are checked, a hardware or
' product key is resolved, a LicenseInfos record is built, and CreateLicenseRequest pads each
' field to 50 characters and joins them with CR separators. The result goes to a temporary file
' that replaces the target file.
#Region "Imports"
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Engine_PCDLRN.LORROTIX
Imports License

#End Region

Public Class FrmLicenseRequest

#Region "Class variables"
    ''' <summary>
    ''' Option indexes taken from the existing license file, kept as strings; starts as an empty
    ''' list so PopulateOptions gets a list even when the file has none.
    ''' </summary>
    Private fileOptions As List(Of String)

    ''' <summary>
    ''' Application and language settings, set once in the Load handler and read by
    ''' SortedPcdVersions, so the form must be loaded before that method runs.
    ''' </summary>
    Private msgInfo As MSGBoxComments_ApplicationInformations

    ''' <summary>
    ''' Registered PC-DMIS versions, created on load; CreateLicenseRequest recreates it if it is
    ''' still Nothing, because SortedPcdVersions dereferences it.
    ''' </summary>
    Private PcdVersions As LORROTIX.Automation.RegisteredPcdlrnVersions

#End Region

#Region "Constructor"
    Public Sub New()

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

#End Region

#Region "Form events"

    ''' <summary>
    ''' Fills the form in a fixed order: theme and captions, then license type and options, then the
    ''' EID panel by code key. Any exception is logged with its stack trace and skips the remaining
    ''' steps.
    ''' </summary>
    Private Sub FrmLicenseRequestLoad(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            fileOptions = New List(Of String)()

            msgInfo = MSGBoxComments_ApplicationInformations_LanguageStrings

            ' A layout of None from the settings falls back to Stretch so the logo is always
            ' scaled into the picture box.
            PictureBoxLogo.BackgroundImageLayout = If(msgInfo.LogoImageLayout <> ImageLayout.None, msgInfo.LogoImageLayout, ImageLayout.Stretch)

            WindowTheme(Me, msgInfo, PictureBoxLogo)
            Top = 20
            Left = 20
            ' Hide the main form
            msgInfo.MainForm?.Hide()

            Dim licenseType As Integer

            With msgInfo

                ' Initialize all the form labels
                Text = .LanguageStrings.LicenseRequest1

                frame_1.Text = .LanguageStrings.LicenseRequest2
                lblcaption1.Text = .LanguageStrings.LicenseRequest3
                lblcaption2.Text = .LanguageStrings.LicenseRequest4

                frame_Lizenz.Text = .LanguageStrings.LicenseRequest5
                optDemolizenz.Text = .LanguageStrings.LicenseRequest6
                optZeitlichUnbegrenzte.Text = .LanguageStrings.LicenseRequest7
                optZeitlichBegrenzte.Text = .LanguageStrings.LicenseRequest15

                lblStreet.Text = .LanguageStrings.LicenseRequest16
                lblZipCode.Text = .LanguageStrings.LicenseRequest17

                lblOrderNumber.Text = .LanguageStrings.LicenseRequest8

                tbx_Help.Text = .LanguageStrings.LicenseRequest9

                butLizenzRequestErzeugen.Text = .LanguageStrings.LicenseRequest10
                butEnd.Text = .LanguageStrings.LicenseRequest11

                lblZusatzoptionen.Visible = .LanguageStrings.LicenseRequest12 = String.Empty
                Optionsliste.Visible = lblZusatzoptionen.Visible

                lblZusatzoptionen.Text = .LanguageStrings.LicenseRequest12

                rbtSingle.Text = .LanguageStrings.LicenseRequest13
                rbtFloating.Text = .LanguageStrings.LicenseRequest14

                ' The stored type picks the radio button further down: below 2 is demo, 2 is
                ' unlimited, 3 is limited; any other value leaves all three unchecked.
                licenseType = LicenseInformations.File.LizenzArt

                If LicenseInformations.File.ZusatzOption IsNot Nothing Then
                    fileOptions = LicenseInformations.File.ZusatzOption
                End If

                ' The placeholder "Not used" is never copied into a text box, so those fields stay
                ' empty and the create button's checks ask the operator for them.
                If LicenseData.CustomerName <> "Not used" Then
                    txtKunde.Text = LicenseData.CustomerName
                End If
                If LicenseData.Street <> "Not used" Then txtStreet.Text = LicenseData.Street
                If LicenseData.ZipCode <> "Not used" Then txtZipCode.Text = LicenseData.ZipCode
                If LicenseData.Plant <> "Not used" Then txtWerk.Text = LicenseData.Plant
                If LicenseData.OrderNumber <> "Not used" Then txtOrderNumber.Text = LicenseData.OrderNumber
            End With

            optDemolizenz.Checked = licenseType < 2
            optZeitlichBegrenzte.Checked = licenseType = 3
            optZeitlichUnbegrenzte.Checked = licenseType = 2
            ' Called explicitly because setting Checked to False on an already unchecked button
            ' raises no CheckedChanged, so the order number and single/floating panel could
            ' otherwise keep their designer visibility.
            UpdateLicenseTypeVisibility()
            PopulateOptions(msgInfo.LanguageStrings.AdditionalOptions, fileOptions)
            ' For this one software code key, an AdditionalInformationString that converts to True
            ' preselects option index 2. A string CBool cannot convert throws and lands in the
            ' Catch block.
            If msgInfo.SoftwareCodeKey = 102206 AndAlso
               Not String.IsNullOrEmpty(msgInfo.AdditionalInformationString) AndAlso
               CBool(msgInfo.AdditionalInformationString) Then
                SelectLicenseOption(2)
            End If

            PcdVersions = LORROTIX.Automation.RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions()

            ' Codes 10 and 100 hide the EID panel and read the EID only from an open PC-DMIS
            ' window. Codes 20 and 200 select the PC-DMIS option when versions are registered;
            ' that selection shows the panel through SelectedValueChanged, then the EID is read
            ' with the privilege check. Other codes leave the panel unchanged.
            Select Case msgInfo.CodeKeyForReadLicenseOrLicenseRequest
                Case 10, 100
                    PanPcdEid.Visible = False
                    HandlingPcdEid(False)
                Case 20, 200
                    If PcdVersions.RegisterdVersions.Count > 0 Then
                        If SelectPcdmisItem(Optionsliste) Then
                            HandlingPcdEid(True)
                        End If
                    End If
            End Select

            If msgInfo.DebugMode Then
                ' The running PC-DMIS version, if any, is listed first in this log line.
                Dim vs As List(Of String) = SortedPcdVersions()
                WriteLogFile($"{NameOf(FrmLicenseRequestLoad)}: Registered PC-DMIS Versions = {String.Join("; ", vs)}")
            End If

        Catch exc As Exception
            DebugdateiSchreibenUndSchliessen(exc.StackTrace, msgInfo.FolderAlleUserSettings, True)
        Finally
            ' Runs even after an exception, so validation of the focused control still happens
            ' once the form is loaded.
            Validate()
        End Try

    End Sub

#End Region


#Region "Algo functions"

    ''' <summary>
    ''' Rebuilds the option list between BeginUpdate and EndUpdate so the list box redraws once.
    ''' Each item remembers its position in options, which stays correct even when some captions are
    ''' skipped.
    ''' </summary>
    Private Sub PopulateOptions(ByVal options As List(Of String),
                                ByVal selectedOptions As List(Of String))
        Optionsliste.BeginUpdate()
        Try
            Optionsliste.Items.Clear()
            If options IsNot Nothing Then
                For i As Integer = 0 To options.Count - 1
                    Dim caption As String = options _
                                         (i)
                    ' A Nothing caption aborts the whole load through the caller's Catch instead
                    ' of leaving a hole in the index numbering.
                    If caption Is Nothing Then
                        Throw New InvalidDataException(
                            $"Missing caption for license option {i}.")
                    End If

                    ' Captions that start with "{" or end with "}" are not shown, but i still
                    ' counts them. For options {"A", "{x}", "B"} the list holds A with index 0 and
                    ' B with index 2.
                    If Not caption.StartsWith("{") AndAlso
                       Not caption.EndsWith("}") Then
                        Optionsliste.Items.Add(
                            New LicenseOptionItem(i, caption))
                    End If
                Next
            End If

            If selectedOptions IsNot Nothing Then
                For Each s As String In selectedOptions
                    Dim index As Integer
                    ' Only invariant integers within the options range are applied; anything else
                    ' is logged and skipped, so a bad entry in the license file does not stop the
                    ' load.
                    If Integer.TryParse(s,
                                        NumberStyles.Integer,
                                        CultureInfo.InvariantCulture,
                                        index) AndAlso
                       options IsNot Nothing AndAlso
                       index >= 0 AndAlso
                       index < options.Count Then
                        SelectLicenseOption(index)
                    Else
                        WriteLogFile($"{NameOf(PopulateOptions)}: Invalid license option index <{s}>.")
                    End If
                Next
            End If

            ' Hiding an empty list raises VisibleChanged, which also hides its label.
            Optionsliste.Visible = (Optionsliste.Items _
                                    .Count > 0)
        Finally
            Optionsliste.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the item by its stored option index, not by its list row. With the example above,
    ''' index 2 selects row 1. An index whose caption was skipped selects nothing, and only the
    ''' first match is selected.
    ''' </summary>
    Private Sub SelectLicenseOption(ByVal index As Integer)
        For i As Integer = 0 To Optionsliste.Items.Count - 1
            If (CType(Optionsliste.Items(i),
                      LicenseOptionItem)).Index =
               index Then
                Optionsliste _
                .SetSelected(i, True)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tells the operator which entry is missing, using the caption of that entry, then moves focus
    ''' to the control that needs input. Display errors are only logged.
    ''' </summary>
    Private Sub EntryMissed(ByVal descript As String,
                            ByVal ctr As Control)
        Try
            Dim message As String = ("Information missing:" & vbNewLine &
                                     "Not all the required informations are available!" & vbNewLine &
                                     $"<{descript}>")
            MessageBox.Show(message, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ctr.Focus()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub


    ''' <summary>
    ''' One handler for all three license type buttons keeps the dependent controls in step with the
    ''' current choice.
    ''' </summary>
    Private Sub LicenseType_CheckedChanged(sender As Object, e As EventArgs) _
                Handles optZeitlichBegrenzte.CheckedChanged,
                        optZeitlichUnbegrenzte.CheckedChanged,
                        optDemolizenz.CheckedChanged
        UpdateLicenseTypeVisibility()
    End Sub

    ''' <summary>
    ''' The order number and the single/floating panel apply only to limited and unlimited licenses;
    ''' for demo or no choice they are hidden, and the create button does not check them.
    ''' </summary>
    Private Sub UpdateLicenseTypeVisibility()
        Dim temp As Boolean = optZeitlichBegrenzte.Checked _
                              OrElse
                              optZeitlichUnbegrenzte.Checked
        txtOrderNumber.Visible = temp
        lblOrderNumber.Visible = temp
        panType.Visible = temp
    End Sub

    Private Sub Optionsliste_VisibleChanged(sender As Object, e As EventArgs) _
                Handles Optionsliste.VisibleChanged
        Try
            lblZusatzoptionen.Visible = Optionsliste.Visible
            ' Sets the column width to the full list width, so a multi-column list shows one
            ' column per visible width.
            Optionsliste.ColumnWidth = Optionsliste.Width
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

    Private Sub BtGetPcdEid_Click(sender As Object, e As EventArgs) Handles BtGetPcdEid.Click
        HandlingPcdEid(True)
    End Sub

    ''' <summary>
    ''' Fills TbPcdEid with the PC-DMIS EID. checkEqualPrivileg True reads it only when
    ''' WinAPI.EqualPrivileg("PCDLRN", True) returns True; False reads it only when WindowPcd()
    ''' returns a positive value. Errors are shown in a message box headed with this method's name.
    ''' </summary>
    Private Sub HandlingPcdEid(ByVal checkEqualPrivileg As Boolean)
        Try
            Dim tb As TextBox = TbPcdEid
            ' Cleared first so the empty check below reflects this call and not an earlier one.
            tb.Text = String.Empty
            If checkEqualPrivileg Then
                If WinAPI.EqualPrivileg("PCDLRN", True) Then
                    tb.Text = PcdmisEID()
                End If
            Else
                If WindowPcd() > 0 Then
                    tb.Text = PcdmisEID()
                End If
            End If
            If Not String.IsNullOrEmpty(tb.Text) Then
                tb.BackColor = Color.FromArgb(31,
                                              56,
                                              63)
            Else
                tb.BackColor = Color.Red
                ' Posted with BeginInvoke so the notice runs after the current event, for example
                ' after Load has finished. Because it runs later, it checks again that the form is
                ' alive and the box is still empty.
                BeginInvoke(New MethodInvoker(Sub()
                                                  If Not IsDisposed AndAlso
                                                     Not Disposing AndAlso
                                                     String.IsNullOrWhiteSpace(
                                                         tb.Text) Then
                                                      PcdmisEidCantBeDetected()
                                                  End If
                                              End Sub))
            End If
        Catch ex As Exception
            Dim msg As String = ($"<{NameOf(HandlingPcdEid)}>{vbNewLine}" &
                                 $"{ex.Message}")
            MessageBox.Show(msg, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End Try
    End Sub

    Private Sub Optionsliste_SelectedValueChanged(sender As Object, e As EventArgs) _
                Handles Optionsliste.SelectedValueChanged
        ' The EID panel is shown whenever any selected option is the PC-DMIS one.
        PanPcdEid.Visible = ShowPanel(Optionsliste)
    End Sub


    ''' <summary>
    ''' Compares each selected item's ToString, which is the option caption, with "PC-DMIS",
    ''' ignoring case.
    ''' </summary>
    Private Function ShowPanel(lb As ListBox) As Boolean
        For Each itm In lb.SelectedItems
            If String.Equals(itm.ToString,
                             "PC-DMIS",
                             StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Selects the first item whose caption is "PC-DMIS", ignoring case, and reports whether one
    ''' was found; this selection also raises SelectedValueChanged.
    ''' </summary>
    Private Function SelectPcdmisItem(lb As ListBox) As Boolean
        For i = 0 To lb.Items.Count - 1
            If String.Equals(lb.Items(i).ToString,
                             "PC-DMIS",
                             StringComparison.OrdinalIgnoreCase) Then
                lb.SetSelected(i,
                               True)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The checks run in a fixed order and the first failure shows a hint and returns: customer,
    ''' plant, order number (limited licenses only), license type, and single or floating for
    ''' non-demo licenses.
    ''' </summary>
    Private Sub ButLizenzRequestErzeugen_Click(sender As Object,
                                               e As EventArgs) _
                Handles butLizenzRequestErzeugen.Click
        Try
            Dim lngStr As MSGBoxComments_ApplicationInformations = MSGBoxComments_ApplicationInformations_LanguageStrings

            'Do some checks first.
            If String.IsNullOrWhiteSpace(txtKunde.Text) _
                Then
                'Give the operator a hint.
                EntryMissed(lblcaption1.Text,
                            txtKunde)
                Return
            End If
            If String.IsNullOrWhiteSpace(txtWerk.Text) _
                Then
                'Give the operator a hint.
                EntryMissed(lblcaption2.Text,
                            txtWerk)
                Return
            End If
            If optZeitlichBegrenzte.Checked AndAlso String.IsNullOrWhiteSpace(txtOrderNumber.Text) Then
                'Give the operator a hint.
                EntryMissed(lblOrderNumber.Text,
                            txtOrderNumber)
                Return
            End If
            If Not optZeitlichUnbegrenzte.Checked _
               AndAlso Not optZeitlichBegrenzte.Checked _
               AndAlso Not optDemolizenz.Checked _
                Then
                'Give the operator a hint.
                EntryMissed(frame_Lizenz.Text,
                            optDemolizenz)
                Return
            End If
            If Not optDemolizenz.Checked _
               AndAlso Not rbtSingle.Checked _
               AndAlso Not rbtFloating.Checked _
                Then
                'Give the operator a hint.
                EntryMissed(frame_Lizenz.Text,
                            rbtSingle)
                Return
            End If

            ' Only code key 200 uses a product key; code 20, like 10 and 100, takes the dongle
            ' branch.
            Dim useProductKey As Boolean = (lngStr.CodeKeyForReadLicenseOrLicenseRequest = 200)
            If useProductKey Then

                ' With the EID panel visible an EID is required. Without it, an empty product key
                ' throws, and the outer Catch logs the exception.
                If PanPcdEid.Visible AndAlso String.IsNullOrWhiteSpace(TbPcdEid.Text) Then
                    'Give the operator a hint.
                    EntryMissed(LblPcdEid.Text, TbPcdEid)
                    Return
                Else
                    LicenseInformations.Hardware.PortlockID = ProductKey(Nothing)
                    If String.IsNullOrWhiteSpace(LicenseInformations.Hardware.PortlockID) Then
                        Throw New InvalidOperationException("The product key could not be determined.")
                    End If
                End If

            Else
                LicenseInformations.Hardware.PortlockID = DongleID(lngStr.FolderAlleUserSettings, Nothing)
                ' The LMS string is read only while a PC-DMIS application object exists; otherwise
                ' it is set to Nothing.
                LicenseInformations.Hardware.PortlockIDLMS = If(PCD.App IsNot Nothing, GetLMSString(), Nothing)
            End If

            Dim ld As LicenseInfos = BuildLicenseRequestData(lngStr, LicenseInformations.Hardware)
            If String.IsNullOrWhiteSpace(ld.DongleID) Then
                ' The request needs some hardware ID; without one the exception is logged and the
                ' form stays open.
                Throw New InvalidOperationException("No hardware ID is available for the license request.")
            ElseIf useProductKey AndAlso
                   Not WriteRegKey(CryptCaesar(LicenseInformations.Hardware.PortlockID)) Then
                Return
            End If

            ' LicenseData is replaced only after every check has passed, so CreateLicenseRequest
            ' reads these values.
            LicenseData = ld
            If CreateLicenseRequest() Then
                ' The form closes only when the request file was written; on failure it stays open
                ' for another try.
                Close()
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.ToString(), MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request values from the form and the hardware IDs. The ID preference depends on
    ''' the code key, and the type fields depend on which license button is checked.
    ''' </summary>
    Private Function BuildLicenseRequestData(lngStr As MSGBoxComments_ApplicationInformations,
                                             hardware As HardwareInfos) As LicenseInfos
        Dim result As LicenseInfos = LicenseData

        Select Case lngStr.CodeKeyForReadLicenseOrLicenseRequest
            ' Codes 20 and 200 prefer PortlockID and fall back to PortlockIDLMS; every other code
            ' prefers the LMS string and falls back to PortlockID.
            Case 20, 200
                result.DongleID = If(Not String.IsNullOrWhiteSpace(hardware.PortlockID),
                                     hardware.PortlockID,
                                     hardware.PortlockIDLMS)
            Case Else
                result.DongleID = If(Not String.IsNullOrWhiteSpace(hardware.PortlockIDLMS),
                                     hardware.PortlockIDLMS,
                                     hardware.PortlockID)
        End Select

        ' Unlimited gives Type "2" and expiry "unbegrenzt". Limited gives Type "3" and today's
        ' date as dd.MM.yyyy. UnlimitedType is "1" for single and "2" otherwise.
        If optZeitlichUnbegrenzte.Checked OrElse
           optZeitlichBegrenzte.Checked Then
            result.Type = If(optZeitlichUnbegrenzte.Checked, "2", "3")
            result.ExpiryDate = If(optZeitlichUnbegrenzte.Checked,
                                   "unbegrenzt",
                                   Today.ToString("dd.MM.yyyy",
                                                  CultureInfo.InvariantCulture))
            'For both types unlimited and limited a version with or without floating license can be used
            result.UnlimitedType = If(rbtSingle.Checked, "1", "2")
        Else
            ' Demo requests get Type "1", UnlimitedType "0" and an empty expiry.
            result.ExpiryDate = String.Empty
            result.Type = "1"
            result.UnlimitedType = "0"
        End If

        result.OrderNumber = txtOrderNumber.Text
        result.SoftwareKey = lngStr.SoftwareCodeKey.ToString()
        result.Version = lngStr.ApplicationMajorVersion.ToString()
        result.Volume = "1"

        result.CustomerName = txtKunde.Text
        result.Street = txtStreet.Text
        result.ZipCode = txtZipCode.Text
        result.Plant = txtWerk.Text

        ' Stores the original option indexes as invariant strings, not list rows. Selecting A and
        ' B from the earlier example gives "0" and "2".
        result.AdditionalOptions = New List(Of String)(Optionsliste.SelectedIndices.Count)
        For Each item In Optionsliste.SelectedItems
            Dim index As LicenseOptionItem = CType(item,
                                                    LicenseOptionItem)
            result.AdditionalOptions.Add(index.Index.ToString(CultureInfo.InvariantCulture))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Writes the request file and returns True after showing the success message. It returns False
    ''' after logging, without opening the folder, when any step up to the file move fails.
    ''' </summary>
    Private Function CreateLicenseRequest() As Boolean
        Dim lngStr As MSGBoxComments_ApplicationInformations = MSGBoxComments_ApplicationInformations_LanguageStrings
        Dim tempDatFile As String = Nothing
        Dim folder As String
        Dim licenseRequestFile As String
        Try
            ' Target folder is the Vendor folder under the common documents folder; it is created
            ' below if missing.
            folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments),
                                  "Vendor")

            Dim fileNameRoot As String = Path.GetFileNameWithoutExtension(lngStr.LicenseOrLicenseRequestFile)
            Dim eid As String = TbPcdEid.Text
            ' The part of the EID before its first dash is appended to the file name. A root of
            ' "App" and EID "ABC-123" give "AppRequest_ABC.dat"; an empty EID gives
            ' "AppRequest.dat".
            Dim ecidPostFix As String = String.Empty
            If Not String.IsNullOrWhiteSpace(eid) Then
                Dim indexOfDash As Integer = eid.IndexOf("-"c)
                ecidPostFix = "_" & If(indexOfDash >= 0, eid.Substring(0, indexOfDash), eid)
            End If
            licenseRequestFile = Path.Combine(folder, $"{fileNameRoot}Request{ecidPostFix}.dat")

            If PcdVersions Is Nothing Then
                PcdVersions = CType(
                                  LORROTIX.Automation.RegisteredPcdlrnVersions.
                CreateRegisteredPcdlrnVersions,
                                  LORROTIX.Automation.RegisteredPcdlrnVersions)
            End If
            Dim vs As List(Of String) = SortedPcdVersions()

            With LicenseInformations
                ' Adding submitted license request informations.
                .sLizenzAnfrageStartInfo = "Software Lizenzanfrage NET Version".PadRight(50, " "c)
                .sSoftwareschluessel = LicenseData.SoftwareKey.PadRight(50, " "c)
                .sDongleID = LicenseData.DongleID.PadRight(50, " "c)
                .sOrderNumber = LicenseData.OrderNumber.PadRight(50, " "c)
                .sLizenzVersion = LicenseData.Version.PadRight(50, " "c)
                ' Type and subtype are joined with a pipe, for example "3|1" for a limited single
                ' license.
                .sLizenzArt = ($"{LicenseData.Type}|{LicenseData.UnlimitedType}").PadRight(50, " "c)
                .sLizenzUmfang = LicenseData.Volume.PadRight(50, " "c)
                .sAblaufdatum = LicenseData.ExpiryDate.PadRight(50, " "c)
                .sKundenname = LicenseData.CustomerName.PadRight(50, " "c)
                .sWerk = LicenseData.Plant.PadRight(50, " "c)
                ' The street value gets a "|>" prefix before padding.
                .sStreet = ("|>" & LicenseData.Street).PadRight(50, " "c)
                .sZipCode = LicenseData.ZipCode.PadRight(50, " "c)
                .sZusatzOption = New List(Of String)(LicenseData.AdditionalOptions.Count)
                For Each item As String In LicenseData.AdditionalOptions
                    .sZusatzOption.Add(item.PadRight(50, " "c))
                Next

                ' Adds log lines built from the hardware ID, EID, chosen and previous options and
                ' the sorted PC-DMIS versions; BuildLicenseRequestText appends them after the
                ' options.
                .LogInfo = LicenseLogInformations(.Hardware.PortlockID, TbPcdEid.Text, .sZusatzOption, .File.ZusatzOption, vs)
            End With

            Dim outText As String = BuildLicenseRequestText(LicenseInformations)
            Directory.CreateDirectory(folder)

            ' The text is first written to a uniquely named file in the same folder, so the target
            ' is only replaced or created once the write has completed.
            tempDatFile = Path.Combine(folder,
                                       Guid.NewGuid().
                                            ToString("N") &
                                       ".tmp")
            DecodeFile(outText,
                       tempDatFile,
                       True)
            If File.Exists(licenseRequestFile) Then
                File.Replace(tempDatFile,
                             licenseRequestFile,
                             Nothing)
            Else
                File.Move(tempDatFile,
                          licenseRequestFile)
            End If
            ' Cleared after the move so the Finally block deletes the temporary file only when an
            ' earlier step failed.
            tempDatFile = Nothing
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.ToString(), lngStr.FolderAlleUserSettings, True)
            Return False
        Finally
            If tempDatFile IsNot Nothing Then
                Try
                    File.Delete(tempDatFile)
                Catch ex As Exception
                    DebugdateiSchreibenUndSchliessen(ex.ToString(), lngStr.FolderAlleUserSettings, True)
                End Try
            End If
        End Try

        ' Opens the folder in the shell; a failure here is only logged and still counts as
        ' success.
        Try
            Dim si As New ProcessStartInfo With {
                    .UseShellExecute = True,
                    .FileName = folder
                }
            Process.Start(si)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.ToString(), lngStr.FolderAlleUserSettings, True)
        End Try
        Dim message As String = ($"License request successfully created{vbNewLine}" &
                                 $"<{licenseRequestFile}>")
        MessageBox.Show(message, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Return True
    End Function
    ''' <summary>
    ''' Joins the padded fields in a fixed order with a single CR character (no LF) between them.
    ''' The selected options follow, then each log line padded to 50 spaces.
    ''' </summary>
    Private Shared Function BuildLicenseRequestText(ByVal info As License_) As String
        Dim result As New StringBuilder()

        result.Append(info.sLizenzAnfrageStartInfo) _
            .Append(ChrW(13)) _
            .Append(info.sSoftwareschluessel) _
            .Append(ChrW(13)) _
            .Append(info.sDongleID) _
            .Append(ChrW(13)) _
            .Append(info.sOrderNumber) _
            .Append(ChrW(13)) _
            .Append(info.sLizenzVersion) _
            .Append(ChrW(13)) _
            .Append(info.sLizenzArt) _
            .Append(ChrW(13)) _
            .Append(info.sLizenzUmfang) _
            .Append(ChrW(13)) _
            .Append(info.sAblaufdatum) _
            .Append(ChrW(13)) _
            .Append(info.sKundenname) _
            .Append(ChrW(13)) _
            .Append(info.sWerk) _
            .Append(ChrW(13)) _
            .Append(info.sStreet) _
            .Append(ChrW(13)) _
            .Append(info.sZipCode)
        For Each item As String In info.sZusatzOption
            result.Append(ChrW(13)).Append(item)
        Next

        If info.LogInfo IsNot Nothing Then
            For Each logLine As String In info.LogInfo
                result.Append(ChrW(13)).Append(logLine.PadRight(50, ChrW(32)))
            Next
        End If

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Lists the registered version names and, when PCDLRN is running, moves its version to the
    ''' front. For ["a","b","c"] with "c" running the result is ["c","a","b"]. A version already
    ''' first or not in the list leaves the order unchanged.
    ''' </summary>
    Private Function SortedPcdVersions() As List(Of String)
        Dim vs As List(Of String) = PcdVersions.RegisterdVersions.Select(Function(x) x.PCDMISVersionName).ToList

        If APPOpen(msgInfo.FolderAlleUserSettings, "PCDLRN") Then
            Dim pv As String = PCD.App?.VersionString
            If Not String.IsNullOrEmpty(pv) Then
                Dim iPv As Integer = vs.IndexOf(pv)
                If iPv > 0 Then
                    vs.RemoveAt(iPv)
                    vs.Insert(0, pv)
                End If
            End If
        End If
        Return vs
    End Function

#End Region

#Region "Helper classes"
    ''' <summary>
    ''' List box item that keeps an option's position in the full options list. ToString returns the
    ''' caption, so the list box displays it and ShowPanel and SelectPcdmisItem compare against it.
    ''' </summary>
    Private NotInheritable Class LicenseOptionItem

        Public Sub New(ByVal optionIndex As Integer,
                       ByVal caption As String)
            Me.Index = optionIndex
            Me.caption = caption
        End Sub

        Public Overrides Function ToString() _
            As String
            Return Me.caption
        End Function

        ''' <summary>
        ''' Position in the options passed to PopulateOptions; SelectLicenseOption matches on it and
        ''' it is the value written to AdditionalOptions.
        ''' </summary>
        Public ReadOnly Index As Integer

        Private ReadOnly caption As String
    End Class

#End Region

End Class
