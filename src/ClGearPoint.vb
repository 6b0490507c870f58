''' <summary>
''' Represents a 2D point and measures how it lies relative to another point: the Euclidean
''' distance, the direction in degrees and the perpendicular bisector between them. angle builds on
''' distance and getQuadrant, and bisectorSide also uses distance. x and y are public fields, and
''' the private PointKint array copies them. PointKint is refreshed by the two-value constructor,
''' the PointK setter and the xCoord and yCoord setters. PointK returns a new Object array built
''' from PointKint.
''' </summary>
Friend Class ClGearPoint
	Public x As Double
	Public y As Double
	Private PointKint(1) As Double
	
	
	Sub New()
	End Sub
	Sub New(ByVal x As Double, ByVal y As Double)
		Me.x = x
		Me.y = y
		PointKint(0) = Me.x
		PointKint(1) = Me.y
	End Sub
	Public Property PointK() As Object
		Get
			PointK = New Object() {PointKint(0), PointKint(1)}
		End Get
		Set(ByVal value As Object)
			Me.x = value(0)
			Me.y = value(1)
			PointKint(0) = x
			PointKint(1) = y
		End Set
	End Property
    Public Property xCoord() As Double
        Get
            xCoord = x
        End Get
        Set(ByVal Value As Double)
            x = Value
            PointKint(0) = x
        End Set
    End Property
    Public Property yCoord() As Double
        Get
            yCoord = y
        End Get
        Set(ByVal Value As Double)
            y = Value
            PointKint(1) = Value
        End Set
    End Property
	
	Public Function distance(ByVal point As ClGearPoint) As Double
		
		' Straight-line distance, e.g. (0,0) to (3,4) gives 5.
		distance = Math.Sqrt(Math.Pow((point.xCoord - x), 2) + Math.Pow((point.yCoord - y), 2))
		
	End Function
	
	Public Function angle(ByVal point As ClGearPoint) As Double
		
		Dim d As Double
		Dim dp As Double
		Dim av As Double
		Dim quad As Integer
		' The quadrant says where this point lies as seen from the argument, so the result is the
		' direction from the argument to this point, counterclockwise from the positive x axis.
		quad = getQuadrant(point)
		dp = point.yCoord - y
		d = distance(point)
		' Asin of the absolute sine yields 0 to 90 degrees, which the quadrant then unfolds. E.g.
		' this point (0,0) and argument (1,1) give quadrant 3, asin(1/√2) = 45, and 180 + 45 =
		' 225. Coinciding points make dp/d a 0/0 NaN.
		av = Math.Asin(Math.Abs(dp / d)) * 180 / Math.PI
		If quad = 2 Then
			av = 180 - av
		ElseIf quad = 3 Then 
			av = 180 + av
		ElseIf quad = 4 Then 
			av = 360 - av
		End If
		angle = av
	End Function

	''' <summary>
	''' Points on a shared axis count toward the lower quadrant number because the tests use &gt;=
	''' 0.
	''' </summary>
	Public Function getQuadrant(ByVal point As ClGearPoint) As Integer
		
		If (x - point.xCoord) >= 0 And (y - point.yCoord) >= 0 Then
			getQuadrant = 1
		ElseIf (x - point.xCoord) < 0 And (y - point.yCoord) >= 0 Then 
			getQuadrant = 2
		ElseIf (x - point.xCoord) < 0 And (y - point.yCoord) < 0 Then 
			getQuadrant = 3
		ElseIf (x - point.xCoord) >= 0 And (y - point.yCoord) < 0 Then 
			getQuadrant = 4
		Else
			getQuadrant = -1
		End If
	End Function
	
	''' <summary>
	''' Perpendicular bisector as y = slope * x + intercept. For example, (0,0) and (2,2) give slope
	''' -1 and intercept 2. A horizontal pair gives a vertical bisector, passed in verticalX with slope
	''' and intercept 0. Coinciding points return Nothing.
	''' </summary>
	Public Function bisectorSide(ByVal point As ClGearPoint) As ClLine
		
		
		Dim intercept As Double
		Dim slope As Double
		Dim verticalX As Double
		
		
		If distance(point) <> 0 Then
			verticalX = 0
			slope = 0
			intercept = 0
			'if both ys are the same then the equation is undefined for the slope
			If y = point.yCoord Then
				verticalX = 0.5 * (x + point.xCoord)
			Else
				
				' Negative reciprocal of the segment's slope, dx/dy with the sign flipped.
				slope = (((x - point.xCoord) * -1) / (y - point.yCoord))
				' Follows from setting the squared distances to both points equal and solving for
				' y at x = 0.
				intercept = ((Math.Pow(x, 2) - Math.Pow(point.xCoord, 2) + Math.Pow(y, 2) - Math.Pow(point.yCoord, 2)) / (2 * (y - point.yCoord)))
				
			End If
			bisectorSide = New ClLine(verticalX, slope, intercept)
			Exit Function
		End If
		
		bisectorSide = Nothing
		
	End Function
End Class
