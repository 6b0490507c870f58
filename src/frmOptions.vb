' Options dialog for editing shared settings: accuracy, tooth count and whether it is used, and
' how points are connected. On load it sets the shared bOptions flag, fills captions from lang and
' then copies the current values into the controls. OK passes the field texts to SetOptions and
' shows an error message if that returns False. The dialog closes either way. Cancel and
' FormClosed both clear bOptions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Friend Class frmOptions
	Inherits System.Windows.Forms.Form

	Private eingabeOK As Boolean

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		bOptions = False
		Me.Close()
	End Sub

	Private Sub frmOptions_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Clearing the flag here also covers closing the dialog any other way than through the two
		' buttons.
		bOptions = False
	End Sub

	Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bOptions = True
		Call initForm()
		Call setValues()
		eingabeOK = True
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Dim optionsSaved As Boolean
		' The texts are passed as typed; the combo index serves as the connection type, 0 or 1 in
		' the order setValues adds the items.
		optionsSaved = SetOptions(tfAccuracy.Text, tfToothCount.Text, cbPunkteVerbinden.SelectedIndex, cbUseToothCount.Checked)
		If Not optionsSaved Then
			MsgBox(lang.getText("err_options"), , msgboxHeadline)
		End If
		' The flag is cleared and the dialog closes even when saving failed.
		bOptions = False
		Me.Close()
	End Sub

	Private Sub tfAccuracy_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tfAccuracy.Enter
		' Selecting the whole text on entry lets typing replace the value outright.
		tfAccuracy.SelectionStart = 0
		tfAccuracy.SelectionLength = Len(tfAccuracy.Text)
	End Sub

	Private Sub tfAccuracy_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfAccuracy.LostFocus
		Dim notNumeric As Boolean
		Dim helpAccuracy As String
		' Text that is not numeric, or a value of zero or less, restores the stored accuracy.
		notNumeric = Not IsNumeric(tfAccuracy.Text)
		helpAccuracy = testdezimal(tfAccuracy.Text)
		If notNumeric Or Val(helpAccuracy) <= 0 Then
			tfAccuracy.Text = accuracy
		End If
	End Sub

	Private Sub tfToothCount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		tfToothCount.SelectionStart = 0
		tfToothCount.SelectionLength = Len(tfToothCount.Text)
	End Sub

	Private Sub tfToothCount_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfToothCount.LostFocus
		Dim zaehne As Integer
		Dim notNumeric As Boolean
		Dim helpToothCount As String
		notNumeric = Not IsNumeric(tfToothCount.Text)
		helpToothCount = testdezimal(tfToothCount.Text)
		If notNumeric Or Val(helpToothCount) <= 0 Then
			tfToothCount.Text = toothCount
		Else
			' Assigning the Double to an Integer rounds it, so a value of 12.7 becomes 13 and 12.5
			' becomes 12 (half to even).
			zaehne = Val(testdezimal(tfToothCount.Text))
			tfToothCount.Text = CStr(zaehne)
		End If
	End Sub

	Private Sub initForm()
		Text = lang.getText("txt_Options")
		lblOptionsGear.Text = lang.getText("txt_OptionsGear")
		lblOptionsGearBevelgear.Text = lang.getText("txt_OptionsGearBevelgear")
		lblAccuracy.Text = lang.getText("txt_Accuracy")
		lblToothCount.Text = lang.getText("txt_ToothCount")
		lblPunkteVerbinden.Text = lang.getText("txt_verbindenMit")
		OKButton.Text = lang.getText("txt_OK")
		CancelButton_Renamed.Text = lang.getText("txt_Abbrechen")
	End Sub

	Private Sub setValues()
		' The comma is swapped for a dot so the field shows a decimal point whatever the culture's
		' separator is.
		tfAccuracy.Text = accuracy.ToString().Replace(",", ".")
		tfToothCount.Text = CStr(toothCount)
		cbUseToothCount.Checked = useToothCount
		If cbUseToothCount.Checked = True Then
			tfToothCount.Enabled = True
		Else
			tfToothCount.Enabled = False
		End If
		' The items are added only here, once per load, so index 0 is the spline text and index 1
		' the arc text.
		cbPunkteVerbinden.Items.Add(lang.getText("txt_Spline"))
		cbPunkteVerbinden.Items.Add(lang.getText("txt_Kreisbogen"))
		' A connectionType outside 0 to 1 makes the assignment throw, so both the combo and the
		' shared value fall back to 0.
		Try
			Me.cbPunkteVerbinden.SelectedIndex = connectionType
		Catch ex As Exception
			cbPunkteVerbinden.SelectedIndex = 0
			connectionType = 0
		End Try
		' The arc warning appears only for index 1, the same rule the SelectedIndexChanged handler
		' applies later.
		If connectionType = 1 Then
			lblWarning.Text = lang.getText("txt_warnungKreisbogen")
		Else
			lblWarning.Text = ""
		End If
	End Sub

	Private Sub cbUseToothCount_CheckedChanged(sender As Object, e As EventArgs) Handles cbUseToothCount.CheckedChanged
		' The tooth count field is editable only while the box is ticked, matching the initial
		' state set in setValues.
		If cbUseToothCount.Checked = True Then
			tfToothCount.Enabled = True
		Else
			tfToothCount.Enabled = False
		End If
	End Sub

	Private Sub cbPunkteVerbinden_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPunkteVerbinden.SelectedIndexChanged
		If cbPunkteVerbinden.SelectedIndex = 1 Then
			lblWarning.Text = lang.getText("txt_warnungKreisbogen")
		Else
			lblWarning.Text = ""
		End If
	End Sub
End Class
