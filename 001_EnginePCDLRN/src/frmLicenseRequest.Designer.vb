<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLicenseRequest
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
        Me.butLizenzRequestErzeugen = New System.Windows.Forms.Button()
        Me.butEnd = New System.Windows.Forms.Button()
        Me.frame_1 = New System.Windows.Forms.GroupBox()
        Me.txtZipCode = New System.Windows.Forms.TextBox()
        Me.lblZipCode = New System.Windows.Forms.Label()
        Me.txtStreet = New System.Windows.Forms.TextBox()
        Me.lblStreet = New System.Windows.Forms.Label()
        Me.txtWerk = New System.Windows.Forms.TextBox()
        Me.txtKunde = New System.Windows.Forms.TextBox()
        Me.lblcaption1 = New System.Windows.Forms.Label()
        Me.lblcaption2 = New System.Windows.Forms.Label()
        Me.PanPcdEid = New System.Windows.Forms.Panel()
        Me.BtGetPcdEid = New System.Windows.Forms.Button()
        Me.TbPcdEid = New System.Windows.Forms.TextBox()
        Me.LblPcdEid = New System.Windows.Forms.Label()
        Me.lblZusatzoptionen = New System.Windows.Forms.Label()
        Me.Optionsliste = New System.Windows.Forms.ListBox()
        Me.frame_Lizenz = New System.Windows.Forms.GroupBox()
        Me.optZeitlichBegrenzte = New System.Windows.Forms.RadioButton()
        Me.panType = New System.Windows.Forms.Panel()
        Me.rbtFloating = New System.Windows.Forms.RadioButton()
        Me.rbtSingle = New System.Windows.Forms.RadioButton()
        Me.txtOrderNumber = New System.Windows.Forms.TextBox()
        Me.lblOrderNumber = New System.Windows.Forms.Label()
        Me.optZeitlichUnbegrenzte = New System.Windows.Forms.RadioButton()
        Me.optDemolizenz = New System.Windows.Forms.RadioButton()
        Me.tbx_Help = New System.Windows.Forms.TextBox()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.frame_1.SuspendLayout()
        Me.PanPcdEid.SuspendLayout()
        Me.frame_Lizenz.SuspendLayout()
        Me.panType.SuspendLayout()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butLizenzRequestErzeugen
        '
        Me.butLizenzRequestErzeugen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butLizenzRequestErzeugen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butLizenzRequestErzeugen.FlatAppearance.BorderSize = 2
        Me.butLizenzRequestErzeugen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butLizenzRequestErzeugen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butLizenzRequestErzeugen.Location = New System.Drawing.Point(434, 361)
        Me.butLizenzRequestErzeugen.Margin = New System.Windows.Forms.Padding(9)
        Me.butLizenzRequestErzeugen.Name = "butLizenzRequestErzeugen"
        Me.butLizenzRequestErzeugen.Size = New System.Drawing.Size(160, 38)
        Me.butLizenzRequestErzeugen.TabIndex = 12
        Me.butLizenzRequestErzeugen.Text = "Datei erzeugen"
        '
        'butEnd
        '
        Me.butEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butEnd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butEnd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.butEnd.FlatAppearance.BorderSize = 2
        Me.butEnd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butEnd.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butEnd.Location = New System.Drawing.Point(612, 361)
        Me.butEnd.Margin = New System.Windows.Forms.Padding(9)
        Me.butEnd.Name = "butEnd"
        Me.butEnd.Size = New System.Drawing.Size(160, 38)
        Me.butEnd.TabIndex = 13
        Me.butEnd.Text = "Abbrechen"
        '
        'frame_1
        '
        Me.frame_1.Controls.Add(Me.txtZipCode)
        Me.frame_1.Controls.Add(Me.lblZipCode)
        Me.frame_1.Controls.Add(Me.txtStreet)
        Me.frame_1.Controls.Add(Me.lblStreet)
        Me.frame_1.Controls.Add(Me.txtWerk)
        Me.frame_1.Controls.Add(Me.txtKunde)
        Me.frame_1.Controls.Add(Me.lblcaption1)
        Me.frame_1.Controls.Add(Me.lblcaption2)
        Me.frame_1.Controls.Add(Me.PanPcdEid)
        Me.frame_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.frame_1.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frame_1.ForeColor = System.Drawing.Color.White
        Me.frame_1.Location = New System.Drawing.Point(12, 12)
        Me.frame_1.Name = "frame_1"
        Me.frame_1.Size = New System.Drawing.Size(332, 303)
        Me.frame_1.TabIndex = 4
        Me.frame_1.TabStop = False
        Me.frame_1.Text = "Kundendaten"
        '
        'txtZipCode
        '
        Me.txtZipCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtZipCode.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZipCode.ForeColor = System.Drawing.Color.White
        Me.txtZipCode.Location = New System.Drawing.Point(6, 134)
        Me.txtZipCode.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtZipCode.Name = "txtZipCode"
        Me.txtZipCode.Size = New System.Drawing.Size(320, 22)
        Me.txtZipCode.TabIndex = 3
        '
        'lblZipCode
        '
        Me.lblZipCode.AutoSize = True
        Me.lblZipCode.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZipCode.Location = New System.Drawing.Point(6, 115)
        Me.lblZipCode.Margin = New System.Windows.Forms.Padding(3)
        Me.lblZipCode.Name = "lblZipCode"
        Me.lblZipCode.Size = New System.Drawing.Size(26, 15)
        Me.lblZipCode.TabIndex = 11
        Me.lblZipCode.Text = "PLZ"
        '
        'txtStreet
        '
        Me.txtStreet.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtStreet.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStreet.ForeColor = System.Drawing.Color.White
        Me.txtStreet.Location = New System.Drawing.Point(6, 87)
        Me.txtStreet.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtStreet.Name = "txtStreet"
        Me.txtStreet.Size = New System.Drawing.Size(320, 22)
        Me.txtStreet.TabIndex = 2
        '
        'lblStreet
        '
        Me.lblStreet.AutoSize = True
        Me.lblStreet.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStreet.Location = New System.Drawing.Point(6, 68)
        Me.lblStreet.Margin = New System.Windows.Forms.Padding(3)
        Me.lblStreet.Name = "lblStreet"
        Me.lblStreet.Size = New System.Drawing.Size(40, 15)
        Me.lblStreet.TabIndex = 9
        Me.lblStreet.Text = "Straße"
        '
        'txtWerk
        '
        Me.txtWerk.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtWerk.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWerk.ForeColor = System.Drawing.Color.White
        Me.txtWerk.Location = New System.Drawing.Point(6, 181)
        Me.txtWerk.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtWerk.Name = "txtWerk"
        Me.txtWerk.Size = New System.Drawing.Size(320, 22)
        Me.txtWerk.TabIndex = 4
        '
        'txtKunde
        '
        Me.txtKunde.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtKunde.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKunde.ForeColor = System.Drawing.Color.White
        Me.txtKunde.Location = New System.Drawing.Point(6, 40)
        Me.txtKunde.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtKunde.MaxLength = 50
        Me.txtKunde.Name = "txtKunde"
        Me.txtKunde.Size = New System.Drawing.Size(320, 22)
        Me.txtKunde.TabIndex = 1
        '
        'lblcaption1
        '
        Me.lblcaption1.AutoSize = True
        Me.lblcaption1.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcaption1.Location = New System.Drawing.Point(6, 23)
        Me.lblcaption1.Margin = New System.Windows.Forms.Padding(3)
        Me.lblcaption1.Name = "lblcaption1"
        Me.lblcaption1.Size = New System.Drawing.Size(72, 15)
        Me.lblcaption1.TabIndex = 4
        Me.lblcaption1.Text = "Firmenname"
        '
        'lblcaption2
        '
        Me.lblcaption2.AutoSize = True
        Me.lblcaption2.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcaption2.Location = New System.Drawing.Point(6, 162)
        Me.lblcaption2.Margin = New System.Windows.Forms.Padding(3)
        Me.lblcaption2.Name = "lblcaption2"
        Me.lblcaption2.Size = New System.Drawing.Size(24, 15)
        Me.lblcaption2.TabIndex = 3
        Me.lblcaption2.Text = "Ort"
        '
        'PanPcdEid
        '
        Me.PanPcdEid.Controls.Add(Me.BtGetPcdEid)
        Me.PanPcdEid.Controls.Add(Me.TbPcdEid)
        Me.PanPcdEid.Controls.Add(Me.LblPcdEid)
        Me.PanPcdEid.Location = New System.Drawing.Point(6, 216)
        Me.PanPcdEid.Name = "PanPcdEid"
        Me.PanPcdEid.Size = New System.Drawing.Size(320, 81)
        Me.PanPcdEid.TabIndex = 14
        Me.PanPcdEid.Visible = False
        '
        'BtGetPcdEid
        '
        Me.BtGetPcdEid.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtGetPcdEid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtGetPcdEid.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtGetPcdEid.Location = New System.Drawing.Point(210, 26)
        Me.BtGetPcdEid.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.BtGetPcdEid.Name = "BtGetPcdEid"
        Me.BtGetPcdEid.Size = New System.Drawing.Size(110, 23)
        Me.BtGetPcdEid.TabIndex = 14
        Me.BtGetPcdEid.Text = "Get PC-DMIS EID"
        Me.BtGetPcdEid.UseVisualStyleBackColor = True
        '
        'TbPcdEid
        '
        Me.TbPcdEid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TbPcdEid.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbPcdEid.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbPcdEid.ForeColor = System.Drawing.Color.White
        Me.TbPcdEid.Location = New System.Drawing.Point(0, 55)
        Me.TbPcdEid.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.TbPcdEid.Name = "TbPcdEid"
        Me.TbPcdEid.ReadOnly = True
        Me.TbPcdEid.Size = New System.Drawing.Size(320, 22)
        Me.TbPcdEid.TabIndex = 13
        '
        'LblPcdEid
        '
        Me.LblPcdEid.AutoSize = True
        Me.LblPcdEid.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPcdEid.Location = New System.Drawing.Point(0, 34)
        Me.LblPcdEid.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.LblPcdEid.Name = "LblPcdEid"
        Me.LblPcdEid.Size = New System.Drawing.Size(72, 15)
        Me.LblPcdEid.TabIndex = 12
        Me.LblPcdEid.Text = "PC-DMIS EID"
        '
        'lblZusatzoptionen
        '
        Me.lblZusatzoptionen.AutoSize = True
        Me.lblZusatzoptionen.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZusatzoptionen.Location = New System.Drawing.Point(6, 192)
        Me.lblZusatzoptionen.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lblZusatzoptionen.Name = "lblZusatzoptionen"
        Me.lblZusatzoptionen.Size = New System.Drawing.Size(88, 15)
        Me.lblZusatzoptionen.TabIndex = 8
        Me.lblZusatzoptionen.Text = "Zusatzoptionen"
        '
        'Optionsliste
        '
        Me.Optionsliste.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.Optionsliste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Optionsliste.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Optionsliste.ForeColor = System.Drawing.Color.White
        Me.Optionsliste.FormattingEnabled = True
        Me.Optionsliste.ItemHeight = 15
        Me.Optionsliste.Location = New System.Drawing.Point(9, 216)
        Me.Optionsliste.MultiColumn = True
        Me.Optionsliste.Name = "Optionsliste"
        Me.Optionsliste.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.Optionsliste.Size = New System.Drawing.Size(407, 77)
        Me.Optionsliste.TabIndex = 11
        '
        'frame_Lizenz
        '
        Me.frame_Lizenz.Controls.Add(Me.optZeitlichBegrenzte)
        Me.frame_Lizenz.Controls.Add(Me.panType)
        Me.frame_Lizenz.Controls.Add(Me.txtOrderNumber)
        Me.frame_Lizenz.Controls.Add(Me.lblOrderNumber)
        Me.frame_Lizenz.Controls.Add(Me.Optionsliste)
        Me.frame_Lizenz.Controls.Add(Me.lblZusatzoptionen)
        Me.frame_Lizenz.Controls.Add(Me.optZeitlichUnbegrenzte)
        Me.frame_Lizenz.Controls.Add(Me.optDemolizenz)
        Me.frame_Lizenz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.frame_Lizenz.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frame_Lizenz.ForeColor = System.Drawing.Color.White
        Me.frame_Lizenz.Location = New System.Drawing.Point(350, 12)
        Me.frame_Lizenz.Name = "frame_Lizenz"
        Me.frame_Lizenz.Size = New System.Drawing.Size(422, 303)
        Me.frame_Lizenz.TabIndex = 5
        Me.frame_Lizenz.TabStop = False
        Me.frame_Lizenz.Text = "Lizenztyp"
        '
        'optZeitlichBegrenzte
        '
        Me.optZeitlichBegrenzte.AutoSize = True
        Me.optZeitlichBegrenzte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optZeitlichBegrenzte.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optZeitlichBegrenzte.Location = New System.Drawing.Point(6, 48)
        Me.optZeitlichBegrenzte.Name = "optZeitlichBegrenzte"
        Me.optZeitlichBegrenzte.Size = New System.Drawing.Size(150, 19)
        Me.optZeitlichBegrenzte.TabIndex = 6
        Me.optZeitlichBegrenzte.Text = "Zeitlich begrenzte Lizenz"
        Me.optZeitlichBegrenzte.UseVisualStyleBackColor = True
        '
        'panType
        '
        Me.panType.Controls.Add(Me.rbtFloating)
        Me.panType.Controls.Add(Me.rbtSingle)
        Me.panType.Location = New System.Drawing.Point(20, 98)
        Me.panType.Name = "panType"
        Me.panType.Size = New System.Drawing.Size(396, 32)
        Me.panType.TabIndex = 5
        Me.panType.Visible = False
        '
        'rbtFloating
        '
        Me.rbtFloating.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtFloating.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtFloating.Location = New System.Drawing.Point(196, 3)
        Me.rbtFloating.Name = "rbtFloating"
        Me.rbtFloating.Size = New System.Drawing.Size(187, 19)
        Me.rbtFloating.TabIndex = 9
        Me.rbtFloating.Text = "Floating"
        Me.rbtFloating.UseVisualStyleBackColor = True
        Me.rbtFloating.Visible = False
        '
        'rbtSingle
        '
        Me.rbtSingle.Checked = True
        Me.rbtSingle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtSingle.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSingle.Location = New System.Drawing.Point(3, 3)
        Me.rbtSingle.Name = "rbtSingle"
        Me.rbtSingle.Size = New System.Drawing.Size(187, 19)
        Me.rbtSingle.TabIndex = 8
        Me.rbtSingle.TabStop = True
        Me.rbtSingle.Text = "Single_"
        Me.rbtSingle.UseVisualStyleBackColor = True
        Me.rbtSingle.Visible = False
        '
        'txtOrderNumber
        '
        Me.txtOrderNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtOrderNumber.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrderNumber.ForeColor = System.Drawing.Color.White
        Me.txtOrderNumber.Location = New System.Drawing.Point(158, 136)
        Me.txtOrderNumber.Name = "txtOrderNumber"
        Me.txtOrderNumber.Size = New System.Drawing.Size(258, 22)
        Me.txtOrderNumber.TabIndex = 10
        '
        'lblOrderNumber
        '
        Me.lblOrderNumber.AutoSize = True
        Me.lblOrderNumber.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrderNumber.Location = New System.Drawing.Point(6, 139)
        Me.lblOrderNumber.Name = "lblOrderNumber"
        Me.lblOrderNumber.Size = New System.Drawing.Size(94, 15)
        Me.lblOrderNumber.TabIndex = 2
        Me.lblOrderNumber.Text = "Auftragsnummer"
        '
        'optZeitlichUnbegrenzte
        '
        Me.optZeitlichUnbegrenzte.AutoSize = True
        Me.optZeitlichUnbegrenzte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optZeitlichUnbegrenzte.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optZeitlichUnbegrenzte.Location = New System.Drawing.Point(6, 73)
        Me.optZeitlichUnbegrenzte.Name = "optZeitlichUnbegrenzte"
        Me.optZeitlichUnbegrenzte.Size = New System.Drawing.Size(164, 19)
        Me.optZeitlichUnbegrenzte.TabIndex = 7
        Me.optZeitlichUnbegrenzte.Tag = ""
        Me.optZeitlichUnbegrenzte.Text = "Zeitlich unbegrenzte Lizenz"
        Me.optZeitlichUnbegrenzte.UseVisualStyleBackColor = True
        '
        'optDemolizenz
        '
        Me.optDemolizenz.AutoSize = True
        Me.optDemolizenz.Checked = True
        Me.optDemolizenz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optDemolizenz.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDemolizenz.Location = New System.Drawing.Point(6, 23)
        Me.optDemolizenz.Name = "optDemolizenz"
        Me.optDemolizenz.Size = New System.Drawing.Size(219, 19)
        Me.optDemolizenz.TabIndex = 5
        Me.optDemolizenz.TabStop = True
        Me.optDemolizenz.Text = "Zeitlich begrenzte Lizenz (Demolizenz)"
        Me.optDemolizenz.UseVisualStyleBackColor = True
        '
        'tbx_Help
        '
        Me.tbx_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.tbx_Help.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbx_Help.ForeColor = System.Drawing.Color.White
        Me.tbx_Help.Location = New System.Drawing.Point(12, 327)
        Me.tbx_Help.Margin = New System.Windows.Forms.Padding(9)
        Me.tbx_Help.Name = "tbx_Help"
        Me.tbx_Help.Size = New System.Drawing.Size(760, 15)
        Me.tbx_Help.TabIndex = 14
        Me.tbx_Help.Text = "Bitte senden Sie Ihre Lizenzanforderung an die e-mail Adresse software@licensing.example"
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxLogo.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.PictureBoxLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBoxLogo.Location = New System.Drawing.Point(12, 354)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(150, 45)
        Me.PictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxLogo.TabIndex = 0
        Me.PictureBoxLogo.TabStop = False
        '
        'FrmLicenseRequest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 411)
        Me.Controls.Add(Me.tbx_Help)
        Me.Controls.Add(Me.PictureBoxLogo)
        Me.Controls.Add(Me.frame_Lizenz)
        Me.Controls.Add(Me.frame_1)
        Me.Controls.Add(Me.butLizenzRequestErzeugen)
        Me.Controls.Add(Me.butEnd)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLicenseRequest"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.frame_1.ResumeLayout(False)
        Me.frame_1.PerformLayout()
        Me.PanPcdEid.ResumeLayout(False)
        Me.PanPcdEid.PerformLayout()
        Me.frame_Lizenz.ResumeLayout(False)
        Me.frame_Lizenz.PerformLayout()
        Me.panType.ResumeLayout(False)
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butLizenzRequestErzeugen As System.Windows.Forms.Button
    Friend WithEvents butEnd As System.Windows.Forms.Button
    Friend WithEvents frame_1 As System.Windows.Forms.GroupBox
    Friend WithEvents frame_Lizenz As System.Windows.Forms.GroupBox
    Friend WithEvents optZeitlichUnbegrenzte As System.Windows.Forms.RadioButton
    Friend WithEvents optDemolizenz As System.Windows.Forms.RadioButton
    Friend WithEvents txtOrderNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderNumber As System.Windows.Forms.Label
    Friend WithEvents lblcaption1 As System.Windows.Forms.Label
    Friend WithEvents lblcaption2 As System.Windows.Forms.Label
    Friend WithEvents txtWerk As System.Windows.Forms.TextBox
    Friend WithEvents txtKunde As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblZusatzoptionen As System.Windows.Forms.Label
    Friend WithEvents Optionsliste As System.Windows.Forms.ListBox
    Friend WithEvents panType As System.Windows.Forms.Panel
    Friend WithEvents rbtFloating As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSingle As System.Windows.Forms.RadioButton
    Friend WithEvents optZeitlichBegrenzte As System.Windows.Forms.RadioButton
    Friend WithEvents txtZipCode As System.Windows.Forms.TextBox
    Friend WithEvents lblZipCode As System.Windows.Forms.Label
    Friend WithEvents txtStreet As System.Windows.Forms.TextBox
    Friend WithEvents lblStreet As System.Windows.Forms.Label
    Friend WithEvents tbx_Help As System.Windows.Forms.TextBox
    Friend WithEvents TbPcdEid As System.Windows.Forms.TextBox
    Friend WithEvents LblPcdEid As System.Windows.Forms.Label
    Friend WithEvents PanPcdEid As System.Windows.Forms.Panel
    Friend WithEvents BtGetPcdEid As Button
End Class
