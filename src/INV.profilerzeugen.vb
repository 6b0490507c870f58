Option Strict Off
Option Explicit On
Imports Inventor
Partial Module INV
	''' <summary>
	''' Slots objLineArray(0..8), objSplineArray(0..3) and objArcArray(0..2) are written directly,
	''' so the caller must pass arrays at least that long. Slots 6, 7 and 8 of objLineArray are
	''' tested with Is Nothing, so they should start out as Nothing. In arc mode objArcArray is
	''' lengthened with ReDim Preserve, and because it is ByRef the caller gets the longer array
	''' back.
	''' </summary>
	Public Sub profilerzeugen(ByRef objTG As Inventor.TransientGeometry, ByRef sketch As Inventor.PlanarSketch, ByRef objLineArray() As Inventor.SketchLine, ByRef objSplineArray() As Inventor.SketchSpline, ByRef objArcArray() As Inventor.SketchArc)
		
		' i is the next free slot in objArcArray while FL1 arcs are appended, starting at 3, and
		' afterwards marks where the FL1 chain ends. It stays 0 in spline mode, and the cleanup
		' loops at the end reuse it as a plain counter, so every use of its arc-index meaning must
		' come before them.
		Dim i As Integer
		
		' These flags hold the ccw flag of the first and last arc of each chain: startEvCCW and
		' evolventCCW for FL1, startFuCCW and evolventFuCCW for FU, startEv2CCW and evolvent2CCW
		' for FL2. Later merges read them to pick which endpoint of a chain's first or last arc is
		' its real start or end.
		Dim startEvCCW As Boolean, evolventCCW As Boolean, startFuCCW As Boolean, evolventFuCCW As Boolean, startEv2CCW As Boolean, evolvent2CCW As Boolean
		
		Dim poix As Double
		
		Dim sketchPoints As SketchPoints = Nothing, sketchLines As SketchLines = Nothing
        ' The collections are declared at method level so the cleanup block can release the points
        ' they hold. A collection whose branch is skipped stays Nothing, and the cleanup tests for
        ' that before releasing.
        Dim FUCollObj As Inventor.ObjectCollection = Nothing, FUlinksCollObj As Inventor.ObjectCollection = Nothing, FL1CollObj As Inventor.ObjectCollection = Nothing, ZPKA2CollObj As Inventor.ObjectCollection = Nothing
		
        ' skpoint holds the two endpoints of whichever helper line is being built and is
        ' overwritten for each new line. skpointClose holds the endpoints used by the closing
        ' segment.
        Dim skpoint(1) As SketchPoint, skpointClose(1) As SketchPoint
		
        Dim cp1 As Inventor.Point2d = Nothing

        Dim objSkPoint1 As Inventor.SketchPoint = Nothing, objSkPoint2 As Inventor.SketchPoint = Nothing
		' varPI is an n-by-2 array of x and y values that is re-dimensioned for each chain before
		' being handed to ClArcs.
		Dim varPI(0, 1) As Double

        Dim Evolventencurve() As Object = New Object(0) {}

        ' geareigen is later replaced by an element taken from FL1array or FL2array, so the
        ' instance created here is only an initial value.
        Dim geareigen As ClGearPoint = New ClGearPoint
		
		sketchPoints = sketch.SketchPoints
		sketchLines = sketch.SketchLines
		' zunächst die spezifischen Punkte
		'Spitzgrund ZYKLOIDE
		
        'Grundkreis von der Spitze
        If gear.KK = True Then
            Dim steigung As Double = (gear.KK1array(0).y - gear.KK1array(1).y) / (gear.KK1array(0).x - gear.KK1array(1).x)
            Dim b As Double = ((gear.KK1array(0).y / 10) - ((steigung * gear.KK1array(0).x) / 10))
            ' poix is kept in the outer scope because the KK closing rectangle further down reuses
            ' it as the x position of its right corner.
            poix = ((gear.KK1array(0).x / 10) - 0.5)
            Dim Poiy As Double = poix * steigung + b
            ' Every gear coordinate is divided by 10 before it enters the sketch, so a stored
            ' value of 25 becomes 2.5 sketch units.
            skpoint(0) = sketchPoints.Add(objTG.CreatePoint2d(gear.KK1array(1).x / 10, gear.KK1array(1).y / 10))
            skpoint(1) = sketchPoints.Add(objTG.CreatePoint2d(poix, Poiy))
            objLineArray(0) = sketch.SketchLines.AddByTwoPoints(skpoint(0), skpoint(1))
        End If
        ' connectionType 1 approximates each point list by a run of sketch arcs; any other value
        ' fits a single spline through the points instead.
        If connectionType = 1 Then
            ' Arcs start at slot 3 because slot 0 is reserved for the closing arc, and slots 1 and
            ' 2 for the arcs built in the tool_index 2 construction.
            i = 3

            Dim indexzahler As Short = 0
            ' FL1length must equal the number of elements that FL1array enumerates, or the writes
            ' into varPI run past its last row. indexzahler is a Short, so more than 32767 points
            ' overflow it.
            ReDim varPI(gear.FL1length - 1, 1)
            'Profilerzeugung FUSS mit rückwärtsgerechneten PI
            For Each objworkPT As Object In gear.FL1array
                varPI(indexzahler, 0) = objworkPT.x / 10 'Evolventen PUNKTE rückwärts eingetragen
                varPI(indexzahler, 1) = objworkPT.y / 10
                indexzahler = indexzahler + 1
            Next

            ' Each ClArc yielded supplies a center, start point, end point and ccw flag, which are
            ' passed straight to AddByCenterStartEndPoint. Its coordinates are already in sketch
            ' units because varPI was scaled.
            Dim psArc As ClArcs = New ClArcs(varPI)
            Dim arcwork As ClArc
            For Each arcwork In psArc
                ' The caller's array grows by one slot per arc, so after the loop i is one past
                ' the last FL1 arc.
                ReDim Preserve objArcArray(i)

                objArcArray(i) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arcwork.centerPoint.x, arcwork.centerPoint.y), objTG.CreatePoint2d(arcwork.startPoint.x, arcwork.startPoint.y), objTG.CreatePoint2d(arcwork.endPoint.x, arcwork.endPoint.y), arcwork.ccw)
                ' From the second arc on, the previous arc's far end is merged with the new arc's
                ' near end. The code treats EndSketchPoint as the far end of a ccw arc and
                ' StartSketchPoint as the far end of a clockwise one, and the reverse for the near
                ' end. Example: previous arc ccw and new arc clockwise merges previous End with
                ' new End.
                If i > 3 Then
                    If evolventCCW = True Then
                        If arcwork.ccw = True Then
                            objArcArray(i - 1).EndSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                        Else
                            objArcArray(i - 1).EndSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                        End If
                    Else
                        If arcwork.ccw = True Then
                            objArcArray(i - 1).StartSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                        Else
                            objArcArray(i - 1).StartSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                        End If
                    End If
                Else
                    ' The first arc's direction is kept so the closing segment can later find
                    ' which of objArcArray(3)'s points starts the chain.
                    startEvCCW = arcwork.ccw
                End If
                evolventCCW = arcwork.ccw
                i = i + 1
            Next arcwork
        Else

            Dim Indexzaehler As Short = 0


            ' In spline mode each FL1 point becomes a Point2d that is stored both in
            ' Evolventencurve and in the collection used as the spline's fit points.
            ReDim Evolventencurve(gear.FL1length - 1)

            FL1CollObj = InvApp.TransientObjects.CreateObjectCollection()

            For Each objPt As Object In gear.FL1array

                Evolventencurve(Indexzaehler) = objTG.CreatePoint2d(objPt.x / 10, objPt.y / 10)

                FL1CollObj.Add(Evolventencurve(Indexzaehler))

                Indexzaehler = Indexzaehler + 1
            Next objPt

            Indexzaehler = Indexzaehler - 1

            'Bohrungsprofil erzeugen
            objSplineArray(0) = sketch.SketchSplines.Add(FL1CollObj, Inventor.SplineFitMethodEnum.kSweetSplineFit)
            ' The spline is created with the sweet fit and then switched to the ACAD fit method,
            ' keeping the same fit points.
            objSplineArray(0).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit
        End If

        'FUSSGERADE 2. arc oder spline

        Dim ende As Integer = i
        ' ende starts where the FL1 arcs stopped; the FU arcs are appended from there and leave
        ' ende one past their last arc. ende2 then continues from ende with the FL2 arcs. With
        ' tool_index 2 no FU arcs are added, so ende stays equal to i.
        Dim ende2 As Integer

        'Hier wird nur von dem bei LWL angegebenen ZPKA Wert ein Punkt in das Profil eingehängt, der über den Startpunkt der Konstruierten Fußevolvente curch die evolvente verlängert wird
		'Startpunkt der geraden Evolvententfußlinie
		
        If gear.tool_index = 2 Then
            If gear.hasZPKA = True Then

                geareigen = gear.FL1array(gear.FL1length - 1)

                skpoint(0) = sketchPoints.Add(objTG.CreatePoint2d((geareigen.x) / 10, (geareigen.y) / 10)) 'Nicht neues Referenzelement, sondern vorhandenes Element im Modell

                skpoint(1) = sketchPoints.Add(objTG.CreatePoint2d(gear.EndeKonstruierteEvolvente.x / 10, gear.EndeKonstruierteEvolvente.y / 10))

                objLineArray(6) = sketch.SketchLines.AddByTwoPoints(skpoint(0), skpoint(1))


                MsgBox(objLineArray(6).Length)

                If connectionType = 1 Then
                    If evolventCCW = True Then
                        objArcArray(i - 1).EndSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                    Else
                        objArcArray(i - 1).StartSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                    End If
                Else
                    objSplineArray(0).EndSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                End If

            End If

            Dim startPT1(1) As Double

            ' startPT1 is read afterwards as an x, y pair. Arc 1 uses it with x negated and arc 2
            ' uses it unchanged, so the two arcs are mirror images about the y axis. Arc 1 runs
            ' counter-clockwise from EndeKonstruierteEvolvente to StartKonstruierteEvolvente.
            getMittelpunkt(startPT1)
            'Grundkreisäufstiegskurve
            objArcArray(1) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(startPT1(0) * -1 / 10, startPT1(1) / 10), objTG.CreatePoint2d(gear.EndeKonstruierteEvolvente.x / 10, gear.EndeKonstruierteEvolvente.y / 10), objTG.CreatePoint2d(gear.StartKonstruierteEvolvente.x / 10, gear.StartKonstruierteEvolvente.y / 10), True)


            'Geradenprofilverbindungne...
            'FUSGRUNDKREISVERBINDUNG REGELN


            If objLineArray(6) Is Nothing Then
                If connectionType = 1 Then
                    If evolventCCW = True Then
                        objArcArray(i - 1).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                    Else
                        objArcArray(i - 1).StartSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                    End If
                Else
                    objSplineArray(0).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                End If
            Else
                objLineArray(6).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
            End If


            'Punkterzeugung Verbindungsgerade Fußbogen zu Fußevolvente
            If gear.StartKonstruierteEvolvente.x <> 0 Then
                skpoint(0) = sketchPoints.Add(objTG.CreatePoint2d(gear.StartKonstruierteEvolvente.x / 10, gear.StartKonstruierteEvolvente.y / 10))
                skpoint(1) = sketchPoints.Add(objTG.CreatePoint2d(gear.StartKonstruierteEvolvente.x * -1 / 10, gear.StartKonstruierteEvolvente.y / 10))
                objLineArray(8) = sketch.SketchLines.AddByTwoPoints(skpoint(0), skpoint(1))
                objArcArray(1).EndSketchPoint.Merge(objLineArray(8).StartSketchPoint)
            End If
            'Verbindung Fußeark zu Fußevolvente 2 rechts vom GKM
            objArcArray(2) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(startPT1(0) / 10, startPT1(1) / 10), objTG.CreatePoint2d(gear.StartKonstruierteEvolvente.x * -1 / 10, gear.StartKonstruierteEvolvente.y / 10), objTG.CreatePoint2d(gear.EndeKonstruierteEvolvente.x * -1 / 10, gear.EndeKonstruierteEvolvente.y / 10), True)
            'Geradenprofilverbindungne...
            'FUSSGRUNDKREISVERBINDUNG REGELN


            If objLineArray(8) Is Nothing Then
                objArcArray(1).EndSketchPoint.Merge(objArcArray(2).StartSketchPoint)
            Else
                objLineArray(8).EndSketchPoint.Merge(objArcArray(2).StartSketchPoint)
            End If

            If gear.hasZPKA = True Then

                geareigen = gear.FL2array(0)

                skpoint(0) = sketchPoints.Add(objTG.CreatePoint2d(gear.EndeKonstruierteEvolvente.x * -1 / 10, gear.EndeKonstruierteEvolvente.y / 10))
                skpoint(1) = sketchPoints.Add(objTG.CreatePoint2d(geareigen.x / 10, geareigen.y / 10))
                objLineArray(7) = sketch.SketchLines.AddByTwoPoints(skpoint(0), skpoint(1))
                objArcArray(2).EndSketchPoint.Merge(objLineArray(7).StartSketchPoint)
            End If
        Else
            'Profilerzeugung FUSS mit spline als Referenzelemene - Fuss Kontur zurückgerechneten PI
            If connectionType = 1 Then
                ' When tool_index is not 2, the FU points are turned into arcs appended from slot
                ' ende, chained by the same ccw merge rule used for FL1.
                Dim indexzahler As Short = 0
                ReDim varPI(gear.FUlength - 1, 1)
                For Each objworkPT As Object In gear.FUarray
                    varPI(indexzahler, 0) = objworkPT.x / 10 'Evolventen PUNKTE rückwärts eingetragen
                    varPI(indexzahler, 1) = objworkPT.y / 10
                    indexzahler = indexzahler + 1
                Next objworkPT

                Dim psArc As ClArcs = New ClArcs(varPI)
                Dim arcwork As ClArc

                For Each arcwork In psArc
                    ReDim Preserve objArcArray(ende)

                    objArcArray(ende) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG. _
                        CreatePoint2d(arcwork. _
                        centerPoint.x, arcwork.centerPoint.y), objTG. _
                        CreatePoint2d(arcwork. _
                        startPoint.x, arcwork.startPoint.y), objTG. _
                        CreatePoint2d(arcwork.endPoint.x, arcwork. _
                        endPoint.y), arcwork.ccw)
                    ' The comparison ende > i skips merging for the first FU arc. Its start is
                    ' joined to the FL1 chain only near the end of the method, once all chains
                    ' exist.
                    If ende > i Then

                        If evolventFuCCW = True Then

                            If arcwork.ccw = True Then
                                objArcArray(ende - 1).EndSketchPoint.Merge(objArcArray(ende).StartSketchPoint)
                            Else
                                objArcArray(ende - 1).EndSketchPoint.Merge(objArcArray(ende).EndSketchPoint)
                            End If

                        Else


                            If arcwork.ccw = True Then
                                objArcArray(ende - 1).StartSketchPoint.Merge(objArcArray(ende).StartSketchPoint)
                            Else
                                objArcArray(ende - 1).StartSketchPoint.Merge(objArcArray(ende).EndSketchPoint)
                            End If

                        End If
                    Else
                        ' startFuCCW records the first FU arc's direction for that later join.
                        startFuCCW = arcwork.ccw
                    End If
                    evolventFuCCW = arcwork.ccw
                    ende = ende + 1
                Next
            Else

                ' In spline mode the FU points form two splines: spline 1 from the given points,
                ' and spline 3 from the same points with x negated.
                FUCollObj = InvApp.TransientObjects.CreateObjectCollection()

                Dim Indexzaehler As Short = 0

                ReDim Evolventencurve(gear.FUlength - 1)

                For Each objPt As Object In gear.FUarray
                    Evolventencurve(Indexzaehler) = objTG.CreatePoint2d(objPt.x / 10, objPt.y / 10)
                    FUCollObj.Add(Evolventencurve(Indexzaehler))
                    ' Points are collected until the first one with x = 0, and the spline is
                    ' created there. Any later FU points are ignored, and if no point has x = 0,
                    ' spline 1 is never created.
                    If objPt.x = 0 Then
                        objSplineArray(1) = sketch.SketchSplines.Add(FUCollObj, Inventor.SplineFitMethodEnum.kSweetSplineFit)
                        objSplineArray(1).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit
                        Exit For
                    End If
                    Indexzaehler = Indexzaehler + 1
                Next objPt


                'Fußgrundkreis Links


                FUlinksCollObj = InvApp.TransientObjects.CreateObjectCollection()


                Indexzaehler = 0
                ReDim Evolventencurve(gear.FUlength - 1)

                'Bohrungsprofil erzeugen
                For Each objPt As Object In gear.FUarray
                    ' The mirrored copy also stops at the x = 0 point, so splines 1 and 3 both end
                    ' on the y axis at the same spot. Spline 3's start lies at the negated x of
                    ' FUarray(0).
                    Evolventencurve(Indexzaehler) = objTG.CreatePoint2d(-1 * objPt.x / 10, objPt.y / 10)
                    FUlinksCollObj.Add(Evolventencurve(Indexzaehler))

                    If objPt.x = 0 Then
                        objSplineArray(3) = sketch.SketchSplines.Add(FUlinksCollObj, Inventor.SplineFitMethodEnum.kSweetSplineFit)
                        objSplineArray(3).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit
                        Exit For
                    End If
                    Indexzaehler = Indexzaehler + 1
                Next objPt


            End If

        End If

        If connectionType = 1 Then

            'Fußgeraden rechts

            ende2 = ende
            Dim indexzaehler As Short = 0

            ' FL2 arcs follow the FU arcs, or follow the FL1 arcs directly with tool_index 2. The
            ' same length precondition and Short limit apply as for FL1.
            ReDim varPI(gear.FL2length - 1, 1)
			
					
            For Each objworkPT As Object In gear.FL2array
                varPI(indexzaehler, 0) = objworkPT.x / 10 'Evolventen PUNKTE rückwärts eingetragen
                varPI(indexzaehler, 1) = objworkPT.y / 10
                indexzaehler = indexzaehler + 1
            Next
            Dim psArc As ClArcs = New ClArcs(varPI)
            Dim arcwork As ClArc
            For Each arcwork In psArc
                ReDim Preserve objArcArray(ende2)

                objArcArray(ende2) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arcwork.centerPoint.x, arcwork.centerPoint.y), objTG.CreatePoint2d(arcwork.startPoint.x, arcwork.startPoint.y), objTG.CreatePoint2d(arcwork.endPoint.x, arcwork.endPoint.y), arcwork.ccw)
                ' The comparison ende2 > ende leaves the first FL2 arc unmerged here; startEv2CCW
                ' keeps its direction for the joins made later.
                If ende2 > ende Then
                    If evolvent2CCW = True Then
                        If arcwork.ccw = True Then
                            objArcArray(ende2 - 1).EndSketchPoint.Merge(objArcArray(ende2).StartSketchPoint)
                        Else
                            objArcArray(ende2 - 1).EndSketchPoint.Merge(objArcArray(ende2).EndSketchPoint)
                        End If
                    Else
                        If arcwork.ccw = True Then
                            objArcArray(ende2 - 1).StartSketchPoint.Merge(objArcArray(ende2).StartSketchPoint)
                        Else
                            objArcArray(ende2 - 1).StartSketchPoint.Merge(objArcArray(ende2).EndSketchPoint)
                        End If
                    End If
                Else
                    startEv2CCW = arcwork.ccw
                End If
                evolvent2CCW = arcwork.ccw
                ende2 = ende2 + 1
            Next
            If gear.tool_index = 2 Then
                'Falls Evolventenprofilabschlußgerade vorhanden mit Fußgrundkreisbogen verbunden werden
                If objLineArray(7) Is Nothing Then
                    'Falls Falschflankenprofilabschlusgerade nicht vorhanden mit Evolventenprofil verbunden werden
                    If startEv2CCW = True Then
                        objArcArray(2).EndSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                    Else
                        objArcArray(2).EndSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                    End If
                Else
                    If startEv2CCW = True Then
                        objLineArray(7).EndSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                    Else
                        objLineArray(7).EndSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                    End If
                End If


            End If
        Else
            ' In spline mode the FL2 points are fitted into spline 2 with the same sweet-then-ACAD
            ' fit sequence as spline 0.
            ZPKA2CollObj = InvApp.TransientObjects.CreateObjectCollection()

            Dim Indexzaehler As Short = 0

            ReDim Evolventencurve(gear.FL2length - 1)

            For Each objPt As Object In gear.FL2array

                Evolventencurve(Indexzaehler) = objTG.CreatePoint2d(objPt.x / 10, objPt.y / 10)

                ZPKA2CollObj.Add(Evolventencurve(Indexzaehler))

                Indexzaehler = Indexzaehler + 1
            Next objPt
            Indexzaehler = Indexzaehler - 1

            'Bohrungsprofil erzeugen
            objSplineArray(2) = sketch.SketchSplines.Add(ZPKA2CollObj, Inventor.SplineFitMethodEnum.kSweetSplineFit)
            objSplineArray(2).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit


            If gear.tool_index = 2 Then
                'Falls Evolventenprofilabschlußgerade vorhanden mit Fußgrundkreisbogen verbunden werden
                If objLineArray(7) Is Nothing Then
                    'Falls Falschflankenprofilabschlusgerade nicht vorhanden mit Evolventenprofil verbunden werden
                    objArcArray(2).EndSketchPoint.Merge(objSplineArray(2).StartSketchPoint)
                Else
                    objLineArray(7).EndSketchPoint.Merge(objSplineArray(2).StartSketchPoint)
                End If
            End If
        End If

		' FUSSGERADE Links
		
        If gear.KK = True Then
            Dim steigung As Double = (gear.KK2array(0).y - gear.KK2array(1).y) / (gear.KK2array(0).x - gear.KK2array(1).x)
            Dim b As Double = ((gear.KK2array(0).y / 10) - ((steigung * gear.KK2array(0).x) / 10))
            Dim poix2 As Double = ((gear.KK2array(1).x / 10) + 0.5)
            Dim Poiy As Double = poix2 * steigung + b
            skpointClose(1) = sketchPoints.Add(objTG.CreatePoint2d(gear.KK2array(0).x / 10, gear.KK2array(0).y / 10))
            skpointClose(0) = sketchPoints.Add(objTG.CreatePoint2d(poix2, Poiy))
            objLineArray(1) = sketch.SketchLines.AddByTwoPoints(skpointClose(0), skpointClose(1))

            'Geradenprofilverbindungne...
            'FUSSGRUNDKREISVERBINDUNG REGELN
            If fraeserRadius = 0 Or gear.beta <> 0 Then
                If gear.z > 0 Then
                    cp1 = objTG.CreatePoint2d(0, 0)
                    ' Because existing sketch points are passed instead of Point2d values, arc 0
                    ' shares those points and no merge is needed.
                    objArcArray(0) = sketch.SketchArcs.AddByCenterStartEndPoint(cp1, objLineArray(1).StartSketchPoint, objLineArray(0).EndSketchPoint, True)
                Else
                    'wieder GKM zusammenmergen
                    objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objLineArray(1).StartSketchPoint, objLineArray(0).EndSketchPoint)
                End If
            Else

                ' Otherwise the gap is closed by three lines through two corner points at height
                ' messerradiusmitte, which is a base y plus fraeserRadius. fraeserRadius is added
                ' in sketch units without the /10 scaling.
                Dim messerradiusmitte As Double
                If gear.tool_index = 2 Then
                    ' Example: a StartKonstruierteEvolvente.y of 40 with fraeserRadius 1.5 puts
                    ' the corners at y = 4 + 1.5 = 5.5.
                    messerradiusmitte = gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius

                Else

                    ' FUlength / 2 is a Double that is rounded to an index, and VB rounds halves
                    ' to even. So a length of 7 picks element 4 (from 3.5), and a length of 5
                    ' picks element 2 (from 2.5).
                    messerradiusmitte = gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius

                End If

                objSkPoint1 = sketchPoints.Add(objTG.CreatePoint2d(poix2, messerradiusmitte))

                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objSkPoint1, objLineArray(1).StartSketchPoint)

                objSkPoint2 = sketchPoints.Add(objTG.CreatePoint2d(poix, messerradiusmitte))

                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objLineArray(0).EndSketchPoint, objSkPoint2)

                objLineArray(4) = sketch.SketchLines.AddByTwoPoints(objSkPoint2, objSkPoint1)
            End If
            If connectionType = 1 Then
                If startEvCCW = True Then
                    objLineArray(0).StartSketchPoint.Merge(objArcArray(3).StartSketchPoint)
                Else
                    objLineArray(0).StartSketchPoint.Merge(objArcArray(3).EndSketchPoint)

                End If
                If evolvent2CCW = True Then
                    objLineArray(1).EndSketchPoint.Merge(objArcArray(ende2 - 1).EndSketchPoint)
                Else
                    objLineArray(1).EndSketchPoint.Merge(objArcArray(ende2 - 1).StartSketchPoint)
                End If

            Else
                ' In spline mode the lines attach to the start of spline 0 and the end of spline
                ' 2, which are the outer ends of the profile.
                objLineArray(0).StartSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                objLineArray(1).EndSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
            End If

        Else

            ' Without KK, the closing segment runs straight between the first FL1 point and the
            ' last FL2 point.
            Dim PoiLinkpunktx, PoiLinkpunkty As Double

            PoiLinkpunktx = gear.FL1array(0).x / 10

            PoiLinkpunkty = gear.FL1array(0).y / 10

            Dim Poirechtspunktx As Double = gear.FL2array(gear.FL2length - 1).x / 10
            Dim Poirechtspunkty As Double = gear.FL2array(gear.FL2length - 1).y / 10
            ' skpointClose(0) is the FL2 end and skpointClose(1) is the FL1 start.
            skpointClose(0) = sketchPoints.Add(objTG.CreatePoint2d(Poirechtspunktx, Poirechtspunkty))
            skpointClose(1) = sketchPoints.Add(objTG.CreatePoint2d(PoiLinkpunktx, PoiLinkpunkty))
			
			'Geradenprofilverbindungne...
			'FUSSGRUNDKREISVERBINDUNG REGELN
            If fraeserRadius = 0 Or gear.beta <> 0 Then
                If gear.z > 0 Then
                    cp1 = objTG.CreatePoint2d(0, 0)
                    ' Arc 0 runs counter-clockwise about the origin from the FL1 start to the FL2
                    ' end. It gets its own sketch points, so the merges below connect it to the
                    ' chains.
                    objArcArray(0) = sketch.SketchArcs.AddByCenterStartEndPoint(cp1, skpointClose(1), skpointClose(0), True)
                    If connectionType = 1 Then
                        If startEvCCW = True Then
                            ' Arc 0's start is merged with the near end of objArcArray(3), the
                            ' first FL1 arc.
                            objArcArray(0).StartSketchPoint.Merge(objArcArray(3).StartSketchPoint)
                        Else

                            objArcArray(0).StartSketchPoint.Merge(objArcArray(3).EndSketchPoint)
                        End If
                        If evolvent2CCW = True Then
                            ' Arc 0's end is merged with the far end of the last FL2 arc.
                            objArcArray(0).EndSketchPoint.Merge(objArcArray(ende2 - 1).EndSketchPoint)
                        Else
                            objArcArray(0).EndSketchPoint.Merge(objArcArray(ende2 - 1).StartSketchPoint)
                        End If
                    Else

                        ' Spline mode joins arc 0's ends to spline 2's end and spline 0's start.
                        objArcArray(0).EndSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                        objArcArray(0).StartSketchPoint.Merge(objSplineArray(0).StartSketchPoint)

                    End If
                Else
                    objLineArray(2) = sketch.SketchLines.AddByTwoPoints(skpointClose(1), skpointClose(0))
                    If connectionType = 1 Then
                        If startEvCCW = True Then
                            objLineArray(2).StartSketchPoint.Merge(objArcArray(3).StartSketchPoint)
                        Else

                            objLineArray(2).StartSketchPoint.Merge(objArcArray(3).EndSketchPoint)
                        End If
                        If evolvent2CCW = True Then
                            objLineArray(2).EndSketchPoint.Merge(objArcArray(ende2 - 1).EndSketchPoint)
                        Else
                            objLineArray(2).EndSketchPoint.Merge(objArcArray(ende2 - 1).StartSketchPoint)
                        End If
                    Else
                        objLineArray(2).EndSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                        objLineArray(2).StartSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                    End If
                End If
            Else
                ' The base height for the corners is chosen with the same rule and the same
                ' rounding as in the KK case.
                Dim messerradiusmitte As Double
                If gear.tool_index = 2 Then
                    messerradiusmitte = gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius

                Else
                    messerradiusmitte = gear.FUarray(gear.FUlength / 2).y / 10 + fraeserRadius

                End If

                ' The corner points sit above the FL1 start and the FL2 end.
                objSkPoint1 = sketchPoints.Add(objTG.CreatePoint2d(PoiLinkpunktx, messerradiusmitte))

                objSkPoint2 = sketchPoints.Add(objTG.CreatePoint2d(Poirechtspunktx, messerradiusmitte))
                If connectionType = 1 Then
                    If startEvCCW = True Then
                        objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objSkPoint1, objArcArray(3).StartSketchPoint)
                    Else
                        objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objSkPoint1, objArcArray(3).EndSketchPoint)
                    End If
                    If evolvent2CCW = True Then
                        objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(ende2 - 1).EndSketchPoint, objSkPoint2)
                    Else
                        objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(ende2 - 1).StartSketchPoint, objSkPoint2)
                    End If
                Else
                    objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objSkPoint1, objSplineArray(0).StartSketchPoint)
                    objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objSplineArray(2).EndSketchPoint, objSkPoint2)
                End If

                objLineArray(4) = sketch.SketchLines.AddByTwoPoints(objSkPoint2, objSkPoint1)
            End If

        End If


        ' When tool_index is not 2, the FU segment still has to be joined to both neighbouring
        ' chains. This happens only now, because the FL2 chain did not exist when the FU chain was
        ' built.
        If Not gear.tool_index = 2 Then

            If connectionType = 1 Then
                If evolventCCW = True Then
                    If startFuCCW = True Then
                        ' The far end of the last FL1 arc, objArcArray(i - 1), is merged with the
                        ' near end of the first FU arc, objArcArray(i).
                        objArcArray(i - 1).EndSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                    Else
                        objArcArray(i - 1).EndSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                    End If
                Else
                    If startFuCCW = True Then
                        objArcArray(i - 1).StartSketchPoint.Merge(objArcArray(i).StartSketchPoint)
                    Else
                        objArcArray(i - 1).StartSketchPoint.Merge(objArcArray(i).EndSketchPoint)
                    End If
                End If

                ' The far end of the last FU arc, objArcArray(ende - 1), is merged with the near
                ' end of the first FL2 arc, objArcArray(ende). startEv2CCW picks the new arc's
                ' point and evolventFuCCW picks the previous one's.
                If startEv2CCW = True Then
                    If evolventFuCCW = True Then
                        objArcArray(ende - 1).EndSketchPoint.Merge(objArcArray(ende).StartSketchPoint)
                    Else
                        objArcArray(ende - 1).StartSketchPoint.Merge(objArcArray(ende).StartSketchPoint)
                    End If
                Else
                    If evolventFuCCW = True Then
                        objArcArray(ende - 1).EndSketchPoint.Merge(objArcArray(ende).EndSketchPoint)
                    Else
                        objArcArray(ende - 1).StartSketchPoint.Merge(objArcArray(ende).EndSketchPoint)
                    End If
                End If


            Else

                ' Spline order around the profile: spline 0 is followed by spline 1.
                objSplineArray(0).EndSketchPoint.Merge(objSplineArray(1).StartSketchPoint)

                ' Spline 1 and the mirrored spline 3 both end at the shared x = 0 point, so spline
                ' 3 is traversed backwards.
                objSplineArray(1).EndSketchPoint.Merge(objSplineArray(3).EndSketchPoint)

                ' Spline 3's start, at the mirrored first FU point, meets the start of spline 2.
                objSplineArray(3).StartSketchPoint.Merge(objSplineArray(2).StartSketchPoint)

            End If
        End If
		

		
		'Aufräumen der Collectable Array's, Kombinationen sowie  die Sketcharrays
		
		'UPGRADE_NOTE: Object cp1 kann nicht gelöscht werden, bis die Garbage Collection ausgeführt wird. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
		
        If Not cp1 Is Nothing Then
            ' Marshal.ReleaseComObject drops this method's runtime-callable wrapper reference to
            ' each COM object. The objects themselves stay in the sketch.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(cp1)
            'UPGRADE_NOTE: Das Objekt cp1 wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            cp1 = Nothing
        End If
		If Not FL1CollObj Is Nothing Then
			' Inventor collections are indexed from 1, so each loop runs from 1 to Count, reusing
			' i as the counter.
			For i = 1 To FL1CollObj.Count
				If Not FL1CollObj.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(FL1CollObj.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt FL1CollObj wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            FL1CollObj = Nothing
        End If
		If Not FUCollObj Is Nothing Then
			For i = 1 To FUCollObj.Count
				If Not FUCollObj.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(FUCollObj.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt FUCollObj wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            FUCollObj = Nothing
        End If
		If Not ZPKA2CollObj Is Nothing Then
			For i = 1 To ZPKA2CollObj.Count
				If Not ZPKA2CollObj.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(ZPKA2CollObj.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt ZPKA2CollObj wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            ZPKA2CollObj = Nothing
        End If
		If Not FUlinksCollObj Is Nothing Then
			For i = 1 To FUlinksCollObj.Count
				If Not FUlinksCollObj.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(FUlinksCollObj.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt FUlinksCollObj wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            FUlinksCollObj = Nothing
        End If
		' Each item fetched from the sketch's SketchPoints and SketchLines collections is
		' released, not only the objects created by this method.
		If Not sketchPoints Is Nothing Then
			For i = 1 To sketchPoints.Count
				If Not sketchPoints.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchPoints.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt sketchPoints wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            sketchPoints = Nothing
        End If
		If Not sketchLines Is Nothing Then
			For i = 1 To sketchLines.Count
				If Not sketchLines.Item(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchLines.Item(i))
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt sketchLines wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            sketchLines = Nothing
        End If
		' The scratch endpoint arrays are released slot by slot, skipping any slot that was never
		' filled.
		If Not skpoint Is Nothing Then
			For i = 0 To skpoint.Length - 1
				If Not skpoint(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(skpoint(i))
					'UPGRADE_NOTE: Das Objekt skpoint() wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
					skpoint(i) = Nothing
				End If
			Next i
            'UPGRADE_NOTE: Das Objekt skpoint wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            skpoint = Nothing
        End If
		If Not skpointClose Is Nothing Then
			For i = 0 To skpointClose.Length - 1
				If Not skpointClose(i) Is Nothing Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(skpointClose(i))
					'UPGRADE_NOTE: Das Objekt skpointClose() wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
                    skpointClose(i) = Nothing
                End If
            Next i
            'UPGRADE_NOTE: Das Objekt skpointClose wurde auf nichts festgelegt. Klicken Sie hier für weitere Informationen: 'ms.help?keyword=6E35BFF6-CD74-4B09-9689-3E1A43DF8969'
            skpointClose = Nothing
        End If
	End Sub
End Module
