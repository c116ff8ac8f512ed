<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAppLicense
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TlpLicense = New System.Windows.Forms.TableLayoutPanel()
        Me.PbLogo = New System.Windows.Forms.PictureBox()
        Me.DgvLicense = New System.Windows.Forms.DataGridView()
        Me.BtOk = New System.Windows.Forms.Button()
        Me.BtRequest = New System.Windows.Forms.Button()
        Me.PanLicense = New System.Windows.Forms.Panel()
        Me.TlpLicense.SuspendLayout()
        CType(Me.PbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'TlpLicense
        '
        Me.TlpLicense.ColumnCount = 2
        Me.TlpLicense.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TlpLicense.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TlpLicense.Controls.Add(Me.PbLogo, 1, 0)
        Me.TlpLicense.Controls.Add(Me.DgvLicense, 0, 0)
        Me.TlpLicense.Controls.Add(Me.BtOk, 1, 2)
        Me.TlpLicense.Controls.Add(Me.BtRequest, 1, 3)
        Me.TlpLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpLicense.Location = New System.Drawing.Point(0, 0)
        Me.TlpLicense.Name = "TlpLicense"
        Me.TlpLicense.RowCount = 4
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpLicense.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpLicense.Size = New System.Drawing.Size(662, 239)
        Me.TlpLicense.TabIndex = 0
        '
        'PbLogo
        '
        Me.PbLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PbLogo.Image = My.Resources.Resources.Hexagon_MI_RGB_hires
        Me.PbLogo.Location = New System.Drawing.Point(472, 9)
        Me.PbLogo.Margin = New System.Windows.Forms.Padding(9)
        Me.PbLogo.Name = "PbLogo"
        Me.PbLogo.Size = New System.Drawing.Size(181, 41)
        Me.PbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PbLogo.TabIndex = 0
        Me.PbLogo.TabStop = False
        '
        'DgvLicense
        '
        Me.DgvLicense.AllowUserToAddRows = False
        Me.DgvLicense.AllowUserToDeleteRows = False
        Me.DgvLicense.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        Me.DgvLicense.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DgvLicense.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.DgvLicense.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DgvLicense.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvLicense.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DgvLicense.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvLicense.ColumnHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvLicense.DefaultCellStyle = DataGridViewCellStyle3
        Me.DgvLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvLicense.EnableHeadersVisualStyles = False
        Me.DgvLicense.GridColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.DgvLicense.Location = New System.Drawing.Point(9, 30)
        Me.DgvLicense.Margin = New System.Windows.Forms.Padding(9, 30, 9, 9)
        Me.DgvLicense.Name = "DgvLicense"
        Me.DgvLicense.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvLicense.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DgvLicense.RowHeadersVisible = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.White
        Me.DgvLicense.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.TlpLicense.SetRowSpan(Me.DgvLicense, 4)
        Me.DgvLicense.RowTemplate.DefaultCellStyle.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.DgvLicense.Size = New System.Drawing.Size(445, 200)
        Me.DgvLicense.TabIndex = 1
        Me.DgvLicense.TabStop = False
        '
        'BtOk
        '
        Me.BtOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.BtOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOk.ForeColor = System.Drawing.Color.White
        Me.BtOk.Location = New System.Drawing.Point(475, 130)
        Me.BtOk.Margin = New System.Windows.Forms.Padding(12)
        Me.BtOk.Name = "BtOk"
        Me.BtOk.Size = New System.Drawing.Size(175, 35)
        Me.BtOk.TabIndex = 2
        Me.BtOk.Text = "Ok"
        Me.BtOk.UseVisualStyleBackColor = False
        '
        'BtRequest
        '
        Me.BtRequest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtRequest.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtRequest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtRequest.Location = New System.Drawing.Point(475, 189)
        Me.BtRequest.Margin = New System.Windows.Forms.Padding(12)
        Me.BtRequest.Name = "BtRequest"
        Me.BtRequest.Size = New System.Drawing.Size(175, 38)
        Me.BtRequest.TabIndex = 3
        Me.BtRequest.Text = "Neue Lizenz anfordern"
        Me.BtRequest.UseVisualStyleBackColor = True
        '
        'PanLicense
        '
        Me.PanLicense.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanLicense.Controls.Add(Me.TlpLicense)
        Me.PanLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanLicense.Location = New System.Drawing.Point(0, 0)
        Me.PanLicense.Name = "PanLicense"
        Me.PanLicense.Size = New System.Drawing.Size(664, 241)
        Me.PanLicense.TabIndex = 4
        '
        'FrmAppLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(664, 241)
        Me.Controls.Add(Me.PanLicense)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAppLicense"
        Me.Text = "FrmAppLicense"
        Me.TlpLicense.ResumeLayout(False)
        CType(Me.PbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanLicense.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TlpLicense As TableLayoutPanel
    Friend WithEvents PbLogo As PictureBox
    Friend WithEvents DgvLicense As DataGridView
    Friend WithEvents BtOk As Button
    Friend WithEvents BtRequest As Button
    Friend WithEvents PanLicense As Panel
End Class
