Option Strict Off
Option Explicit On

Imports System.Math

''' <summary>
''' A 2D line stored as y(x) = m*x + b. A vertical line x = c is stored with y = c and m = b = 0.
''' For every other line built from points, y is 0. The three-argument constructor stores its values
''' as given.
''' </summary>
Friend Class ClLine
    Public Sub New()
        MyBase.New()
        y = 0
        m = 0
        b = 0
    End Sub

    Public Sub New(ByVal y As Double, ByVal m As Double, ByVal b As Double)
        MyBase.New()
        Me.y = y
        Me.m = m
        Me.b = b
    End Sub

    ''' <summary>
    ''' Two coincident points leave all three fields at 0. Equal x gives a vertical line, which sets
    ''' only y.
    ''' </summary>
    Public Sub New(ByVal p1 As ClGearPoint, ByVal p2 As ClGearPoint)
        ' equation for a line in the y = mx + b form
        '    y(x) = m(x) + b

        If p1.distance(p2) <> 0 Then
            If (p2.xCoord - p1.xCoord) = 0 Then
                Me.y = p1.xCoord
            Else
                ' For example, (1, 3) and (3, 7) give m = 2 and b = 7 - 2*3 = 1.
                Me.m = (p2.yCoord - p1.yCoord) / (p2.xCoord - p1.xCoord)
                Me.b = (p2.yCoord - Me.m * p2.xCoord)
            End If
        End If
    End Sub

    'y, m and b are y, m and b for a line in the y = mx + b from
    '    y(x) = mx + b
    'the default value for a public class of this type is
    '    y(x) = 0(x) + 0

    Private y As Double
    Private m As Double
    Private b As Double

    Public Property yVal As Double
        Get
            yVal = y
        End Get
        Set(ByVal Value As Double)
            y = Value
        End Set
    End Property

    Public Property mVal As Double
        Get
            mVal = m
        End Get
        Set(ByVal Value As Double)
            m = Value
        End Set
    End Property

    Public Property bVal As Double
        Get
            bVal = b
        End Get
        Set(ByVal Value As Double)
            b = Value
        End Set
    End Property

    Public Function intersection(ByVal line As ClLine) As ClGearPoint
        'this method is used to determine the intersection of two lines
        'if the two lines are parallel, the function will return "Nothing" - no value
        'otherwise the the function will return a point on the graph that represent
        'the exact point of intersection of the two lines

        'for terminology - lower case will refer to "this" line

        If Me.parallelTo(line) Then
            ' Equal y and m also covers identical lines, which have no single intersection.
            intersection = Nothing
            Exit Function
        End If

        Dim yCoord, xCoord As Double

        ' For one horizontal and one vertical line, x comes from the vertical line's y field and y
        ' from the horizontal line's b.
        If (Me.parallelToX Or Me.parallelToY) And (line.parallelToX Or line.parallelToY) Then
            If Me.parallelToX Then
                xCoord = line.yVal
                yCoord = Me.b
            Else
                xCoord = Me.y
                yCoord = line.bVal
            End If
            intersection = New ClGearPoint(xCoord, yCoord)
            Exit Function
        End If


        ' For example, the horizontal line y = 2 with y = 0.5x + 1 gives x = (2 - 1) / 0.5 = 2.
        If Me.parallelToX Or line.parallelToX Then
            'one of the lines is parallel to the x axis
            If Me.parallelToX Then
                yCoord = Me.b
                xCoord = (yCoord - line.bVal) / line.mVal
            Else
                yCoord = line.bVal
                xCoord = (yCoord - Me.b) / Me.m
            End If
            intersection = New ClGearPoint(xCoord, yCoord)
            Exit Function
        End If


        If Me.parallelToY Or line.parallelToY Then
            'one of the lines is parallel to the y axis
            If Me.parallelToY Then
                xCoord = Me.y
                yCoord = xCoord * line.mVal + line.bVal
            Else
                xCoord = line.yVal
                yCoord = xCoord * Me.m + Me.b
            End If
            intersection = New ClGearPoint(xCoord, yCoord)
            Exit Function
        End If


        ' For sloped lines, x = (b2 - b1) / (m1 - m2), and m1 <> m2 follows from the parallel test
        ' above. For example, y = 2x + 1 and y = -x + 4 give x = 3 / 3 = 1 and y = 3.
        'the first equation is the equation for the x coordinate, the second equation is the eq. for the
        'y coordinate
        Dim numerator, denominator As Double

        denominator = Me.m - line.mVal
        numerator = Me.b - line.bVal

        xCoord = numerator * (-1) / denominator
        yCoord = xCoord * Me.m + Me.b

        intersection = New ClGearPoint(xCoord, yCoord)
    End Function

    Public Function equalTo(ByVal line As ClLine) As Boolean
        equalTo = False
        ' This is an exact floating-point comparison, so lines built from different point pairs
        ' may differ in the last digits.
        If line.yVal = Me.y And line.mVal = Me.m And line.bVal = Me.b Then
            equalTo = True
        End If
    End Function

    Public Function parallelTo(ByVal line As ClLine) As Boolean
        'This function returns true if the lines have the same y and m values, or are both
        'vertical lines (y is not 0 for both)
        '(they are parallel or the same line)
        'This functions returns false otherwise

        parallelTo = False
        ' b is not compared, so two horizontal lines at different heights count as parallel.
        If (line.yVal = Me.y Or (line.yVal <> 0 And Me.y <> 0)) And line.mVal = Me.m Then
            parallelTo = True
        End If
    End Function


    'The following two functions are reserved for horizontal ( y = 0(x) + b)
    'and vertical (x = n) lines

    Public Function parallelToX() As Boolean
        parallelToX = False
        If Me.y = 0 And Me.m = 0 Then
            parallelToX = True
        End If
    End Function

    Public Function parallelToY() As Boolean
        parallelToY = False
        If Me.m = 0 And Me.b = 0 Then
            parallelToY = True
        End If
    End Function
End Class
