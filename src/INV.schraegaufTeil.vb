' Cuts one tooth gap into an Inventor part, either as a single coil cut or, when a run-in or
' run-out is requested, as sweep cuts whose path and guide rail are 3D splines. The Sub takes its
' gear data and run-out settings (gear, auslaufAnfang, auslaufEnde, auslauf1, auslauf2,
' fraeserRadius, InvApp) from outside its own declarations, and it writes fraeserRadius back to
' zero when there is no run-out at the end. For each sweep, a SpiralberechnungAnfang or
' SpiralberechnungEnde routine first fills pointarray. Those rows are shifted onto a point taken
' from the tooth sketch, thinned according to gear.b or fraeserRadius, and fitted into splines:
' the spline from the Fuss routine becomes the sweep path and the one from the Kopf routine
' becomes the guide rail. Orientation is read once from oFace into ind1 and zFakS and handed to
' all four point calculations, each created feature is appended to oGearFeatures, and the Sub ends
' by releasing the COM references held in its locals.
Imports Inventor
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Module INV
    ''' <summary>
    ''' objZahnSketch must already hold a profile that AddForSolid accepts, because the coil and
    ''' every sweep take their profile from it. oaxis is used only by the coil branch. rootX and
    ''' rootY are added to the two in-plane coordinates of every spline point. objZahn returns the
    ''' last feature made to the caller, which is either the coil or the main sweep. None of the
    ''' other ByRef arguments is reassigned inside the Sub.
    ''' </summary>
    Public Sub schraegaufTeil(ByRef objCompDef As PartComponentDefinition, ByRef objTG As TransientGeometry, _
                                     ByRef oGearFeatures As ObjectCollection, ByRef objZahnSketch As PlanarSketch, _
                                     ByRef oFace As Object, ByRef objZahn As Object, ByRef oaxis As Object, ByRef rootX As Double, ByRef rootY As Double)

        ' Set at the start for the coil branch. The sweep branches overwrite it with a fresh
        ' profile taken after sketch points have been added, and the cleanup at the end releases
        ' only the most recent one.
        Dim objProfile As Profile = Nothing
        Dim a As Integer
        Dim b As Boolean
        Dim c As Double
        Dim d As Double
        Dim e As Double = 0
        Dim objSketchPoints As SketchPoints = Nothing


        Dim objReferencePoints As ObjectCollection = Nothing
        Dim objAuslaufPoints As ObjectCollection = Nothing
        ' Has two slots, but only index 0 is ever set. Each new sketch point replaces the
        ' reference to the previous one, so the cleanup releases only the last point added.
        Dim objProfilePoint(1) As SketchPoint


        Dim objSketchBis As Sketch3D = Nothing
        Dim objSketchKopf As Sketch3D = Nothing
        Dim objSketchFuss As Sketch3D = Nothing
        Dim objSketchEE As Sketch3D = Nothing


        Dim objSweep As Object = Nothing
        Dim objCurrentPoint As SketchPoint3D = Nothing
        Dim objRefPoints As ObjectCollection = Nothing
        Dim objAuslaufRefPoints As ObjectCollection = Nothing
        ' Holds the transient points of one spline at a time. Each ReDim without Preserve discards
        ' the previous batch, so after the last spline is built it contains only that spline's
        ' points.
        Dim ObjPointArray(0) As Object
        Dim KreisSpline As SketchSpline3D = Nothing
        Dim bisSpline As SketchSpline3D = Nothing
        Dim auslaufSpline As SketchSpline3D = Nothing
        Dim auslaufKopfSpline As SketchSpline3D = Nothing
        Dim objPath As Path = Nothing
        Dim objGuide As Path = Nothing
        Dim vectProf As Inventor.Point2d = Nothing
        ' Handed to each Spiralberechnung call. Afterwards the code reads it as Length / 3 rows of
        ' three coordinates, with columns 0, 1 and 2 going to CreatePoint as x, y and z.
        Dim pointarray(0, 0) As Double
        Dim zFakS As Double
        ' Axis permutation passed to all four Spiralberechnung calls. ind1(0) also decides, in the
        ' offset loops, which column takes the included point's own coordinate while the other two
        ' columns take rootX and rootY.
        Dim ind1(2) As Integer
        Dim kreisAnzahl As Double
        Dim helPitch As Double
        Dim schraegungsrichtung As Boolean
        Dim schleife As Integer
        Dim x As Double
        Dim y As Double
        Dim kopfRadius As Double

        ' The defaults (2,0,1) with zFakS = -1 and b = True match the z-axis case with a positive
        ' normal. They stay in force when oFace is Nothing, is neither a Face nor a WorkPlane, or
        ' has a normal that is not exactly axis-aligned.
        ind1(0) = 2
        ind1(1) = 0
        ind1(2) = 1
        zFakS = -1
        ' helPitch = gear.p_x / 10 × |gear.z|. For example, p_x = 12 and z = 20 give helPitch =
        ' 24. A zero z makes helPitch zero, and c in the coil branch then becomes infinite.
        helPitch = (gear.p_x / 10) * Math.Abs(gear.z)
        ' This first profile is taken before any points are added to objZahnSketch. It is used
        ' only by the coil call.
        objProfile = objZahnSketch.Profiles.AddForSolid


        ' Filled into one of the coil call's Boolean arguments. In the sweep branches it is set
        ' here but never read.
        b = True

        ' oFace is typed Object, so Geometry, Plane and IsParamReversed are resolved late-bound at
        ' run time. A Face is judged by its surface normal together with IsParamReversed, and a
        ' WorkPlane by its plane normal alone.
        If TypeOf (oFace) Is Face Then

            ' The test is an exact equality with 1, so only a normal lying exactly along an axis
            ' is recognised. For a unit normal at most one of the three blocks can match, so the
            ' later blocks never override an earlier one.
            If Math.Abs(oFace.Geometry.Normal.x) = 1 Then


                ind1(0) = 0
                ind1(1) = 1
                ind1(2) = 2

                ' The Abs test repeats the outer condition, so only IsParamReversed decides here.
                ' When the parameters are not reversed, b is True and zFakS is the negated
                ' component, so +1 gives -1. When they are reversed, b is False and zFakS is the
                ' component itself, so +1 gives +1.
                If Math.Abs(oFace.Geometry.Normal.x) = 1 And Not oFace.IsParamReversed Then
                    b = True
                    zFakS = oFace.Geometry.Normal.x * -1

                Else
                    b = False
                    zFakS = oFace.Geometry.Normal.x
                End If


            End If
            ' Y-aligned normal: the same sign rules apply, with the permutation (1,2,0).
            If Math.Abs(oFace.Geometry.Normal.y) = 1 Then

                ind1(0) = 1
                ind1(1) = 2
                ind1(2) = 0

                If Math.Abs(oFace.Geometry.Normal.y) = 1 And Not oFace.IsParamReversed Then
                    b = True
                    zFakS = oFace.Geometry.Normal.y * -1

                Else

                    b = False
                    zFakS = oFace.Geometry.Normal.y
                End If


            End If
            ' Z-aligned normal: the same sign rules apply, with the permutation (2,0,1), which is
            ' also the default.
            If Math.Abs(oFace.Geometry.Normal.z) = 1 Then

                ind1(0) = 2
                ind1(1) = 0
                ind1(2) = 1

                If Math.Abs(oFace.Geometry.Normal.z) = 1 And Not oFace.IsParamReversed Then

                    b = True
                    zFakS = oFace.Geometry.Normal.z * -1

                Else

                    b = False
                    zFakS = oFace.Geometry.Normal.z
                End If

            End If


        ElseIf TypeOf (oFace) Is WorkPlane Then

            ' For a work plane only the sign of the normal component is used. +1 gives b True and
            ' zFakS -1, and -1 gives b False and zFakS +1. The same mapping is repeated for y at
            ' the y block and for z at the z block.
            If Math.Abs(oFace.Plane.Normal.x) = 1 Then

                ind1(0) = 0
                ind1(1) = 1
                ind1(2) = 2

                If oFace.Plane.Normal.x = 1 Then
                    b = True
                    zFakS = -1
                ElseIf oFace.Plane.Normal.x = -1 Then
                    b = False
                    zFakS = 1
                End If


            End If
            If Math.Abs(oFace.Plane.Normal.y) = 1 Then

                ind1(0) = 1
                ind1(1) = 2
                ind1(2) = 0

                If oFace.Plane.Normal.y = 1 Then
                    b = True
                    zFakS = -1
                ElseIf oFace.Plane.Normal.y = -1 Then
                    b = False
                    zFakS = 1
                End If


            End If
            If Math.Abs(oFace.Plane.Normal.z) = 1 Then

                ind1(0) = 2
                ind1(1) = 0
                ind1(2) = 1

                If oFace.Plane.Normal.z = 1 Then
                    b = True
                    zFakS = -1
                ElseIf oFace.Plane.Normal.z = -1 Then
                    b = False
                    zFakS = 1
                End If
            End If
        End If


        ' With neither run-out, the gap is one coil cut of c turns over height d. For example, b =
        ' 30 and helPitch = 24 give d = 3 and c = 3 / 24 = 0.125 turns.
        If Not auslaufAnfang And Not auslaufEnde Then
            'kein Auslauf
            c = (gear.b / 10) / helPitch
            d = gear.b / 10
            ' The second = is a comparison, not an assignment. While the local is still False,
            ' False = Not gear.schraegungsrichtung is True exactly when gear.schraegungsrichtung
            ' is True, so the local ends up equal to gear.schraegungsrichtung.
            schraegungsrichtung = schraegungsrichtung = Not gear.schraegungsrichtung
            ' Cuts the gap as a coil of c turns over height d around oaxis. b and
            ' schraegungsrichtung fill the two Boolean arguments that follow the operation.
            objZahn = objCompDef.Features.CoilFeatures.AddByRevolutionAndHeight(objProfile, oaxis, c, d, PartFeatureOperationEnum.kCutOperation, b, schraegungsrichtung)
            Call oGearFeatures.Add(objZahn)
        Else

            ' Sweep branch, reached when either run-out flag is set. The optional run-in sweep is
            ' built first, and the main sweep over the full width follows in every case, so a
            ' run-in on its own still produces two cut features.
            objSketchPoints = objZahnSketch.SketchPoints

            ' The run-in sweep is built only if a run-in length or a cutter radius is positive.
            ' With auslaufAnfang set but both values zero or less, the code goes straight to the
            ' main sweep.
            If auslaufAnfang And (auslauf1 > 0 Or fraeserRadius > 0) Then

                ' The 2D anchor point is StartKonstruierteEvolvente when tool_index is 2,
                ' otherwise the middle entry of FUarray. FUlength / 2 is a Double and is rounded
                ' half-to-even when used as an index: 7 gives 3.5, which picks element 4, and 5
                ' gives 2.5, which picks element 2.
                If gear.tool_index = 2 Then
                    x = gear.StartKonstruierteEvolvente.x / 10
                    y = gear.StartKonstruierteEvolvente.y / 10
                Else
                    x = (gear.FUarray(gear.FUlength / 2).x / 10)
                    y = (gear.FUarray(gear.FUlength / 2).y / 10)
                End If


                ' Receives the anchor's y, helPitch, the cutter radius, the hand from gear,
                ' auslauf1 as the length and the negated zFakS. The two run-in calls get zFakS
                ' negated, while the two end calls further down get it unchanged.
                Call SpiralberechnungAnfangFuss(y, helPitch, fraeserRadius, gear.schraegungsrichtung, pointarray, auslauf1, zFakS * -1, ind1)
                vectProf = objTG.CreatePoint2d(x, y)

                ' Adds the anchor to the tooth sketch so that it can be included into a 3D sketch.
                ' The included point's Geometry then supplies the model coordinate along the face
                ' normal.
                objProfilePoint(0) = objSketchPoints.Add(vectProf, True)


                ' Each spline family gets its own new 3D sketch. This one holds the Fuss path of
                ' the run-in.
                objSketchFuss = objCompDef.Sketches3D.Add


                objCurrentPoint = objSketchFuss.Include(objProfilePoint(0))
                objCurrentPoint.Construction = True

                ' Shifts every row into model space. The column picked by ind1(0) gets the
                ' included point's coordinate on that axis, and the other two columns get rootX
                ' and rootY. For example, with ind1(0) = 2, a row of (0.1, 0.2, 0.5), rootX = 0.3,
                ' rootY = -0.4 and a point z of 1.0, the row becomes (0.4, -0.2, 1.5).
                For kreisAnzahl = 0 To ((pointarray.Length / 3) - 1)

                    If (ind1(0) = 0) Then

                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + objCurrentPoint.Geometry.x)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootX)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 1) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + objCurrentPoint.Geometry.y)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 2) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootY)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + objCurrentPoint.Geometry.z)
                    End If

                Next kreisAnzahl

                ' With a positive run-in length, the first spline runs over rows 0 to schleife. If
                ' a cutter radius is also set, a second spline continues from row schleife to the
                ' end of the array.
                If auslauf1 > 0 Then

                    objReferencePoints = InvApp.TransientObjects.CreateObjectCollection()
                    ' Converts the run-in length into a row count. For example, auslauf1 = 1.5
                    ' gives schleife = 15, so rows 0 to 15 give 16 points.
                    schleife = Convert.ToInt32(Math.Floor(auslauf1 * 10))

                    ReDim ObjPointArray(schleife)

                    For kreisAnzahl = 0 To schleife
                        ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                        objReferencePoints.Add(ObjPointArray(kreisAnzahl))

                    Next kreisAnzahl

                    ' The spline is created with sweet fitting and then switched to the ACAD fit
                    ' method. Every spline in this Sub follows the same two steps.
                    KreisSpline = objSketchFuss.SketchSplines3D.Add(objReferencePoints, SplineFitMethodEnum.kSweetSplineFit)
                    KreisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit

                    If fraeserRadius > 0 Then
                        objAuslaufPoints = InvApp.TransientObjects.CreateObjectCollection()
                        ' The three tiers thin the run-out rows by cutter radius. Up to 100 (in
                        ' units of fraeserRadius * 10) every row is used, up to 500 every second
                        ' row, and above that every tenth row; the last two tiers always end with
                        ' the array's final row.
                        If fraeserRadius * 10 <= 100 Then
                            ' Allocates one slot per row from schleife to the last row. For
                            ' example, 40 rows with schleife = 15 give 25 points, rows 15 to 39.
                            ' Row schleife is the same row that ends KreisSpline, so both splines
                            ' share that point.
                            ReDim ObjPointArray((pointarray.Length / 3) - 1 - schleife)

                            For kreisAnzahl = schleife To (pointarray.Length / 3) - 1

                                ObjPointArray(kreisAnzahl - schleife) = (objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2)))
                                objAuslaufPoints.Add(ObjPointArray(kreisAnzahl - schleife))

                            Next kreisAnzahl

                        ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                            Dim zaehler As Short = 0
                            Dim counter10 As Short

                            ' For example, fraeserRadius = 20 gives a = Floor(100.5) - 1 = 99. The
                            ' loop takes rows schleife, schleife+2, up to schleife+196, which is
                            ' 99 points, and the final row becomes point 99, for 100 points in
                            ' total.
                            a = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                            ReDim ObjPointArray(a)

                            For counter10 = 0 To a - 1

                                ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                                objAuslaufPoints.Add(ObjPointArray(counter10))
                                zaehler += 2

                            Next counter10

                            ' Appending the array's final row makes the spline end at the last
                            ' computed point, whatever the stride left over.
                            ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                            objAuslaufPoints.Add(ObjPointArray(a))

                        Else


                            ' One point is taken per whole radius unit, plus one when there is a
                            ' fractional tenth. For example, fraeserRadius = 60 gives a = 59, that
                            ' is 59 points every tenth row plus the final row. With 60.5, 605 Mod
                            ' 10 = 5, so a becomes 60.
                            a = (Math.Floor((fraeserRadius)) - 1)
                            If fraeserRadius * 10 Mod 10 <> 0 Then
                                a += 1
                            End If
                            ReDim ObjPointArray(a)

                            Dim zaehler As Short = 0
                            Dim counter10 As Short

                            For counter10 = 0 To a - 1

                                ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                                objAuslaufPoints.Add(ObjPointArray(counter10))
                                zaehler += 10

                            Next counter10

                            ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                            objAuslaufPoints.Add(ObjPointArray(a))

                        End If

                        ' The run-out spline lives in the same 3D sketch as KreisSpline, so the
                        ' two can be joined and constrained to each other.
                        auslaufSpline = objSketchFuss.SketchSplines3D.Add(objAuslaufPoints, SplineFitMethodEnum.kSweetSplineFit)
                        auslaufSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit
                        ' Merges the run-in end with the run-out start into one sketch point. The
                        ' tangent constraint then makes the curve pass smoothly through that
                        ' joint, giving one continuous path.
                        KreisSpline.EndSketchPoint.ConnectTo(auslaufSpline.StartSketchPoint)
                        objSketchFuss.GeometricConstraints3D.AddTangent(auslaufSpline, KreisSpline)


                    End If
                Else

                    ' Reached when auslauf1 is not positive but fraeserRadius is. A single spline
                    ' is built from row 0, using the same three radius tiers as the run-out but
                    ' without the schleife offset.
                    Dim elements As Integer

                    objReferencePoints = InvApp.TransientObjects.CreateObjectCollection()
                    If fraeserRadius * 10 <= 100 Then
                        ReDim ObjPointArray(pointarray.Length / 3 - 1)

                        For kreisAnzahl = 0 To (pointarray.Length / 3) - 1

                            ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                            objReferencePoints.Add(ObjPointArray(kreisAnzahl))

                        Next kreisAnzahl

                    ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then


                        ' For example, fraeserRadius = 20 gives elements = 99. Rows 0, 2, up to
                        ' 196 are taken, and then the final row.
                        elements = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                        ReDim ObjPointArray(elements)

                        Dim zaehler As Short = 0
                        Dim counter10 As Short

                        For counter10 = 0 To elements - 1

                            ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                            objReferencePoints.Add(ObjPointArray(counter10))
                            zaehler += 2

                        Next counter10

                        ObjPointArray(elements) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                        objReferencePoints.Add(ObjPointArray(elements))

                    Else


                        ' The same count rule as the top run-out tier: fraeserRadius = 60 gives 59
                        ' points every tenth row from row 0, plus the final row.
                        elements = (Math.Floor((fraeserRadius)) - 1)
                        If fraeserRadius * 10 Mod 10 <> 0 Then
                            elements += 1
                        End If
                        ReDim ObjPointArray(elements)

                        Dim zaehler As Short = 0
                        Dim counter10 As Short

                        For counter10 = 0 To elements - 1

                            ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                            objReferencePoints.Add(ObjPointArray(counter10))
                            zaehler += 10

                        Next counter10

                        ObjPointArray(elements) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                        objReferencePoints.Add(ObjPointArray(elements))

                    End If
                    KreisSpline = objSketchFuss.SketchSplines3D.Add(objReferencePoints, SplineFitMethodEnum.kSweetSplineFit)
                    KreisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit

                End If


                ' Adds the user offset scaled by 1/1000 before taking the magnitude and dividing
                ' by 20. For example, d_a = 60 and A_da_userDefined = 500 give 60.5 / 20 = 3.025.
                kopfRadius = Math.Abs(gear.d_a + (gear.A_da_userDefined / 1000))
                kopfRadius /= 20

                ' e is the cutter radius reduced by the radial gap between kopfRadius and the
                ' anchor's y. For example, with fraeserRadius = 2, kopfRadius = 3.025 and y = 2.5,
                ' e = 2 - 0.525 = 1.475.
                If gear.z > 0 Then

                    If gear.tool_index = 2 Then
                        e = fraeserRadius - ((kopfRadius) - (gear.StartKonstruierteEvolvente.y / 10))
                    Else
                        e = fraeserRadius - ((kopfRadius) - (((gear.FUarray(gear.FUlength / 2).y) / 10)))
                    End If
                Else
                    ' For z of zero or less, the gap is measured from |y|. With y = -3.5, e = 2 -
                    ' (3.5 - 3.025) = 1.525.
                    If gear.tool_index = 2 Then
                        e = fraeserRadius - ((Math.Abs(gear.StartKonstruierteEvolvente.y / 10)) - kopfRadius)
                    Else
                        e = fraeserRadius - ((Math.Abs(((gear.FUarray(gear.FUlength / 2).y) / 10))) - kopfRadius)
                    End If
                    ' Negated for every z that is not positive, including z = 0. The end section
                    ' instead recomputes kopfRadius and negates it only for z < 0.
                    kopfRadius *= -1

                End If

                ' Uses the same helPitch, auslauf1, sign factor and ind1 as the root path; only the
                ' radius value and the cutter radius passed differ.
                Call SpiralberechnungAnfangKopf(kopfRadius, helPitch, e, gear.schraegungsrichtung, pointarray, auslauf1, zFakS * -1, ind1)

                ' The anchor is recomputed exactly as for the Fuss path, so both 3D sketches start
                ' from the same (x, y).
                If gear.tool_index = 2 Then
                    x = gear.StartKonstruierteEvolvente.x / 10
                    y = gear.StartKonstruierteEvolvente.y / 10
                Else
                    x = (gear.FUarray(gear.FUlength / 2).x / 10)
                    y = (gear.FUarray(gear.FUlength / 2).y / 10)
                End If

                vectProf = objTG.CreatePoint2d(x, y)

                ' A second sketch point is added at the same position so the Kopf sketch can
                ' include its own copy. objProfilePoint(0) now refers to this new point.
                objProfilePoint(0) = objSketchPoints.Add(vectProf, True)


                objSketchKopf = objCompDef.Sketches3D.Add


                objCurrentPoint = objSketchKopf.Include(objProfilePoint(0))
                objCurrentPoint.Construction = True

                For kreisAnzahl = 0 To ((pointarray.Length / 3) - 1)


                    If (ind1(0) = 0) Then

                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + objCurrentPoint.Geometry.x)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootX)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 1) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + objCurrentPoint.Geometry.y)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 2) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootY)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + objCurrentPoint.Geometry.z)
                    End If
                Next kreisAnzahl


                ' The guide rail is sampled exactly like the path: rows 0 to schleife, then an
                ' optional run-out continuation thinned by cutter radius.
                If auslauf1 > 0 Then

                    schleife = Convert.ToInt32(Math.Floor(auslauf1 * 10))

                    objRefPoints = InvApp.TransientObjects.CreateObjectCollection()
                    ReDim ObjPointArray(schleife)

                    For kreisAnzahl = 0 To schleife
                        ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                        objRefPoints.Add(ObjPointArray(kreisAnzahl))
                    Next kreisAnzahl

                    bisSpline = objSketchKopf.SketchSplines3D.Add(objRefPoints, SplineFitMethodEnum.kSweetSplineFit)
                    bisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit


                    ' The tiers, counts and final-row rule match the run-out of the Fuss path, now
                    ' applied to the rows from the Kopf routine.
                    If fraeserRadius > 0 Then
                        objAuslaufRefPoints = InvApp.TransientObjects.CreateObjectCollection()

                        If fraeserRadius * 10 <= 100 Then
                            ReDim ObjPointArray((pointarray.Length / 3) - 1 - schleife)

                            For kreisAnzahl = schleife To (pointarray.Length / 3) - 1

                                ObjPointArray(kreisAnzahl - schleife) = (objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2)))
                                objAuslaufRefPoints.Add(ObjPointArray(kreisAnzahl - schleife))
                            Next kreisAnzahl

                        ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then
                            Dim zaehler As Short = 0
                            Dim counter100 As Short

                            a = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                            ReDim ObjPointArray(a)

                            For counter100 = 0 To a - 1

                                ObjPointArray(counter100) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                                objAuslaufRefPoints.Add(ObjPointArray(counter100))
                                zaehler += 2

                            Next counter100

                            ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                            objAuslaufRefPoints.Add(ObjPointArray(a))

                        Else

                            a = (Math.Floor((fraeserRadius)) - 1)
                            If fraeserRadius * 10 Mod 10 <> 0 Then
                                a += 1
                            End If
                            ReDim ObjPointArray(a)

                            Dim zaehler As Short = 0
                            Dim counter100 As Short

                            For counter100 = 0 To a - 1

                                ObjPointArray(counter100) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                                objAuslaufRefPoints.Add(ObjPointArray(counter100))
                                zaehler += 10

                            Next counter100

                            ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                            objAuslaufRefPoints.Add(ObjPointArray(a))
                        End If

                        auslaufKopfSpline = objSketchKopf.SketchSplines3D.Add(objAuslaufRefPoints, SplineFitMethodEnum.kSweetSplineFit)
                        auslaufKopfSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit
                        ' Joins and tangent-constrains the guide's run-in and run-out, in the same
                        ' way as the path.
                        bisSpline.EndSketchPoint.ConnectTo(auslaufKopfSpline.StartSketchPoint)
                        objSketchKopf.GeometricConstraints3D.AddTangent(bisSpline, auslaufKopfSpline)
                    End If
                Else
                    ' The single-spline case for a cutter radius without a run-in length,
                    ' mirroring the Fuss branch above.
                    Dim elements As Integer

                    objRefPoints = InvApp.TransientObjects.CreateObjectCollection()


                    If fraeserRadius * 10 <= 100 Then
                        ReDim ObjPointArray(pointarray.Length / 3 - 1)

                        For kreisAnzahl = 0 To (pointarray.Length / 3) - 1

                            ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                            objRefPoints.Add(ObjPointArray(kreisAnzahl))
                        Next kreisAnzahl


                    ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then


                        elements = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                        ReDim ObjPointArray(elements)

                        Dim zaehler As Short = 0
                        Dim counter10 As Short

                        For counter10 = 0 To elements - 1

                            ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                            objRefPoints.Add(ObjPointArray(counter10))
                            zaehler += 2

                        Next counter10

                        ObjPointArray(elements) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                        objRefPoints.Add(ObjPointArray(elements))

                    Else

                        elements = (Math.Floor((fraeserRadius)) - 1)
                        If fraeserRadius * 10 Mod 10 <> 0 Then
                            elements += 1
                        End If
                        ReDim ObjPointArray(elements)

                        Dim zaehler As Short = 0
                        Dim counter10 As Short

                        For counter10 = 0 To elements - 1

                            ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                            objRefPoints.Add(ObjPointArray(counter10))
                            zaehler += 10

                        Next counter10

                        ObjPointArray(elements) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                        objRefPoints.Add(ObjPointArray(elements))

                    End If
                    bisSpline = objSketchKopf.SketchSplines3D.Add(objRefPoints, SplineFitMethodEnum.kSweetSplineFit)
                    bisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit

                End If

                ' The Fuss spline becomes the sweep path and the Kopf spline the guide rail. Only
                ' the last spline created in each sketch is referenced, so when a run-out spline
                ' exists, CreatePath is given the first spline of the joined pair.
                objPath = objCompDef.Features.CreatePath(KreisSpline)
                objGuide = objCompDef.Features.CreatePath(bisSpline)
                ' A fresh profile is taken from the tooth sketch, which now contains the anchor
                ' points added above.
                objProfile = objZahnSketch.Profiles.AddForSolid
                ' Run-in cut with no profile scaling. The feature is kept only in objSweep and
                ' oGearFeatures, not returned through objZahn.
                objSweep = objCompDef.Features.SweepFeatures.AddUsingPathAndGuideRail(objProfile, objPath, objGuide, PartFeatureOperationEnum.kCutOperation, SweepProfileScalingEnum.kNoProfileScaling)


                Call oGearFeatures.Add(objSweep)

            End If

            ' The main sweep always covers the face width. With auslaufEnde it is extended by
            ' auslauf2; for example, b = 30 and auslauf2 = 0.5 give d = 3.5.
            If auslaufEnde Then
                d = gear.b / 10 + auslauf2
            Else
                ' fraeserRadius is not declared in this Sub, so zeroing it here also affects any
                ' later code that reads it. It also switches off both run-out splines of the main
                ' sweep.
                fraeserRadius = 0
                d = gear.b / 10
            End If

            If gear.tool_index = 2 Then
                x = gear.StartKonstruierteEvolvente.x / 10
                y = gear.StartKonstruierteEvolvente.y / 10
            Else
                x = (gear.FUarray(gear.FUlength / 2).x / 10)
                y = (gear.FUarray(gear.FUlength / 2).y / 10)
            End If

            ' Receives the full length d and the unnegated zFakS. Apart from those two values, the
            ' arguments are the same as in the run-in call.
            Call SpiralberechnungEndeFuss(y, helPitch, fraeserRadius, gear.schraegungsrichtung, pointarray, d, zFakS, ind1)
            vectProf = objTG.CreatePoint2d(x, y)

            objProfilePoint(0) = objSketchPoints.Add(vectProf, True)


            objSketchEE = objCompDef.Sketches3D.Add
            objCurrentPoint = objSketchEE.Include(objProfilePoint(0))
            objCurrentPoint.Construction = True

            ' Unlike in the run-in blocks, the model-space offset is applied only when oFace is
            ' set. With Nothing, the rows are used exactly as the routine returned them.
            If Not oFace Is Nothing Then

                For kreisAnzahl = 0 To ((pointarray.Length / 3) - 1)

                    If (ind1(0) = 0) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + objCurrentPoint.Geometry.x)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootX)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 1) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + objCurrentPoint.Geometry.y)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 2) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootY)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + objCurrentPoint.Geometry.z)
                    End If
                Next kreisAnzahl
            End If

            objReferencePoints = InvApp.TransientObjects.CreateObjectCollection()

            ' For example, d = 3.5 gives schleife = 35. This value is also where the run-out
            ' spline starts.
            schleife = Convert.ToInt32(Math.Floor((d * 10)))


            ' The main path is thinned by face width, not by cutter radius. For b up to 50, every
            ' row from 0 to schleife is used; with b = 30 and d = 3.5, that is rows 0 to 35,
            ' giving 36 points.
            If gear.b <= 50 Then
                ReDim ObjPointArray(schleife)

                For kreisAnzahl = 0 To schleife
                    ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                    objReferencePoints.Add(ObjPointArray(kreisAnzahl))
                Next kreisAnzahl


            ElseIf gear.b > 50 And gear.b <= 100 Then

                Dim zaehler As Short = 0
                Dim counter10 As Short

                ' For example, b = 80 with no run-out gives d = 8 and a = Floor(40.5) - 1 = 39.
                ' Rows 0, 2, up to 76 are taken, then the array's final row.
                a = (Math.Floor((d * 10) / 2 + 0.5) - 1)
                ReDim ObjPointArray(a)

                For counter10 = 0 To a - 1

                    ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                    objReferencePoints.Add(ObjPointArray(counter10))
                    zaehler += 2

                Next counter10
                ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                objReferencePoints.Add(ObjPointArray(a))
            Else

                Dim zaehler As Short = 0
                Dim counter10 As Short

                ' Every fifth row, plus one extra point when b is not a multiple of 5. For
                ' example, b = 120 gives a = 23, so rows 0 to 110 then the final row. b = 123
                ' gives 24 - 1 + 1 = 24, so rows 0 to 115 then the final row.
                a = (Math.Floor((d * 10) / 5) - 1)
                If gear.b Mod 5 <> 0 Then
                    a += 1
                End If
                ReDim ObjPointArray(a)

                For counter10 = 0 To a - 1

                    ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                    objReferencePoints.Add(ObjPointArray(counter10))
                    zaehler += 5

                Next counter10

                ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                objReferencePoints.Add(ObjPointArray(a))

            End If

            ' Reassigning KreisSpline drops the reference to the run-in spline, so only this
            ' main-path spline is seen by the cleanup below.
            KreisSpline = objSketchEE.SketchSplines3D.Add(objReferencePoints, SplineFitMethodEnum.kSweetSplineFit)
            KreisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit

            ' After the zeroing above, this block can only run when auslaufEnde is set and the
            ' cutter radius is positive.
            If fraeserRadius > 0 Then
                objAuslaufPoints = InvApp.TransientObjects.CreateObjectCollection()
                If fraeserRadius * 10 <= 100 Then
                    ' Starts at row schleife, which in the b ≤ 50 tier is also the last point of
                    ' KreisSpline. That shared row is what ConnectTo joins below.
                    ReDim ObjPointArray(pointarray.Length / 3 - 1 - schleife)

                    For kreisAnzahl = schleife To (pointarray.Length / 3) - 1

                        ObjPointArray(kreisAnzahl - schleife) = (objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2)))
                        objAuslaufPoints.Add(ObjPointArray(kreisAnzahl - schleife))

                    Next kreisAnzahl


                ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then


                    a = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                    ReDim ObjPointArray(a)

                    Dim zaehler As Short = 0
                    Dim counter10 As Short

                    For counter10 = 0 To a - 1

                        ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                        objAuslaufPoints.Add(ObjPointArray(counter10))
                        zaehler += 2

                    Next counter10

                    ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                    objAuslaufPoints.Add(ObjPointArray(a))

                Else

                    a = (Math.Floor((fraeserRadius)) - 1)
                    If fraeserRadius * 10 Mod 10 <> 0 Then
                        a += 1
                    End If
                    ReDim ObjPointArray(a)

                    Dim zaehler As Short = 0
                    Dim counter10 As Short

                    For counter10 = 0 To a - 1

                        ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                        objAuslaufPoints.Add(ObjPointArray(counter10))
                        zaehler += 10

                    Next counter10

                    ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                    objAuslaufPoints.Add(ObjPointArray(a))


                End If

                auslaufSpline = objSketchEE.SketchSplines3D.Add(objAuslaufPoints, SplineFitMethodEnum.kSweetSplineFit)
                auslaufSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit
                ' Same join as in the run-in, with the tangent arguments in path-then-run-out
                ' order.
                KreisSpline.EndSketchPoint.ConnectTo(auslaufSpline.StartSketchPoint)
                objSketchEE.GeometricConstraints3D.AddTangent(KreisSpline, auslaufSpline)

            End If


            ' Recomputed from scratch, so the negation applied in the run-in block does not carry
            ' over.
            kopfRadius = Math.Abs(gear.d_a + (gear.A_da_userDefined / 1000))
            kopfRadius /= 20

            ' e depends on the cutter radius only when there is a run-out at the end. Otherwise it
            ' is fixed at zero, matching the zeroed fraeserRadius.
            If auslaufEnde Then

                If gear.z > 0 Then

                    If gear.tool_index = 2 Then
                        e = fraeserRadius - ((kopfRadius) - (gear.StartKonstruierteEvolvente.y / 10))
                    Else
                        e = fraeserRadius - ((kopfRadius) - (((gear.FUarray(gear.FUlength / 2).y) / 10)))
                    End If
                Else
                    If gear.tool_index = 2 Then
                        e = fraeserRadius - ((Math.Abs(gear.StartKonstruierteEvolvente.y / 10)) - kopfRadius)
                    Else
                        e = fraeserRadius - ((Math.Abs(((gear.FUarray(gear.FUlength / 2).y) / 10))) - kopfRadius)
                    End If
                End If

            Else
                e = 0

            End If


            ' Only a negative z flips the sign here, so z = 0 keeps a positive kopfRadius in the
            ' main sweep.
            If gear.z < 0 Then
                kopfRadius *= -1

            End If

            ' The guide rail for the main sweep, using the same d, zFakS and ind1 as its path.
            Call SpiralberechnungEndeKopf(kopfRadius, helPitch, e, gear.schraegungsrichtung, pointarray, d, zFakS, ind1)


            If gear.tool_index = 2 Then
                x = gear.StartKonstruierteEvolvente.x / 10
                y = gear.StartKonstruierteEvolvente.y / 10
            Else
                x = (gear.FUarray(gear.FUlength / 2).x / 10)
                y = (gear.FUarray(gear.FUlength / 2).y / 10)
            End If


            vectProf = objTG.CreatePoint2d(x, y)

            objProfilePoint(0) = objSketchPoints.Add(vectProf, True)


            objSketchBis = objCompDef.Sketches3D.Add
            objCurrentPoint = objSketchBis.Include(objProfilePoint(0))
            objCurrentPoint.Construction = True

            ' Same conditional offset as for the main path, so the path and the guide are always
            ' shifted, or left unshifted, together.
            If Not oFace Is Nothing Then

                For kreisAnzahl = 0 To ((pointarray.Length / 3) - 1)


                    If (ind1(0) = 0) Then

                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + objCurrentPoint.Geometry.x)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootX)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 1) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + objCurrentPoint.Geometry.y)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + rootY)

                    ElseIf (ind1(0) = 2) Then
                        pointarray(kreisAnzahl, 0) = (pointarray(kreisAnzahl, 0) + rootX)
                        pointarray(kreisAnzahl, 1) = (pointarray(kreisAnzahl, 1) + rootY)
                        pointarray(kreisAnzahl, 2) = (pointarray(kreisAnzahl, 2) + objCurrentPoint.Geometry.z)
                    End If
                Next kreisAnzahl
            End If


            objRefPoints = InvApp.TransientObjects.CreateObjectCollection()
            ' Recomputed from the same d, so it equals the schleife of the main path and both
            ' run-out splines start at the same row index.
            schleife = Convert.ToInt32(Math.Floor((d * 10)))

            ' The same width-based tiers as the main path, so the path and the guide get matching
            ' point counts.
            If gear.b <= 50 Then
                ReDim ObjPointArray(schleife)

                For kreisAnzahl = 0 To schleife
                    ObjPointArray(kreisAnzahl) = objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2))
                    objRefPoints.Add(ObjPointArray(kreisAnzahl))
                Next kreisAnzahl


            ElseIf gear.b > 50 And gear.b <= 100 Then
                Dim zaehler As Short = 0
                Dim counter10 As Short

                a = (Math.Floor((d * 10) / 2 + 0.5) - 1)
                ReDim ObjPointArray(a)

                For counter10 = 0 To a - 1

                    ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                    objRefPoints.Add(ObjPointArray(counter10))
                    zaehler += 2

                Next counter10
                ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                objRefPoints.Add(ObjPointArray(a))

            Else

                Dim zaehler As Short = 0
                Dim counter10 As Short

                a = (Math.Floor((d * 10) / 5) - 1)
                If gear.b Mod 5 <> 0 Then
                    a += 1
                End If
                ReDim ObjPointArray(a)
                For counter10 = 0 To a - 1

                    ObjPointArray(counter10) = (objTG.CreatePoint(pointarray(zaehler, 0), pointarray(zaehler, 1), pointarray(zaehler, 2)))
                    objRefPoints.Add(ObjPointArray(counter10))
                    zaehler += 5

                Next counter10

                ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                objRefPoints.Add(ObjPointArray(a))

            End If
            bisSpline = objSketchBis.SketchSplines3D.Add(objRefPoints, SplineFitMethodEnum.kSweetSplineFit)
            bisSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit


            ' Mirrors the path's run-out: the same tiers, the same start row and a tangent join to
            ' bisSpline.
            If fraeserRadius > 0 Then
                objAuslaufRefPoints = InvApp.TransientObjects.CreateObjectCollection()


                If fraeserRadius * 10 <= 100 Then
                    ReDim ObjPointArray(pointarray.Length / 3 - 1 - schleife)

                    For kreisAnzahl = schleife To (pointarray.Length / 3) - 1

                        ObjPointArray(kreisAnzahl - schleife) = (objTG.CreatePoint(pointarray(kreisAnzahl, 0), pointarray(kreisAnzahl, 1), pointarray(kreisAnzahl, 2)))
                        objAuslaufRefPoints.Add(ObjPointArray(kreisAnzahl - schleife))
                    Next kreisAnzahl


                ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                    a = (Math.Floor((fraeserRadius * 10) / 2 + 0.5) - 1)
                    ReDim ObjPointArray(a)

                    Dim zaehler As Short = 0
                    Dim counter100 As Short

                    For counter100 = 0 To a - 1

                        ObjPointArray(counter100) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                        objAuslaufRefPoints.Add(ObjPointArray(counter100))
                        zaehler += 2

                    Next counter100

                    ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                    objAuslaufRefPoints.Add(ObjPointArray(a))

                Else
                    a = (Math.Floor((fraeserRadius)) - 1)
                    If fraeserRadius * 10 Mod 10 <> 0 Then
                        a += 1
                    End If
                    ReDim ObjPointArray(a)

                    Dim zaehler As Short = 0
                    Dim counter100 As Short

                    For counter100 = 0 To a - 1

                        ObjPointArray(counter100) = (objTG.CreatePoint(pointarray(zaehler + schleife, 0), pointarray(zaehler + schleife, 1), pointarray(zaehler + schleife, 2)))
                        objAuslaufRefPoints.Add(ObjPointArray(counter100))
                        zaehler += 10

                    Next counter100

                    ObjPointArray(a) = objTG.CreatePoint(pointarray((pointarray.Length / 3) - 1, 0), pointarray((pointarray.Length / 3) - 1, 1), pointarray((pointarray.Length / 3) - 1, 2))
                    objAuslaufRefPoints.Add(ObjPointArray(a))
                End If


                auslaufKopfSpline = objSketchBis.SketchSplines3D.Add(objAuslaufRefPoints, SplineFitMethodEnum.kSweetSplineFit)
                auslaufKopfSpline.FitMethod = SplineFitMethodEnum.kACADSplineFit
                bisSpline.EndSketchPoint.ConnectTo(auslaufKopfSpline.StartSketchPoint)
                objSketchBis.GeometricConstraints3D.AddTangent(bisSpline, auslaufKopfSpline)

            End If

            ' Main sweep: the path is the last KreisSpline and the guide is the last bisSpline,
            ' both from the end calculation.
            objPath = objCompDef.Features.CreatePath(KreisSpline)
            objGuide = objCompDef.Features.CreatePath(bisSpline)
            objProfile = objZahnSketch.Profiles.AddForSolid
            ' Stored in objZahn so the caller receives the main sweep, and also added to
            ' oGearFeatures.
            objZahn = objCompDef.Features.SweepFeatures.AddUsingPathAndGuideRail(objProfile, objPath, objGuide, PartFeatureOperationEnum.kCutOperation, SweepProfileScalingEnum.kNoProfileScaling)
            Call oGearFeatures.Add(objZahn)

        End If

        ' The cleanup releases only what the locals still point to at this moment. Earlier
        ' splines, sketches and collections whose variables were reassigned are not visited.
        If Not vectProf Is Nothing Then

            Marshal.ReleaseComObject(vectProf)
            vectProf = Nothing

        End If

        If Not objSketchEE Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objSketchEE)
            objSketchEE = Nothing

        End If

        If Not objSketchBis Is Nothing Then

            Marshal.ReleaseComObject(objSketchBis)
            objSketchBis = Nothing

        End If

        If Not objSketchFuss Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objSketchFuss)
            objSketchFuss = Nothing

        End If

        If Not objSketchKopf Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objSketchKopf)
            objSketchKopf = Nothing

        End If


        If Not objCurrentPoint Is Nothing Then

            Marshal.ReleaseComObject(objCurrentPoint)
            objCurrentPoint = Nothing

        End If

        If Not KreisSpline Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(KreisSpline)
            KreisSpline = Nothing

        End If

        If Not auslaufSpline Is Nothing Then   'ReleaseCOM()
            Marshal.ReleaseComObject(auslaufSpline)
            auslaufSpline = Nothing


        End If

        If Not bisSpline Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(bisSpline)
            bisSpline = Nothing


        End If

        If Not auslaufKopfSpline Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(auslaufKopfSpline)
            auslaufKopfSpline = Nothing

        End If

        If Not objPath Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objPath)
            objPath = Nothing

        End If


        If Not objGuide Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objGuide)
            objGuide = Nothing

        End If
        If Not objSweep Is Nothing Then   'ReleaseCOM()

            Marshal.ReleaseComObject(objSweep)
            objSweep = Nothing

        End If

        ' Profile items are indexed from 1. Each one is released, then the profile reference is
        ' dropped.
        If Not objProfile Is Nothing Then

            Dim idx As Integer

            For idx = 1 To objProfile.Count

                If Not objProfile(idx) Is Nothing Then
                    Marshal.ReleaseComObject(objProfile(idx))

                End If

            Next idx
            objProfile = Nothing

        End If


        ' Only slot 0 can be set, and it holds the last sketch point added to the tooth sketch.
        If Not objProfilePoint Is Nothing Then

            Dim idx As Integer

            For idx = 0 To objProfilePoint.Length - 1

                If Not objProfilePoint(idx) Is Nothing Then

                    Marshal.ReleaseComObject(objProfilePoint(idx))
                    objProfilePoint(idx) = Nothing
                End If

            Next idx
            objProfilePoint = Nothing

        End If

        ' Collection items are indexed from 1. Releasing them also reaches the transient points
        ' that ObjPointArray may share with this collection.
        If Not objReferencePoints Is Nothing Then

            Dim idx As Integer

            For idx = 1 To objReferencePoints.Count

                If Not objReferencePoints(idx) Is Nothing Then
                    Marshal.ReleaseComObject(objReferencePoints(idx))

                End If

            Next idx
            objReferencePoints = Nothing

        End If

        If Not objAuslaufPoints Is Nothing Then

            Dim idx As Integer

            For idx = 1 To objAuslaufPoints.Count

                If Not objAuslaufPoints(idx) Is Nothing Then
                    Marshal.ReleaseComObject(objAuslaufPoints(idx))

                End If

            Next idx
            objAuslaufPoints = Nothing

        End If

        If Not objRefPoints Is Nothing Then

            Dim idx As Integer

            For idx = 1 To objRefPoints.Count

                If Not objRefPoints(idx) Is Nothing Then
                    Marshal.ReleaseComObject(objRefPoints(idx))

                End If

            Next idx
            objRefPoints = Nothing

        End If

        If Not objAuslaufRefPoints Is Nothing Then

            Dim idx As Integer

            For idx = 1 To objAuslaufRefPoints.Count

                If Not objAuslaufRefPoints(idx) Is Nothing Then
                    Marshal.ReleaseComObject(objAuslaufRefPoints(idx))

                End If

            Next idx
            objAuslaufRefPoints = Nothing

        End If

        ' ObjPointArray holds only the latest batch of points, because each ReDim discarded the
        ' earlier ones.
        If Not ObjPointArray Is Nothing Then

            Dim idx As Integer

            For idx = 0 To ObjPointArray.Length - 1

                If Not ObjPointArray(idx) Is Nothing Then
                    Marshal.ReleaseComObject(ObjPointArray(idx))
                    ObjPointArray(idx) = Nothing
                End If

            Next idx
            ObjPointArray = Nothing

        End If

    End Sub

End Module
