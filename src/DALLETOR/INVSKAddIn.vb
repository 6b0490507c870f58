' Connects a set of engineering calculation and part-building commands to Inventor as an add-in.
' On Activate it loads settings and language texts and accepts only Inventor major versions 17 and
' 18. It then defines the command buttons and lays them out on one tab of four panels in both the
' Part and Drawing ribbons. Each button's OnExecute handler either opens a calculation module
' through OpenModul, often after loaddataCAD picks a calculation type, or runs checksum, reads
' part data with PartDataFile and then builds a part or writes production properties. Flags and
' objects such as fileError, earegistered, gear and shaft are shared with code outside this class.
' Deactivate deletes the tab by its internal name and releases the COM references held in fields,
' and Ende closes every open form.
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace DALLETOR
    ''' <summary>
    ''' Registered under this ProgId and Guid so Inventor can create the add-in server. The Guid
    ''' must stay identical to the CLSID string built in Activate, which is passed as the client id
    ''' to every button definition, tab and panel; otherwise the two would identify different
    ''' add-ins. Because the class implements ApplicationAddInServer, Inventor drives it through
    ''' Activate, Deactivate, Automation and ExecuteCommand.
    ''' </summary>
    <ProgIdAttribute("DALLETOR.INVSKAddIn"), _
    GuidAttribute("3902AD87-FCC0-4D9D-9940-B7FA7A7DDF92")> _
    Public Class INVSKAddIn
        Implements Inventor.ApplicationAddInServer
        ''' <summary>
        ''' Numbered button fields are declared WithEvents, so each Handles clause below binds its
        ''' OnExecute handler to whatever definition is later assigned to the field; assigning a new
        ''' definition moves the binding with it. A handler receives nothing while its field is
        ''' Nothing, for example button 25 when misatroVersion is True.
        ''' </summary>
        Private WithEvents oButtonDefinition1 As ButtonDefinition
        Private WithEvents oButtonDefinition2 As ButtonDefinition
        Private WithEvents oButtonDefinition3 As ButtonDefinition
        Private WithEvents oButtonDefinition4 As ButtonDefinition
        Private WithEvents oButtonDefinition5 As ButtonDefinition
        Private WithEvents oButtonDefinition6 As ButtonDefinition
        Private WithEvents oButtonDefinition7 As ButtonDefinition
        Private WithEvents oButtonDefinition8 As ButtonDefinition
        Private WithEvents oButtonDefinition9 As ButtonDefinition
        Private WithEvents oButtonDefinition10 As ButtonDefinition
        Private WithEvents oButtonDefinition11 As ButtonDefinition
        Private WithEvents oButtonDefinition12 As ButtonDefinition
        Private WithEvents oButtonDefinition13 As ButtonDefinition
        Private WithEvents oButtonDefinition14 As ButtonDefinition
        Private WithEvents oButtonDefinition15 As ButtonDefinition
        Private WithEvents oButtonDefinition16 As ButtonDefinition
        Private WithEvents oButtonDefinition17 As ButtonDefinition
        Private WithEvents oButtonDefinition18 As ButtonDefinition
        Private WithEvents oButtonDefinition19 As ButtonDefinition
        Private WithEvents oButtonDefinition20 As ButtonDefinition
        Private WithEvents oButtonDefinition21 As ButtonDefinition
        Private WithEvents oButtonDefinition22 As ButtonDefinition
        Private WithEvents oButtonDefinition23 As ButtonDefinition
        Private WithEvents oButtonDefinition24 As ButtonDefinition
        Private WithEvents oButtonDefinition25 As ButtonDefinition
        Private WithEvents oButtonDefinition26 As ButtonDefinition
        Private WithEvents oButtonDefinition27 As ButtonDefinition
        Private WithEvents oButtonDefinition28 As ButtonDefinition
        Private WithEvents oButtonDefinition29 As ButtonDefinition
        Private WithEvents oButtonDefinition30 As ButtonDefinition
        Private WithEvents oButtonDefinition31 As ButtonDefinition
        Private WithEvents oButtonDefinition32 As ButtonDefinition
        Private WithEvents oButtonDefinition33 As ButtonDefinition
        Private WithEvents oButtonDefinition34 As ButtonDefinition
        Private WithEvents oButtonDefinition35 As ButtonDefinition
        Private WithEvents oButtonDefinition36 As ButtonDefinition
        Private WithEvents oButtonDefinition37 As ButtonDefinition
        Private WithEvents oButtonDefinition38 As ButtonDefinition
        Private WithEvents oButtonDefinition39 As ButtonDefinition
        Private WithEvents oButtonDefinition40 As ButtonDefinition
        Private WithEvents oButtonDefinition41 As ButtonDefinition
        Private WithEvents oButtonDefinition42 As ButtonDefinition
        Private WithEvents oButtonDefinition43 As ButtonDefinition
        Private WithEvents oButtonDefinition44 As ButtonDefinition
        Private WithEvents oButtonDefinition45 As ButtonDefinition
        Private WithEvents oButtonDefinition46 As ButtonDefinition
        Private WithEvents oButtonDefinition47 As ButtonDefinition
        Private WithEvents oButtonDefinition48 As ButtonDefinition
        Private WithEvents oButtonDefinition49 As ButtonDefinition
        ''' <summary>
        ''' Holds the tab created most recently in the ribbon loop. After Activate it therefore
        ''' refers to the Drawing ribbon's tab; the Part tab is reached later only through its
        ''' internal name.
        ''' </summary>
        Private objRibbonTab As RibbonTab
        ''' <summary>
        ''' Four panel slots, indices 0 to 3: calculation, new part, production data and
        ''' settings/help. Like the tab, the slots are overwritten on the second loop pass and so
        ''' end up holding the Drawing ribbon's panels.
        ''' </summary>
        Private objRibbonPanel(3) As RibbonPanel
        ''' <summary>
        ''' Scratch collection reused for every popup: it is cleared and refilled with the member
        ''' definitions right before each AddPopup call.
        ''' </summary>
        Private objCol As ObjectCollection
        ''' <summary>
        ''' Nine slots, indices 0 to 8. Activate fills 0 to 6 with the definitions that head the
        ''' popups, and Deactivate skips the slots left empty by its Nothing check.
        ''' </summary>
        Private oButtonDefinition(8) As ButtonDefinition

        ''' <summary>
        ''' Entry point Inventor calls on load. It reads settings and language, checks the Inventor
        ''' major version, and creates every button definition. At every load, it also
        ''' builds the tab and its four panels on the Part and Drawing ribbons.
        ''' </summary>
        Private Sub Activate(ByVal AddInSiteObject As Inventor.ApplicationAddInSite, ByVal FirstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
            ' Locals start as Nothing so the release block at the end acts only on references
            ' actually obtained. Under On Error Resume Next a failed assignment leaves the
            ' variable at its previous value, here Nothing.
            Dim oUIMgr As Inventor.UserInterfaceManager = Nothing
            Dim oCmdDefs As Inventor.ControlDefinitions = Nothing
            Dim oLargePict As Inventor.IPictureDisp = Nothing
            Dim oSmallPict As Inventor.IPictureDisp = Nothing
            Dim ic As New IconConverter
            Dim oDrawingEnv As Inventor.Environment = Nothing
            Dim oPartEnv As Inventor.Environment = Nothing
            Dim oRibbons As Inventor.Ribbon = Nothing
            ' One-element array that names the tab by internal name; it is filled near the end of
            ' Activate and handed to both environments.
            Dim cmdBarExt(0) As String

            ' ID des Addin
            Dim CLSID As String

            ' Same Guid as the class attribute, written in braces. It is the client id for every
            ' AddButtonDefinition, RibbonTabs.Add and RibbonPanels.Add call, which ties all of
            ' them to this add-in.
            CLSID = "{3902AD87-FCC0-4D9D-9940-B7FA7A7DDF92}"

            ' einlesen aus Datei eASistant.xml
            Call XML.IniXML()
            ' The language has to be initialised here, before the first lang.getText call, because
            ' every label, tooltip and message text in Activate comes from it.
            Call InitLang(langtype)

            ' misatroVersion switches to the text keys ending in _MISATRO. msgboxHeadline and
            ' readErrorText are shared: every MsgBox in this class uses the headline, and the part
            ' handlers show readErrorText when PartDataFile fails.
            If misatroVersion Then
                msgboxHeadline = lang.getText("msg_headline_MISATRO")
                readErrorText = lang.getText("txt_readerror_MISATRO")
            Else
                msgboxHeadline = lang.getText("msg_headline")
                readErrorText = lang.getText("txt_readerror")
            End If
            ' Fehler bei der Ausführung von Codezeilen werden übergangen
            ' das AddIn ist dann in der Lage das AddOn zu entladen und alle Objkte wieder freizugeben, ohne Probleme zu erzeugen
            On Error Resume Next
            ' invApp is shared beyond Activate. Deactivate later reads UserInterfaceManager from
            ' it, so it must be set even when a version check returns early, which it is because
            ' the checks come after it.
            invApp = AddInSiteObject.Application
            ' Versionsnummer von Inventor auslesen
            Dim invVersionl As String = invApp.SoftwareVersion.Major
            invversion = CShort(invVersionl)

            ' Above 18, the message names 18 followed by the txt_previous text. The reseller line
            ' is chosen by misatroVersion.
            If invversion > 18 Then
                If misatroVersion Then
                    MsgBox(lang.getText("txt_checkVersion") & " " & CStr(18) & " " & lang.getText("txt_previous") _
                           & vbNewLine & lang.getText("txt_contactReseller_MISATRO"), MsgBoxStyle.OkOnly, _
                           msgboxHeadline)
                Else
                    MsgBox(lang.getText("txt_checkVersion") & " " & CStr(18) & " " & lang.getText("txt_previous") _
                           & vbNewLine & lang.getText("txt_contactReseller"), MsgBoxStyle.OkOnly, _
                           msgboxHeadline)
                End If

                ' Returning here leaves this load without buttons or a tab, and calcfile stays
                ' unassigned.
                Exit Sub
            End If


            ' Below 17, the message names 17 followed by an exclamation mark instead of the
            ' txt_previous text.
            If invversion < 17 Then
                If misatroVersion Then
                    MsgBox(lang.getText("txt_checkVersion") & " " & CStr(17) & "!" _
                           & vbNewLine & lang.getText("txt_contactReseller_MISATRO"), MsgBoxStyle.OkOnly, _
                           msgboxHeadline)
                Else
                    MsgBox(lang.getText("txt_checkVersion") & " " & CStr(17) & "!" _
                           & vbNewLine & lang.getText("txt_contactReseller"), MsgBoxStyle.OkOnly, _
                           msgboxHeadline)
                End If

                Exit Sub
            End If

            ' Pfad zum Temp-Verzeichnis mit der Datei 'eAssistant.xml' ermitteln
            Dim xmlpath As String
            ' Fallback chain for the folder of calcfile: first the temp variable, then tmp, then a
            ' fixed folder on drive C. Each step runs only when the previous one produced an empty
            ' string.
            xmlpath = GetEnvironmentVar("temp")
            If xmlpath = "" Then xmlpath = GetEnvironmentVar("tmp")
            If xmlpath = "" Then xmlpath = "C:\eAssistant_temp"
            ' calcfile is shared state. It is assigned only after both version checks pass, so an
            ' early return leaves it unset.
            calcfile = xmlpath & "\eAssistant.xml"

            ' The UI manager supplies both the environments and the ribbons used below. Activate
            ' releases it at the end, so Deactivate fetches a fresh one from invApp.
            oUIMgr = invApp.UserInterfaceManager

            ' Get the Part and Drawing environments
            oPartEnv = oUIMgr.Environments.Item("PMxPartEnvironment")

            ' The two environments are needed only at the end of Activate, where they receive the
            ' extra visible tab.
            oDrawingEnv = oUIMgr.Environments.Item("DLxDrawingEnvironment")

            ' Get the control definitions collection
            oCmdDefs = invApp.CommandManager.ControlDefinitions

            ' Get Icons
            oSmallPict = ic.GetIconDisp(My.Resources.Welle)
            ' Every definition below follows the same pattern: load the small and large icons from
            ' the resources into oSmallPict and oLargePict, then call AddButtonDefinition. Both
            ' picture variables are overwritten for each button, so only the last pair is still
            ' held when the release block runs.
            oLargePict = ic.GetIconDisp(My.Resources.Welle_32x32)

            ' Add Button Definitions
            oButtonDefinition1 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_shaft"), "GALBEDOR_mnuShaft", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_shaft"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_shaft"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Waelzlager)
            oLargePict = ic.GetIconDisp(My.Resources.Waelzlager_32x32)

            ' Argument order for every definition: display name, internal name, command type,
            ' client id, description, tooltip, small icon, large icon and display mode.
            ' Description and tooltip are the same text, a group prefix such as the mnu_Berechnung
            ' text plus the button label, so a change to a label key must be made in all three
            ' places.
            oButtonDefinition2 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_RollerBearings"), "GALBEDOR_mnuRollerBearing", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_RollerBearings"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_RollerBearings"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Stirnradpaar)

            oLargePict = ic.GetIconDisp(My.Resources.Stirnradpaar_32x32)

            oButtonDefinition3 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_SpurGearPair"), "GALBEDOR_mnuSpurGears", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SpurGearPair"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SpurGearPair"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Presssitz)
            oLargePict = ic.GetIconDisp(My.Resources.Presssitz_32x32)

            oButtonDefinition4 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_InterferenceFit"), "GALBEDOR_mnuInterferenceFit", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_InterferenceFit"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_InterferenceFit"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Passfeder)
            oLargePict = ic.GetIconDisp(My.Resources.Passfeder_32x32)

            oButtonDefinition5 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_FeatherKey"), "GALBEDOR_mnuFeatherKey", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FeatherKey"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FeatherKey"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Zahnwelle)
            oLargePict = ic.GetIconDisp(My.Resources.Zahnwelle_32x32)

            oButtonDefinition6 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_InvoluteSplines"), "GALBEDOR_mnuInvoluteSplines", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_InvoluteSplines"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_InvoluteSplines"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Kerbzahnwelle)
            oLargePict = ic.GetIconDisp(My.Resources.Kerbzahnwelle_32x32)

            oButtonDefinition7 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_SerratedShaft"), "GALBEDOR_mnuSerratedShaft", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SerratedShaft"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SerratedShaft"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Keilwelle)
            oLargePict = ic.GetIconDisp(My.Resources.Keilwelle_32x32)

            oButtonDefinition8 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_SplinedShaft"), "GALBEDOR_mnu_SplinedShaft", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SplinedShaft"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SplinedShaft"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Druckfeder)
            oLargePict = ic.GetIconDisp(My.Resources.Druckfeder_32x32)

            oButtonDefinition9 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_CompressionSpring"), "GALBEDOR_mnu_CompressionSpring", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_CompressionSpring"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_CompressionSpring"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Zugfeder)
            oLargePict = ic.GetIconDisp(My.Resources.Zugfeder_32x32)

            oButtonDefinition10 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_ExtensionSpring"), "GALBEDOR_mnu_ExtensionSpring", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ExtensionSpring"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ExtensionSpring"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Passungsrechner)
            oLargePict = ic.GetIconDisp(My.Resources.Passungsrechner_32x32)
            ' Button 11 is one of the four definitions later grouped in the popup headed by slot
            ' 4. Its handler, like those of 12, 13 and 38, sets earegistered and passes True to
            ' OpenModul.
            oButtonDefinition11 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_FitCalculcation"), "GALBEDOR_mnu_FitCalculation", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FitCalculcation"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FitCalculcation"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)


            oSmallPict = ic.GetIconDisp(My.Resources.Wellendimensionierung)
            oLargePict = ic.GetIconDisp(My.Resources.Wellendimensionierung_32x32)

            oButtonDefinition12 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_ShaftDimension"), "GALBEDOR_mnu_ShaftDimension", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ShaftDimension"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ShaftDimension"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Haerteumrechnung)
            oLargePict = ic.GetIconDisp(My.Resources.Haerteumrechnung_32x32)

            oButtonDefinition13 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_HardnessConversion"), "GALBEDOR_mnu_HardnessConversion", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_HardnessConversion"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_HardnessConversion"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' From here on, the new-part buttons use the Mnu_NewPart text as the prefix of
            ' description and tooltip instead of mnu_Berechnung.
            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Welle)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Welle_32x32)

            oButtonDefinition14 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartShaft"), "GALBEDOR_mnu_PartShaft", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartShaft"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartShaft"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad1)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad1_32x32)

            oButtonDefinition15 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartSpurgear1"), "GALBEDOR_mnu_PartSpurgear1", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear1"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear1"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad2)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad2_32x32)

            oButtonDefinition16 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartSpurgear2"), "GALBEDOR_mnu_PartSpurgear2", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear2"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear2"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' Buttons 19 and 20, and later 33, 41, 42, 47 and 48, use the mnu_prodat prefix. They
            ' sit on the production data panel, and their handlers end in SetProdProperty instead
            ' of a part builder.
            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad1)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad1_32x32)

            oButtonDefinition19 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatRad1"), "GALBEDOR_mnu_prodatRad1", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad1"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad1"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad2)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad2_32x32)

            oButtonDefinition20 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatRad2"), "GALBEDOR_mnu_prodatRad2", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad2"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad2"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Kerbverzahnung_Welle)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Kerbverzahnung_Welle_32x32)

            ' The label joins two keys with " - ": the group key mnu_Kerbverzahnung and the side
            ' key mnu_Kerb_Welle. The next definition differs only in its side key, which keeps
            ' the two entries apart inside the connections popup.
            oButtonDefinition21 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Welle"), "GALBEDOR_mnu_Kerb_Welle", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, (lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Welle")), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Welle"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Kerbverzahnung_Nabe)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Kerbverzahnung_Nabe_32x32)

            oButtonDefinition22 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Nabe"), "GALBEDOR_mnu_Kerb_Nabe", _
            CommandTypesEnum.kQueryOnlyCmdType, CLSID, (lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Nabe")), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Kerbverzahnung") & " - " & lang.getText("mnu_Kerb_Nabe"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Vielnutprofil_Welle)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Vielnutprofil_Welle_32x32)

            ' Same two-key label scheme as the previous pair, with mnu_Profilwelle as the group
            ' key and mnu_Profil_Welle or mnu_Profil_Nabe as the side key.
            oButtonDefinition23 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Welle"), "GALBEDOR_mnu_Profil_Welle", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Welle"), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Welle"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Vielnutprofil_Nabe)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Vielnutprofil_Nabe_32x32)

            oButtonDefinition24 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Nabe"), "GALBEDOR_mnu_Profil_Nabe", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Nabe"), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Profilwelle") & " - " & lang.getText("mnu_Profil_Nabe"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' Button 25 is only defined when misatroVersion is False. The same condition guards
            ' its placement on the settings panel, so the two checks must change together.
            If misatroVersion = False Then
                oSmallPict = ic.GetIconDisp(My.Resources.Benutzerdaten)
                oLargePict = ic.GetIconDisp(My.Resources.Benutzerdaten_32x32)

                oButtonDefinition25 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_Userdata"), "GALBEDOR_mnu_Userdata", _
                            CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Settings") & " " & lang.getText("Mnu_Userdata"), lang.getText("Mnu_Settings") & " " & lang.getText("Mnu_Userdata"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If

            oSmallPict = ic.GetIconDisp(My.Resources.UeberSolidKissnG)
            oLargePict = ic.GetIconDisp(My.Resources.UeberSolidKissnG_32x32)
            ' Both branches use the internal name GALBEDOR_mnu_About. Only the label and tooltip
            ' texts differ, so the ribbon placement and the handler are shared.
            If misatroVersion Then
                oButtonDefinition28 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_About_MISATRO"), "GALBEDOR_mnu_About", _
                            CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Help") & " " & lang.getText("Mnu_About_MISATRO"), lang.getText("Mnu_Help") & " " & lang.getText("Mnu_About_MISATRO"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)
            Else
                oButtonDefinition28 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_About"), "GALBEDOR_mnu_About", _
                             CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Help") & " " & lang.getText("Mnu_About"), lang.getText("Mnu_Help") & " " & lang.getText("Mnu_About"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If

            oSmallPict = ic.GetIconDisp(My.Resources.eAssistantHilfe)
            oLargePict = ic.GetIconDisp(My.Resources.eAssistantHilfe_32x32)
            ' The help button likewise keeps one internal name, GALBEDOR_mnu_eAOnlineHelp, for both
            ' variants.
            If misatroVersion Then
                oButtonDefinition29 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_MISATROHelp"), "GALBEDOR_mnu_eAOnlineHelp", _
                            CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Help") & " " & lang.getText("Mnu_MISATROHelp"), lang.getText("Mnu_Help") & " " & lang.getText("Mnu_MISATROHelp"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)
            Else
                oButtonDefinition29 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_eAOnlineHelp"), "GALBEDOR_mnu_eAOnlineHelp", _
                            CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Help") & " " & lang.getText("Mnu_eAOnlineHelp"), lang.getText("Mnu_Help") & " " & lang.getText("Mnu_eAOnlineHelp"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If

            ' Button 31 shares the gears popup with buttons 3, 43 and 44. Its handler loads the
            ' PlanetaryGearTrain calculation type, the same data name that the gear part and
            ' production buttons test.
            oSmallPict = ic.GetIconDisp(My.Resources.Planetenstufe)
            oLargePict = ic.GetIconDisp(My.Resources.Planetenstufe_32x32)

            oButtonDefinition31 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PlanetaryGearTrain"), "GALBEDOR_mnuPlanetaryGearTrain", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_PlanetaryGearTrain"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_PlanetaryGearTrain"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad3)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad3_32x32)

            oButtonDefinition32 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartSpurgear3"), "GALBEDOR_mnu_PartSpurgear3", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear3"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgear3"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad3)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnrad3_32x32)

            oButtonDefinition33 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatRad3"), "GALBEDOR_mnu_prodatRad3", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad3"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatRad3"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Zahnriemen)
            oLargePict = ic.GetIconDisp(My.Resources.Zahnriemen_32x32)

            oButtonDefinition34 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Timingbelt"), "GALBEDOR_mnu_Timingbelt", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Berechnung") & " " & lang.getText("mnu_Timingbelt"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_Timingbelt"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.BolzenundStifte)
            oLargePict = ic.GetIconDisp(My.Resources.BolzenundStifte_32x32)

            oButtonDefinition35 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Pinbolt"), "GALBEDOR_mnu_Pinbolt", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_Pinbolt"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_Pinbolt"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' Button 36 opens the options form. Unlike button 25, it is placed on the
            ' settings/help panel in both variants.
            oSmallPict = ic.GetIconDisp(My.Resources.Options)
            oLargePict = ic.GetIconDisp(My.Resources.Options_32x32)

            oButtonDefinition36 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_Options"), "GALBEDOR_mnu_Options", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_Settings") & " " & lang.getText("Mnu_Options"), lang.getText("Mnu_Settings") & " " & lang.getText("Mnu_Options"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)


            ' oSmallPict is set to Nothing before buttons 37, 38 and 43 to 46, so these
            ' definitions receive only a large icon. The reset is repeated before each of them
            ' because the variable still holds the previous button's icon otherwise.
            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.Klemmverbindung_32x32)

            oButtonDefinition37 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_clampConnection"), "GALBEDOR_mnu_clampConnection", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_clampConnection"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_clampConnection"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.Schraubendimensionierung_32x32)

            oButtonDefinition38 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_boltDim"), "GALBEDOR_mnu_boltDim", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_boltDim"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_boltDim"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' Buttons 39 to 42 cover the Zahnwelle data. 39 and 40 build parts, while 41 and 42
            ' write production data. Each pair uses 0 and 1 as the part index in its handlers.
            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Zahnwelle_Welle)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Zahnwelle_Welle_32x32)

            oButtonDefinition39 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_pInvoluteSplines_Welle"), "GALBEDOR_mnu_Zahnwelle_Welle", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_pInvoluteSplines_Welle"), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_pInvoluteSplines_Welle"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Zahnwelle_Nabe)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Zahnwelle_Nabe_32x32)

            oButtonDefinition40 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_pInvoluteSplines_Nabe"), "GALBEDOR_mnu_Zahnwelle_Nabe", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_pInvoluteSplines_Nabe"), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_pInvoluteSplines_Nabe"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnwelle_Welle)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnwelle_Welle_32x32)

            oButtonDefinition41 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatZahnwelle1"), "GALBEDOR_mnu_prodatZahnwelle1", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatZahnwelle1"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatZahnwelle1"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnwelle_Nabe)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Zahnwelle_Nabe_32x32)

            oButtonDefinition42 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatZahnwelle2"), "GALBEDOR_mnu_prodatZahnwelle2", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatZahnwelle2"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatZahnwelle2"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.Kegelrad_gerad_32x32)

            oButtonDefinition43 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_bevelGearStraight"), "GALBEDOR_mnu_bevelGearStraight", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bevelGearStraight"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bevelGearStraight"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.Kegelrad_schraeg_32x32)

            oButtonDefinition44 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_bevelGearSpiral"), "GALBEDOR_mnu_bevelGearSpiral", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bevelGearSpiral"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bevelGearSpiral"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Kegelrad1_32x32)

            oButtonDefinition45 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartBevelgear1"), "GALBEDOR_Mnu_PartBevelgear1", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartBevelgear1"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartBevelgear1"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = Nothing
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Kegelrad2_32x32)

            oButtonDefinition46 = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartBevelgear2"), "GALBEDOR_Mnu_PartBevelgear2", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartBevelgear2"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartBevelgear2"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Kegelrad1)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Kegelrad1_32x32)

            oButtonDefinition47 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatKegelrad1"), "GALBEDOR_mnu_prodatKegelrad1", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatKegelrad1"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatKegelrad1"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Herstelldaten_Kegelrad2)
            oLargePict = ic.GetIconDisp(My.Resources.Herstelldaten_Kegelrad2_32x32)

            oButtonDefinition48 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_prodatKegelrad2"), "GALBEDOR_mnu_prodatKegelrad2", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatKegelrad2"), lang.getText("mnu_prodat") & " " & lang.getText("mnu_prodatKegelrad2"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Schraube)
            oLargePict = ic.GetIconDisp(My.Resources.Schraube_32x32)

            ' Button 49 is placed on its own on the calculation panel, between the shaft-hub popup
            ' and the springs popup.
            oButtonDefinition49 = oCmdDefs.AddButtonDefinition(lang.getText("mnu_bolt"), "GALBEDOR_mnu_bolt", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bolt"), lang.getText("mnu_Berechnung") & " " & lang.getText("mnu_bolt"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Kegelrad)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Kegelrad_32x32)

            ' Array slots 0 to 6 define the popup heads. Each head is itself a button definition,
            ' passed as the first argument of AddPopup with its members in objCol. Slot 0 is
            ' defined first but heads the bevel gear part popup on the new-part panel.
            oButtonDefinition(0) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartBevelgears"), "Mnu_PartBevelgears", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_PartBevelgears"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_PartBevelgears"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Zahnraeder)
            oLargePict = ic.GetIconDisp(My.Resources.Zahnraeder_32x32)

            oButtonDefinition(1) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_Gears"), "GALBEDOR_Mnu_Gears", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_Gears"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_Gears"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.WelleNabeVerbindungen)
            oLargePict = ic.GetIconDisp(My.Resources.WelleNabeVerbindungen_32x32)

            oButtonDefinition(2) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_ShaftHubConnections"), "GALBEDOR_Mnu_ShaftHubConnections", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ShaftHubConnections"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_ShaftHubConnections"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.Federberechnung)
            oLargePict = ic.GetIconDisp(My.Resources.Federberechnung_32x32)

            oButtonDefinition(3) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_SpringCalculation"), "GALBEDOR_Mnu_SpringCalculation", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SpringCalculation"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_SpringCalculation"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.KostenfreieModule)
            oLargePict = ic.GetIconDisp(My.Resources.KostenfreieModule_32x32)

            ' Slot 4 heads the popup of buttons 11, 12, 13 and 38. These are the only calculation
            ' buttons whose handlers pass True as the second OpenModul argument.
            oButtonDefinition(4) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_FreeModules"), "GALBEDOR_Mnu_FreeModules", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FreeModules"), lang.getText("mnu_Berechnung") & " " & lang.getText("Mnu_FreeModules"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Stirnrad_32x32)

            oButtonDefinition(5) = oCmdDefs.AddButtonDefinition(lang.getText("Mnu_PartSpurgears"), "GALBEDOR_Mnu_PartSpurgears", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgears"), lang.getText("Mnu_NewPart") & " " & lang.getText("Mnu_PartSpurgears"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)

            oSmallPict = ic.GetIconDisp(My.Resources.NeuesTeil_Verbindungen)
            oLargePict = ic.GetIconDisp(My.Resources.NeuesTeil_Verbindungen_32x32)

            oButtonDefinition(6) = oCmdDefs.AddButtonDefinition(lang.getText("mnu_Verbindungen"), "GALBEDOR_mnu_Verbindungen", _
                        CommandTypesEnum.kQueryOnlyCmdType, CLSID, lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Verbindungen"), lang.getText("Mnu_NewPart") & " " & lang.getText("mnu_Verbindungen"), oSmallPict, oLargePict, ButtonDisplayEnum.kDisplayTextInLearningMode)


            ' Part Ribbon is PMxPartEnvironment
            ' Drawing Ribbon is DLxDrawingEnvironment

            ' Create a RibbonTab with its RibbonPanels on the Part and Drawing ribbons
            ' Deactivate deletes the tab, so the ribbon layout is built at every load, not only
            ' when FirstTime is True.
            Dim i As Short
            ' Created once and reused for both ribbons. Every AddPopup call is made right after
            ' objCol is refilled.
            objCol = invApp.TransientObjects.CreateObjectCollection()
            ' Pass 0 builds the layout on the Part ribbon and pass 1 on the Drawing ribbon. The
            ' loop bodies are identical, so the same definitions appear on both ribbons and one
            ' set of handlers serves both.
            For i = 0 To 1 Step 1
                If i = 0 Then
                    oRibbons = oUIMgr.Ribbons("Part")
                Else
                    oRibbons = oUIMgr.Ribbons("Drawing")
                End If

                ' Add the custom tab.
                If misatroVersion Then
                    ' The internal name GALBEDOR_MenuPopupCmdBar must match cmdBarExt(0) below
                    ' and the name Deactivate searches for when deleting the tab.
                    objRibbonTab = oRibbons.RibbonTabs.Add(lang.getText("title_MISATRO"), "GALBEDOR_MenuPopupCmdBar", CLSID, "", False, False)

                Else
                    ' Both variants use the same internal tab name; only the visible title key
                    ' differs.
                    objRibbonTab = oRibbons.RibbonTabs.Add(lang.getText("title_SK"), "GALBEDOR_MenuPopupCmdBar", CLSID, "", False, False)

                End If
                ' eAssistant Ribbon Berechnung
                objRibbonPanel(0) = objRibbonTab.RibbonPanels.Add(lang.getText("mnu_Berechnung") _
                                                           , "GALBEDOR_mnu_Berechnung", CLSID, "", False)
                ' Every control on the tab is added with UseLargeIcon False and ShowText True, so
                ' it shows its small icon together with its label.
                objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition1, False, True)
                objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition2, False, True)
                ' Clear is needed before each refill. Add only appends, so without it the next
                ' popup would also list the previous popup's members.
                objCol.Clear()
                objCol.Add(oButtonDefinition3)
                objCol.Add(oButtonDefinition31)
                objCol.Add(oButtonDefinition43)
                objCol.Add(oButtonDefinition44)
                ' Gears popup headed by slot 1: spur gear pair, planetary train and the two bevel
                ' gear calculations.
                objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(1), objCol, False, True)
                objCol.Clear()
                objCol.Add(oButtonDefinition4)
                objCol.Add(oButtonDefinition5)
                objCol.Add(oButtonDefinition6)
                objCol.Add(oButtonDefinition7)
                objCol.Add(oButtonDefinition8)
                objCol.Add(oButtonDefinition35)
                objCol.Add(oButtonDefinition37)
                ' Shaft-hub popup headed by slot 2, with seven members from interference fit to
                ' clamp connection.
                objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(2), objCol, False, True)
                objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition49, False, True)
                objCol.Clear()
                objCol.Add(oButtonDefinition9)
                objCol.Add(oButtonDefinition10)
                ' Springs popup headed by slot 3, holding the compression and extension spring
                ' buttons.
                objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(3), objCol, False, True)
                objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition34, False, True)
                objCol.Clear()
                objCol.Add(oButtonDefinition11)
                objCol.Add(oButtonDefinition12)
                objCol.Add(oButtonDefinition13)
                objCol.Add(oButtonDefinition38)
                ' Popup headed by slot 4, holding buttons 11, 12, 13 and 38.
                objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(4), objCol, False, True)

                ' Panel 1 collects the part-building buttons, three popups followed by the single
                ' shaft button.
                objRibbonPanel(1) = objRibbonTab.RibbonPanels.Add(lang.getText("Mnu_NewPart") _
                                                           , "GALBEDOR_Mnu_NewPart", CLSID, "", False)
                objCol.Clear()
                objCol.Add(oButtonDefinition15)
                objCol.Add(oButtonDefinition16)
                objCol.Add(oButtonDefinition32)
                ' Spur gear part popup headed by slot 5, holding gears 1, 2 and 3. The handler of
                ' button 32, the third gear, uses only the PlanetaryGearTrain data.
                objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(5), objCol, False, True)
                objCol.Clear()
                objCol.Add(oButtonDefinition45)
                objCol.Add(oButtonDefinition46)
                objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(0), objCol, False, True)
                objCol.Clear()
                objCol.Add(oButtonDefinition39)
                objCol.Add(oButtonDefinition40)
                objCol.Add(oButtonDefinition21)
                objCol.Add(oButtonDefinition22)
                objCol.Add(oButtonDefinition23)
                objCol.Add(oButtonDefinition24)
                ' Connections popup headed by slot 6: the two Zahnwelle parts and the two pairs
                ' built from HSJoint data. The later panels add single buttons only, so after the
                ' second pass objCol still holds these six members, which is what Deactivate
                ' walks.
                objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(6), objCol, False, True)
                objRibbonPanel(1).CommandControls.AddButton(oButtonDefinition14, False, True)

                ' Panel 2 takes the production data buttons as plain buttons, not popups. They are
                ' ordered as gears 1 to 3, bevel gears 1 and 2, then the Zahnwelle pair.
                objRibbonPanel(2) = objRibbonTab.RibbonPanels.Add(lang.getText("mnu_prodat") _
                                                           , "GALBEDOR_Mnu_Herstelldaten", CLSID, "", False)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition19, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition20, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition33, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition47, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition48, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition41, False, True)
                objRibbonPanel(2).CommandControls.AddButton(oButtonDefinition42, False, True)

                ' Panel 3 serves both settings and help; its caption joins the two texts with a
                ' slash.
                objRibbonPanel(3) = objRibbonTab.RibbonPanels.Add(lang.getText("Mnu_Settings") & "/" & lang.getText("Mnu_Help") _
                                                           , "GALBEDOR_Mnu_Help", CLSID, "", False)
                If misatroVersion = False Then
                    objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition25, False, True)
                End If
                ' Buttons 36, 28 and 29 are placed in both variants. 28 and 29 carry the
                ' variant-specific texts chosen when they were defined.
                objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition36, False, True)
                objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition28, False, True)
                objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition29, False, True)
                ' Setting Active on each pass makes this tab the selected one on both ribbons.
                objRibbonTab.Visible = True
                objRibbonTab.Active = True
            Next

            ' Set the command bar(s) to display when these environments are active.
            cmdBarExt(0) = "GALBEDOR_MenuPopupCmdBar"
            ' AdditionalVisibleRibbonTabs takes internal tab names, so cmdBarExt must hold the
            ' same name given to RibbonTabs.Add. Assigning it to both environments shows the tab
            ' while a part or a drawing is being edited.
            oPartEnv.AdditionalVisibleRibbonTabs = cmdBarExt
            oDrawingEnv.AdditionalVisibleRibbonTabs = cmdBarExt

            ' Release references.
            If Not oUIMgr Is Nothing Then
                ' Each local reference is checked against Nothing before release. This covers
                ' lookups that failed silently under On Error Resume Next, and each reference is
                ' set to Nothing afterwards so a released wrapper is not touched again.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oUIMgr)
                oUIMgr = Nothing
            End If

            ' oSmallPict and oLargePict hold only the last icon pair loaded, the one used for slot
            ' 6.
            If Not oSmallPict Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oSmallPict)
                oSmallPict = Nothing
            End If

            If Not oLargePict Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oLargePict)
                oLargePict = Nothing
            End If

            If Not oCmdDefs Is Nothing Then
                ' ControlDefinitions is indexed from 1 up to Count.
                For i = 1 To oCmdDefs.Count
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oCmdDefs.Item(i))
                Next
                oCmdDefs = Nothing
            End If

            ' oRibbons holds the Drawing ribbon, the last one fetched in the loop.
            If Not oRibbons Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oRibbons)
                oRibbons = Nothing
            End If


        End Sub

        ''' <summary>
        ''' Called by Inventor when the add-in is unloaded. The tab is found by internal name on
        ''' both the Part and Drawing ribbons rather than through objRibbonTab, because that field
        ''' holds only the Drawing tab. The fields are released afterwards and set to Nothing.
        ''' </summary>
        Private Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
            Dim i As Integer
            ' Get a reference to the UserInterfaceManager object
            Dim oUIMgr As Inventor.UserInterfaceManager
            ' invApp must still be set from Activate. A fresh UI manager is fetched here because
            ' Activate released its own.
            oUIMgr = invApp.UserInterfaceManager

            ' Iterate through all of the ribbons.
            For Each invRibbon As Ribbon In oUIMgr.Ribbons
                ' Only these two ribbons received the tab in Activate, so the tab is not searched
                ' for in other ribbons.
                If invRibbon.InternalName.Equals("Part") Or invRibbon.InternalName.Equals("Drawing") Then

                    ' Get all of the ribbon tabs for the ribbon.
                    For Each invRibbonTab As RibbonTab In invRibbon.RibbonTabs
                        ' Find the ribbon tab to be removed.
                        If invRibbonTab.InternalName.Equals("GALBEDOR_MenuPopupCmdBar") Then
                            ' The name compared here must match the internal name given to
                            ' RibbonTabs.Add in Activate. If it is renamed in only one place, the
                            ' tab stays in the ribbon after unload.
                            invRibbonTab.Delete()
                        End If
                    Next
                End If
            Next

            ' Release references.
            If oUIMgr IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oUIMgr)
                oUIMgr = Nothing
            End If

            ' objRibbonTab refers only to the Drawing tab, because its wrapper replaced the Part
            ' tab's wrapper on the second loop pass.
            If objRibbonTab IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRibbonTab)
                objRibbonTab = Nothing
            End If

            ' INV.opoint and INV.InvApp are released and set to Nothing here, so code that runs
            ' after Deactivate sees Nothing in both.
            If INV.opoint IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(INV.opoint)
                INV.opoint = Nothing
            End If

            If INV.InvApp IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(INV.InvApp)
                INV.InvApp = Nothing
            End If

            ' Each non-empty panel slot is released and cleared before the array reference itself
            ' is dropped.
            If objRibbonPanel IsNot Nothing Then
                For i = 0 To objRibbonPanel.Length - 1
                    If objRibbonPanel(i) IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(objRibbonPanel(i))
                        objRibbonPanel(i) = Nothing
                    End If
                Next
                objRibbonPanel = Nothing
            End If

            ' Only slots 0 to 6 were filled, so slots 7 and 8 are skipped by the Nothing check.
            ' The numbered WithEvents fields are not handled in this method.
            If oButtonDefinition IsNot Nothing Then
                For i = 0 To oButtonDefinition.Length - 1
                    If oButtonDefinition(i) IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(oButtonDefinition(i))
                        oButtonDefinition(i) = Nothing
                    End If
                Next
                oButtonDefinition = Nothing
            End If

            ' ObjectCollection is indexed from 1. After Activate it holds the six members of the
            ' connections popup built on the last pass, so only those definitions are released
            ' through it.
            If objCol IsNot Nothing Then
                For i = 1 To objCol.Count
                    If objCol.Item(i) IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(objCol.Item(i))
                    End If
                Next
                objCol = Nothing
            End If

        End Sub

        ''' <summary>
        ''' No automation object is exposed: every read of Automation returns Nothing.
        ''' </summary>
        Private ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Required by the interface. Commands in this add-in run through the OnExecute handlers of
        ''' the button definitions instead, so this body is empty.
        ''' </summary>
        Private Sub executeCommand(ByVal CommandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
        End Sub

        ''' <summary>
        ''' Pattern for the calculation buttons that can read model data. loaddataCAD receives a
        ''' data name, an index and False, and returns a calculation type. "BREAK" cancels the
        ''' command. Otherwise OpenModul receives the module key, False, the same data name, the
        ''' returned type and the same index.
        ''' </summary>
        Private Sub oButtonDefinition1_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition1.OnExecute
            Dim calctype As String

            calctype = loaddataCAD("Shaft", 0, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("shaft", False, "Shaft", calctype, 0)

        End Sub

        ''' <summary>
        ''' Buttons without model data call OpenModul directly, with an empty data name and type and
        ''' index 0.
        ''' </summary>
        Private Sub oButtonDefinition2_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition2.OnExecute
            Call OpenModul("rollerbearing", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition3_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition3.OnExecute
            Dim calctype As String

            ' GearPair is the same data name that the spur gear part and production buttons
            ' compare against GetCalcType.
            calctype = loaddataCAD("GearPair", 0, False)

            If calctype = "BREAK" Then Exit Sub

            Call OpenModul("spurgearpair", False, "GearPair", calctype, 0)

        End Sub

        Private Sub oButtonDefinition4_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition4.OnExecute
            ' The module key, passed exactly as spelled here, is the only argument that tells
            ' OpenModul which module to open.
            Call OpenModul("interferencfit", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition5_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition5.OnExecute
            Call OpenModul("featherkey", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition6_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition6.OnExecute

            Dim calctype As String

            calctype = loaddataCAD("Zahnwelle", 0, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("involutespline", False, "Zahnwelle", calctype, 0)

        End Sub

        Private Sub oButtonDefinition7_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition7.OnExecute

            Dim calctype As String

            ' Index 1 is the HSJoint variant that buttons 21 and 22 also read with PartDataFile.
            ' Button 8 below uses index 2, which matches buttons 23 and 24.
            calctype = loaddataCAD("HSJoint", 1, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("seratedshaft", False, "HSJoint", calctype, 1)
        End Sub

        Private Sub oButtonDefinition8_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition8.OnExecute

            Dim calctype As String

            calctype = loaddataCAD("HSJoint", 2, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("splinedshaft", False, "HSJoint", calctype, 2)
        End Sub

        Private Sub oButtonDefinition9_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition9.OnExecute

            Call OpenModul("compressionspring", False, "", "", 0)

        End Sub

        Private Sub oButtonDefinition10_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition10.OnExecute
            Call OpenModul("extensionspring", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition35_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition35.OnExecute
            Call OpenModul("pinbolt", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition34_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition34.OnExecute
            Call OpenModul("timingbelt", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition11_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition11.OnExecute
            ' earegistered is set True before OpenModul and is still True when OpenModul returns.
            ' Only this button and buttons 12, 13 and 38 pass True as the second argument.
            earegistered = True
            Call OpenModul("fitcalc", True, "", "", 0)
        End Sub

        Private Sub oButtonDefinition12_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition12.OnExecute
            ' Same as button 11, with the shaftdim module key.
            earegistered = True
            Call OpenModul("shaftdim", True, "", "", 0)
        End Sub

        Private Sub oButtonDefinition13_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition13.OnExecute
            ' Same as button 11, with the hardness module key.
            earegistered = True
            Call OpenModul("hardness", True, "", "", 0)
        End Sub

        Private Sub oButtonDefinition14_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition14.OnExecute

            ' fileError is reset before checksum runs, so the test in the Else branch reflects
            ' only this click. When fileError has become True by then, the license message is not
            ' shown.
            fileError = False

            ' Flow shared by all part and production buttons: checksum for a name, a new object
            ' assigned to the shared part variable, then PartDataFile with data name, part index
            ' and a third argument. The builder or SetProdProperty runs only when PartDataFile
            ' returns True; a False result shows readErrorText.
            If checksum("Shaft") = True Then
                ' The shaft object is assigned before PartDataFile, so it exists whenever swshaft
                ' runs.
                shaft = New ClShaft

                If PartDataFile("Shaft", 0, "") = True Then
                    swshaft()

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If

            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                     MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If


        End Sub

        Private Sub oButtonDefinition15_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition15.OnExecute
            'does not write Inventor Properties
            'writes no production data

            fileError = False

            ' GetCalcType decides which calculation the gear belongs to, and it is called again
            ' for the ElseIf test. Any result other than GearPair or PlanetaryGearTrain ends in
            ' readErrorText without a license check.
            If GetCalcType.Equals("GearPair") Then
                ' For a gear pair, checksum is given Gear while PartDataFile is given GearPair.
                If checksum("Gear") = True Then
                    gear = New ClGear
                    ' Part index 0 selects gear 1. Button 16 passes 1 and button 32 passes 2.
                    If PartDataFile("GearPair", 0, "") = True Then
                        swgear()
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType.Equals("PlanetaryGearTrain") Then
                ' For the planetary train, the same name serves both checksum and PartDataFile.
                If checksum("PlanetaryGearTrain") = True Then
                    gear = New ClGear
                    If PartDataFile("PlanetaryGearTrain", 0, "") = True Then
                        swgear()
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
            End If
        End Sub

        Private Sub oButtonDefinition16_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition16.OnExecute
            'does not write Inventor Properties
            'writes no production data

            fileError = False

            If GetCalcType.Equals("GearPair") Then
                If checksum("Gear") = True Then
                    gear = New ClGear
                    ' Identical to button 15 except for part index 1.
                    If PartDataFile("GearPair", 1, "") = True Then
                        swgear()
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType.Equals("PlanetaryGearTrain") Then
                If checksum("PlanetaryGearTrain") = True Then
                    gear = New ClGear
                    If PartDataFile("PlanetaryGearTrain", 1, "") = True Then
                        swgear()
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
            End If
        End Sub

        Private Sub oButtonDefinition32_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition32.OnExecute
            'does not write Inventor Properties
            'writes no production data

            fileError = False

            ' Gear 3 exists only in the PlanetaryGearTrain data, so GetCalcType is not consulted.
            If checksum("PlanetaryGearTrain") = True Then
                gear = New ClGear
                If PartDataFile("PlanetaryGearTrain", 2, "") = True Then
                    swgear()
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If

        End Sub

        Private Sub oButtonDefinition19_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition19.OnExecute
            ' Writes Production data to Inventor Properties

            fileError = False

            If GetCalcType.Equals("GearPair") Then
                If checksum("Gear") = True Then
                    gear = New ClGear
                    ' The third argument is the calculation type returned by loaddataCAD, whereas
                    ' the part buttons leave it empty. Because it is an argument of that call,
                    ' loaddataCAD runs before PartDataFile.
                    If PartDataFile("GearPair", 0, loaddataCAD("GearPair", 0, False)) = True Then
                        ' This gear group passes 0 to SetProdProperty. The Zahnwelle buttons pass
                        ' 1 and the bevel gear buttons pass 2.
                        SetProdProperty(0)
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType.Equals("PlanetaryGearTrain") Then
                If checksum("PlanetaryGearTrain") = True Then
                    gear = New ClGear
                    If PartDataFile("PlanetaryGearTrain", 0, loaddataCAD("PlanetaryGearTrain", 0, False)) = True Then
                        SetProdProperty(0)
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End Sub

        Private Sub oButtonDefinition20_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition20.OnExecute

            fileError = False

            If GetCalcType.Equals("GearPair") Then
                If checksum("Gear") = True Then
                    gear = New ClGear
                    ' Part index 1 selects gear 2 for PartDataFile, while the loaddataCAD call
                    ' inside it still receives index 0.
                    If PartDataFile("GearPair", 1, loaddataCAD("GearPair", 0, False)) = True Then
                        SetProdProperty(0)
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType.Equals("PlanetaryGearTrain") Then
                If checksum("PlanetaryGearTrain") = True Then
                    gear = New ClGear
                    If PartDataFile("PlanetaryGearTrain", 1, loaddataCAD("PlanetaryGearTrain", 0, False)) = True Then
                        SetProdProperty(0)
                    Else
                        MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                Else
                    If fileError = False Then
                        MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                           MsgBoxStyle.OkOnly, msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End Sub

        Private Sub oButtonDefinition33_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition33.OnExecute

            fileError = False

            If checksum("PlanetaryGearTrain") = True Then
                gear = New ClGear
                ' Gear 3 production data, always read from PlanetaryGearTrain with part index 2.
                If PartDataFile("PlanetaryGearTrain", 2, loaddataCAD("PlanetaryGearTrain", 0, False)) = True Then
                    SetProdProperty(0)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If

        End Sub

        Private Sub oButtonDefinition21_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition21.OnExecute

            fileError = False

            ' HSJoint part buttons: 21 and 22 read data with index 1 and call swprofil, while 23
            ' and 24 read with index 2 and call swprofil2. The second builder argument is 0 on the
            ' _Welle button and 1 on the _Nabe button.
            If checksum("HSJoint") = True Then
                profil = New ClProfil
                If PartDataFile("HSJoint", 1, "") = True Then
                    swprofil(1, 0)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If

        End Sub

        Private Sub oButtonDefinition22_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition22.OnExecute

            fileError = False

            If checksum("HSJoint") = True Then
                profil = New ClProfil
                If PartDataFile("HSJoint", 1, "") = True Then
                    ' Same data read as button 21; only the second swprofil argument changes to 1.
                    swprofil(1, 1)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If

        End Sub

        Private Sub oButtonDefinition23_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition23.OnExecute

            fileError = False

            If checksum("HSJoint") = True Then
                profil = New ClProfil
                If PartDataFile("HSJoint", 2, "") = True Then
                    ' swprofil2 is used with index 2, the same index button 8 passes to
                    ' loaddataCAD and OpenModul.
                    swprofil2(2, 0)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition24_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition24.OnExecute

            fileError = False

            If checksum("HSJoint") = True Then
                profil = New ClProfil
                If PartDataFile("HSJoint", 2, "") = True Then
                    ' Same data read as button 23; only the second swprofil2 argument changes to
                    ' 1.
                    swprofil2(2, 1)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If

        End Sub

        Private Sub oButtonDefinition25_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition25.OnExecute

            ' bUserdata guards the form: a new Userdata form is created and shown only while the
            ' flag is False.
            If bUserdata = False Then
                Dim objUserdata As New Userdata
                objUserdata.Show()
            End If

        End Sub

        ''' <summary>
        ''' Language toggle: stores the choice in activeLang, passes it to XML.SetLanguage and sets
        ''' Pressed so that exactly one of buttons 26 and 27 appears pressed.
        ''' </summary>
        Private Sub oButtonDefinition26_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition26.OnExecute

            activeLang = "german"
            Call XML.SetLanguage(activeLang)
            oButtonDefinition26.Pressed = True
            oButtonDefinition27.Pressed = False

        End Sub

        Private Sub oButtonDefinition27_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition27.OnExecute

            ' Mirror of button 26 for the english setting, with the Pressed states swapped.
            activeLang = "english"
            Call XML.SetLanguage(activeLang)
            oButtonDefinition26.Pressed = False
            oButtonDefinition27.Pressed = True
        End Sub

        Private Sub oButtonDefinition29_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition29.OnExecute
            ' earegistered is True only for the duration of OpenHelp and is reset to False right
            ' after it returns.
            earegistered = True
            Call OpenHelp()
            earegistered = False
        End Sub

        Private Sub oButtonDefinition28_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition28.OnExecute

            ' Shown with Show, which is non-modal, and TopMost, so it stays above the Inventor
            ' window. bAbout decides whether a new copy is created.
            If bAbout = False Then
                Dim objAbout As New about
                objAbout.TopMost = True
                objAbout.Show()
            End If

        End Sub

        Private Sub oButtonDefinition31_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition31.OnExecute

            Dim calctype As String

            ' Loads the PlanetaryGearTrain type with index 0, the same data name that the gear
            ' part and production buttons test through GetCalcType.
            calctype = loaddataCAD("PlanetaryGearTrain", 0, False)

            If calctype = "BREAK" Then Exit Sub

            Call OpenModul("planatarygeartrain", False, "PlanetaryGearTrain", calctype, 0)


        End Sub

        Private Sub oButtonDefinition36_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition36.OnExecute
            ' Options form, guarded by bOptions and shown TopMost like the about form.
            If bOptions = False Then
                Dim objOptions As New frmOptions
                objOptions.TopMost = True
                objOptions.Show()
            End If

        End Sub

        Private Sub oButtonDefinition37_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition37.OnExecute
            Call OpenModul("clampconnection", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition38_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition38.OnExecute
            ' Same pattern as buttons 11 to 13: earegistered is set True and True is passed to
            ' OpenModul.
            earegistered = True
            Call OpenModul("boltdim", True, "", "", 0)
        End Sub

        Private Sub oButtonDefinition39_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition39.OnExecute


            ' Zahnwelle parts use the gear object and swgear like the spur gears. Buttons 39 and
            ' 40 differ only in part index, 0 or 1.
            fileError = False

            If checksum("Zahnwelle") = True Then
                gear = New ClGear
                If PartDataFile("Zahnwelle", 0, "") = True Then
                    swgear()
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition40_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition40.OnExecute

            fileError = False

            If checksum("Zahnwelle") = True Then
                gear = New ClGear
                If PartDataFile("Zahnwelle", 1, "") = True Then
                    swgear()
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition41_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition41.OnExecute

            fileError = False

            If checksum("Zahnwelle") = True Then
                gear = New ClGear
                ' Zahnwelle production data passes 1 to SetProdProperty, with part index 0 here
                ' and 1 on button 42.
                If PartDataFile("Zahnwelle", 0, loaddataCAD("Zahnwelle", 0, False)) = True Then
                    SetProdProperty(1)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition42_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition42.OnExecute

            fileError = False

            If checksum("Zahnwelle") = True Then
                gear = New ClGear
                If PartDataFile("Zahnwelle", 1, loaddataCAD("Zahnwelle", 0, False)) = True Then
                    SetProdProperty(1)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition43_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition43.OnExecute

            Dim calctype As String

            ' Both bevel calculation buttons load the BevelGearPair type with index 0. Only the
            ' module key given to OpenModul differs, straight or spiral.
            calctype = loaddataCAD("BevelGearPair", 0, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("bevelgearstraight", False, "BevelGearPair", calctype, 0)
        End Sub

        Private Sub oButtonDefinition44_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition44.OnExecute

            Dim calctype As String

            calctype = loaddataCAD("BevelGearPair", 0, False)

            If calctype = "BREAK" Then Exit Sub
            Call OpenModul("bevelgearspiral", False, "BevelGearPair", calctype, 0)
        End Sub

        Private Sub oButtonDefinition45_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition45.OnExecute
            fileError = False

            If checksum("BevelGearPair") = True Then
                ' Bevel gears use their own ClBevelgear object and swbevelgear. Part index 0 is
                ' gear 1, and button 46 passes 1 for gear 2.
                bevelgear = New ClBevelgear
                If PartDataFile("BevelGearPair", 0, "") = True Then
                    swbevelgear()
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition46_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition46.OnExecute

            fileError = False

            If checksum("BevelGearPair") = True Then
                bevelgear = New ClBevelgear
                If PartDataFile("BevelGearPair", 1, "") = True Then
                    swbevelgear()
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition47_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition47.OnExecute

            fileError = False

            If checksum("BevelGearPair") = True Then
                bevelgear = New ClBevelgear
                If PartDataFile("BevelGearPair", 0, loaddataCAD("BevelGearPair", 0, False)) = True Then
                    ' Bevel production data passes 2 to SetProdProperty, with part index 0 here
                    ' and 1 on button 48.
                    SetProdProperty(2)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition48_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition48.OnExecute
            fileError = False

            If checksum("BevelGearPair") = True Then
                bevelgear = New ClBevelgear
                If PartDataFile("BevelGearPair", 1, loaddataCAD("BevelGearPair", 0, False)) = True Then
                    SetProdProperty(2)
                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            Else
                If fileError = False Then
                    MsgBox(lang.getText("txt_lizenz_ungueltig") & vbNewLine & lang.getText("txt_lizenz_support"), _
                       MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition49_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition49.OnExecute
            Call OpenModul("bolt", False, "", "", 0)
        End Sub
        ''' <summary>
        ''' Public helper outside the add-in interface. It closes every form in OpenForms, and under
        ''' On Error Resume Next a Close that fails is skipped and the loop continues.
        ''' </summary>
        Public Sub Ende()
            ' Fehler bei der Ausführung von Codezeilen werden übergangen
            ' das AddIn ist dann in der Lage das AddOn zu entladen und alle Objkte wieder freizugeben, ohne Probleme zu erzeugen
            On Error Resume Next
            Dim Forma As System.Windows.Forms.Form
            ' A copy is run through, because each Close takes its form out of OpenForms.
            For Each Forma In New System.Collections.ArrayList(My.Application.OpenForms)
                Forma.Close()
            Next
        End Sub


    End Class
End Namespace
