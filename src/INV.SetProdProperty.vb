' Places a production-data table on an Inventor drawing and keeps the records that let the program
' find its parts again later. SetProdProperty opens or creates a drawing, takes an insertion point
' from a user click or the origin, and passes the active sheet to makeTable. The helpers read and
' write named document properties in one property set. They also store text box and sketch
' reference keys, plus an Ende marker, as string attributes in the AttribNameGALBEDORProp set of
' the active sheet. Because those attributes live on the active sheet, each lookup must run with
' the same sheet active as the matching store.
Imports System.Math

Partial Module INV

#Region "Properties"

#Region "Getmittelpunkt"
    ''' <summary>
    ''' Finds the center of the circle of radius rho_ao * m that passes through both mirrored points
    ''' of the constructed involute, and writes x to array(0) and y to array(1), so array must hold
    ''' at least two elements. Subtracting the two circle equations gives a line y = (q + b*x)/c.
    ''' Putting that line into the first circle gives d*x^2 + e*x + n = 0, and only the root with
    ''' the minus sign is kept. The x it returns stays in the mirrored frame, because nothing
    ''' negates it back.
    ''' </summary>
    Private Sub getMittelpunkt(ByRef array As Double())
        'Rechnung für den Schnittpunkt Evolvente und Zahnfussverrundungspkt
        Dim x0 As Double
        Dim y0 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim r As Double
        Dim n As Double
        Dim d As Double
        Dim p As Double
        Dim q As Double
        Dim b As Double
        Dim c As Double
        Dim e As Double
        Dim ed As Double
        Dim nd As Double

        Dim st As Double 'x-koordinate mittelpunkt kreis
        Dim ct As Double 'y-koordinate mittelpunkt kreis

        'kreis k0: sp. punkt evolventenbogen  = Ende konstruierte evolvente
        'kreis k1: sp. punkt evolventenbogen 1Z  = start konstruierte evolvente
        'Achtung: x gespiegelt --> multiplikation m. -1

        r = gear.rho_ao * gear.m
        ' Both x coordinates are negated here and never restored, so p, q, b and every later value
        ' are computed in the mirrored frame.
        x0 = gear.StartKonstruierteEvolvente.x * -1
        y0 = gear.StartKonstruierteEvolvente.y
        x1 = gear.EndeKonstruierteEvolvente.x * -1
        y1 = gear.EndeKonstruierteEvolvente.y

        'Da beide Gleichungen (kreis k1 / k0) gleich quadriert sind können kürzer geschrieben werden
        p = x0 ^ 2 + y0 ^ 2
        q = p - x1 ^ 2 - y1 ^ 2
        ' b and c are the coefficients of the line b*x - c*y + q = 0. When y0 equals y1, c is
        ' zero, and the Double divisions by c below give infinite or NaN values instead of raising
        ' an error.
        b = -2 * x0 + 2 * x1
        c = 2 * y0 - 2 * y1

        ' d, e and n are the x^2, x and constant coefficients after the line is substituted into
        ' the first circle. Dividing by d turns the equation into x^2 + ed*x + nd = 0, which is
        ' solved in the next block.
        d = 1 + b / c * (b / c)
        e = -2 * x0 - 2 * y0 * (b / c) + 2 * (q / c) * (b / c)
        n = p - 2 * y0 * (q / c) + q / c * (q / c) - r * r
        ed = e / d
        nd = n / d

        ' Example: mirrored points (0,0) and (0,2) with r*r = 2 give p = 0, q = -4, b = 0, c = -4,
        ' then d = 1, e = 0, n = -1, so st = -1 and ct = 1. The center (-1,1) is sqrt 2 from both
        ' points, and the other root, x = 1, is dropped. If the points are more than 2r apart, the
        ' radicand is negative and Sqrt returns NaN, which is written unchanged.
        st = -(ed / 2) - Sqrt(ed / 2 * (ed / 2) - nd)
        ct = q / c + b * st / c

        array(0) = st
        array(1) = ct
    End Sub

#End Region

