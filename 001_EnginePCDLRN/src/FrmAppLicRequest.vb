' Drives a license request dialog for the license attributes object and application information
' passed to the constructor, so both must be set before the form is shown. Load localizes the
' labels, binds the customer and EID text boxes to the license object, mirrors its type and volume
' in radio buttons and fills the options list. Radio button and list events write back into the
' license object and show or collapse table rows, using row heights captured right after
' InitializeComponent. The create button validates the entries, fills the computed fields such as
' ID, model, expiry and options, and then writes a request file of padded lines.
Imports System.IO
Imports Engine_PCDLRN.AppLicensing.Licensing
Imports Engine_PCDLRN.AppLicensing.Licensing.Attributes
Imports Engine_PCDLRN.LORROTIX.Automation
Imports License
Imports PcdmisSettings

Public Class FrmAppLicRequest

   Private lngStr As MSGBoxComments_ApplicationInformations
   Private pcdVersions As RegisteredPcdlrnVersions
   Private lic As AppLicensing.Licensing.Attributes
   ''' <summary>
   ''' Designer heights of every TlpRequest row, indexed by row number; HideRows restores a row to
   ''' this height when it unhides it.
   ''' </summary>
   Private RowsHeight As List(Of Integer)
   ''' <summary>
   ''' Option names offered in the list, leaving out any entry that starts with an opening brace or
   ''' ends with a closing brace.
   ''' </summary>
   Private allOptions As List(Of String)
   ''' <summary>
   ''' Keys of the options stored on the license when the form loaded; they go into the log
   ''' information when the request is written.
   ''' </summary>
   Private fileOptions As List(Of String)
   ''' <summary>
   ''' Set only at the end of a successful Load, so the options selection handler ignores the
   ''' selection changes made while the list is being filled.
   ''' </summary>
   Private formIsLoaded As Boolean
   Private pcdEID As String

   Public Sub New()
      InitializeComponent()
      ' Captured before any row is collapsed, so the stored values are the designer heights.
      GetRowsOriHeight()
   End Sub

   Public Sub New(ByVal license As AppLicensing.Licensing.Attributes, ByVal msgAppInfo As MSGBoxComments_ApplicationInformations)
      InitializeComponent()
      lic = license
      lngStr = msgAppInfo
      GetRowsOriHeight()
   End Sub

   Private Sub GetRowsOriHeight()
      Dim tlp = TlpRequest
      RowsHeight = New List(Of Integer)
      For i = 0 To tlp.RowCount - 1
         ' RowStyles heights are Single values, and CInt rounds them, e.g. 28.6 is stored as 29.
         RowsHeight.Add(CInt(tlp.RowStyles(i).Height))
      Next
   End Sub

#Region "MainForm"

   Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Try
         Dim tlp = TlpRequest
         allOptions = New List(Of String)
         fileOptions = New List(Of String)
         ' The returned object replaces lngStr, so every later lookup, including those in the
         ' catch handlers, uses the completed information.
         lngStr = SetAllSupportedInformations(lngStr)

#Disable Warning BC42016 ' Konvertierung von "List(Of String)" in "List(Of String)".
         ' Null-conditional: if AdditionalOptions is Nothing, allOptions becomes Nothing. With
         ' {"A","{x}","B"} the result is {"A","B"}.
         allOptions = lngStr.LanguageStrings.AdditionalOptions?.Where(Function(x) Not x.StartsWith("{") AndAlso Not x.EndsWith("}")).ToList
         ' The option keys are index strings and the values are item texts, as CompleteData writes
         ' them; the values are matched against the list below.
         fileOptions = lic.Options?.Select(Function(x) x.Key).ToList
         Dim customOptions = lic.Options?.Select(Function(x) x.Value).ToList
