' Loads one gear's or spline shaft's data from a calculation XML document into public fields, and
' turns its CAD point lists into ordered tooth-profile point sequences. SetData selects the
' elements whose parent carries an nr equal to the requested gear number. It reads geometry, tool,
' inspection dimensions, tolerances, material, case depth, modifications and pair data, then
' chains the CAD segments into local arrays plus copies mirrored about the y axis. When a
' Hauptschneide segment exists, those arrays go to createFeetSpline, createFlankSpline and
' createKK, which thin out close points and push survivors through append-only property setters
' with per-instance counters. createFeetSpline must run before createFlankSpline, which reads the
' foot ends back through FUarray.
Imports System.Xml

Friend Class ClGear
    ''' <summary>
    ''' Values stored in toleranznormID; SetData falls back to DIN5480_ID when a spline shaft's
    ''' Pruefmasse element has no toleranznormID attribute, and the other two are only named here.
    ''' </summary>
    Public Const DIN5480_ID As Integer = 0, ISO4156_ID As Integer = 1, ANSI_B92_2M_ID As Integer = 2

    ''' <summary>
    ''' Read through CBool from the schraegungsrichtung attribute for gears; spline shafts get False
    ''' because they carry no helix.
    ''' </summary>
    Public schraegungsrichtung As Boolean
    Public nr As Short
    Public z As Short 'indiviueller Attribut
    Public b As Double 'indiviueller Attribut
    Public x As Double 'Verschiebungsfaktore die relevant für Nenndurchmesser und Zahnbreite berechnungen sind (aus dem Berechnungsmodul)
    Public m As Double ' Modul 'indiviueller Attribut der Verzahnung
    Public alpha_n As Double 'Normeingriffwinkel 'indiviueller Attribut der Verzahnung
    Public beta As Double 'Schrägungswinkel 'indiviueller Attribut der Verzahnung
    Public Innendurchmesser As Double 'Innendurchmesser 'indiviueller Attribut der Verzahnung
    Public fase As Double 'Fase von den Endflächen der Zahnräder 'indiviueller Attribut der Verzahnung
    Public Kopfkantenbruch As Double 'Kantenbruch am Zahnkopf
    ''' <summary>
    ''' True exactly when the Kopfkantenbruch attribute read by SetData is nonzero; it alone decides
    ''' whether createKK runs, whatever CAD segments exist.
    ''' </summary>
    Public KK As Boolean
    Public d As Double 'Flankenkreisdurchmesser
    Public d_f As Double 'Fußkreisdurchmesser
    Public d_a As Double  'Kopfkreisdurchmesser
    Public p_x As Double 'Tangentiale Zahnteilung in Zerspanung
    Public p_name As String 'Werkzeug-Name
    Public h_ap As Double 'Werkzeugkopfhöhe
    Public h_fp As Double 'Werkzeugfußhöhe
    Public rho_ao As Double 'Werkzeugkopfradien
    Public alpha_nk As Double 'Winkel der Honmarkierung bei Zahnhöhenmitte
    Public h_ko As Double 'Kopf-Freihöhe-Profilverschiebung
    Public alpha_p As Double 'Eingriffwinkel an der Bearbeitungszugabe
    Public p_rpo As Double 'Profilverschiebung des Werkzeuges
    Public s_pr As Double 'Werkzeugzahnbreite am Wälzkreis
    Public bearbeitungszugabe_q As Double 'Aufmaß
    Public zd_name As String 'Namen der Toleranz und Passungreihe
    Public A_sne As Double 'Abweichung der Bezugsprofilmitte
    Public A_sni As Double 'Abweichung der Bezugsprofilmitte
    ''' <summary>
    ''' Nominal, minimum and maximum taken from the nom, min and max attributes of the s_nq child of
    ''' this gear's Pruefmasse element.
    ''' </summary>
    Public sn_q_nom, sn_q_min, sn_q_max As Double
    ''' <summary>
    ''' Read the same way from the s_vq child of Pruefmasse.
    ''' </summary>
    Public s_vq_nom, s_vq_min, s_vq_max As Double
    ''' <summary>
    ''' Read from the d_aMin and d_aMax attributes of this gear's Geometrie element.
    ''' </summary>
    Public d_amin, d_amax As Double
    ''' <summary>
    ''' Read from the Zahnkopfhoehe child of Pruefmasse together with zahnhoehe_h.
    ''' </summary>
    Public h_aq, h_vq As Double
    Public quality As String 'quality of Calculation
    ''' <summary>
    ''' Tooth count of the mating gear. For GearPair and Zahnwelle it is the z of any Geometrie
    ''' element not belonging to this gear; for three-gear sets SetData picks it by gear number.
    ''' </summary>
    Public z_GegenRad As Short
    ''' <summary>
    ''' Tooth count of the second mating gear in three-gear sets; SetData sets it to 0 for GearPair
    ''' and Zahnwelle.
    ''' </summary>
    Public z_GegenRad2 As Integer
    Public kopfhoehenaenderung As Double
    Public d_Fa As Double
    Public d_Na As Double
    Public d_Ff As Double
    Public d_Ffmin As Double
    Public d_Ffmax As Double
    Public d_Nf As Double
    ''' <summary>
    ''' Overwritten only when the Zahnkopfhoehe element carries a zahnhoehe_h attribute, otherwise
    ''' it keeps whatever value it had.
    ''' </summary>
    Public zahnhoehe_h As Double
    Public diagrammlaenge As Double

    Public d_b As Double 'Grundkreisdurchmesser
    ''' <summary>
    ''' Tangent length from the base circle d_b to the circle d_Nf, computed by SetData after the
    ''' geometry is read; 0 when |d_Nf| is not larger than |d_b|.
    ''' </summary>
    Public LNf As Double 'Länge des Bildes
    ''' <summary>
    ''' Same construction as LNf but with d_Ffmax in place of d_Nf.
    ''' </summary>
    Public LFf As Double 'Länge des Bildes

    Public k As Double 'Nummer von Messkörpern
    Public dm As Double 'Mittelpunktsdurchmesser
    Public dm1 As Double 'Mittelpunktsdurchmesser von Messkörpern (Tellerfedern->SpacerOPT), der immer mit dem Zahnkopf in Berührung ist
    Public WK_min As Double 'Kleinste Zahnweite
    Public WK As Double 'Zahnweite
    Public WK_max As Double 'Größte Zahnweite
    Public WK_min_mB As Double 'mit Bearbeitungszugabe Kleinste Zahnweite
    Public WK_mB As Double 'mit Bearbeitungszugabe Zahnweite
    Public WK_max_mB As Double 'mit Bearbeitungszugabe Größte Zahnweite

    Public MdR As Double 'Mittenrundlauf im Messbericht = Rundlauf des Erzeugungswerkzeugprofils
    Public MdR_min As Double 'Mittenrundlauf minimal
    Public MdR_max As Double 'Mittenrundlauf maximal
    Public MdR_mB As Double 'Mittenrundlauf mit Bearbeitungszugabe im Messbericht = Rundlauf des Erzeugungswerkzeugprofils mit Bearbeitungszugabe 
    Public MdR_min_mB As Double 'Mittenrundlauf minimal mit Bearbeitungszugabe
    Public MdR_max_mB As Double 'Mittenrundlauf maximal mit Bearbeitungszugabe
    Public Mdk As Double 'Messdurchmesser über Kugeln
    Public Mdk_min As Double 'Messdurchmesser über Kugeln minimal
    Public Mdk_max As Double 'Messdurchmesser über Kugeln maximal
    Public Mdk_mB As Double 'Messdurchmesser über Kugeln mit Bearbeitungszugabe
    Public Mdk_min_mB As Double 'Messdurchmesser über Kugeln minimal mit Bearbeitungszugabe
    Public Mdk_max_mB As Double 'Messdurchmesser über Kugeln maximal mit Bearbeitungszugabe

    Public material_name As String 'Achsenendmaterial
    Public Hardness As Double 'Härte des Materials
    Public Hardness_Unit As String 'Härtemaßeinheit
    Public DINTreatmentType As String 'Wärmebehandlung

    Public EHT_H As Double 'Wirksame Einhartetiefe

    ''' <summary>
    ''' Centre distance of the pair that holds this gear's Pruefmasse deviations; 0 for spline
    ''' shafts.
    ''' </summary>
    Public a As Double 'GearPair
    ''' <summary>
    ''' Centre distance of the other pair in three-gear sets, taken from the pair element that
    ''' SetData does not use for a.
    ''' </summary>
    Public a2 As Double 'GearPair

    Public A_ae As Double 'Aussendurchmesserabmaß
    Public A_ai As Double 'Innendurchmesserabmaß
    ''' <summary>
    ''' Value of the type attribute of the Calculation element. SetData branches on "Zahnwelle",
    ''' "GearPair" and everything else, which it reads as a set of gears 0, 1 and 2 joined by "Sun -
    ''' Planet" and "Planet - Annulus" pairs.
    ''' </summary>
    Public type As String
    ''' <summary>
    ''' Taken from the m attribute for spline shafts and from m_t for all other types.
    ''' </summary>
    Public m_t As Double
    Public d_w As Double 'Profil Radius für den Berechnung der Fertigungsabweichungen (im Französischen Bereich "Diametre circonscrit")
    Public c As Double
    Public j_ti As Double 'Flankenlinienausrichtung im Quer-Schnitt
    Public j_te As Double 'Tragbildlage auf der Zahnbreite
    Public rho_F As Double
    Public F_beta As Double 'Summenflankenlinienabweichung
    Public rauhtiefeFlanke As Double
    Public rauhtiefeFuss As Double
    Public A_da_userDefined As Double
    Public kopfkreisRadius As Double
    Public werkzeugKommentar As String

    Public F_i_ss As Double 'Profilformabweichung der Gesamtzahnherstellung

    Public j_ni As Double 'Flankenlinienausrichtung im Quer-Schnitt (Spaceropt)
    Public j_ne As Double 'Tragbildlage auf der Zahnbreite  (Spaceropt)
    Public tool_index As Integer '0->Wälzwerkzeug (Wälzfräsen oder Wälzschälen), 1->Shaping Cutting, 2->Shaping with conventional tool (Handrad), 3->Sculpture
    ''' <summary>
    ''' Set only on the tool_index 2 path: True when extra tip-rounding points exist and the first
    ''' main-edge point lies at least 0.001 from EndeKonstruierteEvolvente. It decides whether the
    ''' flank chain keeps its first point and whether createFlankSpline appends the junction points.
    ''' </summary>
    Public hasZPKA As Boolean
    ''' <summary>
    ''' Keeps "---" unless a material element of this gear carries an sMaterialType attribute.
    ''' </summary>
    Public material_type As String = "---" 'Werkstoffgruppe
    Public d_Bezug As Double 'The central diameter of the Spline Shaft (Used to determine g_wrk (given value))
    ''' <summary>
    ''' Taken from normbezeichnung; for gear 1 of a spline shaft it is replaced by normbezeichnung2
    ''' when that attribute is present and not empty.
    ''' </summary>
    Public pName As String

    Public f_p_einzel As Double
    Public F_p_gesamt As Double
    Public F_r As Double
    Public F_alpha As Double
    Public hasWidthModifications As Boolean
    Public radialesEinkugelMass_nom As Double
    Public radialesEinkugelMass_min As Double
    Public radialesEinkugelMass_max As Double
    Public radialesEinkugelMass_nom_mB As Double
    Public radialesEinkugelMass_min_mB As Double
    Public radialesEinkugelMass_max_mB As Double
    Public tangentialesZweiRollenmassIMO_nom As Double
    Public tangentialesZweiRollenmassIMO_min As Double
    Public tangentialesZweiRollenmassIMO_max As Double
    Public tangentialesZweiRollenmassIMO_nom_mB As Double
    Public tangentialesZweiRollenmassIMO_min_mB As Double
    Public tangentialesZweiRollenmassIMO_max_mB As Double
    Public zustellmassIMO_min As Double
    Public zustellmassIMO_max As Double
    Public zustellmassIMO_min_mB As Double
    Public zustellmassIMO_max_mB As Double
    ''' <summary>
    ''' kopfhoehenaenderung divided by m, computed after all sections are read; with m = 0 the
    ''' Double division gives infinity or NaN instead of throwing.
    ''' </summary>
    Public kopfhoehenAenderungsfaktor As Double
    Public d_v As Double
    ''' <summary>
    ''' rho_ao scaled by m, so a tool radius given relative to the module becomes an absolute
    ''' radius.
    ''' </summary>
    Public kopfradius As Double
    ''' <summary>
    ''' True only when a tragfaehigkeit element of this gear has a CaseDepth child containing a
    ''' Flank element; always False for spline shafts.
    ''' </summary>
    Public hasEHT As Boolean

    Public toleranznormID As Integer 'DIN 5480 or ISO 4156 for Involute splines, ANSI, SEA...

    Public pName2 As String
    ''' <summary>
    ''' Localized text picked from messungsartID: 0 gives the txtActual text, any other value
    ''' txtEffective. It stays unchanged when the attribute is absent.
    ''' </summary>
    Public messungsart As String

    'Representing Gear Points in x,y coordinates in Quality sheet of the Shafts
    Private intFL1array() As ClGearPoint
    ''' <summary>
    ''' Backing arrays of the FL1array, FL2array, FUarray, KK1array and KK2array properties; they
    ''' grow only through those setters and start as Nothing.
    ''' </summary>
    Private intFL2array() As ClGearPoint
    Private intFUarray() As ClGearPoint
    Private intKK1array() As ClGearPoint
    Private intKK2array() As ClGearPoint

    ''' <summary>
    ''' Point counts written by the FL1array, FL2array and FUarray setters after each append; the KK
    ''' setters keep no such count.
    ''' </summary>
    Public FL1length As Short
    Public FL2length As Short
    Public FUlength As Short
    Public KPoint As ClGearPoint = New ClGearPoint

    ''' <summary>
    ''' Set to the whole document passed to SetData, and only when a Hauptschneide element is found
    ''' for this gear.
    ''' </summary>
    Public XML_Data As XmlDocument

    ''' <summary>
    ''' Filled by createFeetSpline with the kept foot points followed by their mirror; SetData's
    ''' local array of the same name shadows this field inside SetData.
    ''' </summary>
    Private feetpoints() As ClGearPoint
    ''' <summary>
    ''' Set on the tool_index 2 path from the first and the last Kopfabrundung point; the end point
    ''' is the junction createFlankSpline appends when hasZPKA is False.
    ''' </summary>
    Public StartKonstruierteEvolvente As ClGearPoint
    Public EndeKonstruierteEvolvente As ClGearPoint

    ''' <summary>
    ''' Setting the data in class ClGear provided from the XMl-File 
    ''' </summary>
    ''' <param name="objCalcXML">XmlDocument with data</param>
    ''' <param name="gearnr">the number of the gear</param>
    '''<remarks>The number of the gear is 0 for shaft or the first gear of a gearpair</remarks>
    Public Function SetData(ByRef objCalcXML As XmlDocument, ByRef gearnr As Short) As Boolean
        Dim objNode As XmlNodeList, listOfNode As XmlNodeList, listOfNode2 As XmlNodeList
        ' Each array ending in 2 holds the same points as its partner with x negated, i.e.
        ' mirrored about the y axis, at the same indices.
        Dim feetpoints() As ClGearPoint = Nothing, feetpoints2() As ClGearPoint = Nothing, FLpoints() As ClGearPoint = Nothing, FLpoints2() As ClGearPoint = Nothing
        Dim KKpoints() As ClGearPoint = Nothing, KKpoints2() As ClGearPoint = Nothing
        Dim Tmppoint, NewKPoint, zpkaPoint As ClGearPoint
        Dim newNode As Object, itemNode As XmlNode
        Dim Points(1) As Double, point1(1) As Double, hasEvolventenSolls As Boolean = False
        Dim Kopfgerade, Kopfabrundung, Kopffase, Protuberanzgerade, ZusatzPunkteKopfgerade As Object
        Dim KopfkantenerzeugerNode As Object = Nothing, HilfslinieNode As Object = Nothing
        Dim Haupt_Evolvente, RootRelief, TipRelief, KopfkantenbruchNode, ZusatzPunkteKopfabrundung, ZusatzPunkteKopffase As XmlNodeList
        Dim k As Short
        Dim messungsartID As Double

        'Getting information about the type of the gearset
        objNode = objCalcXML.GetElementsByTagName("Calculation")
        ' XmlNodeList.Item returns Nothing for an index past the end, so testing Item(0) is how
        ' each section here checks that the tag occurs at all.
        If Not objNode.Item(0) Is Nothing Then
            type = objNode.Item(0).Attributes.GetNamedItem("type").Value
        End If

        'Getting values from the XML-File
        objNode = objCalcXML.GetElementsByTagName("Geometrie")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' The nr attribute is a string; VB converts it to a number for the comparison with
                ' the Short gearnr, so "1" matches 1.
                If (objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr) Then 'gearnr=0 -first gear acc to meaning of the  gearpair, gearnr=1 -second gear of gearpair
                    z = CShort(XML.getAttrValuedbl(objNode(k), "z"))
                    b = XML.getAttrValuedbl(objNode(k), "b")
                    ' Spline shafts have no helix or end chamfer, so those values are zeroed and
                    ' m_t is taken from the plain module attribute m.
                    If Me.type = "Zahnwelle" Then
                        beta = 0
                        p_x = 0
                        schraegungsrichtung = False
                        fase = 0
                        m_t = XML.getAttrValuedbl(objNode(k), "m")
                    Else
                        beta = XML.getAttrValuedbl(objNode(k), "beta")
                        p_x = XML.getAttrValuedbl(objNode(k), "p_x")
                        schraegungsrichtung = CBool(XML.getAttrValue(objNode(k), "schraegungsrichtung"))
                        fase = XML.getAttrValuedbl(objNode(k), "Fase")
                        m_t = XML.getAttrValuedbl(objNode(k), "m_t")
                    End If
                    d = XML.getAttrValuedbl(objNode(k), "d")
                    d_v = XML.getAttrValuedbl(objNode(k), "d_v")
                    d_f = XML.getAttrValuedbl(objNode(k), "d_f")
                    d_a = XML.getAttrValuedbl(objNode(k), "d_a")
                    d_amin = XML.getAttrValuedbl(objNode(k), "d_aMin")
                    d_amax = XML.getAttrValuedbl(objNode(k), "d_aMax")
                    x = XML.getAttrValuedbl(objNode(k), "x")

                    Kopfkantenbruch = XML.getAttrValuedbl(objNode(k), "Kopfkantenbruch")
                    ' KK is reset first so that a zero Kopfkantenbruch clears a True left by an
                    ' earlier call on the same object.
                    KK = False
                    If Kopfkantenbruch <> 0 Then
                        KK = True
                    End If
                    Innendurchmesser = XML.getAttrValuedbl(objNode(k), "Innendurchmesser")
                    m = XML.getAttrValuedbl(objNode(k), "m")
                    alpha_n = XML.getAttrValuedbl(objNode(k), "alpha_n")
                    kopfhoehenaenderung = XML.getAttrValuedbl(objNode(k), "kopfhoehenaenderung")
                    d_Fa = XML.getAttrValuedbl(objNode(k), "d_Fa")
                    d_Na = XML.getAttrValuedbl(objNode(k), "d_Na")
                    d_Ff = XML.getAttrValuedbl(objNode(k), "d_Ff")
                    d_Ffmin = XML.getAttrValuedbl(objNode(k), "d_Ffmin")
                    d_Ffmax = XML.getAttrValuedbl(objNode(k), "d_Ffmax")
                    d_Nf = XML.getAttrValuedbl(objNode(k), "d_Nf")
                    d_b = XML.getAttrValuedbl(objNode(k), "d_b")
                    d_w = XML.getAttrValuedbl(objNode(k), "d_w")
                    c = XML.getAttrValuedbl(objNode(k), "c")
                    A_da_userDefined = XML.getAttrValuedbl(objNode(k), "A_da_userDefined")

                ElseIf (type = "GearPair" Or type = "Zahnwelle") Then
                    z_GegenRad = CShort(XML.getAttrValuedbl(objNode(k), "z"))
                    z_GegenRad2 = 0
                ElseIf gearnr = 0 Then
                    For i As Integer = 0 To objNode.Count - 1
                        If objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            z_GegenRad = CShort(XML.getAttrValuedbl(objNode(i), "z"))
                        ElseIf objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 2 Then
                            z_GegenRad2 = CInt(XML.getAttrValuedbl(objNode(i), "z"))
                        End If
                    Next

                ElseIf gearnr = 1 Then
                    For i As Integer = 0 To objNode.Count - 1
                        If objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Then
                            z_GegenRad = CShort(XML.getAttrValuedbl(objNode(i), "z"))
                        ElseIf objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 2 Then
                            z_GegenRad2 = CInt(XML.getAttrValuedbl(objNode(i), "z"))
                        End If
                    Next
                Else
                    ' Any other gear number takes gear 1 as z_GegenRad and gear 0 as z_GegenRad2.
                    For i As Integer = 0 To objNode.Count - 1
                        If objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Then
                            z_GegenRad2 = CInt(XML.getAttrValuedbl(objNode(i), "z"))
                        ElseIf objNode(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            z_GegenRad = CShort(XML.getAttrValuedbl(objNode(i), "z"))
                        End If
                    Next
                End If
            Next
        End If

        ' LNf = sqrt(r_Nf² − r_b²). Example: d_Nf = 50 and d_b = 40 give sqrt(625 − 400) = 15. The
        ' guard keeps the root's argument positive, which would otherwise give NaN when d_Nf lies
        ' inside the base circle.
        If (System.Math.Abs(d_Nf) > System.Math.Abs(d_b)) Then
            LNf = System.Math.Sqrt((d_Nf / 2) ^ 2 - (d_b / 2) ^ 2)
        Else
            LNf = 0
        End If


        ' Example: d_Ffmax = 48 and d_b = 40 give sqrt(576 − 400) = sqrt(176) ≈ 13.27; an equal or
        ' smaller d_Ffmax gives 0.
        If (System.Math.Abs(d_Ffmax) > System.Math.Abs(d_b)) Then
            LFf = System.Math.Sqrt((d_Ffmax / 2) ^ 2 - (d_b / 2) ^ 2)
        Else
            LFf = 0
        End If

        'Getting information and values of the tool 
        objNode = objCalcXML.GetElementsByTagName("Werkzeug")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' Tool values are overwritten for each matching Werkzeug element, so if several
                ' match, the last one in document order wins.
                If (objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr) Then
                    tool_index = CInt(XML.getAttrValuedbl(objNode(k), "tool_index"))
                    p_name = XML.getAttrValue(objNode(k), "name")
                    h_ap = XML.getAttrValuedbl(objNode(k), "h_aP")
                    h_fp = XML.getAttrValuedbl(objNode(k), "h_fP")
                    rho_ao = XML.getAttrValuedbl(objNode(k), "rho_ao")
                    alpha_nk = XML.getAttrValuedbl(objNode(k), "alpha_nk") 'Winkel der Honmarkierung bei Zahnhöhenmitte
                    h_ko = XML.getAttrValuedbl(objNode(k), "h_ko") 'Kopf-Freihöhe-Profilverschiebung
                    alpha_p = XML.getAttrValuedbl(objNode(k), "alpha_p")
                    p_rpo = XML.getAttrValuedbl(objNode(k), "p_rpo")
                    bearbeitungszugabe_q = XML.getAttrValuedbl(objNode(k), "bearbeitungszugabe_q")
                    werkzeugKommentar = XML.getAttrValue(objNode(k), "Kommentar")
                End If
            Next
        End If

        'Getting information and values from the Calibration Report
        objNode = objCalcXML.GetElementsByTagName("Pruefmasse")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' Only Pruefmasse elements directly under a Gear element are read here; the ones
                ' under GearPair elements are read in the pair section below.
                If objNode(k).ParentNode.Name = "Gear" Then
                    If objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then

                        If Me.type = "Zahnwelle" Then 'Spline shaft
                            ' A missing toleranznormID attribute falls back to DIN5480_ID instead
                            ' of the 0 that a missing numeric attribute might otherwise yield.
                            itemNode = objNode(k).Attributes.GetNamedItem("toleranznormID")
                            If Not itemNode Is Nothing Then
                                toleranznormID = CInt(XML.getAttrValuedbl(objNode(k), "toleranznormID"))
                            Else
                                toleranznormID = ClGear.DIN5480_ID
                            End If
                            zd_name = XML.getAttrValue(objNode(k), "abmassreihe")
                            itemNode = objNode(k).Attributes.GetNamedItem("messungsartID")
                            If Not itemNode Is Nothing Then
                                messungsartID = XML.getAttrValuedbl(objNode(k), "messungsartID")
                                If messungsartID = 0 Then
                                    messungsart = lang.getText("txtActual")
                                Else
                                    messungsart = lang.getText("txtEffective")
                                End If
                            End If
                        Else 'Gear-Pair
                            ' For gear pairs the name is abmassreihe followed directly by
                            ' toleranzreihe, with no separator between them.
                            zd_name = XML.getAttrValue(objNode(k), "abmassreihe") & XML.getAttrValue(objNode(k), "toleranzreihe")
                        End If

                        A_sne = XML.getAttrValuedbl(objNode(k), "a_sne")
                        A_sni = XML.getAttrValuedbl(objNode(k), "a_sni")
                        diagrammlaenge = XML.getAttrValuedbl(objNode(k), "diagrammlaenge")

                        'Goes into the child nodes of an given node to get needed values. and checks the calling nodename.
                        listOfNode = objNode(k).ChildNodes
                        ' An element without children yields Nothing at index 0, so the child loop
                        ' is skipped rather than failing.
                        If Not listOfNode(0) Is Nothing Then
                            For i As Integer = 0 To listOfNode.Count - 1
                                If listOfNode(i).Name = "s_nq" Then
                                    sn_q_nom = XML.getAttrValuedbl(listOfNode(i), "nom")
                                    sn_q_min = XML.getAttrValuedbl(listOfNode(i), "min")
                                    sn_q_max = XML.getAttrValuedbl(listOfNode(i), "max")
                                End If
                                If listOfNode(i).Name = "s_vq" Then
                                    s_vq_nom = XML.getAttrValuedbl(listOfNode(i), "nom")
                                    s_vq_min = XML.getAttrValuedbl(listOfNode(i), "min")
                                    s_vq_max = XML.getAttrValuedbl(listOfNode(i), "max")
                                End If
                                If listOfNode(i).Name = "W_k" Then
                                    WK = XML.getAttrValuedbl(listOfNode(i), "nom")
                                    WK_min = XML.getAttrValuedbl(listOfNode(i), "min")
                                    WK_max = XML.getAttrValuedbl(listOfNode(i), "max")
                                    WK_mB = XML.getAttrValuedbl(listOfNode(i), "nom_mB")
                                    WK_min_mB = XML.getAttrValuedbl(listOfNode(i), "min_mB")
                                    WK_max_mB = XML.getAttrValuedbl(listOfNode(i), "max_mB")
                                End If
                                If listOfNode(i).Name = "RadialesEinkugelMass" Then
                                    radialesEinkugelMass_nom = XML.getAttrValuedbl(listOfNode(i), "nom")
                                    radialesEinkugelMass_min = XML.getAttrValuedbl(listOfNode(i), "min")
                                    radialesEinkugelMass_max = XML.getAttrValuedbl(listOfNode(i), "max")
                                End If
                                ' The allowance variants of the radial single-ball measure sit one
                                ' level deeper under mitBearbeitungsZugabe, while the two-roller
                                ' and infeed allowance values have their own sibling elements.
                                If listOfNode(i).Name = "mitBearbeitungsZugabe" Then
                                    listOfNode2 = listOfNode(i).ChildNodes
                                    If Not listOfNode2(0) Is Nothing Then
                                        For j As Integer = 0 To listOfNode2.Count - 1
                                            If listOfNode2(j).Name = "RadialesEinkugelMass" Then
                                                radialesEinkugelMass_nom_mB = XML.getAttrValuedbl(listOfNode2(j), "nom")
                                                radialesEinkugelMass_min_mB = XML.getAttrValuedbl(listOfNode2(j), "min")
                                                radialesEinkugelMass_max_mB = XML.getAttrValuedbl(listOfNode2(j), "max")
                                            End If
                                        Next
                                    End If
                                End If
                                ' These IMO elements use nominal, minimal and maximal as attribute
                                ' names, unlike the nom, min and max used by the elements above.
                                If listOfNode(i).Name = "TangentialesZweiRollenmassIMO" Then
                                    tangentialesZweiRollenmassIMO_nom = XML.getAttrValuedbl(listOfNode(i), "nominal")
                                    tangentialesZweiRollenmassIMO_min = XML.getAttrValuedbl(listOfNode(i), "minimal")
                                    tangentialesZweiRollenmassIMO_max = XML.getAttrValuedbl(listOfNode(i), "maximal")
                                End If
                                If listOfNode(i).Name = "TangentialesZweiRollenmassIMOMitBearbeitungszugabe" Then
                                    tangentialesZweiRollenmassIMO_nom_mB = XML.getAttrValuedbl(listOfNode(i), "nominal")
                                    tangentialesZweiRollenmassIMO_min_mB = XML.getAttrValuedbl(listOfNode(i), "minimal")
                                    tangentialesZweiRollenmassIMO_max_mB = XML.getAttrValuedbl(listOfNode(i), "maximal")
                                End If
                                If listOfNode(i).Name = "ZustellmassIMO" Then
                                    zustellmassIMO_min = XML.getAttrValuedbl(listOfNode(i), "minimal")
                                    zustellmassIMO_max = XML.getAttrValuedbl(listOfNode(i), "maximal")
                                End If
                                If listOfNode(i).Name = "ZustellmassIMOMitBearbeitungszugabe" Then
                                    zustellmassIMO_min_mB = XML.getAttrValuedbl(listOfNode(i), "minimal")
                                    zustellmassIMO_max_mB = XML.getAttrValuedbl(listOfNode(i), "maximal")
                                End If
                                If listOfNode(i).Name = "Zahnkopfhoehe" Then
                                    h_aq = XML.getAttrValuedbl(listOfNode(i), "h_aq")
                                    h_vq = XML.getAttrValuedbl(listOfNode(i), "h_vq")
                                    If CType(listOfNode(i), XmlElement).HasAttribute("zahnhoehe_h") Then
                                        zahnhoehe_h = XML.getAttrValuedbl(listOfNode(i), "zahnhoehe_h")
                                    End If
                                End If
                                ' Me.k is required because this method's loop counter k shadows
                                ' the field; dm and dm1 are both filled from the same D_M
                                ' attribute.
                                If listOfNode(i).Name = "Messkoerper" Then
                                    Me.k = XML.getAttrValuedbl(listOfNode(i), "k")
                                    dm = XML.getAttrValuedbl(listOfNode(i), "D_M")
                                    dm1 = XML.getAttrValuedbl(listOfNode(i), "D_M")
                                    Mdk = XML.getAttrValuedbl(listOfNode(i), "M_dK")
                                    Mdk_min = XML.getAttrValuedbl(listOfNode(i), "M_dK_min")
                                    Mdk_max = XML.getAttrValuedbl(listOfNode(i), "M_dK_max")
                                    Mdk_mB = XML.getAttrValuedbl(listOfNode(i), "M_dK_mB")
                                    Mdk_min_mB = XML.getAttrValuedbl(listOfNode(i), "M_dK_min_mB")
                                    Mdk_max_mB = XML.getAttrValuedbl(listOfNode(i), "M_dK_max_mB")
                                    MdR = XML.getAttrValuedbl(listOfNode(i), "M_dR")
                                    MdR_min = XML.getAttrValuedbl(listOfNode(i), "M_dR_min")
                                    MdR_max = XML.getAttrValuedbl(listOfNode(i), "M_dR_max")
                                    MdR_mB = XML.getAttrValuedbl(listOfNode(i), "M_dR_mB")
                                    MdR_min_mB = XML.getAttrValuedbl(listOfNode(i), "M_dR_min_mB")
                                    MdR_max_mB = XML.getAttrValuedbl(listOfNode(i), "M_dR_max_mB")
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        'Getting information from the Specification report
        objNode = objCalcXML.GetElementsByTagName("Toleranzen")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' quality, F_beta and F_r are read for every type; the remaining tolerance fields
                ' depend on whether this is a spline shaft.
                If (objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr) Then
                    quality = XML.getAttrValue(objNode(k), "qualitaet")
                    F_beta = XML.getAttrValuedbl(objNode(k), "F_beta")
                    F_r = XML.getAttrValuedbl(objNode(k), "F_r")
                    If (Me.type = "Zahnwelle") Then 'For spline shafts F_i_ss is not read
                        F_alpha = XML.getAttrValuedbl(objNode(k), "F_alpha")
                        f_p_einzel = XML.getAttrValuedbl(objNode(k), "f_p")
                        F_p_gesamt = XML.getAttrValuedbl(objNode(k), "F_p")
                    Else 'if type is gearpair or gear
                        F_i_ss = XML.getAttrValuedbl(objNode(k), "F_i_ss")
                    End If
                End If
            Next
        End If
        'getting material-name and -type from file
        objNode = objCalcXML.GetElementsByTagName("material")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' Each attribute is read only when present, so absent ones keep their earlier
                ' values, e.g. material_type stays "---" without sMaterialType.
                If objNode(k).ParentNode.Name = "Gear" Then
                    If objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                        itemNode = objNode.Item(k)
                        If itemNode.Attributes.Count > 0 Then
                            For i As Integer = 0 To itemNode.Attributes.Count - 1
                                Dim attributeName As String = itemNode.Attributes.Item(i).Name
                                If attributeName = "name" Then
                                    material_name = XML.getAttrValue(objNode(k), "name")
                                ElseIf attributeName = "Hardness" Then
                                    Hardness = XML.getAttrValuedbl(objNode(k), "Hardness")
                                ElseIf attributeName = "HardnessUnit" Then
                                    Hardness_Unit = XML.getAttrValue(objNode(k), "HardnessUnit")
                                ElseIf attributeName = "sDINTreatmentType" Then
                                    DINTreatmentType = XML.getAttrValue(objNode(k), "sDINTreatmentType")
                                ElseIf attributeName = "sMaterialType" Then
                                    Me.material_type = XML.getAttrValue(objNode(k), "sMaterialType")
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        'Reading Data of Surface hardness, if available

        If (Me.type <> "Zahnwelle") Then 'For spline shaft there are no information about surface Hardness
            ' hasEHT is cleared before the search so it ends True only if a CaseDepth/Flank child
            ' is found for this gear in this call.
            hasEHT = False
            objNode = objCalcXML.GetElementsByTagName("tragfaehigkeit")
            If Not objNode.Item(0) Is Nothing Then
                For k = 0 To objNode.Count - 1
                    If objNode(k).ParentNode.Name = "Gear" Then
                        If objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                            itemNode = objNode(k)
                            If itemNode.Attributes.Count > 0 Then
                                For i As Integer = 0 To itemNode.Attributes.Count - 1
                                    Dim attributeName As String = itemNode.Attributes.Item(i).Name
                                    If attributeName = "rho_F" Then
                                        rho_F = XML.getAttrValuedbl(objNode(k), "rho_F")
                                    ElseIf attributeName = "rauhtiefeFlanke" Then
                                        rauhtiefeFlanke = XML.getAttrValuedbl(objNode(k), "rauhtiefeFlanke")
                                    ElseIf attributeName = "rauhtiefeFuss" Then
                                        rauhtiefeFuss = XML.getAttrValuedbl(objNode(k), "rauhtiefeFuss")
                                    End If
                                Next
                            End If
                            listOfNode = objNode(k).ChildNodes
                            If Not listOfNode(0) Is Nothing Then
                                For i As Integer = 0 To listOfNode.Count - 1
                                    If listOfNode(i).Name = "CaseDepth" Then
                                        listOfNode2 = listOfNode(i).ChildNodes
                                        If Not listOfNode2(0) Is Nothing Then
                                            For j As Integer = 0 To listOfNode2.Count - 1
                                                If listOfNode2(j).Name = "Flank" Then
                                                    EHT_H = XML.getAttrValuedbl(listOfNode2(j), "Eht_H")
                                                    hasEHT = True
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Else
            ' Spline shafts get these values zeroed so that nothing from an earlier call on the
            ' same object survives.
            rho_F = 0
            rauhtiefeFlanke = 0
            rauhtiefeFuss = 0
            EHT_H = 0
            hasEHT = False
        End If

        'Getting informations on Modifications
        objNode = objCalcXML.GetElementsByTagName("Modifications")
        If Not objNode.Item(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                If objNode(k).ParentNode.Name = "Gear" Then
                    If objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                        listOfNode = objNode(k).ChildNodes
                        If Not listOfNode(0) Is Nothing Then
                            For i As Integer = 0 To listOfNode.Count - 1
                                ' hasWidthModifications changes only when a WidthModification
                                ' child exists: True if it has children, False if it is empty;
                                ' with several such children the last decides.
                                If listOfNode(i).Name = "WidthModification" Then
                                    If listOfNode(i).HasChildNodes Then
                                        hasWidthModifications = True
                                    Else
                                        hasWidthModifications = False
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        'Getting Values of Gear Pair
        objNode = objCalcXML.GetElementsByTagName("GearPair")
        ' The GearPair list is fetched once for all three branches; for type GearPair only the
        ' first GearPair element is read.
        If type = "GearPair" Then
            If Not objNode(0) Is Nothing Then
                a = XML.getAttrValuedbl(objNode(0), "a")
                listOfNode = objNode(0).ChildNodes
                If Not listOfNode(0) Is Nothing Then
                    For i As Integer = 0 To listOfNode.Count - 1
                        If listOfNode(i).Name = "Pruefmasse" Then
                            A_ae = XML.getAttrValuedbl(listOfNode(i), "A_ae")
                            A_ai = XML.getAttrValuedbl(listOfNode(i), "A_ai")
                            j_ti = XML.getAttrValuedbl(listOfNode(i), "j_ti")
                            j_te = XML.getAttrValuedbl(listOfNode(i), "j_te")
                            j_ni = XML.getAttrValuedbl(listOfNode(i), "j_ni")
                            j_ne = XML.getAttrValuedbl(listOfNode(i), "j_ne")
                        End If
                    Next
                End If
            End If
        ElseIf type = "Zahnwelle" Then
            ' A spline shaft's first GearPair element holds the shaft-level data. a is set to 0,
            ' and A_ae and A_ai are zeroed only if a Pruefmasse child exists.
            If Not objNode(0) Is Nothing Then
                a = 0
                d_Bezug = XML.getAttrValuedbl(objNode(0), "db")
                pName = XML.getAttrValue(objNode(0), "normbezeichnung")
                itemNode = objNode(0).Attributes.GetNamedItem("normbezeichnung2")
                If Not itemNode Is Nothing Then
                    pName2 = XML.getAttrValue(objNode(0), "normbezeichnung2")
                Else
                    pName2 = ""
                End If
                ' Gear 1 of a spline connection uses normbezeichnung2 when it is non-empty;
                ' otherwise both gears share normbezeichnung.
                If Not pName2.Equals("") And gearnr = 1 Then
                    pName = pName2
                End If
                listOfNode = objNode(0).ChildNodes
                If Not listOfNode(0) Is Nothing Then
                    For i As Integer = 0 To listOfNode.Count - 1
                        If listOfNode(i).Name = "Pruefmasse" Then
                            A_ae = 0
                            A_ai = 0
                            j_ti = XML.getAttrValuedbl(listOfNode(i), "j_ti")
                            j_te = XML.getAttrValuedbl(listOfNode(i), "j_te")
                            j_ni = XML.getAttrValuedbl(listOfNode(i), "j_ni")
                            j_ne = XML.getAttrValuedbl(listOfNode(i), "j_ne")
                        End If
                    Next
                End If
            End If
        Else
            ' GetElementsByTagName returns a list, not Nothing, so this test passes and an empty
            ' list simply skips the loops. The GearPair elements are told apart by their pair
            ' attribute.
            If Not objNode Is Nothing Then
                'First, getting information about how those two gears created their pair for gear number 1.
                If gearnr = 0 Then
                    ' Gear 0 takes a and the Pruefmasse deviations from the Sun - Planet pair and
                    ' a2 from Planet - Annulus.
                    For k = 0 To objNode.Count - 1
                        If Not objNode.Item(k) Is Nothing Then
                            If objNode.Item(k).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                                a = XML.getAttrValuedbl(objNode(k), "a")
                                listOfNode = objNode(k).ChildNodes
                                If Not listOfNode(0) Is Nothing Then
                                    For i As Integer = 0 To listOfNode.Count - 1
                                        If listOfNode(i).Name = "Pruefmasse" Then
                                            A_ae = XML.getAttrValuedbl(listOfNode(i), "A_ae")
                                            A_ai = XML.getAttrValuedbl(listOfNode(i), "A_ai")
                                            j_ti = XML.getAttrValuedbl(listOfNode(i), "j_ti")
                                            j_te = XML.getAttrValuedbl(listOfNode(i), "j_te")
                                            j_ni = XML.getAttrValuedbl(listOfNode(i), "j_ni")
                                            j_ne = XML.getAttrValuedbl(listOfNode(i), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf objNode.Item(k).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                                a2 = XML.getAttrValuedbl(objNode(k), "a")
                            End If
                        End If
                    Next
                    'Getting information about how those two gears created their pair for gear number 2.
                ElseIf gearnr = 1 Then
                    ' Gear 1 reads the same way as gear 0: a and deviations from Sun - Planet, a2
                    ' from Planet - Annulus.
                    For k = 0 To objNode.Count - 1
                        If Not objNode.Item(k) Is Nothing Then
                            If objNode.Item(k).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                                a = XML.getAttrValuedbl(objNode(k), "a")
                                listOfNode = objNode(k).ChildNodes
                                If Not listOfNode(0) Is Nothing Then
                                    For i As Integer = 0 To listOfNode.Count - 1
                                        If listOfNode(i).Name = "Pruefmasse" Then
                                            A_ae = XML.getAttrValuedbl(listOfNode(i), "A_ae")
                                            A_ai = XML.getAttrValuedbl(listOfNode(i), "A_ai")
                                            j_ti = XML.getAttrValuedbl(listOfNode(i), "j_ti")
                                            j_te = XML.getAttrValuedbl(listOfNode(i), "j_te")
                                            j_ni = XML.getAttrValuedbl(listOfNode(i), "j_ni")
                                            j_ne = XML.getAttrValuedbl(listOfNode(i), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf objNode.Item(k).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                                a2 = XML.getAttrValuedbl(objNode(k), "a")
                            End If
                        End If
                    Next
                Else
                    'Getting information about how those two gears created their pair for gear number 3 (planet)
                    For k = 0 To objNode.Count - 1
                        ' Any other gear number reverses the roles: a and the deviations from
                        ' Planet - Annulus, a2 from Sun - Planet.
                        If Not objNode(k) Is Nothing Then
                            If objNode(k).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                                a = XML.getAttrValuedbl(objNode(k), "a")
                                listOfNode = objNode(k).ChildNodes
                                If Not listOfNode(0) Is Nothing Then
                                    For i As Integer = 0 To listOfNode.Count - 1
                                        If listOfNode(i).Name = "Pruefmasse" Then
                                            A_ae = XML.getAttrValuedbl(listOfNode(i), "A_ae")
                                            A_ai = XML.getAttrValuedbl(listOfNode(i), "A_ai")
                                            j_ti = XML.getAttrValuedbl(listOfNode(i), "j_ti")
                                            j_te = XML.getAttrValuedbl(listOfNode(i), "j_te")
                                            j_ni = XML.getAttrValuedbl(listOfNode(i), "j_ni")
                                            j_ne = XML.getAttrValuedbl(listOfNode(i), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf objNode(k).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                                a2 = XML.getAttrValuedbl(objNode(k), "a")
                            End If
                        End If
                    Next
                End If
            End If
        End If
        ' Placed after all sections so m and rho_ao are final. Example: kopfhoehenaenderung = 0.2
        ' and m = 2 give a factor of 0.1; rho_ao = 0.38 and m = 2 give kopfradius = 0.76.
        kopfhoehenAenderungsfaktor = kopfhoehenaenderung / m
        kopfradius = rho_ao * m

        'Getting values of Cad-Data of Gear
        objNode = objCalcXML.GetElementsByTagName("CADDATA")
        ' When no CADDATA element exists, the CAD element is used instead; CADDATA wins if both
        ' are present.
        If objNode(0) Is Nothing Then
            objNode = objCalcXML.GetElementsByTagName("CAD")
        End If
        ' Segment lists start as Nothing so a segment missing from the file is skipped below. If a
        ' segment name occurs more than once, the last child wins.
        Kopfgerade = Nothing
        Kopfabrundung = Nothing
        ZusatzPunkteKopfabrundung = Nothing
        Protuberanzgerade = Nothing
        RootRelief = Nothing
        Haupt_Evolvente = Nothing
        TipRelief = Nothing
        KopfkantenerzeugerNode = Nothing
        KopfkantenbruchNode = Nothing
        Kopffase = Nothing
        ZusatzPunkteKopfgerade = Nothing
        ZusatzPunkteKopffase = Nothing

        If Not objNode(0) Is Nothing Then
            For k = 0 To objNode.Count - 1
                ' Only a CAD element of this gear that has children is scanned; each recognised
                ' child name keeps that child's point nodes, each of which carries x and y
                ' attributes.
                If (objNode(k).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr And objNode(k).HasChildNodes) Then 'gearnr=0 -first gear acc to meaning of the  gearpair, gearnr=1 -second gear of gearpair
                    For i As Integer = 0 To objNode(k).ChildNodes.Count - 1
                        If (objNode(k).ChildNodes(i).Name = "Kopfgerade") Then
                            Kopfgerade = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Kopfabrundung") Then
                            Kopfabrundung = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "ZusatzPunkteKopfabrundung") Then
                            ZusatzPunkteKopfabrundung = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Protuberanzgerade") Then
                            Protuberanzgerade = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "RootRelief") Then
                            RootRelief = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Hauptschneide") Then
                            ' A Hauptschneide segment is what makes SetData return True and turn
                            ' the point arrays into splines at the end.
                            Haupt_Evolvente = objNode(k).ChildNodes(i).ChildNodes
                            hasEvolventenSolls = True
                            XML_Data = objCalcXML
                        End If
                        If (objNode(k).ChildNodes(i).Name = "TipRelief") Then
                            TipRelief = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Kopfkantenerzeuger") Then
                            KopfkantenerzeugerNode = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Kopfkantenbruch") Then
                            KopfkantenbruchNode = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "PunktAmKopfkreis") Then
                            HilfslinieNode = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "Kopffase") Then
                            Kopffase = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "ZusatzPunkteKopffase") Then
                            ZusatzPunkteKopffase = objNode(k).ChildNodes(i).ChildNodes
                        End If
                        If (objNode(k).ChildNodes(i).Name = "ZusatzPunkteKopfgerade") Then
                            ZusatzPunkteKopfgerade = objNode(k).ChildNodes(i).ChildNodes
                        End If
                    Next
                End If
            Next

            ' feetpoints starts with one empty slot; UBound = 0 tells the segment loops below that
            ' no junction point exists yet.
            k = 0
            ReDim Preserve feetpoints(k)
            ReDim Preserve feetpoints2(k)

            'Zahnkopfsollwerte.
            If tool_index = 2 Then 'Handrad
                ' tool_index 2 builds no foot chain; only the first and last Kopfabrundung points
                ' are kept, as start and end of the constructed involute.
                If Not Kopfabrundung Is Nothing Then
                    StartKonstruierteEvolvente = New ClGearPoint
                    point1(0) = XML.getAttrValuedbl(Kopfabrundung(0), "x")
                    point1(1) = XML.getAttrValuedbl(Kopfabrundung(0), "y")
                    StartKonstruierteEvolvente.PointK = point1
                    EndeKonstruierteEvolvente = New ClGearPoint
                    point1(0) = XML.getAttrValuedbl(Kopfabrundung(Kopfabrundung.count - 1), "x")
                    point1(1) = XML.getAttrValuedbl(Kopfabrundung(Kopfabrundung.count - 1), "y")
                    EndeKonstruierteEvolvente.PointK = point1
                End If
                If Not ZusatzPunkteKopfabrundung Is Nothing Then
                    ' With extra tip-rounding points, hasZPKA becomes False when the first
                    ' main-edge point is within 0.001 of the constructed involute's end and True
                    ' otherwise; with none, hasZPKA keeps its earlier value.
                    If ZusatzPunkteKopfabrundung.Count <> 0 Then
                        zpkaPoint = New ClGearPoint
                        point1(0) = XML.getAttrValuedbl(Haupt_Evolvente(0), "x")
                        point1(1) = XML.getAttrValuedbl(Haupt_Evolvente(0), "y")
                        zpkaPoint.PointK = point1
                        If (EndeKonstruierteEvolvente.distance(zpkaPoint)) < 10 ^ -3 Then
                            hasZPKA = False
                        Else
                            hasZPKA = True
                        End If
                    End If
                End If
            Else
                'Fuss
                If Not Kopfgerade Is Nothing Then
                    ' Segments are chained in the order Kopfgerade, ZusatzPunkteKopfgerade,
                    ' Kopfabrundung, Kopffase, ZusatzPunkteKopffase, Protuberanzgerade, which
                    ' fixes the point order in feetpoints.
                    For Each newNode In Kopfgerade
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        ' Clone gives each stored point its own array, because Points is reused
                        ' for the mirrored copy and for the next node.
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
                If Not ZusatzPunkteKopfgerade Is Nothing Then
                    ' A following segment starts one slot back so its first point overwrites the
                    ' previous segment's last one, the shared junction. Example: 3 Kopfgerade
                    ' points fill 0..2, then 4 Kopfabrundung points fill 2..5, six points in all.
                    ' While UBound is 0 there is no step back, so the first segment overwrites the
                    ' empty slot and a one-point first segment is kept.
                    If ZusatzPunkteKopfgerade.count > 0 And (UBound(feetpoints, 1) > 0) Then
                        k = k - 1
                    End If
                    For Each newNode In ZusatzPunkteKopfgerade
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
                If Not Kopfabrundung Is Nothing Then
                    ' Same junction rule as above: a non-empty Kopfabrundung overwrites the last
                    ' point of whatever came before it.
                    If Kopfabrundung.count > 0 And (UBound(feetpoints, 1) > 0) Then
                        k = k - 1
                    End If
                    For Each newNode In Kopfabrundung
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
                If Not Kopffase Is Nothing Then
                    If Kopffase.count > 0 And (UBound(feetpoints, 1) > 0) Then
                        k = k - 1
                    End If
                    For Each newNode In Kopffase
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
                If Not ZusatzPunkteKopffase Is Nothing Then
                    If ZusatzPunkteKopffase.Count > 0 And (UBound(feetpoints, 1) > 0) Then
                        k = k - 1
                    End If
                    For Each newNode In ZusatzPunkteKopffase
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
                ' Protuberanzgerade closes the foot chain and also shares its first point with the
                ' previous segment's last.
                If Not Protuberanzgerade Is Nothing Then
                    If Protuberanzgerade.count > 0 And (UBound(feetpoints, 1) > 0) Then
                        k = k - 1
                    End If
                    For Each newNode In Protuberanzgerade
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve feetpoints(k)
                        ReDim Preserve feetpoints2(k)
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        feetpoints(k) = Tmppoint
                        feetpoints2(k) = NewKPoint
                        k = k + 1
                    Next
                End If
            End If

            'Readingthe steps for the FlankSpline
            If Not Haupt_Evolvente Is Nothing Then
                ' Starting at -1 skips the first point of the flank chain, the first RootRelief
                ' point or, without RootRelief, the first main-edge point, because only k > -1 is
                ' stored while k still counts it. Outside the tool_index 2 path hasZPKA keeps its
                ' earlier value, False on a new object.
                If hasZPKA Then
                    k = 0
                Else
                    k = -1
                End If
                ' RootRelief and the main edge share no junction slot. Example: 2 RootRelief and 5
                ' main-edge points with hasZPKA False give stored indices 0..5, six points.
                If Not RootRelief Is Nothing Then
                    For Each newNode In RootRelief
                        If k > -1 Then
                            Tmppoint = New ClGearPoint
                            NewKPoint = New ClGearPoint
                            ReDim Preserve FLpoints(k)
                            ReDim Preserve FLpoints2(k)
                            Points(0) = XML.getAttrValuedbl(newNode, "x")
                            Points(1) = XML.getAttrValuedbl(newNode, "y")
                            Tmppoint.PointK = Points.Clone
                            Points(0) = Points(0) * -1
                            NewKPoint.PointK = Points.Clone
                            FLpoints(k) = Tmppoint
                            FLpoints2(k) = NewKPoint
                        End If
                        k = k + 1
                    Next
                End If
                For Each newNode In Haupt_Evolvente
                    If k > -1 Then
                        Points(0) = XML.getAttrValuedbl(newNode, "x")
                        Points(1) = XML.getAttrValuedbl(newNode, "y")
                        Tmppoint = New ClGearPoint
                        NewKPoint = New ClGearPoint
                        ReDim Preserve FLpoints(k)
                        ReDim Preserve FLpoints2(k)
                        Tmppoint.PointK = Points.Clone
                        Points(0) = Points(0) * -1
                        NewKPoint.PointK = Points.Clone
                        FLpoints(k) = Tmppoint
                        FLpoints2(k) = NewKPoint
                    End If

                    k = k + 1
                Next
            End If
            ' TipRelief and then Kopfkantenerzeuger each step back one slot when non-empty, so
            ' their first point replaces the last stored flank point.
            If Not TipRelief Is Nothing Then
                If TipRelief.Count > 0 Then
                    k = k - 1
                End If
                For Each newNode In TipRelief
                    Tmppoint = New ClGearPoint
                    NewKPoint = New ClGearPoint
                    ReDim Preserve FLpoints(k)
                    ReDim Preserve FLpoints2(k)
                    Points(0) = XML.getAttrValuedbl(newNode, "x")
                    Points(1) = XML.getAttrValuedbl(newNode, "y")
                    Tmppoint.PointK = Points.Clone
                    Points(0) = Points(0) * -1
                    NewKPoint.PointK = Points.Clone
                    FLpoints(k) = Tmppoint
                    FLpoints2(k) = NewKPoint
                    k = k + 1
                Next
            End If
            If Not KopfkantenerzeugerNode Is Nothing Then
                If KopfkantenerzeugerNode.count > 0 Then
                    k = k - 1
                End If
                For Each newNode In KopfkantenerzeugerNode
                    Tmppoint = New ClGearPoint
                    NewKPoint = New ClGearPoint
                    ReDim Preserve FLpoints(k)
                    ReDim Preserve FLpoints2(k)
                    Points(0) = XML.getAttrValuedbl(newNode, "x")
                    Points(1) = XML.getAttrValuedbl(newNode, "y")
                    Tmppoint.PointK = Points.Clone
                    Points(0) = Points(0) * -1
                    NewKPoint.PointK = Points.Clone
                    FLpoints(k) = Tmppoint
                    FLpoints2(k) = NewKPoint
                    k = k + 1
                Next
            End If
            'Kopfkantenbruch
            If Not KopfkantenbruchNode Is Nothing Then
                ' Edge-break points start a fresh array at index 0; createKK later takes the first
                ' two of them from each side.
                k = 0
                For Each newNode In KopfkantenbruchNode
                    Tmppoint = New ClGearPoint
                    NewKPoint = New ClGearPoint
                    ReDim Preserve KKpoints(k)
                    ReDim Preserve KKpoints2(k)
                    Points(0) = XML.getAttrValuedbl(newNode, "x")
                    Points(1) = XML.getAttrValuedbl(newNode, "y")
                    Tmppoint.PointK = Points.Clone
                    Points(0) = Points(0) * -1
                    NewKPoint.PointK = Points.Clone
                    KKpoints(k) = Tmppoint
                    KKpoints2(k) = NewKPoint
                    k = k + 1
                Next
            End If
            If Not HilfslinieNode Is Nothing Then
                For Each newNode In HilfslinieNode
                    Points(0) = XML.getAttrValuedbl(newNode, "x")
                    Points(1) = XML.getAttrValuedbl(newNode, "y")
                Next
            End If
        End If


        ' Splines are built only when a main edge was found. The foot spline comes first because
        ' createFlankSpline reads its ends through FUarray; tool_index 2 skips it and the flank
        ' joins at EndeKonstruierteEvolvente instead.
        If hasEvolventenSolls Then
            If tool_index <> 2 Then
                Call createFeetSpline(feetpoints, feetpoints2)
            End If
            Call createFlankSpline(FLpoints, FLpoints2)

            ' KK reflects the Geometrie attribute, so createKK needs at least two Kopfkantenbruch
            ' points whenever that attribute is nonzero.
            If KK Then
                Call createKK(KKpoints, KKpoints2)
            End If
        End If

        ' False means no Hauptschneide was found for this gear and none of the property arrays
        ' were touched in this call.
        Return hasEvolventenSolls
    End Function

    ''' <summary>
    ''' Appends two edge-break points to each list through the setters: KK1array receives KKp1(1)
    ''' then KKp1(0), and KK2array receives KKp2(0) then KKp2(1). Each array must hold at least two
    ''' points.
    ''' </summary>
    Private Sub createKK(ByRef KKp1() As ClGearPoint, ByRef KKp2() As ClGearPoint)
        KK1array = KKp1(1)
        KK1array = KKp1(0)
        KK2array = KKp2(0)
        KK2array = KKp2(1)
    End Sub

    ''' <summary>
    ''' Walks feetpoints1 from its last index down to 0, keeping a point unless it lies within
    ''' accuracy of the previously kept one, and stores survivors in the feetpoints field and
    ''' through FUarray. It then appends the survivors again in reverse with x negated, leaving out
    ''' the last kept one. Example: four well-separated points P0..P3 give P3, P2, P1, P0, −P1, −P2,
    ''' −P3.
    ''' </summary>
    Private Sub createFeetSpline(ByRef feetpoints1() As ClGearPoint, ByRef feetpoints2() As ClGearPoint)
        Dim tmppoint As Object, lastX As Object = Nothing, FUpoints(1) As Double, z As Short, l As Object, lastY As Double, cont As Boolean = False, feetPoint As ClGearPoint
        ' For Each only sets the number of passes; the point handled in each pass is
        ' feetpoints1(l), with l counting down from the top index.
        l = UBound(feetpoints1)
        z = 0 'Spline-Fuss-wölbung
        'Spline Fuss
        For Each tmppoint In feetpoints1
            If z > 0 Then
                ' lastX and lastY hold the last kept point's x and y. A point closer than accuracy
                ' to it is dropped.
                If Math.Sqrt((feetpoints1(l).x - lastX) ^ 2 + (feetpoints1(l).y - lastY) ^ 2) < accuracy Then
                    cont = True
                End If
                ' The point at index 0, reached last, is kept even if it is close to the previous
                ' one, so the chain keeps its end point.
                If l = 0 Then
                    cont = False
                End If
            End If
            If cont = False Then
                lastX = feetpoints1(l).x
                lastY = feetpoints1(l).y
                cont = False
                ReDim Preserve feetpoints(z)
                feetpoints(z) = feetpoints1(l)
                FUarray = feetpoints(z)
                z = z + 1
            Else
                ' A dropped point resets cont so the next point is tested on its own distance.
                cont = False
            End If
            l = l - 1
        Next
        l = 1
        cont = False
        ' Starting at z − 2 skips the last kept point, feetpoints1(0), so the mirror joins it
        ' without doubling it. With only one kept point the loop does not run.
        For l = z - 2 To 0 Step -1     'The given points on Fussrücken with x<0
            FUpoints(0) = -1 * feetpoints(l).x
            FUpoints(1) = feetpoints(l).y
            feetPoint = New ClGearPoint
            feetPoint.PointK = FUpoints.Clone
            ReDim Preserve feetpoints(z)
            feetpoints(z) = feetPoint
            FUarray = feetpoints(z)
            z = z + 1
        Next
    End Sub

    ''' <summary>
    ''' Builds FL1array from flankpoints1 walked backwards with close points dropped, links both
    ''' flanks to the foot spline's ends or the constructed involute's end, then builds FL2array
    ''' from flankpoints2 walked forwards with the same thinning. createFeetSpline must already have
    ''' filled FUarray unless tool_index is 2.
    ''' </summary>
    Private Sub createFlankSpline(ByRef flankpoints1() As ClGearPoint, ByRef flankpoints2() As ClGearPoint)
        Dim tmppoint As Object, Punkte() As ClGearPoint = Nothing, FLpoints(1) As Double, cont As Boolean, z As Object, anzahl As Short, lastY As Double, lastX As Object, flankPoint As ClGearPoint
        lastX = Nothing
        z = UBound(flankpoints1)
        anzahl = 0
        'The First Flank Spline acc to FlankPoints (Sun-Planet)
        For Each tmppoint In flankpoints1
            cont = False
            ' On the first pass lastX is Nothing and counts as 0 in the arithmetic. The check
            ' below keeps that first point anyway.
            If Math.Sqrt((flankpoints1(z).x - lastX) ^ 2 + (flankpoints1(z).y - lastY) ^ 2) < accuracy Then
                cont = True
            End If
            ' The first visited point, at the top index, is kept regardless of the distance test.
            If z = UBound(flankpoints1) Then
                cont = False
            End If
            If cont = False Then
                lastX = flankpoints1(z).x
                lastY = flankpoints1(z).y
                flankPoint = New ClGearPoint
                ReDim Preserve Punkte(anzahl)
                FLpoints(0) = flankpoints1(z).x
                FLpoints(1) = flankpoints1(z).y
                flankPoint.PointK = FLpoints.Clone
                Punkte(anzahl) = flankPoint
                anzahl = anzahl + 1
            End If
            z = z - 1
        Next
        ' Survivors are assigned one at a time because each assignment to FL1array appends one
        ' copied point.
        For Each tmppoint In Punkte
            FL1array = tmppoint
        Next
        'Readingthe steps for the fist part of FlankSpline
        If Allgemeines.gear.tool_index = 2 Then
            ' tool_index here is read from Allgemeines.gear. With hasZPKA True nothing is
            ' appended, and lastX, lastY keep the last point kept from flankpoints1.
            If Not hasZPKA Then
                flankPoint = New ClGearPoint
                ' Without extra points, the constructed involute's end and its mirror are the
                ' junction points. lastX and lastY then hold the mirrored end, so a first
                ' flankpoints2 point within accuracy of it is dropped.
                FLpoints(0) = EndeKonstruierteEvolvente.x
                FLpoints(1) = EndeKonstruierteEvolvente.y
                flankPoint.PointK = FLpoints
                FL1array = flankPoint
                ' Reusing flankPoint is harmless, because the setter copies x and y into a new
                ' point at the moment it is called.
                FLpoints(0) = EndeKonstruierteEvolvente.x * -1
                flankPoint.PointK = FLpoints
                FL2array = flankPoint
                lastX = FL2array(UBound(FL2array)).x
                lastY = FL2array(UBound(FL2array)).y
            End If
        Else
            ' FL1 gets the foot spline's first point and FL2 its last, so each flank starts where
            ' the foot ends; the FL2 distance check then starts from that last foot point.
            Me.FL1array = FUarray(0)
            Me.FL2array = FUarray(UBound(FUarray))
            lastX = FUarray(UBound(FUarray)).x
            lastY = FUarray(UBound(FUarray)).y
        End If

        'Flangk-Points Moderation
        z = 0
        For Each tmppoint In flankpoints2
            cont = False
            ' No flankpoints2 point is kept unconditionally, so a first point within accuracy of
            ' the junction point is dropped.
            If Math.Sqrt((flankpoints2(z).x - lastX) ^ 2 + (flankpoints2(z).y - lastY) ^ 2) < accuracy Then
                cont = True
            End If
            If cont = False Then
                lastX = flankpoints2(z).x
                lastY = flankpoints2(z).y
                FL2array = tmppoint
            ElseIf z = UBound(flankpoints2) Then
                FL2array(UBound(FL2array)).x = tmppoint.x
                FL2array(UBound(FL2array)).y = tmppoint.y
            End If
            z = z + 1
        Next
    End Sub

