Option Strict Off
Option Explicit On
Friend Class Userdata
	Inherits System.Windows.Forms.Form

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		bUserdata = False
		Me.Close()
	End Sub

	Private Sub Userdata_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		bUserdata = False
	End Sub

	Private Sub Userdata_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' bUserdata stays True only while the dialog is open, so the button opens no second one.
		bUserdata = True
		Text = lang.getText("Mnu_Userdata")
		lblUser.Text = lang.getText("txt_Benutzername")
		lblPassword.Text = lang.getText("txt_Passwort")
		cbPermanent.Text = lang.getText("txt_dauerhaftSpeichern")
		OKButton.Text = lang.getText("txt_OK")
		CancelButton_Renamed.Text = lang.getText("txt_Abbrechen")
		tfUser.Text = user
		tfPassword.Text = password
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' SetUserData sets user and password for this session, and with permanent also writes
		' them to the settings file.
		If Not SetUserData(tfUser.Text, tfPassword.Text, cbPermanent.Checked) Then
			MsgBox(lang.getText("err_userdata"), , msgboxHeadline)
		End If
		bUserdata = False
		Me.Close()
	End Sub
End Class
