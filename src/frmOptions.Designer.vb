<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOptions
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
		Me.cbPunkteVerbinden = New System.Windows.Forms.ComboBox()
		Me.lblPunkteVerbinden = New System.Windows.Forms.Label()
		Me.tfToothCount = New System.Windows.Forms.TextBox()
		Me.cbUseToothCount = New System.Windows.Forms.CheckBox()
		Me.tfAccuracy = New System.Windows.Forms.TextBox()
		Me.lblOptionsGear = New System.Windows.Forms.Label()
		Me.lblToothCount = New System.Windows.Forms.Label()
		Me.lblAccuracy = New System.Windows.Forms.Label()
		Me.CancelButton_Renamed = New System.Windows.Forms.Button()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.lblWarning = New System.Windows.Forms.Label()
		Me.lblOptionsGearBevelgear = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'cbPunkteVerbinden
		'
		Me.cbPunkteVerbinden.DropDownWidth = 86
		Me.cbPunkteVerbinden.FormattingEnabled = True
		Me.cbPunkteVerbinden.Location = New System.Drawing.Point(196, 42)
		Me.cbPunkteVerbinden.Name = "cbPunkteVerbinden"
		Me.cbPunkteVerbinden.Size = New System.Drawing.Size(86, 21)
		Me.cbPunkteVerbinden.TabIndex = 27
		'
		'lblPunkteVerbinden
		'
		Me.lblPunkteVerbinden.Location = New System.Drawing.Point(20, 45)
		Me.lblPunkteVerbinden.Name = "lblPunkteVerbinden"
		Me.lblPunkteVerbinden.Size = New System.Drawing.Size(170, 13)
		Me.lblPunkteVerbinden.TabIndex = 18
		Me.lblPunkteVerbinden.Text = "Punkte verbinden mit:"
		'
		'tfToothCount
		'
		Me.tfToothCount.AcceptsReturn = True
		Me.tfToothCount.BackColor = System.Drawing.SystemColors.Window
		Me.tfToothCount.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.tfToothCount.ForeColor = System.Drawing.SystemColors.WindowText
		Me.tfToothCount.Location = New System.Drawing.Point(196, 142)
		Me.tfToothCount.MaxLength = 0
		Me.tfToothCount.Name = "tfToothCount"
		Me.tfToothCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tfToothCount.Size = New System.Drawing.Size(63, 20)
		Me.tfToothCount.TabIndex = 26
		'
		'cbUseToothCount
		'
		Me.cbUseToothCount.BackColor = System.Drawing.SystemColors.Control
		Me.cbUseToothCount.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.cbUseToothCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbUseToothCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cbUseToothCount.Location = New System.Drawing.Point(265, 141)
		Me.cbUseToothCount.Name = "cbUseToothCount"
		Me.cbUseToothCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbUseToothCount.Size = New System.Drawing.Size(17, 22)
		Me.cbUseToothCount.TabIndex = 25
		Me.cbUseToothCount.UseVisualStyleBackColor = False
		'
		'tfAccuracy
		'
		Me.tfAccuracy.AcceptsReturn = True
		Me.tfAccuracy.BackColor = System.Drawing.SystemColors.Window
		Me.tfAccuracy.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.tfAccuracy.ForeColor = System.Drawing.SystemColors.WindowText
		Me.tfAccuracy.Location = New System.Drawing.Point(196, 112)
		Me.tfAccuracy.MaxLength = 0
		Me.tfAccuracy.Name = "tfAccuracy"
		Me.tfAccuracy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tfAccuracy.Size = New System.Drawing.Size(86, 20)
		Me.tfAccuracy.TabIndex = 21
		'
		'lblOptionsGear
		'
		Me.lblOptionsGear.AutoSize = True
		Me.lblOptionsGear.BackColor = System.Drawing.SystemColors.Control
		Me.lblOptionsGear.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOptionsGear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOptionsGear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOptionsGear.Location = New System.Drawing.Point(20, 14)
		Me.lblOptionsGear.Name = "lblOptionsGear"
		Me.lblOptionsGear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOptionsGear.Size = New System.Drawing.Size(106, 13)
		Me.lblOptionsGear.TabIndex = 24
		Me.lblOptionsGear.Text = "Optionen Stirnrad"
		'
		'lblToothCount
		'
		Me.lblToothCount.BackColor = System.Drawing.SystemColors.Control
		Me.lblToothCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblToothCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblToothCount.Location = New System.Drawing.Point(20, 145)
		Me.lblToothCount.Name = "lblToothCount"
		Me.lblToothCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblToothCount.Size = New System.Drawing.Size(170, 13)
		Me.lblToothCount.TabIndex = 23
		Me.lblToothCount.Text = "Zu generierende Zähnezahl:"
		'
		'lblAccuracy
		'
		Me.lblAccuracy.BackColor = System.Drawing.SystemColors.Control
		Me.lblAccuracy.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAccuracy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAccuracy.Location = New System.Drawing.Point(20, 115)
		Me.lblAccuracy.Name = "lblAccuracy"
		Me.lblAccuracy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAccuracy.Size = New System.Drawing.Size(170, 13)
		Me.lblAccuracy.TabIndex = 22
		Me.lblAccuracy.Text = "Minmaler Punkteabstand [mm]:"
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(171, 220)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(100, 25)
		Me.CancelButton_Renamed.TabIndex = 20
		Me.CancelButton_Renamed.Text = "Abbrechen"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'OKButton
		'
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Location = New System.Drawing.Point(24, 220)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OKButton.Size = New System.Drawing.Size(100, 25)
		Me.OKButton.TabIndex = 19
		Me.OKButton.Text = "OK"
		Me.OKButton.UseVisualStyleBackColor = False
		'
		'lblWarning
		'
		Me.lblWarning.ForeColor = System.Drawing.Color.Red
		Me.lblWarning.Location = New System.Drawing.Point(20, 190)
		Me.lblWarning.Name = "lblWarning"
		Me.lblWarning.Size = New System.Drawing.Size(262, 13)
		Me.lblWarning.TabIndex = 28
		Me.lblWarning.Text = "Warnung"
		'
		'lblOptionsGearBevelgear
		'
		Me.lblOptionsGearBevelgear.AutoSize = True
		Me.lblOptionsGearBevelgear.BackColor = System.Drawing.SystemColors.Control
		Me.lblOptionsGearBevelgear.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOptionsGearBevelgear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOptionsGearBevelgear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOptionsGearBevelgear.Location = New System.Drawing.Point(20, 84)
		Me.lblOptionsGearBevelgear.Name = "lblOptionsGearBevelgear"
		Me.lblOptionsGearBevelgear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOptionsGearBevelgear.Size = New System.Drawing.Size(171, 13)
		Me.lblOptionsGearBevelgear.TabIndex = 29
		Me.lblOptionsGearBevelgear.Text = "Optionen Stirn- und Kegelrad"
		'
		'frmOptions
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(304, 259)
		Me.Controls.Add(Me.lblOptionsGearBevelgear)
		Me.Controls.Add(Me.lblWarning)
		Me.Controls.Add(Me.cbPunkteVerbinden)
		Me.Controls.Add(Me.lblPunkteVerbinden)
		Me.Controls.Add(Me.tfToothCount)
		Me.Controls.Add(Me.cbUseToothCount)
		Me.Controls.Add(Me.tfAccuracy)
		Me.Controls.Add(Me.lblOptionsGear)
		Me.Controls.Add(Me.lblToothCount)
		Me.Controls.Add(Me.lblAccuracy)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.OKButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptions"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Optionen"
		Me.TopMost = True
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cbPunkteVerbinden As System.Windows.Forms.ComboBox
	Friend WithEvents lblPunkteVerbinden As System.Windows.Forms.Label
	Public WithEvents tfToothCount As System.Windows.Forms.TextBox
	Public WithEvents cbUseToothCount As System.Windows.Forms.CheckBox
	Public WithEvents tfAccuracy As System.Windows.Forms.TextBox
	Public WithEvents lblOptionsGear As System.Windows.Forms.Label
	Friend WithEvents lblToothCount As System.Windows.Forms.Label
	Public WithEvents lblAccuracy As System.Windows.Forms.Label
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Friend WithEvents lblWarning As System.Windows.Forms.Label
	Public WithEvents lblOptionsGearBevelgear As System.Windows.Forms.Label
#End Region
End Class
