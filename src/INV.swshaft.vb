' Creates a revolved shaft body in Inventor, or reshapes an existing one, from shaft calculation
' XML. swshaft first picks the target. A single selected revolve tagged as a Shaft calculation is
' changed in place through swShaftChange if the user agrees. An active part without features is
' reused. Every other case opens a new part from the default template. For a new body it sketches
' via makeSkizzeWelle, revolves the profile a full turn, calls makeBohrung with the same line XML,
' stores shaft.XML_Data and that XML on the revolve, sets an iso view and releases the COM
' references it holds.
Imports Microsoft.VisualBasic
Imports System
Imports System.Environment
Imports System.Runtime.InteropServices
Imports Inventor
Partial Module INV
    ''' <summary>
    ''' Builds or updates a shaft. A selected revolve feature is updated in place only if it carries
    ''' the "AttribNameGALBEDOR" set with a "GWJeA" item whose Calculation type is "Shaft", and only if
    ''' the user answers Yes. In every other case a new shaft is sketched and revolved, either in
    ''' the active part or in a new part.
    ''' </summary>
    Sub swshaft()

        ' Standard GoTo ErrorLabel
        On Error GoTo ErrorLabel

        ' Everything below goes through InvApp, so without an Inventor instance the sub shows a
        ' localized message and stops before touching any document.
        If Not IsNothing(InvApp) Then

            InvApp.Visible = True

        Else

            MsgBox(lang.getText("msg_swnotfound"), , msgboxHeadline)
            ' Inventor application is nothing, therefore: LEAVE SUB

            Exit Sub
        End If

        ' Define Document Pointers
        Dim invPartDoc As PartDocument = Nothing
        ' Set only from the result of swShaftChange; it alone decides between finishing after the
        ' in-place update and building the shaft in a new part.
        Dim shaftChanged As Boolean = False
        Dim partCompDef As PartComponentDefinition = Nothing
        Dim shaftRevolve As Inventor.RevolveFeature = Nothing
        Dim Selection As SelectSet = Nothing
        Dim transGeom As TransientGeometry = Nothing
        Dim Rectangle(0) As SketchLine
        Dim SketchLines As SketchLines = Nothing
        Dim SketchPoints As SketchPoints = Nothing
        Dim SketchPointList() As SketchPoint = Nothing
        Dim ProfilSS As Profile = Nothing
        Dim axis As SketchLine = Nothing
        Dim shaftSketch As PlanarSketch = Nothing

        Dim oV As Object = Nothing
        Dim oCam As Object = Nothing
        ' Holds the line data that makeSkizzeWelle and makeBohrung both receive and that is later
        ' stored on the new revolve.
        Dim xmlall As System.Xml.XmlDocument = Nothing

        Dim answer As Integer

        Dim segarr1() As Object

        Dim segarr2() As Object

        Dim revolvetemp As Inventor.RevolveFeature = Nothing
        ' Stays empty unless a Calculation element with a type attribute is read, so the Shaft
        ' comparison below fails for a revolve without one.
        Dim shaftCalcType As String = ""
        Dim n As System.Xml.XmlNodeList = Nothing
        Dim Att As Inventor.Attribute = Nothing
        Dim attset As Inventor.AttributeSet = Nothing
        Dim xml_data As String
        Dim xmldoc As System.Xml.XmlDocument = Nothing


        ' Four slots each, in the order swShaftChange receives them: index 0 the segment ids, 1
        ' the lengths, 2 the diameter_1 values, 3 the diameter_2 values.
        ReDim segarr1(3)
        ReDim segarr2(3)


        ' Each array starts with one element and the loops grow them to one entry per XML element;
        ' with no Segment elements, segarr1 still carries these single-element arrays holding
        ' zeros.
        Dim MID_Drucklinie_stuetzstellenL(0) As Integer
        Dim MID_Drucklinie_stuetzstellen_abstandL(0) As Double
        Dim MID_Drucklinie_stuetzstellen_durchmesserL(0) As Double
        Dim MID_Drucklinie_stuetzstellen_innerDurchmesserL(0) As Double
        Dim MID_Drucklinie_HohlwellestuetzstellenL(0) As Integer
        Dim MID_Drucklinie_Hohlwelle_stuetzstellen_abstandL(0) As Double
        Dim MID_Drucklinie_Hohlwelle_stuetzstellen_durchmesserL(0) As Double
        Dim MID_Drucklinie_Hohlwelle_stuetzstellen_innerDurchmesserL(0) As Double

        ' Only a part document can be checked for an existing shaft or reused; any other active
        ' document type leads to a new part further down.
        If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then

            invPartDoc = InvApp.ActiveDocument
            Selection = invPartDoc.SelectSet
            ' The in-place update is offered only when exactly one object is selected; with zero
            ' or several selected, the Else branch below decides whether the active part can be
            ' reused.
            If Selection.Count = 1 Then

                If TypeOf Selection(1) Is RevolveFeature Then

                    revolvetemp = Selection(1)
                    ' Errors are ignored only for the attribute-set lookup, and attset is reset to
                    ' Nothing first, so a revolve without the set leaves attset Nothing and
                    ' reaches the new-part branch instead of ErrorLabel.
                    On Error Resume Next

                    attset = Nothing
                    attset = revolvetemp.AttributeSets("AttribNameGALBEDOR")
                    ' Error handling is restored right after the lookup, so later failures jump to
                    ' ErrorLabel again.
                    On Error GoTo ErrorLabel
                    If attset IsNot Nothing Then

                        If attset.Item("GWJeA") IsNot Nothing Then
                            Att = attset.Item("GWJeA")
                            xml_data = Att.Value
                            xmldoc = New System.Xml.XmlDocument
                            ' The stored attribute value has to be well-formed XML; LoadXml throws
                            ' otherwise and control goes to ErrorLabel.
                            xmldoc.LoadXml(xml_data)
                            n = xmldoc.GetElementsByTagName("Calculation")
                            ' XmlNodeList returns Nothing for an index past its end, so this tests
                            ' that at least one Calculation element exists; only the first one's
                            ' type attribute is read.
                            If n(0) IsNot Nothing Then
                                shaftCalcType = n(0).Attributes.GetNamedItem("type").Value
                            End If
                            ' The comparison is exact and case-sensitive; any other type value,
                            ' including the empty default, sends control to the new-part branch.
                            If shaftCalcType = "Shaft" Then
                                ' Any answer other than Yes builds a new part instead of changing the
                                ' selected one.
                                answer = MsgBox(lang.getText("txt_bauteil_anpassen"), MsgBoxStyle.YesNo, msgboxHeadline)
                                If answer = MsgBoxResult.Yes Then
                                    ' The new lengths and diameters come from the calculation just read.
                                    xmldoc = shaft.XML_Data
                                    ' Example: three Segment elements give n.Count = 3, so i runs
                                    ' 0 to 2 and each ReDim Preserve grows the four arrays to
                                    ' three entries, keeping earlier values; entry i always comes
                                    ' from the i-th Segment in document order.
                                    n = xmldoc.GetElementsByTagName("Segment")
                                    If n(0) IsNot Nothing Then
                                        For i = 0 To (n.Count - 1)
                                            ReDim Preserve MID_Drucklinie_stuetzstellenL(i)
                                            ReDim Preserve MID_Drucklinie_stuetzstellen_abstandL(i)
                                            ReDim Preserve MID_Drucklinie_stuetzstellen_durchmesserL(i)
                                            ReDim Preserve MID_Drucklinie_stuetzstellen_innerDurchmesserL(i)


                                            MID_Drucklinie_stuetzstellenL(i) = XML.getAttrValue(n(i), "id")
                                            MID_Drucklinie_stuetzstellen_abstandL(i) = XML.getAttrValuedbl(n(i), "length")
                                            MID_Drucklinie_stuetzstellen_durchmesserL(i) = XML.getAttrValuedbl(n(i), "diameter_1")
                                            MID_Drucklinie_stuetzstellen_innerDurchmesserL(i) = XML.getAttrValuedbl(n(i), "diameter_2")

                                        Next
                                    End If
                                    ' segarr1 is filled even when no Segment element exists, in
                                    ' which case it holds the initial one-element zero arrays.
                                    segarr1(0) = MID_Drucklinie_stuetzstellenL
                                    segarr1(1) = MID_Drucklinie_stuetzstellen_abstandL
                                    segarr1(2) = MID_Drucklinie_stuetzstellen_durchmesserL
                                    segarr1(3) = MID_Drucklinie_stuetzstellen_innerDurchmesserL
                                    ' HollowSegment elements are optional: with none, segarr2 is
                                    ' set to Nothing, so swShaftChange gets Nothing rather than
                                    ' placeholder arrays.
                                    n = xmldoc.GetElementsByTagName("HollowSegment")
                                    If n(0) IsNot Nothing Then
                                        For i = 0 To (n.Count - 1)
                                            ReDim Preserve MID_Drucklinie_HohlwellestuetzstellenL(i)
                                            ReDim Preserve MID_Drucklinie_Hohlwelle_stuetzstellen_abstandL(i)
                                            ReDim Preserve MID_Drucklinie_Hohlwelle_stuetzstellen_durchmesserL(i)
                                            ReDim Preserve MID_Drucklinie_Hohlwelle_stuetzstellen_innerDurchmesserL(i)

                                            MID_Drucklinie_HohlwellestuetzstellenL(i) = XML.getAttrValue(n(i), "id")
                                            MID_Drucklinie_Hohlwelle_stuetzstellen_abstandL(i) = XML.getAttrValuedbl(n(i), "length")
                                            MID_Drucklinie_Hohlwelle_stuetzstellen_durchmesserL(i) = XML.getAttrValuedbl(n(i), "diameter_1")
                                            MID_Drucklinie_Hohlwelle_stuetzstellen_innerDurchmesserL(i) = XML.getAttrValuedbl(n(i), "diameter_2")

                                        Next
                                        ' segarr2 uses the same slot order as segarr1: ids,
                                        ' lengths, diameter_1, diameter_2.
                                        segarr2(0) = MID_Drucklinie_HohlwellestuetzstellenL
                                        segarr2(1) = MID_Drucklinie_Hohlwelle_stuetzstellen_abstandL
                                        segarr2(2) = MID_Drucklinie_Hohlwelle_stuetzstellen_durchmesserL
                                        segarr2(3) = MID_Drucklinie_Hohlwelle_stuetzstellen_innerDurchmesserL
                                    Else
                                        segarr2 = Nothing
                                    End If
                                    ' swShaftChange gets the application, the selected revolve and
                                    ' both segment bundles; its Boolean result picks the branch
                                    ' below.
                                    shaftChanged = swShaftChange(InvApp, revolvetemp, segarr1, segarr2)
                                    If shaftChanged Then

                                        ' After a successful change, the calculation XML is
                                        ' written back onto the same revolve and the view is
                                        ' reset. GoTo ende then skips both the new-shaft code and
                                        ' the error message, going straight to cleanup.
                                        savedatatoCAD(InvApp, invPartDoc, revolvetemp, shaft.XML_Data)
                                        oV = InvApp.ActiveView
                                        oCam = oV.Camera
                                        oCam.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
                                        oCam.Apply()
                                        InvApp.ActiveView.Fit(True)
                                        InvApp.ActiveView.Update()
                                        GoTo ende

                                    Else
                                        ' If swShaftChange returns False the user still gets a
                                        ' shaft. It is built in a visible new part created from
                                        ' the default part template with the default measurement
                                        ' system and drafting standard.
                                        invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                                    End If
                                Else
                                    ' Answering No leaves the selected revolve untouched and
                                    ' builds the shaft in a new part.
                                    invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                                End If
                            Else
                                ' The selected revolve is left unchanged whenever its Calculation
                                ' type is not Shaft.
                                invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                            End If
                        Else
                            invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                        End If
                    Else
                        invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                    End If

                Else
                    ' A single selection that is not a revolve feature also leads to a new part.
                    invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                End If

            Else

                ' With zero or several selected objects, the active part is reused only while it
                ' has no features. A part with any feature, or one without a component definition,
                ' gets a new document instead.
                partCompDef = invPartDoc.ComponentDefinition
                If Not partCompDef Is Nothing Then
                    If partCompDef.Features.Count <> 0 Then
                        invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                    End If
                Else
                    invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)


                End If

            End If
        Else
            ' Any active document that is not a part triggers a new part.
            invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)

        End If


        transGeom = InvApp.TransientGeometry
        ' On every path reaching this line invPartDoc refers to the target part, reused or newly
        ' added, so its component definition is read again here.
        partCompDef = invPartDoc.ComponentDefinition
        ' On releases with a major version above 11, an active sketch edit is taken over as the
        ' shaft sketch and its edit mode is ended before drawing. Otherwise a new sketch is placed
        ' on the part's third work plane; older releases always get the new sketch.
        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                shaftSketch = InvApp.ActiveEditObject
                shaftSketch.ExitEdit()
            Else
                shaftSketch = partCompDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)

            End If
        Else
            shaftSketch = partCompDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)

        End If
        ' The document starts with only an empty Segmente root and is passed to makeSkizzeWelle
        ' and then to makeBohrung, in that order.
        xmlall = New System.Xml.XmlDocument
        xmlall.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?><Segmente/>")
        ' ProfilSS and axis are still Nothing before this call, so the revolve on the next line
        ' depends on makeSkizzeWelle supplying the profile and the axis line.
        makeSkizzeWelle(shaftSketch, ProfilSS, axis, xmlall)
        ' AddFull revolves the profile a full turn about the axis as a join operation.
        shaftRevolve = partCompDef.Features.RevolveFeatures.AddFull(ProfilSS, axis, PartFeatureOperationEnum.kJoinOperation)
        ' makeBohrung is called only once the revolve exists and gets the part together with
        ' xmlall as left by makeSkizzeWelle.
        makeBohrung(invPartDoc, xmlall)

        ' A sketch still in edit mode is closed so the part is not left inside a sketch edit.
        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If
        End If
        ' The calculation XML and the sketch line XML are both attached to shaftRevolve, the
        ' feature just created.
        savedatatoCAD(InvApp, invPartDoc, shaftRevolve, shaft.XML_Data)
        saveLinienXMLtoCAD(InvApp, invPartDoc, shaftRevolve, xmlall)
        ' Turns the camera to the iso top-left orientation, applies it, then fits the whole model
        ' into the view.
        oV = InvApp.ActiveView
        oCam = oV.Camera
        oCam.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
        oCam.Apply()
        InvApp.ActiveView.Fit(True)
        InvApp.ActiveView.Update()

        ' Each held COM reference is released and cleared; the Nothing checks skip variables that
        ' the path taken never assigned.
        If Not invPartDoc Is Nothing Then
            Marshal.ReleaseComObject(invPartDoc)
            invPartDoc = Nothing
        End If

        If Not partCompDef Is Nothing Then
            Marshal.ReleaseComObject(partCompDef)
            partCompDef = Nothing
        End If

        If Not Selection Is Nothing Then
            Marshal.ReleaseComObject(Selection)
            Selection = Nothing
        End If

        If Not transGeom Is Nothing Then
            Marshal.ReleaseComObject(transGeom)
            transGeom = Nothing
        End If

        If Not shaftSketch Is Nothing Then
            Marshal.ReleaseComObject(shaftSketch)
            shaftSketch = Nothing
        End If

        If Not SketchPoints Is Nothing Then
            Marshal.ReleaseComObject(SketchPoints)
            SketchPoints = Nothing
        End If


        If Not SketchLines Is Nothing Then
            Marshal.ReleaseComObject(SketchLines)
            SketchLines = Nothing
        End If


        If Not axis Is Nothing Then
            Marshal.ReleaseComObject(axis)
            axis = Nothing
        End If


        If Not ProfilSS Is Nothing Then
            Marshal.ReleaseComObject(ProfilSS)
            ProfilSS = Nothing
        End If


        If Not shaftRevolve Is Nothing Then
            Marshal.ReleaseComObject(shaftRevolve)
            shaftRevolve = Nothing
        End If


        If Not oV Is Nothing Then
            Marshal.ReleaseComObject(oV)
            oV = Nothing
        End If


        If Not oCam Is Nothing Then
            Marshal.ReleaseComObject(oCam)
            oCam = Nothing
        End If

        If Not attset Is Nothing Then
            Marshal.ReleaseComObject(attset)
            attset = Nothing
        End If

        If Not Att Is Nothing Then
            Marshal.ReleaseComObject(Att)
            Att = Nothing
        End If

        If Not revolvetemp Is Nothing Then
            Marshal.ReleaseComObject(revolvetemp)
            revolvetemp = Nothing
        End If


        If Not SketchPointList Is Nothing Then

            For i = 0 To SketchPointList.Length - 1

                If Not SketchPointList(i) Is Nothing Then

                    Marshal.ReleaseComObject(SketchPointList(i))
                    SketchPointList(i) = Nothing

                End If

            Next

            SketchPointList = Nothing

        End If

        If Not Rectangle Is Nothing Then

            For i = 0 To Rectangle.Length - 1

                If Not Rectangle(i) Is Nothing Then

                    Marshal.ReleaseComObject(Rectangle(i))
                    Rectangle(i) = Nothing

                End If

            Next

            Rectangle = Nothing

        End If



        ' Keeps the successful path from running the error message and the second cleanup below.
        Exit Sub

