Option Strict Off
Option Explicit On

''' <summary>
''' Allgemeine Routinen: Sprache laden, Berechnungsmodule und Hilfe im Browser öffnen, kleine
''' Hilfsfunktionen. gear, toothCount and msgboxHeadline are declared here because callers qualify
''' them as Allgemeines.*; all other globals are in GLOBAL_VARIABLES.
''' </summary>
Module Allgemeines

    ''' <summary>Aktuelle Zahnraddaten. Each gear button creates a new ClGear before PartDataFile.</summary>
    Public gear As ClGear
    ''' <summary>Option "Anzahl Zähne": teeth built when useToothCount is set (IniXML default 1).</summary>
    Public toothCount As Integer
    ''' <summary>Title of every message box, set in Activate from msg_headline.</summary>
    Public msgboxHeadline As String

    ''' <summary>Language file, shipped beside DALLETOR.dll.</summary>
    Private Const LANGUAGEFILE As String = "language.ini"

    ''' <summary>Returns π. A Function, so that both Pi and Pi() work and win over Math.PI.</summary>
    Public Function Pi() As Double
        Return Math.PI
    End Function

    ''' <summary>
    ''' Creates lang and loads the language file for the code langtype (e.g. "de"). Never throws:
    ''' lang is set even when the file cannot be read, and getText then returns the key itself.
    ''' </summary>
    Public Sub InitLang(ByVal langtype As String)
        lang = New language
        Try
            ' Absoluter Pfad, sonst sucht die Profile-API im Windows-Verzeichnis
            lang.Init(My.Application.Info.DirectoryPath & "\" & LANGUAGEFILE, langtype)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the calculation module modul (a key of the settings' calculation element) in the
    ''' browser. Free modules open their page directly. Otherwise calcXml (from loaddataCAD) is saved
    ''' to the temp folder when it matches calcType/hsType and passed as localFile; GetCallPathModul
    ''' returns Nothing when the user is not registered, and then nothing is opened.
    ''' </summary>
    Public Sub OpenModul(ByVal modul As String, ByVal free As Boolean, ByVal calcType As String, ByVal calcXml As String, ByVal hsType As Short)
        Dim url As String
        If free Then
            url = GetCallPathFree(modul)
        Else
            Dim datFile As String = SavedData(calcXml, calcType, hsType)
            url = GetCallPathModul(modul, datFile)
        End If
        If url <> "" Then OpenURL(url, False)
    End Sub

    ''' <summary>
    ''' Hands url to the default browser. While earegistered is False the note that user data is
    ''' needed comes first; callers set the flag "damit die Meldung nicht mehr erscheint"
    ''' (XML.GetCallPathModul). flag: the only caller passes False; it changes nothing here.
    ''' </summary>
    Public Sub OpenURL(ByVal url As String, ByVal flag As Boolean)
        If Not earegistered Then
            MsgBox(lang.getText("msg_data_eassistant1") & vbCrLf & lang.getText("msg_data_eassistant2"), MsgBoxStyle.Information, msgboxHeadline)
        End If
        Process.Start(url)
    End Sub

    ''' <summary>Opens the help page from the settings (eassistanthelp).</summary>
    Public Sub OpenHelp()
        If eassistanthelp <> "" Then OpenURL(eassistanthelp, False)
    End Sub

    ''' <summary>Value of the environment variable name, or "" when it is not set.</summary>
    Public Function GetEnvironmentVar(ByVal name As String) As String
        Dim value As String = System.Environment.GetEnvironmentVariable(name)
        If value Is Nothing Then value = ""
        Return value
    End Function

    ''' <summary>
    ''' Makes a number text readable by Val: a decimal comma becomes a point ("0,05" gives "0.05").
    ''' ByVal, so a TextBox passed in keeps its text.
    ''' </summary>
    Public Function testdezimal(ByVal zahl As String) As String
        If zahl Is Nothing Then Return ""
        Return zahl.Replace(",", ".")
    End Function

    ''' <summary>
    ''' Updates the selected shaft in place: the parameters that makeSkizzeWelle and
    ''' makeSkizzeBohrung named &lt;sketch&gt;_eA_ID&lt;id&gt;_l, _d1 and _d2 get the running end
    ''' position and the radii (cm) of the new segment lists. seg and hollow hold ids, lengths,
    ''' diameter_1 and diameter_2 (mm) in slots 0 to 3; hollow may be Nothing. Returns False, with
    ''' nothing changed, when a segment with a diameter has no _l parameter in the part, so that
    ''' swshaft builds a new part instead.
    ''' </summary>
    Public Function swShaftChange(ByRef InvApp As Inventor.Application, ByRef revolve As Inventor.RevolveFeature, ByRef seg As Object, ByRef hollow As Object) As Boolean
        Dim params As New Dictionary(Of String, Inventor.Parameter)
        Dim partDoc As Inventor.PartDocument = InvApp.ActiveDocument
        For Each objSketch As Inventor.PlanarSketch In partDoc.ComponentDefinition.Sketches
            For k As Integer = 1 To objSketch.DimensionConstraints.Count
                Dim objParam As Inventor.Parameter = objSketch.DimensionConstraints.Item(k).Parameter
                If objParam.Name.Contains("_eA_ID") Then params(objParam.Name.Substring(objParam.Name.IndexOf("_eA_ID"))) = objParam
            Next
        Next
        Dim newValues As New Dictionary(Of Inventor.Parameter, Double)
        For Each segList As Object In {seg, hollow}
            If segList Is Nothing Then Continue For
            Dim leng As Double = 0
            For i As Integer = 0 To UBound(segList(0))
                Dim key As String = "_eA_ID" & segList(0)(i)
                leng = leng + segList(1)(i) / 10
                If params.ContainsKey(key & "_l") Then
                    newValues(params(key & "_l")) = leng
                ElseIf segList(2)(i) > 0 Or segList(3)(i) > 0 Then
                    Return False
                End If
                If params.ContainsKey(key & "_d1") Then newValues(params(key & "_d1")) = segList(2)(i) / 20
                If params.ContainsKey(key & "_d2") Then newValues(params(key & "_d2")) = segList(3)(i) / 20
            Next
        Next
        For Each entry In newValues
            entry.Key.Value = entry.Value
        Next
        Return True
    End Function

End Module
