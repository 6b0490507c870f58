''' <summary>
''' Stores a 3D point as public x, y and z fields, copied into PointKint for PointK. PointK takes
''' and returns a three-element array in x, y, z order.
''' </summary>
Friend Class Point3D
	Public x As Double
	Public y As Double
	Public z As Double
	Private PointKint(2) As Double
	
	Sub New()
	End Sub
	Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
		Me.x = x
		Me.y = y
		Me.z = z
		PointKint(0) = Me.x
		PointKint(1) = Me.y
		PointKint(2) = Me.z
	End Sub
	Public Property PointK() As Object
		Get
			PointK = New Object() {PointKint(0), PointKint(1), PointKint(2)}
		End Get
		Set(ByVal value As Object)
			Me.x = value(0)
			Me.y = value(1)
			Me.z = value(2)
			PointKint(0) = x
			PointKint(1) = y
			PointKint(2) = z
		End Set
	End Property
	
	''' <summary>
	''' Euclidean distance in space, e.g. (0,0,0) to (1,2,2) gives 3.
	''' </summary>
	Public Function distance(ByVal pnt3D As Point3D) As Double
		distance = Math.Sqrt(Math.Pow(Me.x - pnt3D.x, 2) + Math.Pow(Me.y - pnt3D.y, 2) + Math.Pow(Me.z - pnt3D.z, 2))
	End Function
End Class