#Region "FL1len"
    ''' <summary>
    ''' The getter returns a shallow copy of the backing array, so callers cannot resize it but
    ''' share its point objects; it needs at least one prior set, since the array starts as Nothing.
    ''' The setter appends a new point built from Value's x and y, not Value itself.
    ''' </summary>
    Public Property FL1array() As Object
        Get
            Return intFL1array.Clone
        End Get
        Set(ByVal Value As Object)
            ' A Static local in an instance member keeps one value per object across calls. It
            ' starts as Nothing, which counts as 0, and is never reset, so a second SetData on the
            ' same object appends after the first run's points.
            Static z As Object
            Dim coords() As Double, tpoint As ClGearPoint = New ClGearPoint
            coords = New Double(1) {}
            coords(0) = Value.x
            coords(1) = Value.y
            tpoint.PointK = coords.Clone
            ReDim Preserve intFL1array(z)
            intFL1array(z) = tpoint
            z = z + 1
            ' After the append z equals the number of stored points, which FL1length mirrors.
            FL1length = z
        End Set
    End Property
#End Region
#Region "FL2len"
    ''' <summary>
    ''' Same append-only scheme as FL1array, with its own counter, kept in FL2length.
    ''' </summary>
    Public Property FL2array() As Object
        Get
            Return intFL2array.Clone
        End Get
        Set(ByVal Value As Object)
            Static z As Object
            Dim coords() As Double, tpoint As ClGearPoint = New ClGearPoint
            coords = New Double(1) {}
            coords(0) = Value.x
            coords(1) = Value.y
            tpoint.PointK = coords.Clone
            ReDim Preserve intFL2array(z)
            intFL2array(z) = tpoint
            z = z + 1
            FL2length = z
        End Set
    End Property
