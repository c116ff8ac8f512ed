Imports Engine_PCDLRN.CustControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmAppLicRequest
   Inherits System.Windows.Forms.Form

   'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
   <System.Diagnostics.DebuggerNonUserCode()>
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
   <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
      Me.PanRequest = New System.Windows.Forms.Panel()
      Me.TlpRequest = New System.Windows.Forms.TableLayoutPanel()
      Me.LbCustomer = New System.Windows.Forms.Label()
      Me.LbStreet = New System.Windows.Forms.Label()
      Me.LbZipCode = New System.Windows.Forms.Label()
      Me.LbPlant = New System.Windows.Forms.Label()
      Me.LbEID = New System.Windows.Forms.Label()
      Me.LbOptions = New System.Windows.Forms.Label()
      Me.PanType = New System.Windows.Forms.Panel()
      Me.RbAbonement = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.RbPurchased = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.RbDemo = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.TbCustomer = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.TbStreet = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.TbZipCode = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.TbPlant = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.TbEID = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.LbLicType = New System.Windows.Forms.Label()
      Me.TbEmail = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.PanVolume = New System.Windows.Forms.Panel()
      Me.RbEnterprise = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.RbCorporate = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.RbSingle = New Engine_PCDLRN.CustControl.CustomRadioButton()
      Me.BtCreate = New System.Windows.Forms.Button()
      Me.BtEID = New System.Windows.Forms.Button()
      Me.LineType = New System.Windows.Forms.PictureBox()
      Me.LineVolume = New System.Windows.Forms.PictureBox()
      Me.LineOptions = New System.Windows.Forms.PictureBox()
      Me.LbVolume = New System.Windows.Forms.Label()
      Me.ACust = New System.Windows.Forms.Label()
      Me.AStreet = New System.Windows.Forms.Label()
      Me.AZip = New System.Windows.Forms.Label()
      Me.APlant = New System.Windows.Forms.Label()
      Me.AEID = New System.Windows.Forms.Label()
      Me.LbOrder = New System.Windows.Forms.Label()
      Me.AOrder = New System.Windows.Forms.Label()
      Me.TbOrder = New Engine_PCDLRN.CustControl.CustomTextBox()
      Me.PbLogo = New System.Windows.Forms.PictureBox()
      Me.PanOptions = New System.Windows.Forms.Panel()
      Me.ListOptions = New System.Windows.Forms.ListBox()
      Me.PanRequest.SuspendLayout()
      Me.TlpRequest.SuspendLayout()
      Me.PanType.SuspendLayout()
      Me.PanVolume.SuspendLayout()
      CType(Me.LineType, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LineVolume, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LineOptions, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.PbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.PanOptions.SuspendLayout()
      Me.SuspendLayout()
      '
      'PanRequest
      '
      Me.PanRequest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.PanRequest.Controls.Add(Me.TlpRequest)
      Me.PanRequest.Dock = System.Windows.Forms.DockStyle.Fill
      Me.PanRequest.Location = New System.Drawing.Point(0, 0)
      Me.PanRequest.Name = "PanRequest"
      Me.PanRequest.Padding = New System.Windows.Forms.Padding(9, 15, 9, 9)
      Me.PanRequest.Size = New System.Drawing.Size(784, 489)
      Me.PanRequest.TabIndex = 0
      '
      'TlpRequest
      '
      Me.TlpRequest.ColumnCount = 4
      Me.TlpRequest.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
      Me.TlpRequest.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
      Me.TlpRequest.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.TlpRequest.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
      Me.TlpRequest.Controls.Add(Me.LbCustomer, 0, 0)
      Me.TlpRequest.Controls.Add(Me.LbStreet, 0, 1)
      Me.TlpRequest.Controls.Add(Me.LbZipCode, 0, 2)
      Me.TlpRequest.Controls.Add(Me.LbPlant, 0, 3)
      Me.TlpRequest.Controls.Add(Me.LbEID, 0, 4)
      Me.TlpRequest.Controls.Add(Me.LbOptions, 0, 11)
      Me.TlpRequest.Controls.Add(Me.PanType, 2, 8)
      Me.TlpRequest.Controls.Add(Me.TbCustomer, 2, 0)
      Me.TlpRequest.Controls.Add(Me.TbStreet, 2, 1)
      Me.TlpRequest.Controls.Add(Me.TbZipCode, 2, 2)
      Me.TlpRequest.Controls.Add(Me.TbPlant, 2, 3)
      Me.TlpRequest.Controls.Add(Me.TbEID, 2, 4)
      Me.TlpRequest.Controls.Add(Me.LbLicType, 0, 8)
      Me.TlpRequest.Controls.Add(Me.TbEmail, 0, 12)
      Me.TlpRequest.Controls.Add(Me.PanVolume, 2, 6)
      Me.TlpRequest.Controls.Add(Me.BtCreate, 2, 13)
      Me.TlpRequest.Controls.Add(Me.BtEID, 3, 4)
      Me.TlpRequest.Controls.Add(Me.LineType, 0, 7)
      Me.TlpRequest.Controls.Add(Me.LineVolume, 0, 5)
      Me.TlpRequest.Controls.Add(Me.LineOptions, 0, 10)
      Me.TlpRequest.Controls.Add(Me.LbVolume, 0, 6)
      Me.TlpRequest.Controls.Add(Me.ACust, 1, 0)
      Me.TlpRequest.Controls.Add(Me.AStreet, 1, 1)
      Me.TlpRequest.Controls.Add(Me.AZip, 1, 2)
      Me.TlpRequest.Controls.Add(Me.APlant, 1, 3)
      Me.TlpRequest.Controls.Add(Me.AEID, 1, 4)
      Me.TlpRequest.Controls.Add(Me.LbOrder, 0, 9)
      Me.TlpRequest.Controls.Add(Me.AOrder, 1, 9)
      Me.TlpRequest.Controls.Add(Me.TbOrder, 2, 9)
      Me.TlpRequest.Controls.Add(Me.PbLogo, 0, 13)
      Me.TlpRequest.Controls.Add(Me.PanOptions, 2, 11)
      Me.TlpRequest.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TlpRequest.Location = New System.Drawing.Point(9, 15)
      Me.TlpRequest.Name = "TlpRequest"
      Me.TlpRequest.RowCount = 14
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
      Me.TlpRequest.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
      Me.TlpRequest.Size = New System.Drawing.Size(764, 463)
      Me.TlpRequest.TabIndex = 0
      '
      'LbCustomer
      '
      Me.LbCustomer.AutoSize = True
      Me.LbCustomer.Location = New System.Drawing.Point(3, 3)
      Me.LbCustomer.Margin = New System.Windows.Forms.Padding(3)
      Me.LbCustomer.Name = "LbCustomer"
      Me.LbCustomer.Size = New System.Drawing.Size(104, 18)
      Me.LbCustomer.TabIndex = 0
      Me.LbCustomer.Text = "Customer name"
      '
      'LbStreet
      '
      Me.LbStreet.AutoSize = True
      Me.LbStreet.Location = New System.Drawing.Point(3, 28)
      Me.LbStreet.Margin = New System.Windows.Forms.Padding(3)
      Me.LbStreet.Name = "LbStreet"
      Me.LbStreet.Size = New System.Drawing.Size(44, 18)
      Me.LbStreet.TabIndex = 3
      Me.LbStreet.Text = "Street"
      '
      'LbZipCode
      '
      Me.LbZipCode.AutoSize = True
      Me.LbZipCode.Location = New System.Drawing.Point(3, 53)
      Me.LbZipCode.Margin = New System.Windows.Forms.Padding(3)
      Me.LbZipCode.Name = "LbZipCode"
      Me.LbZipCode.Size = New System.Drawing.Size(58, 18)
      Me.LbZipCode.TabIndex = 6
      Me.LbZipCode.Text = "Zip code"
      '
      'LbPlant
      '
      Me.LbPlant.AutoSize = True
      Me.LbPlant.Location = New System.Drawing.Point(3, 78)
      Me.LbPlant.Margin = New System.Windows.Forms.Padding(3)
      Me.LbPlant.Name = "LbPlant"
      Me.LbPlant.Size = New System.Drawing.Size(39, 18)
      Me.LbPlant.TabIndex = 9
      Me.LbPlant.Text = "Plant"
      '
      'LbEID
      '
      Me.LbEID.AutoSize = True
      Me.LbEID.Location = New System.Drawing.Point(3, 106)
      Me.LbEID.Margin = New System.Windows.Forms.Padding(3)
      Me.LbEID.Name = "LbEID"
      Me.LbEID.Size = New System.Drawing.Size(83, 18)
      Me.LbEID.TabIndex = 12
      Me.LbEID.Text = "PC-DMIS EID"
      '
      'LbOptions
      '
      Me.LbOptions.AutoSize = True
      Me.LbOptions.Location = New System.Drawing.Point(3, 322)
      Me.LbOptions.Margin = New System.Windows.Forms.Padding(3)
      Me.LbOptions.Name = "LbOptions"
      Me.LbOptions.Size = New System.Drawing.Size(56, 18)
      Me.LbOptions.TabIndex = 23
      Me.LbOptions.Text = "Options"
      '
      'PanType
      '
      Me.PanType.Controls.Add(Me.RbAbonement)
      Me.PanType.Controls.Add(Me.RbPurchased)
      Me.PanType.Controls.Add(Me.RbDemo)
      Me.PanType.Location = New System.Drawing.Point(202, 212)
      Me.PanType.Margin = New System.Windows.Forms.Padding(2)
      Me.PanType.Name = "PanType"
      Me.PanType.Size = New System.Drawing.Size(520, 76)
      Me.PanType.TabIndex = 19
      '
      'RbAbonement
      '
      Me.RbAbonement.AutoSize = True
      Me.RbAbonement.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbAbonement.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbAbonement.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbAbonement.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbAbonement.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbAbonement.Location = New System.Drawing.Point(3, 25)
      Me.RbAbonement.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbAbonement.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbAbonement.Name = "RbAbonement"
      Me.RbAbonement.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbAbonement.Size = New System.Drawing.Size(101, 21)
      Me.RbAbonement.TabIndex = 2
      Me.RbAbonement.Tag = "3"
      Me.RbAbonement.Text = "Abonement"
      Me.RbAbonement.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbAbonement.UseVisualStyleBackColor = True
      '
      'RbPurchased
      '
      Me.RbPurchased.AutoSize = True
      Me.RbPurchased.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbPurchased.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbPurchased.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbPurchased.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbPurchased.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbPurchased.Location = New System.Drawing.Point(3, 49)
      Me.RbPurchased.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbPurchased.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbPurchased.Name = "RbPurchased"
      Me.RbPurchased.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbPurchased.Size = New System.Drawing.Size(95, 21)
      Me.RbPurchased.TabIndex = 1
      Me.RbPurchased.Tag = "2"
      Me.RbPurchased.Text = "Purchased"
      Me.RbPurchased.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbPurchased.UseVisualStyleBackColor = True
      '
      'RbDemo
      '
      Me.RbDemo.AutoSize = True
      Me.RbDemo.Checked = True
      Me.RbDemo.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbDemo.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbDemo.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbDemo.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbDemo.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbDemo.Location = New System.Drawing.Point(3, 1)
      Me.RbDemo.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbDemo.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbDemo.Name = "RbDemo"
      Me.RbDemo.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbDemo.Size = New System.Drawing.Size(70, 21)
      Me.RbDemo.TabIndex = 0
      Me.RbDemo.TabStop = True
      Me.RbDemo.Tag = "1"
      Me.RbDemo.Text = "Demo"
      Me.RbDemo.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbDemo.UseVisualStyleBackColor = True
      '
      'TbCustomer
      '
      Me.TbCustomer.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbCustomer.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbCustomer.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbCustomer.BorderSize = 1
      Me.TbCustomer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TlpRequest.SetColumnSpan(Me.TbCustomer, 2)
      Me.TbCustomer.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TbCustomer.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbCustomer.ForeColor = System.Drawing.Color.White
      Me.TbCustomer.Location = New System.Drawing.Point(203, 0)
      Me.TbCustomer.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.TbCustomer.Name = "TbCustomer"
      Me.TbCustomer.Size = New System.Drawing.Size(558, 24)
      Me.TbCustomer.TabIndex = 2
      '
      'TbStreet
      '
      Me.TbStreet.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbStreet.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbStreet.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbStreet.BorderSize = 1
      Me.TbStreet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TlpRequest.SetColumnSpan(Me.TbStreet, 2)
      Me.TbStreet.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TbStreet.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbStreet.ForeColor = System.Drawing.Color.White
      Me.TbStreet.Location = New System.Drawing.Point(203, 25)
      Me.TbStreet.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.TbStreet.Name = "TbStreet"
      Me.TbStreet.Size = New System.Drawing.Size(558, 24)
      Me.TbStreet.TabIndex = 5
      '
      'TbZipCode
      '
      Me.TbZipCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbZipCode.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbZipCode.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbZipCode.BorderSize = 1
      Me.TbZipCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TlpRequest.SetColumnSpan(Me.TbZipCode, 2)
      Me.TbZipCode.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TbZipCode.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbZipCode.ForeColor = System.Drawing.Color.White
      Me.TbZipCode.Location = New System.Drawing.Point(203, 50)
      Me.TbZipCode.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.TbZipCode.Name = "TbZipCode"
      Me.TbZipCode.Size = New System.Drawing.Size(558, 24)
      Me.TbZipCode.TabIndex = 8
      '
      'TbPlant
      '
      Me.TbPlant.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbPlant.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbPlant.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbPlant.BorderSize = 1
      Me.TbPlant.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TlpRequest.SetColumnSpan(Me.TbPlant, 2)
      Me.TbPlant.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TbPlant.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbPlant.ForeColor = System.Drawing.Color.White
      Me.TbPlant.Location = New System.Drawing.Point(203, 75)
      Me.TbPlant.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.TbPlant.Name = "TbPlant"
      Me.TbPlant.Size = New System.Drawing.Size(558, 24)
      Me.TbPlant.TabIndex = 11
      '
      'TbEID
      '
      Me.TbEID.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbEID.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbEID.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbEID.BorderSize = 1
      Me.TbEID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TbEID.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TbEID.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbEID.ForeColor = System.Drawing.Color.White
      Me.TbEID.Location = New System.Drawing.Point(203, 103)
      Me.TbEID.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.TbEID.Name = "TbEID"
      Me.TbEID.ReadOnly = True
      Me.TbEID.Size = New System.Drawing.Size(518, 24)
      Me.TbEID.TabIndex = 14
      Me.TbEID.TabStop = False
      '
      'LbLicType
      '
      Me.LbLicType.AutoSize = True
      Me.LbLicType.Location = New System.Drawing.Point(3, 213)
      Me.LbLicType.Margin = New System.Windows.Forms.Padding(3)
      Me.LbLicType.Name = "LbLicType"
      Me.LbLicType.Size = New System.Drawing.Size(82, 18)
      Me.LbLicType.TabIndex = 18
      Me.LbLicType.Text = "License type"
      '
      'TbEmail
      '
      Me.TbEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.TbEmail.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
      Me.TbEmail.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbEmail.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbEmail.BorderSize = 1
      Me.TbEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.TlpRequest.SetColumnSpan(Me.TbEmail, 4)
      Me.TbEmail.ForeColor = System.Drawing.Color.White
      Me.TbEmail.Location = New System.Drawing.Point(3, 407)
      Me.TbEmail.Name = "TbEmail"
      Me.TbEmail.ReadOnly = True
      Me.TbEmail.Size = New System.Drawing.Size(758, 18)
      Me.TbEmail.TabIndex = 24
      Me.TbEmail.TabStop = False
      Me.TbEmail.Text = "Bitte senden Sie Ihre Lizenzanforderung an die e-mail Adresse licensing@vendor.example"
      '
      'PanVolume
      '
      Me.PanVolume.Controls.Add(Me.RbEnterprise)
      Me.PanVolume.Controls.Add(Me.RbCorporate)
      Me.PanVolume.Controls.Add(Me.RbSingle)
      Me.PanVolume.Dock = System.Windows.Forms.DockStyle.Fill
      Me.PanVolume.Location = New System.Drawing.Point(202, 131)
      Me.PanVolume.Margin = New System.Windows.Forms.Padding(2)
      Me.PanVolume.Name = "PanVolume"
      Me.PanVolume.Size = New System.Drawing.Size(520, 76)
      Me.PanVolume.TabIndex = 17
      '
      'RbEnterprise
      '
      Me.RbEnterprise.AutoSize = True
      Me.RbEnterprise.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbEnterprise.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbEnterprise.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbEnterprise.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbEnterprise.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbEnterprise.Location = New System.Drawing.Point(3, 49)
      Me.RbEnterprise.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbEnterprise.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbEnterprise.Name = "RbEnterprise"
      Me.RbEnterprise.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbEnterprise.Size = New System.Drawing.Size(94, 21)
      Me.RbEnterprise.TabIndex = 2
      Me.RbEnterprise.Tag = "3"
      Me.RbEnterprise.Text = "Enterprise"
      Me.RbEnterprise.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbEnterprise.UseVisualStyleBackColor = True
      '
      'RbCorporate
      '
      Me.RbCorporate.AutoSize = True
      Me.RbCorporate.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbCorporate.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbCorporate.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbCorporate.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbCorporate.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbCorporate.Location = New System.Drawing.Point(3, 25)
      Me.RbCorporate.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbCorporate.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbCorporate.Name = "RbCorporate"
      Me.RbCorporate.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbCorporate.Size = New System.Drawing.Size(93, 21)
      Me.RbCorporate.TabIndex = 1
      Me.RbCorporate.Tag = "2"
      Me.RbCorporate.Text = "Corporate"
      Me.RbCorporate.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbCorporate.UseVisualStyleBackColor = True
      '
      'RbSingle
      '
      Me.RbSingle.AutoSize = True
      Me.RbSingle.Checked = True
      Me.RbSingle.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.RbSingle.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
      Me.RbSingle.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
      Me.RbSingle.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
      Me.RbSingle.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.RbSingle.Location = New System.Drawing.Point(3, 1)
      Me.RbSingle.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.RbSingle.MinimumSize = New System.Drawing.Size(0, 21)
      Me.RbSingle.Name = "RbSingle"
      Me.RbSingle.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
      Me.RbSingle.Size = New System.Drawing.Size(70, 21)
      Me.RbSingle.TabIndex = 0
      Me.RbSingle.TabStop = True
      Me.RbSingle.Tag = "1"
      Me.RbSingle.Text = "Single"
      Me.RbSingle.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
      Me.RbSingle.UseVisualStyleBackColor = True
      '
      'BtCreate
      '
      Me.BtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.TlpRequest.SetColumnSpan(Me.BtCreate, 2)
      Me.BtCreate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.BtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.BtCreate.Location = New System.Drawing.Point(610, 431)
      Me.BtCreate.Name = "BtCreate"
      Me.BtCreate.Size = New System.Drawing.Size(151, 29)
      Me.BtCreate.TabIndex = 25
      Me.BtCreate.Text = "Create request"
      Me.BtCreate.UseVisualStyleBackColor = True
      '
      'BtEID
      '
      Me.BtEID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.BtEID.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.BtEID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.BtEID.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.BtEID.Location = New System.Drawing.Point(727, 104)
      Me.BtEID.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
      Me.BtEID.Name = "BtEID"
      Me.BtEID.Size = New System.Drawing.Size(34, 23)
      Me.BtEID.TabIndex = 15
      Me.BtEID.TabStop = False
      Me.BtEID.Text = "ᐁ"
      Me.BtEID.UseVisualStyleBackColor = True
      '
      'LineType
      '
      Me.LineType.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
      Me.TlpRequest.SetColumnSpan(Me.LineType, 4)
      Me.LineType.Dock = System.Windows.Forms.DockStyle.Fill
      Me.LineType.Location = New System.Drawing.Point(6, 209)
      Me.LineType.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
      Me.LineType.Name = "LineType"
      Me.LineType.Size = New System.Drawing.Size(752, 1)
      Me.LineType.TabIndex = 10
      Me.LineType.TabStop = False
      '
      'LineVolume
      '
      Me.LineVolume.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
      Me.TlpRequest.SetColumnSpan(Me.LineVolume, 4)
      Me.LineVolume.Dock = System.Windows.Forms.DockStyle.Fill
      Me.LineVolume.Location = New System.Drawing.Point(6, 128)
      Me.LineVolume.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
      Me.LineVolume.Name = "LineVolume"
      Me.LineVolume.Size = New System.Drawing.Size(752, 1)
      Me.LineVolume.TabIndex = 10
      Me.LineVolume.TabStop = False
      '
      'LineOptions
      '
      Me.LineOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
      Me.TlpRequest.SetColumnSpan(Me.LineOptions, 4)
      Me.LineOptions.Dock = System.Windows.Forms.DockStyle.Fill
      Me.LineOptions.Location = New System.Drawing.Point(6, 318)
      Me.LineOptions.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
      Me.LineOptions.Name = "LineOptions"
      Me.LineOptions.Size = New System.Drawing.Size(752, 1)
      Me.LineOptions.TabIndex = 10
      Me.LineOptions.TabStop = False
      '
      'LbVolume
      '
      Me.LbVolume.AutoSize = True
      Me.LbVolume.Location = New System.Drawing.Point(3, 132)
      Me.LbVolume.Margin = New System.Windows.Forms.Padding(3)
      Me.LbVolume.Name = "LbVolume"
      Me.LbVolume.Size = New System.Drawing.Size(100, 18)
      Me.LbVolume.TabIndex = 16
      Me.LbVolume.Text = "License volume"
      '
      'ACust
      '
      Me.ACust.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ACust.AutoSize = True
      Me.ACust.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ACust.Location = New System.Drawing.Point(184, 1)
      Me.ACust.Margin = New System.Windows.Forms.Padding(1)
      Me.ACust.Name = "ACust"
      Me.ACust.Size = New System.Drawing.Size(15, 17)
      Me.ACust.TabIndex = 1
      Me.ACust.Text = "*"
      '
      'AStreet
      '
      Me.AStreet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.AStreet.AutoSize = True
      Me.AStreet.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.AStreet.Location = New System.Drawing.Point(184, 26)
      Me.AStreet.Margin = New System.Windows.Forms.Padding(1)
      Me.AStreet.Name = "AStreet"
      Me.AStreet.Size = New System.Drawing.Size(15, 17)
      Me.AStreet.TabIndex = 4
      Me.AStreet.Text = "*"
      '
      'AZip
      '
      Me.AZip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.AZip.AutoSize = True
      Me.AZip.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.AZip.Location = New System.Drawing.Point(184, 51)
      Me.AZip.Margin = New System.Windows.Forms.Padding(1)
      Me.AZip.Name = "AZip"
      Me.AZip.Size = New System.Drawing.Size(15, 17)
      Me.AZip.TabIndex = 7
      Me.AZip.Text = "*"
      '
      'APlant
      '
      Me.APlant.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.APlant.AutoSize = True
      Me.APlant.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.APlant.Location = New System.Drawing.Point(184, 76)
      Me.APlant.Margin = New System.Windows.Forms.Padding(1)
      Me.APlant.Name = "APlant"
      Me.APlant.Size = New System.Drawing.Size(15, 17)
      Me.APlant.TabIndex = 10
      Me.APlant.Text = "*"
      '
      'AEID
      '
      Me.AEID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.AEID.AutoSize = True
      Me.AEID.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.AEID.Location = New System.Drawing.Point(184, 104)
      Me.AEID.Margin = New System.Windows.Forms.Padding(1)
      Me.AEID.Name = "AEID"
      Me.AEID.Size = New System.Drawing.Size(15, 17)
      Me.AEID.TabIndex = 13
      Me.AEID.Text = "*"
      '
      'LbOrder
      '
      Me.LbOrder.AutoSize = True
      Me.LbOrder.Location = New System.Drawing.Point(3, 293)
      Me.LbOrder.Margin = New System.Windows.Forms.Padding(3)
      Me.LbOrder.Name = "LbOrder"
      Me.LbOrder.Size = New System.Drawing.Size(43, 18)
      Me.LbOrder.TabIndex = 20
      Me.LbOrder.Text = "Order"
      '
      'AOrder
      '
      Me.AOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.AOrder.AutoSize = True
      Me.AOrder.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.AOrder.Location = New System.Drawing.Point(184, 291)
      Me.AOrder.Margin = New System.Windows.Forms.Padding(1)
      Me.AOrder.Name = "AOrder"
      Me.AOrder.Size = New System.Drawing.Size(15, 17)
      Me.AOrder.TabIndex = 21
      Me.AOrder.Text = "*"
      '
      'TbOrder
      '
      Me.TbOrder.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbOrder.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.TbOrder.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.TbOrder.BorderSize = 1
      Me.TbOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.TlpRequest.SetColumnSpan(Me.TbOrder, 2)
      Me.TbOrder.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TbOrder.ForeColor = System.Drawing.Color.White
      Me.TbOrder.Location = New System.Drawing.Point(224, 290)
      Me.TbOrder.Margin = New System.Windows.Forms.Padding(24, 0, 3, 0)
      Me.TbOrder.Name = "TbOrder"
      Me.TbOrder.Size = New System.Drawing.Size(537, 24)
      Me.TbOrder.TabIndex = 22
      '
      'PbLogo
      '
      Me.PbLogo.Dock = System.Windows.Forms.DockStyle.Fill
      Me.PbLogo.Image = My.Resources.Resources.Hexagon_MI_RGB_hires
      Me.PbLogo.Location = New System.Drawing.Point(1, 431)
      Me.PbLogo.Margin = New System.Windows.Forms.Padding(1, 3, 75, 3)
      Me.PbLogo.Name = "PbLogo"
      Me.PbLogo.Size = New System.Drawing.Size(104, 29)
      Me.PbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
      Me.PbLogo.TabIndex = 23
      Me.PbLogo.TabStop = False
      '
      'PanOptions
      '
      Me.PanOptions.Controls.Add(Me.ListOptions)
      Me.PanOptions.Dock = System.Windows.Forms.DockStyle.Fill
      Me.PanOptions.Location = New System.Drawing.Point(203, 322)
      Me.PanOptions.Name = "PanOptions"
      Me.PanOptions.Size = New System.Drawing.Size(518, 74)
      Me.PanOptions.TabIndex = 22
      '
      'ListOptions
      '
      Me.ListOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
      Me.ListOptions.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.ListOptions.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ListOptions.ForeColor = System.Drawing.Color.White
      Me.ListOptions.FormattingEnabled = True
      Me.ListOptions.ItemHeight = 17
      Me.ListOptions.Location = New System.Drawing.Point(3, 3)
      Me.ListOptions.Name = "ListOptions"
      Me.ListOptions.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
      Me.ListOptions.Size = New System.Drawing.Size(220, 68)
      Me.ListOptions.TabIndex = 0
      '
      'FrmAppLicRequest
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
      Me.ClientSize = New System.Drawing.Size(784, 489)
      Me.Controls.Add(Me.PanRequest)
      Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ForeColor = System.Drawing.Color.White
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Margin = New System.Windows.Forms.Padding(4)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FrmAppLicRequest"
      Me.Text = "FrmAppLicRequest"
      Me.PanRequest.ResumeLayout(False)
      Me.TlpRequest.ResumeLayout(False)
      Me.TlpRequest.PerformLayout()
      Me.PanType.ResumeLayout(False)
      Me.PanType.PerformLayout()
      Me.PanVolume.ResumeLayout(False)
      Me.PanVolume.PerformLayout()
      CType(Me.LineType, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LineVolume, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LineOptions, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.PbLogo, System.ComponentModel.ISupportInitialize).EndInit()
      Me.PanOptions.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents PanRequest As System.Windows.Forms.Panel
   Friend WithEvents TlpRequest As TableLayoutPanel
   Friend WithEvents LbCustomer As Label
   Friend WithEvents LbStreet As Label
   Friend WithEvents LbZipCode As Label
   Friend WithEvents LbPlant As Label
   Friend WithEvents LbEID As Label
   Friend WithEvents LbOptions As Label
   Friend WithEvents PanType As Panel
   Friend WithEvents TbCustomer As CustomTextBox
   Friend WithEvents TbStreet As CustomTextBox
   Friend WithEvents TbZipCode As CustomTextBox
   Friend WithEvents TbPlant As CustomTextBox
   Friend WithEvents TbEID As CustomTextBox
   Friend WithEvents RbAbonement As CustomRadioButton
   Friend WithEvents RbPurchased As CustomRadioButton
   Friend WithEvents RbDemo As CustomRadioButton
   Friend WithEvents LbLicType As Label
   Friend WithEvents TbEmail As CustomTextBox
   Friend WithEvents LbVolume As Label
   Friend WithEvents PanVolume As Panel
   Friend WithEvents RbEnterprise As CustomRadioButton
   Friend WithEvents RbCorporate As CustomRadioButton
   Friend WithEvents RbSingle As CustomRadioButton
   Friend WithEvents ListOptions As System.Windows.Forms.ListBox
   Friend WithEvents BtCreate As System.Windows.Forms.Button
   Friend WithEvents BtEID As Button
   Friend WithEvents LineType As System.Windows.Forms.PictureBox
   Friend WithEvents LineVolume As PictureBox
   Friend WithEvents LineOptions As PictureBox
   Friend WithEvents ACust As Label
   Friend WithEvents AStreet As Label
   Friend WithEvents AZip As Label
   Friend WithEvents APlant As Label
   Friend WithEvents AEID As Label
   Friend WithEvents PanOptions As System.Windows.Forms.Panel
   Friend WithEvents LbOrder As Label
   Friend WithEvents AOrder As Label
   Friend WithEvents TbOrder As CustomTextBox
   Friend WithEvents PbLogo As PictureBox
End Class
