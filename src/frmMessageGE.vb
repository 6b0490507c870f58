Option Strict Off
Option Explicit On
Friend Class frmMessageGE
	Inherits System.Windows.Forms.Form

	''' <summary>The notice, and above it its headline, shown in bold.</summary>
	Public Sub setText(ByVal message As String, ByVal headline As String)
		lblHeadline.Text = headline
		lblMessage.Text = message
	End Sub

	Private Sub frmMessageGE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Text = msgboxHeadline
		cbNichtMehrAnzeigen.Text = lang.getText("txt_nichtMehrAnzeigen")
		OKButton.Text = lang.getText("txt_OK")
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' A checked box sets bMessageGE, which keeps the notice away for the rest of the session.
		If cbNichtMehrAnzeigen.Checked Then bMessageGE = True
		Me.Close()
	End Sub
End Class