#Region "Infofenster(Header)"
    ''' <summary>
    ''' Builds the table. It makes sure Inventor is visible, then works on the active drawing, or on
    ''' a new drawing from the default drawing template when the active document is not a drawing.
    ''' type is passed to makeTable unchanged. Any run-time error jumps to Fehler, which shows the
    ''' message and releases the same COM references as the normal path.
    ''' </summary>
    Public Sub SetProdProperty(ByRef type As Integer)
        Dim oDrawing As Inventor.DrawingDocument = Nothing
        Dim oActiveDrawing As Inventor.DrawingDocument = Nothing
        Dim oShape As Object = Nothing
        Dim oSketch As Inventor.Sketch = Nothing
        Dim zeilenHoehe As Double
        Dim spaltenBreite As Double

        On Error GoTo Fehler

        ' prodDataCounter is reset before any check, so it is zero even when the routine leaves
        ' early because Inventor is missing.
        prodDataCounter = 0

        If Not InvApp Is Nothing Then
            InvApp.Visible = True
        Else
            ' With no Inventor instance, no document is touched and the routine returns right
            ' after the message.
            MsgBox(lang.getText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        If InvApp.ActiveDocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject Then
            oDrawing = InvApp.ActiveDocument
        Else
            oDrawing = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kDrawingDocumentObject, _
            InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kDrawingDocumentObject, _
            Inventor.SystemOfMeasureEnum.kDefaultSystemOfMeasure, _
            Inventor.DraftingStandardEnum.kDefault_DraftingStandard), True)
        End If

        If Not oDrawing Is Nothing Then
            ' The active document is read again instead of reusing oDrawing, and its active sheet
            ' is the sheet that makeTable receives.
            oActiveDrawing = InvApp.ActiveDocument
            zeilenHoehe = 2
            spaltenBreite = 40
            Dim pt_data As Inventor.Point2d
            ' When userklick returns True, the table starts at the stored opoint coordinates;
            ' otherwise it starts at the sheet origin (0,0).
            If userklick() Then
                pt_data = InvApp.TransientGeometry.CreatePoint2d(opoint.X, opoint.Y)
            Else
                pt_data = InvApp.TransientGeometry.CreatePoint2d(0, 0)
            End If

            makeTable(oActiveDrawing.ActiveSheet, pt_data, type)
        End If

        If Not oActiveDrawing Is Nothing Then
            ' Each reference is released and then set to Nothing, so the runtime keeps no hold on
            ' the Inventor objects after the call.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oActiveDrawing)
            oActiveDrawing = Nothing
        End If
        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oSketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch)
            oSketch = Nothing
        End If
        Exit Sub


