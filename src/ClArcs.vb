Option Strict Off
Option Explicit On

''' <summary>
''' A chain of circular arcs through a point list varPI(n-1, 1) (x, y in sketch units). The points
''' are taken in triples that share their ends, p0-p1-p2, p2-p3-p4, ..., and each triple gives the
''' arc from its first to its third point through the middle one. With an even count the last
''' point is left over: its arc runs from the second-to-last to the last point on the circle
''' through the last three points. Arc k ends where arc k+1 starts, the first arc starts at the
''' first point and the last one ends at the last point. Collinear points, and a list of two
''' points, give a flat arc. Repeated points are skipped; fewer than two points give no arc.
''' </summary>
Friend Class ClArcs
    Implements IEnumerable

    ''' <summary>Radius of a flat arc as a multiple of its chord; it bulges by chord / 8000.</summary>
    Private Const flatFactor As Double = 1000

    Private arcs As New List(Of ClArc)

    Public Sub New(ByVal points(,) As Double)
        Dim p As New List(Of ClGearPoint)
        Dim k As Integer
        For k = 0 To points.GetUpperBound(0)
            Dim pt As New ClGearPoint(points(k, 0), points(k, 1))
            If p.Count = 0 OrElse p(p.Count - 1).distance(pt) > 0 Then p.Add(pt)
        Next
        k = 0
        Do While k + 2 < p.Count
            addArc(p(k), p(k + 1), p(k + 2), p(k), p(k + 2))
            k = k + 2
        Loop
        If k + 1 < p.Count Then
            If k > 0 Then
                addArc(p(k - 1), p(k), p(k + 1), p(k), p(k + 1))
            Else
                addArc(p(k), p(k + 1), p(k + 1), p(k), p(k + 1))
            End If
        End If
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return arcs.GetEnumerator()
    End Function

    ''' <summary>
    ''' Adds the arc from fromPt to toPt on the circle through p0, p1 and p2, running the way
    ''' p0-p1-p2 turns: counter-clockwise when the chords turn left.
    ''' </summary>
    Private Sub addArc(ByVal p0 As ClGearPoint, ByVal p1 As ClGearPoint, ByVal p2 As ClGearPoint, ByVal fromPt As ClGearPoint, ByVal toPt As ClGearPoint)
        Dim arc As New ClArc
        arc.startPoint = fromPt
        arc.endPoint = toPt
        Dim cross As Double = (p1.x - p0.x) * (p2.y - p1.y) - (p1.y - p0.y) * (p2.x - p1.x)
        If Math.Abs(cross) > 0.000000001 * p0.distance(p1) * p1.distance(p2) Then
            ' The centre is where the perpendicular bisectors meet. They are built with p1 moved to
            ' the origin: ClLine stores both x = 0 and y = 0 as (0, 0, 0), and a bisector of a
            ' chord from the origin never passes through the origin.
            Dim o As New ClGearPoint(0, 0)
            Dim a As New ClGearPoint(p0.x - p1.x, p0.y - p1.y)
            Dim c As New ClGearPoint(p2.x - p1.x, p2.y - p1.y)
            Dim m As ClGearPoint = a.bisectorSide(o).intersection(c.bisectorSide(o))
            If Not m Is Nothing Then
                arc.centerPoint = New ClGearPoint(m.x + p1.x, m.y + p1.y)
                arc.ccw = cross > 0
                arcs.Add(arc)
                Exit Sub
            End If
        End If
        ' Flat arc: the centre lies far out to the left of fromPt -> toPt, so the arc runs ccw.
        arc.centerPoint = New ClGearPoint((fromPt.x + toPt.x) / 2 - (toPt.y - fromPt.y) * flatFactor, (fromPt.y + toPt.y) / 2 + (toPt.x - fromPt.x) * flatFactor)
        arc.ccw = True
        arcs.Add(arc)
    End Sub
End Class

''' <summary>
''' One arc of a ClArcs chain, in the arguments of SketchArcs.AddByCenterStartEndPoint: it runs
''' from startPoint to endPoint about centerPoint, counter-clockwise when ccw is True.
''' </summary>
Friend Class ClArc
    Public centerPoint As ClGearPoint
    Public startPoint As ClGearPoint
    Public endPoint As ClGearPoint
    Public ccw As Boolean
End Class
