' Holds the add-in's shared Inventor state and moves calculation data between the program and
' Inventor documents. makeCnote places or refreshes sketch text boxes in two phases, switched by
' GetEndAttrib. In the first phase it creates boxes and records a reference key per property name,
' until a note named "Ende" ends collection. In the second it finds those boxes by name and
' rewrites their text from getprop. savedatatoCAD stores a calculation's XML as a string attribute
' on a feature, and loaddataCAD searches the active part's attribute sets for that XML, filters by
' calculation type and optional gear type, and asks the user before returning one.
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Module INV

    ''' <summary>
    ''' Inventor session used by makeCnote and loaddataCAD for the active document, selection set
    ''' and transient geometry; it must be set before either routine runs.
    ''' </summary>
    Public InvApp As Inventor.Application
    Public Const INVver As Int16 = 18
    Public Const msgdebug As Boolean = False
    Public klickpoint As Boolean
    Public INVversion As Int16
    Public bUserdata As Boolean
    Public bfrmOffset As Boolean
    Public abbruch As Boolean
    Public bAbout As Boolean
    Public bMessageGE As Boolean
    Public bOptions As Boolean
    Public opoint As Inventor.Point
    Public auslauf1 As Double
    Public auslauf2 As Double
    Public auslaufAnfang As Boolean
    Public auslaufEnde As Boolean
    Private swDisplayTemporaryAxestoggle As Boolean
    Private swinputdimtoggle As Boolean
    Private swsinglecommandtoggle As Boolean
    ''' <summary>
    ''' Raised by makeCnote by one for each text box it creates or refills.
    ''' </summary>
    Private prodDataCounter As Int16


    ''' <summary>
    ''' Every argument is ByRef, so notetext and texth are changed for the caller too: notetext may
    ''' be padded or wrapped in a style tag, and a zero texth comes back as the box's fitted height.
    ''' Errors show a message naming the note and return without rethrowing.
    ''' </summary>
    Private Sub makeCnote(ByRef oSketch As Object, ByRef posx As Double, ByRef posy As Double, ByRef notename As String,
                          ByRef notetext As String, ByRef userstyle As Boolean, ByRef texth As Double, ByRef vert As Boolean,
                          ByRef bold As Boolean, ByRef italic As Boolean, ByRef underlined As Boolean,
                          ByRef fontname As String, ByRef fontcolor As Inventor.Color)

        Dim tg As Inventor.TransientGeometry = Nothing
        Dim ctext As Inventor.TextBox = Nothing
        On Error GoTo ErrorHandler
        Dim textstr As String
        ' An empty text is replaced by two spaces before it can reach AddFitted.
        If notetext = "" Then notetext = "  "

        If userstyle = True Then
            ' Booleans join as True or False and texth in its default string form, giving e.g.
            ' Bold='True' Italic='False' FontSize='0.5'. This wrapped notetext is used only for
            ' unnamed notes, where it becomes the box's literal text.
            notetext = "<StyleOverride Font='" & fontname & "' Bold='" & bold & "' Italic='" & italic & "' Underline='" &
                underlined & "' FontSize='" & texth & "'>" & notetext & "</StyleOverride>"
        End If

        ' hier wird geprüft ob Endattribute gesammelt oder schon geschrieben wurden
        ' ist es noch nicht geschehen, werden ReferenceKeys aufgrund des Prop.Namens tmp abgelegt
        If GetEndAttrib() = True Then 'ja es wurde schon einmal eingesammelt
            ' In the refresh phase an empty name and the closing "Ende" do nothing; any other name
            ' is looked up to the box keyed when it was created.
            If notename <> "" Then
                If notename <> "Ende" Then
                    If GetReferenceKeyFromText(ctext, notename) = True Then
                        If Not ctext Is Nothing Then 'Textbox ist bekannt
                            InvApp.ActiveDocument.SelectSet.Select(ctext)
                            If userstyle = True Then
                                ' A zero height is replaced by the existing box's fitted height
                                ' before it goes into the style tag, so the refreshed text keeps
                                ' its size.
                                If texth = 0 Then
                                    texth = ctext.FittedTextHeight
                                End If

                                ctext.FormattedText = "<StyleOverride Font='" & fontname & "' Bold='" & bold & "' Italic='" &
                                    italic & "' Underline='" & underlined & "' FontSize='" & texth & "'>" &
                                    getprop(notename, InvApp.ActiveDocument) & "</StyleOverride>"

                            Else
                                ' Without a user style the box gets the bare property value,
                                ' dropping any earlier style override.
                                ctext.FormattedText = getprop(notename, InvApp.ActiveDocument)
                                If texth = 0 Then
                                    texth = ctext.FittedTextHeight
                                End If
                            End If
                            prodDataCounter = prodDataCounter + 1
                        End If
                    End If

                End If
            End If

        Else ' nein es muss erst noch eingesammelt werden
            ' The geometry object is taken only in the creation phase, which is why the cleanup
            ' below checks it for Nothing.
            tg = InvApp.TransientGeometry
            If notename <> "" Then
                If notename = "Ende" Then
                    ' The "Ende" note creates no box; it only marks collection finished, so later
                    ' calls take the refresh path above.
                    SetEndAttrib(True)
                Else
                    If userstyle = True Then
                        ' The box is placed first, so a texth of 0 can take its fitted height
                        ' before the styled text is written.
                        ctext = oSketch.TextBoxes.AddFitted(tg.CreatePoint2d(posx, posy), getprop(notename, InvApp.ActiveDocument))
                        If texth = 0 Then
                            texth = ctext.FittedTextHeight
                        End If

                        textstr = "<StyleOverride Font='" & fontname & "' Bold='" & bold & "' Italic='" & italic & "' Underline='" & underlined & "' FontSize='" & texth & "'>" & getprop(notename, InvApp.ActiveDocument) & "</StyleOverride>"
                        ctext.FormattedText = textstr
                    Else
                        ctext = oSketch.TextBoxes.AddFitted(tg.CreatePoint2d(posx, posy), getprop(notename, InvApp.ActiveDocument))
                        If texth = 0 Then
                            texth = ctext.FittedTextHeight
                        End If
                    End If

                    ' The key stored under notename is what GetReferenceKeyFromText resolves in
                    ' the refresh phase; without it that box could not be refilled.
                    SetReferenceKeyFromText(ctext, notename)
                    prodDataCounter = prodDataCounter + 1
                End If
            Else
                ' Unnamed notes get a box with the literal notetext and store no reference key, so
                ' the refresh phase never touches them.
                ctext = oSketch.TextBoxes.AddFitted(tg.CreatePoint2d(posx, posy), notetext)
                prodDataCounter = prodDataCounter + 1
                If userstyle = True Then
                    If texth = 0 Then
                        texth = ctext.FittedTextHeight
                    End If
                End If
            End If
        End If
        ' Both references are released on the normal path here and again in the error handler,
        ' since either may still be Nothing depending on the branch taken.
        If Not tg Is Nothing Then
            Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If
        If Not ctext Is Nothing Then
            Marshal.ReleaseComObject(ctext)
            ctext = Nothing
        End If
        Exit Sub
