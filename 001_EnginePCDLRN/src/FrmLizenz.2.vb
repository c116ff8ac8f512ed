''' <summary>
''' A license information dialog: on load it hides the main form, if one is set, and moves to the
''' stored window position. It then fills its labels from LicenseData and the current language
''' strings, and lists any additional license options separated by commas. The exit button closes
''' the dialog. The new-license button hides it while FrmLicenseRequest runs modally, then closes
''' it. Each handler passes the stack trace of any exception to DebugdateiSchreibenUndSchliessen
''' instead of letting it propagate.
''' </summary>
Public Class frmLizenz

    Private Sub cmd_Verlassen_Click(sender As Object, e As EventArgs) Handles cmd_Verlassen.Click
        Try
            Me.Close()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace)
        End Try
    End Sub


    Private Sub FrmLizenz_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With MSGBoxComments_ApplicationInformations_LanguageStrings
                ' A layout of None is replaced by Stretch so the logo fills the picture box; any
                ' other stored layout is used unchanged.
                If .LogoImageLayout = ImageLayout.None Then
                    PictureBoxLogo.BackgroundImageLayout = ImageLayout.Stretch
                Else
                    PictureBoxLogo.BackgroundImageLayout = .LogoImageLayout
                End If
                WindowTheme(Me, MSGBoxComments_ApplicationInformations_LanguageStrings, PictureBoxLogo)
                .MainForm?.Hide()

                'Info vorbereiten
                lbl_Kunde.Text = LicenseData.CustomerName
                Lbl_Werk.Text = LicenseData.Plant
                Lbl_Datum.Text = SpracheLizenzDauer()
                Lbl_DongleID.Text = LicenseData.DongleID
                Lbl_Auftragsnummer.Text = LicenseData.OrderNumber
                Lbl_Lizenzversion.Text = "Version " & LicenseData.Version
                lbl_LizenzUmfang.Text = SpracheLizenzVariante()
                Lbl_art.Text = SpracheLizenzArt()

                Me.Top = .Window.Top
                Me.Left = .Window.Left

                Dim Optionen As String = ""

                If Not IsNothing(LicenseInformations.File.ZusatzOption) Then

                    ' Each option is looked up as an index into AdditionalOptions. If the
                    ' conversion or the lookup throws, the raw stored text is used instead. For
                    ' example, options {"2", "X"} give AdditionalOptions(2) followed by ", X".
                    For X = 0 To LicenseInformations.File.ZusatzOption.Count - 1
                        ' Only the first entry is written without a leading ", " separator.
                        Select Case X
                            Case 0
                                Try
                                    Optionen = .LanguageStrings.AdditionalOptions(CInt(LicenseInformations.File.ZusatzOption(X)))
                                Catch ex As Exception
                                    Optionen = LicenseInformations.File.ZusatzOption(X)
                                End Try
                            Case Else
                                Try
                                    Optionen = Optionen & ", " & .LanguageStrings.AdditionalOptions(CInt(LicenseInformations.File.ZusatzOption(X)))
                                Catch ex As Exception
                                    Optionen = Optionen & ", " & LicenseInformations.File.ZusatzOption(X)
                                End Try
                        End Select
                    Next

                End If

                ' Both option labels are hidden when the list is empty, which includes the case
                ' where ZusatzOption is Nothing.
                lblOptionenText.Visible = Optionen <> ""
                lblOptionen.Visible = Optionen <> ""
                lblOptionen.Text = Optionen

                Me.Text = .LanguageStrings.Lizenz1 & " " & .CommentTitle
                cmd_Verlassen.Text = .LanguageStrings.Lizenz2
                cmdNewLicense.Text = .LanguageStrings.Lizenz3

                Label1.Text = .LanguageStrings.InfoUeber4
                Label5.Text = .LanguageStrings.InfoUeber5
                Label2.Text = .LanguageStrings.InfoUeber6
                Label3.Text = .LanguageStrings.InfoUeber7
                Label4.Text = .LanguageStrings.InfoUeber8
                Label7.Text = .LanguageStrings.InfoUeber9
                Label8.Text = .LanguageStrings.InfoUeber10
                Label10.Text = .LanguageStrings.InfoUeber11

                Refresh()

            End With


        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace)
        End Try

    End Sub

    Private Sub CmdNewLicense_Click(sender As Object, e As EventArgs) Handles cmdNewLicense.Click
        Try
            Me.Visible = False
            ' ShowDialog blocks until the request form closes. This dialog is then shown again
            ' briefly and closed, whatever the request form returned.
            Dim lf As New FrmLicenseRequest
            lf.ShowDialog()
            Me.Visible = True
            Me.Close()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace)
        End Try

    End Sub

End Class
