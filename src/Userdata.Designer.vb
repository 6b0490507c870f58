<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Userdata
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
		Me.lblUser = New System.Windows.Forms.Label()
		Me.tfUser = New System.Windows.Forms.TextBox()
		Me.lblPassword = New System.Windows.Forms.Label()
		Me.tfPassword = New System.Windows.Forms.TextBox()
		Me.cbPermanent = New System.Windows.Forms.CheckBox()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.CancelButton_Renamed = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'lblUser
		'
		Me.lblUser.Location = New System.Drawing.Point(20, 23)
		Me.lblUser.Name = "lblUser"
		Me.lblUser.Size = New System.Drawing.Size(100, 13)
		Me.lblUser.TabIndex = 0
		Me.lblUser.Text = "Benutzername:"
		'
		'tfUser
		'
		Me.tfUser.Location = New System.Drawing.Point(126, 20)
		Me.tfUser.Name = "tfUser"
		Me.tfUser.Size = New System.Drawing.Size(156, 20)
		Me.tfUser.TabIndex = 1
		'
		'lblPassword
		'
		Me.lblPassword.Location = New System.Drawing.Point(20, 53)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(100, 13)
		Me.lblPassword.TabIndex = 2
		Me.lblPassword.Text = "Passwort:"
		'
		'tfPassword
		'
		Me.tfPassword.Location = New System.Drawing.Point(126, 50)
		Me.tfPassword.Name = "tfPassword"
		Me.tfPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.tfPassword.Size = New System.Drawing.Size(156, 20)
		Me.tfPassword.TabIndex = 3
		'
		'cbPermanent
		'
		Me.cbPermanent.Location = New System.Drawing.Point(23, 82)
		Me.cbPermanent.Name = "cbPermanent"
		Me.cbPermanent.Size = New System.Drawing.Size(259, 22)
		Me.cbPermanent.TabIndex = 4
		Me.cbPermanent.Text = "Dauerhaft speichern"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(24, 120)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(100, 25)
		Me.OKButton.TabIndex = 5
		Me.OKButton.Text = "OK"
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(171, 120)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(100, 25)
		Me.CancelButton_Renamed.TabIndex = 6
		Me.CancelButton_Renamed.Text = "Abbrechen"
		'
		'Userdata
		'
		Me.AcceptButton = Me.OKButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.CancelButton_Renamed
		Me.ClientSize = New System.Drawing.Size(304, 160)
		Me.Controls.Add(Me.lblUser)
		Me.Controls.Add(Me.tfUser)
		Me.Controls.Add(Me.lblPassword)
		Me.Controls.Add(Me.tfPassword)
		Me.Controls.Add(Me.cbPermanent)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = Global.DALLETOR.My.Resources.Resources.ICON16
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Userdata"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Benutzerdaten"
		Me.TopMost = True
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents lblUser As System.Windows.Forms.Label
	Public WithEvents tfUser As System.Windows.Forms.TextBox
	Public WithEvents lblPassword As System.Windows.Forms.Label
	Public WithEvents tfPassword As System.Windows.Forms.TextBox
	Public WithEvents cbPermanent As System.Windows.Forms.CheckBox
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
#End Region
End Class
