<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class about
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
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'lblTitle
		'
		Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.Location = New System.Drawing.Point(20, 20)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(264, 30)
		Me.lblTitle.TabIndex = 0
		Me.lblTitle.Text = "Titel"
		'
		'lblVersion
		'
		Me.lblVersion.Location = New System.Drawing.Point(20, 56)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(264, 13)
		Me.lblVersion.TabIndex = 1
		Me.lblVersion.Text = "Version"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(102, 90)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(100, 25)
		Me.OKButton.TabIndex = 2
		Me.OKButton.Text = "OK"
		'
		'about
		'
		Me.AcceptButton = Me.OKButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.OKButton
		Me.ClientSize = New System.Drawing.Size(304, 130)
		Me.Controls.Add(Me.lblTitle)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.OKButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = Global.DALLETOR.My.Resources.Resources.ICON16
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "about"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Über"
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents lblTitle As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents OKButton As System.Windows.Forms.Button
#End Region
End Class
