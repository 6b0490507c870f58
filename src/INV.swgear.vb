' Builds a gear in Inventor from the module-level gear data. It picks a target: the active part, a
' selected planar face or work plane, a selected gear feature to adapt in place, or a new part
' document. When no face or plane is used, it builds its own cylinder or ring blank. It then
' sketches the profile from profilerzeugen, cuts it by extrusion (gear.beta = 0) or along a helix,
' and patterns the cuts about one axis. Module state (connectionType, abbruch, fraeserRadius, the
' auslauf values) is shared with the dialogs shown here, and every path after the Inventor check
' ends at Beginn, where the COM references are released.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Inventor
Imports System.Runtime.InteropServices

Partial Module INV

    Public Sub swgear()

        Dim savedConnectionType As Integer
        Dim wz_total As Integer
        Dim da As Double
        ' Set to True only when this run builds its own blank. That choice later sends a helical
        ' cut to a coil about origin work axis 3 instead of to schraegaufTeil.
        Dim neuerRohling As Boolean
        Dim dkAnzahl As Integer
        Dim kreise As Integer
        Dim ebenenIndex As Integer
        Dim antwort As Integer
        Dim kantenarray As EdgeCollection = Nothing
        Dim invpart As Inventor.PartDocument = Nothing
        Dim oSelSet As Inventor.SelectSet = Nothing
        ' Declared as Object, so with Option Strict Off its Geometry, Edges and Plane members are
        ' late-bound and resolve at run time for either a Face or a WorkPlane.
        Dim selobj As Object = Nothing
        Dim PartCompDef As PartComponentDefinition = Nothing
        Dim tg As TransientGeometry = Nothing
        Dim Sketch_New_1 As Inventor.PlanarSketch = Nothing
        Dim profilSketch As Inventor.PlanarSketch = Nothing
        Dim auslaufSketchAnfang As Inventor.PlanarSketch = Nothing
        Dim auslaufSketchEnde As Inventor.PlanarSketch = Nothing
        Dim aussendurchmesser As Inventor.SketchCircle = Nothing
        Dim bohrung As Inventor.SketchCircle = Nothing
        Dim kreisbogen_profil As Inventor.Profile = Nothing
        Dim zahnProfil As Inventor.Profile = Nothing
        Dim profilAnfang As Inventor.Profile = Nothing
        Dim profilEnde As Inventor.Profile = Nothing
        Dim extrude1 As Inventor.ExtrudeFeature = Nothing
        Dim AuslaufCollection As ObjectCollection = Nothing
        Dim col As ObjectCollection = Nothing
        Dim oSketchPoints As SketchPoints = Nothing
        Dim oworkaxis As Object = Nothing
        ' Arrays are declared by upper bound: punkte holds 0..1, geradearray 0..8, splinearray
        ' 0..3 and boegenarray 0..2. Slot 5 of geradearray is overwritten further down by each
        ' construction line.
        Dim punkte(1) As SketchPoint
        Dim geradearray(8) As SketchLine
        Dim splinearray(3) As SketchSpline
        Dim boegenarray(2) As SketchArc
        Dim colFE As Object = Nothing
        Dim colFA As Object = Nothing
        Dim AuslaufRotationAnfang As Object = Nothing
        Dim AuslaufRotationEnde As Object = Nothing
        Dim oView As Object = Nothing
        Dim oCamera As Object = Nothing
        Dim oAttributeSets As AttributeSets = Nothing
        Dim oAttributeSet As AttributeSet = Nothing
        Dim attribut As Inventor.Attribute = Nothing
        Dim oXml As System.Xml.XmlDocument = Nothing
        Dim oNodelist As System.Xml.XmlNodeList = Nothing
        Dim textPoint As Point2d = Nothing
        Dim Dimension As DiameterDimConstraint = Nothing
        Dim wertGWJeA As String
        Dim inputparam As Parameter = Nothing
        Dim FeatureDimensions As FeatureDimensions = Nothing
        Dim FeatureDimension As FeatureDimension = Nothing
        Dim PlanarSketches As PlanarSketches = Nothing
        Dim dimconstraint As DimensionConstraint = Nothing
        Dim zirkular1 As CircularPatternFeature = Nothing
        Dim auswahl As Object = Nothing
        Dim schraegungsrichtung As Short
        Dim berechnungsTyp As String = ""
        ' Starts at -1, a nonzero value. If the stored XML has no Geometrie node, the stored gear
        ' therefore counts as helical in the straight/helical match below.
        Dim beta As Double = -1
        Dim tmp_dk As Double = 0
        Dim tmp_di As Double = 0
        Dim tmp_sk_name As String = ""
        Dim umin, umax, vmin, vmax As Double
        Dim startpunktx, startpunkty As Double
        Dim offsetDialog As frmOffset
        Dim sketchItem As Inventor.PlanarSketch
        Dim messageGE As frmMessageGE
        Dim planepoint As Inventor.Point
        Dim oFace As Object

        If InvApp IsNot Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.getText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If
        ' A helical gear runs with connectionType forced to 0. The old value is kept in
        ' savedConnectionType, and Beginn puts it back from there.
        If gear.beta <> 0 Then
            savedConnectionType = connectionType
            connectionType = 0
        End If
        Try
            ' The pattern count is toothCount + 1, clamped to the range 2..Abs(gear.z). For
            ' example, toothCount 3 with z = 20 gives 4, toothCount 0 gives 2, and toothCount 30
            ' is cut back to 20. Without useToothCount the count is every tooth.
            If useToothCount = True Then
                wz_total = toothCount + 1
                If wz_total < 2 Then
                    wz_total = 2
                ElseIf wz_total > Abs(gear.z) Then
                    wz_total = Abs(gear.z)
                End If
            Else
                wz_total = Abs(gear.z)
            End If
            ' abbruch is set before any dialog opens. If the offset dialog closes without clearing
            ' it, the check after that dialog ends the routine.
            abbruch = True
            ' These module values are reset on each run. fraeserRadius and the auslauf values
            ' become nonzero only if one of the dialogs shown below changes them, and only then
            ' are the extra work planes and end sketches created.
            fraeserRadius = 0
            auslauf1 = 0
            auslauf2 = 0
            auslaufAnfang = False
            auslaufEnde = False
            neuerRohling = False
            kantenarray = InvApp.TransientObjects.CreateEdgeCollection
            If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
                invpart = InvApp.ActiveDocument
                oSelSet = invpart.SelectSet
                ' Exactly one selected object decides how an existing part is used. With none or
                ' several selected, the active part is reused only when it has no features.
                If oSelSet.Count = 1 Then
                    If TypeOf (oSelSet.Item(1)) Is Face Or TypeOf (oSelSet.Item(1)) Is WorkPlane Then
                        selobj = oSelSet.Item(1)
                        If TypeOf selobj Is Face Then
                            ' A non-planar face cannot carry the sketch, so the selection is
                            ' dropped and a fresh part document becomes the target.
                            If Not selobj.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                                selobj = Nothing
                                invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                            Else
                                kantenarray.Add(selobj.Edges(1))
                            End If
                        End If
                        ' Below major version 11 a selected face or plane is always discarded. Yes
                        ' continues in a new document, and No ends the routine without building
                        ' anything. Version 11 itself skips this prompt.
                        If InvApp.SoftwareVersion.Major < 11 Then
                            selobj = Nothing
                            antwort = MsgBox(lang.getText("msg_hinweis_auslauf"), MsgBoxStyle.YesNo, msgboxHeadline)
                            If antwort = MsgBoxResult.Yes Then
                                invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                            ElseIf antwort = MsgBoxResult.No Then
                                GoTo Beginn
                            End If
                        End If

                        If selobj IsNot Nothing Then
                            ' The offset dialog runs only while bfrmOffset is False. abbruch still
                            ' being True after it closes counts as cancel.
                            If bfrmOffset = False Then
                                offsetDialog = New frmOffset
                                offsetDialog.ShowDialog()
                                offsetDialog.Dispose()
                                If abbruch = True Then
                                    GoTo Beginn
                                End If
                            End If
                        End If
                    ElseIf TypeOf (oSelSet.Item(1)) Is ExtrudeFeature Or TypeOf (oSelSet.Item(1)) Is CoilFeature Then
                        Try
                            ' Cleared first so that a missing attribute set, which makes the
                            ' lookup throw into the empty Catch, leaves it Nothing and sends the
                            ' run to a new document.
                            oAttributeSet = Nothing
                            oAttributeSet = oSelSet.Item(1).AttributeSets("AttribNameGALBEDOR")
                        Catch ex As Exception

                        End Try
                        If Not oAttributeSet Is Nothing Then
                            If oAttributeSet.Item("GWJeA") IsNot Nothing Then
                                attribut = oAttributeSet.Item("GWJeA")
                                wertGWJeA = attribut.Value
                                oXml = New System.Xml.XmlDocument
                                ' With no resolver, LoadXml fetches no external resources such as
                                ' DTDs while parsing the stored attribute text.
                                oXml.XmlResolver = Nothing
                                oXml.LoadXml(wertGWJeA)
                                oNodelist = oXml.GetElementsByTagName("Calculation")
                                If oNodelist(0) IsNot Nothing Then
                                    berechnungsTyp = oNodelist(0).Attributes.GetNamedItem("type").Value
                                End If
                                If berechnungsTyp = "GearPair" Or berechnungsTyp = "PlanetaryGearTrain" Then
                                    oNodelist = oXml.GetElementsByTagName("Geometrie")
                                    If oNodelist(0) IsNot Nothing Then
                                        ' Option Strict Off lets the attribute's string value
                                        ' convert implicitly to Double here.
                                        beta = oNodelist(0).Attributes.GetNamedItem("beta").Value
                                    End If
                                    ' Both must be straight (beta zero) or both helical (any
                                    ' nonzero beta). A mix falls through to a new document.
                                    If (beta = 0 And gear.beta = 0) Or (beta <> 0 And gear.beta <> 0) Then
                                        PartCompDef = invpart.ComponentDefinition
                                        PlanarSketches = PartCompDef.Sketches
                                        ' Every sketch is scanned for the named blank parameters.
                                        ' dkAnzahl counts the dk diameters, and when several are
                                        ' found the last value found wins.
                                        dkAnzahl = 0
                                        For Each sketchItem In PlanarSketches
                                            For j As Integer = 1 To sketchItem.DimensionConstraints.Count
                                                dimconstraint = sketchItem.DimensionConstraints.Item(j)
                                                inputparam = dimconstraint.Parameter
                                                If inputparam.Name = sketchItem.Name & "_eA_dk" Then
                                                    tmp_dk = inputparam.Value
                                                    dkAnzahl = dkAnzahl + 1
                                                ElseIf inputparam.Name = sketchItem.Name & "_eA_di" Then
                                                    tmp_di = inputparam.Value
                                                End If
                                            Next
                                        Next
                                        ' Adapting is offered only when exactly one nonzero dk
                                        ' diameter was found. Two or more matching parameters make
                                        ' the part ambiguous, so it is left alone.
                                        If tmp_dk <> 0 And dkAnzahl = 1 Then
                                            ' And binds tighter than Or, so this reads (di > dk
                                            ' with z < 0) or (di <= dk with z > 0). Example: z =
                                            ' 30, dk = 5, di = 2 matches the second part.
                                            If tmp_di > tmp_dk And gear.z < 0 Or tmp_di <= tmp_dk And gear.z > 0 Then
                                                antwort = MsgBox(lang.getText("txt_bauteil_anpassen"), MsgBoxStyle.YesNo, msgboxHeadline)
                                                If antwort = MsgBoxResult.Yes Then
                                                    ' On Yes the selected feature is rebuilt by
                                                    ' swgearChange and its data stored again. The jump
                                                    ' to Beginn then skips all new geometry below.
                                                    auswahl = oSelSet.Item(1)
                                                    Call swgearChange(InvApp, invpart, auswahl)
                                                    Call savedatatoCAD(InvApp, invpart, auswahl, gear.XML_Data)
                                                    oView = InvApp.ActiveView
                                                    oCamera = oView.Camera
                                                    oCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
                                                    oCamera.Apply()
                                                    InvApp.ActiveView.Fit(True)
                                                    InvApp.ActiveView.Update()
                                                    GoTo Beginn
                                                Else
                                                    ' Every refusal or mismatch in this branch ends in a
                                                    ' new part document, so an existing gear is never
                                                    ' changed without the Yes answer.
                                                    invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                                                End If
                                            Else
                                                invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                                            End If
                                        Else
                                            invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                                        End If
                                    Else
                                        invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                                    End If
                                Else
                                    invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                                End If
                            Else
                                invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                            End If
                        Else
                            invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                        End If
                    Else
                        invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                    End If
                Else
                    ' With no usable selection, an empty active part is built into directly. A
                    ' part that already has features gets a new document instead.
                    PartCompDef = invpart.ComponentDefinition
                    If PartCompDef IsNot Nothing Then
                        ' Option Strict Off lets the feature count act as a Boolean: any nonzero
                        ' count is True.
                        If PartCompDef.Features.Count Then
                            invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                        End If
                    Else
                        invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
                    End If
                End If
            Else
                invpart = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject))
            End If

            tg = InvApp.TransientGeometry
            PartCompDef = invpart.ComponentDefinition
            ' This notice is shown only when gear.hasWidthModifications is set and bMessageGE is
            ' False. It does not change the geometry built below.
            If bMessageGE = False And gear.hasWidthModifications Then
                messageGE = New frmMessageGE
                messageGE.StartPosition = FormStartPosition.CenterParent

                messageGE.setText(lang.getText("msg_modifikation"), lang.getText("msg_GearEngineerGP"))
                messageGE.ShowDialog()
                messageGE.Dispose()
            End If
            ' No face or plane is in use, so the blank is built here on origin work plane 3.
            If selobj Is Nothing Then
                neuerRohling = True
                ' Above version 11 an open sketch edit is left first. Version 11 and older add the
                ' sketch without that check.
                If InvApp.SoftwareVersion.Major > 11 Then
                    ' An open sketch is closed first. The blank goes on the third origin work
                    ' plane, since the teeth are patterned about the Z axis.
                    If Not TypeOf InvApp.ActiveEditObject Is Sketch Then
                        Sketch_New_1 = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(3), False)
                    Else
                        Sketch_New_1 = InvApp.ActiveEditObject
                        Sketch_New_1.ExitEdit()
                        Sketch_New_1 = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(3), False)
                    End If
                Else
                    Sketch_New_1 = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(3), False)
                End If

                ' Abs keeps the diameter positive even when the sum is negative. The divisor 1000
                ' applies only to A_da_userDefined.
                da = Abs(gear.d_a + gear.A_da_userDefined / 1000)
                kreise = 1
                ' Gear lengths are divided by 10 before they reach Inventor, whose API lengths are
                ' centimetres. A diameter / 20 is thus the radius on that scale; for example, da =
                ' 50 gives a circle of radius 2.5.
                aussendurchmesser = Sketch_New_1.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), da / 20)
                textPoint = tg.CreatePoint2d((da / 20), (da / 20))
                Dimension = Sketch_New_1.DimensionConstraints.AddDiameter(aussendurchmesser, textPoint)
                inputparam = Dimension.Parameter
                tmp_sk_name = Sketch_New_1.Name
                tmp_sk_name = tmp_sk_name.Replace(" ", "")
                ' The diameter parameter is named after the sketch with spaces removed. The _eA_dk
                ' and _eA_di suffixes are the ones the sketch scan above matches on.
                inputparam.Name = tmp_sk_name & "_eA_dk"
                ' Grounding the centre fixes the circle at the sketch origin, so the dimension can
                ' change only its size.
                Sketch_New_1.GeometricConstraints.AddGround(aussendurchmesser.CenterSketchPoint)

                ' A negative z always gets the inner circle, built from
                ' Abs(gear.Innendurchmesser). kreise = 2 then turns the blank into a ring.
                If gear.z < 0 Then
                    bohrung = Sketch_New_1.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), System.Math.Abs(gear.Innendurchmesser) / 20)
                    kreise = 2
                    textPoint = tg.CreatePoint2d((gear.Innendurchmesser / 20), (gear.Innendurchmesser / 20))
                    Dimension = Sketch_New_1.DimensionConstraints.AddDiameter(bohrung, textPoint)
                    inputparam = Dimension.Parameter
                    tmp_sk_name = Sketch_New_1.Name
                    tmp_sk_name = tmp_sk_name.Replace(" ", "")
                    inputparam.Name = tmp_sk_name & "_eA_di"
                    Sketch_New_1.GeometricConstraints.AddGround(bohrung.CenterSketchPoint)
                End If
                ' A positive z gets a bore only when Innendurchmesser is nonzero; otherwise the
                ' blank stays a solid disc.
                If gear.Innendurchmesser <> 0 And gear.z > 0 Then
                    bohrung = Sketch_New_1.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), System.Math.Abs(gear.Innendurchmesser) / 20)
                    kreise = 2
                    textPoint = tg.CreatePoint2d((gear.Innendurchmesser / 20), (gear.Innendurchmesser / 20))
                    Dimension = Sketch_New_1.DimensionConstraints.AddDiameter(bohrung, textPoint)
                    inputparam = Dimension.Parameter
                    tmp_sk_name = Sketch_New_1.Name
                    tmp_sk_name = tmp_sk_name.Replace(" ", "")
                    inputparam.Name = tmp_sk_name & "_eA_di"
                    Sketch_New_1.GeometricConstraints.AddGround(bohrung.CenterSketchPoint)
                End If
                ' With two concentric circles, the solid profile is the ring between them.
                kreisbogen_profil = Sketch_New_1.Profiles.AddForSolid
                ' The blank is extruded by b / 10 in the negative direction, away from the sketch
                ' plane. The tooth cuts later use the same direction.
                extrude1 = PartCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(kreisbogen_profil, gear.b / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)

                FeatureDimensions = extrude1.FeatureDimensions
                FeatureDimension = FeatureDimensions.Item(1)
                inputparam = FeatureDimension.Parameter
                tmp_sk_name = extrude1.Name
                tmp_sk_name = tmp_sk_name.Replace(" ", "")
                ' The blank length parameter takes the feature name plus _eA_lw, following the
                ' same naming rule as the sketch parameters.
                inputparam.Name = tmp_sk_name & "_eA_lw"

                If kreise = 1 Then
                    For Each oFace In extrude1.Faces
                        If oFace.Edges.Count = 1 Then
                            kantenarray.Add(oFace.Edges(1))
                        End If

                    Next
                End If
                If kreise = 2 Then
                    For Each oFace In extrude1.Faces
                        If oFace.Edges.Count = 2 And oFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                            If gear.z > 0 Then
                                kantenarray.Add(oFace.Edges(2))
                            Else
                                kantenarray.Add(oFace.Edges(1))
                            End If

                        End If
                    Next

                End If

                ' The tooth sketch sits on the same origin plane as the blank, so the pattern
                ' about work axis 3 later lines up with it.
                profilSketch = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(3), False)
            Else
                profilSketch = PartCompDef.Sketches.Add(selobj, False)

            End If

            'Welle/Nabe bei Zylinderrad
            If selobj IsNot Nothing Then
                startpunkty = 0
                startpunktx = 0
                If TypeOf selobj Is Face Then
                    ' Only a normal lying exactly along X, Y or Z is handled. Any other normal
                    ' leaves the start point at 0,0 and creates no axis. The last circular edge
                    ' found replaces the plane's root point as the axis location.
                    If Abs(selobj.Geometry.Normal.x) = 1 Then
                        planepoint = selobj.Geometry.RootPoint
                        For kantenNr As Object = 1 To selobj.Edges.Count
                            If selobj.Edges(kantenNr).CurveType = CurveTypeEnum.kCircleCurve Then
                                planepoint = selobj.Edges(kantenNr).Geometry.Center
                            End If
                        Next
                        ' A normal along X leaves Y and Z as the in-plane pair. For example, a
                        ' centre at (4, 1, 2) gives start point (1, 2).
                        startpunktx = planepoint.Y
                        startpunkty = planepoint.Z
                        oworkaxis = PartCompDef.WorkAxes.AddFixed(planepoint, tg.CreateUnitVector(selobj.Geometry.Normal.x, selobj.Geometry.Normal.y, selobj.Geometry.Normal.z), True)
                    End If

                    If Abs(selobj.Geometry.Normal.y) = 1 Then
                        planepoint = selobj.Geometry.RootPoint
                        For kantenNr As Object = 1 To selobj.Edges.Count
                            If selobj.Edges(kantenNr).CurveType = CurveTypeEnum.kCircleCurve Then
                                planepoint = selobj.Edges(kantenNr).Geometry.Center
                            End If
                        Next
                        startpunktx = planepoint.X
                        startpunkty = planepoint.Z
                        oworkaxis = PartCompDef.WorkAxes.AddFixed(planepoint, tg.CreateUnitVector(selobj.Geometry.Normal.x, selobj.Geometry.Normal.y, selobj.Geometry.Normal.z), True)
                    End If

                    If Abs(selobj.Geometry.Normal.z) = 1 Then
                        planepoint = selobj.Geometry.RootPoint
                        For kantenNr As Object = 1 To selobj.Edges.Count
                            If selobj.Edges(kantenNr).CurveType = CurveTypeEnum.kCircleCurve Then
                                planepoint = selobj.Edges(kantenNr).Geometry.Center
                            End If
                        Next
                        startpunktx = planepoint.X
                        startpunkty = planepoint.Y
                        oworkaxis = PartCompDef.WorkAxes.AddFixed(planepoint, tg.CreateUnitVector(selobj.Geometry.Normal.x, selobj.Geometry.Normal.y, selobj.Geometry.Normal.z), True)
                    End If
                ElseIf TypeOf selobj Is WorkPlane Then
                    ' A work plane has no edges, so its root point is used directly. The axis is
                    ' built from the plane's own normal and not from a new unit vector.
                    planepoint = selobj.Plane.RootPoint
                    If Abs(selobj.Plane.Normal.x) = 1 Then
                        startpunktx = planepoint.Y
                        startpunkty = planepoint.Z
                    End If
                    If Abs(selobj.Plane.Normal.y) = 1 Then
                        startpunktx = planepoint.X
                        startpunkty = planepoint.Z
                    End If
                    If Abs(selobj.Plane.Normal.z) = 1 Then
                        startpunktx = planepoint.X
                        startpunkty = planepoint.Y
                    End If
                    oworkaxis = PartCompDef.WorkAxes.AddFixed(planepoint, selobj.Plane.Normal, True)
                End If
            End If
            ' For straight teeth with a positive fraeserRadius, two planes are added: one offset
            ' auslauf1 from the selection and one at -(b / 10 + auslauf2). They are the last two
            ' work planes, which the end sketches below select by index.
            If gear.beta = 0 Then
                If fraeserRadius > 0 Then
                    invpart.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(selobj, auslauf1, False)
                    invpart.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(selobj, -1 * (gear.b / 10 + auslauf2), False)
                End If
            End If

            ' The three arrays are read again below: their entries are projected into the end
            ' sketches, and slots left unset stay Nothing and are skipped.
            profilerzeugen(tg, profilSketch, geradearray, splinearray, boegenarray)

            ' Every cut made for one tooth goes into this collection, so the circular pattern
            ' repeats them all together.
            AuslaufCollection = InvApp.TransientObjects.CreateObjectCollection
            ' With z = 0 no cut and no pattern are made; the run only stores data and sets the
            ' view.
            If gear.z > 0 Or gear.z < 0 Then
                If gear.beta = 0 Then
                    zahnProfil = profilSketch.Profiles.AddForSolid

                    ' The optional cut of depth auslauf1 goes in the positive direction. The main
                    ' cut runs b / 10 + auslauf2 the other way, so both sides of the face are
                    ' covered.
                    If auslauf1 > 0 Then
                        colFA = PartCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(zahnProfil, auslauf1, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
                        AuslaufCollection.Add(colFA)
                    End If
                    colFE = PartCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(zahnProfil, gear.b / 10 + auslauf2, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation)
                    AuslaufCollection.Add(colFE)

                    FeatureDimensions = colFE.FeatureDimensions
                    FeatureDimension = FeatureDimensions.Item(1)
                    inputparam = FeatureDimension.Parameter
                    tmp_sk_name = colFE.Name
                    tmp_sk_name = tmp_sk_name.Replace(" ", "")
                    ' Item 1 of the main cut is its distance. The _eA_b name lets that depth be
                    ' found later by its suffix.
                    inputparam.Name = tmp_sk_name & "_eA_b"

                    If fraeserRadius > 0 Then
                        If auslaufAnfang = True Then
                            ' Count - 1 is the auslauf1 plane, added second to last above. The end
                            ' branch takes Count, the plane at -(b / 10 + auslauf2).
                            ebenenIndex = invpart.ComponentDefinition.WorkPlanes.Count - 1
                            auslaufSketchAnfang = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(ebenenIndex), False)
                            oSketchPoints = auslaufSketchAnfang.SketchPoints
                            col = InvApp.TransientObjects.CreateObjectCollection
                            ' Projecting the profile entities gives the revolve sketch the same
                            ' outline on the offset plane.
                            For Each Proj_spline As SketchSpline In splinearray
                                If Not Proj_spline Is Nothing Then
                                    col.Add(auslaufSketchAnfang.AddByProjectingEntity(Proj_spline))
                                End If
                            Next
                            For Each Proj_sketchLine As SketchLine In geradearray
                                If Not Proj_sketchLine Is Nothing Then
                                    col.Add(auslaufSketchAnfang.AddByProjectingEntity(Proj_sketchLine))
                                End If
                            Next
                            For Each Proj_arc As SketchArc In boegenarray
                                If Not Proj_arc Is Nothing Then
                                    col.Add(auslaufSketchAnfang.AddByProjectingEntity(Proj_arc))
                                End If
                            Next

                            ' The revolve axis is a construction line of length 2 * fraeserRadius,
                            ' raised by fraeserRadius above a reference point. For example, a
                            ' point (20, 30) with radius 0.5 gives (1.5, 3.5) to (2.5, 3.5).
                            ' tool_index 2 uses StartKonstruierteEvolvente; otherwise the
                            ' reference is FUarray at index FUlength / 2.
                            If gear.tool_index = 2 Then
                                umin = (gear.StartKonstruierteEvolvente.x / 10 - fraeserRadius)
                                vmin = (gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius)
                                umax = (gear.StartKonstruierteEvolvente.x / 10 + fraeserRadius)
                                vmax = (gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius)
                            Else
                                umin = (gear.FUarray(gear.FUlength / 2).x / 10 - fraeserRadius)
                                vmin = (gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius)
                                umax = (gear.FUarray(gear.FUlength / 2).x / 10 + fraeserRadius)
                                vmax = (gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius)
                            End If
                            punkte(0) = oSketchPoints.Add(tg.CreatePoint2d(umin, vmin), False)
                            punkte(1) = oSketchPoints.Add(tg.CreatePoint2d(umax, vmax), False)
                            geradearray(5) = auslaufSketchAnfang.SketchLines.AddByTwoPoints(punkte(1), punkte(0))
                            geradearray(5).Construction = True
                            col.Add(geradearray(5))
                            profilAnfang = auslaufSketchAnfang.Profiles.AddForSolid
                            ' The True flag passed here and the False in the end branch are the
                            ' only difference between the two calls. The resulting feature is
                            ' returned in AuslaufRotationAnfang and joins the pattern set.
                            geradeAuslaufRotation(PartCompDef, profilAnfang, geradearray(5), True, AuslaufRotationAnfang)

                            AuslaufCollection.Add(AuslaufRotationAnfang)
                        End If
                        If auslaufEnde = True Then
                            ' The last work plane is the one at -(b / 10 + auslauf2), so this
                            ' sketch matches the far end of the main cut.
                            ebenenIndex = invpart.ComponentDefinition.WorkPlanes.Count
                            auslaufSketchEnde = PartCompDef.Sketches.Add(invpart.ComponentDefinition.WorkPlanes.Item(ebenenIndex), False)
                            oSketchPoints = auslaufSketchEnde.SketchPoints
                            col = InvApp.TransientObjects.CreateObjectCollection
                            For Each Proj_spline As SketchSpline In splinearray
                                If Not Proj_spline Is Nothing Then
                                    col.Add(auslaufSketchEnde.AddByProjectingEntity(Proj_spline))
                                End If
                            Next
                            For Each Proj_sketchLine As SketchLine In geradearray
                                If Not Proj_sketchLine Is Nothing Then
                                    col.Add(auslaufSketchEnde.AddByProjectingEntity(Proj_sketchLine))
                                End If
                            Next
                            For Each Proj_arc As SketchArc In boegenarray
                                If Not Proj_arc Is Nothing Then
                                    col.Add(auslaufSketchEnde.AddByProjectingEntity(Proj_arc))
                                End If
                            Next
                            If gear.tool_index = 2 Then
                                umin = (gear.StartKonstruierteEvolvente.x / 10 - fraeserRadius)
                                vmin = (gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius)
                                umax = (gear.StartKonstruierteEvolvente.x / 10 + fraeserRadius)
                                vmax = (gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius)
                            Else
                                umin = (gear.FUarray(gear.FUlength / 2).x / 10 - fraeserRadius)
                                vmin = (gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius)
                                umax = (gear.FUarray(gear.FUlength / 2).x / 10 + fraeserRadius)
                                vmax = (gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius)
                            End If
                            punkte(0) = oSketchPoints.Add(tg.CreatePoint2d(umin, vmin), False)
                            punkte(1) = oSketchPoints.Add(tg.CreatePoint2d(umax, vmax), False)
                            geradearray(5) = auslaufSketchEnde.SketchLines.AddByTwoPoints(punkte(1), punkte(0))
                            geradearray(5).Construction = True
                            profilEnde = auslaufSketchEnde.Profiles.AddForSolid
                            geradeAuslaufRotation(PartCompDef, profilEnde, geradearray(5), False, AuslaufRotationEnde)
                            AuslaufCollection.Add(AuslaufRotationEnde)
                        End If
                    End If
                Else
                    If neuerRohling = True Then
                        ' bf is one lead for all teeth: p_x / 10 * Abs(z). With b = 30, p_x = 100
                        ' and z = 20, bf = 200, so drehungen = 3 / 200 = 0.015 turns over a height
                        ' of 3.
                        Dim bf As Double = gear.p_x / 10 * Abs(gear.z)
                        Dim drehungen As Double = gear.b / 10 / bf
                        Dim hoehe As Double = gear.b / 10
                        schraegungsrichtung = gear.schraegungsrichtung
                        zahnProfil = profilSketch.Profiles.AddForSolid
                        Dim bschrauben As Boolean = True
                        ' The coil runs about origin work axis 3, the normal of the plane that
                        ' holds both the blank and the tooth sketch.
                        oworkaxis = PartCompDef.WorkAxes.Item(3)
                        colFE = PartCompDef.Features.CoilFeatures.AddByRevolutionAndHeight(zahnProfil, oworkaxis, drehungen, hoehe, PartFeatureOperationEnum.kCutOperation, bschrauben, schraegungsrichtung, , False)
                        AuslaufCollection.Add(colFE)
                    Else
                        ' On a selected face or plane, the helical cut is delegated together with
                        ' the start point and the fixed axis found above. The shared collection
                        ' receives the resulting cuts for the pattern.
                        schraegaufTeil(PartCompDef, tg, AuslaufCollection, profilSketch, selobj, colFE, oworkaxis, startpunktx, startpunkty)
                    End If
                End If

                ' Without a selection the pattern uses origin axis 3. With one, it uses the fixed
                ' axis built from the face or plane.
                If selobj Is Nothing Then
                    oworkaxis = PartCompDef.WorkAxes.Item(3)
                End If
                ' A full gear spreads Abs(z) copies over 2 * Pi. A partial one keeps the one-tooth
                ' spacing: z = 20 with wz_total = 4 gives 4 copies over 3 * 18 degrees = 54
                ' degrees.
                If System.Math.Abs(gear.z) = wz_total Or useToothCount = False Then
                    zirkular1 = PartCompDef.Features.CircularPatternFeatures.Add(AuslaufCollection, oworkaxis, True, System.Math.Abs(gear.z), 2 * Pi(), True, PatternComputeTypeEnum.kIdenticalCompute)
                Else
                    zirkular1 = PartCompDef.Features.CircularPatternFeatures.Add(AuslaufCollection, oworkaxis, True, System.Math.Abs(wz_total), 2 * Pi() / System.Math.Abs(gear.z) * (wz_total - 1), True, PatternComputeTypeEnum.kIdenticalCompute)
                End If
                FeatureDimensions = zirkular1.FeatureDimensions
                ' Item 2 of the pattern's dimensions is given the _eA_Anz suffix and item 1 the
                ' _eA_Angle suffix. The item order decides which parameter gets which name.
                FeatureDimension = FeatureDimensions.Item(2)
                inputparam = FeatureDimension.Parameter
                tmp_sk_name = zirkular1.Name
                tmp_sk_name = tmp_sk_name.Replace(" ", "")
                inputparam.Name = tmp_sk_name & "_eA_Anz"

                FeatureDimension = FeatureDimensions.Item(1)
                inputparam = FeatureDimension.Parameter
                tmp_sk_name = zirkular1.Name
                tmp_sk_name = tmp_sk_name.Replace(" ", "")
                inputparam.Name = tmp_sk_name & "_eA_Angle"
            End If

            ' Above version 11 any sketch still open for editing is closed before the data is
            ' saved.
            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    InvApp.ActiveEditObject.ExitEdit()
                End If
            End If

            ' colFE is the main cut, the coil, or whatever schraegaufTeil returned. It carries the
            ' stored gear data, which the reuse branch later reads from a selected feature.
            savedatatoCAD(InvApp, invpart, colFE, gear.XML_Data)

            oView = InvApp.ActiveView                                                              'Ansicht ändern
            oCamera = oView.Camera
            oCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
            oCamera.Apply()
            InvApp.ActiveView.Fit(True)
            InvApp.ActiveView.Update()
        Catch ex As Exception
            ' In a Catch block Visual Basic also fills the Err object, so its description is shown
            ' before control falls through to Beginn.
            If Err.Number Then
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
                Err.Clear()
            End If
        End Try
