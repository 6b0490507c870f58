Option Strict Off
Option Explicit On
Friend Class about
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Closing by the title bar does not pass through OKButton_Click, so the flag is cleared here
	''' as well.
	''' </summary>
	Private Sub about_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		bAbout = False
	End Sub

	Private Sub about_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' bAbout stays True only while the dialog is open, so the button opens no second one.
		bAbout = True
		' misatroVersion picks which caption and title keys are looked up, and lang gives the text
		' for each language.
		If misatroVersion Then
			Text = lang.getText("Mnu_About_MISATRO")
			lblTitle.Text = lang.getText("title_MISATRO")
		Else
			Text = lang.getText("Mnu_About")
			lblTitle.Text = lang.getText("title_SK")
		End If
		lblVersion.Text = lang.getText("txt_Version") & " " & My.Application.Info.Version.ToString()
		OKButton.Text = lang.getText("txt_OK")
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		bAbout = False
		Me.Close()
	End Sub
End Class