ErrorHandler:
        ' The message names the note being placed so a failing property can be identified.
        MsgBox("Fehler in Modul MakeCnote bei " & notename & "  " & Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)

        If Not tg Is Nothing Then
            Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If
        If Not ctext Is Nothing Then
            Marshal.ReleaseComObject(ctext)
            ctext = Nothing
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes objXML into the attribute "GWJeA" of set "AttribNameGALBEDOR" on InvFeat. An existing
    ''' value is overwritten, so each feature holds exactly one saved calculation.
    ''' </summary>
    Public Sub savedatatoCAD(ByRef InApp As Object, ByRef InvDoc As Object, ByRef InvFeat As Object,
                             ByRef objXML As XmlDocument)
        Dim oATnameSets As Inventor.AttributeSets = Nothing
        Dim oATnameSet As Inventor.AttributeSet = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        On Error GoTo ErrorHandler


        ' The three branches cover an existing attribute, which is overwritten, a set without the
        ' attribute, which gets it added, and no set, where both are created.
        oATnameSets = InvFeat.AttributeSets

        If oATnameSets.NameIsUsed("AttribNameGALBEDOR") = True Then
            If oATnameSets("AttribNameGALBEDOR").NameIsUsed("GWJeA") = True Then

                oAttrib = oATnameSets("AttribNameGALBEDOR")("GWJeA")
                ' OuterXml is the whole document as one string; loaddataCAD later searches this
                ' text for type= and typ= markers.
                oAttrib.Value = objXML.OuterXml

            Else
                oATnameSet = oATnameSets("AttribNameGALBEDOR")
                oAttrib = oATnameSet.Add("GWJeA", Inventor.ValueTypeEnum.kStringType, objXML.OuterXml)
            End If
        Else
            oATnameSet = oATnameSets.Add("AttribNameGALBEDOR", False)
            oAttrib = oATnameSet.Add("GWJeA", Inventor.ValueTypeEnum.kStringType, objXML.OuterXml)
        End If


        If Not oATnameSets Is Nothing Then
            Marshal.ReleaseComObject(oATnameSets)
            oATnameSets = Nothing
        End If
        If Not oATnameSet Is Nothing Then
            Marshal.ReleaseComObject(oATnameSet)
            oATnameSet = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        Exit Sub
