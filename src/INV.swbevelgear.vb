' Builds a bevel gear solid in Inventor through its COM API from the shared bevelgear data.
' swbevelgear sketches a half cross-section of the gear blank and revolves it into a solid. It
' then calls profilerzeugenBevelgear five times to build tooth-gap sections, and each call also
' appends one point per rail into four shared collections. Only after all five calls are four 3D
' rail splines drawn through those points. Sections and rails feed a cutting loft for one gap,
' which is patterned about the gear axis before an optional bore is cut and the view is set.
Imports Inventor
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Module INV

    ' #######################################################
    ' Kegelrad erzeugen
    ' ---------------------------------------------
    Public Sub swbevelgear()
        Dim l_oPartDoc As Inventor.PartDocument = Nothing 'Teildokument
        Dim partCompDef As PartComponentDefinition = Nothing ' Zeichnungskomponente
        Dim oTransGeom As TransientGeometry = Nothing '
        Dim oSketch As PlanarSketch = Nothing 'Skizze
        Dim oSketchLines As SketchLines = Nothing 'zugehörige Linien
        Dim oSketchPoints As SketchPoints = Nothing 'Punkte zu den Linien
        ' Reused for every outline segment: index 0 holds the previous segment's end sketch point
        ' and index 1 the newly added end point.
        Dim SketchPts(1) As SketchPoint
        Dim line_tB, line_Kontur As SketchLine
        Dim zuzeichnendeGesamtzahnHoehe As Double
        Dim achse_tB As WorkAxis = Nothing 'Drehachse tB
        Dim revolveFeat As RevolveFeature 'Drehteil
        Dim prof As Inventor.Profile 'Drehteil
        ' One collection per loft rail, filled by profilerzeugenBevelgear; index 0 is later reused
        ' for the loft sections and then for the pattern input.
        Dim planeSketchesCollection(3) As ObjectCollection ' collections for spline3D
        Dim l_loftDef As Inventor.LoftDefinition 'loft definition for cut
        Dim l_loftFeature As Inventor.LoftFeature 'loft for cut
        Dim l_Rails As Inventor.LoftRails 'Führungsschienen
        Dim railSketches(3) As Inventor.Sketch3D
        Dim bohrungsSkizze As PlanarSketch = Nothing 'Skizze
        Dim bohrungsKreis As SketchCircle = Nothing
        Dim bohrungsProf As Inventor.Profile = Nothing
        Dim view As Object = Nothing
        Dim camera As Object = Nothing

        Dim msgGE1 As frmMessageGE
        ' The hint dialog is modal and appears on every call unless bMessageGE is set.
        If Not (bMessageGE) Then
            msgGE1 = New frmMessageGE
            msgGE1.StartPosition = FormStartPosition.CenterParent
            msgGE1.setText(lang.getText("msg_keineFertigung"), lang.getText("msg_GearEngineer"))
            msgGE1.ShowDialog()
            msgGE1.Dispose()
        End If

        Try
            Dim zähneCount As Integer
            ' The tooth count of the pinion or of the wheel is used, depending on which of the two
            ' is being built.
            If bevelgear.isRitzel Then zähneCount = bevelgear.teethCount_ritzel Else zähneCount = bevelgear.teethCount_rad
            Dim toothCount As Integer
            If useToothCount Then
                ' The stored setting is raised by one and clamped to 2..zähneCount; for example, a
                ' setting of 0 gives 1, which becomes 2, and a setting of 30 on a 20-tooth gear
                ' becomes 20.
                toothCount = Allgemeines.toothCount + 1
                If toothCount < 2 Then
                    toothCount = 2
                ElseIf toothCount > zähneCount Then
                    toothCount = zähneCount
                End If
            Else
                toothCount = zähneCount
            End If
            ' Lower end of the axis segment and of the closing segment of the outline; the top of
            ' the outline is at tB.
            zuzeichnendeGesamtzahnHoehe = bevelgear.tB - bevelgear.tH

            ' start Inventor
            If Not InvApp Is Nothing Then
                InvApp.Visible = True
            Else
                MsgBox(lang.getText("msg_swnotfound"), MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
                Return
            End If ' Inventor geöffnet
            ' neues dokument erzeugen
            If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
                l_oPartDoc = InvApp.ActiveDocument
                partCompDef = l_oPartDoc.ComponentDefinition
                If Not partCompDef Is Nothing Then
                    If Not (partCompDef.Features.Count = 0) Then

                        l_oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard, Missing.Value), True)
                    End If
                Else
                    l_oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard, Missing.Value), True)
                End If
            Else
                l_oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard, Missing.Value), True)
            End If

            oTransGeom = InvApp.TransientGeometry

            ' Read again because l_oPartDoc may have been replaced by a new document above.
            partCompDef = l_oPartDoc.ComponentDefinition
            ' neue Skizze im Teil erzeugen
            ' Always on work plane 3: the teeth and the bore below are placed about fixed axes.
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                CType(InvApp.ActiveEditObject, PlanarSketch).ExitEdit()
            End If
            ' Sketch x is the radius and y the height along the axis; values are divided by 10 for
            ' Inventor's internal centimetre units, and diameters by 20 to give radii.
            oSketch = partCompDef.Sketches.Add(partCompDef.WorkPlanes.Item(3), False)
            oSketchLines = oSketch.SketchLines
            oSketchPoints = oSketch.SketchPoints
            ' Aufgabe der Skizzen
            ' start zeichnung der oberen linie des solidWorksteiles
            SketchPts(0) = oSketchPoints.Add(oTransGeom.CreatePoint2d(0, zuzeichnendeGesamtzahnHoehe / 10))
            SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(0, bevelgear.tB / 10))

            ' Every later segment starts at the previous end point, and the two sketch points are
            ' merged, so the outline stays one connected chain that can close into a profile.
            line_Kontur = oSketchLines.AddByTwoPoints(SketchPts(0), SketchPts(1))
            ' line_tB keeps the first segment, which lies on x = 0 and serves as the revolve axis
            ' and the closing point of the outline. line_Kontur moves on with each new segment.
            line_tB = line_Kontur

            ' Pointed-cone case. If lR or dR is zero but lB is positive, the Else branch runs with
            ' no rim segments, and the hub starts at height tB.
            If (bevelgear.lR = 0 Or bevelgear.dR = 0) And bevelgear.lB = 0 Then 'Kugelradausführung, Kegel spitz
                ' Radius at height tB where the top segment meets the cone: the outer tip radius
                ' minus tE divided by the tangent of the pitch angle, which is given in degrees.
                Dim kegelRadius As Double = bevelgear.outerTipCone / 2 - bevelgear.tE / Math.Tan(bevelgear.pitchAngle / 180 * Math.PI)
                'kopfkreiszylinder
                SketchPts(0) = line_Kontur.EndSketchPoint
                SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(kegelRadius / 10, bevelgear.tB / 10))
                line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                SketchPts(0).Merge(line_Kontur.StartSketchPoint)
            Else
                If bevelgear.lR > 0 And bevelgear.dR > 0 Then 'normale RitzelRadausführung
                    'kopfkreiszylinder
                    SketchPts(0) = line_Kontur.EndSketchPoint
                    SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.dR / 20, bevelgear.tB / 10))
                    line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                    SketchPts(0).Merge(line_Kontur.StartSketchPoint)
                    'fasengegenseite
                    If Not bevelgear.dB = bevelgear.dR Then
                        Dim fasenHoehe As Double = bevelgear.tB - bevelgear.tBB + bevelgear.lB
                        SketchPts(0) = line_Kontur.EndSketchPoint
                        SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.dR / 20, fasenHoehe / 10))
                        line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                        SketchPts(0).Merge(line_Kontur.StartSketchPoint)
                    End If
                End If

                'naben
                If bevelgear.lB > 0 Then
                    Dim nabenHoehe As Double
                    ' With a rim, the hub segment starts at the rim's step height; without one, it
                    ' starts at the top height tB.
                    If bevelgear.lR > 0 And bevelgear.dR > 0 Then
                        nabenHoehe = bevelgear.tB - bevelgear.tBB + bevelgear.lB
                    Else
                        nabenHoehe = bevelgear.tB
                    End If

                    SketchPts(0) = line_Kontur.EndSketchPoint
                    SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.dB / 20, nabenHoehe / 10))
                    line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                    SketchPts(0).Merge(line_Kontur.StartSketchPoint)

                    nabenHoehe = bevelgear.tB - bevelgear.tBB
                    SketchPts(0) = line_Kontur.EndSketchPoint
                    SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.dB / 20, nabenHoehe / 10))
                    line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                    SketchPts(0).Merge(line_Kontur.StartSketchPoint)
                End If
            End If

            ' hier folgt die lb
            Dim aussenKopfHoehe As Double = bevelgear.LA + bevelgear.LW
            SketchPts(0) = line_Kontur.EndSketchPoint
            SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.outerTipCone / 20, aussenKopfHoehe / 10))
            line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
            SketchPts(0).Merge(line_Kontur.StartSketchPoint)

            'kopfkürzung
            If bevelgear.kopfkürzung Then
                ' With tip shortening, a corner point lies bk along the shortened cone at angle
                ' delta_aik, starting from radius d_aik/2 at height LW, before the outline drops
                ' back to that radius at LW.
                Dim eckRadius As Double = (bevelgear.d_aik / 2) + Math.Sin(bevelgear.delta_aik / 180 * Math.PI) * bevelgear.bk
                Dim eckHoehe As Double = bevelgear.LW + Math.Cos(bevelgear.delta_aik / 180 * Math.PI) * bevelgear.bk
                SketchPts(0) = line_Kontur.EndSketchPoint
                SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(eckRadius / 10, eckHoehe / 10))
                line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                SketchPts(0).Merge(line_Kontur.StartSketchPoint)
                SketchPts(0) = line_Kontur.EndSketchPoint
                SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.d_aik / 20, bevelgear.LW / 10))
                line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                SketchPts(0).Merge(line_Kontur.StartSketchPoint)
            Else
                SketchPts(0) = line_Kontur.EndSketchPoint
                SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(bevelgear.innerTipCone / 20, bevelgear.LW / 10))
                line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                SketchPts(0).Merge(line_Kontur.StartSketchPoint)
            End If


            ' innen nach unten
            Dim innenMass As Double = zuzeichnendeGesamtzahnHoehe - bevelgear.LW
            If Not innenMass = 0 Then
                ' Radius of the inner slope at the bottom height: for innerTipCone 100, a drop of
                ' 20 and a pitch angle of 45°, 50 - 20·tan(45°) = 30. When the drop is zero this
                ' point would coincide with the previous one, so it is skipped.
                innenMass = bevelgear.innerTipCone / 2 - innenMass * Math.Tan(Math.PI / 2 - bevelgear.pitchAngle / 180 * Math.PI)
                SketchPts(0) = line_Kontur.EndSketchPoint
                SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(innenMass / 10, zuzeichnendeGesamtzahnHoehe / 10))
                line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
                SketchPts(0).Merge(line_Kontur.StartSketchPoint)
            End If
            SketchPts(0) = line_Kontur.EndSketchPoint
            SketchPts(1) = oSketchPoints.Add(oTransGeom.CreatePoint2d(0, zuzeichnendeGesamtzahnHoehe / 10))
            line_Kontur = oSketchLines.AddByTwoPoints(line_Kontur.Geometry.EndPoint, SketchPts(1))
            SketchPts(0).Merge(line_Kontur.StartSketchPoint)

            ' schluss mit unterer linie überlappend mit oberer linie
            line_Kontur.EndSketchPoint.Merge(line_tB.StartSketchPoint)
            prof = oSketch.Profiles.AddForSolid(True)
            ' A full 360° revolve about the axis segment at x = 0 gives the gear blank before any
            ' tooth gap is cut.
            revolveFeat = partCompDef.Features.RevolveFeatures.AddFull(prof, line_tB, PartFeatureOperationEnum.kJoinOperation)

            ' 4 collections generieren
            planeSketchesCollection(0) = InvApp.TransientObjects.CreateObjectCollection
            planeSketchesCollection(1) = InvApp.TransientObjects.CreateObjectCollection
            planeSketchesCollection(2) = InvApp.TransientObjects.CreateObjectCollection
            planeSketchesCollection(3) = InvApp.TransientObjects.CreateObjectCollection


            ' profilerzeugen, array für Debugging
            Dim crvProfils(4) As Sketch
            Dim i As Integer
            ' Each call returns one planar section sketch and appends one point to each of the
            ' four collections, so each rail gets five points in section order.
            For i = 0 To 4
                crvProfils(i) = profilerzeugenBevelgear(i, partCompDef, oTransGeom, planeSketchesCollection)
            Next

            railSketches(0) = partCompDef.Sketches3D.Add
            railSketches(1) = partCompDef.Sketches3D.Add
            railSketches(2) = partCompDef.Sketches3D.Add
            railSketches(3) = partCompDef.Sketches3D.Add
            ' Each rail is first built with sweet fit and then switched to ACAD fit, the same way
            ' as the splines inside the sections.
            railSketches(0).SketchSplines3D.Add(planeSketchesCollection(0), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            railSketches(1).SketchSplines3D.Add(planeSketchesCollection(1), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            railSketches(2).SketchSplines3D.Add(planeSketchesCollection(2), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            railSketches(3).SketchSplines3D.Add(planeSketchesCollection(3), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit

            ' The rail points are already in use by the splines, so index 0 is replaced by a new
            ' collection for the five loft sections, kept in the same order as the rail points.
            planeSketchesCollection(0) = InvApp.TransientObjects.CreateObjectCollection

            For i = 0 To 4
                planeSketchesCollection(0).Add(crvProfils(i).Profiles.AddForSolid)
            Next

            ' A cut loft through the five sections, guided by the four rails, removes one tooth
            ' gap from the revolved blank.
            l_loftDef = partCompDef.Features.LoftFeatures.CreateLoftDefinition(planeSketchesCollection(0), PartFeatureOperationEnum.kCutOperation)
            l_Rails = l_loftDef.LoftRails
            l_Rails.Add(railSketches(0).Profiles3D.AddOpen)
            l_Rails.Add(railSketches(1).Profiles3D.AddOpen)
            l_Rails.Add(railSketches(2).Profiles3D.AddOpen)
            l_Rails.Add(railSketches(3).Profiles3D.AddOpen)
            l_loftFeature = partCompDef.Features.LoftFeatures.Add(l_loftDef)

            ' Taken as the gear axis; it has to match the revolve axis at sketch x = 0, or the
            ' gaps would be patterned about the wrong axis.
            achse_tB = partCompDef.WorkAxes.Item(2)

            ' Aufbringung der Zähne
            planeSketchesCollection(0) = InvApp.TransientObjects.CreateObjectCollection
            planeSketchesCollection(0).Add(l_loftFeature)
            ' Full gear: zähneCount gaps spread over 2π.
            If zähneCount = toothCount Or Not useToothCount Then
                partCompDef.Features.CircularPatternFeatures.Add(planeSketchesCollection(0), _
                    achse_tB, _
                    True, _
                    zähneCount, _
                    (2 * Pi()), _
                    True, PatternComputeTypeEnum.kIdenticalCompute)
            Else
                ' Partial gear: the angle keeps one pitch between instances; for example, 20 teeth
                ' and toothCount 4 give 2π/20·3 = 0.3π, so the four gaps lie 0.1π apart.
                partCompDef.Features.CircularPatternFeatures.Add(planeSketchesCollection(0), _
                    achse_tB, _
                    True, _
                    toothCount, _
                    (2 * Pi() / zähneCount * (toothCount - 1)), _
                    True, PatternComputeTypeEnum.kIdenticalCompute)
            End If


            ' Sketch edit is left only on a major version above 11, so that the bore sketch below
            ' is not created inside an open sketch.
            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    InvApp.ActiveEditObject.ExitEdit()
                End If
            End If

            'bohrungsdurchmesser- Skizze 2
            ' neue Skizze im Teil erzeugen
            If Not bevelgear.bohrungsdurchmesser = 0 Then
                ' The bore sketch lies on the second work plane, centred at the origin; its radius
                ' is bohrungsdurchmesser/20, and it is cut through all material in the positive
                ' direction.
                bohrungsSkizze = partCompDef.Sketches.Add(partCompDef.WorkPlanes.Item(2), False)

                bohrungsKreis = bohrungsSkizze.SketchCircles.AddByCenterRadius(oTransGeom.CreatePoint2d(0, 0), bevelgear.bohrungsdurchmesser / 20)
                bohrungsProf = bohrungsSkizze.Profiles.AddForSolid(True)
                partCompDef.Features.ExtrudeFeatures.AddByThroughAllExtent(bohrungsProf, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
            End If
            savedatatoCAD(InvApp, l_oPartDoc, l_loftFeature, bevelgear.XML_Data)
            view = InvApp.ActiveView
            camera = view.Camera
            ' View and camera are late-bound Objects; the iso top-left orientation is applied and
            ' the view then fitted and redrawn.
            camera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
            camera.Apply()
            InvApp.ActiveView.Fit(True)
            InvApp.ActiveView.Update()

        Catch ex As Exception
            ' The failure is reported through the VB Err object, which is filled when the
            ' exception is caught; execution then goes on to the release code.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
                Err.Clear()
            End If
        End Try
        ' abschluss erfolgreich
        ' release com objects

        If Not (l_oPartDoc Is Nothing) Then
            ' Runs after both success and failure; each reference that was assigned is released
            ' and set to Nothing.
            Marshal.ReleaseComObject(l_oPartDoc)
            l_oPartDoc = Nothing
        End If
        If Not (partCompDef Is Nothing) Then
            Marshal.ReleaseComObject(partCompDef)
            partCompDef = Nothing
        End If
        If Not (oTransGeom Is Nothing) Then
            Marshal.ReleaseComObject(oTransGeom)
            oTransGeom = Nothing
        End If
        If Not (oSketch Is Nothing) Then
            Marshal.ReleaseComObject(oSketch)
            oSketch = Nothing
        End If
        If Not (oSketchLines Is Nothing) Then
            Marshal.ReleaseComObject(oSketchLines)
            oSketchLines = Nothing
        End If
        If Not (oSketchPoints Is Nothing) Then
            Marshal.ReleaseComObject(oSketchPoints)
            oSketchPoints = Nothing
        End If
        If Not (line_Kontur Is Nothing) Then
            Marshal.ReleaseComObject(line_Kontur)
            line_Kontur = Nothing
        End If
        If Not (prof Is Nothing) Then
            Marshal.ReleaseComObject(prof)
            prof = Nothing
        End If
        If Not (revolveFeat Is Nothing) Then
            Marshal.ReleaseComObject(revolveFeat)
            revolveFeat = Nothing
        End If

        If Not (bohrungsSkizze Is Nothing) Then
            Marshal.ReleaseComObject(bohrungsSkizze)
            bohrungsSkizze = Nothing
        End If
        If Not (bohrungsKreis Is Nothing) Then
            Marshal.ReleaseComObject(bohrungsKreis)
            bohrungsKreis = Nothing
        End If
        If Not (bohrungsProf Is Nothing) Then
            Marshal.ReleaseComObject(bohrungsProf)
            bohrungsProf = Nothing
        End If

        ' Only the two points last held in SketchPts are released here; earlier points were
        ' overwritten as the outline grew.
        If Not (SketchPts Is Nothing) Then
            Dim p As Integer
            For p = 0 To SketchPts.Length - 1
                If Not SketchPts(p) Is Nothing Then
                    Marshal.ReleaseComObject(SketchPts(p))
                    SketchPts(p) = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds section i of the tooth gap. It fits up to eight 3D splines from bevelgear's point
    ''' arrays for that section into a hidden 3D sketch. A work plane is laid through three of those
    ''' points, and all splines are projected onto a new planar sketch on it. The end points of the
    ''' projected splines 0, 2, 4 and 6 are appended to Spline3DCollection(0..3) as rail points. The
    ''' planar sketch is returned for use as a loft section.
    ''' </summary>
    Public Function profilerzeugenBevelgear(ByRef i As Integer, ByRef objCompDef As PartComponentDefinition, ByRef objTG As TransientGeometry, ByRef Spline3DCollection() As ObjectCollection) As Sketch
        Dim objSketchProf As Sketch3D = Nothing
        Dim objPlane As WorkPlane = Nothing

        objSketchProf = objCompDef.Sketches3D.Add 'Bauteil leeres ProfilSketch erzeugen

        Dim Punkte3D() As Point3D = bevelgear.kopfabrundungLeftPunkteArray(i)

        Dim l_oCollec As Inventor.ObjectCollection = Nothing
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection

        ' Array points are scaled by 1/10 into Inventor's internal centimetre units, the same as
        ' the outline in swbevelgear.
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        Dim splines(7) As SketchSpline3D
        splines(0) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(0).FitMethod = SplineFitMethodEnum.kACADSplineFit


        Punkte3D = bevelgear.protuberanzgeradeLeftPunkteArray(i)
        ' The protuberance segments are optional: when the array is Nothing, splines(1) or
        ' splines(5) stays Nothing and is skipped during projection.
        If Not Punkte3D Is Nothing Then
            l_oCollec = InvApp.TransientObjects.CreateObjectCollection
            For k = 0 To Punkte3D.Length - 1
                l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
            Next
            splines(1) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
            splines(1).FitMethod = SplineFitMethodEnum.kACADSplineFit
        End If

        Punkte3D = bevelgear.hauptschneideLeftPunkteArray(i)
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        splines(2) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(2).FitMethod = SplineFitMethodEnum.kACADSplineFit


        Punkte3D = bevelgear.tipPatchPunkteArray(i)
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        splines(3) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(3).FitMethod = SplineFitMethodEnum.kACADSplineFit

        Punkte3D = bevelgear.hauptschneideRightPunkteArray(i)
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        splines(4) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(4).FitMethod = SplineFitMethodEnum.kACADSplineFit


        Punkte3D = bevelgear.protuberanzgeradeRightPunkteArray(i)
        If Not Punkte3D Is Nothing Then
            l_oCollec = InvApp.TransientObjects.CreateObjectCollection
            For k = 0 To Punkte3D.Length - 1
                l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
            Next
            splines(5) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
            splines(5).FitMethod = SplineFitMethodEnum.kACADSplineFit
        End If

        Punkte3D = bevelgear.kopfabrundungRightPunkteArray(i)
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        splines(6) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(6).FitMethod = SplineFitMethodEnum.kACADSplineFit

        Punkte3D = bevelgear.patchPunkteArray(i)
        l_oCollec = InvApp.TransientObjects.CreateObjectCollection
        For k = 0 To Punkte3D.Length - 1
            l_oCollec.Add(objTG.CreatePoint(Punkte3D(k).x / 10, Punkte3D(k).y / 10, Punkte3D(k).z / 10))
        Next
        splines(7) = objSketchProf.SketchSplines3D.Add(l_oCollec, SplineFitMethodEnum.kSweetSplineFit)
        splines(7).FitMethod = SplineFitMethodEnum.kACADSplineFit

        ' The section plane passes through the end points of both main cutting edges and a fit
        ' point about halfway along the patch spline, so these three must not lie on one line.
        objPlane = objCompDef.WorkPlanes.AddByThreePoints(splines(2).EndSketchPoint, splines(4).EndSketchPoint, splines(7).Item((splines(7).FitPointCount / 2)), False)

        Dim objSketchProjZ As Inventor.Sketch
        objSketchProjZ = objCompDef.Sketches.Add(objPlane, False)

        Dim Spline3DSketch As Inventor.SketchEntity

        ' Only non-Nothing splines are projected. Splines 0, 2, 4 and 6 are always created, so
        ' every call adds exactly one point to each of the four rail collections.
        For s = 0 To 7
            If Not splines(s) Is Nothing Then
                Spline3DSketch = objSketchProjZ.AddByProjectingEntity(splines(s))
                Select Case s
                    Case 0
                        Spline3DCollection(0).Add(Spline3DSketch.EndSketchPoint)
                    Case 2
                        Spline3DCollection(1).Add(Spline3DSketch.EndSketchPoint)
                    Case 4
                        Spline3DCollection(2).Add(Spline3DSketch.EndSketchPoint)
                    Case 6
                        Spline3DCollection(3).Add(Spline3DSketch.EndSketchPoint)
                End Select
            End If
        Next
        ' The 3D source sketch and the section plane are hidden; the returned planar sketch
        ' carries the projected geometry that the loft uses.
        objSketchProf.Visible = False
        objPlane.Visible = False
        profilerzeugenBevelgear = objSketchProjZ
    End Function

End Module
