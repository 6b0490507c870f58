''' <summary>Jobs 1 and 2: loading (settings, language, version check, ribbon tab) and unloading.</summary>
Public Class LoadTests
    Inherits AddInTest

    Private Shared ReadOnly JobButtons As String() = {
        "GALBEDOR_mnuShaft", "GALBEDOR_mnuRollerBearing", "GALBEDOR_mnuSpurGears", "GALBEDOR_mnuPlanetaryGearTrain",
        "GALBEDOR_mnu_bevelGearStraight", "GALBEDOR_mnu_bevelGearSpiral", "GALBEDOR_mnuInterferenceFit",
        "GALBEDOR_mnuFeatherKey", "GALBEDOR_mnuInvoluteSplines", "GALBEDOR_mnuSerratedShaft", "GALBEDOR_mnu_SplinedShaft",
        "GALBEDOR_mnu_Pinbolt", "GALBEDOR_mnu_clampConnection", "GALBEDOR_mnu_bolt", "GALBEDOR_mnu_CompressionSpring",
        "GALBEDOR_mnu_ExtensionSpring", "GALBEDOR_mnu_Timingbelt", "GALBEDOR_mnu_FitCalculation",
        "GALBEDOR_mnu_ShaftDimension", "GALBEDOR_mnu_HardnessConversion", "GALBEDOR_mnu_boltDim",
        "GALBEDOR_mnu_PartSpurgear1", "GALBEDOR_mnu_PartSpurgear2", "GALBEDOR_mnu_PartSpurgear3",
        "GALBEDOR_Mnu_PartBevelgear1", "GALBEDOR_Mnu_PartBevelgear2", "GALBEDOR_mnu_Zahnwelle_Welle",
        "GALBEDOR_mnu_Zahnwelle_Nabe", "GALBEDOR_mnu_Kerb_Welle", "GALBEDOR_mnu_Kerb_Nabe", "GALBEDOR_mnu_Profil_Welle",
        "GALBEDOR_mnu_Profil_Nabe", "GALBEDOR_mnu_PartShaft", "GALBEDOR_mnu_prodatRad1", "GALBEDOR_mnu_prodatRad2",
        "GALBEDOR_mnu_prodatRad3", "GALBEDOR_mnu_prodatKegelrad1", "GALBEDOR_mnu_prodatKegelrad2",
        "GALBEDOR_mnu_prodatZahnwelle1", "GALBEDOR_mnu_prodatZahnwelle2", "GALBEDOR_mnu_Userdata", "GALBEDOR_mnu_Options",
        "GALBEDOR_mnu_About", "GALBEDOR_mnu_eAOnlineHelp"}

    ''' <summary>
    ''' Finds the add-in's tab by its internal name in the named ribbon. It returns Nothing when the
    ''' tab is absent, which the version and unload tests assert.
    ''' </summary>
    Private Function Tab(ribbon As String) As Inventor.RibbonTab
        Return App.UserInterfaceManager.Ribbons(ribbon).RibbonTabs.Cast(Of Inventor.RibbonTab).
            FirstOrDefault(Function(t) t.InternalName = "GALBEDOR_MenuPopupCmdBar")
    End Function

    <Fact>
    Public Sub LoadAddsTheTabWithFourPanelsAndEveryButtonToPartAndDrawing()
        Start()
        Assert.Empty(Boxes)
        ' The add-in's exchange-file path, with backslashes turned to slashes, must equal the
        ' harness path, so both sides read and write the same file.
        Assert.Equal(Path.Combine(TempDir, "eAssistant.xml"), calcfile.Replace("\", "/"))
        ' The fourth panel's label joins two language texts with a slash.
        Dim panels = {T("mnu_Berechnung"), T("Mnu_NewPart"), T("mnu_prodat"), T("Mnu_Settings") & "/" & T("Mnu_Help")}
        For Each ribbon In {"Part", "Drawing"}
            Dim tb = Tab(ribbon)
            Assert.Equal(T("title_SK"), tb.DisplayName)
            Assert.Equal(panels, tb.RibbonPanels.Cast(Of Inventor.RibbonPanel).Select(Function(p) p.DisplayName))
            Dim buttons = tb.RibbonPanels.Cast(Of Inventor.RibbonPanel).SelectMany(Function(p) p.CommandControls.Cast(Of Inventor.CommandControl)).
                SelectMany(Function(c) If(c.ControlType = "Popup", c.Children, {c.ButtonDefinition}.ToList())).ToList()
            Assert.Equal(JobButtons.OrderBy(Function(n) n), buttons.Select(Function(b) b.InternalName).OrderBy(Function(n) n))
        Next
        ' Labels come from the language file (the key itself means the text was not found).
        Dim shaft = App.CommandManager.ControlDefinitions("GALBEDOR_mnuShaft")
        Assert.Equal(T("mnu_shaft"), shaft.DisplayName)
        Assert.NotEqual("mnu_shaft", shaft.DisplayName)
        ' The tab must also be listed as an additional visible tab in both the part and the
        ' drawing environment.
        Assert.Contains("GALBEDOR_MenuPopupCmdBar", App.UserInterfaceManager.Environments("PMxPartEnvironment").AdditionalVisibleRibbonTabs)
        Assert.Contains("GALBEDOR_MenuPopupCmdBar", App.UserInterfaceManager.Environments("DLxDrawingEnvironment").AdditionalVisibleRibbonTabs)
    End Sub

    <Fact>
    Public Sub LoadInTheSettingsLanguageGivesItsLabels()
        Settings(Sub(d) CType(d.GetElementsByTagName("language")(0), XmlElement).SetAttribute("active", "english"))
        Start()
        ' The settings value "english" must set the add-in's language code to "en" and give
        ' English labels.
        Assert.Equal("en", langtype)
        Assert.Equal("Shaft", App.CommandManager.ControlDefinitions("GALBEDOR_mnuShaft").DisplayName)
    End Sub

    <Theory>
    <InlineData(16, "17")>
    <InlineData(19, "18")>
    Public Sub VersionOutside17To18GetsTheMessageAndNoButtons(major As Integer, named As String)
        ' Major 16 must give a message continuing with "17", and major 19 one continuing with
        ' "18", after the version-check text.
        Start(major)
        Dim box = Assert.Single(Boxes)
        Assert.StartsWith(T("txt_checkVersion") & " " & named, box.Prompt)
        ' No control definition at all is created for a rejected version, and neither ribbon gets
        ' the tab.
        Assert.Equal(0, App.CommandManager.ControlDefinitions.Count)
        Assert.Null(Tab("Part"))
        Assert.Null(Tab("Drawing"))
    End Sub

    <Fact>
    Public Sub UnloadRemovesTheTabFromBothRibbonsAndTheNextSessionBuildsItAgain()
        Start()
        AddIn.Deactivate()
        Assert.Null(Tab("Part"))
        Assert.Null(Tab("Drawing"))
        App = New Inventor.Application()                  ' the next session: FirstTime is False
        ' Activation with FirstTime False must still build the tab on both ribbons, since
        ' Deactivate removed it.
        AddIn.Activate(New Inventor.ApplicationAddInSite(App), False)
        Assert.NotNull(Tab("Part"))
        Assert.NotNull(Tab("Drawing"))
    End Sub
End Class
