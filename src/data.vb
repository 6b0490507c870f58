Module data
    ''' <summary>
    ''' Returns True only when the SetData call chosen by StrCalctype returns True; an unknown type,
    ''' a failed SetData or an error leaves the result False.
    ''' </summary>
    Public Function PartDataFile(ByRef StrCalctype As String, Optional ByRef idxnumber As Short = 0, Optional ByRef xmlStr As String = "") As Boolean
        Dim xmlDoc As System.Xml.XmlDocument = Nothing
        PartDataFile = False
        
        On Error GoTo message
        'find the first calculation to set the type
        If xmlStr = "" Then
            xmlDoc = XML.LoadXML(calcfile, StrCalctype)
        ElseIf xmlStr = "---" Then
        Else
            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml(xmlStr)
        End If
        If Not xmlDoc Is Nothing Then
            ' GearPair, PlanetaryGearTrain and Zahnwelle all go to gear.SetData, and Shaft is the
            ' only case that does not pass idxnumber.
            Select Case StrCalctype
                Case "GearPair"
                    If gear.SetData(xmlDoc, idxnumber) = True Then Return True
                Case "Shaft"
                    If shaft.SetData(xmlDoc) = True Then Return True
                Case "HSJoint"
                    If profil.SetData(xmlDoc, idxnumber) = True Then Return True
                Case "PlanetaryGearTrain"
                    If gear.SetData(xmlDoc, idxnumber) = True Then Return True
                Case "Zahnwelle"
                    If gear.SetData(xmlDoc, idxnumber) = True Then Return True
                Case "BevelGearPair"
                    If bevelgear.SetData(xmlDoc, idxnumber) = True Then Return True
            End Select
        End If
        Exit Function
' Any error, such as malformed xmlStr in LoadXml, is shown in a message box and the function
' returns False.
message:
        MsgBox(Err().Description, MsgBoxStyle.OkOnly, msgboxHeadline)
    End Function

End Module
