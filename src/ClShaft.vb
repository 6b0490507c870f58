''' <summary>
''' Loads a shaft's geometry from an XML document into two segment arrays. Each "Segment" element
''' becomes a solid segment and each "HollowSegment" element a hollow one. Each segment carries
''' length, id, diameter_1 and diameter_2. SetData must run before the Get and Count methods.
''' CountSegments needs at least one Segment element, because the array is otherwise never
''' allocated. CountHollowSegments relies on checkhollow instead and returns 0 when no hollow
''' segments were read.
''' </summary>
Friend Class ClShaft
	
	Private checkhollow As Boolean
    Private shaftSegments() As ClShaftSegment
    Private shaftHollowSegments() As ClShaftSegment
	
	Public XML_Data As System.Xml.XmlDocument
	
    Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument) As Boolean

        'Declaration
        Dim I As Object

        Dim XMLNodeList As System.Xml.XmlNodeList
        ' One reusable buffer in the order length, id, diameter_1, diameter_2, which is the order
        ' SegmentS expects.
        Dim X(3) As Double
        Dim Segment As ClShaftSegment

        ' True when either element kind is found, but XML_Data is stored only when solid segments
        ' exist.
        SetData = False
        'If empty return false
        checkhollow = False

        'Vollmaterialsegmente
        XMLNodeList = objCalcXML.GetElementsByTagName("Segment")

        ' XmlNodeList returns Nothing for an index past its end, so this tests for an empty list.
        If XMLNodeList(0) IsNot Nothing Then
            For I = 0 To XMLNodeList.Count - 1
                X(0) = XML.getAttrValuedbl(XMLNodeList(I), "length")
                X(1) = XML.getAttrValue(XMLNodeList(I), "id")
                X(2) = XML.getAttrValuedbl(XMLNodeList(I), "diameter_1")
                X(3) = XML.getAttrValuedbl(XMLNodeList(I), "diameter_2")

                Segment = New ClShaftSegment
                'Segment -> zu segmentliste hinzufügen
                ReDim Preserve shaftSegments(I)
                ' The setter copies the values into the segment, so X can be refilled on the next
                ' pass.
                Segment.SegmentS = X.Clone
                shaftSegments(I) = Segment
            Next

            'zurückgeben
            SetData = True
            'Document speichern
            XML_Data = objCalcXML
        End If

        'Hohlwellensegmente
        XMLNodeList = objCalcXML.GetElementsByTagName("HollowSegment")
        If XMLNodeList(0) IsNot Nothing Then
            checkhollow = True

            For I = 0 To XMLNodeList.Count - 1
                X(0) = XML.getAttrValuedbl(XMLNodeList(I), "length")
                X(1) = XML.getAttrValue(XMLNodeList(I), "id")
                X(2) = XML.getAttrValuedbl(XMLNodeList(I), "diameter_1")
                X(3) = XML.getAttrValuedbl(XMLNodeList(I), "diameter_2")

                Segment = New ClShaftSegment
                'Segment -> zu segmentliste hinzufügen
                ReDim Preserve shaftHollowSegments(I)
                Segment.SegmentS = X.Clone
                shaftHollowSegments(I) = Segment
            Next

            'zurückgeben
            SetData = True
        Else
            checkhollow = False
        End If
    End Function

    ''' <summary>
    ''' Index is zero-based, from 0 to CountSegments - 1.
    ''' </summary>
    Public Function GetSegment(ByRef index As Short) As ClShaftSegment
        GetSegment = shaftSegments(index)
    End Function
    Public Function CountSegments() As Short
        CountSegments = UBound(shaftSegments) + 1
    End Function

    Public Function GetHollowSegment(ByRef index As Short) As ClShaftSegment
        GetHollowSegment = shaftHollowSegments(index)
    End Function
    Public Function CountHollowSegments() As Short
        If checkhollow = False Then
            CountHollowSegments = 0
        Else
            CountHollowSegments = UBound(shaftHollowSegments) + 1
        End If
    End Function
End Class