#Enable Warning BC42016 ' Konvertierung von "List(Of String)" in "List(Of String)".

         ' Labels are localized first; BindControls then replaces the EID box text with the bound
         ' value.
         Translate()
         SetToolTips()
         BindControls()

         ' Checking a radio button raises RbType_CheckedChanged, which writes the same type back
         ' and shows or hides the order row.
         Select Case lic.Type
            Case LicType.Purchased : RbPurchased.Checked = True
            Case LicType.Abonement : RbAbonement.Checked = True
            Case Else : RbDemo.Checked = True
         End Select
         ' Checking a volume button raises RbVolume_CheckedChanged, which sets the visibility of
         ' the required-field markers.
         Select Case lic.Volume
            Case LicVolume.Corporate : RbCorporate.Checked = True
            Case LicVolume.Enterprise : RbEnterprise.Checked = True
            Case Else : RbSingle.Checked = True
         End Select

         ' Tests the unfiltered count, so if every entry is braced the list is shown but left
         ' empty.
         If lngStr.LanguageStrings.AdditionalOptions.Count > 0 Then
            With ListOptions
               .Items.AddRange(allOptions.ToArray)
               ' The list starts narrow and widens to 1.3 times the widest measured item text,
               ' e.g. an item measured at 100 pixels gives a width of 130.
               .Width = 30
               For x = 0 To allOptions.Count - 1
                  ' Options already stored on the license are preselected; the selection event
                  ' this raises is ignored because formIsLoaded is still False.
                  If customOptions.Contains(allOptions(x)) Then .SetSelected(x, True)
                  Dim txtLen = CInt(Me.CreateGraphics.MeasureString _
                        (.Items.Item(x).ToString, .Font, TextRenderer.MeasureText(.Items.Item(x).ToString, .Font)).Width) * 1.3
                  If txtLen > .Width Then .Width = CInt(txtLen)
               Next
            End With
         Else
            ' With no extra options, the options row is collapsed and every control in it is
            ' hidden; HideRows is never called for this row, so it stays collapsed.
            Dim r = tlp.GetRow(LbOptions)
            tlp.SuspendLayout()
            tlp.RowStyles(r).Height = 0
            For i = 0 To tlp.ColumnCount - 1
               Dim ctr = tlp.GetControlFromPosition(i, r)
               If ctr IsNot Nothing Then ctr.Visible = False
            Next
            tlp.ResumeLayout()
         End If

         ' UsePcd may fill the EID box or select the PCD option; when it returns False, the EID
         ' row is collapsed.
         If Not UsePcd() Then HideRows({LbEID}, True)
         If String.IsNullOrEmpty(TbEID.Text) Then TbEID.BackColor = Color.Red
         ' For license types whose enum value is below Purchased, the order number row is
         ' collapsed.
         If lic.Type < LicType.Purchased Then HideRows({LbOrder}, True)
         ' Toggling TopMost brings the form to the front without keeping it above other windows.
         TopMost = True : Threading.Thread.Sleep(10) : TopMost = False
         formIsLoaded = True

      Catch ex As Exception
         ' Load errors are only logged; the form stays open in whatever state it had reached.
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

   Private Sub Translate()
      Try
         ' The title joins a localized prefix with the product name, and the form is placed at
         ' 20,20 on the screen.
         Text = $"{lngStr.LanguageStrings.LicenseRequest1}: {lic.Product}"
         Top = 20 : Left = 20
         LbCustomer.Text = lngStr.LanguageStrings.LicenseRequest3
         LbStreet.Text = lngStr.LanguageStrings.LicenseRequest16
         LbZipCode.Text = lngStr.LanguageStrings.LicenseRequest17
         LbPlant.Text = lngStr.LanguageStrings.LicenseRequest4
         LbOrder.Text = lngStr.LanguageStrings.LicenseRequest8
         LbLicType.Text = lngStr.LanguageStrings.LicenseRequest5
         RbDemo.Text = lngStr.LanguageStrings.LicenseRequest6
         RbPurchased.Text = lngStr.LanguageStrings.LicenseRequest7
         RbAbonement.Text = lngStr.LanguageStrings.LicenseRequest15
         LbVolume.Text = lngStr.LanguageStrings.InfoUeber11
         RbSingle.Text = lngStr.LanguageStrings.InfoUeber12
         RbCorporate.Text = lngStr.LanguageStrings.InfoUeber13
         RbEnterprise.Text = lngStr.LanguageStrings.InfoUeber14
         LbOptions.Text = lngStr.LanguageStrings.LicenseRequest12
         TbEmail.Text = lngStr.LanguageStrings.LicenseRequest9
         LbEID.Text = lngStr.LanguageStrings.LicenseRequest18

      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

   Private Sub BindControls()
      Try
         Dim pcd = lic.Pcd
         Dim custom = lic.Custom

         ' Two-way bindings with OnPropertyChanged push each edit into lic.Custom, which
         ' DataMissing then reads; plant is the exception, and DataMissing checks it on the text
         ' box.
         TbCustomer.DataBindings.Add("Text", custom, "Name", True, DataSourceUpdateMode.OnPropertyChanged)
         TbStreet.DataBindings.Add("Text", custom, "Street", True, DataSourceUpdateMode.OnPropertyChanged)
         TbZipCode.DataBindings.Add("Text", custom, "ZipCode", True, DataSourceUpdateMode.OnPropertyChanged)
         TbPlant.DataBindings.Add("Text", custom, "Plant", True, DataSourceUpdateMode.OnPropertyChanged)
         TbOrder.DataBindings.Add("Text", custom, "Order", True, DataSourceUpdateMode.OnPropertyChanged)
         ' The EID box is bound to lic.Pcd, so an EID that HandlingPcdEid writes into the box also
         ' reaches lic.Pcd.EID.
         TbEID.DataBindings.Add("Text", pcd, "EID", True, DataSourceUpdateMode.OnPropertyChanged)

      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

   Private Sub SetToolTips()
      Dim tt As New ToolTip With {.ShowAlways = True, .InitialDelay = 200}
      tt.SetToolTip(BtEID, "Get PC-DMIS EID")
      ' All the A-prefixed marker controls share one localized hint.
      For Each ctr In {ACust, AStreet, AZip, APlant, AEID, AOrder}
         tt.SetToolTip(ctr, lngStr.LanguageStrings.LicenseRequest19)
      Next
   End Sub

   ''' <summary>
   ''' Returns True only when versions are registered, the code key is 200, the list holds the PCD
   ''' option, and that option is either already selected or can be selected because no license file
   ''' exists yet.
   ''' </summary>
   Private Function UsePcd() As Boolean
      Try
         pcdVersions = RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions
         If pcdVersions.RegisterdVersions.Count > 0 Then
            ' For other code keys, or a list without the PCD option, the EID is only taken from a
            ' detected window (argument False), and the method returns False.
            If lngStr.CodeKeyForReadLicenseOrLicenseRequest = 200 AndAlso PcdOptionContains() Then
               If PcdOptionIsSelected() Then
                  HandlingPcdEid(True) : Return True
               Else
                  ' With no license file yet, the PCD option is preselected and the method returns
                  ' without reading the EID here.
                  If Not lic.LicenseFile.Exists Then
                     If SelectPcdOption() Then Return True
                  End If
                  ' Reached when a license file exists or selecting fails: the EID is still read,
                  ' but False collapses the EID row.
                  HandlingPcdEid(True)
               End If
            Else
               HandlingPcdEid(False)
            End If
         End If
      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
      Return False
   End Function

   ''' <summary>
   ''' Selects the first item that equals the PCD option text, ignoring case; returns False if there
   ''' is no such item.
   ''' </summary>
   Private Function SelectPcdOption() As Boolean
      Try
         With ListOptions
            For i = 0 To .Items.Count - 1
               If .Items.Item(i).ToString.Equals("PC-DMIS", StringComparison.InvariantCultureIgnoreCase) Then
                  .SetSelected(i, True)
                  Return True
               End If
            Next
         End With
      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
      Return False
   End Function

   ''' <summary>
   ''' Does nothing when lic.Pcd.EID is already set. Otherwise it reads the EID after EqualPrivileg
   ''' passes (True) or when WindowPcd is positive (False), then colors the box dark on success or
   ''' red on failure.
   ''' </summary>
   Private Sub HandlingPcdEid(checkEqualPrivileg As Boolean)
      ' The name of this method, used as a prefix in the error message.
      Dim call_ = New StackTrace().GetFrame(0).GetMethod().Name
      Dim eidBox As TextBox
      Dim pcdCantCall As Boolean
      Try
         eidBox = TbEID
         If String.IsNullOrEmpty(lic.Pcd.EID) Then
            If checkEqualPrivileg Then
               If LORROTIX.WinAPI.EqualPrivileg("PCDLRN", True) Then eidBox.Text = PcdmisEID()
            Else
               If WindowPcd() > 0 Then eidBox.Text = PcdmisEID()
            End If

            If Not String.IsNullOrEmpty(eidBox.Text) Then
               eidBox.BackColor = Color.FromArgb(31, 56, 63)
            Else
               eidBox.BackColor = Color.Red
               ' The notice that no EID could be detected runs on a thread-pool task, so this
               ' method does not wait for it.
               If Not pcdCantCall Then Task.Run(Sub() PcdmisEidCantBeDetected())
            End If
         End If

      Catch ex As Exception
         Dim txt = $"<{call_}>{vbNewLine}{ex.Message}"
         MessageBox.Show(txt, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Error,
                         MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
      End Try
   End Sub

   Private Sub TbEID_TextChanged(sender As Object, e As EventArgs) Handles TbEID.TextChanged
      ' The fetch button is usable only while the EID box is empty.
      BtEID.Enabled = String.IsNullOrEmpty(TbEID.Text)
   End Sub

   Private Sub BtEID_Click(sender As Object, e As EventArgs) Handles BtEID.Click
      HandlingPcdEid(True)
   End Sub

   ''' <summary>
   ''' Hiding sets the row height to 0; unhiding restores the captured designer height. Every
   ''' control in that row's columns gets the matching visibility, e.g. hiding LbOrder's row 4 sets
   ''' RowStyles(4).Height to 0.
   ''' </summary>
   Private Sub HideRows(controls As Control(), hide As Boolean)
      With TlpRequest
         Try
            .SuspendLayout()
            ' Return inside Try still runs Finally, so ResumeLayout always pairs with
            ' SuspendLayout.
            If RowsHeight Is Nothing Then Return

            For Each ctr In controls
               Dim row = TlpRequest.GetRow(ctr)
               .RowStyles(row).Height = If(hide, 0, RowsHeight(row))
               For i = 0 To .ColumnCount - 1
                  Dim conctl = .GetControlFromPosition(i, row)
                  If conctl IsNot Nothing Then conctl.Visible = Not hide
               Next
            Next
         Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
         Finally
            .ResumeLayout()
         End Try
      End With
   End Sub

#End Region

#Region "License Information Handling"

   ''' <summary>
   ''' The volume is written only from the button that became checked, because unchecking the
   ''' previous button raises the event too. Street and zip markers show for Single only, and the
   ''' plant marker for Single and Corporate, matching the fields DataMissing requires.
   ''' </summary>
   Private Sub RbVolume_CheckedChanged(sender As Object, e As EventArgs) Handles RbSingle.CheckedChanged, RbCorporate.CheckedChanged, RbEnterprise.CheckedChanged
      Dim rb = CType(sender, RadioButton)
      If lic IsNot Nothing AndAlso rb.Checked Then
         lic.Volume = GetLicenseVolume()
      End If
      AStreet.Visible = RbSingle.Checked
      AZip.Visible = RbSingle.Checked
      APlant.Visible = Not RbEnterprise.Checked
   End Sub

   Private Function GetLicenseVolume() As LicVolume
      If RbEnterprise.Checked Then Return LicVolume.Enterprise
      If RbCorporate.Checked Then Return LicVolume.Corporate
      Return LicVolume.Single
   End Function

   Private Sub RbType_CheckedChanged(sender As Object, e As EventArgs) Handles RbDemo.CheckedChanged, RbPurchased.CheckedChanged, RbAbonement.CheckedChanged
      Dim rb = CType(sender, RadioButton)
      If lic IsNot Nothing AndAlso rb.Checked Then
         lic.Type = GetLicenseType()
      End If
      ' The order number row is hidden when the event comes from the Demo button.
      HideRows({LbOrder}, rb Is RbDemo)
   End Sub

   Private Function GetLicenseType() As LicType
      If RbPurchased.Checked Then Return LicType.Purchased
      If RbAbonement.Checked Then Return LicType.Abonement
      Return LicType.Demo
   End Function

   Private Sub ListOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListOptions.SelectedIndexChanged
      ' Acts only after load and only if the PCD option exists: its selection shows or hides the
      ' EID row, and a selected option also triggers an EID read.
      If formIsLoaded AndAlso PcdOptionContains() Then
         Dim pcdselected = PcdOptionIsSelected()
         HideRows({LbEID}, Not pcdselected)
         If pcdselected Then HandlingPcdEid(True)
      End If
   End Sub

   Private Function PcdOptionContains() As Boolean
      With ListOptions
#Disable Warning BC42016 ' Konvertierung von "Object" in "String".
         ' Items are stored as Object; converting them to text allows a case-insensitive match.
         Dim itms = .Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()
#Enable Warning BC42016 ' Konvertierung von "Object" in "String".
         Return itms.Any(Function(x) x.Equals("PC-DMIS", StringComparison.InvariantCultureIgnoreCase))
      End With
   End Function

   Private Function PcdOptionIsSelected() As Boolean
      With ListOptions
#Disable Warning BC42016 ' Konvertierung von "Object" in "String".
         Dim selItms = .SelectedItems.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()
#Enable Warning BC42016 ' Konvertierung von "Object" in "String".
         Return selItms.Any(Function(x) x.Equals("PC-DMIS", StringComparison.InvariantCultureIgnoreCase))
      End With
   End Function

   Private Sub BtCreate_Click(sender As Object, e As EventArgs) Handles BtCreate.Click
      ' Validation stops at the first missing field; only a complete entry fills the computed
      ' fields, writes the request and closes the form.
      If Not DataMissing() Then
         CompleteData()
         CreateLicenseRequest()
         Close()
      End If
   End Sub

   ''' <summary>
   ''' Syncs type and volume from the radio buttons, then checks in a fixed order: name; order for
   ''' non-Demo types; street, zip and plant for Single; plant for Corporate; EID for code key 200
   ''' when the PCD option is selected. If an exception is logged, the method returns False.
   ''' </summary>
   Private Function DataMissing() As Boolean
      Try
         lic.Volume = GetLicenseVolume()
         lic.Type = GetLicenseType()
         If String.IsNullOrEmpty(lic.Custom.Name) Then EntryMissed(LbCustomer.Text, TbCustomer) : Return True
         If lic.Type <> LicType.Demo Then
            If String.IsNullOrEmpty(lic.Custom.Order) Then EntryMissed(LbOrder.Text, TbOrder) : Return True
         End If
         If lic.Volume = LicVolume.Single Then
            If String.IsNullOrEmpty(lic.Custom.Street) Then EntryMissed(LbStreet.Text, TbStreet) : Return True
            If String.IsNullOrEmpty(lic.Custom.ZipCode) Then EntryMissed(LbZipCode.Text, TbZipCode) : Return True
            If String.IsNullOrEmpty(TbPlant.Text) Then EntryMissed(LbPlant.Text, TbPlant) : Return True
         ElseIf lic.Volume = LicVolume.Corporate Then
            If String.IsNullOrEmpty(TbPlant.Text) Then EntryMissed(LbPlant.Text, TbPlant) : Return True
         End If
         If lngStr.CodeKeyForReadLicenseOrLicenseRequest = 200 Then
            If PcdOptionIsSelected() AndAlso String.IsNullOrEmpty(lic.Pcd.EID) Then
               EntryMissed(LbEID.Text, TbEID) : Return True
            End If
         End If

      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
      Return False
   End Function

   Private Sub EntryMissed(descript As String, ctr As Control)
      Try
         ' Inserts the label text at {0}, e.g. the customer label text goes into the localized
         ' warning.
         Dim txt = lngStr.LanguageStrings.LicenseRequest20.Replace("{0}", descript)
         ' The message box runs on a background task, so focus moves to the field at once.
         Task.Run(Sub() MessageBox.Show(txt, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Warning,
                                        MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly))
         ctr.Focus()
      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

   Private Sub CompleteData()
      Try
         ' Code key 100 takes the ID from the LMS string when the app object exists, and otherwise
         ' from drive information, and sets the matching model. Code key 200 uses a product key.
         ' Any other key leaves ID and model unchanged.
         Select Case lngStr.CodeKeyForReadLicenseOrLicenseRequest
            Case 100
               If PCD.App IsNot Nothing Then
                  lic.ID = GetLMSString()
                  lic.Model = LicModel.PcDmisEID
               Else
                  lic.ID = FsoDriveInfo.GetPCInformations()
                  lic.Model = LicModel.HDDInfo
               End If

            Case 200
               lic.Model = LicModel.ProductKey
               lic.ID = ProductKey(Nothing)
         End Select

         If lic.Type = LicType.Purchased Then
            ' Purchased licenses get a fixed expiry text.
            lic.Expire = "unbegrenzt"
         ElseIf lic.Type = LicType.Abonement Then
            ' A subscription expires today, written as zero-padded day and month plus the year,
            ' e.g. day 5 and month 3 give 05.03 followed by the four-digit year.
            lic.Expire = $"{Today.Day.ToString.PadLeft(2, "0"c)}.{Today.Month.ToString.PadLeft(2, "0"c)}.{Today.Year}"
         Else
            lic.Expire = ""
         End If

         lic.AppCodeKey = lngStr.SoftwareCodeKey
         lic.Version = lngStr.ApplicationMajorVersion
         ' Options are rebuilt from the current selection, keyed by item index, e.g. items A, B
         ' and C with B and C selected give {"1":"B","2":"C"}.
         lic.Options = New Dictionary(Of String, String)
         With ListOptions
            For i = 0 To .Items.Count - 1
               If .SelectedItems.Contains(.Items(i)) Then lic.Options.Add(i.ToString, CStr(.Items(i)))
            Next
         End With

         If lngStr.CodeKeyForReadLicenseOrLicenseRequest = 200 Then
            ' For code key 200, the ID passed through CryptCaesar is also handed to WriteRegKey.
            Dim sw = WriteRegKey(CryptCaesar(lic.ID))
         End If
      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

   Private Sub CreateLicenseRequest()
      Dim call_ = New StackTrace().GetFrame(0).GetMethod().Name
      Try
         ' The request goes into a Vendor folder under the common documents directory and is named
         ' after the license file, e.g. App.lic gives AppRequest.dat. Any earlier request there is
         ' deleted first.
         Dim reqDir = $"{Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)}\Vendor\"
         Dim reqFile = $"{Path.GetFileNameWithoutExtension(lngStr.LicenseOrLicenseRequestFile)}Request.dat"
         Dim reqPath = Path.Combine(reqDir, reqFile)

         If Not Directory.Exists(reqDir) Then Directory.CreateDirectory(reqDir)
         If File.Exists(reqPath) Then File.Delete(reqPath)

         ' UsePcd normally sets pcdVersions during load; it is recreated here if load never
         ' reached that call.
         If pcdVersions Is Nothing Then pcdVersions = RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions
         Dim pcdmisVersions = pcdVersions.RegisterdVersions.Select(Function(x) x.PCDMISVersionName).ToList()
         ' A running application's version moves to the front of the list, e.g. {v1,v2,v3} with v2
         ' running becomes {v2,v1,v3}.
         If APPOpen(lngStr.FolderAlleUserSettings, "PCDLRN") Then
            Dim pcdmisversion = PCD.App?.VersionString
            If pcdmisVersions.Count > 0 AndAlso Not String.IsNullOrEmpty(pcdmisversion) Then
               If pcdmisVersions.Contains(pcdmisversion) Then
                  pcdmisVersions.Remove(pcdmisversion)
                  pcdmisVersions.Insert(0, pcdmisversion)
               End If
            End If
         End If

         Dim codeKey = "Software Lizenzanfrage NET Version"
         Dim txt = String.Empty
         Dim fc As New List(Of String)
         ' Each value is left-aligned and padded to at least 50 characters; longer values are not
         ' cut. The line order is the request layout: header, code key, ID, order, version, type
         ' and volume as integers, expiry, name, plant, street prefixed with |>, and zip.
         fc.Add($"{codeKey.PadRight(50, " "c)}")
         fc.Add($"{lngStr.SoftwareCodeKey,-50}")
         fc.Add($"{lic.ID,-50}")
         fc.Add($"{lic.Custom.Order,-50}")
         fc.Add($"{lic.Version,-50}")
         fc.Add($"{CInt(lic.Type),-50}")
         fc.Add($"{CInt(lic.Volume),-50}")
         fc.Add($"{lic.Expire,-50}")
         fc.Add($"{lic.Custom.Name,-50}")
         fc.Add($"{lic.Custom.Plant,-50}")
         fc.Add($"|>{lic.Custom.Street,-50}")
         fc.Add($"{lic.Custom.ZipCode,-50}")

         ' One line is written per selected option key, and these keys are index strings.
         For Each itm In lic.Options : fc.Add($"{itm.Key,-50}") : Next

#Disable Warning BC42016 ' Konvertierung von "List(Of String)" in "List(Of String)".
         Dim options = lic.Options?.Select(Function(x) x.Key).ToList
#Enable Warning BC42016 ' Konvertierung von "List(Of String)" in "List(Of String)".
         ' The log information combines the ID, the EID, the current option keys, the keys loaded
         ' at start and the ordered version names; it is stored on lic and its lines are appended.
         lic.LogInfo = LicenseLogInformations(lic.ID, lic.Pcd.EID, options, fileOptions, pcdmisVersions)
         For Each itm In lic.LogInfo : fc.Add($"{itm,-50}") : Next

         ' Lines are joined with a carriage return only, not CR LF.
         txt = String.Join(vbCr, fc)

         ' The text and target path go to DecodeFile; the folder then opens in the shell, and a
         ' localized message names the path.
         DecodeFile(txt, reqPath)
         Process.Start(New ProcessStartInfo With {.UseShellExecute = True, .FileName = reqDir})
         txt = lngStr.LanguageStrings.LicenseRequest21.Replace("{0}", reqPath)
         MessageBox.Show(txt, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Information,
                         MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

      Catch ex As UnauthorizedAccessException
         Dim errtxt = $"<{call_}>{vbNewLine}{ex.Message}"
         MessageBox.Show(errtxt, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Error,
                         MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

      Catch ex As Exception
         DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
      End Try
   End Sub

#End Region

End Class
