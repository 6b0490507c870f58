Friend Class ClProfil
	Public Typ As Short 'ISO Profiltyp
	Public z As Short 'Anzahl der Zähne
	Public d1 As Double 'Teilkreisdurchmesser
	Public d2 As Double 'Kopfkreisdurchmesser
	Public ltr As Double 'Liter in mm nach Customer definitiion
	Public D1_Nabe As Double 'Nabendaten unterster Kerbgrunddurchmesser
	Public D2_Nabe As Double 'Nabendaten obrsten Kerbgrunddurchmesser
	Public d5 As Double 'Nabendaten Kopfdurchmesser bzw. Zahnbreitendurchmesser
	Public b As Double 'enzubehalbtender Zahnraum
	Public XML_Data As System.Xml.XmlDocument
	''' <summary>
	''' Each geometry element overwrites the fields, so only the last one's values remain. An empty
	''' XmlNodeList yields Nothing at index 0.
	''' </summary>
	Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument, ByRef index As Short) As Boolean
		
		'Declaration
		Dim I As Object
		
		Dim XMLNodeList As System.Xml.XmlNodeList
		SetData = False
		'If empty return false
		
        XMLNodeList = objCalcXML.GetElementsByTagName("geometry")

        'gefundene Profile nach Typ suchen und additon in Liste
        If XMLNodeList(0) IsNot Nothing Then
            For I = 0 To XMLNodeList.Count - 1
                Typ = XML.getAttrValue(XMLNodeList(I), "typ")
                z = XML.getAttrValuedbl(XMLNodeList(I), "g_z")
                d1 = XML.getAttrValuedbl(XMLNodeList(I), "g_d1")
                d2 = XML.getAttrValuedbl(XMLNodeList(I), "g_d2")
                ltr = XML.getAttrValuedbl(XMLNodeList(I), "ltr")
                D1_Nabe = XML.getAttrValuedbl(XMLNodeList(I), "D1")
                D2_Nabe = XML.getAttrValuedbl(XMLNodeList(I), "D2")
            Next I
            ' Typ here comes from the last geometry element. The document is kept only on a match.
            If Typ = index Then
                SetData = True
                XML_Data = objCalcXML
            End If
        End If
		
		'''''''''''''''''''''''''''''''''''''''''''abgleiten
		If Typ = 2 Then
			' b and d5 are read from the first geo element whatever SetData returns.
			XMLNodeList = objCalcXML.GetElementsByTagName("geo")
            If XMLNodeList(0) IsNot Nothing Then b = XML.getAttrValuedbl(XMLNodeList(0), "gd2b")
		End If
		'''''''''''''''''''''''''''''''''''''''''''verzahnung
		If Typ = 1 Then
			XMLNodeList = objCalcXML.GetElementsByTagName("geo")
            If XMLNodeList(0) IsNot Nothing Then d5 = XML.getAttrValuedbl(XMLNodeList(0), "gd1d5")
		End If
		
		
	End Function
End Class
