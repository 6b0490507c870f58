Imports Inventor
Imports Microsoft.Win32
Imports System.Math

Partial Module INV

    ''' <summary>
    ''' Reads and changes the module-level profil and uses InvApp, lang and msgboxHeadline.
    ''' nabenindex = 0 builds a shaft: core, seat, revolved groove and joined teeth. Any other value
    ''' builds a hub annulus with cut tooth spaces.
    ''' </summary>
    Sub swprofil(ByRef Typ As Short, ByRef nabenindex As Short)
        Dim swDocument As PartDocument = Nothing
        Dim swPart As PartComponentDefinition = Nothing
        Dim tg As TransientGeometry = Nothing
        Dim swCollection As ObjectCollection = Nothing
        Dim oSketch1 As PlanarSketch = Nothing
        Dim oCircles As SketchCircles = Nothing
        Dim oCircleSitz As SketchCircles = Nothing
        Dim Circles As SketchCircles = Nothing
        Dim oProfil As Profile = Nothing
        Dim Sitz As Profile = Nothing
        Dim dreh As Profile = Nothing
        Dim Profil1 As Profile = Nothing
        Dim swExtrudeDef4 As ExtrudeFeature = Nothing
        Dim swExtrudeDef3 As ExtrudeFeature = Nothing
        Dim swExtrudeDef1 As ExtrudeFeature = Nothing
        Dim swExtrudeDef2 As ExtrudeFeature = Nothing
        Dim oSketch2 As PlanarSketch = Nothing
        Dim oSketch4 As PlanarSketch = Nothing
        Dim oSketch3 As PlanarSketch = Nothing
        Dim Punkte As SketchPoints = Nothing
        Dim Punkte3 As SketchPoints = Nothing
        Dim objPoint(1) As SketchPoint
        Dim beta, alpha, sw, beta1, d, r1, M1, sehne, theta, A As Double
        Dim u1, v1, u3, v3, u4, v4, u5, v5, iwinkel As Double
        Dim Mittelpunkt As SketchPoint = Nothing
        Dim sPoint1(1) As SketchPoint
        Dim linehole As SketchLine = Nothing
        Dim line1 As SketchLine = Nothing
        Dim line2 As SketchLine = Nothing
        Dim line3 As SketchLine = Nothing
        Dim line4 As SketchLine = Nothing
        Dim line5 As SketchLine = Nothing
        Dim line6 As SketchLine = Nothing
        Dim line7 As SketchLine = Nothing
        Dim zentrumlinie As SketchLine = Nothing
        Dim WPln As WorkPlane = Nothing
        Dim arc1 As SketchArc = Nothing
        Dim arc2 As SketchArc = Nothing
        Dim arc3 As SketchArc = Nothing
        Dim arc4 As SketchArc = Nothing
        Dim wAxis As WorkAxis = Nothing
        Dim objView As Object = Nothing
        Dim objCam As Object = Nothing
        Dim ze(1), ze1(1), ze2(1) As Double
        ' From here on, any runtime error, including a failing Inventor call, jumps to Fehler
        ' instead of reaching the caller.
        On Error GoTo Fehler


        'inner diameter correction 
        If profil.d2 > 6 AndAlso profil.d2 <= 10 Then
            ' Each band adds a fixed amount to the inner diameter; values of 6 or less, or above
            ' 65, are left unchanged. Example: d2 = 20 falls in (18, 30] and becomes 20.365.
            ' profil is changed in place, so a second run on the same record adds the band again.
            profil.d2 += 0.325
        ElseIf profil.d2 > 10 AndAlso profil.d2 <= 18 Then
            profil.d2 += 0.345
        ElseIf profil.d2 > 18 AndAlso profil.d2 <= 30 Then
            profil.d2 += 0.365
        ElseIf profil.d2 > 30 AndAlso profil.d2 <= 40 Then
            profil.d2 += 0.39
        ElseIf profil.d2 > 40 AndAlso profil.d2 <= 50 Then
            profil.d2 += 0.4
        ElseIf profil.d2 > 50 AndAlso profil.d2 <= 65 Then
            profil.d2 += 0.435
        End If
        'outer diameter
        If profil.d1 > 6 AndAlso profil.d1 <= 10 Then
            ' The outer diameter shrinks by the same band amounts. Example: d1 = 25 becomes
            ' 24.635. The later beta choice compares this corrected value against 60.
            profil.d1 -= 0.325
        ElseIf profil.d1 > 10 AndAlso profil.d1 <= 18 Then
            profil.d1 -= 0.345
        ElseIf profil.d1 > 18 AndAlso profil.d1 <= 30 Then
            profil.d1 -= 0.365
        ElseIf profil.d1 > 30 AndAlso profil.d1 <= 40 Then
            profil.d1 -= 0.39
        ElseIf profil.d1 > 40 AndAlso profil.d1 <= 50 Then
            profil.d1 -= 0.4
        ElseIf profil.d1 > 50 AndAlso profil.d1 <= 65 Then
            profil.d1 -= 0.435
        End If


        ' radius5, radius1 and radius2 are in mm. Every coordinate passed to Inventor is divided by
        ' 10 because the Inventor API works in centimetres, so d1 / 20 is the outer radius in cm.
        Dim radius5 As Double = (profil.d5 / 2)
        Dim radius2 As Double = (profil.d2 / 2)
        Dim radius1 As Double = (profil.d1 / 2)
        ' b1 is a quarter of the pitch 360 / z in degrees, and 360 − b2 gives b1 back. For z = 6,
        ' b1 = 15 and b2 = 345. The later terms 2·(360 − b2) and 4·(360 − b2) are therefore 180 /
        ' z and 360 / z degrees: 30 and 60 for z = 6.
        Dim b2 As Double = 360 - (90 / profil.z)
        Dim b1 As Double = (90 / profil.z)

        ' (u2, v2), already in cm, is the point on the d5 circle at angle b1 from the +Y axis. x
        ' uses Sin and y uses Cos because angles here are measured from +Y. Example: d5 = 22 and z
        ' = 6 give u2 ≈ 0.2847 and v2 ≈ 1.0625.
        Dim u2 As Double = radius5 * Sin(b1 * Pi() / 180) / 10
        Dim v2 As Double = radius5 * Cos(b1 * Pi() / 180) / 10
        ' The flank angle beta is 60 degrees for corrected outer diameters under 60 mm and 55
        ' otherwise. Every flank direction below depends on it.
        If profil.d1 < 60 Then
            beta = 60
        Else
            beta = 55
        End If
        ' The law of sines gives alpha, the angle at the flank's outer end on the d1 circle.
        ' Math.Asin returns NaN when iwinkel leaves [−1, 1], and that NaN would flow into every
        ' coordinate computed below.
        iwinkel = radius5 / radius1 * Sin((180 - (beta / 2) + b1) * Pi() / 180)
        alpha = Asin(iwinkel) * 180 / Pi()
        ' d is the remaining angle at the centre. The law of cosines then turns it into A, the
        ' distance in mm from (u2, v2) to the flank's outer end.
        d = beta / 2 - alpha - b1
        A = Sqrt(radius5 ^ 2 + radius1 ^ 2 - 2 * radius5 * radius1 * Cos(d * Pi() / 180))
        ' Pi() / (360 / beta) is beta / 2 in radians (π/6 for beta = 60). So (u1, v1) lies A/10 cm
        ' from (u2, v2) along a line tilted beta / 2 from the Y axis; it is the flank's outer end.
        u1 = u2 + A * Sin(Pi() / (360 / beta)) / 10
        v1 = v2 + A * Cos(Pi() / (360 / beta)) / 10
        ' The same triangle solution is repeated against the d2 circle. beta1 takes the obtuse
        ' branch, 180 minus the Asin result, and A becomes the distance from (u2, v2) inward to
        ' the flank's inner end.
        alpha = beta / 2 - b1
        iwinkel = radius5 / radius2 * Sin(alpha * Pi() / 180)
        beta1 = 180 - Asin(iwinkel) * 180 / Pi()
        d = 180 - beta1 - alpha

        A = Sqrt(radius5 ^ 2 + radius2 ^ 2 - 2 * radius5 * radius2 * Cos(d * Pi() / 180))
        ' Stepping the opposite way along the same tilted line makes (u1, v1), (u2, v2) and (u3,
        ' v3) collinear: one straight flank.
        u3 = u2 - A * Sin(Pi() / (360 / beta)) / 10
        v3 = v2 - A * Cos(Pi() / (360 / beta)) / 10
        ' Moving from (u3, v3) along the flank normal to x = 0 gives u5 = v3 + u3·tan(beta/2). A
        ' circle centred at (0, u5) through (u3, v3) therefore touches the flank there. v5
        ' subtracts that radius, giving the circle's lowest point on the Y axis, which serves as
        ' the root and core radius.
        u5 = v3 + u3 * Tan((Pi() / (360 / beta)))
        v5 = u5 - Sqrt(u3 ^ 2 + (u5 - v3) ^ 2)
        u4 = profil.d1 / 20 * Sin(2 * b2 * Pi() / 180)
        v4 = profil.d1 / 20 * Cos(2 * b2 * Pi() / 180)


        ' sw grows with u3. It sets the seat length 1.2·sw, the cutting circle radius, and the
        ' offset of the shaft's profile plane.
        sw = 30 * u3

        ' Without a connected Inventor instance, a localized message is shown and the method
        ' returns before creating anything.
        If InvApp IsNot Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.getText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        'load standard tmp file of drawing if empty start drawing
        If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then

            ' The active part is reused only when its component definition exists and has no
            ' features. A part with features, a missing definition, or any other active document
            ' type leads to a new part from the default template.
            swDocument = InvApp.ActiveDocument
            swPart = swDocument.ComponentDefinition

            If swPart IsNot Nothing Then
                If swPart.Features.Count = 0 Then

                Else
                    swDocument = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
                End If
            Else
                swDocument = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
            End If
        Else
            swDocument = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
        End If
        ' tg and swPart are read after the branch, so they belong to whichever document was
        ' chosen. swCollection will hold the one feature that gets patterned.
        tg = InvApp.TransientGeometry
        swPart = swDocument.ComponentDefinition

        swCollection = InvApp.TransientObjects.CreateObjectCollection
        ' On versions above 11, an active sketch edit is closed first. The core still goes on
        ' work plane 3, since the teeth are patterned about the Z axis.
        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                oSketch1 = CType(InvApp.ActiveEditObject, PlanarSketch)
                oSketch1.ExitEdit()
                oSketch1 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
            Else
                oSketch1 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
            End If
        Else
            oSketch1 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
        End If

        oCircles = oSketch1.SketchCircles
        ' Shaft core: a disc of radius v5 + 0.0001 cm, slightly over the root radius, extruded
        ' ltr/10 cm in the negative direction from the XY plane.
        If nabenindex = 0 Then
            oCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), v5 + 0.0001)

            oProfil = oSketch1.Profiles.AddForSolid(True)
            swExtrudeDef4 = swPart.Features.ExtrudeFeatures.AddByDistanceExtent(oProfil, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)

            ' On newer versions, a sketch already in edit mode is reused instead of adding a new
            ' one. The same guard recurs for each sketch below.
            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    oSketch2 = CType(InvApp.ActiveEditObject, PlanarSketch)
                Else
                    oSketch2 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
                End If
            Else
                oSketch2 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
            End If

            oCircleSitz = oSketch2.SketchCircles
            ' The seat is a full corrected-d1 circle extruded 1.2·sw in the positive direction, on
            ' the opposite side of XY from the core.
            oCircleSitz.AddByCenterRadius(tg.CreatePoint2d(0, 0), profil.d1 / 20)

            Sitz = oSketch2.Profiles.AddForSolid(True)
            swExtrudeDef3 = swPart.Features.ExtrudeFeatures.AddByDistanceExtent(Sitz, 1.2 * sw, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kJoinOperation)

            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    oSketch4 = CType(InvApp.ActiveEditObject, PlanarSketch)
                Else
                    oSketch4 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(1))
                End If
            Else
                oSketch4 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(1))
            End If
            Circles = oSketch4.SketchCircles

            ' On the YZ plane, a circle of radius sw is centred at (v5 + sw, 0), so its nearest
            ' point to the sketch origin lies at distance v5, the core radius.
            Circles.AddByCenterRadius(tg.CreatePoint2d(v5 + sw, 0), sw)
            '_____________________________________________________________

            Punkte = oSketch4.SketchPoints()
            ' Two points 0.01 cm above and below the origin define a short line. Marked as
            ' construction, it stays out of the profile and serves as the revolve axis.
            objPoint(0) = Punkte.Add(tg.CreatePoint2d(0, 0.01), False)
            objPoint(1) = Punkte.Add(tg.CreatePoint2d(0, -0.01), False)

            linehole = oSketch4.SketchLines.AddByTwoPoints(objPoint(1), objPoint(0))
            linehole.Construction = True
            dreh = oSketch4.Profiles.AddForSolid(True)
            ' Revolving the circle a full 2π as a cut removes a ring-shaped groove whose bottom
            ' sits at distance v5 from that axis.
            swPart.Features.RevolveFeatures.AddByAngle(dreh, linehole, 2 * Pi(), PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
        Else
            ' Hub body: two concentric circles with radii d2/2 and D1_Nabe/2. AddForSolid takes
            ' the annular region between them, which is extruded to the same ltr depth as the
            ' shaft core.
            oCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), radius2 / 10)
            oCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), profil.D1_Nabe / 20)
            oProfil = oSketch1.Profiles.AddForSolid(True)
            swExtrudeDef4 = swPart.Features.ExtrudeFeatures.AddByDistanceExtent(oProfil, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)

        End If

        ' For the shaft, the profile sketch goes on a hidden work plane offset 1.2·sw from XY, at
        ' the seat's length. For the hub it goes directly on XY.
        If InvApp.SoftwareVersion.Major > 11 Then
            If Not TypeOf InvApp.ActiveEditObject Is Sketch Then
                If nabenindex = 0 Then
                    WPln = swDocument.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(swDocument.ComponentDefinition.WorkPlanes(3), 1.2 * sw, False)
                    oSketch3 = swPart.Sketches.Add(WPln)
                    WPln.Visible = False
                Else
                    oSketch3 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
                End If
            Else
                oSketch3 = CType(InvApp.ActiveEditObject, PlanarSketch)
            End If
        Else
            If nabenindex = 0 Then
                WPln = swDocument.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(swDocument.ComponentDefinition.WorkPlanes(3), 1.2 * sw, False)
                oSketch3 = swPart.Sketches.Add(WPln)
                WPln.Visible = False
            Else
                oSketch3 = swPart.Sketches.Add(swDocument.ComponentDefinition.WorkPlanes(3))
            End If
        End If


        Punkte3 = oSketch3.SketchPoints()


        ' line1 is the flank from (u1, v1) to (u3, v3). Argument order makes (u1, v1) its start,
        ' which the Merge calls below depend on.
        sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(u3, v3), False)
        sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(u1, v1), False)
        line1 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(1), sPoint1(0))
        ' A grounded point at the origin anchors the sketch. The construction line from it to the
        ' d1 circle, at 180 / z degrees from +Y, is the tooth's centre line and the mirror axis
        ' for every symmetric pair below.
        sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(0, 0), False)
        oSketch3.GeometricConstraints.AddGround(CType(sPoint1(0), SketchEntity))
        sPoint1(1) = Punkte3.Add(tg.CreatePoint2d((profil.d1 / 20 * Sin(2 * (360 - b2) * Pi() / 180)), profil.d1 / 20 * Cos(2 * (360 - b2) * Pi() / 180)), False)
        zentrumlinie = oSketch3.SketchLines.AddByTwoPoints(sPoint1(1), sPoint1(0))
        zentrumlinie.Construction = True

        ' r1 is the horizontal offset of that centre-line end and M1 its drop below (0, R), where
        ' R is d1/20.
        r1 = (profil.d1 / 20 * Sin(2 * (360 - b2) * Pi() / 180))
        M1 = (profil.d1 / 20) - profil.d1 / 20 * Cos(2 * (360 - b2) * Pi() / 180)
        ' sehne is the chord from (0, R) to that point, which is 2R·sin(90 / z degrees). Asin
        ' needs sehne / R ≤ 1, which holds only for z ≥ 3; for z = 6, theta = 90 − 31.17 = 58.83
        ' degrees.
        sehne = Sqrt(r1 * r1 + M1 * M1)
        theta = Asin(sehne / ((profil.d1 / 20)))
        theta = Math.PI / 2 - theta


        ' spiegelPunkt returns a two-element array used as x and y. ze is overwritten by each
        ' call, so every result must be used before the next call.
        ze = spiegelPunkt(u3, v3, theta)
        sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)
        ze = spiegelPunkt(u1, v1, theta)
        sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)
        line2 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))

        Mittelpunkt = Punkte3.Add(tg.CreatePoint2d(0, 0), False)
        ' The symmetry and equal-length constraints keep line2 the mirror of line1 about the
        ' centre line whenever the solver moves either one.
        oSketch3.GeometricConstraints.AddSymmetry(CType(line1, SketchEntity), CType(line2, SketchEntity), zentrumlinie)
        oSketch3.GeometricConstraints.AddEqualLength(line1, line2)

        If nabenindex = 0 Then
            ' arc1 runs on the d1 circle from the centre-line point to the flank's outer end.
            ' Together with its mirror arc2, it forms the tooth tip.
            arc1 = oSketch3.SketchArcs.AddByCenterStartEndPoint(tg.CreatePoint2d(0, 0), tg.CreatePoint2d((profil.d1 / 20 * Sin(2 * (360 - b2) * Pi() / 180)), profil.d1 / 20 * Cos(2 * (360 - b2) * Pi() / 180)), tg.CreatePoint2d(u1, v1), True)

            ze1 = spiegelPunkt((profil.d1 / 20 * Sin(2 * (360 - b2) * Pi() / 180)), (profil.d1 / 20 * Cos(2 * (360 - b2) * Pi() / 180)), theta)
            ' arc2 starts at ze, which still holds the mirror of (u1, v1) from the earlier call.
            ' The tip-circle point's result goes into ze1 so that ze is not overwritten.
            arc2 = oSketch3.SketchArcs.AddByCenterStartEndPoint(tg.CreatePoint2d(0, 0), tg.CreatePoint2d(ze(0), ze(1)), tg.CreatePoint2d(ze1(0), ze1(1)), True)

            oSketch3.GeometricConstraints.AddSymmetry(CType(arc1, SketchEntity), CType(arc2, SketchEntity), zentrumlinie)

            ' arc3 is the root arc, centred at (0, u5), from (0, v5) to (u3, v3). arc4 mirrors it,
            ' with its centre, start and end each passed through spiegelPunkt separately.
            arc3 = oSketch3.SketchArcs.AddByCenterStartEndPoint(tg.CreatePoint2d(0, u5), tg.CreatePoint2d(0, v5), tg.CreatePoint2d(u3, v3), True)

            ze = spiegelPunkt(0, u5, theta)
            ze1 = spiegelPunkt(0, v5, theta)
            ze2 = spiegelPunkt(u3, v3, theta)


            arc4 = oSketch3.SketchArcs.AddByCenterStartEndPoint(tg.CreatePoint2d(ze(0), ze(1)), tg.CreatePoint2d(ze2(0), ze2(1)), tg.CreatePoint2d(ze1(0), ze1(1)), True)
            oSketch3.GeometricConstraints.AddSymmetry(CType(arc3, SketchEntity), CType(arc4, SketchEntity), zentrumlinie)

            ' line3, line5 and line7 close the region below the root. They go down 0.05 cm from
            ' (0, v5), across at that depth to angle 360 / z (60 degrees for z = 6), then back up
            ' to radius v5. The region thus spans one full pitch and reaches into the core.
            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(0, v5), False)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(0, v5 - 0.05), False)
            line3 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))

            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(0, v5 - 0.05), False)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d((v5 - 0.05) * Sin(4 * (360 - b2) * Pi() / 180), (v5 - 0.05) * Cos(4 * (360 - b2) * Pi() / 180)), False)
            line5 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))

            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d((v5 - 0.05) * Sin(4 * (360 - b2) * Pi() / 180), (v5 - 0.05) * Cos(4 * (360 - b2) * Pi() / 180)), False)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(v5 * Sin(4 * (360 - b2) * Pi() / 180), v5 * Cos(4 * (360 - b2) * Pi() / 180)), False)
            line7 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))

            ' Each segment was built from its own points, so these nine merges join coincident
            ' endpoints into the closed chain arc1, line1, arc3, line3, line5, line7, arc4, line2,
            ' arc2. AddForSolid needs that closed loop.
            arc1.EndSketchPoint.Merge(line1.StartSketchPoint)
            line1.EndSketchPoint.Merge(arc3.EndSketchPoint)
            arc3.StartSketchPoint.Merge(line3.StartSketchPoint)
            line3.EndSketchPoint.Merge(line5.StartSketchPoint)
            line5.EndSketchPoint.Merge(line7.StartSketchPoint)
            line7.EndSketchPoint.Merge(arc4.EndSketchPoint)
            arc4.StartSketchPoint.Merge(line2.StartSketchPoint)
            line2.EndSketchPoint.Merge(arc2.StartSketchPoint)
            arc2.EndSketchPoint.Merge(arc1.StartSketchPoint)

            Profil1 = oSketch3.Profiles.AddForSolid(True)

            ' The tooth is joined over ltr/10 + 1.2·sw cm back from the offset plane, so it spans
            ' both the seat and the core.
            swExtrudeDef2 = swPart.Features.ExtrudeFeatures.AddByDistanceExtent(Profil1, profil.ltr / 10 + 1.2 * sw, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)
            swCollection.Add(swExtrudeDef2)
        Else

            ' beta1 is reused as the angle of (u3, v3) from +Y in degrees. line3 runs inward from
            ' the flank's inner end. line5 then goes to a point whose x equals y·tan(180 / z),
            ' which puts it on the centre line.
            beta1 = Atan((u3 / v3)) * 180 / Pi()
            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(u3, v3), False)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(u3 - (u3 * Sin(beta1 * Pi() / 180)), v3 - 0.1 * v3 * Cos(beta1 * Pi() / 180)), False)
            line3 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))
            ' line4 and line6 mirror line3 and line5. line5 ends on the mirror axis, so line6 ends
            ' at the same place, which the merge of their end points relies on.
            ze = spiegelPunkt(u3, v3, theta)
            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)
            ze = spiegelPunkt(u3 - (u3 * Sin(beta1 * Pi() / 180)), v3 - 0.1 * v3 * Cos(beta1 * Pi() / 180), theta)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)

            line4 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))
            oSketch3.GeometricConstraints.AddSymmetry(CType(line3, SketchEntity), CType(line4, SketchEntity), zentrumlinie)
            oSketch3.GeometricConstraints.AddEqualLength(line3, line4)

            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(u3 - (u3 * Sin(beta1 * Pi() / 180)), v3 - 0.1 * v3 * Cos(beta1 * Pi() / 180)), False)
            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(((v3 - 0.2 * v3 * Cos(beta1 * Pi() / 180)) * Tan(2 * (360 - b2) * Pi() / 180)), v3 - 0.2 * v3 * Cos(beta1 * Pi() / 180)), False)
            line5 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))
            ze = spiegelPunkt(u3 - (u3 * Sin(beta1 * Pi() / 180)), v3 - 0.1 * v3 * Cos(beta1 * Pi() / 180), theta)
            sPoint1(0) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)
            ze = spiegelPunkt(((v3 - 0.2 * v3 * Cos(beta1 * Pi() / 180)) * Tan(2 * (360 - b2) * Pi() / 180)), v3 - 0.2 * v3 * Cos(beta1 * Pi() / 180), theta)

            sPoint1(1) = Punkte3.Add(tg.CreatePoint2d(ze(0), ze(1)), False)
            line6 = oSketch3.SketchLines.AddByTwoPoints(sPoint1(0), sPoint1(1))


            oSketch3.GeometricConstraints.AddSymmetry(CType(line5, SketchEntity), CType(line6, SketchEntity), zentrumlinie)
            oSketch3.GeometricConstraints.AddEqualLength(line5, line6)
            ' The six lines and line1's start are grounded before the closing arc is added. The
            ' later tangent constraint can then move only arc1, not the placed flanks.
            oSketch3.GeometricConstraints.AddGround(line1)
            oSketch3.GeometricConstraints.AddGround(line3)
            oSketch3.GeometricConstraints.AddGround(line5)
            oSketch3.GeometricConstraints.AddGround(line2)
            oSketch3.GeometricConstraints.AddGround(line4)
            oSketch3.GeometricConstraints.AddGround(line6)
            oSketch3.GeometricConstraints.AddGround(line1.StartSketchPoint)
            ' The arc centre is the midpoint between line1's start and line2's end: half of each
            ' signed difference is added to line1's start. arc1 spans counterclockwise from
            ' line2's end to line1's start.
            Dim X As Double = (line2.EndSketchPoint.Geometry.X - line1.StartSketchPoint.Geometry.X)
            Dim Y As Double = (line1.StartSketchPoint.Geometry.Y - line2.EndSketchPoint.Geometry.Y)
            arc1 = oSketch3.SketchArcs.AddByCenterStartEndPoint(tg.CreatePoint2d((line1.StartSketchPoint.Geometry.X + X / 2), (line1.StartSketchPoint.Geometry.Y - Y / 2)), line2.EndSketchPoint, line1.StartSketchPoint, True)
            ' These merges, together with arc1's shared endpoints, close the loop arc1, line1,
            ' line3, line5, line6, line4, line2.
            line1.EndSketchPoint.Merge(line3.StartSketchPoint)
            line3.EndSketchPoint.Merge(line5.StartSketchPoint)
            line5.EndSketchPoint.Merge(line6.EndSketchPoint)
            line6.StartSketchPoint.Merge(line4.EndSketchPoint)
            line4.StartSketchPoint.Merge(line2.StartSketchPoint)
            oSketch3.GeometricConstraints.AddTangent(line1, arc1)


            Profil1 = oSketch3.Profiles.AddForSolid(True)

            ' This profile is cut rather than joined, to depth ltr/10 from XY through the hub
            ' annulus, forming one tooth space.
            swExtrudeDef2 = swPart.Features.ExtrudeFeatures.AddByDistanceExtent(Profil1, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation)
            swCollection.Add(swExtrudeDef2)

        End If


        ' WorkAxes.Item(3) is the Z axis, normal to the XY plane of the profile sketches. The
        ' pattern repeats only the tooth or tooth-space feature profil.z times over a full 2π. The
        ' core, seat, groove and hub body stay single.
        wAxis = swPart.WorkAxes.Item(3)

        swPart.Features.CircularPatternFeatures.Add(swCollection, wAxis, True, profil.z, 2 * Pi(), True, PatternComputeTypeEnum.kIdenticalCompute)

        ' Called only after all geometry and the pattern exist. It gets the document, the
        ' patterned source feature and profil.XML_Data.
        savedatatoCAD(InvApp, swDocument, swExtrudeDef2, profil.XML_Data)

        ' The camera is set to the isometric top-left orientation and applied before Fit, so the
        ' fit uses the new view direction.
        objView = InvApp.ActiveView
        objCam = objView.Camera
        objCam.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
        objCam.Apply()
        InvApp.ActiveView.Fit()
        InvApp.ActiveView.Update()

        ' Each held COM wrapper is released and cleared. The null checks matter because a branch
        ' leaves variables unset; for example, oCircleSitz, Circles and WPln stay Nothing for a
        ' hub.
        If swDocument IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swDocument)
            swDocument = Nothing
        End If
        If swPart IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swPart)
            swPart = Nothing
        End If

        If tg IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If

        If swCollection IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swCollection)
            swCollection = Nothing
        End If

        If oSketch1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1)
            oSketch1 = Nothing
        End If
        If oCircles IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oCircles)
            oCircles = Nothing
        End If
        If oCircleSitz IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oCircleSitz)
            oCircleSitz = Nothing
        End If
        If Circles IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Circles)
            Circles = Nothing
        End If

        If oProfil IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oProfil)
            oProfil = Nothing
        End If

        If Sitz IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Sitz)
            Sitz = Nothing
        End If

        If dreh IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(dreh)
            dreh = Nothing
        End If

        If Profil1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Profil1)
            Profil1 = Nothing
        End If

        If swExtrudeDef4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef4)
            swExtrudeDef4 = Nothing
        End If

        If swExtrudeDef3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef3)
            swExtrudeDef3 = Nothing
        End If

        If swExtrudeDef1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef1)
            swExtrudeDef1 = Nothing
        End If

        If swExtrudeDef2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef2)
            swExtrudeDef2 = Nothing
        End If

        If oSketch2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch2)
            oSketch2 = Nothing
        End If
        If oSketch4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch4)
            oSketch4 = Nothing
        End If
        If oSketch3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch3)
            oSketch3 = Nothing
        End If

        If Punkte IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Punkte)
            Punkte = Nothing
        End If

        If Punkte3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Punkte3)
            Punkte3 = Nothing
        End If

        If Mittelpunkt IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Mittelpunkt)
            Mittelpunkt = Nothing
        End If

        If linehole IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(linehole)
            linehole = Nothing
        End If
        If line1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line1)
            line1 = Nothing
        End If
        If line3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line3)
            line3 = Nothing
        End If
        If line5 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line5)
            line5 = Nothing
        End If
        If line7 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line7)
            line7 = Nothing
        End If
        If zentrumlinie IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(zentrumlinie)
            zentrumlinie = Nothing
        End If
        If line2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line2)
            line2 = Nothing
        End If
        If line4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line4)
            line4 = Nothing
        End If
        If line6 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line6)
            line6 = Nothing
        End If
        If WPln IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(WPln)
            WPln = Nothing
        End If
        If arc1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc1)
            arc1 = Nothing
        End If
        If arc3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc3)
            arc3 = Nothing
        End If
        If arc2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc2)
            arc2 = Nothing
        End If
        If arc4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc4)
            arc4 = Nothing
        End If
        If wAxis IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(wAxis)
            wAxis = Nothing
        End If
        If objView IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(objView)
            objView = Nothing
        End If
        If objCam IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(objCam)
            objCam = Nothing
        End If


        ' Array slots are released one at a time, and slots still Nothing are skipped; for a hub,
        ' both objPoint slots are Nothing.
        If objPoint IsNot Nothing Then
            For ijk As Integer = 0 To objPoint.Length - 1
                If objPoint(ijk) IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objPoint(ijk))
                    objPoint(ijk) = Nothing
                End If
            Next
            objPoint = Nothing
        End If
        If sPoint1 IsNot Nothing Then
            For ijk As Integer = 0 To sPoint1.Length - 1
                If sPoint1(ijk) IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(sPoint1(ijk))
                    sPoint1(ijk) = Nothing
                End If
            Next
            sPoint1 = Nothing
        End If
        ' Exit Sub keeps the normal path from falling into the handler below.
        Exit Sub
Fehler:
        ' Any runtime error after On Error GoTo arrives here. Its description is shown, Err is
        ' cleared, and the releases follow. Features created before the error remain in the part.
        If Err.Number <> 0 Then ' If error occurs, display message.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear() ' Clear error.
        End If


        ' The jump to Fehler skips the normal-path releases, so the same sequence runs here.
        ' Variables not yet assigned are still Nothing and are skipped.
        If swDocument IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swDocument)
            swDocument = Nothing
        End If
        If swPart IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swPart)
            swPart = Nothing
        End If

        If tg IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If

        If swCollection IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swCollection)
            swCollection = Nothing
        End If

        If oSketch1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1)
            oSketch1 = Nothing
        End If
        If oCircles IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oCircles)
            oCircles = Nothing
        End If
        If oCircleSitz IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oCircleSitz)
            oCircleSitz = Nothing
        End If
        If Circles IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Circles)
            Circles = Nothing
        End If

        If oProfil IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oProfil)
            oProfil = Nothing
        End If

        If Sitz IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Sitz)
            Sitz = Nothing
        End If

        If dreh IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(dreh)
            dreh = Nothing
        End If

        If Profil1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Profil1)
            Profil1 = Nothing
        End If

        If swExtrudeDef4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef4)
            swExtrudeDef4 = Nothing
        End If

        If swExtrudeDef3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef3)
            swExtrudeDef3 = Nothing
        End If

        If swExtrudeDef1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef1)
            swExtrudeDef1 = Nothing
        End If

        If swExtrudeDef2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(swExtrudeDef2)
            swExtrudeDef2 = Nothing
        End If

        If oSketch2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch2)
            oSketch2 = Nothing
        End If
        If oSketch4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch4)
            oSketch4 = Nothing
        End If
        If oSketch3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oSketch3)
            oSketch3 = Nothing
        End If

        If Punkte IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Punkte)
            Punkte = Nothing
        End If

        If Punkte3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Punkte3)
            Punkte3 = Nothing
        End If

        If Mittelpunkt IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(Mittelpunkt)
            Mittelpunkt = Nothing
        End If

        If linehole IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(linehole)
            linehole = Nothing
        End If
        If line1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line1)
            line1 = Nothing
        End If
        If line3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line3)
            line3 = Nothing
        End If
        If line5 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line5)
            line5 = Nothing
        End If
        If line7 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line7)
            line7 = Nothing
        End If
        If zentrumlinie IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(zentrumlinie)
            zentrumlinie = Nothing
        End If
        If line2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line2)
            line2 = Nothing
        End If
        If line4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line4)
            line4 = Nothing
        End If
        If line6 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(line6)
            line6 = Nothing
        End If
        If WPln IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(WPln)
            WPln = Nothing
        End If
        If arc1 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc1)
            arc1 = Nothing
        End If
        If arc3 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc3)
            arc3 = Nothing
        End If
        If arc2 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc2)
            arc2 = Nothing
        End If
        If arc4 IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(arc4)
            arc4 = Nothing
        End If
        If wAxis IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(wAxis)
            wAxis = Nothing
        End If
        If objView IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(objView)
            objView = Nothing
        End If
        If objCam IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(objCam)
            objCam = Nothing
        End If


        If objPoint IsNot Nothing Then
            For ijk As Integer = 0 To objPoint.Length - 1
                If objPoint(ijk) IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objPoint(ijk))
                    objPoint(ijk) = Nothing
                End If
            Next
            objPoint = Nothing
        End If
        If sPoint1 IsNot Nothing Then
            For ijk As Integer = 0 To sPoint1.Length - 1
                If sPoint1(ijk) IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(sPoint1(ijk))
                    sPoint1(ijk) = Nothing
                End If
            Next
            sPoint1 = Nothing
        End If
    End Sub


End Module
