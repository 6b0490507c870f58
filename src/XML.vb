''' <summary>
''' Reads and writes the program's XML configuration file, kept as a copy in the user's
''' application-data folder, and checks saved calculation files. IniXML has to run first: it loads
''' the configuration into objINIXML and fills shared variables (domain, language path, basePath,
''' user, password and the option values). The path builders GetCallPathFree and GetCallPathModul
''' join those variables into addresses. SetUserData, SetLanguage and SetOptions change both the
''' shared variables and objINIXML, then save the document back to the same application-data file.
''' LoadXML, SavedData, GetCalcType and checksum work on separate calculation XML files; GetCalcType
''' and checksum read the one named by calcfile.
''' </summary>
Module XML

    'Funktion GetCallPaht: Gibt den Aufruf des Moduls zurück
    Public Function GetCallPathFree(ByRef modulname As String) As String

        ' With Resume Next, a missing "calculation" element or attribute raises nothing here. The
        ' failing Return is skipped, and the function ends returning Nothing.
        On Error Resume Next

        Dim node As System.Xml.XmlNodeList
        ' Attributes of the first "calculation" element map module names to path values that are
        ' appended to basePath.
        node = objINIXML.GetElementsByTagName("calculation")


        ' For example, with basePath "D/L/" and an attribute value "calc.html", the result is
        ' "D/L/calc.html".
        Return basePath & node(0).Attributes.GetNamedItem(modulname).Value


    End Function

    ''' <summary>
    ''' Builds the project-manager address that carries the stored credentials. It returns Nothing
    ''' whenever no user name or password is known yet.
    ''' </summary>
    Public Function GetCallPathModul(ByRef modulname As String, Optional ByRef DatFileName As String = "") As String

        Dim callPath As String = Nothing

        ' Or evaluates both sides. Either value being empty is enough to offer registration, and
        ' callPath is still Nothing on both answers.
        If user = "" Or password = "" Then

            Dim initext As String = lang.getText("msg_data_eassistant1") & vbCrLf &
                                lang.getText("msg_data_eassistant2") & vbCrLf &
                                lang.getText("msg_data_eassistant3")
            If MsgBox(initext, MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_test_eassistant")) = MsgBoxResult.Yes Then
                ' earegistered stays True only for the OpenURL call, which opens the register
                ' address read from mainParameters by IniXML.
                earegistered = True 'Flag aendern, damit die Meldung nicht mehr erscheint.
                OpenURL(register, False)
                earegistered = False 'Flag zurücksetzen
                Return callPath
            Else
                Return callPath
            End If

        End If

        ' From here on, credentials exist, so the flag stays set for the rest of the session.
        earegistered = True
        ' If GetInternalModulName throws, internname keeps its default Nothing. The address is
        ' still built, with an empty modulName value.
        On Error Resume Next
        Dim internname As String
        ' This lookup uses the same "calculation" attributes as GetCallPathFree, but returns the
        ' bare value without basePath.
        internname = GetInternalModulName(modulname)


        If DatFileName = "" Then
            ' Only user and password are escaped; internname is appended as it is. For example, a
            ' user "a b" becomes "a%20b".
            callPath = basePath & "AppletProjectManager.html?AGBAkzeptiert=true&userName=" & Uri.EscapeDataString(user) & "&password=" & Uri.EscapeDataString(password) & "&modulName=" & internname
        Else
            ' DatFileName is appended without escaping as the localFile parameter. This branch
            ' runs only when a non-empty file name was passed.
            callPath = basePath & "AppletProjectManager.html?AGBAkzeptiert=true&userName=" & Uri.EscapeDataString(user) & "&password=" & Uri.EscapeDataString(password) & "&modulName=" & internname & "&localFile=" & DatFileName
        End If

        Return callPath

    End Function

    'Funktion GetInternalModulName: Gibt den ModulNamen aus der Config zurück
    Public Function GetInternalModulName(ByRef modulname As String) As String

        ' There is no error handling here. A missing "calculation" element or attribute makes
        ' GetNamedItem or the indexer return Nothing, and reading .Value then throws to the
        ' caller.
        Dim node As System.Xml.XmlNodeList
        node = objINIXML.GetElementsByTagName("calculation")

        Return node(0).Attributes.GetNamedItem(modulname).Value

    End Function

    'Funktion initXML: Kopiert die eAssistantXML.xml (Konfigurationsdatei) aus dem Programmverzeichniss in den AppData Ordner (nur, wenn die Datei da nicht schon existiert).
    '                  Anschliessen wird die eAssistantXML.xml eingelesen und Pfade, sowie Info des letzten Benutzers in variablen usw. gespeichert. 
    Public Function IniXML() As Boolean

        ' The function returns True only when the whole block runs through. Any exception shows
        ' its message and leaves the default False.
        Try

            'Ordner in AppData\eAssistant erstellen, wenn nicht vorhanden
            Dim xmlFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\eAssistant\"
            ' SetUserData, SetLanguage and SetOptions save to this same path, so every later
            ' change persists in this copy.
            Dim xmlFile As String = xmlFolder & "eAssistantXML.xml"

            ' The folder must exist before File.Copy, which does not create missing directories.
            If (System.IO.Directory.Exists(xmlFolder) = False) Then
                System.IO.Directory.CreateDirectory(xmlFolder)
            End If
            'eAssistantXML.xml in AppData\eAssistant kopieren, wenn nicht vorhanden (Datei wird bei eigenmächtiger Löschung aus dem Programmverzeichnis oder anderen versehntlichen Löschungen in den AppData-Folder kopiert (Kopie ist hier immer vorhanden))

            If (System.IO.File.Exists(xmlFile) = False) Then
                ' Copying happens only when no copy exists yet, so saved user, language and option
                ' changes are never overwritten by the program-folder file. A missing source file
                ' makes Copy throw, which ends in the Catch.
                Dim sourceFile As String = My.Application.Info.DirectoryPath & "\eAssistantXML.xml"
                System.IO.File.Copy(sourceFile, xmlFile)
            End If

            ' When Dir finds no file, the loading block is skipped. The shared values keep their
            ' previous contents, and the function still reaches IniXML = True.
            If (Dir(xmlFile) <> "") Then

                'XML instanzieren
                objINIXML = New System.Xml.XmlDocument

                'XML-Datei aus AppData laden
                objINIXML.Load(xmlFile)

                'Allgemeine Parameter laden
                Dim node As System.Xml.XmlNodeList
                ' The first four attributes below are required. A missing one makes GetNamedItem
                ' return Nothing, and .Value throws into the Catch.
                node = objINIXML.GetElementsByTagName("mainParameters")

                domain = node(0).Attributes.GetNamedItem("domain").Value
                register = node(0).Attributes.GetNamedItem("register").Value
                eassistanthelp = node(0).Attributes.GetNamedItem("eassistanthelp").Value
                nodecimalplaces = node(0).Attributes.GetNamedItem("nodecimalplaces").Value

                ' Each optional attribute first gets its default, so an absent or unusable value
                ' never keeps a stale setting.
                Dim attr As System.Xml.XmlNode = node(0).Attributes.GetNamedItem("accuracy")
                accuracy = 0.1 'Standard, wenn nicht in XML vorhanden        
                If Not attr Is Nothing Then
                    Try
                        ' Val reads only a leading number with "." as the decimal point. "0.05"
                        ' gives 0.05, but "0,05" gives 0, fails the > 0 test, and leaves 0.1.
                        If (Val(attr.Value) > 0) Then
                            accuracy = Val(attr.Value)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                attr = node(0).Attributes.GetNamedItem("toothCount")
                toothCount = 1 'Standard, wenn nicht in XML vorhanden        
                If Not attr Is Nothing Then
                    Try
                        ' Val returns a Double that is rounded into the Integer. "3.6" becomes 4;
                        ' "0" or a negative value keeps the default 1.
                        Dim vToothCount As Integer = Val(attr.Value)
                        If (vToothCount > 0) Then
                            toothCount = vToothCount
                        End If
                    Catch ex As Exception

                    End Try
                End If

                attr = node(0).Attributes.GetNamedItem("useToothCount")
                useToothCount = False 'Standard, wenn nicht in XML vorhanden        
                If Not attr Is Nothing Then
                    Try
                        ' Boolean.Parse accepts "True" or "False" in any letter case. Something
                        ' like "1" throws, is swallowed, and leaves False.
                        useToothCount = Boolean.Parse(attr.Value)
                    Catch ex As Exception

                    End Try
                End If

                attr = node(0).Attributes.GetNamedItem("connectionType")
                connectionType = 0 'Standard, wenn nicht in XML vorhanden        
                If Not attr Is Nothing Then
                    Try
                        Dim vConnectionType As Integer = Val(attr.Value)
                        ' Zero is accepted here, unlike toothCount; only negative values keep the
                        ' default 0.
                        If (vConnectionType >= 0) Then
                            connectionType = vConnectionType
                        End If
                    Catch ex As Exception

                    End Try
                End If

                attr = node(0).Attributes.GetNamedItem("tbkVersion")
                tbkVersion = False 'Standard, wenn nicht in XML vorhanden        
                If Not attr Is Nothing Then
                    Try
                        tbkVersion = Boolean.Parse(attr.Value)
                    Catch ex As Exception

                    End Try
                End If

                'Prüfen ob '/' später per Add-In gesetzt werden muss
                If (Right(domain, 1) <> "/") Then
                    ' A trailing slash is needed because basePath is formed by plain
                    ' concatenation. Domain "host" with language path "de/" gives "host/de/".
                    domain = domain & "/"
                End If

                'Pfade für Sprache usw. laden
                Dim node1 As System.Xml.XmlNodeList
                node1 = objINIXML.GetElementsByTagName("language")
                ' The "active" attribute names another attribute of the same element that holds
                ' the path. For example, active="de" reads the attribute de.
                activeLang = node1(0).Attributes.GetNamedItem("active").Value
                languagePath = node1(0).Attributes.GetNamedItem(activeLang).Value
                ' langtype keeps the path without the added slash. SetLanguage sets it the same
                ' way.
                langtype = languagePath

                'Prüfen ob '/' später per Add-In gesetzt werden muss
                If (Right(languagePath, 1) <> "/") Then
                    languagePath = languagePath & "/"
                End If

                ' basePath is what GetCallPathFree and GetCallPathModul put in front of their
                ' addresses.
                basePath = domain & languagePath

                'letzten User-Log aus der Config holen
                Dim node2 As System.Xml.XmlNodeList
                node2 = objINIXML.GetElementsByTagName("user")
                ' Without a user element, user and password keep whatever they held before this
                ' call.
                If (Not node2(0) Is Nothing) Then
                    user = node2(0).Attributes.GetNamedItem("username").Value
                    password = node2(0).Attributes.GetNamedItem("password").Value
                    ' SetUserData stores the password protected for this Windows user; a file written
                    ' before that holds it as typed, and it is taken as it stands.
                    Try
                        ' A value that is valid Base64 but was protected under another Windows
                        ' account also fails to unprotect here, and so it stays in its stored
                        ' form.
                        password = System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(password), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
                    Catch ex As Exception
                    End Try
                End If


            End If

            'Pfad für TBK-Schnittstelle laden
            If tbkVersion Then
                ' tbkVersion comes from the block above, or keeps its earlier value when the file
                ' was not found. The tbk path is read only when it is True.
                Dim node3 As System.Xml.XmlNodeList
                node3 = objINIXML.GetElementsByTagName("tbk")
                If (Not node3(0) Is Nothing) Then
                    tbkPath = node3(0).Attributes.GetNamedItem("path").Value
                End If
            End If

            IniXML = True

        Catch ex As Exception

            ' Inside a Catch block, the Err object reflects the caught exception, so this shows
            ' its message.
            MsgBox(Err.Description,, msgboxHeadline)

        End Try

    End Function

    'prozedur: SetUserdata: Setzt oder erstellt den KnotenAbschnitt user in der XML (Konfigurationsdatei)
    Public Function SetUserData(ByRef usr As String, ByRef pw As String, ByRef permanent As Boolean) As Boolean

        'Fehlermeldung
        Dim msgAnLetzteStelle As String = "Der Anwendername darf bis zu 3 Punkte enthalten." & vbCrLf & "Bitte überprüfen Sie Ihren Anwendernamen und versuchen Sie es erneut."

        ' The function returns True only after the optional save succeeds, or right away when
        ' permanent is False.
        SetUserData = False

        ' The shared credentials change before any XML work. The session therefore uses the new
        ' values even when nothing is saved or the save fails.
        user = usr
        password = pw


        ' Any exception in the XML steps below jumps to Err and makes the function return False.
        On Error GoTo Err

        ' Only a permanent login is written to the file; otherwise the credentials live just for
        ' this session.
        If permanent Then

            Dim xRoot As System.Xml.XmlNode
            Dim xElement As System.Xml.XmlElement
            Dim nodeList As System.Xml.XmlNodeList
            Dim childRemoved As System.Xml.XmlNode
            Dim addedNode As System.Xml.XmlNode

            xRoot = objINIXML.DocumentElement

            'vorherige user Node entfernen
            nodeList = objINIXML.GetElementsByTagName("user")
            ' Only the first user element is removed, matching IniXML, which also reads only the
            ' first one.
            If (Not nodeList(0) Is Nothing) Then
                ' The element is removed from its own parent, wherever it sits in the document.
                childRemoved = nodeList(0).ParentNode.RemoveChild(nodeList(0))
            End If

            'neue user Node
            xElement = objINIXML.CreateElement("user")
            xElement.SetAttribute("username", usr)
            ' The password is stored protected for this Windows user, not as typed.
            xElement.SetAttribute("password", Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(pw), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)))
            ' The new user element always goes last under the root element, wherever the old one
            ' was.
            addedNode = xRoot.AppendChild(xElement)

            'XML speichern 
            objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\eAssistant\eAssistantXML.xml")

        End If

        'Setzen war erfolgreich
        Return True

