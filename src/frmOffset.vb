Option Strict Off
Option Explicit On
Friend Class frmOffset
	Inherits System.Windows.Forms.Form

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		' abbruch stays True, so swgear ends without building.
		bfrmOffset = False
		Me.Close()
	End Sub

	''' <summary>
	''' Closing by the title bar clears the flag but leaves abbruch as it was, so it acts like
	''' Cancel.
	''' </summary>
	Private Sub frmOffset_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		bfrmOffset = False
	End Sub

	Private Sub frmOffset_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bfrmOffset = True
		Text = lang.getText("txt_Auslauf")
		cbAuslaufAnfang.Text = lang.getText("txt_AuslaufAnfang")
		cbAuslaufEnde.Text = lang.getText("txt_AuslaufEnde")
		lblFraeserRadius.Text = lang.getText("txt_FraeserRadius")
		OKButton.Text = lang.getText("txt_OK")
		CancelButton_Renamed.Text = lang.getText("txt_Abbrechen")
		' The length fields start enabled only where their boxes are checked, and the two
		' CheckedChanged handlers keep them in step after that.
		tfAuslauf1.Enabled = cbAuslaufAnfang.Checked
		tfAuslauf2.Enabled = cbAuslaufEnde.Checked
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' A run-out that is not checked has length 0.
		auslaufAnfang = cbAuslaufAnfang.Checked
		auslaufEnde = cbAuslaufEnde.Checked
		auslauf1 = 0
		auslauf2 = 0
		If auslaufAnfang Then auslauf1 = laenge(tfAuslauf1.Text)
		If auslaufEnde Then auslauf2 = laenge(tfAuslauf2.Text)
		' The radius is read whether or not any run-out is checked.
		fraeserRadius = laenge(tfFraeserRadius.Text)
		' Clearing abbruch is what lets swgear go on; Cancel and the title bar close both leave it
		' set.
		abbruch = False
		bfrmOffset = False
		Me.Close()
	End Sub

	''' <summary>
	''' The entry in mm as the part's length in cm. Text that is not a number, or a negative value,
	''' gives 0.
	''' </summary>
	Private Function laenge(ByVal text As String) As Double
		' Val reads only the leading number of what testdezimal returns, so text with no number
		' gives 0; a value of 25 becomes 2.5, and -5 becomes 0 before the division.
		Dim wert As Double = Val(testdezimal(text))
		If wert < 0 Then wert = 0
		Return wert / 10
	End Function

	Private Sub cbAuslaufAnfang_CheckedChanged(sender As Object, e As EventArgs) Handles cbAuslaufAnfang.CheckedChanged
		tfAuslauf1.Enabled = cbAuslaufAnfang.Checked
	End Sub

	Private Sub cbAuslaufEnde_CheckedChanged(sender As Object, e As EventArgs) Handles cbAuslaufEnde.CheckedChanged
		tfAuslauf2.Enabled = cbAuslaufEnde.Checked
	End Sub
End Class
