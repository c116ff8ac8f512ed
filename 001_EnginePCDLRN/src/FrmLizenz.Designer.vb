<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLizenz
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmd_Verlassen = New System.Windows.Forms.Button()
        Me.cmdNewLicense = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblOptionen = New System.Windows.Forms.Label()
        Me.lblOptionenText = New System.Windows.Forms.Label()
        Me.lbl_LizenzUmfang = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Lbl_Lizenzversion = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Lbl_Auftragsnummer = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Lbl_DongleID = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Lbl_Datum = New System.Windows.Forms.Label()
        Me.Lbl_art = New System.Windows.Forms.Label()
        Me.Lbl_Werk = New System.Windows.Forms.Label()
        Me.lbl_Kunde = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmd_Verlassen
        '
        Me.cmd_Verlassen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_Verlassen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmd_Verlassen.FlatAppearance.BorderSize = 2
        Me.cmd_Verlassen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_Verlassen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Verlassen.Location = New System.Drawing.Point(475, 130)
        Me.cmd_Verlassen.Name = "cmd_Verlassen"
        Me.cmd_Verlassen.Size = New System.Drawing.Size(207, 46)
        Me.cmd_Verlassen.TabIndex = 0
        Me.cmd_Verlassen.Text = "OK"
        '
        'cmdNewLicense
        '
        Me.cmdNewLicense.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewLicense.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNewLicense.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.cmdNewLicense.FlatAppearance.BorderSize = 2
        Me.cmdNewLicense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNewLicense.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewLicense.Location = New System.Drawing.Point(475, 182)
        Me.cmdNewLicense.Name = "cmdNewLicense"
        Me.cmdNewLicense.Size = New System.Drawing.Size(207, 52)
        Me.cmdNewLicense.TabIndex = 1
        Me.cmdNewLicense.Text = "Neue Lizenz beantragen"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblOptionen)
        Me.GroupBox1.Controls.Add(Me.lblOptionenText)
        Me.GroupBox1.Controls.Add(Me.lbl_LizenzUmfang)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Lbl_Lizenzversion)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Lbl_Auftragsnummer)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Lbl_DongleID)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Lbl_Datum)
        Me.GroupBox1.Controls.Add(Me.Lbl_art)
        Me.GroupBox1.Controls.Add(Me.Lbl_Werk)
        Me.GroupBox1.Controls.Add(Me.lbl_Kunde)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(12, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(454, 220)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'lblOptionen
        '
        Me.lblOptionen.AutoSize = True
        Me.lblOptionen.Location = New System.Drawing.Point(149, 189)
        Me.lblOptionen.Margin = New System.Windows.Forms.Padding(3)
        Me.lblOptionen.Name = "lblOptionen"
        Me.lblOptionen.Size = New System.Drawing.Size(63, 15)
        Me.lblOptionen.TabIndex = 19
        Me.lblOptionen.Text = "LicOptions"
        '
        'lblOptionenText
        '
        Me.lblOptionenText.AutoSize = True
        Me.lblOptionenText.Location = New System.Drawing.Point(6, 189)
        Me.lblOptionenText.Margin = New System.Windows.Forms.Padding(3)
        Me.lblOptionenText.Name = "lblOptionenText"
        Me.lblOptionenText.Size = New System.Drawing.Size(92, 15)
        Me.lblOptionenText.TabIndex = 18
        Me.lblOptionenText.Text = "Lizenz Optionen"
        '
        'lbl_LizenzUmfang
        '
        Me.lbl_LizenzUmfang.AutoSize = True
        Me.lbl_LizenzUmfang.Location = New System.Drawing.Point(149, 168)
        Me.lbl_LizenzUmfang.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl_LizenzUmfang.Name = "lbl_LizenzUmfang"
        Me.lbl_LizenzUmfang.Size = New System.Drawing.Size(48, 15)
        Me.lbl_LizenzUmfang.TabIndex = 15
        Me.lbl_LizenzUmfang.Text = "Umfang"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 168)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(79, 15)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Lizenzumfang"
        '
        'Lbl_Lizenzversion
        '
        Me.Lbl_Lizenzversion.AutoSize = True
        Me.Lbl_Lizenzversion.Location = New System.Drawing.Point(149, 147)
        Me.Lbl_Lizenzversion.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_Lizenzversion.Name = "Lbl_Lizenzversion"
        Me.Lbl_Lizenzversion.Size = New System.Drawing.Size(84, 15)
        Me.Lbl_Lizenzversion.TabIndex = 13
        Me.Lbl_Lizenzversion.Text = "LicenseVersion"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 147)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 15)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Lizenzversion"
        '
        'Lbl_Auftragsnummer
        '
        Me.Lbl_Auftragsnummer.AutoSize = True
        Me.Lbl_Auftragsnummer.Location = New System.Drawing.Point(149, 126)
        Me.Lbl_Auftragsnummer.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_Auftragsnummer.Name = "Lbl_Auftragsnummer"
        Me.Lbl_Auftragsnummer.Size = New System.Drawing.Size(45, 15)
        Me.Lbl_Auftragsnummer.TabIndex = 11
        Me.Lbl_Auftragsnummer.Text = "Auftrag"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 126)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 15)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Auftragsnummer"
        '
        'Lbl_DongleID
        '
        Me.Lbl_DongleID.AutoSize = True
        Me.Lbl_DongleID.Location = New System.Drawing.Point(149, 105)
        Me.Lbl_DongleID.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_DongleID.Name = "Lbl_DongleID"
        Me.Lbl_DongleID.Size = New System.Drawing.Size(55, 15)
        Me.Lbl_DongleID.TabIndex = 9
        Me.Lbl_DongleID.Text = "DongleID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 105)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Dongle ID"
        '
        'Lbl_Datum
        '
        Me.Lbl_Datum.AutoSize = True
        Me.Lbl_Datum.Location = New System.Drawing.Point(149, 84)
        Me.Lbl_Datum.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_Datum.Name = "Lbl_Datum"
        Me.Lbl_Datum.Size = New System.Drawing.Size(75, 15)
        Me.Lbl_Datum.TabIndex = 7
        Me.Lbl_Datum.Text = "Ablaufdatum"
        '
        'Lbl_art
        '
        Me.Lbl_art.AutoSize = True
        Me.Lbl_art.Location = New System.Drawing.Point(149, 63)
        Me.Lbl_art.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_art.Name = "Lbl_art"
        Me.Lbl_art.Size = New System.Drawing.Size(53, 15)
        Me.Lbl_art.TabIndex = 6
        Me.Lbl_art.Text = "Lizenzart"
        '
        'Lbl_Werk
        '
        Me.Lbl_Werk.AutoSize = True
        Me.Lbl_Werk.Location = New System.Drawing.Point(149, 42)
        Me.Lbl_Werk.Margin = New System.Windows.Forms.Padding(3)
        Me.Lbl_Werk.Name = "Lbl_Werk"
        Me.Lbl_Werk.Size = New System.Drawing.Size(62, 15)
        Me.Lbl_Werk.TabIndex = 5
        Me.Lbl_Werk.Text = "Werkname"
        '
        'lbl_Kunde
        '
        Me.lbl_Kunde.AutoSize = True
        Me.lbl_Kunde.Location = New System.Drawing.Point(149, 21)
        Me.lbl_Kunde.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl_Kunde.Name = "lbl_Kunde"
        Me.lbl_Kunde.Size = New System.Drawing.Size(57, 15)
        Me.lbl_Kunde.TabIndex = 4
        Me.lbl_Kunde.Text = "Lizenz für"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 84)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Ablaufdatum"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 63)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Lizenzart"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 42)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 15)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Ort"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Lizenz für"
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBoxLogo.Location = New System.Drawing.Point(503, 26)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(150, 45)
        Me.PictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxLogo.TabIndex = 3
        Me.PictureBoxLogo.TabStop = False
        '
        'FrmLizenz
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.CancelButton = Me.cmdNewLicense
        Me.ClientSize = New System.Drawing.Size(694, 249)
        Me.Controls.Add(Me.PictureBoxLogo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdNewLicense)
        Me.Controls.Add(Me.cmd_Verlassen)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLizenz"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lizenzinformation für PC-DMIS  OI"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmd_Verlassen As Windows.Forms.Button
    Friend WithEvents cmdNewLicense As Windows.Forms.Button
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents Lbl_Datum As Windows.Forms.Label
    Friend WithEvents Lbl_art As Windows.Forms.Label
    Friend WithEvents Lbl_Werk As Windows.Forms.Label
    Friend WithEvents lbl_Kunde As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Lbl_DongleID As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Lbl_Auftragsnummer As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents lbl_LizenzUmfang As Windows.Forms.Label
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents Lbl_Lizenzversion As Windows.Forms.Label
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents PictureBoxLogo As Windows.Forms.PictureBox
    Friend WithEvents lblOptionen As Windows.Forms.Label
    Friend WithEvents lblOptionenText As Windows.Forms.Label
End Class
