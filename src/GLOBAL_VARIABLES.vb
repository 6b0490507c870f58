Option Strict Off
Option Explicit On

''' <summary>
''' Globale Variablen des Add-Ins. Each name is declared once, in this module or in Allgemeines
''' (gear, toothCount and msgboxHeadline live there, because callers qualify them with
''' Allgemeines). A second declaration would make the unqualified use ambiguous.
''' </summary>
Module GLOBAL_VARIABLES

    ''' <summary>Texte der aktiven Sprache. Set by InitLang in Activate.</summary>
    Public lang As language

    ''' <summary>
    ''' Build variant. False is the standard variant. True switches Activate to the variant text
    ''' keys and leaves out the user data button.
    ''' </summary>
    Public misatroVersion As Boolean = False

    ' Daten der Berechnung, die gerade in ein Bauteil oder eine Tabelle übernommen wird. Each
    ' part button creates a new object before PartDataFile reads into it.
    Public bevelgear As ClBevelgear
    Public profil As ClProfil
    Public shaft As ClShaft

    ''' <summary>Text shown when the exchange file cannot be read (txt_readerror).</summary>
    Public readErrorText As String
    ''' <summary>True when checksum has already shown the read error, so the licence message is skipped.</summary>
    Public fileError As Boolean
    ''' <summary>
    ''' True while a module or page is opened on behalf of a registered user (or for a free module,
    ''' the registration page or the help). While it is False, OpenURL first shows the note that
    ''' user data is needed.
    ''' </summary>
    Public earegistered As Boolean

    ' Konfigurationsdatei (settings file in AppData) und die daraus gelesenen Werte (XML.IniXML)
    Public objINIXML As System.Xml.XmlDocument
    ''' <summary>Base URL of the calculation service, ending in "/".</summary>
    Public domain As String
    ''' <summary>URL of the registration page.</summary>
    Public register As String
    ''' <summary>URL of the help page (OpenHelp).</summary>
    Public eassistanthelp As String
    ''' <summary>Decimal places of the values in the production-data tables (0..15).</summary>
    Public nodecimalplaces As Integer
    ''' <summary>Minimaler Punkteabstand [mm] der Zahnkontur.</summary>
    Public accuracy As Double
    Public useToothCount As Boolean
    ''' <summary>0 = Punkte als Spline verbinden, 1 = als Kreisbögen.</summary>
    Public connectionType As Integer
    Public tbkVersion As Boolean
    Public tbkPath As String

    ' Sprache und Pfade
    ''' <summary>Name of the active language attribute, e.g. "german".</summary>
    Public activeLang As String
    ''' <summary>Language path segment ending in "/", e.g. "de/".</summary>
    Public languagePath As String
    ''' <summary>Language code handed to InitLang, e.g. "de".</summary>
    Public langtype As String
    ''' <summary>domain &amp; languagePath, the prefix of every module URL.</summary>
    Public basePath As String

    ' Benutzerdaten; empty means the user is asked to register.
    Public user As String
    Public password As String

    ''' <summary>Exchange file in the temp folder, written by the calculation modules (set in Activate).</summary>
    Public calcfile As String

End Module
