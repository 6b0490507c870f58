<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMessageGE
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
		Me.lblHeadline = New System.Windows.Forms.Label()
		Me.lblMessage = New System.Windows.Forms.Label()
		Me.cbNichtMehrAnzeigen = New System.Windows.Forms.CheckBox()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'lblHeadline
		'
		Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHeadline.Location = New System.Drawing.Point(20, 16)
		Me.lblHeadline.Name = "lblHeadline"
		Me.lblHeadline.Size = New System.Drawing.Size(344, 30)
		Me.lblHeadline.TabIndex = 0
		'
		'lblMessage
		'
		Me.lblMessage.Location = New System.Drawing.Point(20, 52)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(344, 80)
		Me.lblMessage.TabIndex = 1
		'
		'cbNichtMehrAnzeigen
		'
		Me.cbNichtMehrAnzeigen.Location = New System.Drawing.Point(23, 140)
		Me.cbNichtMehrAnzeigen.Name = "cbNichtMehrAnzeigen"
		Me.cbNichtMehrAnzeigen.Size = New System.Drawing.Size(341, 22)
		Me.cbNichtMehrAnzeigen.TabIndex = 2
		Me.cbNichtMehrAnzeigen.Text = "Diesen Hinweis nicht mehr anzeigen"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(142, 175)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(100, 25)
		Me.OKButton.TabIndex = 3
		Me.OKButton.Text = "OK"
		'
		'frmMessageGE
		'
		Me.AcceptButton = Me.OKButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.OKButton
		Me.ClientSize = New System.Drawing.Size(384, 215)
		Me.Controls.Add(Me.lblHeadline)
		Me.Controls.Add(Me.lblMessage)
		Me.Controls.Add(Me.cbNichtMehrAnzeigen)
		Me.Controls.Add(Me.OKButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = Global.DALLETOR.My.Resources.Resources.ICON16
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmMessageGE"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Hinweis"
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents lblHeadline As System.Windows.Forms.Label
	Public WithEvents lblMessage As System.Windows.Forms.Label
	Public WithEvents cbNichtMehrAnzeigen As System.Windows.Forms.CheckBox
	Public WithEvents OKButton As System.Windows.Forms.Button
#End Region
End Class
