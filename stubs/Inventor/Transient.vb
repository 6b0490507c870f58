' Part of the in-memory stand-in for the Inventor API (see Application.vb): transient geometry and
' transient objects (points, vectors, planes, colours, object and edge collections).

Namespace Inventor

    Public Class TransientGeometry
        Public Function CreatePoint2d(Optional XCoord As Double = 0, Optional YCoord As Double = 0) As Point2d
            Return New Point2d(XCoord, YCoord)
        End Function

        Public Function CreatePoint(Optional XCoord As Double = 0, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As Point
            Return New Point(XCoord, YCoord, ZCoord)
        End Function

        Public Function CreateUnitVector(Optional XCoord As Double = 1, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As UnitVector
            Return New UnitVector(XCoord, YCoord, ZCoord)
        End Function
    End Class

    Public Class TransientObjects
        Public Function CreateObjectCollection(Optional ObjectList As Object = Nothing) As ObjectCollection
            ' ObjectList is ignored and the collection always starts empty, whereas Inventor fills
            ' it with the objects passed.
            Return New ObjectCollection
        End Function

        Public Function CreateEdgeCollection(Optional ObjectList As Object = Nothing) As EdgeCollection
            ' ObjectList is ignored here too.
            Return New EdgeCollection
        End Function

        Public Function CreateColor(Red As Integer, Green As Integer, Blue As Integer, Optional Opacity As Double = 1) As Color
            Return New Color With {.Red = Red, .Green = Green, .Blue = Blue, .Opacity = Opacity}
        End Function
    End Class

    Public Class ObjectCollection
        Inherits InvCollection(Of Object)

        Public Sub Add(Item As Object)
            Items.Add(Item)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class EdgeCollection
        Inherits InvCollection(Of Object)

        Public Sub Add(Edge As Object)
            Items.Add(Edge)
        End Sub
    End Class

    Public Class Color
        Public Property Red As Integer
        Public Property Green As Integer
        Public Property Blue As Integer
        Public Property Opacity As Double = 1
    End Class

    Public Class Point
        Friend Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    Public Class Point2d
        Friend Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub

        Public Property X As Double
        Public Property Y As Double
    End Class

    ''' <summary>A direction of length 1 (components of axis directions stay exactly 0 or ±1).</summary>
    Public Class UnitVector
        Friend Sub New(x As Double, y As Double, z As Double)
            Dim l = Math.Sqrt(x * x + y * y + z * z)
            If l = 0 Then l = 1
            If l = 1 Then
                Me.X = x : Me.Y = y : Me.Z = z
            Else
                Me.X = x / l : Me.Y = y / l : Me.Z = z / l
            End If
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Friend Function Cross(v As UnitVector) As UnitVector
            Return New UnitVector(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
    End Class

    ''' <summary>A plane with its root point and normal; XAxis is the in-plane x direction a sketch on it uses.</summary>
    Public Class Plane
        Friend Sub New(rootPoint As Point, xAxis As UnitVector, normal As UnitVector)
            Me.RootPoint = rootPoint
            Me.XAxis = xAxis
            Me.Normal = normal
        End Sub

        Public ReadOnly Property RootPoint As Point
        Public ReadOnly Property Normal As UnitVector
        Friend ReadOnly XAxis As UnitVector

        ''' <summary>Model point of sketch coordinates (x, y) on this plane.</summary>
        Friend Function ToModel(x As Double, y As Double) As Point
            Dim yAxis = Normal.Cross(XAxis)
            Return New Point(RootPoint.X + x * XAxis.X + y * yAxis.X,
                             RootPoint.Y + x * XAxis.Y + y * yAxis.Y,
                             RootPoint.Z + x * XAxis.Z + y * yAxis.Z)
        End Function

        ''' <summary>Sketch coordinates of a model point projected onto this plane.</summary>
        Friend Function ToSketch(p As Point) As Point2d
            Dim yAxis = Normal.Cross(XAxis)
            Dim dx = p.X - RootPoint.X, dy = p.Y - RootPoint.Y, dz = p.Z - RootPoint.Z
            Return New Point2d(dx * XAxis.X + dy * XAxis.Y + dz * XAxis.Z, dx * yAxis.X + dy * yAxis.Y + dz * yAxis.Z)
        End Function

        ''' <summary>The same plane moved by offset along its normal.</summary>
        Friend Function Offset(distance As Double) As Plane
            Return New Plane(New Point(RootPoint.X + distance * Normal.X, RootPoint.Y + distance * Normal.Y,
                                       RootPoint.Z + distance * Normal.Z), XAxis, Normal)
        End Function
    End Class

    Public Class Circle
        Friend Sub New(center As Point)
            Me.Center = center
        End Sub

        Public ReadOnly Property Center As Point
    End Class

    Public Class LineSegment2d
        Friend Sub New(startPoint As Point2d, endPoint As Point2d)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
        End Sub

        Public ReadOnly Property StartPoint As Point2d
        Public ReadOnly Property EndPoint As Point2d
    End Class

End Namespace
