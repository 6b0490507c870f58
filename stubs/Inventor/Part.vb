' Part of the in-memory stand-in for the Inventor API (see Application.vb): part component
' definition, features, parameters, work geometry, faces and edges. Features keep their inputs;
' nothing is solved or modelled, except that extrusions and revolutions get their planar end faces.

Namespace Inventor

    Public Class ComponentDefinition
        Friend ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
            Sketches = New PlanarSketches(doc)
            Features = New PartFeatures(doc)
        End Sub

        Public ReadOnly Property Sketches As PlanarSketches
        ''' <summary>All features of the part, in the order created.</summary>
        Public ReadOnly Property Features As PartFeatures
    End Class

    ''' <summary>A new part has the origin planes YZ, XZ, XY (Item 1 to 3) and the axes X, Y, Z.</summary>
    Public Class PartComponentDefinition
        Inherits ComponentDefinition

        Friend Sub New(doc As Document)
            MyBase.New(doc)
            Dim o As New Point(0, 0, 0)
            Dim ex As New UnitVector(1, 0, 0), ey As New UnitVector(0, 1, 0), ez As New UnitVector(0, 0, 1)
            ' Visible keeps its default True on these origin planes, while in a new Inventor part
            ' the origin work planes are hidden.
            WorkPlanes.Items.Add(New WorkPlane("YZ Plane", New Plane(o, ey, ex)))
            WorkPlanes.Items.Add(New WorkPlane("XZ Plane", New Plane(o, ez, ey)))
            WorkPlanes.Items.Add(New WorkPlane("XY Plane", New Plane(o, ex, ez)))
            WorkAxes.Items.Add(New WorkAxis("X Axis", o, ex))
            WorkAxes.Items.Add(New WorkAxis("Y Axis", o, ey))
            WorkAxes.Items.Add(New WorkAxis("Z Axis", o, ez))
            Sketches3D = New Sketches3D(doc)
        End Sub

        Public ReadOnly Property Sketches3D As Sketches3D
        Public ReadOnly Property WorkPlanes As New WorkPlanes
        Public ReadOnly Property WorkAxes As New WorkAxes
    End Class

    Public Class PartFeatures
        Inherits InvCollection(Of PartFeature)

        Friend Sub New(doc As Document)
            ExtrudeFeatures = New ExtrudeFeatures(doc, Me)
            RevolveFeatures = New RevolveFeatures(doc, Me)
            CoilFeatures = New CoilFeatures(doc, Me)
            CircularPatternFeatures = New CircularPatternFeatures(doc, Me)
            SweepFeatures = New SweepFeatures(doc, Me)
            LoftFeatures = New LoftFeatures(doc, Me)
        End Sub

        Public ReadOnly Property ExtrudeFeatures As ExtrudeFeatures
        Public ReadOnly Property RevolveFeatures As RevolveFeatures
        Public ReadOnly Property CoilFeatures As CoilFeatures
        Public ReadOnly Property CircularPatternFeatures As CircularPatternFeatures
        Public ReadOnly Property SweepFeatures As SweepFeatures
        Public ReadOnly Property LoftFeatures As LoftFeatures

        Public Function CreatePath(ProfilePathSegment As Object) As Path
            Return New Path(ProfilePathSegment)
        End Function
    End Class

    ''' <summary>Base of the feature collections: a new feature is also added to PartFeatures.</summary>
    Public MustInherit Class FeaturesBase(Of T As PartFeature)
        Inherits InvCollection(Of T)

        Friend ReadOnly Doc As Document
        Private ReadOnly mAll As PartFeatures

        Friend Sub New(doc As Document, all As PartFeatures)
            Me.Doc = doc
            mAll = all
        End Sub

        Friend Function Keep(f As T) As T
            Items.Add(f)
            mAll.Items.Add(f)
            Return f
        End Function
    End Class

    Public MustInherit Class PartFeature
        Friend ReadOnly Doc As Document

        Friend Sub New(doc As Document, prefix As String, operation As PartFeatureOperationEnum)
            Me.Doc = doc
            Name = doc.NewName(prefix)
            Me.Operation = operation
            AttributeSets = New AttributeSets(doc, Me)
        End Sub

        ''' <summary>Extrusion1, Revolution1, Coil1, CircularPattern1, Sweep1, Loft1 (unique in the part).</summary>
        Public Property Name As String
        Public ReadOnly Property Operation As PartFeatureOperationEnum
        Public ReadOnly Property FeatureDimensions As New FeatureDimensions
        Public ReadOnly Property AttributeSets As AttributeSets
        Public ReadOnly Property Faces As New Faces
        Public Property Suppressed As Boolean

        ''' <summary>Adds a feature dimension with a new parameter (default name d0, d1, ...).</summary>
        Friend Function AddDimension(value As Double) As Parameter
            Dim p = Doc.NewParameter(value)
            FeatureDimensions.Items.Add(New FeatureDimension(p))
            Return p
        End Function

        ''' <summary>A planar face on plane with the given circle edges (model centres).</summary>
        Friend Sub AddFace(plane As Plane, centres As List(Of Point))
            Dim f As New Face(plane)
            For Each c In centres
                f.Edges.Items.Add(New Edge(New Circle(c)))
            Next
            Faces.Items.Add(f)
        End Sub
    End Class

    Public Class ExtrudeFeatures
        Inherits FeaturesBase(Of ExtrudeFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function AddByDistanceExtent(Profile As Profile, Distance As Object, ExtentDirection As PartFeatureExtentDirectionEnum,
                                            Operation As PartFeatureOperationEnum, Optional TaperAngle As Object = Nothing) As ExtrudeFeature
            ' TaperAngle is ignored in this stub, while Inventor tapers the extrusion's sides by
            ' it.
            Dim f = Keep(New ExtrudeFeature(Doc, Profile, ExtentDirection, Operation))
            f.AddDimension(CDbl(Distance))
            f.MakeFaces(CDbl(Distance))
            Return f
        End Function

        Public Function AddByThroughAllExtent(Profile As Profile, ExtentDirection As PartFeatureExtentDirectionEnum,
                                              Operation As PartFeatureOperationEnum, Optional TaperAngle As Object = Nothing) As ExtrudeFeature
            ' This stub keeps only the inputs of a through-all extrusion and builds no faces,
            ' unlike its distance extrusions; TaperAngle is ignored, while Inventor applies it.
            Return Keep(New ExtrudeFeature(Doc, Profile, ExtentDirection, Operation))
        End Function
    End Class

    Public Class ExtrudeFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, profile As Profile, direction As PartFeatureExtentDirectionEnum, operation As PartFeatureOperationEnum)
            MyBase.New(doc, "Extrusion", operation)
            Me.Profile = profile
            Me.ExtentDirection = direction
        End Sub

        Public Property Profile As Profile
        Public ReadOnly Property ExtentDirection As PartFeatureExtentDirectionEnum

        ''' <summary>Start face on the sketch plane and end face at the distance, each with the profile's circles as edges.</summary>
        Friend Sub MakeFaces(distance As Double)
            Dim sk = Profile.Parent
            Dim sign As Double = If(ExtentDirection = PartFeatureExtentDirectionEnum.kNegativeExtentDirection, -1, 1)
            Dim n = sk.Plane.Normal
            Dim back As New UnitVector(-sign * n.X, -sign * n.Y, -sign * n.Z)
            Dim front As New UnitVector(sign * n.X, sign * n.Y, sign * n.Z)
            Dim startCentres As New List(Of Point), endCentres As New List(Of Point)
            Dim endPlane = sk.Plane.Offset(sign * distance)
            ' Only circles of the profile become edges here, and of each only its centre is kept;
            ' lines and arcs give none, whereas Inventor's faces carry every edge that bounds
            ' them.
            For Each e In Profile.Items
                If TypeOf e Is SketchCircle Then
                    Dim g = CType(e, SketchCircle).CenterSketchPoint.Geometry
                    startCentres.Add(sk.Plane.ToModel(g.X, g.Y))
                    endCentres.Add(endPlane.ToModel(g.X, g.Y))
                End If
            Next
            AddFace(New Plane(sk.Plane.RootPoint, sk.Plane.XAxis, back), startCentres)
            AddFace(New Plane(endPlane.RootPoint, sk.Plane.XAxis, front), endCentres)
        End Sub
    End Class

    Public Class RevolveFeatures
        Inherits FeaturesBase(Of RevolveFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function AddFull(Profile As Profile, AxisEntity As Object, Operation As PartFeatureOperationEnum) As RevolveFeature
            Dim f = Keep(New RevolveFeature(Doc, Profile, AxisEntity, Operation))
            f.MakeFaces()
            Return f
        End Function

        Public Function AddByAngle(Profile As Profile, AxisEntity As Object, Angle As Object,
                                   ExtentDirection As PartFeatureExtentDirectionEnum, Operation As PartFeatureOperationEnum) As RevolveFeature
            ' ExtentDirection is ignored and no faces are built in this stub, while Inventor
            ' revolves to the side the direction gives and creates the feature's faces.
            Dim f = Keep(New RevolveFeature(Doc, Profile, AxisEntity, Operation))
            f.AddDimension(CDbl(Angle))
            Return f
        End Function
    End Class

    Public Class RevolveFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, profile As Profile, axis As Object, operation As PartFeatureOperationEnum)
            MyBase.New(doc, "Revolution", operation)
            Me.Profile = profile
            AxisEntity = axis
        End Sub

        Public ReadOnly Property Profile As Profile
        Public ReadOnly Property AxisEntity As Object

        ''' <summary>For an axis line of the profile's sketch: the planar end faces at both ends along the axis, with a circle edge.</summary>
        Friend Sub MakeFaces()
            ' Unlike Inventor, which builds faces from the swept profile, this stub puts one
            ' planar face at each end of the profile's line and arc endpoints along the axis, its
            ' normal pointing away from the profile along the axis, with a single circle edge
            ' centred on the axis; an axis that is not a sketch line, or a profile of circles
            ' only, gives no faces.
            Dim axis = TryCast(AxisEntity, SketchLine)
            If axis Is Nothing OrElse Profile Is Nothing Then Return
            Dim pl = Profile.Parent.Plane
            Dim a = axis.StartSketchPoint.Geometry, b = axis.EndSketchPoint.Geometry
            Dim len = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            If len = 0 Then Return
            Dim ux = (b.X - a.X) / len, uy = (b.Y - a.Y) / len
            Dim tMin = Double.MaxValue, tMax = Double.MinValue
            For Each e In Profile.Items
                For Each p In EntityPoints(e)
                    Dim t = (p.X - a.X) * ux + (p.Y - a.Y) * uy
                    tMin = Math.Min(tMin, t) : tMax = Math.Max(tMax, t)
                Next
            Next
            If tMin > tMax Then Return
            Dim dirModel = pl.ToModel(ux, uy), o = pl.RootPoint
            Dim d As New UnitVector(dirModel.X - o.X, dirModel.Y - o.Y, dirModel.Z - o.Z)
            For Each t In {tMin, tMax}
                Dim c = pl.ToModel(a.X + t * ux, a.Y + t * uy)
                Dim s As Double = If(t = tMin, -1, 1)
                Dim n As New UnitVector(s * d.X, s * d.Y, s * d.Z)
                AddFace(New Plane(c, Perpendicular(n), n), New List(Of Point) From {c})
            Next
        End Sub

        Private Shared Iterator Function EntityPoints(e As Object) As IEnumerable(Of Point2d)
            If TypeOf e Is SketchLine Then
                Yield CType(e, SketchLine).StartSketchPoint.Geometry
                Yield CType(e, SketchLine).EndSketchPoint.Geometry
            ElseIf TypeOf e Is SketchArc Then
                Yield CType(e, SketchArc).StartSketchPoint.Geometry
                Yield CType(e, SketchArc).EndSketchPoint.Geometry
            End If
        End Function

        Private Shared Function Perpendicular(n As UnitVector) As UnitVector
            If Math.Abs(n.X) < 0.9 Then Return n.Cross(New UnitVector(1, 0, 0))
            Return n.Cross(New UnitVector(0, 1, 0))
        End Function
    End Class

    Public Class CoilFeatures
        Inherits FeaturesBase(Of CoilFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function AddByRevolutionAndHeight(Profile As Profile, AxisEntity As Object, Revolution As Object, Height As Object,
                                                 Operation As PartFeatureOperationEnum, Optional ClockwiseRotation As Object = False,
                                                 Optional AxisDirectionReversed As Object = False, Optional TaperAngle As Object = Nothing,
                                                 Optional IsSolid As Object = Nothing) As CoilFeature
            ' AxisDirectionReversed, TaperAngle and IsSolid are ignored in this stub, while
            ' Inventor uses them to flip the coil's axis, taper it and choose a solid or surface
            ' result.
            Dim f = Keep(New CoilFeature(Doc, Profile, AxisEntity, Operation))
            f.ClockwiseRotation = CBool(ClockwiseRotation)
            f.AddDimension(CDbl(Height))
            f.AddDimension(CDbl(Revolution))
            Return f
        End Function
    End Class

    ''' <summary>FeatureDimensions: Item(1) height, Item(2) revolutions.</summary>
    Public Class CoilFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, profile As Profile, axis As Object, operation As PartFeatureOperationEnum)
            MyBase.New(doc, "Coil", operation)
            Me.Profile = profile
            AxisEntity = axis
        End Sub

        Public Property Profile As Profile
        Public ReadOnly Property AxisEntity As Object
        Public Property ClockwiseRotation As Boolean

        Public Sub SetRevolutionAndHeightExtent(Revolution As Object, Height As Object)
            FeatureDimensions(1).Parameter.Value = CDbl(Height)
            FeatureDimensions(2).Parameter.Value = CDbl(Revolution)
        End Sub
    End Class

    Public Class CircularPatternFeatures
        Inherits FeaturesBase(Of CircularPatternFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function Add(ParentFeatures As ObjectCollection, AxisEntity As Object, NaturalAxisDirection As Boolean,
                            Count As Object, Angle As Object, Optional FitWithinAngle As Boolean = True,
                            Optional ComputeType As Object = PatternComputeTypeEnum.kIdenticalCompute) As CircularPatternFeature
            ' NaturalAxisDirection, FitWithinAngle and ComputeType are ignored in this stub, while
            ' Inventor uses them for the pattern's direction, its spacing within the angle and how
            ' the copies are computed.
            Dim f = Keep(New CircularPatternFeature(Doc, ParentFeatures, AxisEntity))
            f.AddDimension(CDbl(Angle))
            f.AddDimension(CDbl(Count))
            Return f
        End Function
    End Class

    ''' <summary>FeatureDimensions: Item(1) angle (rad), Item(2) count.</summary>
    Public Class CircularPatternFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, parents As ObjectCollection, axis As Object)
            MyBase.New(doc, "CircularPattern", PartFeatureOperationEnum.kJoinOperation)
            ParentFeatures = New ObjectCollection
            For Each p In parents
                ParentFeatures.Add(p)
            Next
            AxisEntity = axis
        End Sub

        Public ReadOnly Property ParentFeatures As ObjectCollection
        Public ReadOnly Property AxisEntity As Object
    End Class

    Public Class SweepFeatures
        Inherits FeaturesBase(Of SweepFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function AddUsingPathAndGuideRail(Profile As Profile, Path As Path, GuideRail As Path, Operation As PartFeatureOperationEnum,
                                                 ProfileScaling As SweepProfileScalingEnum) As SweepFeature
            ' ProfileScaling is ignored in this stub, while Inventor uses it to decide how the
            ' profile is scaled along the guide rail.
            Return Keep(New SweepFeature(Doc, Profile, Path, GuideRail, Operation))
        End Function
    End Class

    Public Class SweepFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, profile As Profile, path As Path, guideRail As Path, operation As PartFeatureOperationEnum)
            MyBase.New(doc, "Sweep", operation)
            Me.Profile = profile
            Me.Path = path
            Me.GuideRail = guideRail
        End Sub

        Public ReadOnly Property Profile As Profile
        Public ReadOnly Property Path As Path
        Public ReadOnly Property GuideRail As Path
    End Class

    Public Class LoftFeatures
        Inherits FeaturesBase(Of LoftFeature)

        Friend Sub New(doc As Document, all As PartFeatures)
            MyBase.New(doc, all)
        End Sub

        Public Function CreateLoftDefinition(Sections As ObjectCollection, Operation As PartFeatureOperationEnum) As LoftDefinition
            Return New LoftDefinition(Sections, Operation)
        End Function

        Public Function Add(LoftDefinition As LoftDefinition) As LoftFeature
            Return Keep(New LoftFeature(Doc, LoftDefinition))
        End Function
    End Class

    Public Class LoftDefinition
        Friend Sub New(sections As ObjectCollection, operation As PartFeatureOperationEnum)
            Me.Sections = New ObjectCollection
            For Each s In sections
                Me.Sections.Add(s)
            Next
            Me.Operation = operation
        End Sub

        Public ReadOnly Property Sections As ObjectCollection
        Public ReadOnly Property Operation As PartFeatureOperationEnum
        Public ReadOnly Property LoftRails As New LoftRails
    End Class

    Public Class LoftRails
        Inherits InvCollection(Of Object)

        Public Sub Add(Entity As Object)
            Items.Add(Entity)
        End Sub
    End Class

    Public Class LoftFeature
        Inherits PartFeature

        Friend Sub New(doc As Document, definition As LoftDefinition)
            MyBase.New(doc, "Loft", definition.Operation)
            Me.Definition = definition
        End Sub

        Public ReadOnly Property Definition As LoftDefinition
    End Class

    ''' <summary>A sweep path along one curve (a 3D spline).</summary>
    Public Class Path
        Friend Sub New(curve As Object)
            Me.Curve = curve
        End Sub

        Friend ReadOnly Curve As Object
    End Class

    Public Class FeatureDimensions
        Inherits InvCollection(Of FeatureDimension)
    End Class

    Public Class FeatureDimension
        Friend Sub New(parameter As Parameter)
            Me.Parameter = parameter
        End Sub

        Public ReadOnly Property Parameter As Parameter
    End Class

    ''' <summary>A named value (cm, rad or a count). Default names d0, d1, ... are unique in the document.</summary>
    Public Class Parameter
        Private mValue As Double
        ''' <summary>What a driving dimension changes when the value is set (e.g. a circle's radius).</summary>
        Friend Driven As Action(Of Double)

        Friend Sub New(name As String, value As Double)
            Me.Name = name
            mValue = value
        End Sub

        Public Property Name As String

        Public Property Value As Double
            Get
                Return mValue
            End Get
            Set(v As Double)
                mValue = v
                If Driven IsNot Nothing Then Driven(v)
            End Set
        End Property
    End Class

    Public Class WorkPlanes
        Inherits InvCollection(Of WorkPlane)

        Friend Overrides Function KeyOf(x As WorkPlane) As String
            Return x.Name
        End Function

        ''' <summary>Plane: a WorkPlane or a planar Face.</summary>
        Public Function AddByPlaneAndOffset(Plane As Object, Offset As Object, Optional Construction As Boolean = False) As WorkPlane
            Dim p As Plane = If(TypeOf Plane Is WorkPlane, CType(Plane, WorkPlane).Plane, CType(Plane, Face).Geometry)
            Return AddItem(New WorkPlane("Work Plane" & (Count - 2), p.Offset(CDbl(Offset))))
        End Function

        ''' <summary>Points: SketchPoint3D, SketchPoint or Point.</summary>
        Public Function AddByThreePoints(Point1 As Object, Point2 As Object, Point3 As Object, Optional Construction As Boolean = False) As WorkPlane
            Dim a = Sketch.ModelPoint(Point1), b = Sketch.ModelPoint(Point2), c = Sketch.ModelPoint(Point3)
            Dim x As New UnitVector(b.X - a.X, b.Y - a.Y, b.Z - a.Z)
            Dim v As New UnitVector(c.X - a.X, c.Y - a.Y, c.Z - a.Z)
            Return AddItem(New WorkPlane("Work Plane" & (Count - 2), New Plane(a, x, x.Cross(v))))
        End Function
    End Class

    Public Class WorkPlane
        Friend Sub New(name As String, plane As Plane)
            Me.Name = name
            Me.Plane = plane
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Plane As Plane
        Public Property Visible As Boolean = True
    End Class

    Public Class WorkAxes
        Inherits InvCollection(Of WorkAxis)

        Public Function AddFixed(Point As Point, Direction As Object, Optional Construction As Boolean = False) As WorkAxis
            Dim d = CType(Direction, UnitVector)
            Return AddItem(New WorkAxis("Work Axis" & (Count - 2), Point, d))
        End Function
    End Class

    Public Class WorkAxis
        Friend Sub New(name As String, point As Point, direction As UnitVector)
            Me.Name = name
            RootPoint = point
            Me.Direction = direction
        End Sub

        Public ReadOnly Property Name As String
        Friend ReadOnly RootPoint As Point
        Friend ReadOnly Direction As UnitVector
    End Class

    Public Class Faces
        Inherits InvCollection(Of Face)
    End Class

    ''' <summary>A planar face: Geometry is its Plane.</summary>
    Public Class Face
        Friend Sub New(plane As Plane)
            Geometry = plane
        End Sub

        Public ReadOnly Property Geometry As Plane
        Public ReadOnly Property SurfaceType As SurfaceTypeEnum = SurfaceTypeEnum.kPlaneSurface
        Public ReadOnly Property Edges As New Edges
        ''' <summary>
        ''' IsParamReversed is never set and stays False in this stub, whereas Inventor reports
        ''' whether the face runs opposite its surface; the faces built here get a plane whose
        ''' normal already points out of the feature.
        ''' </summary>
        Public ReadOnly Property IsParamReversed As Boolean
    End Class

    Public Class Edges
        Inherits InvCollection(Of Edge)
    End Class

    ''' <summary>A circular edge: Geometry is its Circle.</summary>
    Public Class Edge
        Friend Sub New(circle As Circle)
            Geometry = circle
        End Sub

        Public ReadOnly Property Geometry As Circle
        Public ReadOnly Property CurveType As CurveTypeEnum = CurveTypeEnum.kCircleCurve
    End Class

End Namespace