' Reached on any error raised while On Error GoTo ErrorLabel is active. The message shows the
' error description, and execution then falls through into the cleanup at ende.
ErrorLabel:
        'An Error
        If Not (Err.Number = 0) Then

            MsgBox(Err.Description, vbOKOnly, msgboxHeadline)
            Err.Clear()

        End If

' Reached after an error or after the in-place update; it repeats the releases of the normal path
' so both exits free the same references.
ende:
        ' Release some Inventor objects

        If Not invPartDoc Is Nothing Then
            Marshal.ReleaseComObject(invPartDoc)
            invPartDoc = Nothing
        End If

        If Not partCompDef Is Nothing Then
            Marshal.ReleaseComObject(partCompDef)
            partCompDef = Nothing
        End If

        If Not Selection Is Nothing Then
            Marshal.ReleaseComObject(Selection)
            Selection = Nothing
        End If

        If Not transGeom Is Nothing Then
            Marshal.ReleaseComObject(transGeom)
            transGeom = Nothing
        End If

        If Not shaftSketch Is Nothing Then
            Marshal.ReleaseComObject(shaftSketch)
            shaftSketch = Nothing
        End If

        If Not SketchPoints Is Nothing Then
            Marshal.ReleaseComObject(SketchPoints)
            SketchPoints = Nothing
        End If


        If Not SketchLines Is Nothing Then
            Marshal.ReleaseComObject(SketchLines)
            SketchLines = Nothing
        End If


        If Not axis Is Nothing Then
            Marshal.ReleaseComObject(axis)
            axis = Nothing
        End If


        If Not ProfilSS Is Nothing Then
            Marshal.ReleaseComObject(ProfilSS)
            ProfilSS = Nothing
        End If


        If Not shaftRevolve Is Nothing Then
            Marshal.ReleaseComObject(shaftRevolve)
            shaftRevolve = Nothing
        End If


        If Not oV Is Nothing Then
            Marshal.ReleaseComObject(oV)
            oV = Nothing
        End If


        If Not oCam Is Nothing Then
            Marshal.ReleaseComObject(oCam)
            oCam = Nothing
        End If

        If Not attset Is Nothing Then
            Marshal.ReleaseComObject(attset)
            attset = Nothing
        End If

        If Not Att Is Nothing Then
            Marshal.ReleaseComObject(Att)
            Att = Nothing
        End If

        If Not revolvetemp Is Nothing Then
            Marshal.ReleaseComObject(revolvetemp)
            revolvetemp = Nothing
        End If

        If Not SketchPointList Is Nothing Then

            For i = 0 To SketchPointList.Length - 1

                If Not SketchPointList(i) Is Nothing Then

                    Marshal.ReleaseComObject(SketchPointList(i))
                    SketchPointList(i) = Nothing

                End If

            Next

            SketchPointList = Nothing

        End If

        If Not Rectangle Is Nothing Then

            For i = 0 To Rectangle.Length - 1

                If Not Rectangle(i) Is Nothing Then

                    Marshal.ReleaseComObject(Rectangle(i))
                    Rectangle(i) = Nothing

                End If

            Next

            Rectangle = Nothing

        End If

    End Sub


End Module
