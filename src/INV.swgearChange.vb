' Rebuilds an Inventor gear part and sketches a shaft outline, both driven by the module-level
' gear and shaft data. swgearChange suppresses the tooth feature and replaces the lines, splines
' and arcs in its profile sketch with a new contour from profilerzeugen. It then sets the
' extrusion or helical extent, updates every sketch and feature parameter whose name is the owning
' object's name without spaces plus an "_eA_…" suffix, and reworks the bore circle and profile
' before unsuppressing. makeSkizzeWelle draws a closed shaft half-outline from the shaft segments
' and names its dimensions with the same "_eA_ID" pattern. It also stores each outline line's
' reference key in an XML document. Both routines release the COM references they hold before
' returning.
Imports System.Xml

Partial Module INV

    'MessageBox für Getriebe

    Private Function userklick() As Boolean
        ' Builds a new Selection, prompts with the localized insert-point text and returns the
        ' Boolean that klick reports.
        userklick = New Selection().klick(lang.getText("select_insert_point"))
    End Function

    ''' <summary>
    ''' Mirrors (x, y) across a line through the origin at angle winkel, in radians, and returns a
    ''' new two-element array; the arguments are not changed. Example: winkel = 0 gives (x, -y), and
    ''' winkel = π/4 gives (y, x).
    ''' </summary>
    Private Function spiegelPunkt(ByRef xCoord As Double, ByRef yCoord As Double, ByRef winkel As Double) As Double()
        Dim punkt() As Double = {0.0#, 0.0#}
        punkt(0) = Math.Cos(2 * winkel) * xCoord + Math.Sin(2 * winkel) * yCoord
        punkt(1) = Math.Sin(2 * winkel) * xCoord - Math.Cos(2 * winkel) * yCoord
        spiegelPunkt = punkt
    End Function

    ''' <summary>
    ''' zahnFeature is late-bound and must offer Profile, Suppressed, FeatureDimensions,
    ''' SetRevolutionAndHeightExtent and ClockwiseRotation. Both bore branches below use the sketch
    ''' and extrude feature found by the name scans.
    ''' </summary>
    Public Sub swgearChange(ByRef InvApp As Inventor.Application, ByRef gobjDocument As Inventor.PartDocument, ByRef zahnFeature As Object)

        Dim i As Integer
        Dim objProfile As Inventor.Profile = Nothing
        Dim objBaseSketch As Inventor.PlanarSketch = Nothing
        Dim strName As String = ""
        Dim tg As Inventor.TransientGeometry = Nothing
        Dim oExtSkL(8) As Inventor.SketchLine
        Dim oExtSkSp(3) As Inventor.SketchSpline
        Dim oExtSkAr(2) As Inventor.SketchArc
        Dim oFeatureDimensions As Inventor.FeatureDimensions = Nothing
        Dim oFeatureDimension As Inventor.FeatureDimension = Nothing
        Dim oParameter As Inventor.Parameter = Nothing
        Dim objSketch As Inventor.PlanarSketch
        Dim objSketches As Inventor.PlanarSketches = Nothing
        Dim partComponentDef As Inventor.PartComponentDefinition = Nothing
        Dim objDimension As Inventor.DimensionConstraint = Nothing
        Dim objPartFeatures As Inventor.PartFeatures = Nothing
        Dim objPartFeature As Inventor.PartFeature
        Dim innenDurchm As Double
        Dim aktuellerSketch As Inventor.PlanarSketch = Nothing
        Dim objExtrudeFeature As Inventor.ExtrudeFeature = Nothing
        Dim dimValue As Double
        Dim boreCircle As Inventor.SketchCircle = Nothing
        Dim centerPoint As Inventor.Point2d = Nothing
        Dim dimConstraint As Inventor.DiameterDimConstraint = Nothing
        Dim objNewCol As Inventor.ObjectCollection = Nothing
        Dim BlnInnenD As Boolean
        Dim hasInsideRadius As Boolean

        ' The width-modification notice appears only while bMessageGE is False and the gear has
        ' width modifications.
        If Not bMessageGE And gear.hasWidthModifications Then
            Dim frmMsgWidth As New frmMessageGE
            frmMsgWidth.StartPosition = FormStartPosition.CenterParent
            frmMsgWidth.setText(lang.getText("msg_modifikation"), lang.getText("msg_GearEngineerGP"))
            frmMsgWidth.ShowDialog()
            frmMsgWidth.Dispose()
        End If

        'Anzahl der Segmente
        If useToothCount Then
            ' The pattern count is toothCount + 1, kept between 2 and |z|. With z = -20:
            ' toothCount 5 gives 6, toothCount 30 gives 31 and is cut to 20, toothCount 0 gives 1
            ' and is raised to 2.
            i = toothCount + 1
            If i < 2 Then
                i = 2
            ElseIf i > Math.Abs(gear.z) Then
                i = Math.Abs(gear.z)
            End If
        Else
            ' Without useToothCount, every tooth is patterned.
            i = Math.Abs(gear.z)
        End If

        ' The tooth feature stays suppressed while its profile sketch is emptied and redrawn; it
        ' is unsuppressed again near the end.
        zahnFeature.Suppressed = True

        hasInsideRadius = False
        ' The sketch that owns the tooth profile is the one that gets cleared and refilled.
        BlnInnenD = False : objProfile = zahnFeature.Profile : objBaseSketch = objProfile.Parent

        ' Only the splines, lines and arcs of the old contour are deleted; circles and points in
        ' this sketch are left as they are.
        For Each oSpline As Inventor.SketchSpline In objBaseSketch.SketchSplines
            oSpline.Delete()
        Next
        For Each oLine As Inventor.SketchLine In objBaseSketch.SketchLines
            oLine.Delete()
        Next
        For Each oArc As Inventor.SketchArc In objBaseSketch.SketchArcs
            oArc.Delete()
        Next

        'Temporäres Geometrieobjekt erzeugen
        tg = InvApp.TransientGeometry
        'Profilkonturkomponenten erzueugen
        profilerzeugen(tg, objBaseSketch, oExtSkL, oExtSkSp, oExtSkAr)


        ' A spur gear (beta = 0) only needs its first feature dimension set to the face width.
        ' Widths here are in millimetres and are divided by 10 for Inventor's centimetre units, so
        ' b = 20 becomes 2.0.
        If gear.beta = 0 Then
            oFeatureDimensions = zahnFeature.FeatureDimensions
            oFeatureDimension = oFeatureDimensions.Item(1)
            oParameter = oFeatureDimension.Parameter
            oParameter.Value = (gear.b / 10)
        Else
            Dim helixPitch As Double
            Dim revolutions As Double

            ' The lead is the axial pitch times |z| in cm, and revolutions is the face width
            ' divided by that lead. Example: p_x = 50 and z = 20 give 100 cm; b = 30 then gives 3
            ' / 100 = 0.03 revolutions.
            helixPitch = gear.p_x / 10 * Math.Abs(gear.z)
            revolutions = gear.b / 10 / helixPitch

            zahnFeature.SetRevolutionAndHeightExtent(revolutions, gear.b / 10)

            'weil sonst die Darstellung in Inventor oft falsch ist
            zahnFeature.ClockwiseRotation = gear.schraegungsrichtung

        End If


        ' Walks every dimension of every sketch and matches parameter names against the sketch
        ' name with its spaces removed. For example, sketch "Skizze 2" is looked up as
        ' "Skizze2_eA_dk" and "Skizze2_eA_di".
        partComponentDef = gobjDocument.ComponentDefinition
        objSketches = partComponentDef.Sketches
        For Each objSketch In objSketches
            For k As Integer = 1 To objSketch.DimensionConstraints.Count
                objDimension = objSketch.DimensionConstraints.Item(k)
                oParameter = objDimension.Parameter
                strName = objSketch.Name

                strName = strName.Replace(" ", "")

                If oParameter.Name = strName & "_eA_dk" Then
                    'Wert aus der Tabelle abfragen

                    dimValue = Math.Abs((gear.d_a + gear.A_da_userDefined / 1000))

                    oParameter.Value = (dimValue / 10)
                    ' The last sketch that holds a tip-diameter dimension is remembered, because
                    ' the bore circle is edited in that sketch below.
                    aktuellerSketch = objSketch
                ElseIf oParameter.Name = strName & "_eA_di" Then

                    ' BlnInnenD records that an inner-diameter dimension exists, so the later
                    ' branch does not create a second bore circle.
                    BlnInnenD = True
                    ' A positive Innendurchmesser overwrites the dimension. Otherwise the current
                    ' value, a diameter in cm, is kept so the matching circle can be removed
                    ' below.
                    If gear.Innendurchmesser > 0 Then
                        oParameter.Value = (gear.Innendurchmesser / 10)
                    Else
                        hasInsideRadius = True
                        innenDurchm = oParameter.Value
                    End If

                End If
            Next
        Next

        partComponentDef = gobjDocument.ComponentDefinition
        objPartFeatures = partComponentDef.Features

        ' Feature dimensions use the same naming scheme, built from the feature name with its
        ' spaces removed.
        For Each objPartFeature In objPartFeatures
            For j As Integer = 1 To objPartFeature.FeatureDimensions.Count
                oFeatureDimension = objPartFeature.FeatureDimensions.Item(j)

                oParameter = oFeatureDimension.Parameter

                strName = objPartFeature.Name
                strName = strName.Replace(" ", "")

                ' The feature that owns the width parameter is also kept as the extrude feature
                ' whose profile is replaced below.
                If oParameter.Name = strName & "_eA_lw" Then
                    oParameter.Value = (gear.b / 10)
                    objExtrudeFeature = objPartFeature
                End If

                ' The pattern count parameter receives the segment count worked out above.
                If oParameter.Name = strName & "_eA_Anz" Then
                    oParameter.Value = (i)
                End If

                ' A full 2π is used when all teeth are patterned. Otherwise the angle spans i - 1
                ' tooth pitches: z = 20 and i = 6 give 2π / 20 · 5 = π/2.
                If oParameter.Name = strName & "_eA_Angle" Then
                    If Math.Abs(gear.z) = i Or useToothCount = False Then
                        oParameter.Value = (2 * Pi)
                    Else
                        oParameter.Value = (2 *
                                            Pi() /
                                            Math.Abs(gear.z) *
                                            (i - 1))
                    End If
                End If

            Next j
        Next objPartFeature

        'Innenbohrung/nLochbild anpassen
        If hasInsideRadius Then

            'Kreis am Kreisprofil löschen
            objNewCol = InvApp.TransientObjects.CreateObjectCollection()
            ' With no positive inner diameter, the circle whose radius equals half the stored
            ' diameter is deleted. Every other circle in the sketch goes into the collection for
            ' the new profile.
            For Each oCircle As Inventor.SketchCircle In aktuellerSketch.SketchCircles
                If oCircle.Radius = (innenDurchm / 2) Then
                    oCircle.Delete()
                Else
                    'neue Collection für Profildefiniton aufbauen
                    objNewCol.Add(oCircle)
                End If
            Next

            'Profil neu zuweisen
            objProfile = aktuellerSketch.Profiles.AddForSolid(False, objNewCol)
            ' The extrude feature is given a profile built from the remaining circles, without the
            ' removed bore.
            objExtrudeFeature.Profile = (objProfile)

        End If

        ' No inner-diameter dimension was found but a bore is requested, so a circle is created at
        ' the sketch origin. Its radius is Innendurchmesser / 20, which turns a diameter in mm
        ' into a radius in cm; 20 mm gives 1.0.
        If Not BlnInnenD And gear.Innendurchmesser > 0 Then

            'neu erzeugen
            boreCircle = aktuellerSketch.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), (Math.Abs(gear.Innendurchmesser) / 20))

            ' This point only places the diameter dimension's text, offset by one radius in x and
            ' y.
            centerPoint = tg.CreatePoint2d((gear.Innendurchmesser / 20), (gear.Innendurchmesser / 20))
            dimConstraint = aktuellerSketch.DimensionConstraints.AddDiameter(boreCircle, centerPoint)

            'eindeutigen Namen erstellen
            oParameter = dimConstraint.Parameter
            strName = aktuellerSketch.Name
            strName = strName.Replace(" ", "")
            ' The "_eA_di" name makes the next run's sketch scan find and update this dimension
            ' rather than create another circle.
            oParameter.Name = strName & "_eA_di"

            ' constraints hinzufügen (Festpunkt)
            aktuellerSketch.GeometricConstraints.AddGround(boreCircle.CenterSketchPoint)

            'neue Collection für Profildefiniton aufbauen
            objNewCol = InvApp.TransientObjects.CreateObjectCollection()
            ' The new profile is built from the bore circle alone.
            objNewCol.Add(boreCircle)

            'Profil neu zuweisen
            objProfile = aktuellerSketch.Profiles.AddForSolid(True, objNewCol)
            objExtrudeFeature.Profile = (objProfile)

        End If


        objBaseSketch.Edit()
        objBaseSketch.ExitEdit()

        ' Unsuppressing rebuilds the tooth feature from the new contour and extents.
        zahnFeature.Suppressed = False


        ' Each COM reference still held is released once and set to Nothing, so Inventor objects
        ' are not kept alive by this routine.
        If Not objProfile Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objProfile)
            objProfile = Nothing
        End If

        If Not objBaseSketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objBaseSketch)
            objBaseSketch = Nothing
        End If

        If Not tg Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If

        If Not oParameter Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oParameter)
            oParameter = Nothing
        End If

        If Not oFeatureDimensions Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oFeatureDimensions)
            oFeatureDimensions = Nothing
        End If

        If Not oFeatureDimension Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oFeatureDimension)
            oFeatureDimension = Nothing
        End If

        If Not objSketches Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketches)
            objSketches = Nothing
        End If

        If Not objDimension Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objDimension)
            objDimension = Nothing
        End If

        If Not centerPoint Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(centerPoint)
            centerPoint = Nothing
        End If

        If Not partComponentDef Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(partComponentDef)
            partComponentDef = Nothing
        End If

        If Not objPartFeatures Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPartFeatures)
            objPartFeatures = Nothing
        End If

        If Not aktuellerSketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(aktuellerSketch)
            aktuellerSketch = Nothing
        End If

        If Not objExtrudeFeature Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objExtrudeFeature)
            objExtrudeFeature = Nothing
        End If


        If Not boreCircle Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(boreCircle)
            boreCircle = Nothing
        End If

        If Not dimConstraint Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(dimConstraint)
            dimConstraint = Nothing
        End If

        If Not objNewCol Is Nothing Then
            ' ObjectCollection is 1-based; the entries are the circles gathered for the profile.
            For n As Integer = 1 To objNewCol.Count
                If Not objNewCol.Item(n) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objNewCol.Item(n))
                End If
            Next
            objNewCol = Nothing
        End If

        ' The arrays filled by profilerzeugen can have empty slots, and those are skipped.
        If Not oExtSkSp Is Nothing Then
            For n As Integer = 0 To oExtSkSp.Length - 1
                If Not oExtSkSp(n) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtSkSp(n))
                End If
            Next
            oExtSkSp = Nothing
        End If

        If Not oExtSkL Is Nothing Then
            For n As Integer = 0 To oExtSkL.Length - 1
                If Not oExtSkL(n) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtSkL(n))
                End If
            Next
            oExtSkL = Nothing
        End If

        If Not oExtSkAr Is Nothing Then
            For n As Integer = 0 To oExtSkAr.Length - 1
                If Not oExtSkAr(n) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtSkAr(n))
                End If
            Next
            oExtSkAr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Draws the shaft half-section above the axis in objBaseSketch, using the module-level InvApp.
    ''' Each segment adds an optional vertical step and one contour line; then a vertical line drops
    ''' to the axis and objSkL closes the outline along the axis back to the origin. Every segment
    ''' appends a "Segment" element with ID, vID and hID reference keys to xmlDoc's DocumentElement,
    ''' which must exist, and an "ende" element follows. The closed profile is returned in
    ''' objBaseProfile.
    ''' </summary>
    Public Sub makeSkizzeWelle(ByRef objBaseSketch As Inventor.PlanarSketch, ByRef objBaseProfile As Inventor.Profile, ByRef objSkL As Inventor.SketchLine, ByRef xmlDoc As XmlDocument)
        Dim tg As Inventor.TransientGeometry = Nothing
        Dim sketchPoints As Inventor.SketchPoints = Nothing
        Dim sketchLines As Inventor.SketchLines = Nothing
        Dim alleLinien() As Inventor.SketchLine
        Dim lastPt(1) As Inventor.SketchPoint
        Dim line(0) As Inventor.SketchLine
        Dim firstPoint As Inventor.SketchPoint = Nothing
        Dim partDoc As Inventor.Document = Nothing
        Dim width As Double
        Dim d22 As Double
        Dim d As Double
        Dim point As Inventor.Point2d = Nothing
        Dim dimension As Inventor.TwoPointDistanceDimConstraint = Nothing
        Dim objParam As Inventor.Parameter = Nothing
        Dim dimSkVPhysIntDist As Inventor.DimensionConstraint = Nothing
        Dim iKey As Integer
        Dim bKey(0) As Byte
        Dim skId(0) As Integer
        Dim strName As String = ""
        Dim maxDmr As Double
        Dim maxPos As Double
        Dim leng As Double
        Dim iZaehler As Short
        Dim lineIndex As Integer
        Dim sIntDmr2 As Double
        Dim xmlEle As System.Xml.XmlElement = Nothing
        Dim xmlAttr As System.Xml.XmlAttribute = Nothing
        Dim segLineCount As Short

        'Temporäres Geometrieobjekt erzeugen
        tg = InvApp.TransientGeometry

        sketchPoints = objBaseSketch.SketchPoints
        sketchLines = objBaseSketch.SketchLines
        ' alleLinien starts with one free slot and is grown by one after each line is stored.
        ReDim Preserve alleLinien(0)


        'alle Segmente komplett oberhalb 0 (x und y) aufbauen

        partDoc = InvApp.ActiveDocument

        ' maxPos is the x reached so far, and sIntDmr2 is the previous segment's end radius; 0
        ' places the first step on the axis.
        iZaehler = 0 : maxPos = 0 : sIntDmr2 = 0 : lineIndex = 0 : segLineCount = 0 : leng = 0 : maxDmr = 0

        ' The largest D1 or D2 is turned into a radius in cm plus 1. Length dimensions are placed
        ' at that height and climb 2 cm per segment so they do not overlap. Example: a largest
        ' diameter of 40 gives a first text height of 3, then 5.
        For i As Integer = 0 To shaft.CountSegments() - 1
            If shaft.GetSegment(i).SegD1 > maxDmr Then maxDmr = shaft.GetSegment(i).SegD1
            If shaft.GetSegment(i).SegD2 > maxDmr Then maxDmr = shaft.GetSegment(i).SegD2
        Next
        maxDmr = (maxDmr / 20) + 1
        ' The origin point starts the outline and ends the closing axis line.
        firstPoint = sketchPoints.Add(tg.CreatePoint2d(0, 0))


        strName = objBaseSketch.Name
        strName = strName.Replace(" ", "")

        For iZaehler = 0 To shaft.CountSegments() - 1

            'neues XML-Element erzeugen
            xmlEle = xmlDoc.CreateElement("Segment")
            'Attribut An ein vorhandenes Element anfügen und der An übergeben
            xmlAttr = xmlDoc.CreateAttribute("ID")
            xmlAttr.Value = shaft.GetSegment(iZaehler).SegID
            'Attribut-Node dem Element hinzufügen
            xmlEle.SetAttributeNode(xmlAttr)

            ' The length goes from mm to cm and the diameters go to radii in cm. SegLength 25 and
            ' SegD1 30 give width 2.5 and d 1.5.
            width = shaft.GetSegment(iZaehler).SegLength / 10
            d = shaft.GetSegment(iZaehler).SegD1 / 20

            ' A cylindrical segment reuses d, while a conical one ends at the SegD2 radius.
            If shaft.GetSegment(iZaehler).SegD1 = shaft.GetSegment(iZaehler).SegD2 Then
                d22 = d
            Else
                d22 = shaft.GetSegment(iZaehler).SegD2 / 20
            End If


            'neues XML-Attribut erzeugen
            xmlAttr = xmlDoc.CreateAttribute("vID")
            ' The previous segment's end point becomes the start of this contour line unless a
            ' step line replaces it below. On the first pass it is Nothing.
            lastPt(0) = lastPt(1)
            ' A vertical step is drawn only when this segment's start radius differs from the
            ' previous end radius. When no step is drawn, vID is still attached with no value set.
            If Not sIntDmr2 = d Then
                lastPt(0) = sketchPoints.Add(tg.CreatePoint2d(maxPos, d))
                If iZaehler = 0 Then
                    alleLinien(lineIndex) = sketchLines.AddByTwoPoints(firstPoint, lastPt(0))
                Else
                    alleLinien(lineIndex) = sketchLines.AddByTwoPoints(lastPt(1), lastPt(0))
                End If
                'Und hier gleich eine vertikale Kantenbedingung einfügen
                objBaseSketch.GeometricConstraints.AddVertical(alleLinien(lineIndex))
                'neuen Value dem XML-Attribut übergeben
                iKey = partDoc.ReferenceKeyManager.CreateKeyContext()
                ' The step line's reference key is stored as a string in vID.
                alleLinien(lineIndex).GetReferenceKey(bKey, iKey)
                xmlAttr.Value = partDoc.ReferenceKeyManager.KeyToString(bKey)
                lineIndex = lineIndex + 1
                ' alleLinien is kept one slot longer than the lines drawn, so
                ' alleLinien(lineIndex) is always the next free entry.
                ReDim Preserve alleLinien(lineIndex)
            End If

            'Attribut-Node dem Element hinzufügen
            xmlEle.SetAttributeNode(xmlAttr)

            ' The contour line ends at (maxPos + width, d22), which is straight for a cylinder and
            ' sloped for a cone.
            lastPt(1) = sketchPoints.Add(tg.CreatePoint2d(maxPos + width, d22))
            ' A first segment starting on the axis has no step point, so its contour line starts
            ' at the origin.
            If iZaehler = 0 And d = 0 Then
                alleLinien(lineIndex) = sketchLines.AddByTwoPoints(firstPoint, lastPt(1))
            Else
                alleLinien(lineIndex) = sketchLines.AddByTwoPoints(lastPt(0), lastPt(1))
            End If

            'neuen Value dem XML-Attribut übergeben
            xmlAttr = xmlDoc.CreateAttribute("hID")
            iKey = partDoc.ReferenceKeyManager.CreateKeyContext()
            alleLinien(lineIndex).GetReferenceKey(bKey, iKey)
            xmlAttr.Value = partDoc.ReferenceKeyManager.KeyToString(bKey)

            'Attribut-Node dem Element hinzufügen
            xmlEle.SetAttributeNode(xmlAttr)

            'xmlEle-Object an das RooNot Element anfügen
            xmlDoc.DocumentElement.AppendChild(xmlEle)

            'neue Linie im Linienarray ablegen
            ReDim Preserve line(segLineCount)
            ' line and skId grow together, so entry k holds the k-th segment's contour line and
            ' its SegID for the radius dimensions below.
            ReDim Preserve skId(segLineCount)
            line(segLineCount) = alleLinien(lineIndex)
            skId(segLineCount) = shaft.GetSegment(iZaehler).SegID
            segLineCount = segLineCount + 1

            point = tg.CreatePoint2d(leng, maxDmr)
            ' Horizontal distance from the outline start, which is always the origin, to this
            ' segment's end, which is the cumulative length. For sketch "Skizze 1" and SegID 3 the
            ' parameter becomes "Skizze1_eA_ID3_l".
            dimension = objBaseSketch.DimensionConstraints.AddTwoPointDistance(alleLinien(0).StartSketchPoint,
                                                                      alleLinien(lineIndex).EndSketchPoint,
                                                                      Inventor.DimensionOrientationEnum.kHorizontalDim,
                                                                      point)
            objParam = dimension.Parameter

            objParam.Name = strName & "_eA_ID" & shaft.GetSegment(iZaehler).SegID & "_l"

            ' Advances the cumulative length, the text height and the free slot, and carries the
            ' end radius into the next step test.
            leng = leng + width
            maxDmr = maxDmr + 2
            lineIndex = lineIndex + 1
            ReDim Preserve alleLinien(lineIndex)
            maxPos = maxPos + width
            sIntDmr2 = d22
        Next

        ' A final vertical line drops from the last contour end to the axis at x = total length.
        ' Its key goes into the "ende" element.
        lastPt(0) = sketchPoints.Add(tg.CreatePoint2d(maxPos, 0))
        alleLinien(lineIndex) = sketchLines.AddByTwoPoints(lastPt(1), lastPt(0))

        'neues XML-Element erzeugen
        xmlEle = xmlDoc.CreateElement("ende")
        'neues XML-Attribut erzeugen
        xmlAttr = xmlDoc.CreateAttribute("vID")
        'neuen Value dem XML-Attribut übergeben
        iKey = partDoc.ReferenceKeyManager.CreateKeyContext()
        alleLinien(lineIndex).GetReferenceKey(bKey, iKey)
        xmlAttr.Value = partDoc.ReferenceKeyManager.KeyToString(bKey)
        'Attribut An ein vorhandenes Element anfügen
        xmlEle.SetAttributeNode(xmlAttr)
        'Vertikale Kantenbedingung einfügen
        objBaseSketch.GeometricConstraints.AddVertical(alleLinien(lineIndex))


        ' The closing line runs along the axis back to the origin. It is returned to the caller
        ' and is the reference for every radius dimension.
        objSkL = sketchLines.AddByTwoPoints(lastPt(0), firstPoint)

        'neues XML-Attribut erzeugen
        xmlAttr = xmlDoc.CreateAttribute("hID")
        'neuen Value dem XML-Attribut übergeben
        iKey = partDoc.ReferenceKeyManager.CreateKeyContext()
        objSkL.GetReferenceKey(bKey, iKey)
        xmlAttr.Value = partDoc.ReferenceKeyManager.KeyToString(bKey)
        'Attribut An ein vorhandenes Element anfügen
        xmlEle.SetAttributeNode(xmlAttr)
        xmlDoc.DocumentElement.AppendChild(xmlEle)

        ' Each contour line gets an offset from the axis to its start, named "_d1". Its end is
        ' named "_d2" when it differs in height from the next line's start, and always for the
        ' last segment. An end without a step is the next line's start point, which the next "_d1"
        ' already dimensions.
        For i As Integer = 0 To segLineCount - 1
            'vertikale Linie einfügen
            point = tg.CreatePoint2d(line(i).StartSketchPoint.Geometry.X, -1)
            dimSkVPhysIntDist = objBaseSketch.DimensionConstraints.AddOffset(objSkL, line(i).StartSketchPoint, point)
            objParam = dimSkVPhysIntDist.Parameter
            objParam.Name = strName & "_eA_ID" & skId(i) & "_d1"

            If i < segLineCount - 1 Then
                If Not line(i).EndSketchPoint.Geometry.Y = line(i + 1).StartSketchPoint.Geometry.Y Then
                    point = tg.CreatePoint2d(line(i).EndSketchPoint.Geometry.X - 1, -2)
                    dimSkVPhysIntDist = objBaseSketch.DimensionConstraints.AddOffset(objSkL, line(i).EndSketchPoint, point)
                    objParam = dimSkVPhysIntDist.Parameter
                    objParam.Name = strName & "_eA_ID" & skId(i) & "_d2"
                End If
            Else
                point = tg.CreatePoint2d(line(i).EndSketchPoint.Geometry.X, -1)
                dimSkVPhysIntDist = objBaseSketch.DimensionConstraints.AddOffset(objSkL, line(i).EndSketchPoint, point)
                objParam = dimSkVPhysIntDist.Parameter
                objParam.Name = strName & "_eA_ID" & skId(i) & "_d2"
            End If
        Next
        ' Keeping the axis line horizontal and grounding the origin fixes the outline's position,
        ' while the named dimensions drive its shape.
        objBaseSketch.GeometricConstraints.AddHorizontal(objSkL)
        objBaseSketch.GeometricConstraints.AddGround(alleLinien(0).StartSketchPoint)
        ' The closed outline becomes the solid profile returned through objBaseProfile.
        objBaseProfile = objBaseSketch.Profiles.AddForSolid()

        ' Releases the COM references this routine obtained, each followed by setting it to
        ' Nothing.
        If Not partDoc Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(partDoc)
            partDoc = Nothing
        End If

        If Not tg Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If

        If Not sketchLines Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchLines)
            sketchLines = Nothing
        End If

        If Not point Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(point)
            point = Nothing
        End If

        If Not dimension Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(dimension)
            dimension = Nothing
        End If

        If Not objParam Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objParam)
            objParam = Nothing
        End If

        If Not dimSkVPhysIntDist Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(dimSkVPhysIntDist)
            dimSkVPhysIntDist = Nothing
        End If

        ' The last slot of alleLinien can be empty, so Nothing entries are skipped.
        If Not alleLinien Is Nothing Then
            For i As Integer = 0 To alleLinien.Length - 1
                If Not alleLinien(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(alleLinien(i))
                    alleLinien(i) = Nothing
                End If
            Next
        End If

        If Not line Is Nothing Then
            For i As Integer = 0 To line.Length - 1
                If Not line(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(line(i))
                    line(i) = Nothing
                End If
            Next
        End If

    End Sub

End Module