' This label is reached only by the error jump, because Return True comes before it.
Err:

        'Setzen ist nicht erfolgreich, gebe False an aufrufende Stelle zurueck
        Return False

    End Function

    'Funktion SetLanguage: Ändert die Sprache in der XML (Konfigurationsdatei)
    Public Function SetLanguage(ByRef langStr As String) As Boolean

        ' The function returns True only when the language attribute exists and the file was
        ' saved.
        SetLanguage = False

        ' A missing language element or missing path attribute jumps to Err and returns False.
        On Error GoTo Err

        Dim xRoot As System.Xml.XmlNode
        Dim xElement As System.Xml.XmlElement
        Dim nodeList As System.Xml.XmlNodeList

        xRoot = objINIXML.DocumentElement

        'Astive Sprache setzten
        nodeList = objINIXML.GetElementsByTagName("language")
        ' The first "language" element is implicitly cast to XmlElement, so that SetAttribute can
        ' be used.
        xElement = nodeList(0)
        ' "active" is changed in memory before the path lookup. If langStr names no attribute, the
        ' change stays in objINIXML without being saved, and the function returns False.
        xElement.SetAttribute("active", langStr)

        'neue languagePath (langtype) setzen
        langtype = xElement.Attributes.GetNamedItem(langStr).Value

        'Prüfen ob '/' später per Add-In gesetzt werden muss
        languagePath = langtype
        ' The slash is added the same way as in IniXML, so that basePath concatenates correctly.
        If (Right(languagePath, 1) <> "/") Then
            languagePath = languagePath & "/"
        End If

        ' This relies on the domain value set by IniXML.
        basePath = domain & languagePath

        'XML speichern 
        objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\eAssistant\eAssistantXML.xml")


        Return True


