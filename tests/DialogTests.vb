
''' <summary>Jobs 13 to 15: the user data, options and about dialogs.</summary>
Public Class DialogTests
    Inherits AddInTest

    ''' <summary>
    ''' Runs the button by its internal name, then requires exactly one open form of TForm.
    ''' Assert.Single fails the test if the button opened no form or a second copy, so callers
    ''' always get the one dialog instance to fill in.
    ''' </summary>
    Private Function OpenDialog(Of TForm As Form)(button As String) As TForm
        Run(button)
        Return Assert.Single(Application.OpenForms.OfType(Of TForm))
    End Function

    ''' <summary>
    ''' Calls the protected Control.OnLostFocus through reflection so the field's LostFocus handlers
    ''' run as if the user had tabbed away. Setting Text alone raises no focus event, and the
    ''' accuracy check in the options dialog runs only on leaving the field.
    ''' </summary>
    Private Shared Sub LeaveField(tb As TextBox)
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub UserDataIsSavedToTheSettingsFileAndReadBack()
        Start()
        Dim f = OpenDialog(Of Userdata)("GALBEDOR_mnu_Userdata")
        Ctl(Of TextBox)(f, "tfUser").Text = "anna.b"
        Ctl(Of TextBox)(f, "tfPassword").Text = "pw1"
        ' With cbPermanent checked, OK must close the dialog and write the user name into the
        ' settings file's user element.
        Ctl(Of CheckBox)(f, "cbPermanent").Checked = True
        Ctl(Of Button)(f, "OKButton").PerformClick()
        Assert.Empty(Application.OpenForms.OfType(Of Userdata))
        Assert.Equal("anna.b", Attr(SettingsDoc(), "user", "username"))
        ' The typed password must not appear anywhere in the file, yet the reload below must still
        ' show it, so the dialog stores it in a form it can turn back.
        Assert.DoesNotContain("pw1", File.ReadAllText(SettingsFile))  ' stored protected, not as typed
        Start()                                               ' the next load reads them
        f = OpenDialog(Of Userdata)("GALBEDOR_mnu_Userdata")
        Assert.Equal({"anna.b", "pw1"}, {Ctl(Of TextBox)(f, "tfUser").Text, Ctl(Of TextBox)(f, "tfPassword").Text})
    End Sub

    <Theory>
    <InlineData("0.05")>
    <InlineData("0,05")>
    Public Sub OptionsAreSavedAndReadBackAndAnInvalidAccuracyIsRestored(entry As String)
        Start()
        Dim f = OpenDialog(Of frmOptions)("GALBEDOR_mnu_Options")
        Dim acc = Ctl(Of TextBox)(f, "tfAccuracy")
        ' Each rejected entry (not a number, zero, negative) must be put back to 0.1 when the
        ' field is left. Val reads "abc" as 0, so the check compares numbers rather than text.
        For Each bad In {"abc", "0", "-1"}
            acc.Text = bad
            LeaveField(acc)
            Assert.Equal(0.1, Val(acc.Text))
        Next
        acc.Text = entry                                      ' a decimal comma is accepted too
        LeaveField(acc)
        Ctl(Of CheckBox)(f, "cbUseToothCount").Checked = True
        Ctl(Of TextBox)(f, "tfToothCount").Text = "3"
        Ctl(Of ComboBox)(f, "cbPunkteVerbinden").SelectedIndex = 1
        Ctl(Of Button)(f, "OKButton").PerformClick()
        ' No message box may appear on OK, so the entered values passed the dialog's own checks.
        Assert.Empty(Boxes)
        Assert.Empty(Application.OpenForms.OfType(Of frmOptions))
        Dim s = SettingsDoc()
        ' Values are compared as strings: the checkbox is written as "True" and the combo box as
        ' its selected index.
        Assert.Equal({"3", "True", "1"}, {"toothCount", "useToothCount", "connectionType"}.Select(Function(a) Attr(s, "mainParameters", a)))
        Start()                                               ' the next load reads them
        f = OpenDialog(Of frmOptions)("GALBEDOR_mnu_Options")
        ' Val stops at a comma, so Val("0,05") gives 0. This check therefore also proves that the
        ' comma entry comes back written with a decimal point.
        Assert.Equal(0.05, Val(Ctl(Of TextBox)(f, "tfAccuracy").Text))
        Assert.Equal("3", Ctl(Of TextBox)(f, "tfToothCount").Text)
        Assert.True(Ctl(Of CheckBox)(f, "cbUseToothCount").Checked)
        Assert.Equal(1, Ctl(Of ComboBox)(f, "cbPunkteVerbinden").SelectedIndex)
    End Sub

    <Fact>
    Public Sub OptionsAreSavedToASettingsFileWithoutTheOptionalAttributes()
        ' Strips the four optional attributes from mainParameters before the add-in starts. The
        ' dialog must then open with its own defaults and save without failing on the missing
        ' attributes.
        Settings(Sub(d)
                     For Each a In {"accuracy", "toothCount", "useToothCount", "connectionType"}
                         CType(d.GetElementsByTagName("mainParameters")(0), XmlElement).RemoveAttribute(a)
                     Next
                 End Sub)
        Start()
        Dim f = OpenDialog(Of frmOptions)("GALBEDOR_mnu_Options")
        Ctl(Of TextBox)(f, "tfToothCount").Text = "3"
        Ctl(Of Button)(f, "OKButton").PerformClick()
        Assert.Empty(Boxes)
        Assert.Equal("3", Attr(SettingsDoc(), "mainParameters", "toothCount"))
    End Sub

    <Fact>
    Public Sub AboutOpensOnceAtATime()
        Start()
        ' The first Run opens the about dialog. The second Run inside OpenDialog must not open
        ' another, because Assert.Single needs exactly one.
        Run("GALBEDOR_mnu_About")
        Dim f = OpenDialog(Of about)("GALBEDOR_mnu_About")
        Assert.Equal(T("Mnu_About"), f.Text)
        Assert.Equal(T("title_SK"), Ctl(Of Label)(f, "lblTitle").Text)
        Ctl(Of Button)(f, "OKButton").PerformClick()
        Assert.Empty(Application.OpenForms.OfType(Of about))
        ' After OK has closed the dialog, the button must open it again, so the once-at-a-time
        ' guard is cleared on close.
        OpenDialog(Of about)("GALBEDOR_mnu_About")
    End Sub
End Class