#End Region
#Region "FUlen"
    ''' <summary>
    ''' Same append-only scheme, counted in FUlength; createFlankSpline reads its first and last
    ''' entries as the foot ends.
    ''' </summary>
    Public Property FUarray() As Object
        Get
            Return intFUarray.Clone
        End Get
        Set(ByVal Value As Object)
            Static z As Object
            Dim coords() As Double, tpoint As ClGearPoint = New ClGearPoint
            coords = New Double(1) {}
            coords(0) = Value.x
            coords(1) = Value.y
            tpoint.PointK = coords.Clone
            ReDim Preserve intFUarray(z)
            intFUarray(z) = tpoint
            z = z + 1
            FUlength = z
        End Set
    End Property
#End Region


#Region "KK1len"
    ''' <summary>
    ''' Same append-only scheme as FL1array, but no length field is updated.
    ''' </summary>
    Public Property KK1array() As Object
        Get
            Return intKK1array.Clone
        End Get
        Set(ByVal Value As Object)
            Static z As Object
            Dim coords() As Double, tpoint As ClGearPoint = New ClGearPoint
            coords = New Double(1) {}
            coords(0) = Value.x
            coords(1) = Value.y
            tpoint.PointK = coords.Clone
            ReDim Preserve intKK1array(z)
            intKK1array(z) = tpoint
            z = z + 1
        End Set
    End Property
#End Region
#Region "KK2len"
    ''' <summary>
    ''' Same append-only scheme as KK1array, with its own counter and no length field.
    ''' </summary>
    Public Property KK2array() As Object
        Get
            Return intKK2array.Clone
        End Get
        Set(ByVal Value As Object)
            Static z As Object
            Dim coords() As Double, tpoint As ClGearPoint = New ClGearPoint
            coords = New Double(1) {}
            coords(0) = Value.x
            coords(1) = Value.y
            tpoint.PointK = coords.Clone
            ReDim Preserve intKK2array(z)
            intKK2array(z) = tpoint
            z = z + 1
        End Set
    End Property
#End Region
End Class
