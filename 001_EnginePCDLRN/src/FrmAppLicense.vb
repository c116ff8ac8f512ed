''' <summary>
''' Shows the licence attributes as a read-only two-column grid, pairing localized labels from the
''' language-string object with values taken from the licence. Loading hides the main form and fills
''' the grid; helper functions turn numeric codes and the expiry text into display strings. The
''' request button hides this form, opens the licence-request dialog with the same licence and
''' language data, and closes this form once that dialog returns.
''' </summary>
Public Class FrmAppLicense
    Private lngStr As License.MSGBoxComments_ApplicationInformations
    Private lic As AppLicensing.Licensing.Attributes
    Dim dgv As DataGridView
    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub
    Sub New(license As AppLicensing.Licensing.Attributes, appInfo As License.MSGBoxComments_ApplicationInformations)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' These two fields feed Load; the parameterless constructor leaves them unset, so no grid
        ' rows are built.
        lic = license
        lngStr = appInfo
    End Sub
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            lngStr = SetAllSupportedInformations(lngStr)
            Text = $"{lngStr.LanguageStrings.Lizenz1} {lngStr.CommentTitle}"
            Top = 20
            Left = 20
            dgv = DgvLicense
            lngStr.MainForm?.Hide()
            If Not lic Is Nothing Then
                ' A version of zero or less is shown as an empty cell.
                Dim v As String = If(lic.Version > 0, lic.Version.ToString(), Nothing)
                ' The localized labels are dictionary keys, so two equal or Nothing labels make
                ' this initializer throw; the Catch below then logs it and the grid stays empty.
                Dim d As New Dictionary(Of String, String) From {
                        {lngStr.LanguageStrings.InfoUeber4, lic.Custom.Name},
                        {lngStr.LanguageStrings.InfoUeber5, lic.Custom.Plant},
                        {lngStr.LanguageStrings.InfoUeber9, lic.Custom.Order},
                        {lngStr.LanguageStrings.InfoUeber8, lic.ID},
                        {lngStr.LanguageStrings.InfoUeber10, v},
                        {lngStr.LanguageStrings.InfoUeber6, TranslatedType(lic.Type)},
                        {lngStr.LanguageStrings.InfoUeber11, TranslatedVolume(lic.Volume)},
                        {lngStr.LanguageStrings.InfoUeber7, TranslatedExpire(lic.Expire)}}
                If lic.Options.Count > 0 Then
                    ' Braces are stripped and values joined, e.g. "{A}" and "{B}" become "A, B";
                    ' the row is added only when options exist.
                    Dim o = String.Join(", ", lic.Options.Select(Function(x) x.Value.Replace("{", "").Replace("}", "")))
                    d.Add(lngStr.LanguageStrings.LicenseRequest12, o)
                End If
                ' Binding the list of key/value pairs yields a Key column (label, index 0) and a
                ' Value column (index 1), which the sizing below relies on.
                dgv.DataSource = d.ToList
                dgv.ReadOnly = True
                dgv.SelectionMode = DataGridViewSelectionMode.CellSelect
                Dim p As New Padding(6, 0, 6, 0)
                dgv.RowTemplate.DefaultCellStyle.Padding = p
                dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                dgv.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                dgv.ClearSelection()
            End If
        Catch ex As Exception
            ' Errors are only logged, so the form stays open, possibly unfilled.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
    End Sub
    Private Function TranslatedType(Type As Integer) As String
        Try
            ' Codes other than 1 to 3 fall through to the empty string returned at the end.
            Select Case Type
                Case 1
                    Return lngStr.LanguageStrings.InfoUeber15
                Case 2
                    Return lngStr.LanguageStrings.InfoUeber25
                Case 3
                    Return lngStr.LanguageStrings.InfoUeber16
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        Return ""
    End Function
    Private Function TranslatedVolume(volume As Integer) As String
        Try
            Select Case volume
                Case 1
                    Return lngStr.LanguageStrings.InfoUeber12
                Case 2
                    Return lngStr.LanguageStrings.InfoUeber13
                Case 3
                    Return lngStr.LanguageStrings.InfoUeber14
            End Select
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        Return ""
    End Function
    Private Function TranslatedExpire(expire As String) As String
        Try
            ' Nothing is returned unchanged; "Unbegrenzt" in any letter case becomes the localized
            ' text.
            If Not expire Is Nothing Then
                If expire.Equals("Unbegrenzt", StringComparison.InvariantCultureIgnoreCase) Then
                    Return lngStr.LanguageStrings.InfoUeber17
                Else
                    Return expire
                End If
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        Return expire
    End Function
    Private Sub BtRequest_Click(sender As Object, e As EventArgs) Handles BtRequest.Click
        ' The form is hidden while the request dialog is shown modally, then closed when the
        ' dialog returns.
        Visible = False
        Dim frm = New FrmAppLicRequest(lic, lngStr)
        frm.ShowDialog()
        Close()
    End Sub
End Class
