''' <summary>
''' Shows the licence details (holder, plant, dongle ID, order number, licence file version, scope,
''' expiry, type and extra options) in language-dependent captions. On load it takes the language
''' object into lngStr, applies the logo layout and window theme, hides the main form if one is set,
''' and fills the labels from LicenseData and LicenseInformations.File. The three Sprache functions
''' turn stored codes or expiry text into display text and are called from the load handler, so
''' lngStr must be assigned before them. The request button opens the licence request dialog, and
''' this form closes once that dialog returns.
''' </summary>
Public Class FrmLizenz

    'Sprachabhängige Variable aus XML-Datei abrufen
    Private lngStr As License.MSGBoxComments_ApplicationInformations

#Region "Form Load Event"

    ''' <summary>
    ''' One Try covers the whole setup, so an exception stops all later steps and leaves the
    ''' remaining labels with their designer text; only the stack trace is written to the debug
    ''' file.
    ''' </summary>
    Private Sub FrmLizenz_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Sprachabhängige Klasse laden
            lngStr = MSGBoxComments_ApplicationInformations_LanguageStrings

            'Load Applikation Logo
            Select Case lngStr.LogoImageLayout
                ' A configured layout of None is replaced by Stretch so the logo fills the picture
                ' box; any other layout is used as given.
                Case ImageLayout.None : PictureBoxLogo.BackgroundImageLayout = ImageLayout.Stretch
                Case Else : PictureBoxLogo.BackgroundImageLayout = lngStr.LogoImageLayout
            End Select

            'Windows Theme für Rückmeldungsfenster abrufen
            WindowTheme(Me, lngStr, PictureBoxLogo)

            'Hauptfenster ausblenden
            lngStr.MainForm?.Hide()

            'Lizenzinhaber anzeigen
            lbl_Kunde.Text = LicenseData.CustomerName

            'Werk anzeigen
            Lbl_Werk.Text = LicenseData.Plant

            'Dongle ID anzeigen
            Lbl_DongleID.Text = LicenseData.DongleID

            'Auftragsnummer anzeigen
            Lbl_Auftragsnummer.Text = LicenseData.OrderNumber

            'Version der Lizenz-Datei (XML Version)
            Lbl_Lizenzversion.Text = "Version " & LicenseData.Version

            'Lizenzumfang anzeigen
            lbl_LizenzUmfang.Text = SpracheLizenzVariante(LicenseInformations.File.LizenzUmfang)

            'Ablaufdatum anzeigen
            Lbl_Datum.Text = SpracheLizenzDauer(LicenseInformations.File.Ablaufdatum)

            'Lizenzart anzeigen
            Lbl_art.Text = SpracheLizenzArt(LicenseInformations.File.LizenzArt)

            'Lizenzoptionen anzeigen
            Me.Top = lngStr.Window.Top
            Me.Left = lngStr.Window.Left
            ' Collects the option names as one comma-separated line; it stays empty when
            ' ZusatzOption is Nothing or has no entries.
            Dim txtOptions As String
            txtOptions = ""

            If Not IsNothing(LicenseInformations.File.ZusatzOption) Then
                For Counter As Integer = 0 To LicenseInformations.File.ZusatzOption.Count - 1
                    ' The first entry starts the text and every later entry is appended after ",
                    ' ", so no leading separator appears.
                    Select Case Counter
                        Case 0
                            Try
                                ' The stored entry is taken as an index into the translated option
                                ' names; for example "2" shows AdditionalOptions item 2.
                                txtOptions = lngStr.LanguageStrings.AdditionalOptions.Item(CInt(LicenseInformations.File.ZusatzOption.Item(Counter)))
                            Catch ex As Exception
                                ' If the entry is not a number or the index is outside the list,
                                ' the raw entry text is shown instead, so one bad entry does not
                                ' stop the loop.
                                txtOptions = LicenseInformations.File.ZusatzOption.Item(Counter)
                            End Try

                        Case Else
                            Try
                                ' Same lookup with a fallback as for the first entry, e.g. entries
                                ' "1" and "x" give the translated name of option 1 followed by ",
                                ' x".
                                txtOptions = txtOptions & ", " & lngStr.LanguageStrings.AdditionalOptions.Item(CInt(LicenseInformations.File.ZusatzOption.Item(Counter)))
                            Catch ex As Exception
                                txtOptions = txtOptions & ", " & LicenseInformations.File.ZusatzOption.Item(Counter)
                            End Try
                    End Select
                Next
            End If

            ' The caption and the value label are hidden together when no option produced any
            ' text.
            lblOptionenText.Visible = (txtOptions <> "")
            lblOptionen.Visible = (txtOptions <> "")
            lblOptionen.Text = txtOptions


            'Steuerelemente beschriften
            Me.Text = lngStr.LanguageStrings.Lizenz1 & " " & lngStr.CommentTitle
            cmd_Verlassen.Text = lngStr.LanguageStrings.Lizenz2
            cmdNewLicense.Text = lngStr.LanguageStrings.Lizenz3

            Label1.Text = lngStr.LanguageStrings.InfoUeber4
            Label5.Text = lngStr.LanguageStrings.InfoUeber5
            Label2.Text = lngStr.LanguageStrings.InfoUeber6
            Label3.Text = lngStr.LanguageStrings.InfoUeber7
            Label4.Text = lngStr.LanguageStrings.InfoUeber8
            Label7.Text = lngStr.LanguageStrings.InfoUeber9
            Label8.Text = lngStr.LanguageStrings.InfoUeber10
            Label10.Text = lngStr.LanguageStrings.InfoUeber11

            'Steuerelement zeichnen
            Me.Refresh()

        Catch ex As Exception
            'Fehlermeldung in Debug-Datei schreiben
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub

#End Region

#Region "Erstelle neue Lizenz"
    'Neue Lizenz beantragen
    Private Sub CmdNewLicense_Click(sender As Object, e As EventArgs) Handles cmdNewLicense.Click
        Try
            'Beantragungsfenster Lizenz aufrufen
            Me.Visible = False
            ' This form stays hidden while the request dialog is open modally, and the code
            ' resumes only after the dialog closes.
            Dim NewLicense As New FrmLicenseRequest
            NewLicense.ShowDialog()
            ' After the request dialog ends, the info form is made visible again and then closed,
            ' so it does not remain open after a request.
            Me.Visible = True
            Me.Close()

        Catch ex As Exception
            'Fehlermeldung in Debug-Datei schreiben
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Maps the scope code 1, 2 or 3 to its language string; any other code, or a failure, gives an
    ''' empty string.
    ''' </summary>
    Public Function SpracheLizenzVariante(ByVal umfang As Integer) As String
        Try
            Select Case umfang
                Case 1 : Return lngStr.LanguageStrings.InfoUeber12
                Case 2 : Return lngStr.LanguageStrings.InfoUeber13
                Case 3 : Return lngStr.LanguageStrings.InfoUeber14
                Case Else
            End Select

        Catch ex As Exception
            'Fehlermeldung in Debug-Datei schreiben
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Maps the licence type code in the same way: 1 and 2 give InfoUeber15 and InfoUeber16, 3
    ''' gives InfoUeber25, and anything else gives an empty string.
    ''' </summary>
    Public Function SpracheLizenzArt(ByVal art As Integer) As String
        Try
            Select Case art
                Case 1 : Return lngStr.LanguageStrings.InfoUeber15
                Case 2 : Return lngStr.LanguageStrings.InfoUeber16
                Case 3 : Return lngStr.LanguageStrings.InfoUeber25
                Case Else
            End Select

        Catch ex As Exception
            'Fehlermeldung in Debug-Datei schreiben
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        Return ""
    End Function

    Public Function SpracheLizenzDauer(ByVal expire As String) As String
        Try
            ' The comparison ignores case, so "Unbegrenzt" also shows the translated unlimited
            ' text; a Nothing value throws and ends in the empty string.
            If expire.ToLower = "unbegrenzt" Then
                Return lngStr.LanguageStrings.InfoUeber17
            Else
                ' Any other value shows the expiry date read directly from the licence file.
                Return LicenseInformations.File.Ablaufdatum
            End If


        Catch ex As Exception
            'Fehlermeldung in Debug-Datei schreiben
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
        ' Reached only after an exception has been logged.
        Return ""
    End Function

#Region "Fenster Lizenz Info Verlassen"
    'Verlassen Fenster Lizenzinformationen
    Private Sub Cmd_Verlassen_Click(sender As Object, e As EventArgs) Handles cmd_Verlassen.Click
        'Formular Lizenzinformationen schließen
        Me.Close()
    End Sub
#End Region

End Class
