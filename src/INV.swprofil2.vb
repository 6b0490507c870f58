' Builds a toothed part in Inventor from the values in profil. It reuses or creates a part
' document, extrudes a base cylinder below work plane 3, then sketches one tooth outline of width
' b bounded by a circle of diameter d1 and repeats its extrusion profil.z times about the Z work
' axis. With nabenindex 0 the base is a shaft of diameter d2 with a flange sized from a prompt, a
' revolved groove and a revolved triangular cut with a 30 degree slant, and the teeth are joined
' to it. Any other nabenindex gives a hub of diameter D1_Nabe, with the teeth cut out as slots and
' a bore of diameter d2. The tooth feature and profil.XML_Data then go to savedatatoCAD, the view
' is set to an isometric fit, and every COM reference is released at Aufraeumen, where errors and
' a cancelled prompt also land.
Option Strict Off
Option Explicit On
Imports Inventor

Partial Module INV

    ''' <summary>
    ''' nabenindex picks the variant: 0 builds the flanged shaft with joined teeth, any other value
    ''' the hub with cut slots and a bore. All sizes come from profil, not from the parameters, and
    ''' InvApp must already refer to a running Inventor.
    ''' </summary>
    Public Sub swprofil2(ByVal Typ As Integer, ByVal nabenindex As Integer)

        Dim partDoc As Inventor.PartDocument = Nothing
        Dim TG As Inventor.TransientGeometry = Nothing
        Dim partCompDef As Inventor.PartComponentDefinition = Nothing
        Dim ObjectCollection As Inventor.ObjectCollection = Nothing
        Dim Sketch1 As Inventor.PlanarSketch = Nothing
        Dim Extrudier As Inventor.ExtrudeFeature = Nothing
        Dim rundprofil1 As Inventor.Profile = Nothing
        Dim Sketch9 As Inventor.PlanarSketch = Nothing
        Dim lagerprofil1 As Inventor.Profile = Nothing
        Dim loch1 As Inventor.ExtrudeFeature = Nothing
        Dim rundpunkte1 As Inventor.SketchPoints = Nothing
        Dim rundpunkt1() As Inventor.SketchPoint
        Dim sketch13 As Inventor.PlanarSketch = Nothing
        Dim geradelinie1 As Inventor.SketchLine = Nothing
        Dim geradelinie2 As Inventor.SketchLine = Nothing
        Dim geradelinie5 As Inventor.SketchLine = Nothing
        Dim lagerkreis1 As Inventor.SketchCircle = Nothing
        Dim Sketch As Inventor.PlanarSketch = Nothing
        Dim kreise1 As Inventor.SketchCircles = Nothing
        Dim kreise2 As Inventor.SketchCircles = Nothing
        Dim kreise3 As Inventor.SketchCircles = Nothing
        Dim kreise5 As Inventor.SketchCircles = Nothing
        Dim flansch As Inventor.ExtrudeFeature = Nothing
        Dim rundbogen1 As Inventor.SketchArc = Nothing
        Dim Arbeitsebene As Inventor.WorkPlane = Nothing
        Dim fragetext As String
        Dim eingabe As String
        Dim radius As String


        Dim Flanschradius As Double


        Dim sketch8 As Inventor.PlanarSketch = Nothing
        Dim geradelinie6 As Inventor.SketchLine = Nothing
        Dim geradelinie7 As Inventor.SketchLine = Nothing
        Dim geradelinie8 As Inventor.SketchLine = Nothing
        Dim lagerprofil5 As Inventor.Profile = Nothing
        Dim rotationsprofil1 As Inventor.Profile = Nothing
        Dim rotationsprofil2 As Inventor.Profile = Nothing
        Dim kreise6 As Inventor.SketchCircles = Nothing
        Dim achse As Inventor.WorkAxis = Nothing

        partDoc = Nothing
        TG = Nothing
        partCompDef = Nothing
        ObjectCollection = Nothing
        Sketch1 = Nothing
        kreise2 = Nothing
        Sketch = Nothing
        kreise1 = Nothing
        kreise5 = Nothing
        kreise3 = Nothing
        flansch = Nothing
        Sketch9 = Nothing
        sketch13 = Nothing
        lagerprofil1 = Nothing
        rundpunkte1 = Nothing
        rundpunkt1 = New Inventor.SketchPoint(1) {}
        geradelinie1 = Nothing
        geradelinie2 = Nothing
        geradelinie5 = Nothing
        Arbeitsebene = Nothing
        rundbogen1 = Nothing
        achse = Nothing

        ' Every COM error jumps to the release block, which shows it. The part built so far
        ' stays in Inventor.
        On Error GoTo Aufraeumen

        ' Without an Inventor instance the method only shows a message and returns, before any
        ' reference exists that would need releasing.
        If InvApp IsNot Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.getText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        ' Only an active part document can be reused; any other active document type leads to a
        ' new part from the default template.
        If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then 'document is open
            partDoc = InvApp.ActiveDocument
            partCompDef = partDoc.ComponentDefinition
            If Not partCompDef Is Nothing Then
                ' An empty active part is reused, and one that already has features gets a fresh
                ' document.
                If partCompDef.Features.Count <> 0 Then
                    partDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
                End If
            Else
                partDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
            End If
        Else
            partDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
        End If


        TG = InvApp.TransientGeometry
        ' partCompDef is read again because partDoc may have been replaced by a new document
        ' above.
        partCompDef = partDoc.ComponentDefinition
        ' ObjectCollection gathers the single feature that the circular pattern repeats later; TG
        ' supplies every 2D point used in the sketches.
        ObjectCollection = InvApp.TransientObjects.CreateObjectCollection

        ' From major version 12 on, a sketch the user is currently editing is closed first. The
        ' body still goes on work plane 3, since the teeth are patterned about the Z axis. The
        ' same choice repeats before every sketch below.
        If InvApp.SoftwareVersion.Major > 11 Then
            If InvApp.ActiveEditObject Is Nothing Then
                Sketch1 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                Sketch1 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            Else
                Sketch1 = InvApp.ActiveEditObject
                ' The user's sketch is closed first, and the reference is then overwritten by a
                ' new sketch on plane 3.
                Sketch1.ExitEdit()
                Sketch1 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            End If
        Else
            Sketch1 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)

        End If

        ' The base circle has radius d2/20 for the shaft or D1_Nabe/20 for the hub. Diameters are
        ' divided by 20 and lengths by 10, giving radii and lengths in Inventor's centimetre API
        ' units for millimetre values, e.g. d2 = 80 gives a radius of 4.
        kreise1 = Sketch1.SketchCircles
        If nabenindex = 0 Then
            fragetext = lang.getText("msg_outerdiameter") & profil.d1 & lang.getText("msg_getdiameter")
            ' The default answer is d1 minus d2 rounded to a whole number, e.g. 100 and 80 give
            ' 20. An empty answer, which Cancel also returns, jumps to Aufraeumen with no error
            ' set, so no message is shown.
            eingabe = InputBox(fragetext, lang.getText("msg_question"), CStr(System.Math.Round(profil.d1 - profil.d2, 0)))
            If eingabe = "" Then GoTo Aufraeumen
            ' radius is declared as text, so with Option Strict Off the Double from Val is stored
            ' as a string and turned back into a number for the comparison below and the division
            ' by 10.
            radius = Val(testdezimal(eingabe))
            ' Asks again until the value is positive. Text that Val cannot read becomes 0 and also
            ' asks again. An empty answer or Cancel releases and leaves the method.
            While radius <= 0
                MsgBox(lang.getText("msg_radius_is"))
                fragetext = lang.getText("msg_outerdiameter") & profil.d1 & lang.getText("msg_getdiameter")
                eingabe = InputBox(fragetext, lang.getText("msg_question"), CStr(System.Math.Round(profil.d1 - profil.d2, 0)))
                If eingabe = "" Then GoTo Aufraeumen
                radius = Val(testdezimal(eingabe))
            End While
            ' Flanschradius is the answer divided by 10, e.g. 20 becomes 2. It sets the flange
            ' height (1.5 times, here 3), the groove circle radius and the offset of the tooth
            ' sketch plane.
            Flanschradius = radius / 10

            kreise1.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.d2 / 20)
            rundprofil1 = Sketch1.Profiles.AddForSolid(True , Reflection.Missing.Value ,Reflection.Missing.value )
            ' The base cylinder grows ltr/10 in the negative direction from work plane 3, and as
            ' the first feature its join creates the body; the flange and the teeth are measured
            ' from this plane.
            Extrudier = partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(rundprofil1, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation, Reflection.Missing.Value )

            ' Unlike the first sketch, here and at each later sketch choice a sketch already in
            ' edit is taken over as it is, without ExitEdit, and the new geometry goes into it.
            If InvApp.SoftwareVersion.Major > 11 Then
                If InvApp.ActiveEditObject Is Nothing Then
                    Sketch9 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'nabenbolzen
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    Sketch9 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'nabenbolzen
                Else
                    Sketch9 = InvApp.ActiveEditObject
                End If
            Else
                Sketch9 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)

            End If

            kreise5 = Sketch9.SketchCircles
            kreise5.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.d1 / 20) 'äußerer kreis
            lagerprofil5 = Sketch9.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            ' The flange has the full tip radius d1/20 and rises 1.5 * Flanschradius on the
            ' positive side of work plane 3, opposite the shaft.
            flansch = partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(lagerprofil5, 1.5 * Flanschradius, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kJoinOperation, Reflection.Missing.Value)
            ' rundansicht
            If InvApp.SoftwareVersion.Major > 11 Then
                ' Work plane 1 holds the groove circle, and the revolve axis is drawn in this same
                ' sketch, so profile and axis share one plane as a revolve needs.
                If InvApp.ActiveEditObject Is Nothing Then
                    Sketch = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    Sketch = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                Else
                    Sketch = InvApp.ActiveEditObject
                End If
            Else
                Sketch = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)

            End If

            kreise2 = Sketch.SketchCircles
            ' The centre sits Flanschradius beyond the shaft radius, so the circle spans x from
            ' d2/20 to d2/20 + 2 * Flanschradius; e.g. d2 = 80 and Flanschradius 2 give centre 6
            ' and span 4 to 8, starting exactly at the shaft surface.
            kreise2.AddByCenterRadius(TG.CreatePoint2d(profil.d2 / 20 + Flanschradius, 0), Flanschradius)

            ' Drehachse
            rundpunkte1 = Sketch.SketchPoints
            ' The two points 0.01 above and below the origin define a short line through the
            ' sketch origin that only serves as the revolve axis; as a construction line it stays
            ' out of the profile.
            rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(0, 0.01), False)
            rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(0, -0.01), False)
            geradelinie1 = Sketch.SketchLines.AddByTwoPoints(rundpunkt1(1), rundpunkt1(0))
            geradelinie1.Construction = True ' Drehachse

            rotationsprofil1 = Sketch.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            ' A full 2π revolve in cut mode removes the ring swept by the circle from the body
            ' built so far.
            partCompDef.Features.RevolveFeatures.AddByAngle(rotationsprofil1, geradelinie1, 2 * Pi(), PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)

            ' For the shaft the tooth sketch goes on a hidden work plane offset 1.5 *
            ' Flanschradius from plane 3, the top of the flange; the hub branch sketches directly
            ' on plane 3.
            If InvApp.SoftwareVersion.Major > 11 Then
                If InvApp.ActiveEditObject Is Nothing Then
                    If nabenindex = 0 Then
                        Arbeitsebene = partDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(partDoc.ComponentDefinition.WorkPlanes.Item(3), 1.5 * Flanschradius, False)
                        sketch13 = partCompDef.Sketches.Add(Arbeitsebene, False)
                        Arbeitsebene.Visible = False
                    Else
                        sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'bohrungs sketch
                    End If
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    If nabenindex = 0 Then
                        Arbeitsebene = partDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(partDoc.ComponentDefinition.WorkPlanes.Item(3), 1.5 * Flanschradius, False)
                        sketch13 = partCompDef.Sketches.Add(Arbeitsebene, False)
                        Arbeitsebene.Visible = False
                    Else
                        sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'bohrungs sketch
                    End If
                Else
                    sketch13 = InvApp.ActiveEditObject
                End If
            Else
                If nabenindex = 0 Then
                    Arbeitsebene = partDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(partDoc.ComponentDefinition.WorkPlanes.Item(3), 1.5 * Flanschradius, False)
                    sketch13 = partCompDef.Sketches.Add(Arbeitsebene, False)
                    Arbeitsebene.Visible = False
                Else
                    sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'bohrungs sketch
                End If

            End If

            lagerkreis1 = Nothing
            kreise3 = sketch13.SketchCircles
            ' This circle of radius d1/20 is only a guide: the constraints below pull the ends of
            ' the tooth side lines onto it, and it is deleted before the profile is formed.
            lagerkreis1 = kreise3.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.d1 / 20)
        Else
            ' The hub has no prompt, flange or groove, so Flanschradius keeps its default 0; its
            ' base circle of radius D1_Nabe/20 is extruded the same ltr/10 below plane 3.
            kreise1.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.D1_Nabe / 20) 'äußerer kreis
            rundprofil1 = Sketch1.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            Extrudier = partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(rundprofil1, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation, Reflection.Missing.Value)
            ' rundansicht

            If InvApp.SoftwareVersion.Major > 11 Then
                If InvApp.ActiveEditObject Is Nothing Then
                    sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'bohrungs sketch
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False) 'bohrungs sketch
                Else
                    sketch13 = InvApp.ActiveEditObject
                End If
            Else
                sketch13 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)

            End If

            lagerkreis1 = Nothing
            kreise3 = sketch13.SketchCircles
            lagerkreis1 = kreise3.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.d1 / 20)
        End If
        rundpunkte1 = sketch13.SketchPoints
        ' The tooth base line runs from x = -b/20 to b/20 through the origin, e.g. b = 20 gives -1
        ' to 1; two short vertical lines start at its ends.
        rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(-profil.b / 20, 0), False)
        rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(profil.b / 20, 0), False)
        geradelinie5 = sketch13.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1)) 'durchleuchtlinie
        ' The side lines get new points at the same places as the base line ends; they are joined
        ' to those ends only by the Merge calls below.
        rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(-profil.b / 20, 0), False)
        rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(-profil.b / 20, 0.01), False)
        geradelinie1 = sketch13.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1))
        rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(profil.b / 20, 0), False)
        rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(profil.b / 20, 0.01), False)
        geradelinie2 = sketch13.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1))
        ' Grounding the circle's centre, the circle itself and the side line starts fixes
        ' everything but the side line ends, which the perpendicular and coincident constraints
        ' slide along x = ±b/20 onto the circle. With d1 = 100 and b = 20 the radius is 5 and each
        ' end lands at a distance of √(25 − 1) ≈ 4.899 from the base line.
        sketch13.GeometricConstraints.AddGround(lagerkreis1.CenterSketchPoint)
        sketch13.GeometricConstraints.AddGround(geradelinie1.StartSketchPoint)
        sketch13.GeometricConstraints.AddGround(geradelinie2.StartSketchPoint)
        sketch13.GeometricConstraints.AddGround(lagerkreis1)
        sketch13.GeometricConstraints.AddHorizontal(geradelinie5, True)
        sketch13.GeometricConstraints.AddPerpendicular(geradelinie5, geradelinie1, True, True)
        sketch13.GeometricConstraints.AddCoincident(geradelinie1.EndSketchPoint, lagerkreis1)
        sketch13.GeometricConstraints.AddPerpendicular(geradelinie5, geradelinie2, True, True)
        sketch13.GeometricConstraints.AddCoincident(geradelinie2.EndSketchPoint, lagerkreis1)
        ' Merging the side line starts into the base line ends makes the lines share corner
        ' points, so the outline can close into one profile.
        geradelinie1.StartSketchPoint.Merge(geradelinie5.StartSketchPoint)
        geradelinie2.StartSketchPoint.Merge(geradelinie5.EndSketchPoint)
        ' Item(1) is the first circle of sketch13, which in a newly added sketch is the guide
        ' circle; the arc drawn next takes its place as the top edge of the tooth.
        sketch13.SketchCircles.Item(1).Delete()

        ' The arc runs counterclockwise about the origin from the right side line's end to the
        ' left one's, closing base line, sides and arc into one outline whose arc has radius
        ' d1/20.
        rundbogen1 = sketch13.SketchArcs.AddByCenterStartEndPoint(TG.CreatePoint2d(0, 0), geradelinie2.EndSketchPoint, geradelinie1.EndSketchPoint, True)

        If nabenindex = 0 Then
            lagerprofil1 = sketch13.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            ' The tooth starts on the offset plane and reaches down by ltr/10 plus the flange
            ' height, so it ends at the level -ltr/10 of the shaft's far end and passes through
            ' the flange; join adds it to the body.
            loch1 = partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(lagerprofil1, profil.ltr / 10 + Flanschradius * 1.5, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation, Reflection.Missing.Value)
            ObjectCollection.Add(loch1)
            achse = partCompDef.WorkAxes.Item(3) 'positiv Z
            ' profil.z copies of the tooth are spread evenly over the full turn about the Z work
            ' axis, e.g. z = 20 gives one every 18 degrees. loch1 remains the single source
            ' feature later passed to savedatatoCAD.
            partCompDef.Features.CircularPatternFeatures.Add(ObjectCollection, achse, True, profil.z, 2 * Pi(), True, PatternComputeTypeEnum.kIdenticalCompute)
            '  durchleuchtung-------------------------------------------------------------------------------------
            Dim aussenradius As Double
            Dim innenradius As Double
            Dim laenge As Double

            ' The cut triangle spans from the shaft radius d2/20 out to d1/20 + d1/100, just
            ' beyond the tooth tip, and its height is tan(30°) times that width. With d1 = 100, d2
            ' = 80, ltr = 50: outer 6, inner 4, laenge 2, hoehe ≈ 1.155, zgross ≈ -3.845.
            aussenradius = profil.d1 / 20 + profil.d1 / 100

            innenradius = profil.d2 / 20
            laenge = aussenradius - innenradius
            Dim hoehe As Double
            hoehe = laenge * System.Math.Tan(Pi() / 6)
            Dim zgross As Double
            ' zgross is measured up from the level -ltr/10, so the slanted side of the triangle
            ' makes 30 degrees with its base line.
            zgross = -profil.ltr / 10 + hoehe
            Dim schnittradius As Double
            schnittradius = profil.d1 / 20 + profil.d1 / 100

            If InvApp.SoftwareVersion.Major > 11 Then
                If InvApp.ActiveEditObject Is Nothing Then
                    sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                Else
                    sketch8 = InvApp.ActiveEditObject
                End If
            Else
                sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(1), False)

            End If

            rundpunkte1 = sketch8.SketchPoints
            ' Corners are given as (radius, level) pairs: the base line at the shaft end level
            ' -ltr/10 from d2/20 to schnittradius, then the outer side up to zgross, then the
            ' slant back to the start.
            rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(profil.d2 / 20, -profil.ltr / 10), False)
            rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(schnittradius, -profil.ltr / 10), False)
            geradelinie6 = sketch8.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1))

            rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(schnittradius, -profil.ltr / 10), False)
            rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(schnittradius, zgross), False)
            geradelinie7 = sketch8.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1))

            rundpunkt1(0) = rundpunkte1.Add(TG.CreatePoint2d(schnittradius, zgross), False)
            rundpunkt1(1) = rundpunkte1.Add(TG.CreatePoint2d(profil.d2 / 20, -profil.ltr / 10), False)
            geradelinie8 = sketch8.SketchLines.AddByTwoPoints(rundpunkt1(0), rundpunkt1(1))

            ' Each line got its own new points, so these three merges join the corners into a
            ' closed triangle that AddForSolid can turn into a profile.
            geradelinie6.EndSketchPoint.Merge(geradelinie7.StartSketchPoint)
            geradelinie7.EndSketchPoint.Merge(geradelinie8.StartSketchPoint)
            geradelinie8.EndSketchPoint.Merge(geradelinie6.StartSketchPoint)

            rotationsprofil2 = sketch8.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            ' Revolving the triangle a full turn about the Z work axis in cut mode removes the
            ' ring it sweeps, across the shaft and the teeth.
            partCompDef.Features.RevolveFeatures.AddByAngle(rotationsprofil2, achse, 2 * Pi(), PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
            ' Durchleuchtung ende-----------------------------------------------------------------------------------------

        Else
            lagerprofil1 = sketch13.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            ' For the hub the same outline is cut ltr/10 deep, giving one slot of width b out to
            ' radius d1/20, which is then patterned like the shaft's teeth.
            loch1 = partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(lagerprofil1, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation, Reflection.Missing.Value)
            ObjectCollection.Add(loch1)
            achse = partCompDef.WorkAxes.Item(3) 'positiv Z
            partCompDef.Features.CircularPatternFeatures.Add(ObjectCollection, achse, True, profil.z, 2 * Pi(), True, PatternComputeTypeEnum.kIdenticalCompute)

            ' A further sketch on plane 3 holds the bore circle of radius d2/20, which is cut
            ' through the full ltr/10 of the hub.
            If InvApp.SoftwareVersion.Major > 11 Then
                If InvApp.ActiveEditObject Is Nothing Then
                    sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                ElseIf Not TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                Else
                    sketch8 = InvApp.ActiveEditObject
                End If
            Else
                sketch8 = partCompDef.Sketches.Add(partDoc.ComponentDefinition.WorkPlanes.Item(3), False)

            End If

            kreise6 = sketch8.SketchCircles
            kreise6.AddByCenterRadius(TG.CreatePoint2d(0, 0), profil.d2 / 20)

            rotationsprofil2 = sketch8.Profiles.AddForSolid(True, Reflection.Missing.Value, Reflection.Missing.Value)
            partCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(rotationsprofil2, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation, Reflection.Missing.Value)
        End If

        ' loch1 is the unpatterned tooth or slot feature; savedatatoCAD receives it together with
        ' the document and profil.XML_Data.
        Call savedatatoCAD(InvApp, partDoc, loch1, profil.XML_Data)


        'Get the camera and set its ViewOrientationType property.
        Dim oView As Object = InvApp.ActiveView
        ' oView and oCamera are typed as Object, so these calls are resolved at run time, which
        ' Option Strict Off permits.
        Dim oCamera As Object = oView.Camera
        oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation

        'Set the camera to the active view.
        oCamera.Apply()

        'Fit the view.
        InvApp.ActiveView.Fit()

        'Update the view.
        InvApp.ActiveView.Update()
' Reached on success, on a cancelled prompt and after any error. Each COM reference is released
' once and cleared, so a second pass cannot release it again.
Aufraeumen:
        ' Err.Number is nonzero only after a failed call; after a normal finish or a cancelled
        ' prompt it is 0 and no message appears.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If
        ' Each block checks for Nothing because an error or a cancel can arrive before a reference
        ' was ever assigned.
        If partDoc IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(partDoc)
            partDoc = Nothing
        End If
        If TG IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(TG)
            TG = Nothing
        End If
        If partCompDef IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(partCompDef)
            partCompDef = Nothing
        End If
        If ObjectCollection IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ObjectCollection)
            ObjectCollection = Nothing
        End If
        If Sketch1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Sketch1)
            Sketch1 = Nothing
        End If
        If kreise1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(kreise1)
            kreise1 = Nothing
        End If
        If kreise5 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(kreise5)
            kreise5 = Nothing
        End If
        If kreise2 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(kreise2)
            kreise2 = Nothing
        End If
        If kreise3 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(kreise3)
            kreise3 = Nothing
        End If
        If kreise6 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(kreise6)
            kreise6 = Nothing
        End If
        If Extrudier IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Extrudier)
            Extrudier = Nothing
        End If
        If rundprofil1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rundprofil1)
            rundprofil1 = Nothing
        End If
        If Sketch9 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Sketch9)
            Sketch9 = Nothing
        End If
        If Sketch IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Sketch)
            Sketch = Nothing
        End If
        If sketch13 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketch13)
            sketch13 = Nothing
        End If
        If lagerprofil5 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(lagerprofil5)
            lagerprofil5 = Nothing
        End If
        If rotationsprofil1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rotationsprofil1)
            rotationsprofil1 = Nothing
        End If
        If lagerprofil1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(lagerprofil1)
            lagerprofil1 = Nothing
        End If
        If rotationsprofil2 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rotationsprofil2)
            rotationsprofil2 = Nothing
        End If
        If flansch IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(flansch)
            flansch = Nothing
        End If
        If loch1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(loch1)
            loch1 = Nothing
        End If
        If rundpunkte1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rundpunkte1)
            rundpunkte1 = Nothing
        End If
        If geradelinie1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie1)
            geradelinie1 = Nothing
        End If
        If geradelinie2 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie2)
            geradelinie2 = Nothing
        End If
        If geradelinie5 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie5)
            geradelinie5 = Nothing
        End If
        If geradelinie6 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie6)
            geradelinie6 = Nothing
        End If
        If geradelinie7 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie7)
            geradelinie7 = Nothing
        End If
        If geradelinie8 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(geradelinie8)
            geradelinie8 = Nothing
        End If
        If Arbeitsebene IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Arbeitsebene)
            Arbeitsebene = Nothing
        End If
        If lagerkreis1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(lagerkreis1)
            lagerkreis1 = Nothing
        End If
        If rundbogen1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rundbogen1)
            rundbogen1 = Nothing
        End If
        If achse IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(achse) : achse = Nothing
        If sketch8 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketch8)
            sketch8 = Nothing
        End If


        ' An early jump passes over the Dim lines that set oView and oCamera, so in that case both
        ' are still Nothing and are skipped here.
        If Not oView Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oView) : oView = Nothing
        If Not oCamera Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCamera) : oCamera = Nothing


        ' The array holds only the two points written last, since each pair above overwrote the
        ' one before; the loop releases those two and then drops the array.
        If Not rundpunkt1 Is Nothing Then
            Dim i As Integer
            For i = 0 To rundpunkt1.Length - 1
                If Not rundpunkt1(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(rundpunkt1(i))
                    rundpunkt1(i) = Nothing
                End If
            Next i
            rundpunkt1 = Nothing
        End If

    End Sub
End Module
