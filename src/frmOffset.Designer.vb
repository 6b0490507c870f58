<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOffset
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
		Me.cbAuslaufAnfang = New System.Windows.Forms.CheckBox()
		Me.tfAuslauf1 = New System.Windows.Forms.TextBox()
		Me.cbAuslaufEnde = New System.Windows.Forms.CheckBox()
		Me.tfAuslauf2 = New System.Windows.Forms.TextBox()
		Me.lblFraeserRadius = New System.Windows.Forms.Label()
		Me.tfFraeserRadius = New System.Windows.Forms.TextBox()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.CancelButton_Renamed = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'cbAuslaufAnfang
		'
		Me.cbAuslaufAnfang.Location = New System.Drawing.Point(23, 18)
		Me.cbAuslaufAnfang.Name = "cbAuslaufAnfang"
		Me.cbAuslaufAnfang.Size = New System.Drawing.Size(190, 22)
		Me.cbAuslaufAnfang.TabIndex = 0
		Me.cbAuslaufAnfang.Text = "Auslauf am Anfang [mm]:"
		'
		'tfAuslauf1
		'
		Me.tfAuslauf1.Location = New System.Drawing.Point(219, 19)
		Me.tfAuslauf1.Name = "tfAuslauf1"
		Me.tfAuslauf1.Size = New System.Drawing.Size(63, 20)
		Me.tfAuslauf1.TabIndex = 1
		Me.tfAuslauf1.Text = "0"
		'
		'cbAuslaufEnde
		'
		Me.cbAuslaufEnde.Location = New System.Drawing.Point(23, 48)
		Me.cbAuslaufEnde.Name = "cbAuslaufEnde"
		Me.cbAuslaufEnde.Size = New System.Drawing.Size(190, 22)
		Me.cbAuslaufEnde.TabIndex = 2
		Me.cbAuslaufEnde.Text = "Auslauf am Ende [mm]:"
		'
		'tfAuslauf2
		'
		Me.tfAuslauf2.Location = New System.Drawing.Point(219, 49)
		Me.tfAuslauf2.Name = "tfAuslauf2"
		Me.tfAuslauf2.Size = New System.Drawing.Size(63, 20)
		Me.tfAuslauf2.TabIndex = 3
		Me.tfAuslauf2.Text = "0"
		'
		'lblFraeserRadius
		'
		Me.lblFraeserRadius.Location = New System.Drawing.Point(20, 82)
		Me.lblFraeserRadius.Name = "lblFraeserRadius"
		Me.lblFraeserRadius.Size = New System.Drawing.Size(193, 13)
		Me.lblFraeserRadius.TabIndex = 4
		Me.lblFraeserRadius.Text = "Fräserradius [mm]:"
		'
		'tfFraeserRadius
		'
		Me.tfFraeserRadius.Location = New System.Drawing.Point(219, 79)
		Me.tfFraeserRadius.Name = "tfFraeserRadius"
		Me.tfFraeserRadius.Size = New System.Drawing.Size(63, 20)
		Me.tfFraeserRadius.TabIndex = 5
		Me.tfFraeserRadius.Text = "0"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(24, 120)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(100, 25)
		Me.OKButton.TabIndex = 6
		Me.OKButton.Text = "OK"
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(171, 120)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(100, 25)
		Me.CancelButton_Renamed.TabIndex = 7
		Me.CancelButton_Renamed.Text = "Abbrechen"
		'
		'frmOffset
		'
		Me.AcceptButton = Me.OKButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.CancelButton_Renamed
		Me.ClientSize = New System.Drawing.Size(304, 160)
		Me.Controls.Add(Me.cbAuslaufAnfang)
		Me.Controls.Add(Me.tfAuslauf1)
		Me.Controls.Add(Me.cbAuslaufEnde)
		Me.Controls.Add(Me.tfAuslauf2)
		Me.Controls.Add(Me.lblFraeserRadius)
		Me.Controls.Add(Me.tfFraeserRadius)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = Global.DALLETOR.My.Resources.Resources.ICON16
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOffset"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Auslauf"
		Me.TopMost = True
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents cbAuslaufAnfang As System.Windows.Forms.CheckBox
	Public WithEvents tfAuslauf1 As System.Windows.Forms.TextBox
	Public WithEvents cbAuslaufEnde As System.Windows.Forms.CheckBox
	Public WithEvents tfAuslauf2 As System.Windows.Forms.TextBox
	Public WithEvents lblFraeserRadius As System.Windows.Forms.Label
	Public WithEvents tfFraeserRadius As System.Windows.Forms.TextBox
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
#End Region
End Class