Fehler:
        ' Err.Number is nonzero for any raised error, so every error that reaches this label is
        ' shown before the cleanup runs.
        If (Err.Number) Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oActiveDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oActiveDrawing)
            oActiveDrawing = Nothing
        End If
        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oSketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch)
            oSketch = Nothing
        End If
        If Not oShape Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oShape)
            oShape = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes propvalue to the property called name in the property set with the fixed id, and adds
    ''' the property when the value cannot be read back. Errors are resumed up to On Error GoTo 0,
    ''' so execution always reaches setprop = True and the function returns True even when the write
    ''' failed.
    ''' </summary>
    Private Function setprop(ByRef name As String, ByRef propvalue As Object, ByRef drawing As Object) As Boolean
        Dim oProperties As Inventor.PropertySets
        Dim oMySet As Inventor.PropertySet
        Dim readValue As String = ""

        ' Errors are resumed here. If name does not exist, the assignment and the read both fail,
        ' readValue stays "", and the comparison below adds the property. An empty propvalue
        ' therefore never creates a missing property.
        On Error Resume Next
        setprop = False

        oProperties = drawing.PropertySets
        oMySet = oProperties.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")
        oMySet.Item(name).Value = propvalue
        readValue = oMySet.Item(name).Value

        ' When the write and the read back both succeed, the values match and nothing is added. A
        ' mismatch calls Add with the value first and the name second.
        If (Not (readValue = propvalue)) Then
            oMySet.Add(propvalue, name)
        End If
        setprop = True
        ' From here on, errors are no longer resumed, so a failure in the release loops is raised
        ' to the caller.
        On Error GoTo 0

        If Not oProperties Is Nothing Then
            Dim i As Integer
            ' Every property set of the document and every property of the chosen set is released,
            ' not only the ones used above. Both loops run from 1 to Count.
            For i = 1 To oProperties.Count
                If Not oProperties.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oProperties.Item(i))
                End If
            Next
            oProperties = Nothing
        End If
        If Not oMySet Is Nothing Then
            Dim i As Integer
            For i = 1 To oMySet.Count
                If Not oMySet.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oMySet.Item(i))
                End If
            Next
            oMySet = Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the value of the property called name from the same property set setprop writes.
    ''' Errors stay resumed for the whole function, including the release loops, so a missing set or
    ''' property simply leaves the result at Nothing.
    ''' </summary>
    Private Function getprop(ByRef name As String, ByRef drawing As Object) As String
        Dim oProperties As Inventor.PropertySets = Nothing
        Dim oMySet As Inventor.PropertySet = Nothing
        getprop = Nothing

        On Error Resume Next

        oProperties = drawing.PropertySets
        oMySet = oProperties.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")

        getprop = oMySet.Item(name).Value

        ' In Visual Basic, a string compared with Nothing counts as equal when it is empty. So a
        ' missing property and a stored empty value both come back as a single space, and callers
        ' never receive an empty string.
        If (getprop = Nothing) Then
            getprop = " "
        End If

        If Not oProperties Is Nothing Then
            Dim i As Integer
            For i = 1 To oProperties.Count
                If Not oProperties.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oProperties.Item(i))
                End If
            Next
            oProperties = Nothing
        End If
        If Not oMySet Is Nothing Then
            Dim i As Integer
            For i = 1 To oMySet.Count
                If Not oMySet.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oMySet.Item(i))
                End If
            Next
            oMySet = Nothing
        End If
    End Function

    'textfelder referenz holen
    Private Sub SetReferenceKeyFromText(ByRef oTextbox As Inventor.TextBox, _
                                           ByRef notename As String)

        ' Stores the reference key of oTextbox as a string attribute called notename in the set
        ' AttribNameGALBEDORProp, overwriting an existing entry of that name.
        Dim oContext As Integer
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttribSet As Inventor.AttributeSet = Nothing
        Dim oDrawing As Inventor.DrawingDocument = Nothing
        ' cRefKey starts with one element, and GetReferenceKey fills it with the key bytes. Only
        ' the key string is kept afterwards, not the context created for it.
        Dim cRefKey(0) As Byte
        Dim strRefKey As String

        On Error GoTo Fehler

        oDrawing = InvApp.ActiveDocument
        oContext = oDrawing.ReferenceKeyManager.CreateKeyContext()
        oTextbox.GetReferenceKey(cRefKey, oContext)
        ' The byte key becomes text so it fits a string attribute; the readers turn it back with
        ' StringToKey.
        strRefKey = oDrawing.ReferenceKeyManager.KeyToString(cRefKey)

        ' The attribute sets of the active sheet are used, so the stored key belongs to whichever
        ' sheet is active during this call.
        oAttribSets = oDrawing.ActiveSheet.AttributeSets 'attributsatz suchen

        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then 'attributgruppe da?
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then 'name für attribut da ?
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)
                oAttrib.Value = strRefKey
            Else
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Add(notename, Inventor.ValueTypeEnum.kStringType, strRefKey)
            End If

        Else 'speichern vom Textfeld

            ' The sketch key GALBEDORSketch is written only when the set is first created. Later
            ' calls update text box keys but leave it as it was.
            oAttribSet = oAttribSets.Add("AttribNameGALBEDORProp", False)
            oAttrib = oAttribSet.Add(notename, Inventor.ValueTypeEnum.kStringType, strRefKey)

            'Schlüssel für gesamte skizze speichern
            oContext = oDrawing.ReferenceKeyManager.CreateKeyContext()
            ' The key of the text box's parent is taken with a fresh context and stored under
            ' GALBEDORSketch, which GetSketchReference binds back later.
            oTextbox.Parent.GetReferenceKey(cRefKey, oContext)
            strRefKey = oDrawing.ReferenceKeyManager.KeyToString(cRefKey)
            oAttrib = oAttribSet.Add("GALBEDORSketch", Inventor.ValueTypeEnum.kStringType, strRefKey)
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        ' All attribute sets of the sheet are released, and in the creating branch so are all
        ' attributes of the new set. This is the same pattern the property helpers use.
        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
        If Not oAttribSet Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSet.Count
                If Not oAttribSet.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSet.Item(i))
                End If
            Next
            oAttribSet = Nothing
        End If

        Exit Sub
' Nothing is rolled back on error: attributes added before the failure stay in the set, and only
' the message and the cleanup follow.
Fehler:
        If (Err.Number) Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
        If Not oAttribSet Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSet.Count
                If Not oAttribSet.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSet.Item(i))
                End If
            Next
            oAttribSet = Nothing
        End If
    End Sub

    'textfelder referenz bzw textfeld finden
    Private Function GetReferenceKeyFromText(ByRef oTextbox As Inventor.TextBox, _
                                           ByRef notename As String) As Boolean

        ' Reads the string stored under notename by SetReferenceKeyFromText, turns it back into a
        ' key and binds it to an object returned through oTextbox. The result stays False when the
        ' set or the name is missing, and when an error reaches Fehler, because True is set only
        ' after a bind.
        Dim oContext As Integer
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oDrawing As Inventor.DrawingDocument = Nothing
        Dim cRefKey(0) As Byte
        Dim strRefKey As String

        On Error GoTo Fehler

        GetReferenceKeyFromText = False

        oDrawing = InvApp.ActiveDocument
        oAttribSets = oDrawing.ActiveSheet.AttributeSets 'attributsatz suchen

        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then 'attributgruppe da?
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then 'name für attribut da ?

                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)
                strRefKey = oAttrib.Value
                ' StringToKey reverses KeyToString and refills cRefKey with the key bytes.
                oDrawing.ReferenceKeyManager.StringToKey(strRefKey, cRefKey)

                'falls error dann
                On Error Resume Next

                ' oContext is not assigned in this function, so the bind uses its default value 0.
                ' Errors from the bind are resumed. If the key no longer resolves, oTextbox keeps
                ' whatever the caller passed in, so the result below is False only when that was
                ' Nothing.
                oTextbox = oDrawing.ReferenceKeyManager.BindKeyToObject(cRefKey, oContext)

                'falls error dann 
                On Error GoTo Fehler

                If Not oTextbox Is Nothing Then
                    GetReferenceKeyFromText = True
                Else
                    GetReferenceKeyFromText = False
                End If

            End If
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

        Exit Function
Fehler:
        If (Err.Number) Then
            ' The message includes notename so the reader can tell which stored text box lookup
            ' failed.
            MsgBox("Fehler in Modul GetReferenceKeyFromText bei " & notename & "  " & Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

    End Function

    'skizzenreferenz holen
    Private Function GetSketchReference(ByRef oSketch As Object, _
                                           ByRef notename As String) As Boolean

        ' Does the same lookup as GetReferenceKeyFromText for any object, such as the one stored
        ' under GALBEDORSketch, and returns it through oSketch. Here a failing bind is not
        ' resumed: it goes to Fehler, shows the message and returns False. True means only that
        ' the key was found and bound without an error.
        Dim oContext As Integer
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oDrawing As Inventor.DrawingDocument = Nothing
        Dim cRefKey(0) As Byte
        Dim strRefKey As String

        GetSketchReference = False

        On Error GoTo Fehler

        oDrawing = InvApp.ActiveDocument
        oAttribSets = oDrawing.ActiveSheet.AttributeSets 'attributsatz suchen

        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then 'attributgruppe da?
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then 'name für attribut da ?

                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)

                strRefKey = oAttrib.Value

                oDrawing.ReferenceKeyManager.StringToKey(strRefKey, cRefKey)

                ' As in the text box lookup, oContext is still at its default value 0 when the key
                ' is bound.
                oSketch = oDrawing.ReferenceKeyManager.BindKeyToObject(cRefKey, oContext)

                GetSketchReference = True

            End If
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

        Exit Function
Fehler:
        If (Err.Number) Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

    End Function

    'gesetzt attribut 
    Private Sub SetEndAttrib(ByRef gesetzt As Boolean)

        ' With gesetzt True, adds an attribute Ende whose value is also Ende, which GetEndAttrib
        ' checks; with False, deletes the whole set. In both cases nothing happens when the active
        ' sheet has no AttribNameGALBEDORProp set. So the marker can be written only after
        ' SetReferenceKeyFromText has created that set on the same sheet.
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oDrawing As Inventor.DrawingDocument = Nothing

        On Error GoTo Fehler

        oDrawing = InvApp.ActiveDocument
        oAttribSets = oDrawing.ActiveSheet.AttributeSets 'attributsatz suchen

        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then 'attributgruppe da?

            If gesetzt = True Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Add("Ende", Inventor.ValueTypeEnum.kStringType, "Ende")
            Else
                ' This removes every stored text box key and GALBEDORSketch together with the
                ' marker.
                oAttribSets.Item("AttribNameGALBEDORProp").Delete()
            End If

        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If
        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        ' After a Delete, this loop releases only the sheet's remaining attribute sets.
        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

        Exit Sub
Fehler:
        If (Err.Number) Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

    End Sub

    Private Function GetEndAttrib() As Boolean

        ' Returns True only when the active sheet holds the set, the set holds Ende, and its value
        ' is exactly the text Ende written by SetEndAttrib(True). Every other case, including an
        ' error on the way, returns False.
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oDrawing As Inventor.DrawingDocument = Nothing

        On Error GoTo Fehler

        GetEndAttrib = False

        oDrawing = InvApp.ActiveDocument
        oAttribSets = oDrawing.ActiveSheet.AttributeSets 'attributsatz suchen

        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then 'attributgruppe da?
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed("Ende") Then 'name für attribut da ?
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item("Ende")

                ' The value is compared with the text Ende, so an Ende attribute with any other
                ' content leaves the result False.
                If oAttrib.Value = "Ende" Then
                    GetEndAttrib = True
                End If

            End If
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

        Exit Function
Fehler:
        ' Like the other attribute helpers, this shows the message and then releases the
        ' references; the result keeps its initial False.
        If (Err.Number) Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawing Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oDrawing)
            oDrawing = Nothing
        End If

        If Not oAttrib Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        If Not oAttribSets Is Nothing Then
            Dim i As Integer
            For i = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If

    End Function

#End Region

#End Region

End Module