' The normal path, the jump from the reuse branch and the early stops (No to the version
' prompt, a cancelled offset dialog) end here. Only the .NET references are released; the
' documents and features stay in Inventor.
Beginn:
        If gear.beta <> 0 Then
            connectionType = savedConnectionType
        End If
        ' Each release below drops only this routine's .NET wrapper for a COM object; Nothing
        ' checks skip references that a shorter path never set.
        If invpart IsNot Nothing Then
            Marshal.ReleaseComObject(invpart)
            invpart = Nothing
        End If
        If selobj IsNot Nothing Then
            Marshal.ReleaseComObject(selobj)
            selobj = Nothing
        End If

        If PartCompDef IsNot Nothing Then
            Marshal.ReleaseComObject(PartCompDef)
            PartCompDef = Nothing
        End If

        If tg IsNot Nothing Then
            Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If

        If Sketch_New_1 IsNot Nothing Then
            Marshal.ReleaseComObject(Sketch_New_1)
            Sketch_New_1 = Nothing
        End If
        If profilSketch IsNot Nothing Then
            Marshal.ReleaseComObject(profilSketch)
            profilSketch = Nothing
        End If
        If auslaufSketchAnfang IsNot Nothing Then
            Marshal.ReleaseComObject(auslaufSketchAnfang)
            auslaufSketchAnfang = Nothing
        End If
        If auslaufSketchEnde IsNot Nothing Then
            Marshal.ReleaseComObject(auslaufSketchEnde)
            auslaufSketchEnde = Nothing
        End If

        If aussendurchmesser IsNot Nothing Then
            Marshal.ReleaseComObject(aussendurchmesser)
            aussendurchmesser = Nothing
        End If
        If bohrung IsNot Nothing Then
            Marshal.ReleaseComObject(bohrung)
            bohrung = Nothing
        End If
        If extrude1 IsNot Nothing Then
            Marshal.ReleaseComObject(extrude1)
            extrude1 = Nothing
        End If
        If oworkaxis IsNot Nothing Then
            Marshal.ReleaseComObject(oworkaxis)
            oworkaxis = Nothing
        End If

        If colFE IsNot Nothing Then
            Marshal.ReleaseComObject(colFE)
            colFE = Nothing
        End If
        If colFA IsNot Nothing Then
            Marshal.ReleaseComObject(colFA)
            colFA = Nothing
        End If
        If AuslaufRotationAnfang IsNot Nothing Then
            Marshal.ReleaseComObject(AuslaufRotationAnfang)
            AuslaufRotationAnfang = Nothing
        End If
        If AuslaufRotationEnde IsNot Nothing Then
            Marshal.ReleaseComObject(AuslaufRotationEnde)
            AuslaufRotationEnde = Nothing
        End If
        If oView IsNot Nothing Then
            Marshal.ReleaseComObject(oView)
            oView = Nothing
        End If
        If oCamera IsNot Nothing Then
            Marshal.ReleaseComObject(oCamera)
            oCamera = Nothing
        End If


        If kantenarray IsNot Nothing Then
            ' Inventor collections are indexed from 1, so these loops run 1 To Count, while the
            ' .NET arrays further down run from 0.
            For count As Integer = 1 To kantenarray.Count
                If kantenarray.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(kantenarray.Item(count))
                End If
            Next
            kantenarray = Nothing
        End If

        If oSelSet IsNot Nothing Then
            For count As Integer = 1 To oSelSet.Count
                If oSelSet.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(oSelSet.Item(count))
                End If
            Next
            oSelSet = Nothing
        End If

        If kreisbogen_profil IsNot Nothing Then
            For count As Integer = 1 To kreisbogen_profil.Count
                If kreisbogen_profil.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(kreisbogen_profil.Item(count))
                End If
            Next
            kreisbogen_profil = Nothing
        End If
        If zahnProfil IsNot Nothing Then
            For count As Integer = 1 To zahnProfil.Count
                If zahnProfil.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(zahnProfil.Item(count))
                End If
            Next
            zahnProfil = Nothing
        End If
        If splinearray IsNot Nothing Then
            ' Every slot of the sketch arrays is released, including the geradearray(5)
            ' construction lines made in the end sketches.
            For count As Integer = 0 To splinearray.Length - 1
                If splinearray(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(splinearray(count))
                End If
            Next
            splinearray = Nothing
        End If
        If geradearray IsNot Nothing Then
            For count As Integer = 0 To geradearray.Length - 1
                If geradearray(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(geradearray(count))
                End If
            Next
            geradearray = Nothing
        End If
        If boegenarray IsNot Nothing Then
            For count As Integer = 0 To boegenarray.Length - 1
                If boegenarray(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(boegenarray(count))
                End If
            Next
            boegenarray = Nothing
        End If
        If profilAnfang IsNot Nothing Then
            For count As Integer = 1 To profilAnfang.Count
                If profilAnfang.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(profilAnfang.Item(count))
                End If
            Next
            profilAnfang = Nothing
        End If
        If profilEnde IsNot Nothing Then
            For count As Integer = 1 To profilEnde.Count
                If profilEnde.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(profilEnde.Item(count))
                End If
            Next
            profilEnde = Nothing
        End If

        If AuslaufCollection IsNot Nothing Then
            For count As Integer = 1 To AuslaufCollection.Count
                If AuslaufCollection.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(AuslaufCollection.Item(count))
                End If
            Next
            AuslaufCollection = Nothing
        End If
        If col IsNot Nothing Then
            For count As Integer = 1 To col.Count
                If col.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(col.Item(count))
                End If
            Next
            col = Nothing
        End If
        If oSketchPoints IsNot Nothing Then
            For count As Integer = 1 To oSketchPoints.Count
                If oSketchPoints.Item(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(oSketchPoints.Item(count))
                End If
            Next
            oSketchPoints = Nothing
        End If
        ' punkte is cleared slot by slot before the array itself is dropped.
        If punkte IsNot Nothing Then
            For count As Integer = 0 To punkte.Length - 1
                If punkte(count) IsNot Nothing Then
                    Marshal.ReleaseComObject(punkte(count))
                    punkte(count) = Nothing
                End If
            Next
            punkte = Nothing
        End If
        If textPoint IsNot Nothing Then
            Marshal.ReleaseComObject(textPoint)
            textPoint = Nothing
        End If
        If Dimension IsNot Nothing Then
            Marshal.ReleaseComObject(Dimension)
            Dimension = Nothing
        End If
        If inputparam IsNot Nothing Then
            Marshal.ReleaseComObject(inputparam)
            inputparam = Nothing
        End If
        If FeatureDimensions IsNot Nothing Then
            Marshal.ReleaseComObject(FeatureDimensions)
            FeatureDimensions = Nothing
        End If
        If FeatureDimension IsNot Nothing Then
            Marshal.ReleaseComObject(FeatureDimension)
            FeatureDimension = Nothing
        End If

        If PlanarSketches IsNot Nothing Then
            Marshal.ReleaseComObject(PlanarSketches)
            PlanarSketches = Nothing
        End If
        If dimconstraint IsNot Nothing Then
            Marshal.ReleaseComObject(dimconstraint)
            dimconstraint = Nothing
        End If
        If zirkular1 IsNot Nothing Then
            Marshal.ReleaseComObject(zirkular1)
            zirkular1 = Nothing
        End If
        If auswahl IsNot Nothing Then
            Marshal.ReleaseComObject(auswahl)
            auswahl = Nothing
        End If
    End Sub

End Module
