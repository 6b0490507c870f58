' Cuts the internal bore of a shaft part out of the solid by revolving a sketched half-section
' around the sketch's X axis. makeBohrung checks the module-level shaft for any hollow segment
' with a nonzero diameter, creates a sketch with a grounded construction axis, and calls
' makeSkizzeBohrung to draw the profile before turning it into a full revolve cut.
' makeSkizzeBohrung walks the hollow segments from left to right, drawing step, bore and axis
' lines as one or more closed loops, dimensions them with named parameters, and appends the
' reference keys of the created geometry under the root element of the supplied XmlDocument. Both
' routines take the active document and transient geometry from InvApp and release their COM
' references at the end.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Inventor
Imports System.Xml
Partial Module INV

    ''' <summary>
    ''' Sketch and revolve go into the active document's component definition, while the sketch
    ''' plane is taken from gobjDocument, so both are expected to be the same part; xmlDoc must
    ''' already have a DocumentElement.
    ''' </summary>
    Public Sub makeBohrung(ByRef gobjDocument As PartDocument, ByRef xmlDoc As XmlDocument)

        Dim oDoc As Document = Nothing
        Dim oCompDef As ComponentDefinition = Nothing
        Dim objSketchBase As PlanarSketch = Nothing
        Dim objSketchPoints As SketchPoints = Nothing
        Dim objSketchLines As SketchLines = Nothing
        Dim objSketchTGPoints(1) As SketchPoint
        Dim objSketchTGLine As SketchLine = Nothing
        Dim objProfile As Profile = Nothing
        Dim objRevolves As RevolveFeature = Nothing
        Dim oTG As TransientGeometry = Nothing

        oDoc = InvApp.ActiveDocument
        oCompDef = oDoc.ComponentDefinition
        oTG = InvApp.TransientGeometry
        Dim vorhandeneBohrungen As Boolean = False

        ' A segment counts as a bore if either end diameter is positive; when none does, no
        ' sketch, no cut and no XML elements are created.
        If shaft.CountHollowSegments > 0 Then
            For SegNum As Integer = 0 To shaft.CountHollowSegments - 1
                If shaft.GetHollowSegment(SegNum).SegD1 > 0 Or shaft.GetHollowSegment(SegNum).SegD2 > 0 Then
                    vorhandeneBohrungen = True
                End If
            Next
        End If

        If vorhandeneBohrungen Then

            ' The part's third work plane, picked by index.
            objSketchBase = oCompDef.Sketches.Add(gobjDocument.ComponentDefinition.WorkPlanes(3))

            objSketchPoints = objSketchBase.SketchPoints
            objSketchLines = objSketchBase.SketchLines

            ' Two grounded points on y = 0 to the left of the origin define the revolve axis;
            ' makeSkizzeBohrung draws x along the shaft and y as radius, so y = 0 is the same line
            ' the profile rotates about.
            objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(-1, 0), False)
            objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(-0.5, 0), False)

            objSketchBase.GeometricConstraints.AddGround(objSketchTGPoints(0))
            objSketchBase.GeometricConstraints.AddGround(objSketchTGPoints(1))
            objSketchTGLine = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))
            ' As construction geometry the axis is not part of any profile, so AddForSolid only
            ' picks up the bore loops.
            objSketchTGLine.Construction = True

            ' Must run before AddForSolid, because the profile is built from the loops this call
            ' draws into the same sketch.
            makeSkizzeBohrung(objSketchBase, xmlDoc)

            ' AddForSolid gathers the closed loops in the sketch, so separate bore regions split
            ' by solid segments end up in one profile.
            objProfile = objSketchBase.Profiles.AddForSolid

            ' A full revolve about the construction line with the cut operation removes the bore
            ' volume from the existing body.
            objRevolves = oCompDef.Features.RevolveFeatures.AddFull(objProfile, objSketchTGLine, PartFeatureOperationEnum.kCutOperation)

#Region "ReleaseComObject"
            ' Each wrapper is released and its variable cleared so Inventor objects are not held
            ' by .NET until garbage collection.
            If oDoc IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oDoc)
                oDoc = Nothing
            End If
            If oCompDef IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oCompDef)
                oCompDef = Nothing
            End If
            If oTG IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oTG)
                oTG = Nothing
            End If
            If objSketchBase IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchBase)
                objSketchBase = Nothing
            End If
            If objSketchLines IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchLines)
                objSketchLines = Nothing
            End If
            If objSketchPoints IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchPoints)
                objSketchPoints = Nothing
            End If
            If objSketchTGLine IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchTGLine)
                objSketchTGLine = Nothing
            End If
            If objProfile IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objProfile)
                objProfile = Nothing
            End If
            If objRevolves IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRevolves)
                objRevolves = Nothing
            End If
            ' The array always exists; only filled slots are released.
            If objSketchTGPoints IsNot Nothing Then
                For i As Integer = 0 To objSketchTGPoints.Length - 1
                    If objSketchTGPoints(i) IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchTGPoints(i))
                        objSketchTGPoints(i) = Nothing
                    End If
                Next
            End If
#End Region
        End If

    End Sub


    ''' <summary>
    ''' Draws the closed half-section of the bore into objBaseSketch, with x along the shaft from 0
    ''' and y as radius. Each segment adds a vertical step where its start radius differs from the
    ''' previous end radius and a bore line when it has a diameter, while solid segments (both
    ''' diameters zero) split the profile into separate loops that axis lines close. Every created
    ''' curve is recorded in xmlDoc by reference key: one HollowSegment per segment, one HollowEnde
    ''' per axis line and one Ursprung for the origin point.
    ''' </summary>
    Sub makeSkizzeBohrung(ByRef objBaseSketch As PlanarSketch, ByRef xmlDoc As XmlDocument)

        Dim oDoc As Document = Nothing
        Dim objSketchPoints As SketchPoints = Nothing
        Dim objSketchLines As SketchLines = Nothing
        Dim objSketchTGPoints(1) As SketchPoint
        Dim oTG As TransientGeometry = Nothing
        ' All profile lines in drawing order; nut is the next free index, and each ReDim Preserve
        ' after an add leaves exactly one empty slot at the end.
        Dim objSketchHlines(0) As SketchLine
        Dim objSketchDimension As DimensionConstraint = Nothing
        Dim rhoHline As SketchLine = Nothing
        Dim param As Parameter = Nothing
        Dim oContext As Integer
        ' GetReferenceKey fills this byte array, and KeyToString turns it into the text written to
        ' XML.
        Dim oKey(0) As Byte
        Dim kurveGroup As XmlElement = Nothing
        Dim kurveID As XmlAttribute = Nothing
        Dim objSketchPoint As SketchPoint = Nothing

        Dim sketchname As String = ""
        Dim PAbschnittstext As String = ""
        Dim dblCX, dblLength, dblEX As Double
        Dim Hollow_Ax, Hollow_Ay As Double
        Dim Hollow_By As Double
        ' x where the latest run of solid segments ended, 0 before any; axis lines that close a
        ' bore loop run back to this x.
        Dim Hollow_xMAX As Double
        Dim nut As Short
        Dim line_nut As Integer
        Dim SegNum As Short

        Dim point2d As Point2d
        Dim dim1 As TwoPointDistanceDimConstraint

        ' hohlNull marks the current segment as solid, hohlNullVorhanden records that any solid
        ' segment was seen.
        Dim hohlNull, hohlNullVorhanden As Boolean

#Region "lines"  'eigentliches Zeichnen 

        oDoc = InvApp.ActiveDocument
        oTG = InvApp.TransientGeometry

        ' rhoLines and rhoSegID are parallel lists of bore lines and their segment IDs;
        ' hohlgeneral collects axis lines in order of increasing x.
        Dim rhoLines(0) As SketchLine
        Dim hohlgeneral(0) As SketchLine
        Dim rhoSegID(0) As Integer
        Dim rhoZaehler As Short
        Dim hohlgeneralZaehler As Short

        objSketchPoints = objBaseSketch.SketchPoints
        objSketchLines = objBaseSketch.SketchLines
        ' Grounded origin point; every horizontal dimension is measured from it and its key is
        ' written as Ursprung.
        objSketchPoint = objSketchPoints.Add(oTG.CreatePoint2d(0, 0), False)
        objBaseSketch.GeometricConstraints.AddGround(objSketchPoint)
        sketchname = objBaseSketch.Name
        ' The sketch name prefixes every dimension parameter name, and Inventor parameter names
        ' cannot contain spaces.
        sketchname = sketchname.Replace(" ", "")
        SegNum = 0
        dblCX = 0
        Hollow_Ax = 0
        nut = 0
        point2d = Nothing
        dim1 = Nothing
        hohlNull = False
        Hollow_xMAX = 0
        hohlNullVorhanden = False
        dblEX = 0
        hohlgeneralZaehler = 0
        rhoZaehler = 0

        ' Finds the largest diameter over all segments to place dimension text above the profile.
        For segIndex As Integer = 0 To shaft.CountHollowSegments - 1
            If shaft.GetHollowSegment(segIndex).SegD1 > dblEX Then
                dblEX = shaft.GetHollowSegment(segIndex).SegD1
            End If
            If shaft.GetHollowSegment(segIndex).SegD2 > dblEX Then
                dblEX = shaft.GetHollowSegment(segIndex).SegD2
            End If
        Next

        ' Starts one unit below the largest radius and rises by 2 per segment, so horizontal
        ' dimension texts stack upward: a largest diameter of 40 gives 40 / 20 - 1 = 1, then 3 for
        ' segment 0 and 5 for segment 1.
        dblEX = (dblEX / 20) - 1
        For SegNum = 0 To shaft.CountHollowSegments - 1
            dblEX += 2
            ' Length / 10 and diameter / 20 give x extents and radii in the API's centimetres,
            ' assuming millimetre shaft values: a 40 mm diameter becomes a radius of 2.
            dblLength = shaft.GetHollowSegment(SegNum).SegLength / 10
            Hollow_Ay = shaft.GetHollowSegment(SegNum).SegD1 / 20
            If shaft.GetHollowSegment(SegNum).SegD1 = shaft.GetHollowSegment(SegNum).SegD2 Then
                Hollow_By = Hollow_Ay
            Else
                Hollow_By = shaft.GetHollowSegment(SegNum).SegD2 / 20
            End If

            ' Each segment appends exactly one HollowSegment: ID is SegID, vID the step line key
            ' and hID the bore line key, each left empty when that line is not drawn.
            kurveGroup = xmlDoc.CreateElement("HollowSegment")
            kurveID = xmlDoc.CreateAttribute("ID")

            kurveID.Value = shaft.GetHollowSegment(SegNum).SegID 'XML
            kurveGroup.SetAttributeNode(kurveID)
            kurveID = xmlDoc.CreateAttribute("vID")


            ' Hollow_Ax holds the previous segment's end radius (0 before the first), so a
            ' vertical step is drawn only where the radius jumps.
            If Hollow_Ax <> Hollow_Ay Then

                objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, Hollow_Ax), False)
                objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, Hollow_Ay), False)

                objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))

                objBaseSketch.GeometricConstraints.AddVertical(objSketchHlines(nut), True)
                ' A new key context is created for every key before the key is converted to text.
                oContext = oDoc.ReferenceKeyManager.CreateKeyContext
                objSketchHlines(nut).GetReferenceKey(oKey, oContext)
                kurveID.Value = oDoc.ReferenceKeyManager.KeyToString(oKey)

                nut += 1
                ReDim Preserve objSketchHlines(nut)
            End If

            kurveGroup.SetAttributeNode(kurveID)

            ' A solid segment draws no bore line; it ends the current loop instead.
            If Hollow_Ay = 0 And Hollow_By = 0 Then
                hohlNull = True
                hohlNullVorhanden = True
            End If

            If hohlNull = False Then

                ' Bore line from start radius to end radius over the segment length: horizontal
                ' for a cylinder, sloped for a cone.
                objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, Hollow_Ay), False)
                objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX + dblLength, Hollow_By), False)

                objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))

                kurveID = xmlDoc.CreateAttribute("hID")
                oContext = oDoc.ReferenceKeyManager.CreateKeyContext
                objSketchHlines(nut).GetReferenceKey(oKey, oContext)
                kurveID.Value = oDoc.ReferenceKeyManager.KeyToString(oKey)
                kurveGroup.SetAttributeNode(kurveID)
                xmlDoc.DocumentElement.AppendChild(kurveGroup)


                ' The arrays grow by one per bore line so they hold no empty slots, unlike
                ' objSketchHlines.
                ReDim Preserve rhoLines(rhoZaehler)
                ReDim Preserve rhoSegID(rhoZaehler)
                rhoLines(rhoZaehler) = objSketchHlines(nut)
                rhoSegID(rhoZaehler) = CInt(shaft.GetHollowSegment(SegNum).SegID)
                rhoZaehler += 1



                'Horizontale Abstandsmaße
                If Hollow_xMAX = dblCX And Hollow_xMAX <> 0 And Hollow_Ax = 0 Then

                    ' When this bore starts exactly where a solid run ended away from x = 0, its
                    ' start x would have no dimension; this one, placed one unit lower to keep
                    ' clear of the end dimension text, is named after the previous segment because
                    ' it marks that segment's end.
                    dblEX -= 1

                    point2d = oTG.CreatePoint2d((objSketchHlines(nut).StartSketchPoint.Geometry.X) / 2, dblEX)
                    dim1 = objBaseSketch.DimensionConstraints.AddTwoPointDistance(objSketchPoint, objSketchHlines(nut).StartSketchPoint, DimensionOrientationEnum.kHorizontalDim, point2d, False)
                    param = dim1.Parameter
                    param.Name = sketchname & "_eA_ID" & shaft.GetHollowSegment(SegNum - 1).SegID & "_l"

                    dblEX += 1
                End If

                ' Every bore line gets a horizontal dimension from the origin to its end point,
                ' named sketch_eA_ID<SegID>_l, with text at half that x.
                point2d = oTG.CreatePoint2d((objSketchHlines(nut).EndSketchPoint.Geometry.X) / 2, dblEX)
                dim1 = objBaseSketch.DimensionConstraints.AddTwoPointDistance(objSketchPoint, objSketchHlines(nut).EndSketchPoint, DimensionOrientationEnum.kHorizontalDim, point2d, False)

                param = dim1.Parameter
                param.Name = sketchname & "_eA_ID" & shaft.GetHollowSegment(SegNum).SegID & "_l"

                nut += 1
                ReDim Preserve objSketchHlines(nut)


            Else

                ' First solid segment after bores and not at x = 0: the step line already went
                ' down to the axis, so an axis line back to the previous solid end closes the
                ' loop.
                If dblCX <> 0 And dblCX <> Hollow_xMAX Then


                    kurveID = xmlDoc.CreateAttribute("hID")
                    kurveGroup.SetAttributeNode(kurveID)
                    xmlDoc.DocumentElement.AppendChild(kurveGroup)


                    ' Runs right to left, from dblCX to Hollow_xMAX, so its start is the loop's
                    ' right end.
                    objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, Hollow_Ay), False)
                    objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(Hollow_xMAX, Hollow_By), False)

                    objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))

                    ReDim Preserve hohlgeneral(hohlgeneralZaehler)

                    hohlgeneral(hohlgeneral.Length - 1) = objSketchHlines(nut)
                    nut += 1
                    hohlgeneralZaehler += 1
                    ReDim Preserve objSketchHlines(nut)


                Else
                    ' Solid at x = 0 or continuing a solid run: no geometry, only the element with
                    ' an empty hID.
                    kurveID = xmlDoc.CreateAttribute("hID")
                    kurveGroup.SetAttributeNode(kurveID)
                    xmlDoc.DocumentElement.AppendChild(kurveGroup)
                End If

            End If

            dblCX += dblLength

            ' The end radius becomes the next segment's start comparison value.
            Hollow_Ax = Hollow_By
            If Hollow_Ay = 0 And Hollow_By = 0 Then
                ' After a solid segment Hollow_xMAX moves to its end, so a following run of solids
                ' keeps pushing it right.
                Hollow_xMAX = dblCX
            End If

            hohlNull = False
        Next

        ' If the shaft ends with a bore, a vertical line drops to the axis; its key is kept for
        ' the last HollowEnde.
        If Hollow_Ax > 0 Then

            objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, Hollow_Ax), False)
            objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, 0), False)

            objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))

            objBaseSketch.GeometricConstraints.AddVertical(objSketchHlines(nut), True)
            oContext = oDoc.ReferenceKeyManager.CreateKeyContext
            objSketchHlines(nut).GetReferenceKey(oKey, oContext)
            PAbschnittstext = oDoc.ReferenceKeyManager.KeyToString(oKey)
            nut += 1
            ReDim Preserve objSketchHlines(nut)
        End If
        ' Without any solid segment the whole bore is one loop, closed by a single axis line from
        ' the end back to the origin.
        If hohlNullVorhanden = False Then
            objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, 0), False)
            objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(0, 0), False)
            objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))
            objBaseSketch.GeometricConstraints.AddHorizontal(objSketchHlines(nut), True)
            ReDim Preserve hohlgeneral(hohlgeneralZaehler)
            hohlgeneral(hohlgeneral.Length - 1) = objSketchHlines(nut)
        Else
            ' Ending on a bore after a solid run needs an axis line back to that run's end.
            If dblCX <> Hollow_xMAX Then
                objSketchTGPoints(0) = objSketchPoints.Add(oTG.CreatePoint2d(dblCX, 0), False)
                objSketchTGPoints(1) = objSketchPoints.Add(oTG.CreatePoint2d(Hollow_xMAX, 0), False)
                objSketchHlines(nut) = objSketchLines.AddByTwoPoints(objSketchTGPoints(0), objSketchTGPoints(1))
                objBaseSketch.GeometricConstraints.AddHorizontal(objSketchHlines(nut), True)
                ReDim Preserve hohlgeneral(hohlgeneralZaehler)
                hohlgeneral(hohlgeneral.Length - 1) = objSketchHlines(nut)
            Else
                ' Ending on a solid segment: the last loop was already closed, so nothing is added
                ' and nut steps back; on every path nut now indexes the last line.
                nut -= 1
            End If
        End If

        line_nut = 0
        For i As Integer = 0 To nut - 1 'koinzident
            If objSketchHlines(i).EndSketchPoint.Geometry.X = objSketchHlines(i + 1).StartSketchPoint.Geometry.X And objSketchHlines(i).EndSketchPoint.Geometry.Y = objSketchHlines(i + 1).StartSketchPoint.Geometry.Y Then

                objSketchHlines(i).EndSketchPoint.Merge(objSketchHlines(i + 1).StartSketchPoint)

            ElseIf objSketchHlines(i).EndSketchPoint.Geometry.X = objSketchHlines(line_nut).StartSketchPoint.Geometry.X And objSketchHlines(i).EndSketchPoint.Geometry.Y = objSketchHlines(line_nut).StartSketchPoint.Geometry.Y Then
                objSketchHlines(i).EndSketchPoint.Merge(objSketchHlines(line_nut).StartSketchPoint)
                line_nut = i + 1
            End If

        Next
        ' Closes the last loop, which the loop above never reaches.
        If objSketchHlines(nut).EndSketchPoint.Geometry.X = objSketchHlines(line_nut).StartSketchPoint.Geometry.X And objSketchHlines(nut).EndSketchPoint.Geometry.Y = objSketchHlines(line_nut).StartSketchPoint.Geometry.Y Then
            objSketchHlines(nut).EndSketchPoint.Merge(objSketchHlines(line_nut).StartSketchPoint)
        End If

        ' Radial dimensions are offsets between an end point and the axis line of its loop; points
        ' on the axis get none.
        For rhoIndex As Integer = 0 To rhoZaehler - 1
            If rhoLines(rhoIndex).StartSketchPoint.Geometry.Y <> 0 Then
                For i As Integer = 0 To hohlgeneral.Length - 1
                    ' Axis lines are ordered by x and start at their loop's right end, so the
                    ' first whose start x is not left of the point belongs to that point's loop.
                    If rhoLines(rhoIndex).StartSketchPoint.Geometry.X <= hohlgeneral(i).StartSketchPoint.Geometry.X Then
                        rhoHline = hohlgeneral(i)
                        Exit For
                    End If
                Next

                point2d = oTG.CreatePoint2d(rhoLines(rhoIndex).StartSketchPoint.Geometry.X, -1)
                objSketchDimension = objBaseSketch.DimensionConstraints.AddOffset(rhoHline, rhoLines(rhoIndex).StartSketchPoint, point2d, False, False)
                param = objSketchDimension.Parameter
                param.Name = sketchname & "_eA_ID" & rhoSegID(rhoIndex) & "_d1"

            End If
            If rhoIndex < rhoZaehler - 1 Then
                ' And binds tighter than Or, so no end dimension is made when the end coincides
                ' with the next bore's start or lies on the axis; a shared point is dimensioned
                ' once, as the next segment's _d1.
                If Not (rhoLines(rhoIndex).EndSketchPoint.Geometry.Y = rhoLines(rhoIndex + 1).StartSketchPoint.Geometry.Y And rhoLines(rhoIndex).EndSketchPoint.Geometry.X = rhoLines(rhoIndex + 1).StartSketchPoint.Geometry.X Or rhoLines(rhoIndex).EndSketchPoint.Geometry.Y = 0) Then
                    For i As Integer = 0 To hohlgeneral.Length - 1
                        If rhoLines(rhoIndex).EndSketchPoint.Geometry.X <= hohlgeneral(i).StartSketchPoint.Geometry.X Then
                            rhoHline = hohlgeneral(i)
                            Exit For
                        End If
                    Next

                    ' Placed lower and shifted left so it does not overlap a _d1 text at the same
                    ' x.
                    point2d = oTG.CreatePoint2d(rhoLines(rhoIndex).EndSketchPoint.Geometry.X - 1, -2)
                    objSketchDimension = objBaseSketch.DimensionConstraints.AddOffset(rhoHline, rhoLines(rhoIndex).EndSketchPoint, point2d, False, False)
                    param = objSketchDimension.Parameter
                    param.Name = sketchname & "_eA_ID" & rhoSegID(rhoIndex) & "_d2"

                End If
            ElseIf rhoLines(rhoIndex).EndSketchPoint.Geometry.Y <> 0 Then

                ' The last bore line has no successor, so its end gets _d2 whenever it lies off
                ' the axis.
                For i As Integer = 0 To hohlgeneral.Length - 1
                    If rhoLines(rhoIndex).EndSketchPoint.Geometry.X <= hohlgeneral(i).StartSketchPoint.Geometry.X Then
                        rhoHline = hohlgeneral(i)
                        Exit For
                    End If
                Next

                point2d = oTG.CreatePoint2d(rhoLines(rhoIndex).EndSketchPoint.Geometry.X, -1)
                objSketchDimension = objBaseSketch.DimensionConstraints.AddOffset(rhoHline, rhoLines(rhoIndex).EndSketchPoint, point2d, False, False)
                param = objSketchDimension.Parameter
                param.Name = sketchname & "_eA_ID" & rhoSegID(rhoIndex) & "_d2"
            End If
        Next

        ' One HollowEnde per axis line, with its index as ID and the line key as hID.
        For i As Integer = 0 To hohlgeneral.Length - 1

            kurveGroup = xmlDoc.CreateElement("HollowEnde")
            kurveID = xmlDoc.CreateAttribute("ID")
            kurveID.Value = i
            kurveGroup.SetAttributeNode(kurveID)
            kurveID = xmlDoc.CreateAttribute("vID")
            ' Only the last axis line gets the key of the closing vertical line as vID; the others
            ' keep an empty vID.
            If i = hohlgeneral.Length - 1 And PAbschnittstext.Equals("") = False Then
                kurveID.Value = PAbschnittstext
            End If
            kurveGroup.SetAttributeNode(kurveID)

            kurveID = xmlDoc.CreateAttribute("hID")
            oContext = oDoc.ReferenceKeyManager.CreateKeyContext
            hohlgeneral(i).GetReferenceKey(oKey, oContext)
            kurveID.Value = oDoc.ReferenceKeyManager.KeyToString(oKey)
            kurveGroup.SetAttributeNode(kurveID)

            xmlDoc.DocumentElement.AppendChild(kurveGroup)

        Next
        ' Making all axis lines collinear with the first and grounding it fixes them all on y = 0,
        ' the line the revolve axis lies on.
        For i As Integer = 1 To hohlgeneral.Length - 1
            objBaseSketch.GeometricConstraints.AddCollinear(hohlgeneral(0), hohlgeneral(i), True, True)
        Next
        objBaseSketch.GeometricConstraints.AddGround(hohlgeneral(0))
        ' Ties a profile that starts at x = 0 to the grounded origin point.
        If objSketchHlines(0).StartSketchPoint.Geometry.X = 0 Then
            objBaseSketch.GeometricConstraints.AddCoincident(objSketchPoint, objSketchHlines(0).StartSketchPoint)
        End If

        ' The origin point's key lets later code find the sketch origin.
        kurveGroup = xmlDoc.CreateElement("Ursprung")
        kurveID = xmlDoc.CreateAttribute("ID")
        oContext = oDoc.ReferenceKeyManager.CreateKeyContext
        objSketchPoint.GetReferenceKey(oKey, oContext)
        kurveID.Value = oDoc.ReferenceKeyManager.KeyToString(oKey)
        kurveGroup.SetAttributeNode(kurveID)
        xmlDoc.DocumentElement.AppendChild(kurveGroup)

#End Region

#Region "ReleaseComObject"

        ' Releases every wrapper and clears its variable so Inventor objects are not held until
        ' garbage collection.
        If oDoc IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDoc)
            oDoc = Nothing
        End If
        If objSketchPoints IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchPoints)
            objSketchPoints = Nothing
        End If
        If objSketchLines IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchLines)
            objSketchLines = Nothing
        End If
        If oTG IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oTG)
            oTG = Nothing
        End If
        If objSketchPoint IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchPoint)
            objSketchPoint = Nothing
        End If
        If point2d IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(point2d)
            point2d = Nothing
        End If
        If dim1 IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(dim1)
            dim1 = Nothing
        End If
        If param IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(param)
            param = Nothing
        End If
        If objSketchDimension IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchDimension)
            objSketchDimension = Nothing
        End If
        If rhoHline IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rhoHline)
            rhoHline = Nothing
        End If
        If objSketchTGPoints IsNot Nothing Then
            For i As Integer = 0 To objSketchTGPoints.Length - 1
                If objSketchTGPoints(i) IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchTGPoints(i))
                    objSketchTGPoints(i) = Nothing
                End If
            Next
        End If
        ' Covers every slot, including the trailing empty one, which the null check skips.
        If objSketchHlines IsNot Nothing Then
            For i As Integer = 0 To objSketchHlines.Length - 1
                If objSketchHlines(i) IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchHlines(i))
                    objSketchHlines(i) = Nothing
                End If
            Next
        End If
        If rhoLines IsNot Nothing Then
            For i As Integer = 0 To rhoLines.Length - 1
                If rhoLines(i) IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(rhoLines(i))
                    rhoLines(i) = Nothing
                End If
            Next
        End If
        If hohlgeneral IsNot Nothing Then
            For i As Integer = 0 To hohlgeneral.Length - 1
                If hohlgeneral(i) IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(hohlgeneral(i))
                    hohlgeneral(i) = Nothing
                End If
            Next
        End If

#End Region

    End Sub

End Module