ErrorHandler:

        ' The error is reported and cleared instead of being passed on, so callers cannot tell a
        ' failed save from a successful one.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oATnameSets Is Nothing Then
            Marshal.ReleaseComObject(oATnameSets)
            oATnameSets = Nothing
        End If
        If Not oATnameSet Is Nothing Then
            Marshal.ReleaseComObject(oATnameSet)
            oATnameSet = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen calculation's XML; "---" when the user declines or a candidate has the
    ''' wrong gear type; "BREAK" when several candidates exist and the user confirms. It may stay ""
    ''' when there is no active document, it is not a part, or nothing matches. An Int16 default of
    ''' Nothing is 0, so hstype 0 means no gear-type filter.
    ''' </summary>
    Public Function loaddataCAD(ByRef calctype As String, Optional ByRef hstype As Int16 = Nothing,
                                Optional ByRef FromDrawing As Boolean = False) As String
        ' hier soll die Funktion an den Start gehen und die vordefinierten Berechnungen anbieten
        ' hstype: welche Art der Verzahnung soll geladen werden

        Dim i As Int16
        Dim newitem() As String
        Dim AttValue As Inventor.Attribute = Nothing
        Dim AttSet As Inventor.AttributeSet = Nothing
        Dim oSearchStr As String
        Dim oHsTypeStr As String
        Dim oCadDoc As Object = Nothing
        Dim objAtSets As Inventor.AttributeSetsEnumerator = Nothing
        Dim FindCalcsCount As Int16

        On Error GoTo ErrorHandler

        If InvApp IsNot Nothing Then
            InvApp.Visible = True
        End If
        ' If InvApp is Nothing this line raises and control goes to the error handler, returning
        ' "".
        oCadDoc = InvApp.ActiveDocument

        loaddataCAD = ""
        If Not oCadDoc Is Nothing Then
            ' hier wird geladen
            i = 1
            ' Stored strings fill newitem from index 1; with no attribute sets newitem(1) stays
            ' Nothing, so InStr returns 0 and nothing matches.
            ReDim Preserve newitem(i)

            ' Diesen Teil vor die For Schleife wegen dem zweimaligen Laden des TZP-
            If Not oCadDoc Is Nothing And oCadDoc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
                ' erst einmal ganz sicher alle leeren AttributeSets wegwerfen
                oCadDoc.AttributeManager.PurgeAttributeSets()
                ' Collects every set named AttribNameGALBEDOR anywhere in the part, after empty
                ' sets were purged.
                objAtSets = oCadDoc.AttributeManager.FindAttributeSets("AttribNameGALBEDOR")
                For Each AttSet In objAtSets
                    If AttSet.Item("GWJeA") IsNot Nothing Then
                        ReDim Preserve newitem(i)
                        AttValue = AttSet.Item("GWJeA")
                        newitem(i) = AttValue.Value
                        i = i + 1
                    Else
                        loaddataCAD = "---"
                    End If
                Next AttSet

                FindCalcsCount = 0
                ' Counts candidates by plain substring search. Example: calctype "Shaft" searches
                ' for type="Shaft"; with hstype 3 an entry must also contain typ="3" to count.
                For i = 1 To UBound(newitem)
                    oSearchStr = "type=""" & calctype & """"
                    If InStr(newitem(i), oSearchStr) > 0 Then
                        If hstype <> Nothing Then
                            oHsTypeStr = "typ=""" & hstype & """"
                            If InStr(newitem(i), oHsTypeStr) > 0 Then
                                FindCalcsCount = FindCalcsCount + 1
                            End If
                        Else
                            FindCalcsCount = FindCalcsCount + 1
                        End If
                    End If
                Next i

                ' Prüfen, ob bereits eine Berechnung mit dem gleichen Teilenamen im Bauteil gespeichert wurde
                ' die Exeption ist wegen dem irrsinnigen Doppelladen der TZP !!!
                On Error Resume Next
                ' AttSet is reset first because it still holds the last loop item; under Resume
                ' Next a failing lookup, such as an empty selection, leaves it Nothing and skips
                ' the block.
                AttSet = Nothing
                AttSet = InvApp.ActiveDocument.SelectSet.Item(1).AttributeSets("AttribNameGALBEDOR")
                On Error GoTo 0
                ' An attribute on the selected object takes precedence over the part-wide count,
                ' and every branch here returns at once.
                If AttSet IsNot Nothing Then
                    If AttSet.Item("GWJeA") IsNot Nothing Then
                        AttValue = AttSet.Item("GWJeA")
                        oSearchStr = "type=""" & calctype & """"
                        If InStr(AttValue.Value, oSearchStr) > 0 Then
                            If hstype <> Nothing Then
                                oHsTypeStr = "typ=""" & hstype & """"
                                If InStr(AttValue.Value, oHsTypeStr) > 0 Then
                                    If MsgBox(lang.getText("msg_opencalcfrompart"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_loadcalc")) = vbYes Then
                                        loaddataCAD = AttValue.Value
                                        GoTo Aufraeumen
                                    Else
                                        loaddataCAD = "---"
                                        GoTo Aufraeumen
                                    End If
                                Else
                                    loaddataCAD = "---"
                                    GoTo Aufraeumen
                                End If


                            Else

                                ' When called from a drawing the stored calculation is returned
                                ' without asking.
                                If FromDrawing = True Then
                                    loaddataCAD = AttValue.Value
                                    GoTo Aufraeumen
                                Else
                                    If MsgBox(lang.getText("msg_opencalcfrompart"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_loadcalc")) = vbYes Then
                                        loaddataCAD = AttValue.Value
                                        GoTo Aufraeumen
                                    Else
                                        loaddataCAD = "---"
                                        GoTo Aufraeumen
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If


                ' Two or more candidates are not narrowed to one: after the user confirms, a
                ' type-specific notice is shown for GearPair or Shaft and "BREAK" is returned.
                If FindCalcsCount > 1 Then
                    'multiple calculations FOUND!!
                    If MsgBox(lang.getText("msg_opencalcfrompart"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_loadcalc")) = vbYes Then

                        Select Case calctype
                            Case "GearPair"
                                MsgBox(lang.getText("msg_multigearcalc"), , msgboxHeadline)
                            Case "Shaft"
                                MsgBox(lang.getText("msg_multishaftcalc"), , msgboxHeadline)
                        End Select

                        loaddataCAD = "BREAK"
                        GoTo Aufraeumen
                    Else
                        loaddataCAD = "---"
                        GoTo Aufraeumen
                    End If


                Else
                    ' Reached with zero or one candidate. Without a gear-type filter at most one
                    ' entry contains the search string, so the user is asked at most once; with
                    ' the filter, a type match with another typ sets "---", which a later full
                    ' match can still replace.
                    For i = 1 To UBound(newitem)
                        oSearchStr = "type=""" & calctype & """"
                        If InStr(newitem(i), oSearchStr) > 0 Then
                            If hstype <> Nothing Then
                                oHsTypeStr = "typ=""" & hstype & """"
                                If InStr(newitem(i), oHsTypeStr) > 0 Then
                                    If MsgBox(lang.getText("msg_opencalcfrompart"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_loadcalc")) = vbYes Then
                                        loaddataCAD = newitem(i)
                                    Else
                                        loaddataCAD = "---"
                                    End If
                                    ' The only match is answered; a later entry of another kind
                                    ' must not overwrite that answer.
                                    Exit For
                                Else
                                    loaddataCAD = "---"
                                End If
                            Else
                                If FromDrawing = True Then
                                    loaddataCAD = newitem(i)
                                Else
                                    If MsgBox(lang.getText("msg_opencalcfrompart"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_loadcalc")) = vbYes Then
                                        loaddataCAD = newitem(i)
                                    Else
                                        loaddataCAD = "---"
                                    End If
                                End If

                            End If

                        End If
                    Next i
                End If
            End If
        End If

' The answered cases above jump here, so the references are released on every normal exit.
Aufraeumen:
        ' Normal exits and the jumps above all release the same COM references here.
        If Not oCadDoc Is Nothing Then
            Marshal.ReleaseComObject(oCadDoc)
            oCadDoc = Nothing
        End If
        If Not AttSet Is Nothing Then
            Marshal.ReleaseComObject(AttSet)
            AttSet = Nothing
        End If
        If Not AttValue Is Nothing Then
            Marshal.ReleaseComObject(AttValue)
            AttValue = Nothing
        End If
        If Not objAtSets Is Nothing Then
            ' Each found set is released by its one-based index before the enumerator reference is
            ' dropped.
            For i = 1 To objAtSets.Count
                If Not objAtSets(i) Is Nothing Then
                    Marshal.ReleaseComObject(objAtSets(i))
                End If
            Next i
        End If
        objAtSets = Nothing


        Exit Function

ErrorHandler:

        ' The error is shown and cleared, and the function returns whatever value was assigned
        ' before the failure.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            Err.Clear()
        End If

        If Not oCadDoc Is Nothing Then
            Marshal.ReleaseComObject(oCadDoc)
            oCadDoc = Nothing
        End If
        If Not AttSet Is Nothing Then
            Marshal.ReleaseComObject(AttSet)
            AttSet = Nothing
        End If
        If Not AttValue Is Nothing Then
            Marshal.ReleaseComObject(AttValue)
            AttValue = Nothing
        End If
        If Not objAtSets Is Nothing Then
            For i = 1 To objAtSets.Count
                If Not objAtSets(i) Is Nothing Then
                    Marshal.ReleaseComObject(objAtSets(i))
                End If
            Next i
            objAtSets = Nothing
        End If
    End Function

End Module
