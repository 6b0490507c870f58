' Part of the in-memory stand-in for the Inventor API (see Application.vb): 2D and 3D sketches,
' their entities, profiles and constraints. Entities keep the coordinates they were created with;
' no solver moves them. A dimension's parameter holds the measured value (a diameter = 2 * radius).

Namespace Inventor

    ''' <summary>
    ''' The collections build each curve through its owning sketch, so curves share sketch points,
    ''' and a curve's Delete drops the points no other curve still uses. Geometric constraints are
    ''' only recorded, and only a diameter dimension's parameter changes geometry (the circle's
    ''' radius), whereas Inventor solves constraints and dimensions and moves the geometry to meet
    ''' them. Profiles are not checked for closed loops either.
    ''' </summary>
    Public Class PlanarSketches
        Inherits InvCollection(Of PlanarSketch)

        Private ReadOnly mDoc As Document

        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        Friend Overrides Function KeyOf(x As PlanarSketch) As String
            Return x.Name
        End Function

        ''' <summary>A new sketch (Sketch1, Sketch2, ...) on a WorkPlane or a planar Face. It is not put in edit.</summary>
        Public Function Add(PlanarEntity As Object, Optional UseFaceEdges As Boolean = False) As PlanarSketch
            ' UseFaceEdges is ignored here; in Inventor True also projects the face's edges into
            ' the new sketch.
            Dim p As Plane = If(TypeOf PlanarEntity Is WorkPlane, CType(PlanarEntity, WorkPlane).Plane, CType(PlanarEntity, Face).Geometry)
            Return AddItem(New PlanarSketch(mDoc, mDoc.NewName("Sketch"), PlanarEntity, p))
        End Function
    End Class

    Public Class Sketch
        Friend ReadOnly Doc As Document
        Friend ReadOnly Plane As Plane

        Friend Sub New(doc As Document, name As String, planarEntity As Object, plane As Plane)
            Me.Doc = doc
            Me.Name = name
            Me.PlanarEntity = planarEntity
            Me.Plane = plane
            SketchPoints = New SketchPoints(Me)
            SketchLines = New SketchLines(Me)
            SketchArcs = New SketchArcs(Me)
            SketchCircles = New SketchCircles(Me)
            SketchSplines = New SketchSplines(Me)
            Profiles = New Profiles(Me)
            DimensionConstraints = New DimensionConstraints(Me)
            AttributeSets = New AttributeSets(doc, Me)
        End Sub

        Public Property Name As String
        ''' <summary>The WorkPlane or Face the sketch lies on.</summary>
        Public ReadOnly Property PlanarEntity As Object
        Public ReadOnly Property SketchPoints As SketchPoints
        Public ReadOnly Property SketchLines As SketchLines
        Public ReadOnly Property SketchArcs As SketchArcs
        Public ReadOnly Property SketchCircles As SketchCircles
        Public ReadOnly Property SketchSplines As SketchSplines
        Public ReadOnly Property Profiles As Profiles
        Public ReadOnly Property DimensionConstraints As DimensionConstraints
        Public ReadOnly Property GeometricConstraints As New GeometricConstraints
        Public ReadOnly Property AttributeSets As AttributeSets

        ''' <summary>Puts the sketch in edit: it becomes the Application's ActiveEditObject.</summary>
        Public Sub Edit()
            Doc.App.mEditObject = Me
        End Sub

        Public Sub ExitEdit()
            If Doc.App.mEditObject Is Me Then Doc.App.mEditObject = Nothing
        End Sub

        Public Sub GetReferenceKey(ByRef ReferenceKey As Byte(), Optional KeyContext As Integer = 0)
            ReferenceKey = Doc.ReferenceKeyManager.KeyFor(Me)
        End Sub

        ''' <summary>Projects a curve of another sketch (2D or 3D) onto this sketch's plane.</summary>
        Public Function AddByProjectingEntity(Entity As Object) As SketchEntity
            ' Each call makes new, independent curves and points at the projected coordinates; in
            ' Inventor, projected geometry stays linked to its source and follows it when the
            ' source changes.
            If TypeOf Entity Is SketchLine Then
                Dim l = CType(Entity, SketchLine)
                Return SketchLines.AddByTwoPoints(Project(l.StartSketchPoint), Project(l.EndSketchPoint))
            ElseIf TypeOf Entity Is SketchArc Then
                Dim a = CType(Entity, SketchArc)
                Return SketchArcs.AddByCenterStartEndPoint(Project(a.CenterSketchPoint), Project(a.StartSketchPoint),
                                                           Project(a.EndSketchPoint), a.CounterClockwise)
            ElseIf TypeOf Entity Is SketchCircle Then
                Dim c = CType(Entity, SketchCircle)
                Return SketchCircles.AddByCenterRadius(Project(c.CenterSketchPoint), c.Radius)
            ElseIf TypeOf Entity Is SketchPoint Then
                Return SketchPoints.Add(Project(Entity))
            End If
            Dim fit As New ObjectCollection
            If TypeOf Entity Is SketchSpline Then
                For Each p In CType(Entity, SketchSpline).FitPoints
                    fit.Add(Project(p))
                Next
            Else
                For Each p In CType(Entity, SketchSpline3D).FitPoints
                    fit.Add(Project(p))
                Next
            End If
            Return SketchSplines.Add(fit)
        End Function

        Private Function Project(p As Object) As Point2d
            Return Plane.ToSketch(ModelPoint(p))
        End Function

        ''' <summary>After a curve is deleted: its points that no other curve uses leave the sketch.</summary>
        Friend Sub DropUnusedPoints(points As IEnumerable(Of SketchPoint))
            Dim used As New HashSet(Of SketchPoint)
            For Each l As SketchLine In SketchLines.Items
                used.Add(l.mStart) : used.Add(l.mEnd)
            Next
            For Each a As SketchArc In SketchArcs.Items
                used.Add(a.mStart) : used.Add(a.mEnd) : used.Add(a.mCenter)
            Next
            For Each c As SketchCircle In SketchCircles.Items
                used.Add(c.mCenter)
            Next
            For Each sp As SketchSpline In SketchSplines.Items
                used.UnionWith(sp.FitPoints)
            Next
            For Each p In points
                If Not used.Contains(p) Then SketchPoints.Items.Remove(p)
            Next
        End Sub

        ''' <summary>The sketch point for a SketchPoint or Point2d argument (a Point2d gets a new point).</summary>
        Friend Function PointOf(p As Object) As SketchPoint
            If TypeOf p Is SketchPoint Then Return p
            Return SketchPoints.Add(p)
        End Function

        ''' <summary>Model coordinates of a Point, SketchPoint or SketchPoint3D.</summary>
        Friend Shared Function ModelPoint(p As Object) As Point
            If TypeOf p Is SketchPoint3D Then Return CType(p, SketchPoint3D).Geometry
            If TypeOf p Is SketchPoint Then
                Dim sp = CType(p, SketchPoint)
                Return sp.Sketch.Plane.ToModel(sp.Geometry.X, sp.Geometry.Y)
            End If
            Return p
        End Function
    End Class

    Public Class PlanarSketch
        Inherits Sketch

        Friend Sub New(doc As Document, name As String, planarEntity As Object, plane As Plane)
            MyBase.New(doc, name, planarEntity, plane)
        End Sub
    End Class

    Public Class SketchEntity
        Friend ReadOnly Sketch As Sketch
        Friend mEnd As SketchPoint

        Friend Sub New(sketch As Sketch)
            Me.Sketch = sketch
        End Sub

        ''' <summary>The end point of a line, arc or spline.</summary>
        Public ReadOnly Property EndSketchPoint As SketchPoint
            Get
                Return mEnd
            End Get
        End Property
    End Class

    Public Class SketchPoints
        Inherits InvCollection(Of SketchPoint)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        Public Function Add(Point As Point2d, Optional HoleCenter As Boolean = False) As SketchPoint
            ' HoleCenter is ignored here, so no point becomes a hole center, as one does in
            ' Inventor when True is passed.
            Return AddItem(New SketchPoint(mSketch, Point))
        End Function
    End Class

    Public Class SketchPoint
        Inherits SketchEntity

        Private ReadOnly mGeometry As Point2d

        Friend Sub New(sketch As Sketch, p As Point2d)
            MyBase.New(sketch)
            mGeometry = New Point2d(p.X, p.Y)
        End Sub

        ''' <summary>The coordinates given at creation (cm).</summary>
        Public ReadOnly Property Geometry As Point2d
            Get
                Return New Point2d(mGeometry.X, mGeometry.Y)
            End Get
        End Property

        ''' <summary>Point takes this point's place in the sketch's curves and leaves the sketch.</summary>
        Public Sub Merge(Point As SketchPoint)
            If Point Is Me OrElse Point Is Nothing Then Return
            For Each l As SketchLine In Sketch.SketchLines.Items
                If l.StartSketchPoint Is Point Then l.mStart = Me
                If l.mEnd Is Point Then l.mEnd = Me
            Next
            For Each a As SketchArc In Sketch.SketchArcs.Items
                If a.StartSketchPoint Is Point Then a.mStart = Me
                If a.mEnd Is Point Then a.mEnd = Me
                If a.mCenter Is Point Then a.mCenter = Me
            Next
            For Each c As SketchCircle In Sketch.SketchCircles.Items
                If c.mCenter Is Point Then c.mCenter = Me
            Next
            For Each s As SketchSpline In Sketch.SketchSplines.Items
                For i = 0 To s.FitPoints.Count - 1
                    If s.FitPoints(i) Is Point Then s.FitPoints(i) = Me
                Next
                s.mEnd = s.FitPoints(s.FitPoints.Count - 1)
            Next
            Sketch.SketchPoints.Items.Remove(Point)
        End Sub

        Public Sub GetReferenceKey(ByRef ReferenceKey As Byte(), Optional KeyContext As Integer = 0)
            ReferenceKey = Sketch.Doc.ReferenceKeyManager.KeyFor(Me)
        End Sub
    End Class

    Public Class SketchLines
        Inherits InvCollection(Of SketchLine)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        ''' <summary>Each point: a SketchPoint, or a Point2d for a new point.</summary>
        Public Function AddByTwoPoints(StartPoint As Object, EndPoint As Object) As SketchLine
            Return AddItem(New SketchLine(mSketch, mSketch.PointOf(StartPoint), mSketch.PointOf(EndPoint)))
        End Function
    End Class

    Public Class SketchLine
        Inherits SketchEntity

        Friend mStart As SketchPoint

        Friend Sub New(sketch As Sketch, startPoint As SketchPoint, endPoint As SketchPoint)
            MyBase.New(sketch)
            mStart = startPoint
            mEnd = endPoint
        End Sub

        Public ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return mStart
            End Get
        End Property

        Public ReadOnly Property Geometry As LineSegment2d
            Get
                Return New LineSegment2d(mStart.Geometry, mEnd.Geometry)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Dim a = mStart.Geometry, b = mEnd.Geometry
                Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            End Get
        End Property

        ''' <summary>Construction lines are not taken into profiles.</summary>
        Public Property Construction As Boolean

        Public Sub Delete()
            Sketch.SketchLines.Items.Remove(Me)
            Sketch.DropUnusedPoints({mStart, mEnd})
        End Sub

        Public Sub GetReferenceKey(ByRef ReferenceKey As Byte(), Optional KeyContext As Integer = 0)
            ReferenceKey = Sketch.Doc.ReferenceKeyManager.KeyFor(Me)
        End Sub
    End Class

    Public Class SketchArcs
        Inherits InvCollection(Of SketchArc)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        ''' <summary>Each point: a SketchPoint, or a Point2d for a new point.</summary>
        Public Function AddByCenterStartEndPoint(CenterPoint As Object, StartPoint As Object, EndPoint As Object,
                                                 Optional CounterClockwise As Object = True) As SketchArc
            Return AddItem(New SketchArc(mSketch, mSketch.PointOf(CenterPoint), mSketch.PointOf(StartPoint),
                                         mSketch.PointOf(EndPoint), CBool(CounterClockwise)))
        End Function
    End Class

    Public Class SketchArc
        Inherits SketchEntity

        Friend mStart, mCenter As SketchPoint

        Friend Sub New(sketch As Sketch, center As SketchPoint, startPoint As SketchPoint, endPoint As SketchPoint, ccw As Boolean)
            MyBase.New(sketch)
            mCenter = center
            mStart = startPoint
            mEnd = endPoint
            CounterClockwise = ccw
        End Sub

        Public ReadOnly Property CenterSketchPoint As SketchPoint
            Get
                Return mCenter
            End Get
        End Property

        Public ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return mStart
            End Get
        End Property

        ''' <summary>The direction given at creation, from the start to the end point.</summary>
        Public ReadOnly Property CounterClockwise As Boolean

        Public Sub Delete()
            Sketch.SketchArcs.Items.Remove(Me)
            Sketch.DropUnusedPoints({mStart, mEnd, mCenter})
        End Sub
    End Class

    Public Class SketchCircles
        Inherits InvCollection(Of SketchCircle)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        Public Function AddByCenterRadius(CenterPoint As Object, Radius As Double) As SketchCircle
            Return AddItem(New SketchCircle(mSketch, mSketch.PointOf(CenterPoint), Radius))
        End Function
    End Class

    Public Class SketchCircle
        Inherits SketchEntity

        Friend mCenter As SketchPoint

        Friend Sub New(sketch As Sketch, center As SketchPoint, radius As Double)
            MyBase.New(sketch)
            mCenter = center
            Me.Radius = radius
        End Sub

        Public ReadOnly Property CenterSketchPoint As SketchPoint
            Get
                Return mCenter
            End Get
        End Property

        Public Property Radius As Double

        Public Sub Delete()
            Sketch.SketchCircles.Items.Remove(Me)
            Sketch.DropUnusedPoints({mCenter})
        End Sub
    End Class

    Public Class SketchSplines
        Inherits InvCollection(Of SketchSpline)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        ''' <summary>Fit points: Point2d (new points) or SketchPoint.</summary>
        Public Function Add(FitPoints As ObjectCollection, Optional FitMethod As SplineFitMethodEnum = SplineFitMethodEnum.kSweetSplineFit) As SketchSpline
            Dim pts As New List(Of SketchPoint)
            For Each p In FitPoints
                pts.Add(mSketch.PointOf(p))
            Next
            Return AddItem(New SketchSpline(mSketch, pts, FitMethod))
        End Function
    End Class

    Public Class SketchSpline
        Inherits SketchEntity

        Friend ReadOnly FitPoints As List(Of SketchPoint)

        Friend Sub New(sketch As Sketch, points As List(Of SketchPoint), fitMethod As SplineFitMethodEnum)
            MyBase.New(sketch)
            FitPoints = points
            Me.FitMethod = fitMethod
            mEnd = points(points.Count - 1)
        End Sub

        Public ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return FitPoints(0)
            End Get
        End Property

        Public Property FitMethod As SplineFitMethodEnum

        Public ReadOnly Property FitPointCount As Integer
            Get
                Return FitPoints.Count
            End Get
        End Property

        ''' <summary>Fit point Index, from 1.</summary>
        Public ReadOnly Property Item(Index As Integer) As SketchPoint
            Get
                Return FitPoints(Index - 1)
            End Get
        End Property

        Public Sub Delete()
            Sketch.SketchSplines.Items.Remove(Me)
            Sketch.DropUnusedPoints(FitPoints)
        End Sub
    End Class

    Public Class Profiles
        Inherits InvCollection(Of Profile)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        ''' <summary>A profile of the given entities, or else of all curves of the sketch that are not construction lines.</summary>
        Public Function AddForSolid(Optional Combine As Boolean = True, Optional Entities As Object = Nothing,
                                    Optional Reserved As Object = Nothing) As Profile
            ' Combine and Reserved are ignored, and neither the given entities nor the sketch's
            ' curves are checked for closed loops, so an open chain of lines still gives a
            ' profile; Inventor's AddForSolid fails when the curves enclose no region.
            Dim p As New Profile(mSketch)
            If TypeOf Entities Is ObjectCollection Then
                p.Items.AddRange(CType(Entities, ObjectCollection).Items)
            Else
                For Each l As SketchLine In mSketch.SketchLines.Items
                    If Not l.Construction Then p.Items.Add(l)
                Next
                p.Items.AddRange(mSketch.SketchArcs.Items)
                p.Items.AddRange(mSketch.SketchCircles.Items)
                p.Items.AddRange(mSketch.SketchSplines.Items)
            End If
            If p.Count = 0 Then Throw New ArgumentException("The sketch has no profile.")
            Return AddItem(p)
        End Function
    End Class

    ''' <summary>The curves of a profile (Item from 1); Parent is the sketch.</summary>
    Public Class Profile
        Inherits InvCollection(Of Object)

        Friend Sub New(sketch As Sketch)
            Parent = sketch
        End Sub

        Public ReadOnly Property Parent As Sketch
    End Class

    Public Class DimensionConstraints
        Inherits InvCollection(Of DimensionConstraint)

        Private ReadOnly mSketch As Sketch

        Friend Sub New(sketch As Sketch)
            mSketch = sketch
        End Sub

        Private Function Keep(Of T As DimensionConstraint)(d As T, value As Double) As T
            d.Parameter = mSketch.Doc.NewParameter(value)
            Return AddItem(d)
        End Function

        ''' <summary>Parameter value = 2 * radius; setting it changes the circle's radius.</summary>
        Public Function AddDiameter(Circle As Object, TextPoint As Point2d, Optional Driven As Boolean = False) As DiameterDimConstraint
            ' Driven is ignored, so the parameter still sets the radius, whereas in Inventor a
            ' driven dimension only reports its value.
            Dim d = Keep(New DiameterDimConstraint, 2 * CDbl(Circle.Radius))
            If TypeOf Circle Is SketchCircle Then
                Dim c = CType(Circle, SketchCircle)
                d.Parameter.Driven = Sub(v) c.Radius = v / 2
            End If
            Return d
        End Function

        ''' <summary>Parameter value = distance of the point from the line.</summary>
        Public Function AddOffset(Line As SketchLine, Point As SketchPoint, TextPoint As Point2d,
                                  Optional InterpretDirection As Boolean = False, Optional Driven As Boolean = False) As DimensionConstraint
            ' InterpretDirection and Driven are ignored, and the parameter is not tied to the
            ' points, so changing it moves nothing, unlike a driving dimension in Inventor.
            Dim a = Line.StartSketchPoint.Geometry, b = Line.EndSketchPoint.Geometry, p = Point.Geometry
            Dim len = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            Dim dist = If(len = 0, 0, Math.Abs((b.X - a.X) * (a.Y - p.Y) - (a.X - p.X) * (b.Y - a.Y)) / len)
            Return Keep(New DimensionConstraint, dist)
        End Function

        ''' <summary>Parameter value = horizontal distance of the two points.</summary>
        Public Function AddTwoPointDistance(PointOne As SketchPoint, PointTwo As SketchPoint, Orientation As DimensionOrientationEnum,
                                            TextPoint As Point2d, Optional Driven As Boolean = False) As TwoPointDistanceDimConstraint
            ' Orientation is ignored and the value is always the x difference: points (0, 0) and
            ' (3, 4) give 3 even for an aligned dimension, where Inventor gives 5 (and 4 for a
            ' vertical one).
            Return Keep(New TwoPointDistanceDimConstraint, Math.Abs(PointTwo.Geometry.X - PointOne.Geometry.X))
        End Function
    End Class

    Public Class DimensionConstraint
        Friend Sub New()
        End Sub

        Public Property Parameter As Parameter
            Get
                Return mParameter
            End Get
            Friend Set(value As Parameter)
                mParameter = value
            End Set
        End Property
        Private mParameter As Parameter
    End Class

    Public Class TwoPointDistanceDimConstraint
        Inherits DimensionConstraint
    End Class

    Public Class DiameterDimConstraint
        Inherits DimensionConstraint
    End Class

    Public Class GeometricConstraints
        Inherits InvCollection(Of GeometricConstraint)

        Private Function Keep(kind As String, ParamArray entities As Object()) As GeometricConstraint
            ' Constraints are only stored with their kind and entities, and the projection flags
            ' are ignored; no geometry is moved to meet them, as Inventor's solver would do.
            Return AddItem(New GeometricConstraint(kind, entities))
        End Function

        Public Function AddGround(Entity As Object) As GeometricConstraint
            Return Keep("Ground", Entity)
        End Function

        Public Function AddVertical(Line As Object, Optional ProjectAxis As Boolean = False) As GeometricConstraint
            Return Keep("Vertical", Line)
        End Function

        Public Function AddHorizontal(Line As Object, Optional ProjectAxis As Boolean = False) As GeometricConstraint
            Return Keep("Horizontal", Line)
        End Function

        Public Function AddCollinear(LineOne As Object, LineTwo As Object, Optional ProjectLineOne As Boolean = False,
                                     Optional ProjectLineTwo As Boolean = False) As GeometricConstraint
            Return Keep("Collinear", LineOne, LineTwo)
        End Function

        Public Function AddCoincident(EntityOne As Object, EntityTwo As Object) As GeometricConstraint
            Return Keep("Coincident", EntityOne, EntityTwo)
        End Function

        Public Function AddPerpendicular(LineOne As Object, LineTwo As Object, Optional ProjectLineOne As Boolean = False,
                                         Optional ProjectLineTwo As Boolean = False) As GeometricConstraint
            Return Keep("Perpendicular", LineOne, LineTwo)
        End Function

        Public Function AddSymmetry(EntityOne As Object, EntityTwo As Object, SymmetryLine As Object) As GeometricConstraint
            Return Keep("Symmetry", EntityOne, EntityTwo, SymmetryLine)
        End Function

        Public Function AddEqualLength(LineOne As Object, LineTwo As Object) As GeometricConstraint
            Return Keep("EqualLength", LineOne, LineTwo)
        End Function

        Public Function AddTangent(EntityOne As Object, EntityTwo As Object) As GeometricConstraint
            Return Keep("Tangent", EntityOne, EntityTwo)
        End Function
    End Class

    ''' <summary>A kept constraint: its kind ("Ground", "Vertical", ...) and the entities it joins.</summary>
    Public Class GeometricConstraint
        Friend Sub New(kind As String, entities As Object())
            ConstraintType = kind
            Me.Entities = entities
        End Sub

        Public ReadOnly Property ConstraintType As String
        Public ReadOnly Property Entities As Object()
    End Class

    Public Class Sketches3D
        Inherits InvCollection(Of Sketch3D)

        Private ReadOnly mDoc As Document

        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        Public Function Add() As Sketch3D
            Return AddItem(New Sketch3D(mDoc.NewName("3DSketch")))
        End Function
    End Class

    Public Class Sketch3D
        Friend Sub New(name As String)
            Me.Name = name
            SketchSplines3D = New SketchSplines3D
            Profiles3D = New Profiles3D(Me)
        End Sub

        Public Property Name As String
        Public ReadOnly Property SketchSplines3D As SketchSplines3D
        Public ReadOnly Property GeometricConstraints3D As New GeometricConstraints3D
        Public ReadOnly Property Profiles3D As Profiles3D
        Public Property Visible As Boolean = True

        ''' <summary>A 3D point at the model position of a 2D sketch point.</summary>
        Public Function Include(Entity As Object) As SketchPoint3D
            ' The point is not added to this sketch and keeps no link to the 2D point, whereas
            ' Inventor's included geometry stays associated with its source.
            Return New SketchPoint3D(Sketch.ModelPoint(Entity))
        End Function
    End Class

    Public Class SketchPoint3D
        Private ReadOnly mGeometry As Point

        Friend Sub New(p As Point)
            mGeometry = New Point(p.X, p.Y, p.Z)
        End Sub

        ''' <summary>Model coordinates (cm).</summary>
        Public ReadOnly Property Geometry As Point
            Get
                Return New Point(mGeometry.X, mGeometry.Y, mGeometry.Z)
            End Get
        End Property

        Public Property Construction As Boolean

        ''' <summary>
        ''' Empty here, so nothing is connected, whereas in Inventor the point becomes joined to the
        ''' given entity.
        ''' </summary>
        Public Sub ConnectTo(Entity As Object)
        End Sub
    End Class

    Public Class SketchSplines3D
        Inherits InvCollection(Of SketchSpline3D)

        ''' <summary>Fit points: Point, SketchPoint3D or SketchPoint (taken at its model position).</summary>
        Public Function Add(FitPoints As ObjectCollection, Optional FitMethod As SplineFitMethodEnum = SplineFitMethodEnum.kSweetSplineFit) As SketchSpline3D
            Dim pts As New List(Of SketchPoint3D)
            For Each p In FitPoints
                pts.Add(If(TypeOf p Is SketchPoint3D, CType(p, SketchPoint3D), New SketchPoint3D(Sketch.ModelPoint(p))))
            Next
            Return AddItem(New SketchSpline3D(pts, FitMethod))
        End Function
    End Class

    Public Class SketchSpline3D
        Friend ReadOnly FitPoints As List(Of SketchPoint3D)

        Friend Sub New(points As List(Of SketchPoint3D), fitMethod As SplineFitMethodEnum)
            FitPoints = points
            Me.FitMethod = fitMethod
        End Sub

        Public Property FitMethod As SplineFitMethodEnum

        Public ReadOnly Property StartSketchPoint As SketchPoint3D
            Get
                Return FitPoints(0)
            End Get
        End Property

        Public ReadOnly Property EndSketchPoint As SketchPoint3D
            Get
                Return FitPoints(FitPoints.Count - 1)
            End Get
        End Property

        Public ReadOnly Property FitPointCount As Integer
            Get
                Return FitPoints.Count
            End Get
        End Property

        ''' <summary>Fit point Index, from 1.</summary>
        Public ReadOnly Property Item(Index As Integer) As SketchPoint3D
            Get
                Return FitPoints(Index - 1)
            End Get
        End Property
    End Class

    Public Class GeometricConstraints3D
        Inherits InvCollection(Of GeometricConstraint)

        Public Function AddTangent(EntityOne As Object, EntityTwo As Object) As GeometricConstraint
            Return AddItem(New GeometricConstraint("Tangent", {EntityOne, EntityTwo}))
        End Function
    End Class

    Public Class Profiles3D
        Inherits InvCollection(Of Profile3D)

        Private ReadOnly mSketch As Sketch3D

        Friend Sub New(sketch As Sketch3D)
            mSketch = sketch
        End Sub

        ''' <summary>An open profile of the sketch's splines.</summary>
        Public Function AddOpen(Optional Entities As Object = Nothing) As Profile3D
            ' Entities is ignored, and the profile records no curves, only its sketch, whereas
            ' Inventor builds the open profile from curves.
            Return AddItem(New Profile3D(mSketch))
        End Function
    End Class

    Public Class Profile3D
        Friend Sub New(sketch As Sketch3D)
            Parent = sketch
        End Sub

        Public ReadOnly Property Parent As Sketch3D
    End Class

End Namespace
