' Saves the text of an XML document as a string attribute named "GWJ_LinienXML" in the
' "AttribNameGWJ" attribute set of the given Inventor object. It creates the set or the attribute
' when missing and overwrites the value when both exist. Afterwards it releases each COM reference
' it obtained.
Imports DALLETOR.GLOBAL_VARIABLES
Imports DALLETOR.Allgemeines
Imports VB = Microsoft.VisualBasic

Partial Module INV

    Public Sub saveLinienXMLtoCAD(ByRef InApp As Object, ByRef InvDoc As Object, ByRef InvFeat As Object, _
                                         ByRef objXML As System.Xml.XmlDocument)
        Dim oAttribs As Inventor.AttributeSets = Nothing
        Dim oAttribSet As Inventor.AttributeSet = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        ' Any failure jumps to ErrorHandler, which shows the error in a message box, clears it and releases
        ' the objects, so the caller never sees an exception.
        On Error GoTo ErrorHandler
        oAttribs = InvFeat.AttributeSets

        ' There are three cases. If the set and the attribute both exist, the value is
        ' overwritten. If the set exists without the attribute, the attribute is added. If there
        ' is no set, the set is created and then the attribute.
        If oAttribs.NameIsUsed("AttribNameGWJ") Then
            If oAttribs.Item("AttribNameGWJ").NameIsUsed("GWJ_LinienXML") Then
                ' oAttribSet stays Nothing on this branch, so the cleanup below releases only
                ' oAttribs and oAttrib.
                oAttrib = oAttribs.Item("AttribNameGWJ").Item("GWJ_LinienXML")
                ' The whole OuterXml string replaces the earlier value; nothing is merged.
                oAttrib.Value = objXML.OuterXml
            Else
                oAttribSet = oAttribs.Item("AttribNameGWJ")
                oAttrib = oAttribSet.Add("GWJ_LinienXML", Inventor.ValueTypeEnum.kStringType, objXML.OuterXml)
            End If
        Else
            oAttribSet = oAttribs.Add("AttribNameGWJ", False)
            oAttrib = oAttribSet.Add("GWJ_LinienXML", Inventor.ValueTypeEnum.kStringType, objXML.OuterXml)
        End If

        ' These releases are repeated under ErrorHandler because a failure above jumps past them.
        If Not oAttribs Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribs)
            oAttribs = Nothing
        End If
        If Not oAttribSet Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSet)
            oAttribSet = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        Exit Sub
ErrorHandler:
        If Not Err.Number = 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oAttribs Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribs)
            oAttribs = Nothing
        End If
        If Not oAttribSet Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSet)
            oAttribSet = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
    End Sub

End Module
