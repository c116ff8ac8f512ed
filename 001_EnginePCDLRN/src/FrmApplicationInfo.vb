Imports Engine_PCDLRN.MdlFunktionen

Public Class FrmApplicationInfo
    Private Sub FrmApplicationInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The settings object is read once here, and every later step uses this local copy.
            Dim _LanguageStringsAppInformations As License.MSGBoxComments_ApplicationInformations = MSGBoxComments_ApplicationInformations_LanguageStrings
            ' Hiding the main form has to run on the UI thread. The null-conditional call skips
            ' the hide when no main form is set.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() _LanguageStringsAppInformations.MainForm?.Hide())
            Else
                _LanguageStringsAppInformations.MainForm?.Hide()
            End If
            WindowTheme(Me, _LanguageStringsAppInformations, PictureBoxLogo)
            SetLayoutOptionLightStyle(CType(Me, Form), _LanguageStringsAppInformations.LayoutOptionLight)
            PictureBoxLogo.BackgroundImage = _LanguageStringsAppInformations.PictureLogo
            PictureBoxAdditional.BackgroundImage = _LanguageStringsAppInformations.PictureAdditional
            ' ImageLayout.None is replaced with Stretch so the logo fills its box. Any other
            ' layout is used as configured, and the additional picture below follows the same
            ' rule.
            Select Case _LanguageStringsAppInformations.LogoImageLayout
                Case ImageLayout.None
                    PictureBoxLogo.BackgroundImageLayout = ImageLayout.Stretch
                Case Else
                    PictureBoxLogo.BackgroundImageLayout = _LanguageStringsAppInformations.LogoImageLayout
            End Select
            Select Case _LanguageStringsAppInformations.AdditionalImageLayout
                Case ImageLayout.None
                    PictureBoxAdditional.BackgroundImageLayout = ImageLayout.Stretch
                Case Else
                    PictureBoxAdditional.BackgroundImageLayout = _LanguageStringsAppInformations.AdditionalImageLayout
            End Select
            Me.Text = _LanguageStringsAppInformations.LanguageStrings.InfoUeber0
            OKButton.Text = _LanguageStringsAppInformations.LanguageStrings.InfoUeber1
            LabelProductName.Text = My.Application.Info.AssemblyName
            ' The build date is the UTC last-write time of the executable. Its path is
            ' ApplicationPath joined directly to AssemblyName and ".exe", so ApplicationPath must
            ' already end with a path separator. The format gives the full month name, a two-digit
            ' day and a four-digit year.
            Dim strBuildINFODateTime As String = Format(My.Computer.FileSystem.GetFileInfo(_LanguageStringsAppInformations.ApplicationPath & My.Application.Info.AssemblyName & ".exe").LastWriteTimeUtc, "MMMM dd yyyy")
            ' Only the exact word "Beta", in any letter case, marks a beta build. Anything else
            ' counts as a release.
            Dim IsBetaVersion As Boolean = _LanguageStringsAppInformations.LanguageStrings.InfoUeberIsBETAVersion.Equals("Beta", StringComparison.InvariantCultureIgnoreCase)
            LabelVersion.Text = AktuellerTitel(IsBetaVersion) & " (" & _LanguageStringsAppInformations.LanguageStrings.InfoUeberUsedCPU & ")   " & _LanguageStringsAppInformations.LanguageStrings.InfoUeber24 & " - " & strBuildINFODateTime
            Dim strCopyRightNew As String = My.Application.Info.Copyright
            If Not strCopyRightNew.StartsWith("Copyright") Then strCopyRightNew = String.Format("Copyright © {0}", strCopyRightNew)
            LabelCopyright.Text = strCopyRightNew
            LabelFramework.Text = AssemblyFrameWork()
            LabelCompanyName.Visible = False
            Dim tempInfoText As String = _LanguageStringsAppInformations.LanguageStrings.InfoUeber18 & vbCrLf & _LanguageStringsAppInformations.LanguageStrings.InfoUeber19 & vbCrLf & _LanguageStringsAppInformations.LanguageStrings.InfoUeber20 & vbCrLf & vbCrLf &
                _LanguageStringsAppInformations.LanguageStrings.InfoUeber21 & vbCrLf & _LanguageStringsAppInformations.LanguageStrings.InfoUeber22 & vbCrLf & _LanguageStringsAppInformations.LanguageStrings.InfoUeber23 & vbCrLf
            LabelInfosAbout.Text = tempInfoText
            ' Aligns this dialog's top-left corner with the main form. Without a main form it goes
            ' to the screen origin.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              If _LanguageStringsAppInformations.MainForm IsNot Nothing Then
                                  Me.Left = _LanguageStringsAppInformations.MainForm.Left
                                  Me.Top = _LanguageStringsAppInformations.MainForm.Top
                              Else
                                  Me.Left = 0
                                  Me.Top = 0
                              End If
                          End Sub)
            Else
                If _LanguageStringsAppInformations.MainForm IsNot Nothing Then
                    Me.Left = _LanguageStringsAppInformations.MainForm.Left
                    Me.Top = _LanguageStringsAppInformations.MainForm.Top
                Else
                    Me.Left = 0
                    Me.Top = 0
                End If
            End If
        Catch ex As Exception
            ' On failure the stack trace is logged to the all-users settings folder. The dialog
            ' still opens with whatever was set before the error.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
    End Sub

    Private Function AktuellerTitel(Optional BetaVersion As Boolean = False) As String
        Try
            Dim ProductVersion As String = Application.ProductVersion
            ' A version such as "1.2.3" has three dot-separated parts and is returned directly
            ' with the optional " BETA" suffix. A version like "1.2" falls through to the file
            ' version instead.
            Dim boolCountOfString As Boolean = ProductVersion.Split(".").Length > 2
            Dim strBetaVersion As String = If(BetaVersion, " BETA", "")
            If boolCountOfString Then Return String.Format("{0}{1}", ProductVersion, strBetaVersion)
            Dim fileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' All four file-version parts are used. The format string puts a space before the
            ' suffix, so a release gets a trailing space.
            Return String.Format("{0}.{1}.{2}.{3} {4}", fileVersionInfo.FileMajorPart, fileVersionInfo.FileMinorPart, fileVersionInfo.FileBuildPart, fileVersionInfo.FilePrivatePart, strBetaVersion)
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
        ' An empty string is returned only after an exception.
        Return ""
    End Function

    Private Function AssemblyFrameWork() As String
        Try
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly

            ' NamedArguments(0) of TargetFrameworkAttribute is read as the display name. If the
            ' attribute or that argument is missing, the exception is swallowed and Nothing is
            ' returned, which leaves the label empty.
            Dim au As System.Reflection.CustomAttributeData = assembly.CustomAttributes.FirstOrDefault(Function(a) a.AttributeType Is GetType(System.Runtime.Versioning.TargetFrameworkAttribute))
            Dim strVersion As String = au.NamedArguments(0).TypedValue.Value.ToString()
            Return String.Format("{0}", strVersion)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, "", True)
        End Try
    End Sub
End Class
