Imports F = System.Windows.Forms
Imports Inventor

''' <summary>
''' Jobs 6 to 11: parts from the exchange file. The buttons stop at the licence check (the samples
''' carry no valid id); the builders are run the way the handlers run them after that check.
''' </summary>
Public Class PartTests
    Inherits AddInTest

    ''' <summary>
    ''' Each job button is paired with the sample its handler would read. Only the licence message
    ''' may appear, and no document may be created.
    ''' </summary>
    <Theory>
    <InlineData("GALBEDOR_mnu_PartShaft", "Shaft.xml")>
    <InlineData("GALBEDOR_mnu_PartSpurgear1", "GearPair.xml")>
    <InlineData("GALBEDOR_mnu_PartSpurgear2", "PlanetaryGearTrain.xml")>
    <InlineData("GALBEDOR_mnu_PartSpurgear3", "PlanetaryGearTrain.xml")>
    <InlineData("GALBEDOR_mnu_Zahnwelle_Welle", "Zahnwelle.xml")>
    <InlineData("GALBEDOR_mnu_Zahnwelle_Nabe", "Zahnwelle.xml")>
    <InlineData("GALBEDOR_mnu_Kerb_Welle", "HSJoint_typ1.xml")>
    <InlineData("GALBEDOR_mnu_Kerb_Nabe", "HSJoint_typ1.xml")>
    <InlineData("GALBEDOR_mnu_Profil_Welle", "HSJoint_typ2.xml")>
    <InlineData("GALBEDOR_mnu_Profil_Nabe", "HSJoint_typ2.xml")>
    <InlineData("GALBEDOR_Mnu_PartBevelgear1", "BevelGearPair.xml")>
    <InlineData("GALBEDOR_Mnu_PartBevelgear2", "BevelGearPair.xml")>
    <InlineData("GALBEDOR_mnu_prodatRad1", "GearPair.xml")>
    <InlineData("GALBEDOR_mnu_prodatRad2", "PlanetaryGearTrain.xml")>
    <InlineData("GALBEDOR_mnu_prodatRad3", "PlanetaryGearTrain.xml")>
    <InlineData("GALBEDOR_mnu_prodatZahnwelle1", "Zahnwelle.xml")>
    <InlineData("GALBEDOR_mnu_prodatZahnwelle2", "Zahnwelle.xml")>
    <InlineData("GALBEDOR_mnu_prodatKegelrad1", "BevelGearPair.xml")>
    <InlineData("GALBEDOR_mnu_prodatKegelrad2", "BevelGearPair.xml")>
    Public Sub ButtonWithoutValidLicenceIdShowsTheLicenceMessageAndBuildsNothing(button As String, sample As String)
        Start()
        Exchange(sample)
        Run(button)
        Assert.Equal(Licence(), Assert.Single(Boxes).Prompt)
        Assert.Equal(0, App.Documents.Count)
    End Sub

    <Theory>
    <InlineData("GALBEDOR_mnu_PartSpurgear1")>
    <InlineData("GALBEDOR_mnu_PartShaft")>
    Public Sub ButtonWithoutExchangeFileShowsAReadErrorNotTheLicenceMessage(button As String)
        Start()
        Run(button)
        ' readErrorText must have been loaded from the language file. A value equal to its key
        ' would mean the text was not found.
        Assert.NotEqual("txt_readerror", readErrorText)
        Dim prompt = Boxes.Last().Prompt
        ' The last box is either the read-error text or a message naming the exchange file. Either
        ' way, the missing file is reported before any licence check.
        Assert.True(prompt = readErrorText OrElse prompt.Contains("eAssistant.xml"), prompt)
        Assert.False(Shown(Licence()), "licence message for a missing file")
        Assert.Equal(0, App.Documents.Count)
    End Sub

    ''' <summary>
    ''' Writes the exchange file, clears fileError and creates the global data object for type; any
    ''' type not listed is handled as a gear. It then loads the file with PartDataFile, which must
    ''' return True, runs the builder and returns the written XML so callers can compare it with
    ''' what the part stores.
    ''' </summary>
    Private Function Build(sample As String, type As String, idx As Short, builder As Action,
                           Optional edit As Action(Of XmlDocument) = Nothing) As XmlDocument
        Dim file = Exchange(sample, edit)
        fileError = False
        Select Case type
            Case "Shaft" : shaft = New ClShaft
            Case "HSJoint" : profil = New ClProfil
            Case "BevelGearPair" : bevelgear = New ClBevelgear
            Case Else : gear = New ClGear
        End Select
        Assert.True(PartDataFile(type, idx, ""))
        builder()
        Return file
    End Function

    ''' <summary>
    ''' Returns the one parameter whose name ends with suffix. Assert.Single fails when none or
    ''' several match.
    ''' </summary>
    Private Shared Function One(p As Dictionary(Of String, Double), suffix As String) As Double
        Return p(Assert.Single(p.Keys, Function(k) k.EndsWith(suffix)))
    End Function

    ''' <summary>
    ''' Reparses the stored text so its OuterXml has the same formatting as the document it is
    ''' compared with.
    ''' </summary>
    Private Shared Function Reload(xml As String) As String
        Dim d As New XmlDocument
        d.LoadXml(xml)
        Return d.OuterXml
    End Function

    Private Shared Sub SetSegments(d As XmlDocument, ParamArray v As Double()())
        Dim segs = d.GetElementsByTagName("Segment")
        For i = 0 To v.Length - 1
            ' The invariant culture writes a decimal point under any system culture. Both
            ' diameters get the same value, so each segment stays a cylinder.
            CType(segs(i), XmlElement).SetAttribute("length", v(i)(0).ToString(Globalization.CultureInfo.InvariantCulture))
            CType(segs(i), XmlElement).SetAttribute("diameter_1", v(i)(1).ToString(Globalization.CultureInfo.InvariantCulture))
            CType(segs(i), XmlElement).SetAttribute("diameter_2", v(i)(1).ToString(Globalization.CultureInfo.InvariantCulture))
        Next
    End Sub

    ''' <summary>Running length (cm) and radius (cm) per segment id 1..3 of the shaft sketch.</summary>
    Private Shared Sub AssertShaft(doc As PartDocument, lengths As Double(), radii As Double())
        Dim p = Params(doc)
        For i = 0 To 2
            Assert.Equal(lengths(i), One(p, $"_eA_ID{i + 1}_l"), 6)
            Assert.Equal(radii(i), One(p, $"_eA_ID{i + 1}_d1"), 6)
        Next
        ' The last segment also has its end radius (d2) checked.
        Assert.Equal(radii(2), One(p, "_eA_ID3_d2"), 6)
    End Sub

    <Fact>
    Public Sub ShaftRevolvesItsSegmentsCutsTheBoreAndStoresTheCalculation()
        Start()
        Dim file = Build("Shaft.xml", "Shaft", 0, AddressOf swshaft)
        Assert.Empty(Boxes)
        ' Segments 40/60/30 mm at Ø30/40/25; bore Ø12 over the last 30 mm.
        AssertShaft(Part, {4, 10, 13}, {1.5, 2, 1.25})
        ' Bore Ø12 mm gives a radius of 0.6 cm.
        Assert.Equal(0.6, One(Params(Part), "_eA_ID5_d1"), 6)
        Dim revolves = Features(Of RevolveFeature)(Part)
        ' The first revolve joins the shaft body and the second cuts the bore. The XML is stored
        ' on the first revolve.
        Assert.Equal({"kJoinOperation", "kCutOperation"}, revolves.Select(Function(r) r.Operation.ToString()))
        Assert.Equal(file.OuterXml, Reload(Stored(revolves(0))))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ShaftUpdateOfTheSelectedRevolveOnYesOtherwiseNewPart(yes As Boolean)
        Start()
        Build("Shaft.xml", "Shaft", 0, AddressOf swshaft)
        Dim first = Part
        ' A revolve selected before the second build makes the builder ask whether to update it
        ' rather than create a part.
        first.SelectSet.Select(Features(Of RevolveFeature)(first)(0))
        Answers.Enqueue(If(yes, MsgBoxResult.Yes, MsgBoxResult.No))
        Dim changed = Build("Shaft.xml", "Shaft", 0, AddressOf swshaft,
                            Sub(d) SetSegments(d, {50, 32}, {70, 45}, {20, 28}))
        Assert.Equal(T("txt_bauteil_anpassen"), Assert.Single(Boxes).Prompt)
        If yes Then
            ' Yes updates the first part in place: no second document, new dimensions, and the
            ' stored XML replaced by the changed file.
            Assert.Equal(1, App.Documents.Count)
            AssertShaft(first, {5, 12, 14}, {1.6, 2.25, 1.4})
            Assert.Equal(changed.OuterXml, Reload(Stored(Features(Of RevolveFeature)(first)(0))))
        Else
            ' No leaves the first part untouched and builds the changed shaft in a second
            ' document.
            Assert.Equal(2, App.Documents.Count)
            AssertShaft(first, {4, 10, 13}, {1.5, 2, 1.25})
            AssertShaft(Part, {5, 12, 14}, {1.6, 2.25, 1.4})
        End If
    End Sub

    ''' <summary>Blank circles, blank length, tooth gap (extrusion or coil) patterned |z| times, stored XML.</summary>
    Private Sub AssertGear(file As XmlDocument, idx As Integer)
        ' Takes the Geometrie element under the node whose nr equals idx, i.e. the gear being
        ' built.
        Dim g = CType(file.SelectSingleNode($"//*[@nr='{idx}']/Geometrie"), XmlElement)
        Dim v = Function(a As String) Val(g.GetAttribute(a))
        Assert.Empty(Boxes)
        Dim p = Params(Part)
        ' Sample values are in mm and parameters in cm, hence the division by 10. Abs lets a
        ' negative d_a or z in the sample compare with positive parameters.
        Assert.Equal(Math.Abs(v("d_a")) / 10, One(p, "_eA_dk"), 6)
        ' The bore is checked only when the sample gives a nonzero inner diameter.
        If v("Innendurchmesser") <> 0 Then Assert.Equal(v("Innendurchmesser") / 10, One(p, "_eA_di"), 6)
        Assert.Equal(v("b") / 10, One(p, "_eA_lw"), 6)
        Dim pattern = Assert.Single(Features(Of CircularPatternFeature)(Part))
        ' Feature dimension 2 of the pattern is the count (|z|) and dimension 1 the full-circle
        ' angle of 2π.
        Assert.Equal(Math.Abs(v("z")), pattern.FeatureDimensions(2).Parameter.Value)
        Assert.Equal(2 * Math.PI, pattern.FeatureDimensions(1).Parameter.Value, 6)
        ' The patterned feature is the gap cut: a straight extrusion when beta is 0, otherwise a
        ' coil.
        Dim cut = pattern.ParentFeatures(1)
        If v("beta") = 0 Then
            Assert.Equal(v("b") / 10, Assert.IsType(Of ExtrudeFeature)(cut).FeatureDimensions(1).Parameter.Value, 6)
        Else
            Dim coil = Assert.IsType(Of CoilFeature)(cut)
            Assert.Equal(v("b") / 10, coil.FeatureDimensions(1).Parameter.Value, 6)
            ' The coil's turns equal b divided by (axial pitch p_x times |z|), and the coil runs
            ' about the third work axis.
            Assert.Equal(v("b") / (v("p_x") * Math.Abs(v("z"))), coil.FeatureDimensions(2).Parameter.Value, 6)
            Assert.Same(Part.ComponentDefinition.WorkAxes(3), coil.AxisEntity)
        End If
        Assert.Equal(file.OuterXml, Reload(Stored(cut)))
    End Sub

    <Theory>
    <InlineData("GearPair.xml", "GearPair", 0)>
    <InlineData("GearPair.xml", "GearPair", 1)>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 0)>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 1)>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 2)>
    Public Sub SpurGearOfPairOrPlanetaryTrain(sample As String, type As String, idx As Short)
        Start()
        AssertGear(Build(sample, type, idx, AddressOf swgear), idx)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub InvoluteSplineShaftAndHub(idx As Short)
        Start()
        AssertGear(Build("Zahnwelle.xml", "Zahnwelle", idx, AddressOf swgear), idx)
    End Sub

    <Fact>
    Public Sub SpurGearUpdateOfTheSelectedGearOnYes()
        Start()
        Build("GearPair.xml", "GearPair", 0, AddressOf swgear)
        Dim cut = CType(Features(Of CircularPatternFeature)(Part)(0).ParentFeatures(1), ExtrudeFeature)
        Part.SelectSet.Select(cut)
        Answers.Enqueue(MsgBoxResult.Yes)
        Dim changed = Build("GearPair.xml", "GearPair", 0, AddressOf swgear,
                            Sub(d)
                                Dim g = CType(d.SelectSingleNode("//*[@nr='0']/Geometrie"), XmlElement)
                                ' z 22, d_a 48 mm and b 25 mm must give dk 4.8 cm, a blank length
                                ' and cut depth of 2.5 cm, and 22 pattern occurrences.
                                g.SetAttribute("z", "22") : g.SetAttribute("d_a", "48") : g.SetAttribute("b", "25")
                            End Sub)
        Assert.Equal(T("txt_bauteil_anpassen"), Assert.Single(Boxes).Prompt)
        Assert.Equal(1, App.Documents.Count)
        Dim p = Params(Part)
        Assert.Equal(4.8, One(p, "_eA_dk"), 6)
        Assert.Equal(2.5, One(p, "_eA_lw"), 6)
        Assert.Equal(2.5, cut.FeatureDimensions(1).Parameter.Value, 6)
        Assert.Equal(22, One(p, "_eA_Anz"))
        Assert.Equal(changed.OuterXml, Reload(Stored(cut)))
    End Sub

    <Fact>
    Public Sub SpurGearOptionsPartialPatternAndArcs()
        Settings(Sub(d)
                     Dim m = CType(d.GetElementsByTagName("mainParameters")(0), XmlElement)
                     m.SetAttribute("useToothCount", "True")
                     m.SetAttribute("toothCount", "3")
                     m.SetAttribute("connectionType", "1")
                 End Sub)
        Start()
        Build("GearPair.xml", "GearPair", 0, AddressOf swgear)
        Assert.Empty(Boxes)
        ' toothCount + 1 gaps, one pitch (2π/z) apart.
        Dim pattern = Assert.Single(Features(Of CircularPatternFeature)(Part))
        Assert.Equal(4, pattern.FeatureDimensions(2).Parameter.Value)
        ' Four gaps span three pitches: 3·2π/20 ≈ 0.942 rad, with the 20 teeth this expected value
        ' assumes.
        Assert.Equal(3 * 2 * Math.PI / 20, pattern.FeatureDimensions(1).Parameter.Value, 6)
        ' The gap outline is drawn with arcs, no splines.
        Dim gap = CType(pattern.ParentFeatures(1), ExtrudeFeature).Profile.Parent
        Assert.NotEqual(0, gap.SketchArcs.Count)
        Assert.Equal(0, gap.SketchSplines.Count)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SpurGearOnASelectedPlaneAsksForTheRunOut(ok As Boolean)
        Start()
        ' An empty part with WorkPlanes(3) selected makes the builder show frmOffset. WhenOpen
        ' answers the form from a timer tick, since the modal dialog blocks the build call.
        App.Documents.Add(DocumentTypeEnum.kPartDocumentObject)
        Part.SelectSet.Select(Part.ComponentDefinition.WorkPlanes(3))
        WhenOpen(Of frmOffset)(Sub(f)
                                   ' Cancel must close the dialog and leave the part with no
                                   ' features.
                                   If Not ok Then Ctl(Of F.Button)(f, "CancelButton_Renamed").PerformClick() : Return
                                   Ctl(Of F.CheckBox)(f, "cbAuslaufEnde").Checked = True
                                   Ctl(Of F.TextBox)(f, "tfAuslauf2").Text = "5"
                                   Ctl(Of F.TextBox)(f, "tfFraeserRadius").Text = "0"
                                   Ctl(Of F.Button)(f, "OKButton").PerformClick()
                               End Sub)
        Build("GearPair.xml", "GearPair", 0, AddressOf swgear)
        Assert.Empty(F.Application.OpenForms.OfType(Of frmOffset))
        If ok Then
            ' The gap is cut over b plus the run-out (cm), on the selected plane.
            Dim pattern = Assert.Single(Features(Of CircularPatternFeature)(Part))
            Dim cut = CType(pattern.ParentFeatures(1), ExtrudeFeature)
            Assert.Equal(2.5, cut.FeatureDimensions(1).Parameter.Value, 6)
            Assert.Same(Part.ComponentDefinition.WorkPlanes(3), cut.Profile.Parent.PlanarEntity)
        Else
            ' After Cancel, the part still has no features at all.
            Assert.Equal(0, Part.ComponentDefinition.Features.Count)
        End If
    End Sub

    <Fact>
    Public Sub HelicalGearOnASelectedPlaneCancelledKeepsTheConnectionType()
        ' connectionType 1 is set in the settings; cancelling the run-out dialog for a helical
        ' gear must leave it at 1.
        Settings(Sub(d) CType(d.GetElementsByTagName("mainParameters")(0), XmlElement).SetAttribute("connectionType", "1"))
        Start()
        App.Documents.Add(DocumentTypeEnum.kPartDocumentObject)
        Part.SelectSet.Select(Part.ComponentDefinition.WorkPlanes(3))
        WhenOpen(Of frmOffset)(Sub(f) Ctl(Of F.Button)(f, "CancelButton_Renamed").PerformClick())
        Build("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 0, AddressOf swgear)
        Assert.Equal(1, connectionType)
    End Sub

    <Fact>
    Public Sub SpurGearOnASelectedFaceWithABoreAddsOneAxis()
        Start()
        Build("GearPair.xml", "GearPair", 0, AddressOf swgear)
        ' The first extrusion's face 1 has two edges, the outer circle and the bore. Selecting it
        ' makes the next build place the gear on that face.
        Dim face = Features(Of ExtrudeFeature)(Part)(0).Faces(1)
        Assert.Equal(2, face.Edges.Count)                       ' outer circle and bore
        Part.SelectSet.Select(face)
        Dim axes = Part.ComponentDefinition.WorkAxes.Count
        WhenOpen(Of frmOffset)(Sub(f) Ctl(Of F.Button)(f, "OKButton").PerformClick())
        Build("GearPair.xml", "GearPair", 0, AddressOf swgear)
        ' Building on the selected face adds exactly one work axis to the part.
        Assert.Equal(axes + 1, Part.ComponentDefinition.WorkAxes.Count)
    End Sub

    ''' <summary>Body of length ltr (the hub a ring of outer Ø D1), teeth patterned z times, stored XML.</summary>
    Private Sub AssertJoint(file As XmlDocument, hub As Short, teeth As Integer, lengthCm As Double, hubRadiusCm As Double)
        Dim body = Features(Of ExtrudeFeature)(Part)(0)
        Assert.Equal(lengthCm, body.FeatureDimensions(1).Parameter.Value, 6)
        ' For the hub, the body sketch must contain a circle of the hub's outer radius, within
        ' 1e-6 cm.
        If hub = 1 Then Assert.Contains(body.Profile.Parent.SketchCircles.Cast(Of SketchCircle), Function(c) Math.Abs(c.Radius - hubRadiusCm) < 0.000001)
        Dim pattern = Assert.Single(Features(Of CircularPatternFeature)(Part))
        Assert.Equal(teeth, pattern.FeatureDimensions(2).Parameter.Value)
        Assert.Equal(file.OuterXml, Reload(Stored(pattern.ParentFeatures(1))))
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SerratedShaftAndHub(hub As Short)
        Start()
        ' Serration is joint kind 1; the hub argument chooses between shaft (0) and hub (1).
        Dim file = Build("HSJoint_typ1.xml", "HSJoint", 1, Sub() swprofil(1, hub))
        Assert.Empty(Boxes)
        AssertJoint(file, hub, 31, 2.5, 2)                      ' ltr 25 mm, D1 40 mm
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SplinedShaftAndHubTheShaftAsksTheFlangeRadiusUntilPositive(hub As Short)
        Start()
        ' The shaft asks for the flange radius. The first answer "0" is refused with the "radius
        ' is" message and asked again, and "8" is accepted.
        Inputs.Enqueue("0")
        Inputs.Enqueue("8")
        Dim file = Build("HSJoint_typ2.xml", "HSJoint", 2, Sub() swprofil2(2, hub))
        If hub = 0 Then
            Assert.Equal(3, Boxes.Count)                        ' input, "radius is", input
            Assert.Equal(T("msg_radius_is"), Boxes(1).Prompt)
            Assert.Equal(1.2, Features(Of ExtrudeFeature)(Part)(1).FeatureDimensions(1).Parameter.Value, 6)    ' 1.5 x 8 mm
        Else
            ' The hub asks for no flange radius, so no box appears.
            Assert.Empty(Boxes)
        End If
        AssertJoint(file, hub, 6, 3, 2.25)                      ' ltr 30 mm, D1 45 mm
    End Sub

    <Theory>
    <InlineData(0, 20, 2.0)>
    <InlineData(1, 40, 3.0)>
    Public Sub BevelGearAfterTheNotice(idx As Short, teeth As Integer, boreCm As Double)
        Start()
        Dim notice As String = Nothing
        ' The notice form is modal. WhenOpen reads its label and clicks OK from a timer tick so
        ' the build can continue.
        WhenOpen(Of frmMessageGE)(Sub(f)
                                      notice = Ctl(Of F.Label)(f, "lblMessage").Text
                                      Ctl(Of F.Button)(f, "OKButton").PerformClick()
                                  End Sub)
        Dim file = Build("BevelGearPair.xml", "BevelGearPair", idx, AddressOf swbevelgear)
        Assert.Equal(T("msg_keineFertigung"), notice)
        Assert.Empty(Boxes)
        Assert.Empty(F.Application.OpenForms.OfType(Of frmMessageGE))
        Assert.Single(Features(Of RevolveFeature)(Part), Function(r) r.Operation = PartFeatureOperationEnum.kJoinOperation)
        Dim loft = Assert.Single(Features(Of LoftFeature)(Part))
        ' The tooth is lofted through five sections and patterned once per tooth: 20 for idx 0, 40
        ' for idx 1.
        Assert.Equal(5, loft.Definition.Sections.Count)
        Dim pattern = Assert.Single(Features(Of CircularPatternFeature)(Part))
        Assert.Equal(teeth, pattern.FeatureDimensions(2).Parameter.Value)
        Assert.Same(loft, pattern.ParentFeatures(1))
        ' The bore is the first circle in the sketch of the last extrusion.
        Dim bore = Features(Of ExtrudeFeature)(Part).Last.Profile.Parent.SketchCircles(1)
        Assert.Equal(boreCm / 2, bore.Radius, 6)                ' GearBody B 20 / 30 mm
        Assert.Equal(file.OuterXml, Reload(Stored(loft)))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub HelixEndPathWithoutRunOutTurnsAsWithRunOut(tip As Boolean)
        ' Axis case 1, direction +1: up to the tooth end (rows 0 to 10) both paths are the same helix.
        Dim path = Function(w As Double)
                       ' Both runs use radius 2, pitch 20, b 1, direction +1 and a cutter radius
                       ' of 0.5; only the width w differs (0.5 versus 0).
                       Dim a(,) As Double = Nothing, r = 2.0, pitch = 20.0, b = 1.0, dir = 1.0
                       fraeserRadius = 0.5
                       If tip Then SpiralberechnungEndeKopf(r, pitch, w, False, a, b, dir, {1, 0, 2}) Else SpiralberechnungEndeFuss(r, pitch, w, False, a, b, dir, {1, 0, 2})
                       Return a
                   End Function
        ' Rows 0 to 10 of the two result arrays must agree in all three columns to 9 decimal
        ' places.
        Dim wide = path(0.5), flat = path(0)
        For i = 0 To 10
            For c = 0 To 2
                Assert.Equal(wide(i, c), flat(i, c), 9)
            Next
        Next
    End Sub

    <Theory>
    <InlineData("GearPair.xml", "GearPair", 0)>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 2)>
    Public Sub SpurGearGapFlanksMeetTheClosingArcOrLineOnTheirOwnSide(sample As String, type As String, idx As Short)
        Start()
        Build(sample, type, idx, AddressOf swgear)
        Dim cut As Object = Features(Of CircularPatternFeature)(Part)(0).ParentFeatures(1)
        ' The parent of the cut's profile is the sketch that outlines one tooth gap.
        Dim gap As PlanarSketch = cut.Profile.Parent
        ' No flank spline (nor root half) runs across the gap's centre line x = 0.
        Assert.All(gap.SketchSplines.Cast(Of SketchSpline), Sub(sp) Assert.True(sp.StartSketchPoint.Geometry.X * sp.EndSketchPoint.Geometry.X >= 0))
    End Sub

    <Theory>
    <InlineData("BevelGearPair.xml", "BevelGearPair", 0)>
    <InlineData("GearPair.xml", "GearPair", 0)>
    <InlineData("HSJoint_typ1.xml", "HSJoint", 1)>
    <InlineData("HSJoint_typ2.xml", "HSJoint", 2)>
    Public Sub BlankLiesOnTheXYPlaneWhileAnotherSketchIsInEdit(sample As String, type As String, idx As Short)
        Start()
        App.Documents.Add(DocumentTypeEnum.kPartDocumentObject)
        ' Opens a sketch on WorkPlanes(1) for editing before the build. The blank must still land
        ' on WorkPlanes(3).
        Part.ComponentDefinition.Sketches.Add(Part.ComponentDefinition.WorkPlanes(1)).Edit()
        ' This test answers no notice form, so the flag is set beforehand. In
        ' BevelGearAfterTheNotice it stays False and the form is answered.
        bMessageGE = True
        Dim builders As New Dictionary(Of String, Action) From {{"BevelGearPair", AddressOf swbevelgear}, {"GearPair", AddressOf swgear},
            {"HSJoint1", Sub() swprofil(1, 1)}, {"HSJoint2", Sub() swprofil2(2, 1)}}
        ' Joint builders are keyed by type plus index, e.g. "HSJoint2" for the splined hub; other
        ' types use the type alone.
        Build(sample, type, idx, builders(If(type = "HSJoint", type & idx, type)))
        ' The part's first feature is the blank.
        Dim blank As Object = Part.ComponentDefinition.Features(1)
        Assert.Same(Part.ComponentDefinition.WorkPlanes(3), blank.Profile.Parent.PlanarEntity)
    End Sub

    <Fact>
    Public Sub SerratedHubGapStepsInByTheFlankPointAngle()
        Start()
        Build("HSJoint_typ1.xml", "HSJoint", 1, Sub() swprofil(1, 1))
        ' SketchLines(4) of the gap sketch is the step in from the flank's inner point.
        Dim line3 = CType(Features(Of CircularPatternFeature)(Part)(0).ParentFeatures(1), ExtrudeFeature).Profile.Parent.SketchLines(4)
        ' The step in from the flank's inner point turns by that point's angle off the Y axis.
        Dim s = line3.StartSketchPoint.Geometry, e = line3.EndSketchPoint.Geometry
        ' Example: start (1, 2) gives Atan(0.5) ≈ 0.4636 and Sin ≈ 0.4472, so the end X must be
        ' about 0.5528.
        Assert.Equal(s.X * (1 - Math.Sin(Math.Atan(s.X / s.Y))), e.X, 9)
    End Sub
End Class
