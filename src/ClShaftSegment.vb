''' <summary>
''' Holds one shaft segment's length, id and two diameters, also kept in a private array for
''' SegmentS.
''' </summary>
Friend Class ClShaftSegment
    Public SegLength As Double
    Public SegID As Double
    Public SegD1 As Double
    Public SegD2 As Double

    Public Sub New()
    End Sub


    Private Segment(3) As Double
    Public Property SegmentS() As Object
        Get
            SegmentS = New Object() {Segment(0), Segment(1), Segment(2), Segment(3)}
        End Get
        Set(ByVal value As Object)
            ' The assigned array must have at least four elements, in this order.
            SegLength = value(0)
            SegID = value(1)
            SegD1 = value(2)
            SegD2 = value(3)
            Segment(0) = SegLength
            Segment(1) = SegID
            Segment(2) = SegD1
            Segment(3) = SegD2
        End Set
    End Property
End Class
