Imports HarmonyLib

''' <summary>A message or input box the add-in showed.</summary>
Public Class Box
    Public Prompt As String
    Public Title As String
    Public Style As MsgBoxStyle
End Class

''' <summary>
''' Test harness: answers the add-in's message and input boxes (Harmony prefixes), its dialogs and
''' the model click (WinForms timers), and isolates the settings and exchange files.
''' </summary>
Module H
    Public ReadOnly Boxes As New List(Of Box)
    ''' <summary>Answers for Yes/No boxes, in order; an OK-only box takes none and gets OK.</summary>
    Public ReadOnly Answers As New Queue(Of MsgBoxResult)
    Public ReadOnly Inputs As New Queue(Of String)
    Public ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Public ReadOnly TempDir As String = If(System.Environment.GetEnvironmentVariable("temp"), Path.GetTempPath())
    Public ReadOnly CalcFile As String = Path.Combine(TempDir, "eAssistant.xml")
    Public ReadOnly SettingsDir As String = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "eAssistant")
    Public ReadOnly SettingsFile As String = Path.Combine(SettingsDir, "eAssistantXML.xml")
    Private patched As Boolean
    Private ReadOnly timers As New List(Of Timer)

    Private Function MsgBoxPrefix(__args As Object(), ByRef __result As MsgBoxResult) As Boolean
        Dim style = CType(__args(1), MsgBoxStyle)
        Boxes.Add(New Box With {.Prompt = CStr(__args(0)), .Style = style, .Title = CStr(__args(2))})
        If (style And 7) = MsgBoxStyle.OkOnly Then
            __result = MsgBoxResult.Ok
        Else
            __result = If(Answers.Count > 0, Answers.Dequeue(), MsgBoxResult.Cancel)
        End If
        Return False
    End Function

    Private Function InputBoxPrefix(__args As Object(), ByRef __result As String) As Boolean
        Boxes.Add(New Box With {.Prompt = CStr(__args(0)), .Title = CStr(__args(1))})
        __result = If(Inputs.Count > 0, Inputs.Dequeue(), "")
        Return False
    End Function

    ''' <summary>A clean start for each test: no boxes, no URLs, no forms, shipped settings, no exchange file.</summary>
    Public Sub Reset()
        If Not patched Then
            Dim hm As New Harmony("DALLETOR.Tests")
            Dim flags = BindingFlags.Static Or BindingFlags.NonPublic
            hm.Patch(GetType(Interaction).GetMethod("MsgBox"), New HarmonyMethod(GetType(H).GetMethod("MsgBoxPrefix", flags)))
            hm.Patch(GetType(Interaction).GetMethod("InputBox"), New HarmonyMethod(GetType(H).GetMethod("InputBoxPrefix", flags)))
            patched = True
        End If
        CloseForms()
        timers.ForEach(Sub(tm) tm.Dispose())
        timers.Clear()
        Boxes.Clear() : Answers.Clear() : Inputs.Clear()
        Inventor.Browser.Urls.Clear()
        If Directory.Exists(SettingsDir) Then Directory.Delete(SettingsDir, True)
        Directory.CreateDirectory(TempDir)
        File.Delete(CalcFile)
        INV.bUserdata = False : INV.bAbout = False : INV.bOptions = False : INV.bMessageGE = False : INV.bfrmOffset = False
    End Sub

    Public Sub CloseForms()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>The active language's text of key.</summary>
    Public Function T(key As String) As String
        Return lang.getText(key)
    End Function

    Public Function Shown(text As String) As Boolean
        Return Boxes.Exists(Function(b) b.Prompt.Contains(text))
    End Function

    Public Function Licence() As String
        Return T("txt_lizenz_ungueltig") & vbNewLine & T("txt_lizenz_support")
    End Function

    ''' <summary>Edits the settings file (the shipped one on first use) before the add-in reads it.</summary>
    Public Sub Settings(edit As Action(Of XmlDocument))
        Directory.CreateDirectory(SettingsDir)
        If Not File.Exists(SettingsFile) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eAssistantXML.xml"), SettingsFile)
        Dim doc As New XmlDocument
        doc.Load(SettingsFile)
        edit(doc)
        doc.Save(SettingsFile)
    End Sub

    Public Function SettingsDoc() As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(SettingsFile)
        Return doc
    End Function

    Public Function Attr(doc As XmlDocument, element As String, name As String) As String
        Return doc.GetElementsByTagName(element)(0).Attributes(name)?.Value
    End Function

    ''' <summary>The module URL prefix: domain/ and the active language's path segment/.</summary>
    Public Function BasePath() As String
        Dim doc = SettingsDoc()
        Dim d = Attr(doc, "mainParameters", "domain").TrimEnd("/"c) & "/"
        Return d & Attr(doc, "language", Attr(doc, "language", "active")).TrimEnd("/"c) & "/"
    End Function

    ''' <summary>Puts a sample (tests/data) as the exchange file, after an optional edit.</summary>
    Public Function Exchange(sample As String, Optional edit As Action(Of XmlDocument) = Nothing) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(DataDir, sample))
        ' The bevel sample names its section files relative to the examples folder.
        For Each s As XmlNode In doc.SelectNodes("//ToothShape/*")
            s.InnerText = Path.Combine(DataDir, s.InnerText)
        Next
        If edit IsNot Nothing Then edit(doc)
        doc.Save(CalcFile)
        Return doc
    End Function

    ''' <summary>Runs act on the first open form of type TForm as soon as it is shown (also inside ShowDialog).</summary>
    Public Sub WhenOpen(Of TForm As Form)(act As Action(Of TForm))
        WhenThere(Function() Application.OpenForms.OfType(Of TForm)().FirstOrDefault(), act)
    End Sub

    ''' <summary>Clicks the model at (x, y) once the add-in waits for a click.</summary>
    Public Sub ClickWhenAsked(app As Inventor.Application, x As Double, y As Double)
        WhenThere(Function() app.CommandManager.ActiveInteractionEvents,
                  Sub(ie) ie.MouseEvents.RaiseClick(app.TransientGeometry.CreatePoint(x, y, 0)))
    End Sub

    ''' <summary>A WinForms timer (it ticks inside modal loops too) runs act once find gives something.</summary>
    Private Sub WhenThere(Of T As Class)(find As Func(Of T), act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        timers.Add(tm)
        AddHandler tm.Tick, Sub()
                                Dim found = find()
                                If found Is Nothing Then Return
                                tm.Stop()
                                tm.Dispose()
                                act(found)
                            End Sub
        tm.Start()
    End Sub

    Public Function Ctl(Of TControl As Control)(f As Form, name As String) As TControl
        Return CType(f.Controls.Find(name, True)(0), TControl)
    End Function

    ''' <summary>Every named sketch and feature parameter of a part: name → value.</summary>
    Public Function Params(doc As Inventor.PartDocument) As Dictionary(Of String, Double)
        Dim p As New Dictionary(Of String, Double)
        Dim def = doc.ComponentDefinition
        For Each s As Inventor.PlanarSketch In def.Sketches
            For i = 1 To s.DimensionConstraints.Count
                p(s.DimensionConstraints.Item(i).Parameter.Name) = s.DimensionConstraints.Item(i).Parameter.Value
            Next
        Next
        For Each f As Inventor.PartFeature In def.Features
            For i = 1 To f.FeatureDimensions.Count
                p(f.FeatureDimensions.Item(i).Parameter.Name) = f.FeatureDimensions.Item(i).Parameter.Value
            Next
        Next
        Return p
    End Function

    ''' <summary>The calculation XML the add-in stored on a feature ("" when none).</summary>
    Public Function Stored(feature As Object) As String
        Dim sets As Inventor.AttributeSets = feature.AttributeSets
        If Not sets.NameIsUsed("AttribNameGALBEDOR") Then Return ""
        Return sets("AttribNameGALBEDOR")("GWJeA")?.Value
    End Function

    Public Function Features(Of TFeature)(doc As Inventor.PartDocument) As List(Of TFeature)
        Return doc.ComponentDefinition.Features.Cast(Of Object).OfType(Of TFeature).ToList()
    End Function
End Module

''' <summary>
''' Base of the tests that drive the add-in as Inventor does: a stand-in Application, the add-in
''' created by its ProgId and activated, buttons executed by internal name.
''' </summary>
Public MustInherit Class AddInTest
    Implements IDisposable

    Protected App As Inventor.Application
    Protected AddIn As Inventor.ApplicationAddInServer

    Protected Sub New()
        H.Reset()
    End Sub

    Protected Function Start(Optional major As Integer = 18) As Inventor.Application
        If AddIn IsNot Nothing Then AddIn.Deactivate()
        App = New Inventor.Application()
        App.SoftwareVersion.Major = major
        Dim t = GetType(ClShaft).Assembly.GetTypes().First(
            Function(x) x.GetCustomAttribute(Of ProgIdAttribute)()?.Value = "DALLETOR.INVSKAddIn")
        AddIn = CType(Activator.CreateInstance(t), Inventor.ApplicationAddInServer)
        AddIn.Activate(New Inventor.ApplicationAddInSite(App), True)
        Return App
    End Function

    Protected Sub Run(internalName As String)
        CType(App.CommandManager.ControlDefinitions(internalName), Inventor.ButtonDefinition).Execute()
    End Sub

    Protected ReadOnly Property Part As Inventor.PartDocument
        Get
            Return CType(App.ActiveDocument, Inventor.PartDocument)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        H.CloseForms()
        If AddIn IsNot Nothing Then AddIn.Deactivate()
    End Sub
End Class
