
''' <summary>The rules the jobs rest on: texts, number input, the exchange-file check, arcs through points.</summary>
Public Class RuleTests
    Inherits AddInTest

    <Fact>
    Public Sub LanguagePicksTheColumnOfTheLanguageCode()
        Dim ini = Path.Combine(TempDir, "language-test.ini")
        ' The ColumnName line sets the column order to de then en; half has an empty en column,
        ' and solo has only a de column.
        File.WriteAllText(ini, "[language]" & vbLf & "ColumnName=de;en" & vbLf & "house=Haus;house" & vbLf & "half=nur deutsch;" & vbLf & "solo=allein" & vbLf)
        ' Each lookup builds and initialises a new language object, so every code is read from the
        ' same ini file.
        Dim text = Function(code As String, key As String)
                       Dim l As New language
                       l.Init(ini, code)
                       Return l.getText(key)
                   End Function
        Assert.Equal("Haus", text("de", "house"))
        Assert.Equal("house", text("en", "house"))
        Assert.Equal("Haus", text("fr", "house"))          ' unknown code: the first language
        Assert.Equal("half", text("en", "half"))           ' empty column: the key itself
        Assert.Equal("allein", text("en", "solo"))         ' missing column: the first language
        Assert.Equal("missing", text("de", "missing"))     ' missing key: the key itself
    End Sub

    <Fact>
    Public Sub ClLineVerticalLinesAreParallel()
        ' Both points of such a line share x; two of these lines have no intersection, so the
        ' result is Nothing.
        Dim vertical = Function(x As Double) New ClLine(New ClGearPoint(x, 0), New ClGearPoint(x, 1))
        Assert.Null(vertical(2).intersection(vertical(5)))
        ' The second line passes through (0, 1) and (1, 2), which is y = x + 1, so at x = 2 the
        ' expected point is (2, 3).
        Dim p = vertical(2).intersection(New ClLine(New ClGearPoint(0, 1), New ClGearPoint(1, 2)))
        Assert.Equal({2.0, 3.0}, {p.x, p.y})
    End Sub

    <Fact>
    Public Sub TestdezimalMakesDecimalCommaReadableByVal()
        ' Val stops at a comma, so "1,5" read directly would give 1; testdezimal has to turn it
        ' into a form Val reads as 1.5.
        Assert.Equal(1.5, Val(testdezimal("1,5")))
        Assert.Equal(0.05, Val(testdezimal("0.05")))
    End Sub

    <Fact>
    Public Sub LoadXmlRefusesLoadNoAndAnotherCalculationType()
        Exchange("Shaft.xml")
        ' The same file loads only when the requested calculation type is Shaft.
        Assert.NotNull(XML.LoadXML(CalcFile, "Shaft"))
        Assert.Null(XML.LoadXML(CalcFile, "GearPair"))
        ' Setting load="NO" on the root element makes LoadXML return Nothing even when the type
        ' matches.
        Exchange("Shaft.xml", Sub(d) d.DocumentElement.SetAttribute("load", "NO"))
        Assert.Null(XML.LoadXML(CalcFile, "Shaft"))
    End Sub

    <Fact>
    Public Sub ClArcsRunThroughTheGivenPoints()
        ' Five points on the circle with centre (1, 2) and radius 3, at 10°, 40°, 70°, 100° and
        ' 130°.
        Dim circle = Enumerable.Range(0, 5).Select(Function(k) New Double() {1 + 3 * Math.Cos((10 + 30 * k) * Math.PI / 180), 2 + 3 * Math.Sin((10 + 30 * k) * Math.PI / 180)}).ToArray()
        ' The curve bends alternately up and down, so the fitted arcs have to switch direction.
        Dim wave = {New Double() {0, 0}, New Double() {1, 0.5}, New Double() {2, 0}, New Double() {3, -0.5}, New Double() {4, 0}, New Double() {5, 0.7}}
        ' The reversed circle covers the same points traversed in the opposite direction.
        For Each pts In {circle, circle.Reverse().ToArray(), wave}
            ' ClArcs takes an n×2 array: column 0 holds x and column 1 holds y.
            Dim a(pts.Length - 1, 1) As Double
            For k = 0 To pts.Length - 1
                a(k, 0) = pts(k)(0) : a(k, 1) = pts(k)(1)
            Next
            Dim arcs As New List(Of ClArc)
            For Each arc As ClArc In New ClArcs(a)
                arcs.Add(arc)
            Next
            Assert.True(Near(arcs(0).startPoint, pts(0)) And Near(arcs.Last.endPoint, pts.Last))
            For k = 1 To arcs.Count - 1
                ' Each arc must start where the one before it ends, so the chain has no gaps.
                Assert.True(Near(arcs(k).startPoint, {arcs(k - 1).endPoint.x, arcs(k - 1).endPoint.y}))
            Next
            For Each p In pts
                Assert.True(arcs.Exists(Function(c) OnArc(c, p)), $"({p(0)}, {p(1)}) lies on no arc")
            Next
        Next
    End Sub

    Private Shared Function Near(q As ClGearPoint, p As Double()) As Boolean
        ' This uses an absolute tolerance of 1e-6 on each coordinate.
        Return Math.Abs(q.x - p(0)) < 0.000001 And Math.Abs(q.y - p(1)) < 0.000001
    End Function

    ''' <summary>p is on c's circle and inside its sweep from start to end (ccw or cw); so is the end.</summary>
    Private Shared Function OnArc(c As ClArc, p As Double()) As Boolean
        Dim angle = Function(x As Double, y As Double) Math.Atan2(y - c.centerPoint.y, x - c.centerPoint.x)
        Dim radius = Function(x As Double, y As Double) Math.Sqrt((x - c.centerPoint.x) ^ 2 + (y - c.centerPoint.y) ^ 2)
        ' Returns the angle swept from a to b in the arc's direction, in [0, 2π); VB Mod keeps the
        ' sign of a negative operand, hence the add and the second Mod. Example: ccw from 350° to
        ' 10° gives 20°, while cw gives 340°.
        Dim turn = Function(a As Double, b As Double) ((If(c.ccw, b - a, a - b)) Mod (2 * Math.PI) + 2 * Math.PI) Mod (2 * Math.PI)
        Dim r = radius(c.startPoint.x, c.startPoint.y)
        ' The radius tolerance is relative, 1e-6 of r.
        If Math.Abs(radius(c.endPoint.x, c.endPoint.y) - r) > 0.000001 * r Then Return False
        If Math.Abs(radius(p(0), p(1)) - r) > 0.000001 * r Then Return False
        Dim a0 = angle(c.startPoint.x, c.startPoint.y)
        ' The 1e-9 slack lets a point lying exactly at the end angle count as inside the sweep.
        Return turn(a0, angle(p(0), p(1))) <= turn(a0, angle(c.endPoint.x, c.endPoint.y)) + 0.000000001
    End Function
End Class