Err:
        Return False
    End Function

    'Funktion LoadXML: Läd die welcher Berechnung die XML-Datei abgespeichert worden ist und vergleicht die Typen
    'eAssistant_HSJoint.xml und eAssistant_Calc.xml (je nachdem, ob beim Abspeichern eine Berechnung offen war oder nicht)
    Public Function LoadXML(ByRef filename, ByRef calctype) As System.Xml.XmlDocument

        ' The parameters are untyped, so the comparisons below are late bound. Errors raised below
        ' are skipped rather than thrown.
        LoadXML = Nothing

        'CAD-Modul, Dateiname


        On Error Resume Next

        ' A non-empty Dir result means the file exists. Otherwise the function returns Nothing.
        If (Dir(filename) <> "") Then

            ' Each call parses a fresh document, so the caller owns the returned instance.
            Dim xmlf As New System.Xml.XmlDocument

            'XML-Datei laden
            xmlf.Load(filename)

            'Option "load" berücksichtigen 
            Dim optionloadNode As System.Xml.XmlNodeList
            ' The first "XML" element carries the "load" option. A value of "NO" means the file is
            ' not handed back for further processing.
            optionloadNode = xmlf.GetElementsByTagName("XML")

            If Not (optionloadNode(0).Attributes.GetNamedItem("load").Value = "NO") Then
                'der Abspechervorgang wurde aus der Umgebung / oder durch Add-In gestartet, die beim nächsten Laden nicht (weiterverarbeitet) werden soll
                'und beim Start von eAssistant versteckt wieder abgespeichert wird. Dieser allerdings aktiv bleibt.

                Dim node As System.Xml.XmlNodeList
                node = xmlf.GetElementsByTagName("Calculation")

                If Not node Is Nothing Then
                    ' The document is returned when the type of the first "Calculation" element
                    ' equals calctype. For example, a "Shaft" file asked for as "GearPair" gives
                    ' Nothing.
                    If (calctype = node(0).Attributes.GetNamedItem("type").Value) Then
                        'XML geladen und Type gleich
                        LoadXML = xmlf
                    End If
                End If
            End If
        End If

    End Function

    'Funktion SavedData: Zwischenspeichern der Abgespeicherten Daten
    'Die Berechnungen sind beim Wechsel unabhängig und werden bei einem wechsel der Berechnung bei verschiedenen XMl-Dateien gespeichert.
    Public Function SavedData(ByRef xmlStr As String, ByRef calctype As String, Optional ByRef hstype As Int16 = 0) As String

        ' An empty string tells the caller that nothing was written.
        SavedData = ""

        Dim node As System.Xml.XmlNodeList

        Dim xmlDoc As New System.Xml.XmlDocument
        ' "---" and an empty string both mean "no stored data". This skips parsing and makes the
        ' function return "".
        If xmlStr = "---" Or xmlStr = "" Then
            xmlDoc = Nothing
        Else
            ' LoadXml parses the string itself. This method has no handler, so malformed XML
            ' throws to the caller.
            xmlDoc.LoadXml(xmlStr)
        End If


        If Not xmlDoc Is Nothing Then
            node = xmlDoc.GetElementsByTagName("Calculation")

            ' The XmlNodeList indexer returns Nothing for a missing index, so a string without a
            ' "Calculation" element falls through and returns "".
            If Not node(0) Is Nothing Then

                ' Data from a different calculation type is never written; the function then
                ' returns "".
                If (calctype = node(0).Attributes.GetNamedItem("type").Value) Then
                    'Berechnung gleich

                    If calctype = "HSJoint" Then
                        'Bei einem Wellenzapfen prüfen, ob es der gleiche Typ / Wellenzapfen ist!
                        node = xmlDoc.GetElementsByTagName("geometry")
                        If Not node(0) Is Nothing Then
                            ' For HSJoint, the "typ" attribute of the first geometry element must
                            ' equal hstype. For example, typ "2" with hstype 0 exits and returns
                            ' "".
                            Dim attrwert As Int16 = CShort(getAttrValue(node(0), "typ"))
                            If Not attrwert = hstype Then
                                'keine Berechnung
                                Exit Function
                            End If
                        End If
                    End If

                    ' The temporary folder is looked up from TEMP first, then TMP. The fixed
                    ' folder below is used only when both give an empty string.
                    Dim temppath As String = GetEnvironmentVar("temp")
                    If temppath = "" Then
                        temppath = GetEnvironmentVar("tmp")
                    End If

                    If temppath = "" Then temppath = "C:\eAssistant_temp"

                    ' The file name is fixed, so each call overwrites the previous file. The full
                    ' path is both the save target and the return value.
                    SavedData = temppath & "\eAssistantCAD.xml"
                    xmlDoc.Save(SavedData)

                End If
            End If
        End If


    End Function


    'Funktion getAttrValue : Attribut auslesen
    Public Function getAttrValue(ByRef node As System.Xml.XmlNode, ByRef name As String) As String

        getAttrValue = ""

        ' A missing attribute gives "", never Nothing, so callers can compare or convert the
        ' result without a null check.
        Dim attr As System.Xml.XmlNode = node.Attributes.GetNamedItem(name)

        If Not attr Is Nothing Then
            getAttrValue = node.Attributes.GetNamedItem(name).Value
        Else
            getAttrValue = ""
        End If

    End Function

    'Funktion getAttrValue : Attribut auslesen
    Public Function getAttrValuedbl(ByRef node As System.Xml.XmlNode, ByRef name As String) As Double

        ' A missing attribute gives 0.
        getAttrValuedbl = 0

        Dim attr As System.Xml.XmlNode = node.Attributes.GetNamedItem(name)

        If Not attr Is Nothing Then
            Dim value As String = attr.Value
            Dim valuedez As String = testdezimal(value)
            attr.Value = value
            ' Val reads the leading number with "." as the decimal point and ignores what follows.
            ' For example, "12.5mm" gives 12.5.
            Return Val(valuedez)
        Else
            getAttrValuedbl = 0
        End If

    End Function

    'Funktion checksum : Gibt Wahr zurück, wenn beschreibende Werte übereinstimmen
    Public Function checksum(ByRef typ As String) As Boolean
        'Berechnung eines Eigenen Vergleichswertes auf Basis des Berechnungstyps
        Dim xmlDoc As New System.Xml.XmlDocument
        ' i is shared by every loop below, including the userInfo parsing after the Select.
        Dim i As Int16
        Dim e As Int16

        Dim node As System.Xml.XmlNodeList
        ' vergl accumulates rounded values from the calculation file. It is then squared and
        ' compared with the file's userInfo id.
        Dim vergl As Int64 = 0
        checksum = False

        ' Any exception, such as a missing element or attribute, shows its message, sets
        ' fileError, and returns False.
        On Error GoTo ErrorHandler


        ' The file named by calcfile is the same one GetCalcType reads.
        xmlDoc.Load(calcfile)


        ' An unlisted typ adds nothing here and goes straight to the userInfo part with vergl at
        ' 0.
        Select Case typ
            'Teste auf BevelGearPair
            Case "BevelGearPair"

                node = xmlDoc.GetElementsByTagName("Calculation")


                ' If the file's type does not match typ, the user sees readErrorText, fileError is
                ' set, and the function returns False.
                If node(0).Attributes.GetNamedItem("type").Value = "BevelGearPair" Then

                    node = xmlDoc.GetElementsByTagName("BevelGear")
                    ' The two gears are taken at indexes 0 and 1. A file with fewer BevelGear
                    ' elements throws into the error handler.
                    For i = 0 To 1

                        'Geometry Berechnung
                        vergl += CInt(node(i).Attributes.GetNamedItem("teethCount").Value)
                        ' CInt(Val(...)) rounds to the nearest integer, with halves going to the
                        ' even number. For example, "2.5" adds 2 and "3.5" adds 4.
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("meanNormalModule").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("faceWidth").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("pressureAngle").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("helixAngle").Value))

                        'Result
                        Dim resNode As System.Xml.XmlElement = node(i)("Result")
                        vergl += CInt(Val(resNode.Attributes.GetNamedItem("pitchAngle").Value))

                        Dim subNode As System.Xml.XmlElement = resNode("ConeDistance")
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("mean").Value))
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("outer").Value))

                        subNode = resNode("TipCone")
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("outer").Value))

                        subNode = resNode("PitchDiameter")
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("outer").Value))

                        subNode = resNode("RootCone")
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("outer").Value))

                        'MouldBodyCheck
                        resNode = node(i)("MouldingBody")
                        vergl += CInt(Val(resNode.Attributes.GetNamedItem("tB").Value))

                        subNode = resNode("GearBody")
                        vergl += CInt(Val(subNode.Attributes.GetNamedItem("tE").Value))

                    Next i


                    ' Shaft angle and hypoid offset come from the pair element, not from the
                    ' single gears.
                    node = xmlDoc.GetElementsByTagName("BevelGearPair")

                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("hypoidOffset").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("shaftAngle").Value))

                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                'Teste auf Gear
            Case "Gear"

                node = xmlDoc.GetElementsByTagName("Calculation")

                If node(0).Attributes.GetNamedItem("type").Value = "GearPair" Then

                    ' The GearPair calculation reads the first two "Geometrie" elements, one per
                    ' gear.
                    node = xmlDoc.GetElementsByTagName("Geometrie")
                    For i = 0 To 1

                        'Geometry Berechnung
                        vergl += CInt(node(i).Attributes.GetNamedItem("z").Value)
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("m").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("b").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_a").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("A_dae").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("beta").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("alpha_n").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_Ff").Value))

                    Next i


                    'MouldBash

                    node = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 1
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("D_M").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dK").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dR").Value))
                    Next i

                    node = xmlDoc.GetElementsByTagName("GearPair")

                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("a_d").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("a").Value))
                    ' Multiplying by 1000 keeps three decimals of the contact ratio before
                    ' rounding. For example, 1.6543 adds 1654.
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000)


                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "Shaft"

                node = xmlDoc.GetElementsByTagName("Calculation")

                ' Only the first Segment and the first Material element take part in the sum.
                If node(0).Attributes.GetNamedItem("type").Value = "Shaft" Then

                    'Segmente
                    node = xmlDoc.GetElementsByTagName("Segment")
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("length").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("diameter_1").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("diameter_2").Value))

                    'Material

                    node = xmlDoc.GetElementsByTagName("Material")

                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("Density").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("DINYieldStress").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("DINsig_bW").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("ShearModulus").Value))

                    'Options
                    node = xmlDoc.GetElementsByTagName("Calculations")
                    ' No loop has run in this branch, so i is still 0 here, which selects the
                    ' first Calculations element.
                    vergl += CInt(node(i).Attributes.GetNamedItem("stressType").Value)
                    vergl += CInt(CInt(Val(node(0).Attributes.GetNamedItem("maxLoadFactorT").Value)))
                    vergl += CInt(node(i).Attributes.GetNamedItem("nextID").Value)


                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

            Case "HSJoint"

                node = xmlDoc.GetElementsByTagName("Calculation")

                If node(0).Attributes.GetNamedItem("type").Value = "HSJoint" Then

                    'Geometry
                    node = xmlDoc.GetElementsByTagName("geometry")
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("K_A").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("ltr").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("D2").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("a0").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("g_d1").Value))

                    ' The elements are looked up by name, as "material1" and "material2".
                    For i = 1 To 2

                        node = xmlDoc.GetElementsByTagName("material" & i)
                        vergl += CInt(Val(node(0).Attributes.GetNamedItem("f_H").Value))
                        vergl += CInt(Val(node(0).Attributes.GetNamedItem("f_S").Value))
                        vergl += CInt(Val(node(0).Attributes.GetNamedItem("R").Value))
                        vergl += CInt(node(0).Attributes.GetNamedItem("ID").Value)

                    Next i

                    node = xmlDoc.GetElementsByTagName("Journal")
                    ' The attribute string is divided before Val is applied. For example, T_eq
                    ' "25000" adds 250.
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("T_eq").Value / 100))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("T_nenn").Value / 10))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("d").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("p_2eq").Value / 10))
                    ' Here the value is scaled up instead. For example, S_1eq "2" adds 200.
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("S_1eq").Value * 100))

                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "PlanetaryGearTrain"

                node = xmlDoc.GetElementsByTagName("Calculation")

                If node(0).Attributes.GetNamedItem("type").Value = "PlanetaryGearTrain" Then

                    node = xmlDoc.GetElementsByTagName("Geometrie")
                    For i = 0 To node.Count - 1

                        ' Only Geometrie elements whose parent has nr 0 or 1 are counted. The
                        ' comparison converts the attribute to a number.
                        If node(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or node(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            'Geometry Berechnung
                            vergl += CInt(node(i).Attributes.GetNamedItem("z").Value)
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("m").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("b").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_a").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("d").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("A_dae").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("beta").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("alpha_n").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_Ff").Value))
                        End If

                    Next i


                    'MouldBash

                    node = xmlDoc.GetElementsByTagName("Messkoerper")

                    For i = 0 To node.Count - 1

                        ' For Messkoerper, nr is read from the grandparent, one level higher than
                        ' for Geometrie.
                        If node(i).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or node(i).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("D_M").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dK").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dR").Value))
                        End If

                    Next i


                    node = xmlDoc.GetElementsByTagName("GearPair")


                    For i = 0 To node.Count - 1
                        ' Only the gear pair labelled exactly "Sun - Planet" contributes; all
                        ' other pairs are skipped.
                        If node(i).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("a_d").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("a").Value))
                            vergl += CInt(Val(node(i).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000)
                        End If
                    Next i
                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "Zahnwelle"

                node = xmlDoc.GetElementsByTagName("Calculation")

                ' Unlike GearPair, this type adds no "beta" value and no centre distance "a".
                If node(0).Attributes.GetNamedItem("type").Value = "Zahnwelle" Then

                    node = xmlDoc.GetElementsByTagName("Geometrie")
                    For i = 0 To 1

                        'Geometry Berechnung
                        vergl += CInt(node(i).Attributes.GetNamedItem("z").Value)
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("m").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("b").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_a").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("A_dae").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("alpha_n").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("d_Ff").Value))
                    Next i


                    'MouldBash

                    node = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 1
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("D_M").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dK").Value))
                        vergl += CInt(Val(node(i).Attributes.GetNamedItem("M_dR").Value))
                    Next i

                    node = xmlDoc.GetElementsByTagName("GearPair")
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("a_d").Value))
                    vergl += CInt(Val(node(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000)

                Else
                    MsgBox(readErrorText,, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


        End Select

        'User Info Test
        node = xmlDoc.GetElementsByTagName("userInfo")

        Dim ident As String

        ' The "datum" text adds a number built from the part after the first "-". The character
        ' directly after "-" is dropped as well.
        ident = node(0).Attributes.GetNamedItem("datum").Value

        ' Trace for "x - 7:05": "-" is at index 2, and Remove(0, 4) leaves "7:05". ":" is at index
        ' 1, so "05" adds 5 and "7" adds 700, in total 705.
        For i = 0 To ident.Length - 1
            If ident(i) = "-" Then
                ident = ident.Remove(0, i + 2)
                For e = 0 To ident.Length
                    If ident(e) = ":" Then
                        vergl += CInt(ident.Remove(0, e + 1))
                        vergl += CInt(ident.Remove(e, ident.Length - e)) * 100
                        Exit For
                    End If
                Next e
                Exit For
            End If
        Next i

        'Multiplikation gegen Raten oder Fälschung via XML-Editor
        vergl = vergl * vergl

        ' At this point vergl holds its own square; the stored id must equal that square plus one
        ' of the accepted offsets.
        node = xmlDoc.GetElementsByTagName("userInfo")
        Dim nodeID As System.Xml.XmlNode = node(0).Attributes.GetNamedItem("id")

        ' A file without an id fails the check silently, with no message and no fileError.
        If nodeID Is Nothing Then
            'kein ID-Knoten in XML vorhanden. Das sind alte XML-Dateien und sollten keine Identifikation besitzen.
            Return False
        End If

        'Userinfo id
        ident = node(0).Attributes.GetNamedItem("id").Value
        ' vergl now holds the difference between the stored id and the squared sum. The two loops
        ' below test whether it is an accepted multiple.
        vergl = CLng(ident) - vergl

        'Algorithmus ausgehend von Testerfahrungen
        Dim compare As Int64

        ' 6066 equals 337 × 18. The loop walks compare through 337 × k until it reaches vergl or k
        ' is 99. For example, vergl 6403 ends with compare 6403, while 6500 ends at 6740 and
        ' fails.
        compare = 6066

        For i = 18 To 100
            If vergl <= compare Or i > 99 Then
                Exit For
            Else
                compare = 337 * i
            End If
        Next i

        ' The first test accepts only exact multiples 337 × k with k from 18 to 99.
        If compare = vergl Then
            Return True
        End If

        ' The second test does the same with multiples of 7777, for k from 1 to 99. For example,
        ' vergl 15554 is accepted.
        compare = 7777

        ' A difference of zero or less exits at once with compare still 7777, so both tests fail.
        For i = 1 To 100
            If vergl <= compare Or i > 99 Then
                'Kontrollwert entspricht nicht den Berechnungen 
                Exit For
            Else
                compare = 7777 * i
            End If
        Next i

        If compare = vergl Then
            Return True
        End If

        ' Reaching this line means neither test matched, so checksum keeps its False.
        Exit Function

ErrorHandler:

        ' Any runtime error in the checks above ends here.
        MsgBox(Err.Description,, msgboxHeadline)
        fileError = True
        Exit Function

    End Function

    'Funktion GetCalcType: Gibt den Typ der gewählten Berechnung zurück, um zu überprüfen, ob eine ältere Berechnung durchgeführt wurde
    Public Function GetCalcType() As String

        Dim node As System.Xml.XmlNodeList
        Dim xmlDoc As System.Xml.XmlDocument = Nothing

        ' "" is returned when loading fails; the error message is shown first.
        GetCalcType = ""

        On Error GoTo Err

        'XML-Datei instanzieren und laden
        xmlDoc = New System.Xml.XmlDocument
        ' Load throws for a missing or malformed file, which jumps to Err.
        xmlDoc.Load(calcfile)

        If Not xmlDoc Is Nothing Then

            'Einstellungen aus XML
            node = xmlDoc.GetElementsByTagName("Calculation")

            If Not node Is Nothing Then
                'elemente existent prüfen
                Return node(0).Attributes.GetNamedItem("type").Value
            End If
        End If

        Exit Function

Err:

        MsgBox(Err.Description,, msgboxHeadline)

    End Function

    'Funktion SetOptions: Schreibt die Werte des Optionsdialoges in die XML( Configurationsdatei )
    Public Function SetOptions(ByRef acc As String, ByRef count As String, ByRef verbindenIndex As Integer, ByRef useCount As Boolean) As Boolean

        Dim node As System.Xml.XmlNodeList
        Dim nodeRoot As System.Xml.XmlNode

        Try
            SetOptions = False

            ' The shared option values change before the XML writes. The running session uses them
            ' even when saving fails.
            accuracy = Val(testdezimal(acc))
            ' Unlike IniXML, there is no positive check here, so text such as "abc" stores 0. The
            ' next IniXML then loads the default 1 instead.
            toothCount = Val(count)
            useToothCount = useCount
            connectionType = verbindenIndex

            nodeRoot = objINIXML.DocumentElement

            node = objINIXML.GetElementsByTagName("mainParameters")

            If Not node(0) Is Nothing Then
                ' The file keeps the converted text from testdezimal, which IniXML later reads
                ' back with Val.
                CType(node(0), System.Xml.XmlElement).SetAttribute("accuracy", testdezimal(acc))
            End If
            If Not node(0) Is Nothing Then
                ' The Boolean is converted to "True" or "False", which Boolean.Parse in IniXML
                ' reads back.
                CType(node(0), System.Xml.XmlElement).SetAttribute("useToothCount", useToothCount)
            End If
            If Not node(0) Is Nothing Then
                CType(node(0), System.Xml.XmlElement).SetAttribute("toothCount", toothCount)
            End If
            If Not node(0) Is Nothing Then
                ' The index from the options dialog is stored as a number. IniXML accepts any
                ' value of zero or more.
                CType(node(0), System.Xml.XmlElement).SetAttribute("connectionType", connectionType)
            End If

            'XML speichern 
            objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\eAssistant\eAssistantXML.xml")

            'Erfolgreich
            SetOptions = True

        Catch ex As Exception

            'Fehler beim Setzen der Parameter
            SetOptions = False

        End Try

    End Function


End Module
