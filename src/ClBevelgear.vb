' Reads one bevel gear's calculation data from an XML document into the public fields of this
' object, and turns cutter-profile point lists into Point3D arrays. SetData walks every BevelGear
' element. The first one fills the _ritzel fields and later ones fill the _rad fields. Only the
' element whose nr attribute equals gearnr fills the single-gear fields such as module, angles and
' body dimensions. It then reads pair-level values and the matching ToothShape, loads each of its
' first ANZAHLPROFILE children as a separate XML document, and collects the point lists of each
' segment by profile and flank side. createPoint3DArray converts each collected list, dropping
' consecutive points that lie closer together than accuracy.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Holds the tooth counts, pitch diameters, blade groups and reference profile values of both gears
''' of a pair, but the geometry and cutter points of only the gear chosen in SetData.
''' </summary>
Friend Class ClBevelgear
    ''' <summary>
    ''' This is the number of cutter profiles.
    ''' </summary>
    Public Const ANZAHLPROFILE As Integer = 5

    Public Const SPIRALMODULNAME As String = "SpiralBevelGearApplet"

    ''' <summary>
    ''' bk, d_aik and delta_aik are written only when the AdendumReduction element has a bk
    ''' attribute; without it only kopfkürzung is reset, and these keep their earlier values.
    ''' </summary>
    Public bk As Double
    ''' <summary>
    ''' dB, dR, lB, lR, tE and tH come from the GearBody element inside the selected gear's
    ''' MouldingBody.
    ''' </summary>
    Public dB As Double
    Public dR As Double
    Public delta_aik As Double ' zahnhöhenDifferenz
    Public d_aik As Double ' zahnabstand
    Public innerTipCone As Double ' kegelwinkel_innen
    Public kopfkürzung As Boolean ' for whole gear sets (Zahnräder)
    ''' <summary>
    ''' LA, LW, tB and tBB are attributes of the selected gear's MouldingBody element.
    ''' </summary>
    Public LA As Double
    Public lB As Double
    Public lR As Double
    Public LW As Double
    Public outerTipCone As Double ' kegelwinkel
    Public pitchAngle As Double ' teilWinkel
    Public tB As Double
    Public tBB As Double
    Public tE As Double
    Public tH As Double
    Public toothTraceName As String
    ''' <summary>
    ''' The ritzel count is always read from the first BevelGear element in document order, whatever
    ''' its nr attribute says; the rad count comes from the last of the later elements.
    ''' </summary>
    Public teethCount_ritzel As Integer ' zähneZahl
    Public teethCount_rad As Integer ' zähneZahl
    ''' <summary>
    ''' shaftAngle and hypoidOffset come from the first BevelGearPair element and keep their
    ''' previous values when there is none.
    ''' </summary>
    Public shaftAngle As Double
    Public hypoidOffset As Double
    Public meanNormalModule As Double

    ''' <summary>
    ''' Read from the Result element of the selected gear, together with pitchAngle and the tip cone
    ''' angles.
    ''' </summary>
    Public outerTransverseModule As Double
    ''' <summary>
    ''' True only when SetData is called with gearnr 0.
    ''' </summary>
    Public isRitzel As Boolean ' ritzel
    ''' <summary>
    ''' Pitch diameters are kept for both gears, taken from Result/PitchDiameter under each
    ''' BevelGear element.
    ''' </summary>
    Public pitchDiameter_outer_ritzel As Double ' wälz_Kreis_außen
    Public pitchDiameter_outer_rad As Double ' wälz_Kreis_außen
    Public pitchDiameter_mean_ritzel As Double ' wälz_Kreis
    Public pitchDiameter_mean_rad As Double ' wälz_Kreis

    Public faceWidth As Double
    Public helixAngle As Double ' mittlerer Schrägungswinkel
    Public helixAngleDirection_ritzel As Boolean
    Public helixAngleDirection_rad As Boolean
    Public thicknessModificationCoefficient As Double
    Public profileShift As Double

    Public pressureAngle As Double
    Public accuracy_grade As Integer
    Public backlash_j_et_min As Double ' 4.2.1.7 backlash
    Public backlash_j_et_max As Double ' 4.2.1.7 backlash
    'Maschinenwerte für Zahnradsatz
    Public numberOfBladeGroups_ritzel As Integer ' anzahl_Messerkopfgruppen
    Public numberOfBladeGroups_rad As Integer ' anzahl_Messerkopfgruppen
    ''' <summary>
    ''' Taken from the MillingHead of the selected gear only, while the blade group counts are kept
    ''' per gear.
    ''' </summary>
    Public cutterRadius As Double ' nominalWert

    ''' <summary>
    ''' Each array is indexed by profile number 0 to ANZAHLPROFILE - 1, and each entry holds the
    ''' points of one cutter segment for the left or right flank.
    ''' </summary>
    Public kopfabrundungLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public protuberanzgeradeLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public hauptschneideLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public kopfabrundungRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public protuberanzgeradeRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public hauptschneideRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D

    Public tipPatchPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    Public patchPunkteArray(ANZAHLPROFILE - 1)() As Point3D
    ''' <summary>
    ''' Set to the input document only after every profile has been converted without an exception.
    ''' </summary>
    Public XML_Data As XmlDocument
    Public modulName As String
    ''' <summary>
    ''' Read from the ReferenceProfile element directly under each BevelGear element, one set of
    ''' three values per gear.
    ''' </summary>
    Public kopfrundungsradius_rho_ao_ritzel As Double
    Public kopfhoehe_h_aP_ritzel As Double
    Public fusshoehe_h_fP_ritzel As Double
    Public kopfrundungsradius_rho_ao_rad As Double
    Public kopfhoehe_h_aP_rad As Double
    Public fusshoehe_h_fP_rad As Double
    ''' <summary>
    ''' Read from the B attribute of GearBody, and a negative value is stored as 0.
    ''' </summary>
    Public bohrungsdurchmesser As Double


    'Read the input data into this object
    '
    'Parameters:
    '           objCalcXML     - input XML document to be read
    '           gearnr         - number of the gear (0 = Ritzel)
    '
    Public Function SetData(ByRef objCalcXML As XmlDocument, ByRef gearnr As Short) As Boolean
        ' Reused for each tag query in turn, so it holds different element lists as SetData
        ' proceeds.
        Dim nodeList As XmlNodeList
        ' One slot per profile, filled while the nested documents are read. A slot stays Nothing
        ' when its profile has no such segment.
        Dim nodeList_HauptschneideLeft(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_KopfabrundungLeft(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_ProtuberanzgeradeLeft(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_HauptschneideRight(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_KopfabrundungRight(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_ProtuberanzgeradeRight(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_Patch(ANZAHLPROFILE - 1) As XmlNodeList
        Dim nodeList_TipPatch(ANZAHLPROFILE - 1) As XmlNodeList
        Dim adendumReductionElement As XmlElement

        'Xml Element Nodes and Elements
        Dim objNode As XmlNode
        Dim objXMLReferenceData As XmlDocument
        Dim i, k, l, m, n, gearIndex, caddataIndex As Integer

        ' Any exception, for example a missing nr or modulName attribute or a nested document that
        ' cannot be loaded, makes SetData return False and leaves the fields set so far in place.
        Try
            '' Build the Ritzel AND Rad data
            nodeList = objCalcXML.GetElementsByTagName("BevelGear")
            If gearnr = 0 Then ' Ritzel
                isRitzel = True
            Else
                isRitzel = False
            End If
            ' With more than two BevelGear elements, each later one overwrites the rad fields
            ' again.
            For gearIndex = 0 To nodeList.Count - 1
                If gearIndex = 0 Then
                    teethCount_ritzel = CInt(getAttrValuedbl(nodeList(gearIndex), "teethCount"))
                    helixAngleDirection_ritzel = getAttrValue(nodeList(gearIndex), "helixAngleDirection")

                Else
                    teethCount_rad = CInt(getAttrValuedbl(nodeList(gearIndex), "teethCount"))
                    helixAngleDirection_rad = getAttrValue(nodeList(gearIndex), "helixAngleDirection")
                End If

                With nodeList(gearIndex).ChildNodes
                    For l = 0 To .Count - 1
                        ' Only Result children named PitchDiameter are read in this first pass;
                        ' the rest of Result is read later for the selected gear only.
                        If .Item(l).Name = "Result" Then
                            With .Item(l).ChildNodes
                                For k = 0 To .Count - 1
                                    If .Item(k).Name = "PitchDiameter" Then
                                        If gearIndex = 0 Then
                                            pitchDiameter_mean_ritzel = getAttrValuedbl(.Item(k), "mean")
                                            pitchDiameter_outer_ritzel = getAttrValuedbl(.Item(k), "outer")
                                        Else
                                            pitchDiameter_mean_rad = getAttrValuedbl(.Item(k), "mean")
                                            pitchDiameter_outer_rad = getAttrValuedbl(.Item(k), "outer")
                                        End If
                                    End If
                                Next k
                            End With
                        End If

                        If .Item(l).Name = "MachineData" Then
                            With .Item(l).ChildNodes
                                For k = 0 To .Count - 1
                                    If .Item(k).Name = "MillingHead" Then
                                        If gearIndex = 0 Then
                                            numberOfBladeGroups_ritzel = CInt(getAttrValuedbl(.Item(k), "numberOfBladeGroups"))
                                        Else
                                            numberOfBladeGroups_rad = CInt(getAttrValuedbl(.Item(k), "numberOfBladeGroups"))
                                        End If
                                    End If
                                Next k
                            End With
                        End If
                        ' The three reference profile values are attributes of the
                        ' ReferenceProfile element itself, not of its children.
                        If .Item(l).Name = "ReferenceProfile" Then
                            If gearIndex = 0 Then

                                kopfrundungsradius_rho_ao_ritzel = getAttrValuedbl(.Item(l), "kopfrundungsradius_rho_ao")
                                kopfhoehe_h_aP_ritzel = getAttrValuedbl(.Item(l), "kopfhoehe_h_aP")
                                fusshoehe_h_fP_ritzel = getAttrValuedbl(.Item(l), "fusshoehe_h_fP")
                            Else
                                kopfrundungsradius_rho_ao_rad = getAttrValuedbl(.Item(l), "kopfrundungsradius_rho_ao")
                                kopfhoehe_h_aP_rad = getAttrValuedbl(.Item(l), "kopfhoehe_h_aP")
                                fusshoehe_h_fP_rad = getAttrValuedbl(.Item(l), "fusshoehe_h_fP")
                            End If
                        End If

                    Next l
                End With

                ''
                If CDbl(nodeList(gearIndex).Attributes.GetNamedItem("nr").Value) = gearnr Then
                    toothTraceName = getAttrValue(nodeList(gearIndex), "toothTraceName")
                    meanNormalModule = getAttrValuedbl(nodeList(gearIndex), "meanNormalModule")
                    pressureAngle = getAttrValuedbl(nodeList(gearIndex), "pressureAngle")
                    helixAngle = getAttrValuedbl(nodeList(gearIndex), "helixAngle")
                    faceWidth = getAttrValuedbl(nodeList(gearIndex), "faceWidth")
                    thicknessModificationCoefficient = getAttrValuedbl(nodeList(gearIndex), "thicknessModificationCoefficient")
                    profileShift = getAttrValuedbl(nodeList(gearIndex), "profileShift")

                    With nodeList(gearIndex).ChildNodes
                        For k = 0 To .Count - 1
                            ' MouldingBody carries LA, LW, tB and tBB as attributes, and its
                            ' GearBody and AdendumReduction children carry the body and addendum
                            ' values.
                            If .Item(k).Name = "MouldingBody" Then
                                LA = getAttrValuedbl(.Item(k), "LA")
                                LW = getAttrValuedbl(.Item(k), "LW")

                                tB = getAttrValuedbl(.Item(k), "tB")
                                tBB = getAttrValuedbl(.Item(k), "tBB")
                                With .Item(k).ChildNodes
                                    For m = 0 To .Count - 1
                                        If .Item(m).Name = "GearBody" Then
                                            dB = getAttrValuedbl(.Item(m), "dB")
                                            dR = getAttrValuedbl(.Item(m), "dR")
                                            lB = getAttrValuedbl(.Item(m), "lB")  ' Länge B
                                            lR = getAttrValuedbl(.Item(m), "lR")  ' length lR part of EndKubus
                                            tE = getAttrValuedbl(.Item(m), "tE")
                                            tH = getAttrValuedbl(.Item(m), "tH")
                                            bohrungsdurchmesser = getAttrValuedbl(.Item(m), "B")         'Maß B, abmessung der Welle
                                            ' A negative B value is stored as a bore diameter of
                                            ' 0.
                                            If bohrungsdurchmesser < 0 Then
                                                bohrungsdurchmesser = 0
                                            End If
                                        End If

                                        If .Item(m).Name = "AdendumReduction" Then
                                            adendumReductionElement = .Item(m)
                                            ' The presence of bk alone decides kopfkürzung, and
                                            ' d_aik and delta_aik are read only in that case.
                                            If adendumReductionElement.HasAttribute("bk") Then
                                                kopfkürzung = True
                                                bk = getAttrValuedbl(.Item(m), "bk") ' Kopfkürzungsbetrag als Absolutwert
                                                d_aik = getAttrValuedbl(.Item(m), "d_aik") ' zahnabstand
                                                delta_aik = getAttrValuedbl(.Item(m), "delta_aik")  ' zahnhöhenDifferenz
                                            Else
                                                kopfkürzung = False
                                            End If
                                        End If
                                    Next
                                End With

                            End If

                            ' This is the selected gear's Result element, which the first pass
                            ' read only for PitchDiameter.
                            If .Item(k).Name = "Result" Then
                                pitchAngle = getAttrValuedbl(.Item(k), "pitchAngle") ' teilWinkel
                                outerTransverseModule = getAttrValuedbl(.Item(k), "outerTransverseModule")
                                With .Item(k).ChildNodes
                                    For i = 0 To .Count - 1
                                        If .Item(i).Name = "TipCone" Then
                                            innerTipCone = getAttrValuedbl(.Item(i), "inner") ' kegelwinkel_innen
                                            outerTipCone = getAttrValuedbl(.Item(i), "outer") ' kegelwinkel
                                        End If
                                    Next i
                                End With
                            End If

                            If .Item(k).Name = "Accuracy" Then
                                ' CInt rounds half to even, so a grade of 6.5 would become 6 and
                                ' 7.5 would become 8.
                                accuracy_grade = CInt(getAttrValuedbl(.Item(k), "grade"))
                            End If
                            If .Item(k).Name = "MachineData" Then
                                With .Item(k).ChildNodes
                                    For i = 0 To .Count - 1
                                        If .Item(i).Name = "MillingHead" Then
                                            cutterRadius = getAttrValuedbl(.Item(i), "cutterRadius")
                                        End If
                                    Next i
                                End With
                            End If
                        Next k
                    End With

                End If
            Next gearIndex


            ' Ritzel + Rad: Gamma_1 + Gamma_2 = shaftAngle
            nodeList = objCalcXML.GetElementsByTagName("BevelGearPair")
            ' The XmlNodeList indexer returns Nothing for an index outside the list, so this tests
            ' whether any BevelGearPair element exists.
            If Not nodeList(0) Is Nothing Then
                shaftAngle = getAttrValuedbl(nodeList(0), "shaftAngle")
                hypoidOffset = getAttrValuedbl(nodeList(0), "hypoidOffset")
            End If
            nodeList = objCalcXML.GetElementsByTagName("Backlash_j_et")
            If Not nodeList(0) Is Nothing Then
                backlash_j_et_min = getAttrValuedbl(nodeList(0), "min")
                backlash_j_et_max = getAttrValuedbl(nodeList(0), "max")
            End If
            nodeList = objCalcXML.GetElementsByTagName("userInfo")
            ' Unlike the queries above, this has no check: a document without userInfo or
            ' modulName raises an exception and SetData returns False.
            modulName = nodeList(0).Attributes.GetNamedItem("modulName").Value

            nodeList = objCalcXML.GetElementsByTagName("ToothShape")

            ' A document without any ToothShape element returns False before any point array is
            ' changed.
            If Not nodeList(0) Is Nothing Then
                For toothShapeIndex As Integer = 0 To nodeList.Count - 1
                    ' Under Option Strict Off, the parent's nr string is compared with gearnr as a
                    ' number. When several ToothShape elements match and have children, the last
                    ' one is used.
                    If nodeList(toothShapeIndex).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr And nodeList(toothShapeIndex).HasChildNodes Then

                        objNode = nodeList(toothShapeIndex)
                    End If
                Next toothShapeIndex
            Else
                Return False
            End If


            ' objNode is still Nothing when no ToothShape matched the gear number or every match
            ' was empty, and SetData then returns False.
            If Not objNode Is Nothing Then
                With objNode.ChildNodes
                    If Not .Item(0) Is Nothing Then
                        ' Children 0 to ANZAHLPROFILE - 1 are used as profiles in order. With
                        ' fewer children, .Item(m) is Nothing, the exception that follows is
                        ' caught, and SetData returns False.
                        For m = 0 To ANZAHLPROFILE - 1
                            objXMLReferenceData = New XmlDocument
                            ' With no resolver, external DTDs and entities named in the nested
                            ' document are not fetched while it loads.
                            objXMLReferenceData.XmlResolver = Nothing
                            ' The child's text is passed to Load as a file path or URI, so each
                            ' profile's points come from a separate document and not from this
                            ' element.
                            objXMLReferenceData.Load(.Item(m).InnerText)
                            nodeList = objXMLReferenceData.GetElementsByTagName("CADDATA")
                            If Not nodeList(0) Is Nothing Then
                                For caddataIndex = 0 To nodeList.Count - 1
                                    With nodeList(caddataIndex).ChildNodes
                                        ' The flank side is the side attribute of the CADDATA
                                        ' element's parent. Other values are ignored, and a later
                                        ' CADDATA with the same side overwrites the lists of an
                                        ' earlier one.
                                        If nodeList(caddataIndex).ParentNode.Attributes.GetNamedItem("side").Value = "left" Then
                                            For n = 0 To .Count - 1
                                                Select Case .Item(n).Name
                                                    Case "Kopfabrundung"
                                                        nodeList_KopfabrundungLeft(m) = .Item(n).ChildNodes
                                                    Case "Protuberanzgerade"
                                                        nodeList_ProtuberanzgeradeLeft(m) = .Item(n).ChildNodes
                                                    Case "Hauptschneide"
                                                        nodeList_HauptschneideLeft(m) = .Item(n).ChildNodes
                                                End Select
                                            Next n
                                        ElseIf nodeList(caddataIndex).ParentNode.Attributes.GetNamedItem("side").Value = "right" Then
                                            For n = 0 To .Count - 1
                                                Select Case .Item(n).Name
                                                    Case "Kopfabrundung"
                                                        nodeList_KopfabrundungRight(m) = .Item(n).ChildNodes
                                                    Case "Protuberanzgerade"
                                                        nodeList_ProtuberanzgeradeRight(m) = .Item(n).ChildNodes
                                                    Case "Hauptschneide"
                                                        nodeList_HauptschneideRight(m) = .Item(n).ChildNodes
                                                End Select
                                            Next n
                                        End If
                                    End With
                                Next caddataIndex
                            End If
                            ' Only the first Patch and the first TipPatch element of each nested
                            ' document are used.
                            nodeList = objXMLReferenceData.GetElementsByTagName("Patch")
                            If Not nodeList(0) Is Nothing Then
                                nodeList_Patch(m) = nodeList(0).ChildNodes
                            End If
                            nodeList = objXMLReferenceData.GetElementsByTagName("TipPatch")
                            If Not nodeList(0) Is Nothing Then
                                nodeList_TipPatch(m) = nodeList(0).ChildNodes
                            End If
                        Next m
                    End If
                End With
            Else
                Return False
            End If

            ' Every profile needs all eight lists here, because a Nothing slot makes
            ' createPoint3DArray fail on Count, and SetData then returns False.
            For i = 0 To ANZAHLPROFILE - 1
                kopfabrundungLeftPunkteArray(i) = createPoint3DArray(nodeList_KopfabrundungLeft(i))
                protuberanzgeradeLeftPunkteArray(i) = createPoint3DArray(nodeList_ProtuberanzgeradeLeft(i))
                hauptschneideLeftPunkteArray(i) = createPoint3DArray(nodeList_HauptschneideLeft(i))
                kopfabrundungRightPunkteArray(i) = createPoint3DArray(nodeList_KopfabrundungRight(i))
                protuberanzgeradeRightPunkteArray(i) = createPoint3DArray(nodeList_ProtuberanzgeradeRight(i))
                hauptschneideRightPunkteArray(i) = createPoint3DArray(nodeList_HauptschneideRight(i))
                patchPunkteArray(i) = createPoint3DArray(nodeList_Patch(i))
                tipPatchPunkteArray(i) = createPoint3DArray(nodeList_TipPatch(i))
            Next

            ' The document is stored only here, so XML_Data changes only when a read succeeds.
            XML_Data = objCalcXML
            SetData = True
        Catch ex As Exception
            SetData = False
        End Try

    End Function


    ''' <summary>
    ''' Builds a Point3D array from the point children of a node list. A point is kept only when it
    ''' lies at least accuracy away from the last kept point. The input's last point always ends up
    ''' in the final slot. Whenever a point exists, the result has at least two entries, and when
    ''' there is no point child the result is Nothing.
    ''' </summary>
    Private Function createPoint3DArray(ByRef punkteNodeList As XmlNodeList) As Point3D()
        Dim nodeListItem As XmlNode
        Dim punkt As Point3D
        Dim punktArray() As Point3D = Nothing
        Dim vorherigerPunkt As Point3D = Nothing
        Dim letzterPunkt As Point3D = Nothing
        ' Counts kept points and is always the next free index in punktArray.
        Dim punkteZaehler As Short = 0
        Dim gleichbleibenderPunkt As Boolean

        ' Children with a name other than point are skipped and do not change the duplicate flag.
        For i As Integer = 0 To punkteNodeList.Count - 1
            nodeListItem = punkteNodeList.Item(i)
            If nodeListItem.Name = "point" Then
                punkt = New Point3D(getAttrValuedbl(nodeListItem, "x"), getAttrValuedbl(nodeListItem, "y"), getAttrValuedbl(nodeListItem, "z"))
                ' The distance is measured to the last kept point, not to the previous input
                ' point, so a chain of small steps is thinned until the total drift reaches
                ' accuracy. The first point is always kept because the flag starts as False.
                If Not vorherigerPunkt Is Nothing Then
                    If punkt.distance(vorherigerPunkt) < accuracy Then
                        gleichbleibenderPunkt = True
                    Else
                        gleichbleibenderPunkt = False
                    End If
                End If

                ' When the final node is a point close to the last kept one, it replaces that
                ' entry instead of being dropped. For example, kept (0,0,0) and (1,0,0) followed
                ' by a last point (1,0,1E-9) within accuracy gives (0,0,0) and (1,0,1E-9).
                If i = punkteNodeList.Count - 1 Then
                    If Not gleichbleibenderPunkt Then
                        vorherigerPunkt = punkt
                        ReDim Preserve punktArray(punkteZaehler)
                        punktArray(punkteZaehler) = punkt
                        punkteZaehler = punkteZaehler + 1
                    Else
                        ' punkteZaehler is at least 1 here, because the flag can only be True
                        ' after one point has been kept.
                        punktArray(punkteZaehler - 1) = punkt
                    End If
                Else
                    If Not gleichbleibenderPunkt Then
                        vorherigerPunkt = punkt
                        ReDim Preserve punktArray(punkteZaehler)
                        punktArray(punkteZaehler) = punkt
                        punkteZaehler = punkteZaehler + 1
                    End If

                End If
                ' Remembers the last point read, even when it was dropped, for the checks after
                ' the loop.
                letzterPunkt = punkt
            End If
        Next i
        If Not punktArray Is Nothing Then
            ' A single kept point is padded to two entries with the last point read. For example,
            ' a list with one point p becomes the array p, p, which keeps at least two points in
            ' every array that is not Nothing.
            If punktArray.Length < 2 Then
                ReDim Preserve punktArray(1)
                punktArray(punkteZaehler) = letzterPunkt
            ElseIf punktArray(punkteZaehler - 1) IsNot letzterPunkt Then
                punktArray(punkteZaehler - 1) = letzterPunkt
            End If
        End If
        ' Nothing is returned when the list contains no point children.
        createPoint3DArray = punktArray
    End Function


End Class
