
''' <summary>Jobs 3 to 5: calculation modules, free modules and the help page in the browser.</summary>
Public Class ModuleTests
    Inherits AddInTest

    ''' <summary>
    ''' Writes the user name and password into the settings file's user element before Start, so the
    ''' add-in loads them as the stored user.
    ''' </summary>
    Private Sub WithUser(name As String, pw As String)
        Settings(Sub(d)
                     Dim u = CType(d.GetElementsByTagName("user")(0), XmlElement)
                     u.SetAttribute("username", name)
                     u.SetAttribute("password", pw)
                 End Sub)
    End Sub

    ''' <summary>Builds the sample shaft in a new part (behind the licence check).</summary>
    Private Sub BuildShaft()
        ' Writes the sample as the exchange file, loads it into a new shaft object (PartDataFile
        ' must return True) and builds the part, which also stores the calculation on its revolve
        ' feature.
        Exchange("Shaft.xml")
        shaft = New ClShaft
        Assert.True(PartDataFile("Shaft", 0, ""))
        swshaft()
    End Sub

    <Fact>
    Public Sub CalculationModuleGetsUserPasswordModuleNameAndTheStoredCalculation()
        ' The password holds an ampersand and a space so the URL check can see them encoded as %26
        ' and %20.
        WithUser("tester", "se&c ret")
        Start()
        BuildShaft()
        Answers.Enqueue(MsgBoxResult.Yes)                  ' open the calculation stored in the part
        Run("GALBEDOR_mnuShaft")
        Assert.True(Shown(T("msg_opencalcfrompart")))
        Dim url = Assert.Single(Inventor.Browser.Urls)
        Dim modul = Attr(SettingsDoc(), "calculation", "shaft")
        Dim prefix = BasePath() & "AppletProjectManager.html?AGBAkzeptiert=true&userName=tester&password=se%26c%20ret&modulName=" & modul & "&localFile="
        Assert.StartsWith(prefix, url)
        Dim local As New XmlDocument
        ' Everything after localFile= is a file path. That file must hold the same XML as the
        ' first revolve feature stores, so the module receives the part's calculation.
        local.Load(url.Substring(prefix.Length).Replace("\", "/"))
        Dim saved As New XmlDocument
        saved.LoadXml(Stored(Features(Of Inventor.RevolveFeature)(Part)(0)))
        Assert.Equal(saved.OuterXml, local.OuterXml)
    End Sub

    <Fact>
    Public Sub JointModuleTakesOnlyTheStoredCalculationOfItsKind()
        WithUser("tester", "secret")
        Start()
        Exchange("HSJoint_typ1.xml")
        profil = New ClProfil
        Assert.True(PartDataFile("HSJoint", 1, ""))
        swprofil(1, 0)
        Run("GALBEDOR_mnu_SplinedShaft")                   ' kind 2: the serration (kind 1) is not offered
        Assert.Empty(Boxes)
        ' With no stored calculation of kind 2, the URL carries no localFile parameter and no
        ' question is asked.
        Assert.DoesNotContain("&localFile=", Assert.Single(Inventor.Browser.Urls))
        Answers.Enqueue(MsgBoxResult.Yes)
        Run("GALBEDOR_mnuSerratedShaft")
        ' After Yes, the serrated-shaft module's URL uses the settings' module name for that kind
        ' and carries a localFile parameter.
        Assert.Contains("modulName=" & Attr(SettingsDoc(), "calculation", "seratedshaft") & "&localFile=", Inventor.Browser.Urls.Last)
    End Sub

    <Fact>
    Public Sub CalculationModuleWithoutUserAsksToRegister()
        Start()                                           ' shipped settings: no user
        ' Answering No to the registration question opens nothing. The second run answers Yes and
        ' must open exactly the register URL from the settings.
        Answers.Enqueue(MsgBoxResult.No)
        Run("GALBEDOR_mnuRollerBearing")
        Assert.Equal(T("msg_test_eassistant"), Assert.Single(Boxes).Title)
        Assert.Empty(Inventor.Browser.Urls)
        Answers.Enqueue(MsgBoxResult.Yes)
        Run("GALBEDOR_mnuRollerBearing")
        Assert.Equal({Attr(SettingsDoc(), "mainParameters", "register")}, Inventor.Browser.Urls)
    End Sub

    <Fact>
    Public Sub TwoStoredCalculationsOfOneTypeBreakAfterTheWarning()
        WithUser("tester", "secret")
        Start()
        BuildShaft()
        ' A second shaft calculation on another feature of the same part.
        Dim other = Part.ComponentDefinition.Features.Cast(Of Object).Last()
        ' Stores the same shaft XML on the part's last feature, so the part now carries two shaft
        ' calculations.
        savedatatoCAD(App, Part, other, shaft.XML_Data)
        Answers.Enqueue(MsgBoxResult.Yes)
        ' With two stored shaft calculations, loaddataCAD must show the multi-calculation warning
        ' and return "BREAK". The button run afterwards then opens no URL even with a Yes queued.
        Assert.Equal("BREAK", loaddataCAD("Shaft", 0, False))
        Assert.True(Shown(T("msg_multishaftcalc")))
        Answers.Enqueue(MsgBoxResult.Yes)
        Run("GALBEDOR_mnuShaft")
        Assert.Empty(Inventor.Browser.Urls)
    End Sub

    <Fact>
    Public Sub StoredJointOfTheAskedKindIsKeptWhenAnotherKindFollows()
        Start()
        Exchange("HSJoint_typ1.xml")
        profil = New ClProfil
        Assert.True(PartDataFile("HSJoint", 1, ""))
        swprofil(1, 0)
        Dim spline As New XmlDocument
        spline.Load(Path.Combine(DataDir, "HSJoint_typ2.xml"))
        ' Stores a kind-2 joint calculation on the last feature, after the kind-1 one the build
        ' stored.
        savedatatoCAD(App, Part, Part.ComponentDefinition.Features.Cast(Of Object).Last(), spline)
        Answers.Enqueue(MsgBoxResult.Yes)
        ' Asking for kind 1 must still return the XML marked typ="1", so the later kind-2 record
        ' does not replace it.
        Assert.Contains(" typ=""1""", loaddataCAD("HSJoint", 1, False))
    End Sub

    <Fact>
    Public Sub FreeModuleOpensItsPage()
        Start()                                           ' shipped settings: no user
        Run("GALBEDOR_mnu_FitCalculation")
        ' A free module opens the base path plus its page name from the settings, needs no user
        ' and shows no box.
        Assert.Equal({BasePath() & Attr(SettingsDoc(), "calculation", "fitcalc")}, Inventor.Browser.Urls)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpPage()
        Start()
        Run("GALBEDOR_mnu_eAOnlineHelp")
        ' The help URL is taken from the settings as it stands, without the base path.
        Assert.Equal({Attr(SettingsDoc(), "mainParameters", "eassistanthelp")}, Inventor.Browser.Urls)
        Assert.Empty(Boxes)
    End Sub
End Class
