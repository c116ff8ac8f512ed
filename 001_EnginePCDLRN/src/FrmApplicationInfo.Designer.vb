<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmApplicationInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmApplicationInfo))
        Me.LabelCompanyName = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.LabelInfosAbout = New System.Windows.Forms.Label()
        Me.ValueLicenseScope = New System.Windows.Forms.Label()
        Me.LabelLicenseScope = New System.Windows.Forms.Label()
        Me.ValueLicenseVersion = New System.Windows.Forms.Label()
        Me.LabelLicenseVersion = New System.Windows.Forms.Label()
        Me.ValueOrderNumber = New System.Windows.Forms.Label()
        Me.LabelOrderNumber = New System.Windows.Forms.Label()
        Me.ValueDongleOrEID = New System.Windows.Forms.Label()
        Me.LabelDongleOrEID = New System.Windows.Forms.Label()
        Me.ValueELicenseExpireDate = New System.Windows.Forms.Label()
        Me.ValueLicenseType = New System.Windows.Forms.Label()
        Me.ValuePlant = New System.Windows.Forms.Label()
        Me.ValueCustomer = New System.Windows.Forms.Label()
        Me.LabelLicenseExpireDate = New System.Windows.Forms.Label()
        Me.LabelLicenseType = New System.Windows.Forms.Label()
        Me.LabelPlant = New System.Windows.Forms.Label()
        Me.LabelLicenseFor = New System.Windows.Forms.Label()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.PictureBoxAdditional = New System.Windows.Forms.PictureBox()
        Me.PanAllgemein = New System.Windows.Forms.Panel()
        Me.TlpVersion = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelFramework = New System.Windows.Forms.Label()
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.LblFramework = New System.Windows.Forms.Label()
        Me.PanLicense = New System.Windows.Forms.Panel()
        Me.TlpLicense = New System.Windows.Forms.TableLayoutPanel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.TlpInfo = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxAdditional, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanAllgemein.SuspendLayout()
        Me.TlpVersion.SuspendLayout()
        Me.PanLicense.SuspendLayout()
        Me.TlpLicense.SuspendLayout()
        Me.TlpInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelCompanyName
        '
        Me.LabelCompanyName.AutoSize = True
        Me.LabelCompanyName.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelCompanyName.ForeColor = System.Drawing.Color.White
        Me.LabelCompanyName.Location = New System.Drawing.Point(9, 117)
        Me.LabelCompanyName.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelCompanyName.Name = "LabelCompanyName"
        Me.LabelCompanyName.Size = New System.Drawing.Size(93, 18)
        Me.LabelCompanyName.TabIndex = 4
        Me.LabelCompanyName.Text = "Firmenname"
        '
        'LabelCopyright
        '
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCopyright.ForeColor = System.Drawing.Color.White
        Me.LabelCopyright.Location = New System.Drawing.Point(9, 93)
        Me.LabelCopyright.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(67, 18)
        Me.LabelCopyright.TabIndex = 3
        Me.LabelCopyright.Text = "Copyright"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVersion.ForeColor = System.Drawing.Color.White
        Me.LabelVersion.Location = New System.Drawing.Point(108, 3)
        Me.LabelVersion.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(53, 18)
        Me.LabelVersion.TabIndex = 2
        Me.LabelVersion.Text = "Version"
        '
        'LabelProductName
        '
        Me.LabelProductName.AutoSize = True
        Me.LabelProductName.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelProductName.ForeColor = System.Drawing.Color.White
        Me.LabelProductName.Location = New System.Drawing.Point(6, 6)
        Me.LabelProductName.Margin = New System.Windows.Forms.Padding(6)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(22, 18)
        Me.LabelProductName.TabIndex = 1
        Me.LabelProductName.Text = "OI"
        '
        'LabelInfosAbout
        '
        Me.LabelInfosAbout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelInfosAbout.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelInfosAbout.ForeColor = System.Drawing.Color.White
        Me.LabelInfosAbout.Location = New System.Drawing.Point(9, 141)
        Me.LabelInfosAbout.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelInfosAbout.Name = "LabelInfosAbout"
        Me.LabelInfosAbout.Size = New System.Drawing.Size(487, 211)
        Me.LabelInfosAbout.TabIndex = 0
        Me.LabelInfosAbout.Text = "xxxxxXXX"
        '
        'ValueLicenseScope
        '
        Me.ValueLicenseScope.AutoSize = True
        Me.ValueLicenseScope.ForeColor = System.Drawing.Color.White
        Me.ValueLicenseScope.Location = New System.Drawing.Point(53, 269)
        Me.ValueLicenseScope.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueLicenseScope.Name = "ValueLicenseScope"
        Me.ValueLicenseScope.Size = New System.Drawing.Size(48, 15)
        Me.ValueLicenseScope.TabIndex = 15
        Me.ValueLicenseScope.Text = "Umfang"
        '
        'LabelLicenseScope
        '
        Me.LabelLicenseScope.AutoSize = True
        Me.LabelLicenseScope.ForeColor = System.Drawing.Color.White
        Me.LabelLicenseScope.Location = New System.Drawing.Point(6, 269)
        Me.LabelLicenseScope.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelLicenseScope.Name = "LabelLicenseScope"
        Me.LabelLicenseScope.Size = New System.Drawing.Size(41, 45)
        Me.LabelLicenseScope.TabIndex = 14
        Me.LabelLicenseScope.Text = "Lizenzumfang"
        '
        'ValueLicenseVersion
        '
        Me.ValueLicenseVersion.AutoSize = True
        Me.ValueLicenseVersion.ForeColor = System.Drawing.Color.White
        Me.ValueLicenseVersion.Location = New System.Drawing.Point(53, 219)
        Me.ValueLicenseVersion.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueLicenseVersion.Name = "ValueLicenseVersion"
        Me.ValueLicenseVersion.Size = New System.Drawing.Size(60, 15)
        Me.ValueLicenseVersion.TabIndex = 13
        Me.ValueLicenseVersion.Text = "LicVersion"
        '
        'LabelLicenseVersion
        '
        Me.LabelLicenseVersion.AutoSize = True
        Me.LabelLicenseVersion.ForeColor = System.Drawing.Color.White
        Me.LabelLicenseVersion.Location = New System.Drawing.Point(6, 219)
        Me.LabelLicenseVersion.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelLicenseVersion.Name = "LabelLicenseVersion"
        Me.LabelLicenseVersion.Size = New System.Drawing.Size(39, 45)
        Me.LabelLicenseVersion.TabIndex = 12
        Me.LabelLicenseVersion.Text = "Lizenzversion"
        '
        'ValueOrderNumber
        '
        Me.ValueOrderNumber.AutoSize = True
        Me.ValueOrderNumber.ForeColor = System.Drawing.Color.White
        Me.ValueOrderNumber.Location = New System.Drawing.Point(53, 169)
        Me.ValueOrderNumber.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueOrderNumber.Name = "ValueOrderNumber"
        Me.ValueOrderNumber.Size = New System.Drawing.Size(45, 15)
        Me.ValueOrderNumber.TabIndex = 11
        Me.ValueOrderNumber.Text = "Auftrag"
        '
        'LabelOrderNumber
        '
        Me.LabelOrderNumber.AutoSize = True
        Me.LabelOrderNumber.ForeColor = System.Drawing.Color.White
        Me.LabelOrderNumber.Location = New System.Drawing.Point(6, 169)
        Me.LabelOrderNumber.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelOrderNumber.Name = "LabelOrderNumber"
        Me.LabelOrderNumber.Size = New System.Drawing.Size(39, 45)
        Me.LabelOrderNumber.TabIndex = 10
        Me.LabelOrderNumber.Text = "Auftragsnummer"
        '
        'ValueDongleOrEID
        '
        Me.ValueDongleOrEID.AutoSize = True
        Me.ValueDongleOrEID.ForeColor = System.Drawing.Color.White
        Me.ValueDongleOrEID.Location = New System.Drawing.Point(53, 134)
        Me.ValueDongleOrEID.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueDongleOrEID.Name = "ValueDongleOrEID"
        Me.ValueDongleOrEID.Size = New System.Drawing.Size(55, 15)
        Me.ValueDongleOrEID.TabIndex = 9
        Me.ValueDongleOrEID.Text = "DongleID"
        '
        'LabelDongleOrEID
        '
        Me.LabelDongleOrEID.AutoSize = True
        Me.LabelDongleOrEID.ForeColor = System.Drawing.Color.White
        Me.LabelDongleOrEID.Location = New System.Drawing.Point(6, 134)
        Me.LabelDongleOrEID.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelDongleOrEID.Name = "LabelDongleOrEID"
        Me.LabelDongleOrEID.Size = New System.Drawing.Size(38, 30)
        Me.LabelDongleOrEID.TabIndex = 8
        Me.LabelDongleOrEID.Text = "Dongle ID"
        '
        'ValueELicenseExpireDate
        '
        Me.ValueELicenseExpireDate.AutoSize = True
        Me.ValueELicenseExpireDate.ForeColor = System.Drawing.Color.White
        Me.ValueELicenseExpireDate.Location = New System.Drawing.Point(53, 99)
        Me.ValueELicenseExpireDate.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueELicenseExpireDate.Name = "ValueELicenseExpireDate"
        Me.ValueELicenseExpireDate.Size = New System.Drawing.Size(65, 30)
        Me.ValueELicenseExpireDate.TabIndex = 7
        Me.ValueELicenseExpireDate.Text = "Ablaufdatum"
        '
        'ValueLicenseType
        '
        Me.ValueLicenseType.AutoSize = True
        Me.ValueLicenseType.ForeColor = System.Drawing.Color.White
        Me.ValueLicenseType.Location = New System.Drawing.Point(53, 64)
        Me.ValueLicenseType.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValueLicenseType.Name = "ValueLicenseType"
        Me.ValueLicenseType.Size = New System.Drawing.Size(53, 15)
        Me.ValueLicenseType.TabIndex = 6
        Me.ValueLicenseType.Text = "Lizenzart"
        '
        'ValuePlant
        '
        Me.ValuePlant.AutoSize = True
        Me.ValuePlant.ForeColor = System.Drawing.Color.White
        Me.ValuePlant.Location = New System.Drawing.Point(53, 44)
        Me.ValuePlant.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.ValuePlant.Name = "ValuePlant"
        Me.ValuePlant.Size = New System.Drawing.Size(53, 15)
        Me.ValuePlant.TabIndex = 5
        Me.ValuePlant.Text = "Ortname"
        '
        'ValueCustomer
        '
        Me.ValueCustomer.AutoSize = True
        Me.ValueCustomer.ForeColor = System.Drawing.Color.White
        Me.ValueCustomer.Location = New System.Drawing.Point(53, 9)
        Me.ValueCustomer.Margin = New System.Windows.Forms.Padding(3, 9, 3, 2)
        Me.ValueCustomer.Name = "ValueCustomer"
        Me.ValueCustomer.Size = New System.Drawing.Size(57, 15)
        Me.ValueCustomer.TabIndex = 4
        Me.ValueCustomer.Text = "Lizenz für"
        '
        'LabelLicenseExpireDate
        '
        Me.LabelLicenseExpireDate.AutoSize = True
        Me.LabelLicenseExpireDate.ForeColor = System.Drawing.Color.White
        Me.LabelLicenseExpireDate.Location = New System.Drawing.Point(6, 99)
        Me.LabelLicenseExpireDate.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelLicenseExpireDate.Name = "LabelLicenseExpireDate"
        Me.LabelLicenseExpireDate.Size = New System.Drawing.Size(41, 30)
        Me.LabelLicenseExpireDate.TabIndex = 3
        Me.LabelLicenseExpireDate.Text = "Ablaufdatum"
        '
        'LabelLicenseType
        '
        Me.LabelLicenseType.AutoSize = True
        Me.LabelLicenseType.ForeColor = System.Drawing.Color.White
        Me.LabelLicenseType.Location = New System.Drawing.Point(6, 64)
        Me.LabelLicenseType.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelLicenseType.Name = "LabelLicenseType"
        Me.LabelLicenseType.Size = New System.Drawing.Size(39, 30)
        Me.LabelLicenseType.TabIndex = 2
        Me.LabelLicenseType.Text = "Lizenzart"
        '
        'LabelPlant
        '
        Me.LabelPlant.AutoSize = True
        Me.LabelPlant.ForeColor = System.Drawing.Color.White
        Me.LabelPlant.Location = New System.Drawing.Point(6, 44)
        Me.LabelPlant.Margin = New System.Windows.Forms.Padding(6, 3, 3, 2)
        Me.LabelPlant.Name = "LabelPlant"
        Me.LabelPlant.Size = New System.Drawing.Size(24, 15)
        Me.LabelPlant.TabIndex = 1
        Me.LabelPlant.Text = "Ort"
        '
        'LabelLicenseFor
        '
        Me.LabelLicenseFor.AutoSize = True
        Me.LabelLicenseFor.ForeColor = System.Drawing.Color.White
        Me.LabelLicenseFor.Location = New System.Drawing.Point(6, 9)
        Me.LabelLicenseFor.Margin = New System.Windows.Forms.Padding(6, 9, 3, 2)
        Me.LabelLicenseFor.Name = "LabelLicenseFor"
        Me.LabelLicenseFor.Size = New System.Drawing.Size(39, 30)
        Me.LabelLicenseFor.TabIndex = 0
        Me.LabelLicenseFor.Text = "Lizenz für"
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxLogo.ErrorImage = Nothing
        Me.PictureBoxLogo.InitialImage = Nothing
        Me.PictureBoxLogo.Location = New System.Drawing.Point(513, 9)
        Me.PictureBoxLogo.Margin = New System.Windows.Forms.Padding(3, 9, 3, 3)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(150, 45)
        Me.PictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxLogo.TabIndex = 15
        Me.PictureBoxLogo.TabStop = False
        '
        'PictureBoxAdditional
        '
        Me.PictureBoxAdditional.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxAdditional.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBoxAdditional.ErrorImage = Nothing
        Me.PictureBoxAdditional.InitialImage = Nothing
        Me.PictureBoxAdditional.Location = New System.Drawing.Point(513, 113)
        Me.PictureBoxAdditional.Margin = New System.Windows.Forms.Padding(3, 3, 3, 50)
        Me.PictureBoxAdditional.Name = "PictureBoxAdditional"
        Me.PictureBoxAdditional.Size = New System.Drawing.Size(150, 150)
        Me.PictureBoxAdditional.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxAdditional.TabIndex = 16
        Me.PictureBoxAdditional.TabStop = False
        '
        'PanAllgemein
        '
        Me.PanAllgemein.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanAllgemein.Controls.Add(Me.TlpVersion)
        Me.PanAllgemein.Controls.Add(Me.LabelCompanyName)
        Me.PanAllgemein.Controls.Add(Me.LabelProductName)
        Me.PanAllgemein.Controls.Add(Me.LabelCopyright)
        Me.PanAllgemein.Controls.Add(Me.PanLicense)
        Me.PanAllgemein.Controls.Add(Me.LabelInfosAbout)
        Me.PanAllgemein.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanAllgemein.Location = New System.Drawing.Point(3, 3)
        Me.PanAllgemein.Name = "PanAllgemein"
        Me.TlpInfo.SetRowSpan(Me.PanAllgemein, 3)
        Me.PanAllgemein.Size = New System.Drawing.Size(504, 357)
        Me.PanAllgemein.TabIndex = 18
        '
        'TlpVersion
        '
        Me.TlpVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TlpVersion.ColumnCount = 2
        Me.TlpVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 21.57598!))
        Me.TlpVersion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 78.42402!))
        Me.TlpVersion.Controls.Add(Me.LabelVersion, 1, 0)
        Me.TlpVersion.Controls.Add(Me.LabelFramework, 1, 1)
        Me.TlpVersion.Controls.Add(Me.LblVersion, 0, 0)
        Me.TlpVersion.Controls.Add(Me.LblFramework, 0, 1)
        Me.TlpVersion.Location = New System.Drawing.Point(6, 36)
        Me.TlpVersion.Margin = New System.Windows.Forms.Padding(6)
        Me.TlpVersion.Name = "TlpVersion"
        Me.TlpVersion.RowCount = 2
        Me.TlpVersion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TlpVersion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TlpVersion.Size = New System.Drawing.Size(490, 48)
        Me.TlpVersion.TabIndex = 5
        '
        'LabelFramework
        '
        Me.LabelFramework.AutoSize = True
        Me.LabelFramework.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFramework.ForeColor = System.Drawing.Color.White
        Me.LabelFramework.Location = New System.Drawing.Point(108, 27)
        Me.LabelFramework.Margin = New System.Windows.Forms.Padding(3)
        Me.LabelFramework.Name = "LabelFramework"
        Me.LabelFramework.Size = New System.Drawing.Size(76, 18)
        Me.LabelFramework.TabIndex = 2
        Me.LabelFramework.Text = "Framework"
        '
        'LblVersion
        '
        Me.LblVersion.AutoSize = True
        Me.LblVersion.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVersion.ForeColor = System.Drawing.Color.White
        Me.LblVersion.Location = New System.Drawing.Point(3, 3)
        Me.LblVersion.Margin = New System.Windows.Forms.Padding(3)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(53, 18)
        Me.LblVersion.TabIndex = 2
        Me.LblVersion.Text = "Version"
        '
        'LblFramework
        '
        Me.LblFramework.AutoSize = True
        Me.LblFramework.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFramework.ForeColor = System.Drawing.Color.White
        Me.LblFramework.Location = New System.Drawing.Point(3, 27)
        Me.LblFramework.Margin = New System.Windows.Forms.Padding(3)
        Me.LblFramework.Name = "LblFramework"
        Me.LblFramework.Size = New System.Drawing.Size(76, 18)
        Me.LblFramework.TabIndex = 2
        Me.LblFramework.Text = "Framework"
        '
        'PanLicense
        '
        Me.PanLicense.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanLicense.Controls.Add(Me.TlpLicense)
        Me.PanLicense.Location = New System.Drawing.Point(369, 107)
        Me.PanLicense.Name = "PanLicense"
        Me.PanLicense.Size = New System.Drawing.Size(127, 28)
        Me.PanLicense.TabIndex = 20
        Me.PanLicense.Visible = False
        '
        'TlpLicense
        '
        Me.TlpLicense.ColumnCount = 2
        Me.TlpLicense.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TlpLicense.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TlpLicense.Controls.Add(Me.ValueLicenseScope, 1, 7)
        Me.TlpLicense.Controls.Add(Me.ValueLicenseVersion, 1, 6)
        Me.TlpLicense.Controls.Add(Me.LabelLicenseScope, 0, 7)
        Me.TlpLicense.Controls.Add(Me.ValueOrderNumber, 1, 5)
        Me.TlpLicense.Controls.Add(Me.LabelLicenseType, 0, 2)
        Me.TlpLicense.Controls.Add(Me.ValueDongleOrEID, 1, 4)
        Me.TlpLicense.Controls.Add(Me.ValuePlant, 1, 1)
        Me.TlpLicense.Controls.Add(Me.ValueELicenseExpireDate, 1, 3)
        Me.TlpLicense.Controls.Add(Me.ValueLicenseType, 1, 2)
        Me.TlpLicense.Controls.Add(Me.ValueCustomer, 1, 0)
        Me.TlpLicense.Controls.Add(Me.LabelPlant, 0, 1)
        Me.TlpLicense.Controls.Add(Me.LabelLicenseVersion, 0, 6)
        Me.TlpLicense.Controls.Add(Me.LabelLicenseExpireDate, 0, 3)
        Me.TlpLicense.Controls.Add(Me.LabelDongleOrEID, 0, 4)
        Me.TlpLicense.Controls.Add(Me.LabelOrderNumber, 0, 5)
        Me.TlpLicense.Controls.Add(Me.LabelLicenseFor, 0, 0)
        Me.TlpLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpLicense.Location = New System.Drawing.Point(0, 0)
        Me.TlpLicense.Name = "TlpLicense"
        Me.TlpLicense.RowCount = 8
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TlpLicense.Size = New System.Drawing.Size(125, 26)
        Me.TlpLicense.TabIndex = 20
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.OKButton.FlatAppearance.BorderSize = 2
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OKButton.Font = New System.Drawing.Font("Open Sans Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.Color.White
        Me.OKButton.Location = New System.Drawing.Point(526, 321)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(137, 39)
        Me.OKButton.TabIndex = 19
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'TlpInfo
        '
        Me.TlpInfo.ColumnCount = 2
        Me.TlpInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.TlpInfo.Controls.Add(Me.PanAllgemein, 0, 0)
        Me.TlpInfo.Controls.Add(Me.PictureBoxLogo, 1, 0)
        Me.TlpInfo.Controls.Add(Me.PictureBoxAdditional, 1, 1)
        Me.TlpInfo.Controls.Add(Me.OKButton, 1, 2)
        Me.TlpInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpInfo.Location = New System.Drawing.Point(9, 9)
        Me.TlpInfo.Name = "TlpInfo"
        Me.TlpInfo.RowCount = 3
        Me.TlpInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TlpInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TlpInfo.Size = New System.Drawing.Size(666, 363)
        Me.TlpInfo.TabIndex = 20
        '
        'FrmApplicationInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(684, 381)
        Me.Controls.Add(Me.TlpInfo)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 420)
        Me.Name = "FrmApplicationInfo"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.Text = "FrmApplicationInfo"
        Me.TopMost = True
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxAdditional, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanAllgemein.ResumeLayout(False)
        Me.PanAllgemein.PerformLayout()
        Me.TlpVersion.ResumeLayout(False)
        Me.TlpVersion.PerformLayout()
        Me.PanLicense.ResumeLayout(False)
        Me.TlpLicense.ResumeLayout(False)
        Me.TlpLicense.PerformLayout()
        Me.TlpInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelCompanyName As Label
    Friend WithEvents LabelCopyright As Label
    Friend WithEvents LabelVersion As Label
    Friend WithEvents LabelProductName As Label
    Friend WithEvents LabelInfosAbout As Label
    Friend WithEvents ValueLicenseScope As Label
    Friend WithEvents LabelLicenseScope As Label
    Friend WithEvents ValueLicenseVersion As Label
    Friend WithEvents LabelLicenseVersion As Label
    Friend WithEvents ValueOrderNumber As Label
    Friend WithEvents LabelOrderNumber As Label
    Friend WithEvents ValueDongleOrEID As Label
    Friend WithEvents LabelDongleOrEID As Label
    Friend WithEvents ValueELicenseExpireDate As Label
    Friend WithEvents ValueLicenseType As Label
    Friend WithEvents ValuePlant As Label
    Friend WithEvents ValueCustomer As Label
    Friend WithEvents LabelLicenseExpireDate As Label
    Friend WithEvents LabelLicenseType As Label
    Friend WithEvents LabelPlant As Label
    Friend WithEvents LabelLicenseFor As Label
    Friend WithEvents PictureBoxLogo As PictureBox
    Friend WithEvents PictureBoxAdditional As PictureBox
    Friend WithEvents PanAllgemein As Panel
    Friend WithEvents OKButton As Button
    Friend WithEvents TlpInfo As TableLayoutPanel
    Friend WithEvents LabelFramework As Label
    Friend WithEvents TlpVersion As TableLayoutPanel
    Friend WithEvents LblVersion As Label
    Friend WithEvents LblFramework As Label
    Friend WithEvents TlpLicense As TableLayoutPanel
    Friend WithEvents PanLicense As Panel
End Class
